/*
 * Drives the link suspend dialog, where the user picks how long a CPE's link should be suspended
 * and sends that choice to its BTS. The time is bounded and stepped by constants exposed to the
 * view and starts at the minimum. The warning text names the BTS and the CPE by their runtime
 * titles. OK sends a suspend operation for the CPE's MAC address through the BTS and closes the
 * dialog only on success; Cancel simply closes it.
 */
using System.Diagnostics;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using BraveRo.Dialogs.ViewModels;
using Caliburn.Micro;
using PelveTro.MainScreen.ViewModels;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using LogoFX.Async;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Appears only in case the link disconnects this ViewModel responsible for 
    /// opening "link suspend" dialog and perform the relevant action
    /// </summary>
    public class LinkSuspendViewModel : Screen
    {
        #region Constants

            /// <summary>
            /// The view's range is 10 to 2500 in steps of 10, and the value sent is this time
            /// divided by 10.
            /// </summary>
            private const int MIN_SUSPEND_TIME = 10;
            private const int MAX_SUSPEND_TIME = 2500;
            private const int INCREMENT_SUSPEND_TIME = 10;

        #endregion

        #region Members

            private readonly ICpe m_cpe;
            private readonly IBts m_bts;
            private int m_suspendTime;

        #endregion

        #region Properties

            public int DesiredSuspendTime
            {
                get { return m_suspendTime; }
                set
                {
                    m_suspendTime = value;
                    this.NotifyOfPropertyChange(()=>DesiredSuspendTime);
                }
            }
            public int MinSuspendTime
            {
                get
                {
                    return MIN_SUSPEND_TIME;
                }
            }
            public int MaxSuspendTime
            {
                get
                {
                    return MAX_SUSPEND_TIME;
                }
            }
            public int IncrementSuspendTime
            {
                get
                {
                    return INCREMENT_SUSPEND_TIME;
                }
            }
            public string SuspendTimeText
            {
                get { return GlobalResource.LinkSuspendTimeText; }
            }
            public string WarningMessageText
            {
                get
                {
                    // The BTS title fills the first placeholder of the resource format and the CPE
                    // title the second.
                    return string.Format(
                        GlobalResource.LinkSuspendWarningMsg,
                        IoC.Get<IRuntimeSettings>().GetDeviceTitle(m_bts),
                        IoC.Get<IRuntimeSettings>().GetDeviceTitle(m_cpe));
                }
            }

        #endregion

        #region ctor

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="bts"></param>
            /// <param name="cpe"></param>
            public LinkSuspendViewModel(IBts bts, ICpe cpe)
            {
                m_cpe = cpe;
                m_bts = bts;
                // Starting at the minimum keeps the initial value inside the range.
                DesiredSuspendTime = MinSuspendTime;
            }
        #endregion

        #region MemberFunctions

        protected override void OnActivate()
        {
            DisplayName = GlobalResource.LinkSuspendTitle;
            // Only a remote CPE adds its name to the title.
            if (m_cpe is ICpeRemote)
            {
                DisplayName += " - " + m_cpe.Name;
            }
        }
        /// <summary>
        /// Calls the "window" part of Cancel action
        /// </summary>
        public void Cancel()
        {
            TryClose();
        }
        /// <summary>
        /// Calls the "window" part of Ok action
        /// Sends the CpeOperationCmd command to BTS 
        /// </summary>
        public void OkAndClose()
        {
            // Integer division scales the chosen time down by ten before sending: 250 becomes 25,
            // and a value such as 255 entered off the step is truncated to 25.
            var x = DesiredSuspendTime / 10;

            var cmd = new CpeOperationCmd()
                          {
                              Operation = GlobalConsts.CpeOperation.SUSPEND,
                              MacAddress = m_cpe.Product.MacAddress ?? string.Empty,
                              Parameter = x
                          };
            DeviceMonitorViewModelBase.SetOperation(m_bts, (e) =>
                                                               {
                                                                   // A missing response, or one with an error, leaves
                                                                   // the dialog open after the failure message so the
                                                                   // user can retry or cancel.
                                                                   if ((e == null)||(e.Error!=null))
                                                                   {
                                                                       MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, GlobalResource.LinkSuspendTitle);
                                                                       Trace.WriteLine("ERROR: Callback received with an Error.");
                                                                   }
                                                                   else
                                                                   {
                                                                       TryClose();
                                                                   }
                                                               }
                                                      , cmd);


        }
        #endregion
    }



}
