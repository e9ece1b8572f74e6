using System;
using System.ComponentModel;
using WmuxCommonCS;

namespace WmuxSnmpMng
{
    /// <summary>
    /// SSIDTextBox
    /// </summary>
    public class SSIDTextBox: TextBoxSNMP
    {

#pragma warning disable 0414
        /// <summary>
        /// Fixed 8-character prefix. get_VarValue adds it and Validate strips it, so the two must
        /// agree on this length.
        /// </summary>
        private string sHiddenPart = "SELUCREH";
#pragma warning restore 0414

       /// <summary>
       /// get VarValue
       /// </summary>
       /// <param name="Index">Index</param>
       /// <returns>string</returns>
        public override string get_VarValue(int Index)
        {
            // Prepends the prefix to the visible text. Example: Text "net1" gives a 12-character
            // value made of the prefix then "net1".
            return sHiddenPart+this.Text;
        }
        /// <summary>
        /// Set VarValue
        /// </summary>
        /// <param name="Index">Index</param>
        /// <param name="Value">string</param>
        public override void set_VarValue(int Index, string Value)
        {
            // The value is filtered through Validate before display. Assigning Text raises
            // TextChanged in the base class, which marks the control dirty.
            this.Text = Validate(Value);
        }
        /// <summary>
        /// get vlaue string
        /// </summary>
        /// <returns>string</returns>
        public override string get_VarValue()
        {
            // Redirects to the overridden indexed form so the prefix is applied on this path too.
            return get_VarValue(-1);
        }

        /// <summary>
        /// set value of vlaue string
        /// </summary>
        /// <param name="Value">string</param>
        public override void set_VarValue(string Value)
        {
            // Redirects to the overridden indexed form so Validate also runs on this path.
            set_VarValue(-1, Value);
        }

        #region Component Designer generated code
        /// <summary>
        /// SSIDTextBox Constructor
        /// </summary>
        /// <param name="Container">IContainer</param>
        public SSIDTextBox(IContainer Container)
            : this()
        {
            // Adds this control to the designer container for disposal with it.
            Container.Add(this);
        }

        /// <summary>
        /// SSIDTextBox Constructor
        /// </summary>
        public SSIDTextBox()
        {
            //This call is required by the Component Designer.
            InitializeComponent();
        }

        //Component overrides dispose to clean up the component list.
        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Component Designer
        // It can be modified using the Component Designer.  Do not modify it
        // using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion


        #region Private Methods
        /// <summary>
        /// Value must not be null, because Length is read first. Values without the prefix pass
        /// through unchanged.
        /// </summary>
        private string Validate(string sValue)
        {
            // Stored as long only for the comparisons below. Substring still takes int positions.
            long slength = sValue.Length;

            // The prefix may be found anywhere in the value, but the cut below always drops the
            // first 8 characters.
            if (sValue.IndexOf(sHiddenPart) != (-1))
            {
                // Example with the prefix: 8 characters or fewer gives ""; 20 characters gives
                // characters 8 to 19; 45 characters gives the 32 characters from 8 to 39, so the
                // result is never longer than 32.
                if (slength <= 8)
                    return "";
                else if (slength > 40)
                    return (sValue.Substring(8, 32));
                else
                    return (sValue.Substring(8));

            }
            else
                return sValue;

        }
        #endregion

    }

}
