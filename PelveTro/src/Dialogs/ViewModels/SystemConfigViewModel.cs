/*
 * Backs a page for editing a device's system settings: it loads name, contact, location,
 * description, object id and uptime from an ISystem snapshot, validates the three editable texts,
 * and writes changed ones back. The InitialValues setter stores the snapshot and fills the fields,
 * and IsPageDirty and AddDirtyValuestToSetList compare the current fields with that snapshot.
 * SetDirtyAttributes queues each changed value, sends one group request, and on success copies the
 * fields into the snapshot so later dirty checks start from the saved state. For a remote CPE with
 * a positive CpeId and a known sector, name and location changes are also queued on the sector's
 * Bts keyed by CpeId, and the Bts is sent as well.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using Telerik.Windows;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo;
using BraveRo.Helpers;

namespace PelveTro.Dialogs.ViewModels
{
    internal class SystemConfigViewModel : SystemConfigBase
    {
        /// <summary>
        /// Snapshot from the last load or successful save. It stays null until InitialValues
        /// receives an ISystem under the system page key, so every member that reads it depends on
        /// that having happened first.
        /// </summary>
        private ISystem m_initialValues;
        /// <summary>
        /// Resolved once at construction and may be null, so each use that mirrors values onto the
        /// Bts checks it first.
        /// </summary>
        private readonly ISector _sector;

        internal override bool IsPageDirty
        {
            get
            {
                // Recomputed on every read. Comparison is ordinal string Equals, so changing only
                // the case, say "site" to "Site", still marks the page dirty.
                m_isPageDirty = false;

                if (!m_siteName.Equals(m_initialValues.SysName))
                {
                    m_isPageDirty = true;
                }

                if (!m_sysContact.Equals(m_initialValues.SysContact))
                {
                    m_isPageDirty = true;
                }

                if (!m_sysLocation.Equals(m_initialValues.SysLocation))
                {
                    m_isPageDirty = true;
                }

                return m_isPageDirty;
            }
        }

        internal override bool ValidationEnabled
        {
            get { return m_beginValidation; }
            set
            {
                // Raising change notifications for the three bound properties makes the binding
                // query the indexer again, so messages appear or clear as soon as validation is
                // switched.
                m_beginValidation = value;
                NotifyOfPropertyChange(() => SiteName);
                NotifyOfPropertyChange(() => SysContact);
                NotifyOfPropertyChange(() => SysLocation);
            }
        }

        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                // A dictionary without the system page, or whose entry is not an ISystem, is
                // ignored and leaves the previous snapshot and fields as they were.
                if (!value.ContainsKey(BLConsts.eConfigPages.eSysPage))
                    return;

                var pageValues = value[BLConsts.eConfigPages.eSysPage] as ISystem;

                if (pageValues == null)
                    return;

                m_initialValues = pageValues;

                InitPageFields();
            }
        }

        internal override bool IsErrorOnPage
        {
            get
            {
                // validate siteName
                string tempValidationMessage = String.Empty;

                // Each field goes through the same ordered checks: general text, restricted
                // symbols, then the character check, which runs only when the value differs from
                // the snapshot and Unicode is not enabled, so a stored value is not flagged until
                // it is edited. The first failure returns true and its message is discarded.
                if (!UiHelper.TxtBoxValidation(SiteName, out tempValidationMessage))
                    return true;

                if (!UiHelper.TxtBoxRestrictedSymbolsValidation(SiteName, ref tempValidationMessage))
                    return true;

                if (!SiteName.Equals(m_initialValues.SysName) && !Settings.IsUnicodeEnabled && !UiHelper.UnicodeCharsValidation(SiteName, ref tempValidationMessage))
                {
                    return true;
                }

                // validate SysContact
                if (!UiHelper.TxtBoxValidation(SysContact, out tempValidationMessage))
                    return true;

                if (!UiHelper.TxtBoxRestrictedSymbolsValidation(SysContact, ref tempValidationMessage))
                    return true;

                if (!SysContact.Equals(m_initialValues.SysContact) && !Settings.IsUnicodeEnabled && !UiHelper.UnicodeCharsValidation(SysContact, ref tempValidationMessage))
                {
                    return true;
                }

                // validate SysLocation
                if (!UiHelper.TxtBoxValidation(SysLocation, out tempValidationMessage))
                    return true;

                if (!UiHelper.TxtBoxRestrictedSymbolsValidation(SysLocation, ref tempValidationMessage))
                    return true;

                if (!SysLocation.Equals(m_initialValues.SysLocation) && !Settings.IsUnicodeEnabled && !UiHelper.UnicodeCharsValidation(SysLocation, ref tempValidationMessage))
                {
                    return true;
                }

                return false;
            }
        }

        public bool CoordinatesVisiblity
        {
            get
            {
                // Only a direct CPE can hide the coordinates, and only when it lacks geo
                // information support; every other device type shows them.
                if (m_device is ICpeDirect)
                {
                    ICpeDirect cpeFunction;

                    cpeFunction = (ICpeDirect)m_device;

                    if (!cpeFunction.Support.GeoInformationSupported)
                        return false;
                }
                
                return true;
            }
        }

        public SystemConfigViewModel(IDevice device)
            : base(device)
        {
            _sector = IoC.Get<IDataAccess>().Sector;
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // The changed attributes must be queued before the group request is sent so that the
            // request carries them.
            AddDirtyValuestToSetList();

            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.DoSetAttributesGroupRequest, ((e) =>
            {
                // The snapshot is updated only on a non-null response without an error, but the
                // callback is called in every case, including with null.
                if (e != null && e.Error == null)
                {
                   UpdateInitialValues();
                }
                callback(e);
            }));

            // Update related Bts values
            if (m_device is ICpeRemote && ((ICpe)m_device).CpeId > 0 && (_sector != null))
            {
                // Sent with no callback right after the device request, without waiting for its
                // outcome, and whenever the CPE condition holds, even if neither name nor location
                // changed.
                _sector.Bts.SetDataRequest(BLConsts.eMPBLInterrupts.DoSetAttributesGroupRequest, null);
            }
           
        }

        protected override void InitPageFields()
        {
            // Null snapshot values become empty strings so the Equals comparisons and validation
            // always receive a string.
            Description = m_initialValues.SysDescription ?? String.Empty;
            ObjectId = m_initialValues.SysObjectId ?? String.Empty;
            SiteName = m_initialValues.SysName ?? String.Empty;
            SysContact = m_initialValues.SysContact ?? String.Empty;
            SysLocation = m_initialValues.SysLocation ?? String.Empty;
            
            var upTimeConvertor = new UpTimeConverter();
            // SysUpTime is formatted through UpTimeConverter with no target type, parameter or
            // culture, and the result is shown as text.
            LastPowerUp = upTimeConvertor.Convert(m_initialValues.SysUpTime, null, null, null).ToString();
        }

        internal override void UpdateInitialValues()
        {
            // Only the editable fields are copied back; afterwards IsPageDirty reads false until
            // the user edits again.
            m_initialValues.SysName = SiteName;
            m_initialValues.SysLocation = SysLocation;
            m_initialValues.SysContact = SysContact;
        }

        protected override void AddDirtyValuestToSetList()
        {
            // The device's own attributes are written at index 0, while the Bts copies of name and
            // location use the CPE's id as the index; a contact change is written to the device
            // only.
            if (!m_siteName.Equals(m_initialValues.SysName))
            {
                m_device.SetAttributeData(MibAttributes.SysName, m_siteName, 0);

                if (m_device is ICpeRemote && ((ICpe)m_device).CpeId > 0 && (_sector != null))
                {
                    _sector.Bts.SetAttributeData(MibAttributes.CpeNameInBts, m_siteName, ((ICpe)m_device).CpeId);
                }
            }

            if (!m_sysContact.Equals(m_initialValues.SysContact))
            {
                m_device.SetAttributeData(MibAttributes.SysContact, m_sysContact, 0);
            }

            if (!m_sysLocation.Equals(m_initialValues.SysLocation))
            {
                m_device.SetAttributeData(MibAttributes.SysLocation, m_sysLocation, 0);

                if (m_device is ICpeRemote && ((ICpe)m_device).CpeId > 0 && (_sector != null))
                {
                    _sector.Bts.SetAttributeData(MibAttributes.CpeLocationInBts, m_sysLocation, ((ICpe)m_device).CpeId);
                }
            }
        }

        #region IDataErrorInfo members
        /// <summary>
        /// Per-field message for the binding; it is empty while validation is disabled and for any
        /// column other than the three handled.
        /// </summary>
        public override string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled)
                    return String.Empty;

                m_isErrorOnPage = false;

                string tempValidationMessage = String.Empty;

                switch (columnName)
                {
                    // Each break inside a case leaves the switch, so the checks stop at the first
                    // failure and the message that check wrote is returned; the character check
                    // runs under the same snapshot and Unicode conditions as in IsErrorOnPage.
                    case "SiteName":
                        // validate siteName
                        if (!UiHelper.TxtBoxValidation(SiteName, out tempValidationMessage))
                            break;

                        if (!UiHelper.TxtBoxRestrictedSymbolsValidation(SiteName, ref tempValidationMessage))
                            break;

                        if (!SiteName.Equals(m_initialValues.SysName) && !Settings.IsUnicodeEnabled && !UiHelper.UnicodeCharsValidation(SiteName, ref tempValidationMessage))
                            break;

                        break;

                    case "SysContact":
                        // validate SysContact
                        if (!UiHelper.TxtBoxValidation(SysContact, out tempValidationMessage))
                            break;

                        if (!UiHelper.TxtBoxRestrictedSymbolsValidation(SysContact, ref tempValidationMessage))
                            break;

                        if (!SysContact.Equals(m_initialValues.SysContact) && !Settings.IsUnicodeEnabled && !UiHelper.UnicodeCharsValidation(SysContact, ref tempValidationMessage))
                            break;

                        break;
                    // Same three checks applied to the location field, mirroring the SiteName and
                    // SysContact cases.
                    case "SysLocation":
                        // validate SysLocation
                        if (!UiHelper.TxtBoxValidation(SysLocation, out tempValidationMessage))
                            break;

                        if (!UiHelper.TxtBoxRestrictedSymbolsValidation(SysLocation, ref tempValidationMessage))
                            break;

                        if (!SysLocation.Equals(m_initialValues.SysLocation) && !Settings.IsUnicodeEnabled && !UiHelper.UnicodeCharsValidation(SysLocation, ref tempValidationMessage))
                            break;

                        break;
                }

                return tempValidationMessage;
            }
        }
        #endregion
    }          
}
