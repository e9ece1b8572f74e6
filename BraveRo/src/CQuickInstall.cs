using System;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Diagnostics;
using WmuxCommonCS;
using WmuxBusinessLogic;

namespace BraveRo
{
    public class CQuickInstall
    {
        #region Members

        /// <summary>
        /// Static, so IsEnabled on every instance reports the most recent registry read made by any
        /// instance or by the static method.
        /// </summary>
        private static bool m_IsEnabled;
        public bool IsEnabled
        {
            get { return m_IsEnabled; }
        }

        /// <summary>
        /// Confirmation text for the switch to installation mode: the message constant, a blank
        /// line, then the question whether to continue. PromptQuickInstallAlert and
        /// InitQuickInstallMessageBox pick this or SWITCH_TO_ACTIVE by the action string.
        /// </summary>
        private string SWITCH_TO_INSTALL = GlobalConsts.MSG_BOX_QUICK_INSTALL_ACTIVE_TO_INSTALL_TEXT +
                                            System.Environment.NewLine +
                                            System.Environment.NewLine +
                                            GlobalResource.genMsg_IF_CONTINUE;

        private string SWITCH_TO_ACTIVE = GlobalConsts.MSG_BOX_QUICK_INSTALL_INSTALL_TO_ACTIVE_TEXT +
                                           System.Environment.NewLine +
                                           System.Environment.NewLine +
                                           GlobalResource.genMsg_IF_CONTINUE;
        #endregion
        #region Ctor
        public CQuickInstall()
        {
            // Reads the registry at construction, so a fresh instance reports the current setting
            // without another call.
            m_IsEnabled = IsQuickInstallEnabledViaReg();
        }
        #endregion

        #region Public Functions

        /// <summary>
        /// Check If Quick Install mode is permitted.
        /// </summary>
        /// <returns>IsEnable</returns>
        public static bool IsQuickInstallEnabledViaReg()
        {
            // An empty or null path skips every registry access and leaves the result false.
            string strRegPath = GlobalMethods.GetRegistryPath("");

            // Reset first, so every return path, including the empty-path one, reports false
            // unless "enabled" is found.
            m_IsEnabled = false;

            if (!string.IsNullOrEmpty(strRegPath))
            {
                string strGetRegValue_QuickInstall = string.Empty;

                bool CreateKeyFlag = false;

                // open key, if not succeed, try to create it if current user has permission.
                RegistryKey hkcuRegKey = Registry.CurrentUser.OpenSubKey(strRegPath);

                // try to open user registry key.
                if (hkcuRegKey != null)
                {
                    // The value is read as text, so a value of another registry type does not
                    // throw; only "enabled" turns the mode on.
                    strGetRegValue_QuickInstall = Convert.ToString(hkcuRegKey.GetValue("QuickInstall"));

                    // Convert.ToString turns a missing value into an empty string, and an empty
                    // value is treated the same way. Both send the lookup on to the machine-wide
                    // key.
                    if (string.IsNullOrEmpty(strGetRegValue_QuickInstall))
                    {
                        CreateKeyFlag = true;
                    }
                }
                else
                {
                    // A missing per-user key also falls back to the machine-wide key.
                    CreateKeyFlag = true;
                }

                // The per-user setting wins whenever it has any text; the machine-wide value is
                // read only when the per-user one is absent or empty. Example: no per-user value
                // and a machine-wide "enabled" gives true, while a per-user "disabled" gives false
                // even if the machine-wide value is "enabled".
                if (CreateKeyFlag)
                {
                    // try to open machine registry key.
                    RegistryKey lmRegKey = Registry.LocalMachine.OpenSubKey(strRegPath);

                    if (lmRegKey != null)
                    {
                        strGetRegValue_QuickInstall = Convert.ToString(lmRegKey.GetValue("QuickInstall"));
                    }
                }

                // Neither hive supplied a value.
                if (string.IsNullOrEmpty(strGetRegValue_QuickInstall))
                {
                    m_IsEnabled = false;
                    return m_IsEnabled;
                }
                else
                {
                    // Exact, case-sensitive match, so "Enabled" or "enabled " count as off.
                    if (strGetRegValue_QuickInstall.Equals("enabled"))
                    {
                        m_IsEnabled = true;
                    }
                    else
                    {
                        m_IsEnabled = false;
                    }
                }
            }

            // Also reached with false when the registry path was empty.
            return m_IsEnabled;
        }

