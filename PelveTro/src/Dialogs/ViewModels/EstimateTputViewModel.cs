/*
 * Dialog that lets the user pick how long a throughput estimate should run and sends that request
 * to a base station. The constructor fixes the allowed range and step, starts at the minimum,
 * builds the title from the target device's name and settles which MAC address the request
 * carries. OkCommand packs the chosen time and that MAC into a CPE operation command and hands it
 * to DeviceMonitorViewModelBase.SetOperation. Its callback closes the dialog on success, or shows
 * a failure message and traces the error while leaving the dialog open.
 */
using System;
using System.Diagnostics;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    public class EstimateTputViewModel : Screen
    {
        /// <summary>
        /// Bounds and step in seconds: the picker runs from 30 to 86400 in steps of 10, so 30, 40,
        /// 50 and so on.
        /// </summary>
        private const int MIN_ESTIMATE_TPUT_TIME = 30;
        private const int MAX_ESTIMATE_TPUT_TIME = 86400;
        private const int INCREMENT_ESTIMATE_TIME = 10;

        private readonly IDevice m_device;
        private readonly IBts m_bts;

        private int m_estimateTime;
        private int m_minEstimateTputTime;
        private int m_maxEstimateTputTime;
        private int m_incrementEstimateTputTime;
        private const string m_suspendTimeText = "Estimate Tput time (sec)";
        private string m_windowTitle;
        private string m_deviceMacAddress;

        public int DesiredEstimateTputTime
        {
            get
            {
                return m_estimateTime;
            }
            set
            {
                m_estimateTime = value;
                NotifyOfPropertyChange(() => DesiredEstimateTputTime);
            }
        }

        public int MinEstimateTputTime { get { return m_minEstimateTputTime; } }

        public int MaxEstimateTputTime { get { return m_maxEstimateTputTime; } }

        public int IncrementEstimateTputTime { get { return m_incrementEstimateTputTime; } }

        public string EstimateTputTimeText { get { return m_suspendTimeText; } }

        public string WindowTitle
        {
            get { return m_windowTitle; }
            set
            {
                m_windowTitle = value;
                NotifyOfPropertyChange(()=>WindowTitle);
            }
        }

        /// <summary>
        /// Also used as the caption of the failure message box in OkCommand.
        /// </summary>
        private readonly string WINDOW_NAME = GlobalResource.genMsg_estimatedThroughputMenu;

        public string DbaPerformanceText
        {
            get { return "Activating this feature may influence\nthe performance of Dynamic Bandwidth Allocation"; }
        }

        public bool IsDbaSupported
        {
            // Both conditions must hold: the BTS must report Dynamic Bandwidth Allocation support
            // and must also be an IBtsSector.
            get { return m_bts.Support.DynamicBandwidthAllocation && m_bts is IBtsSector; }
        }

        public string HelpID
        {
            get { return GetType().ToString(); }
        }

        public EstimateTputViewModel(IBts bts, IDevice device = null)
        {
            m_bts = bts;
            // When no device is passed, the BTS itself is the target, so the title and MAC address
            // both come from it.
            m_device = device ?? bts;
            m_minEstimateTputTime = MIN_ESTIMATE_TPUT_TIME;
            m_maxEstimateTputTime = MAX_ESTIMATE_TPUT_TIME;
            m_incrementEstimateTputTime = INCREMENT_ESTIMATE_TIME;
            // The dialog opens at the lower bound, 30 s, before the user changes anything.
            DesiredEstimateTputTime = MinEstimateTputTime;

            WindowTitle = string.Format("{0} - {1}", WINDOW_NAME, m_device.Name);

            // Session ids "0" and "-1" get the all-ones MAC, which in Ethernet is the broadcast
            // address; any other session uses the product's MAC, or an empty string when that is
            // null.
            if (m_device.SessionId.Equals("0") || m_device.SessionId.Equals("-1"))
            {
                m_deviceMacAddress = "FFFFFFFFFFFF";
            }
            else
            {
                m_deviceMacAddress = m_device.Product.MacAddress ?? string.Empty;
            }
        }

        public void CancelCommand()
        {
            TryClose();
        }

        public void OkCommand()
        {
            // Sends to m_bts even when a separate device was given; that device only supplies the
            // name and MAC.
            DeviceMonitorViewModelBase.SetOperation(m_bts, r =>
                {
                    // A null response is checked first so r.Error is never read on null; on any
                    // failure the dialog stays open so the user can try again.
                    if (r == null || r.Error != null)
                    {
                        MessageBoxViewModel.Show(
                            GlobalResource.genMsg_SET_FAILED,
                            WINDOW_NAME,
                            MessageBoxButton.OK);
                        Trace.WriteLine("ERROR: Callback received with an Error. " + (r == null ? "No response." : Convert.ToString(r.Error.Exception)));
                    }
                    else
                    {
                        TryClose();
                    }
                }
                , new BLConsts.CpeOperationCmd()
                {
                    Operation = GlobalConsts.CpeOperation.OPERATION_ESTIMATED_TPUT,
                    MacAddress = m_deviceMacAddress,
                    Parameter = 3,
                    Time = DesiredEstimateTputTime
                });
        }
    }
}
