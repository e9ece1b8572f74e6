/*
 * Builds the registry path under which message box answers are saved, from a company name and a
 * manager name. It also checks the text of a set of controls for characters outside ASCII.
 * ValidateUnicode walks the controls and tests each text with IsThisUnicode. On the first hit it
 * asks, through MessageUnicode, whether to continue; that method reuses a message box named
 * "Unicode Characters Detected" whose RegistryKeyPath comes from getMessageBoxRegKeyPath.
 */
using System;
using System.Windows.Forms;
using System.Text;
using Microsoft.Win32;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace BraveRo
{
    public class CRegional
    {
        #region Members


        /// <summary>
        /// Filled by the constructor. SeltaVelName becomes a path segment with its spaces removed,
        /// while LanmeraCompany is used as given.
        /// </summary>
        string SeltaVelName = "";
        string LanmeraCompany = "";

        const string REG_KEY_PREFIX = @"SOFTWARE\";
        const string REG_KEY_SLASH = @"\";
        const string REG_KEY_MSG_BOX_FOLDER_NAME = "MBSR";

        #endregion

        public CRegional(string ManagerName, string CompanyName)
        {
            SeltaVelName = ManagerName;
            LanmeraCompany = CompanyName;
        }

        /// <summary>
        /// Returns the message box registry path.
        /// </summary>
        /// <returns>The message box registry path</returns>
        public string getMessageBoxRegKeyPath()
        {
            try
            {
                string strRegKeyPath = "";
                string strForbiddenChar = "";
                
                string strMsgBoxFolderName = REG_KEY_MSG_BOX_FOLDER_NAME;

                // Only spaces are stripped; other characters pass through unchanged. Example:
                // company "C" and manager name "A B" give SOFTWARE\C\AB\MBSR. A null manager name
                // throws here, and the method returns an empty string.
                strForbiddenChar = SeltaVelName.Replace(" ", "");
                
                strRegKeyPath = REG_KEY_PREFIX + LanmeraCompany +
                                              REG_KEY_SLASH + strForbiddenChar +
                                              REG_KEY_SLASH + strMsgBoxFolderName;

                return strRegKeyPath;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return "";
            }
        }

        public bool ValidateUnicode(System.Collections.ICollection Controls, ref Control InvalidControl,
                                    ref string Msg, IWin32Window owner)
        {
            try
            {
                string text = string.Empty;
                Control thisControl = null;
                bool bUnicodeDisplayed = false;

                // Items may be TextBox controls or boxed KeyValuePair<string, ISNMPControl>
                // entries, so a dictionary of SNMP controls can be passed directly; anything else
                // is skipped.
                foreach (object control in Controls)
                {
                    if (control is TextBox)
                    {
                        text = (control as TextBox).Text;
                        thisControl = (control as Control);
                    }
                    else if (control is System.Collections.Generic.KeyValuePair<string, ISNMPControl>)
                    {
                        // The value must also be a Control, or the cast throws and the whole check
                        // returns false.
                        thisControl = (Control)((System.Collections.Generic.KeyValuePair<string, ISNMPControl>)control).Value;
                        text = ((ISNMPControl)thisControl).get_VarValue(0);
                    }
                    else
                    {
                        continue;
                    }

                    // The dialog appears at most once: after the user accepts it, later non-ASCII
                    // texts pass without a prompt.
                    if (!string.IsNullOrEmpty(text) && IsThisUnicode(text) && !bUnicodeDisplayed)
                    {
                        if (!MessageUnicode(owner))
                        {
                            // On refusal, the offending control and the alert text are handed back
                            // to the caller.
                            InvalidControl = thisControl;
                            Msg = GlobalConsts.MSG_BOX_UNICODE_ALERT_TTIP;

                            return false;
                        }
                        else
                        {
                            bUnicodeDisplayed = true;
                        }
                    }
                }

                // Reached when no text was non-ASCII, or when the user agreed to continue.
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // On an exception, the ref arguments keep whatever they held.
                return false;
            }
        }

        private bool MessageUnicode(IWin32Window owner)
        {
            try
            {
                bool isContinue = false;

                // One box is shared by name, and it is configured only when first created.
                MessageBoxEx msgbox = MessageBoxExManager.GetMessageBox("Unicode Characters Detected");

                if (msgbox == null)
                {
                    msgbox = MessageBoxExManager.CreateMessageBox("Unicode Characters Detected");

                    msgbox.AddButton(GlobalConsts.MSG_BOX_BUTTON_CONTINUE, DialogResult.OK);
                    msgbox.AddButton(DialogResult.Cancel);

                    msgbox.Icon = UIConsts.MessageBoxExIcon.Exclamation;
                    msgbox.SaveResponseText = GlobalConsts.MSG_BOX_RESPONSE_TEXT;
                    msgbox.Text = GlobalConsts.MSG_BOX_UNICODE_ALERT_WARN + System.Environment.NewLine + System.Environment.NewLine +
                        GlobalConsts.MSG_BOX_UNICODE_ALERT_SUGGEST;

                    msgbox.AllowSaveResponse = true;
                    msgbox.UseSavedResponse = true;
                    msgbox.RegistryKeyPath = getMessageBoxRegKeyPath();
                }

                // Set on every call, together with the caption, so they also apply to a box that
                // already existed.
                msgbox.SaveResponse = false;
                
                msgbox.Caption = GlobalConsts.MSG_BOX_UNICODE_ALERT_NAME;

                DialogResult Result = msgbox.Show(owner);

                if (Result == DialogResult.OK)
                {
                    isContinue = true;
                }

                else if (Result == DialogResult.Cancel)
                {
                    // Cancel clears any stored answer. Any result other than OK or Cancel also
                    // returns false.
                    msgbox.ResetSavedResponse();
                    isContinue = false;
                }

                return isContinue;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Check that that string is unicode or not
        /// </summary>
        /// <param name="unicodeString"></param>
        /// <returns></returns>
        private static bool IsThisUnicode(string unicodeString)
        {
            try
            {
                Encoding e = Encoding.Unicode;

                //We'll only compare test this using the ASCII encoding.
                Encoding unicode = Encoding.ASCII;

                // The ASCII encoding turns each character outside ASCII into '?', while UTF-16
                // little-endian puts the low byte of character i at index 2*i. Example: "a" gives
                // 0x61 in both, but "é" gives '?' in ASCII and 0xE9 in UTF-16, so it is reported.
                byte[] an1 = unicode.GetBytes(unicodeString);
                byte[] an2 = e.GetBytes(unicodeString);

                // Stops at the first mismatch. An empty string never enters the loop and gives
                // false.
                for (int iByte = 0; iByte <= (an1.GetLength(0) - 1); iByte++)
                {
                    if (an2[iByte * 2] != an1[iByte])
                    {
                        return true;
                    }
                }

                return false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }
    }
}
