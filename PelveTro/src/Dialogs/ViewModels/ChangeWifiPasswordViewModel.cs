/*
 * Changes a device's Wi-Fi password using the shared change-password dialog and requires at least
 * eight characters. Once the base validation passes, OK writes the new password to the device and
 * requests a Wi-Fi restart unless the access point is disabled. It then submits the request with
 * SetCallback. The dialog closes from SetCallback after the device answers, not from OnOkPressed.
 */
using System;
using System.Diagnostics;
using System.Windows;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Reuses ChangePasswordView, which binds to the base class properties and commands.
    /// </summary>
    [UseView("ChangePasswordView")]
    internal class ChangeWifiPasswordViewModel : ChangePasswordBaseViewModel
    {
        private readonly IDevice _device;

        public ChangeWifiPasswordViewModel(IDevice device)
        {
            _device = device;
            // IsPasswordValid applies this minimum to all three fields, the current password
            // included.
            MinSize = 8;
        }

        #region validation

        /// <summary>
        /// Follows the base validation sequence, but a passing OK sends attributes to the device
        /// instead of closing. An exception during the sends is logged and leaves the dialog open.
        /// </summary>
        protected override void OnOkPressed()
        {
            try
            {
                _okPressed = true;
                ValidationEnabled = true;
                if (IsErrorOnPage)
                {
                    _okPressed = false;
                    return;
                }
                //the actual work is here where we set the SNMP  
                _device.SetAttributeData(MibAttributes.WifiPassword, NewPassword);
                // The restart attribute is written only when the access point is not in the
                // disabled status.
                if (_device.WiFiConfig.ApStatus != WmuxCommonCS.BLConsts.WiFiApStatuses.Disabled1)
                {
                _device.SetAttributeData(MibAttributes.WifiRestart, 1);
                }
                _device.SetDataRequest(WmuxCommonCS.BLConsts.eMPBLInterrupts.enMpblUiInteractionRequired, SetCallback);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                _okPressed = false;
            }
        }

        /// <summary>
        /// A null event, a null response or any error status other than NO_ERROR shows a failure
        /// box first. In every case TryClose is dispatched to the UI thread, so closing works
        /// whichever thread delivers the response.
        /// </summary>
        private void SetCallback(AsyncResponceEventArgs<IUIResponse> ev)
        {
            if (ev == null || ev.Responce == null || ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NO_ERROR)
            {
                MessageBoxViewModel.Show(GlobalResource.OperationFailed, DisplayName, MessageBoxButton.OK);
            }
            Dispatch.OnUiThread(new System.Action(TryClose));
        }

        protected override bool CheckCurrentPassword(out string errorMsg)
        {
            bool ok = false;
            errorMsg = String.Empty;
            try
            {
                string passwordExistNow = String.Empty;
                if (!(CurrentPassword.Equals(passwordExistNow)))
                {
                    errorMsg = GlobalResource.genMsg_WmuxPaswordOld;
                }
                else
                {
                    ok = true;
                }
                return ok;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }
        #endregion
    }
}
