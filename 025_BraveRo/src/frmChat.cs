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

        #endregion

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
        /// Every IChatDataView member throws NotSupportedException, so a controller must not drive
        /// this form. Show(string) is an overload, so the parameterless Form.Show still displays
        /// it.
        /// </summary>
        public void Show(string userName)
        {
            throw new NotSupportedException();
        }

        public void UpdateView(string p_messageData)
        {
            throw new NotSupportedException();
        }

        public void UpdateTyping(bool p_isTyping)
        {
            throw new NotSupportedException();
        }

        public void SetController(IChatDataController p_chatController)
        {
            throw new NotSupportedException();
        }

        #endregion

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Text = "frmChat";
        }

        #endregion
    }
}
