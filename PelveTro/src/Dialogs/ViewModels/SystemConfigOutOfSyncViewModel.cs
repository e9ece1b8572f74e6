/*
 * Shows system configuration for a remote CPE whose details are out of sync, and allows only the
 * site name and location to be edited. Every other field shows a no-data placeholder. The
 * InitialValues setter takes its baseline from the device itself. Validation runs through the
 * indexer and through IsErrorOnPage. Changes are queued on the sector's BTS, keyed by the CPE's
 * id, and sent as a single attribute-set request.
 */
using System.Collections.Generic;
using Caliburn.Micro;
using LogoFX.Core;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal class SystemConfigOutOfSyncViewModel : SystemConfigBase
    {
        /// <summary>
        /// Placeholder text for the read-only fields this page cannot fetch.
        /// </summary>
        private readonly string _noDataAvailable = GlobalResource.frmSpectrumViewMsg_NoData;
        
        private IBts _bts;
        
        /// <summary>
        /// Baseline for dirty checks. The InitialValues setter captures it from the device, and
        /// UpdateInitialValues advances it.
        /// </summary>
        private string _initialName;
        private string _initialLocation;

        public SystemConfigOutOfSyncViewModel(IDevice device)
            : base(device)
        {
            // Writes go through the sector's BTS, not through the device itself.
            _bts = IoC.Get<IDataAccess>().Sector.Bts;
        }

        internal override bool IsPageDirty
        {
            get
            {
                m_isPageDirty = false;

                // m_siteName and m_sysLocation must be non-null here. InitPageFields ensures this
                // by substituting empty strings for a null baseline.
                if (!m_siteName.Equals(_initialName)) m_isPageDirty = true;
                if (!m_sysLocation.Equals(_initialLocation)) m_isPageDirty = true;

                return m_isPageDirty;
            }
        }

        internal override bool ValidationEnabled
        {
            get { return m_beginValidation; }
            set 
            { 
                m_beginValidation = value;
                // Raising change notifications for both fields makes bound views query the indexer
                // again, so errors appear or clear as validation is switched.
                NotifyOfPropertyChange(()=>SiteName);
                NotifyOfPropertyChange(()=>SysLocation);
            }
        }

        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                // The dictionary is ignored. The baseline comes from the device's current name and
                // location.
                _initialName = m_device.Name;
                _initialLocation = m_device.Location;

                InitPageFields();
            }
        }

        internal override bool IsErrorOnPage
        {
            get
            {
                string errorLabel = string.Empty;
                // Each check stops at the first failure. The forbidden site-name symbols apply to
                // both fields here.
                if (!m_siteName.TxtBoxValidation(out errorLabel)) return true;
                if (!m_siteName.TxtBoxRestrictedSymbolsValidation(ref errorLabel, DevicesConsts.ForbiddenSymbolsForSiteName)) return true;
                if (!m_sysLocation.TxtBoxValidation(out errorLabel)) return true;
                if (!m_sysLocation.TxtBoxRestrictedSymbolsValidation(ref errorLabel, DevicesConsts.ForbiddenSymbolsForSiteName)) return true;

                return false;
            }
        }

        internal override void SetDirtyAttributes(LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            // Only changed fields are queued, then MP_SET_ATTR is always sent. The baseline
            // advances only on an error-free response, and callback runs either way.
            AddDirtyValuestToSetList();
            _bts.SetDataRequest(BLConsts.eMPBLInterrupts.MP_SET_ATTR, e =>
                {
                    if (e != null && e.Error == null)
                    {
                        UpdateInitialValues();
                    }
                    
                    callback(e);
                });
        }

        internal override void UpdateInitialValues()
        {
            _initialName = SiteName;
            _initialLocation = SysLocation;
        }

        protected override void InitPageFields()
        {
            Description = _noDataAvailable;
            ObjectId = _noDataAvailable;
            SiteName = _initialName ?? string.Empty;
            SysContact = _noDataAvailable;
            SysLocation = _initialLocation ?? string.Empty;
            LastPowerUp = _noDataAvailable;
        }

        protected override void AddDirtyValuestToSetList()
        {
            if (!m_siteName.Equals(_initialName))
            {
            	// Attributes are addressed by the remote CPE's id, so m_device must be an
            	// ICpeRemote.
            	_bts.SetAttributeData(MibAttributes.CpeNameInBts, m_siteName, ((ICpeRemote)m_device).CpeId);
            }
            if (!m_sysLocation.Equals(_initialLocation))
            {
            	_bts.SetAttributeData(MibAttributes.CpeLocationInBts, m_sysLocation, ((ICpeRemote)m_device).CpeId);
            }
        }

        public override string this[string columnName]
        {
            get
            {
                // Until validation is enabled, every column reports no error.
                if (!ValidationEnabled)
                {
                    return string.Empty;
                }

                string errorLabel = string.Empty;
                m_isErrorOnPage = false;

                // errorLabel holds the message from the first failing check. Columns other than
                // these two return an empty string.
                switch(columnName)
                {
                    case "SiteName":
                        if (!SiteName.TxtBoxValidation(out errorLabel)) break;
                        if (!SiteName.TxtBoxRestrictedSymbolsValidation(ref errorLabel, null)) break;
                        break;

                    case "SysLocation":
                        if (!SysLocation.TxtBoxValidation(out errorLabel)) 
                            break;
                        SysLocation.TxtBoxRestrictedSymbolsValidation(ref errorLabel, null);
                        break;
                }
                return errorLabel;
            }
        }
    }
}
