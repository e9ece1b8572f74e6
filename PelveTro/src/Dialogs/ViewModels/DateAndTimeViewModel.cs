/*
 * Edits a device's NTP server address and time offset as one configuration page. InitialValues
 * takes the DateTime entry from the shared dictionary and copies it into the editable properties,
 * and IsPageDirty compares those properties against the stored values. SetDirtyAttributes sets
 * only the changed attributes and sends a single request. After a successful reply, the edited
 * values become the new initial ones. Address validation backs both IsErrorOnPage and the error
 * indexer.
 */
using System;
using System.Linq.Expressions;
using System.Net;
using System.Net.Sockets;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    class DateAndTimeViewModel : PageViewModel
    {
        #region Fields

        private string m_ntpServer;
        private int m_reqiredOffset;
        /// <summary>
        /// These are the values the page was loaded with. They stay null until InitialValues is
        /// assigned, so IsPageDirty and AddDirtyValuestToSetList depend on that assignment
        /// happening first.
        /// </summary>
        private IDateTime m_initialValues;

        #endregion

        #region Properties

        public IModel RunTimeSettings
        {
            get
            {
                return IoC.Get<IRuntimeSettings>();
            }
        }

        /// <summary>
        /// Besides returning the result, this caches it in m_isPageDirty, which SetDirtyAttributes
        /// checks without recomputing.
        /// </summary>
        internal override bool IsPageDirty
        {
            get
            {
                if (RequiredOffset != m_initialValues.Offset ||
                    !NtpServer.Equals(m_initialValues.IpNtpServer))
                    m_isPageDirty = true;
                else
                    m_isPageDirty = false;
                return m_isPageDirty;
            }
        }

        internal override bool IsErrorOnPage
        {
            get
            {
                string message;
                return (!IpValidation(NtpServer, out message));
            }
        }

        internal override bool ValidationEnabled
        {
            get
            {
                return m_beginValidation;
            }
            set
            {
                m_beginValidation = value;
                // Re-raising NtpServer's change notification makes a bound view query the error
                // indexer again.
                NotifyOfPropertyChange(() => NtpServer);
            }
        }

        internal override System.Collections.Generic.Dictionary<BLConsts.eConfigPages, LogoFX.Data.IModel> InitialValues
        {
            set
            {
                // The dictionary must contain a DateTime entry that implements IDateTime;
                // otherwise the lookup or the cast throws.
                m_initialValues = (IDateTime)value[BLConsts.eConfigPages.DateTime];
                InitPageFields();
            }
        }

        internal bool PcTimeChosen { get; set; }

        public bool ClockChanged { get; set; }

        public string NtpServer
        {
            get { return m_ntpServer; }
            set
            {
                m_ntpServer = value;
                NotifyOfPropertyChange(() => NtpServer);
            }
        }

        public int RequiredOffset
        {
            get { return m_reqiredOffset; }
            set
            {
                m_reqiredOffset = value;
                NotifyOfPropertyChange(() => RequiredOffset);
                NotifyOfPropertyChange(() => CurrentOffset);
            }
        }

        public int MaxOffset { get; set; }

        public int MinOffset { get; set; }

        /// <summary>
        /// Formats the offset in minutes as hh:mm with a sign; for example, -75 gives abs 75, then
        /// 75/60 = 1 and 75 - 60 = 15, producing "- 01:15".
        /// </summary>
        public string CurrentOffset
        {
            get
            {
                var abs = Math.Abs(RequiredOffset);
                var time = String.Format("{0:00}:{1:00}", abs / 60, (abs - (60 * (abs / 60))));
                return RequiredOffset < 0 ? "- " + time : time;
            }
        }
        public DateTime CurrentDateAndTime { get; set; }

        public ICommand ChangeTimeCommand
        {
            get
            {
                return ActionCommand<Object>.When(a => true).Do(a =>
                    {
                        IoC.Get<IWindowManager>().ShowDialog(
                            new ChangeDateAndTimeViewModel(m_device), null);
                    });
            }
        }


        #endregion


        public DateAndTimeViewModel(IDevice device)
            : base(device)
        {
            Name = GlobalResource.genDateTime;
            // ±1439 minutes is one minute short of a full day either way.
            MaxOffset = 1439;
            MinOffset = -1439;
            CurrentDateAndTime = DateTime.Now;
        }

        public void Clear()
        {
            NtpServer = "0.0.0.0";
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // This relies on m_isPageDirty from the last IsPageDirty read; ManagePage reads
            // IsPageDirty just before calling this.
            if (!m_isPageDirty)
                return;
            AddDirtyValuestToSetList();
            // The callback is always invoked, but the initial values are updated only on an
            // error-free reply.
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.SetIPParams,
                e =>
                    {
                        if (e != null && e.Error == null)
                            UpdateInitialValues();
                        callback(e);
                    });
        }

        protected override void InitPageFields()
        {
            NtpServer = m_initialValues.IpNtpServer ?? String.Empty;
            RequiredOffset = m_initialValues.Offset;
        }

        internal override void UpdateInitialValues()
        {
            m_initialValues.IpNtpServer = NtpServer;
            m_initialValues.Offset = RequiredOffset;
        }

        protected override void AddDirtyValuestToSetList()
        {
            // A changed address goes to the IPv4 or IPv6 server attribute according to its parsed
            // address family.
            if (NtpServer != m_initialValues.IpNtpServer)
            {
                IPAddress ipa;
                IPAddress.TryParse(NtpServer, out ipa);
                switch (ipa.AddressFamily)
                {
                    case AddressFamily.InterNetwork:
                        m_device.SetAttributeData(MibAttributes.NtpServerIp, NtpServer);
                        break;
                    case AddressFamily.InterNetworkV6:
                        m_device.SetAttributeData(MibAttributes.NtpServerIpv6, NtpServer);
                        break;
                }
            }
            if (RequiredOffset != m_initialValues.Offset)
                m_device.SetAttributeData(MibAttributes.NtpOffset, RequiredOffset);
        }

        /// <summary>
        /// IPv4 text must have four dotted parts and must not be the broadcast address. For
        /// example, "10.0.0" parses as an address but has only three parts, so it is rejected. IPv6
        /// is accepted once it parses.
        /// </summary>
        private bool IpValidation(string ip, out string errMessage)
        {
            errMessage = String.Empty;
            IPAddress ipa;
            if (!IPAddress.TryParse(ip, out ipa))
            {
                errMessage = GlobalResource.frmLoginMsg_InvalidIp;
                return false;
            }
            switch (ipa.AddressFamily)
            {
                case AddressFamily.InterNetwork:
                    if (String.IsNullOrEmpty(ip) || ip.Split('.').Length < 4 ||
                        !IPAddress.TryParse(ip, out ipa) || ip.Equals("255.255.255.255"))
                    {
                        errMessage = GlobalResource.frmLoginMsg_InvalidIp;
                        return false;
                    }
                    break;
                case AddressFamily.InterNetworkV6:
                    break;
            }
            return true;
        }


        #region IDataErrorInfo

        public override string Error
        {
            get { return String.Empty; }

        }

        /// <summary>
        /// Only the NtpServer column can yield a message; every other name returns an empty string.
        /// </summary>
        public override string this[string columnName]
        {
            get
            {
                var result = string.Empty;
                switch (columnName)
                {
                    case "NtpServer":
                        IpValidation(NtpServer, out result);
                        break;
                }
                return result;
            }
        }

        #endregion
    }
}
