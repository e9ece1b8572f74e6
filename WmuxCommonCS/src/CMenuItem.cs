using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;

namespace WmuxCommonCS
{
    /// <summary>
    /// we got some problems with the Menuitem properties.
    /// set the text is instable.
    /// this problem can be solved with deleting the menuitem which is set as autocollapse.
    /// 
    /// this item has the standard behavior of a menuitem.
    /// in addititione we provide MenuTextPrefix, MenuTextPostfix, MenuTextEnding propertiess
    /// integration hint: use this class instead of menu item
    /// </summary>
    public class CMenuItem : MenuItem
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Registers the item with the designer container so it is disposed with it.
        /// </summary>
        public CMenuItem(System.ComponentModel.IContainer Container) : this()
	    {
		    //
		    // Required for Windows.Forms Class Composition Designer support
		    //
		    Container.Add(this);
	    }

        //---------------------------------------------------------------------
        //  Atributes
        //---------------------------------------------------------------------
        /// <summary>
        /// text value of the menuitem
        /// </summary>
        private string m_menuTextPrefix = "";
        /// <summary>
        /// text value of the menuitem
        /// </summary>
        private string m_menuTextPostfix = "";
        /// <summary>
        /// text ending
        /// </summary>
        private string m_menuFullText = "";
        /// <summary>
        /// the text value which is added at the end of the property menu text
        /// </summary>
        private string m_menuTextEnding = "";

        //---------------------------------------------------------------------
        //  Constructor
        //---------------------------------------------------------------------
        public CMenuItem()
        {
            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();
            // All four text parts start empty.
            m_menuTextPrefix = "";
            m_menuTextPostfix = "";
            m_menuFullText = "";
            m_menuTextEnding = "";
        }
        /// <summary>
        /// clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion

        //---------------------------------------------------------------------
        //  Methods
        //---------------------------------------------------------------------
        /// <summary>
        /// MenuTextPrefix property of the control
        /// </summary>
        public string MenuTextPrefix
        {
            get
            {
                return m_menuTextPrefix;
            }
            set
            {
                try
                {
                    // Null is ignored and leaves the shown text as it was.
                    if (value != null)
                    {
                        m_menuTextPrefix = value;

                        // The visible text is always rebuilt from both parts and then passed
                        // through Text, which appends the ending. Prefix "Port ", postfix "3" and
                        // ending " ..." give "Port 3 ...".
                        m_menuFullText = m_menuTextPrefix + m_menuTextPostfix;
                        this.Text = m_menuFullText;
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
        }

        /// <summary>
        /// MenuTextPostfix property of the control
        /// </summary>
        public string MenuTextPostfix
        {
            get
            {
                return m_menuTextPostfix;
            }
            set
            {
                try
                {
                    if (value != null)
                    {
                        m_menuTextPostfix = value;

                        m_menuFullText = m_menuTextPrefix + m_menuTextPostfix;
                        this.Text = m_menuFullText;
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
        }

        /// <summary>
        /// always return postfix value.
        /// if post fix is empty return full text
        /// </summary>
        public new string Text
        {
            get
            {
                // Returns only the postfix when one is set; otherwise the full text, which already
                // carries the ending. This hides MenuItem.Text, so code holding a MenuItem
                // reference gets the base text instead.
                if ((m_menuTextPostfix != null) && (!m_menuTextPostfix.Equals("")))
                {
                    return m_menuTextPostfix;
                }
                else
                {
                    return m_menuFullText;
                }
            }
            set
            {
                try
                {
                    if (value != null)
                    {
                        // The ending is added on every set, so assigning the value read from
                        // MenuFullText appends it a second time.
                        value = value + m_menuTextEnding;
                        base.Text = value;
                        // Setting Text directly leaves prefix and postfix unchanged. The next
                        // prefix or postfix set rebuilds the text from them and drops this value.
                        m_menuFullText = value;
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }

            }
        }
    
        /// <summary>
        /// always return full text value
        /// </summary>
        public string MenuFullText
        {
            get
            {
                return m_menuFullText;
            }
           
        }
        /// <summary>
        /// text placed at the end of menu text
        /// </summary>
        public string MenuTextEnding
        {
            get
            {
                return m_menuTextEnding;
            }
            set
            {
                // Null is ignored. A new ending is used only from the next text update on; the
                // shown text is not rebuilt here.
                if(value != null)
                {
                    m_menuTextEnding = value;
                }
            }
        }
        
    }
}
