/*
 * Text box that masks what is typed with PASSWORD_CHAR and accepts at most 32 characters.
 * textAppearanceMode switches between masked and plain display.
 */
using System;
using System.Windows.Forms;

namespace WmuxCommonCS
{
    public class ctlPasswordTextBoxWrapper  :TextBox
    {
        private const int MAX_LENGTH = 32;            // maximum of password length
        /// <summary>
        /// Never assigned, so it holds the default char '\0'. A PasswordChar of '\0' turns masking
        /// off.
        /// </summary>
        private readonly char NO_PASSWORD_CHAR;      // no password char unicode value
        private readonly char PASSWORD_CHAR = Convert.ToChar(0x25CF);

        public ctlPasswordTextBoxWrapper()
        {
            try
            {
                this.PasswordChar = PASSWORD_CHAR;
                // MaxLength limits what the user can type or paste, not text set through code.
                this.MaxLength = MAX_LENGTH;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// shows or hides texts
        /// </summary>
        public void textAppearanceMode(bool p_showRealText)
        {
            try
            {
                // True shows the real text by setting the '\0' char, and false restores the mask.
                if (p_showRealText)
                {
                    this.PasswordChar = this.NO_PASSWORD_CHAR;
                }
                else
                {
                    this.PasswordChar = this.PASSWORD_CHAR;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
