/*
 * A chat window that shows a conversation and sends typed messages through a controller attached
 * with SetController. The Send button, which is also the form's AcceptButton so Enter triggers it,
 * passes the text box contents to the controller and clears the box only on success. UpdateView
 * and UpdateTyping append text and show or hide the typing label, moving themselves onto the
 * form's thread when called from elsewhere. Closing the form tells the controller to close.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WmuxMVCInterfaces;


namespace BraveRo
{
    /// <summary>
    /// Form for Chat
    /// </summary>
    public class frmChat : Form, IChatDataView
    {
        #region Designer Members

        private IContainer components;
        private TextBox txtConversation;
        private TextBox txtMessage;
        private Button btnSend;
        private Label lblTyping;

        #endregion

        /// <summary>
        /// Set only by SetController; while it is null, Send does nothing and closing the form
        /// notifies no one.
        /// </summary>
        private IChatDataController m_controller;

        #region Constructor and Destructor

        /// <summary>
        /// Parameter - less Constructor
        /// </summary>
        public frmChat()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Only disposes the designer container; the form holds no other disposable members.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion
        #region IChatDataView Members

        /// <summary>
        /// Show(string) is an overload, so the parameterless Form.Show still displays it. The
        /// model's updates come from the link's threads and are passed to the form's own.
        /// </summary>
        public void Show(string userName)
        {
            Show();
        }

        public void UpdateView(string p_messageData)
        {
            if (InvokeRequired)
            {
                // WinForms controls may only be touched on the thread that created them, so the
                // call is queued with the same argument and this call returns at once without
                // waiting for the append.
                BeginInvoke(new Action<string>(UpdateView), p_messageData);
                return;
            }
            // AppendText adds no separator, so each message must carry its own line break to
            // appear on a new line.
            txtConversation.AppendText(p_messageData);
        }

        public void UpdateTyping(bool p_isTyping)
        {
            if (InvokeRequired)
            {
                BeginInvoke(new Action<bool>(UpdateTyping), p_isTyping);
                return;
            }
            lblTyping.Visible = p_isTyping;
        }

        public void SetController(IChatDataController p_chatController)
        {
            m_controller = p_chatController;
        }

        private void btnSend_Click(object sender, EventArgs e)
        {
            // The checks short-circuit left to right, so the controller is only called when it
            // exists and the box is not empty; a false result keeps the text so the user can send
            // it again, and whitespace-only text still passes the length check.
            if (m_controller != null && txtMessage.Text.Length > 0 && m_controller.SendNewMessage(txtMessage.Text))
            {
                txtMessage.Clear();
            }
        }

        /// <summary>
        /// Raised once the form has closed, whether by the title bar or by code.
        /// </summary>
        private void frmChat_FormClosed(object sender, FormClosedEventArgs e)
        {
            if (m_controller != null)
            {
                m_controller.Close();
            }
        }

        #endregion

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.txtConversation = new System.Windows.Forms.TextBox();
            this.txtMessage = new System.Windows.Forms.TextBox();
            this.btnSend = new System.Windows.Forms.Button();
            this.lblTyping = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // txtConversation
            // 
            this.txtConversation.Location = new System.Drawing.Point(12, 12);
            this.txtConversation.Multiline = true;
            this.txtConversation.Name = "txtConversation";
            this.txtConversation.ReadOnly = true;
            this.txtConversation.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtConversation.Size = new System.Drawing.Size(360, 200);
            this.txtConversation.TabIndex = 0;
            // 
            // lblTyping
            // 
            this.lblTyping.Location = new System.Drawing.Point(12, 216);
            this.lblTyping.Name = "lblTyping";
            this.lblTyping.Size = new System.Drawing.Size(360, 16);
            this.lblTyping.Text = "Typing...";
            this.lblTyping.Visible = false;
            // 
            // txtMessage
            // 
            this.txtMessage.Location = new System.Drawing.Point(12, 236);
            this.txtMessage.Name = "txtMessage";
            this.txtMessage.Size = new System.Drawing.Size(279, 20);
            this.txtMessage.TabIndex = 1;
            // 
            // btnSend
            // 
            this.btnSend.Location = new System.Drawing.Point(297, 234);
            this.btnSend.Name = "btnSend";
            this.btnSend.Size = new System.Drawing.Size(75, 23);
            this.btnSend.TabIndex = 2;
            this.btnSend.Text = "Send";
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // frmChat
            // 
            this.AcceptButton = this.btnSend;
            this.ClientSize = new System.Drawing.Size(384, 268);
            this.Controls.Add(this.txtConversation);
            this.Controls.Add(this.lblTyping);
            this.Controls.Add(this.txtMessage);
            this.Controls.Add(this.btnSend);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Text = "frmChat";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmChat_FormClosed);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
