/*
 * Provides a fixed-size base page of 456 by 230 pixels whose pnlBase fills it with 8 pixels of
 * padding on every side, so content placed on pnlBase stays inside that margin. Derived pages
 * override the virtual hooks and can set the protected dirty flag and sub-wizard manager, which
 * IsDirty and SubWizardMgr expose read-only.
 */
using System.Drawing;
using System.Windows.Forms;
using BraveRo.Interfaces;

namespace BraveRo
{

    public class CPagePanel : UserControl
    {
        private const int PAGE_WIDTH = 456;
        private const int PAGE_HEIGTH = 230;
        private const int PAGE_DOCK_PADING = 8;
        
        protected bool m_isDirty;
        protected bool m_disposed;
        protected ISubWizardMgr m_pSubWizardMgr;
        
        public CPagePanel()
        {
            InitializeComponent();

            Size = new Size( PAGE_WIDTH, PAGE_HEIGTH );

            pnlBase.Dock = DockStyle.Fill;
            // Matches the designer's Padding(8), keeping children 8 pixels inside the page edge.
            pnlBase.DockPadding.All = PAGE_DOCK_PADING;
        }

        #region public properties
        public virtual bool IsDirty
        {
            get
            {
                return m_isDirty;
            }
        }

        /// <summary>
        /// The base returns false, so a page that does not override this reports failure to any
        /// caller testing the result.
        /// </summary>
        public virtual bool InitPageData()
        {
            return false;
        }

        /// <summary>
        /// Same default as InitPageData: without an override a page never validates.
        /// </summary>
        public virtual bool ValidatePageData()
        {
            return false;
        }

        protected virtual void AddHandlers()
        {

        }

        protected virtual void RemoveHandlers()
        {

        }

        #endregion
        public ISubWizardMgr SubWizardMgr
        {
            get
            {
                return m_pSubWizardMgr;
            }
        }

        #region Cleanups
 
 
        /// <summary>
        /// Releases designer components before the base control is disposed.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing && ( components != null ) )
            {
                components.Dispose();
            }

            base.Dispose( disposing );
        }



        #endregion

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.pnlBase = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // pnlBase
            // 
            this.pnlBase.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlBase.Location = new System.Drawing.Point(0, 0);
            this.pnlBase.Name = "pnlBase";
            this.pnlBase.Padding = new System.Windows.Forms.Padding(8);
            this.pnlBase.Size = new System.Drawing.Size(PAGE_WIDTH, PAGE_HEIGTH);
            this.pnlBase.TabIndex = 43;
            // 
            // CPagePanel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlBase);
            this.Name = "CPagePanel";
            this.Size = new System.Drawing.Size(PAGE_WIDTH, PAGE_HEIGTH);
            this.ResumeLayout(false);

        }


        #endregion

        public System.Windows.Forms.Panel pnlBase;
        private System.ComponentModel.IContainer components;
    }
}