        /// <summary>
        /// Change the Quick Install link state or the Quick Install active state according to the given input string
        /// </summary>
        /// <param name="p_action">The Action input name needed in order to activate actions</param>
        /// <param name="connectedIp">The connected Ip</param>
        public void ChangeLinkState(string p_action, string connectedIp)
        {
            bool isSucceed = true;
            // Starts true, and each precondition of the active switch can only turn it false.
            bool isContinue = true;

            //show the message pop-up
            if (!PromptQuickInstallAlert(p_action))
            {
                // On a cancelled, unanswered or failed confirmation nothing is changed.
                return;
            }

            // Runs after the confirmation, so the serial check is asked for only once the user has
            // agreed to the switch.
            if (!CanContinueInLocalMode(connectedIp))
            {
                return;
            }

            //checks for which menu has been pressed
            //if Install menu button has been pressed
            if (p_action == GlobalResource.frmMDITxt_mnuBtnQuickInstall)
            {
                // Installation mode: the local reflector gets OperationMode 1, the master
                // reflector is written with setObjData, and the local reflector is then
                // resynchronized. No precondition is checked on this path.
                Link.LocalSiteReflector.OperationMode = 1;
                isSucceed = Link.MasterSiteReflector.setObjData();
                Link.LocalSiteReflector.Resynchronize();
            }//if Active menu has been pressed
            else if (p_action == GlobalResource.frmMDITxt_mnuBtnQuickActive)
            {
                // Active mode needs a non-empty SSID in the link's basic details, whatever the
                // link type.
                isContinue = isContinue &&
                    !(Link.BasicDataObj.Details.SSID.Equals(string.Empty));
                // For a point-to-point link the desired rate index is reset to 0 on both sites,
                // remote before local. Each site is written at once, before the mode change below.
                if (Link.LinkType == GlobalConsts.eProjectType.PTP)
                {
                    Link.RemoteSiteReflector.DesiredRateIndex = 0;
                    isSucceed &= Link.RemoteSiteReflector.setObjData();
                    Link.LocalSiteReflector.DesiredRateIndex = 0;
                    isSucceed &= Link.LocalSiteReflector.setObjData();
                }
                else if (Link.LinkType == GlobalConsts.eProjectType.PMP)
                {
                    // For a point-to-multipoint link, both sites need an antenna type that is
                    // neither NONE nor NOT_DEFINED. Other link types only need the SSID.
                    isContinue = isContinue &&
                        !(Link.LocalSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.NONE) &&
                        !(Link.LocalSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.NOT_DEFINED) &&
                        !(Link.RemoteSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.NONE) &&
                        !(Link.RemoteSiteReflector.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.NOT_DEFINED);
                }
                // Both sites move to OperationMode 2, remote before local, only when every check
                // above held.
                if (isContinue)
                {
                    Link.RemoteSiteReflector.OperationMode = 2;
                    isSucceed &= Link.RemoteSiteReflector.setObjData();
                    Link.LocalSiteReflector.OperationMode = 2;
                    isSucceed &= Link.LocalSiteReflector.setObjData();
                }
                else
                {
                    // A failed precondition only shows a notice; no mode is written.
                    MessageBox.Show(GlobalResource.genMsgQuickInstallError, GlobalResource.genMsgQuickInstallTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
            else
            {
                // Logged to both the trace listeners and the error log, with no dialog.
                Trace.WriteLine("QUICK INSTALL ERROR: Incorrect Button name receaved.");
                ErrorLogger.addToLog("QUICK INSTALL ERROR: ", "Incorrect Button name receaved.");
                return;
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Prompt and QuickInstall alert.
        /// </summary>
        /// <param name="p_messageType">
        /// The message type.
        /// param must be GlobalResource.frmMDITxt_mnuBtnQuickActive or GlobalResource.frmMDITxt_mnuBtnQuickInstall
        /// </param>
        /// <returns>whether to continue with QuickInstall operation.</returns>
        private bool PromptQuickInstallAlert(string p_messageType)
        {
            // Starts false, so every path that does not end in OK declines, including an unknown
            // action.
            bool isContinue = false;

            try
            {
                DialogResult Result = DialogResult.None;

                // The box is looked up by name, so one instance is shared between calls.
                // InitQuickInstallMessageBox builds it only when the lookup finds none.
                MessageBoxEx msgbox = MessageBoxExManager.GetMessageBox("Quick Install");

                if (msgbox == null)
                {
                    msgbox = InitQuickInstallMessageBox(p_messageType);
                }

                if (msgbox != null)
                {

                    // The text is set on each call because a reused box may still hold the wording
                    // of the other action.
                    if (p_messageType.Equals(GlobalResource.frmMDITxt_mnuBtnQuickActive))
                    {
                        msgbox.Text = SWITCH_TO_ACTIVE;
                    }
                    else if (p_messageType.Equals(GlobalResource.frmMDITxt_mnuBtnQuickInstall))
                    {
                        msgbox.Text = SWITCH_TO_INSTALL;
                    }
                    else
                    {
                        // Any action other than the two menu strings declines without showing the
                        // box.
                        return isContinue;
                    }

                    Result = msgbox.Show();

                    // Cancel turns off the use of a saved response on this box; any other result
                    // turns it on.
                    if (Result == DialogResult.Cancel)
                    {
                        msgbox.UseSavedResponse = false;
                    }
                    else
                    {
                        msgbox.UseSavedResponse = true;
                    }

                    // Only OK lets the switch go ahead.
                    if (Result == DialogResult.OK)
                    {
                        isContinue = true;
                    }
                }

                msgbox = null;
                
                return isContinue;
            }
            catch (Exception ex)
            {
                // Any exception is logged and treated as a refusal.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }

        }

        /// <summary>
        /// initiate The QuickInstall Message Box
        /// </summary>
        /// <param name="p_massage">The application message needed to be displayed</param>
        private MessageBoxEx InitQuickInstallMessageBox(string p_massage)
        {
            try
            {
                // Registered under the same name PromptQuickInstallAlert looks up, so later calls
                // find this box.
                MessageBoxEx msgbox = MessageBoxExManager.CreateMessageBox("Quick Install");

                msgbox.AddButton(DialogResult.OK);
                msgbox.AddButton(DialogResult.Cancel);

                msgbox.Caption       = GlobalConsts.MSG_BOX_QUICK_INSTALL_NAME;
                msgbox.Icon          = UIConsts.MessageBoxExIcon.Information;
                msgbox.SaveResponseText = GlobalConsts.MSG_BOX_CLEAR_COUNTERS_RESPONSE_TEXT;

                // For an unrecognized action null is returned, which makes the caller decline.
                if (p_massage.Equals(GlobalResource.frmMDITxt_mnuBtnQuickActive))
                {
                    msgbox.Text = SWITCH_TO_ACTIVE;
                }
                else if (p_massage.Equals(GlobalResource.frmMDITxt_mnuBtnQuickInstall))
                {
                    msgbox.Text = SWITCH_TO_INSTALL;
                }
                else
                {
                    return null;
                }

                // Allows the user's answer to be saved and reused, with RegistryKeyPath set to the
                // path from GlobalMethods.getMessageBoxRegKeyPath.
                msgbox.AllowSaveResponse = true;
                msgbox.UseSavedResponse = true;
                msgbox.RegistryKeyPath = GlobalMethods.getMessageBoxRegKeyPath();

                return msgbox;
            }
            catch (Exception ex)
            {
                // Logged; the null result makes PromptQuickInstallAlert decline.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Asks the user if he allows transition to remote mode.
        /// </summary>
        /// <param name="connectedIp"></param>
        /// <returns>True if continue in local mode, else False</returns>
        private bool CanContinueInLocalMode(string connectedIp)
        {
            // Declared outside the try so the finally block can dispose of it on every path.
            frmSerialVerification frmSN = null;

            try
            {
                //local device
                if (connectedIp.Equals("255.255.255.255"))
                {
                    frmSN = new frmSerialVerification(Link.LocalSiteReflector.ODUObj.ODUSerialNumber);
                    frmSN.ShowDialog();
                    
                    if (frmSN.IsSerialValid)
                    {
                        return true;
                    }
                    return false;
                }
                
                // Any other address goes ahead without the serial check.
                return true;
            }
            catch (Exception ex)
            {
                // A null connectedIp throws on Equals and ends up here, which returns false.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            finally
            {
                // Also runs after the returns above, so the form is disposed whether the check
                // passed, failed or threw.
                if (frmSN != null)
                {
                    frmSN.Dispose();
                    frmSN = null;
                }
            }
        }    
        #endregion
    }
}
