/*
 * System page of the device dialog, editing sector name, location and link password and hosting a
 * sector-id sub-control. The InitialValues setter picks the system entry, keeps it as the snapshot
 * and fills the fields; FindDirtyAttrebutes compares fields and sub-control against that snapshot
 * and, when asked, queues each changed attribute on the device. SetDirtyAttributes sends the
 * queued set and, on success, UpdateInitialValues copies the fields back into the snapshot so the
 * page reads clean. The same rules run twice: IsErrorOnPage checks the whole page, and the
 * IDataErrorInfo indexer gives per-field messages once ValidationEnabled is on.
 */
#region

using System;
using System.Collections.Generic;
using System.Windows.Input;
using LogoFX.Data;
using PelveTro.Dialogs.ViewModels.Pages;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using BrireNor;
using Microsoft.Win32;

#endregion

namespace PelveTro.Dialogs.ViewModels
{
    internal class SystemViewModel : PageViewModel
    {
        private string m_sectorName;
        public string SectorName
        {
            get { return m_sectorName; }
            set
            {
                m_sectorName = value;
                NotifyOfPropertyChange(() => SectorName);
            }
        }

        private string m_location;
        public string Location
        {
            get { return m_location; }
            set
            {
                m_location = value;
                NotifyOfPropertyChange(() => Location);
            }
        }

        private string m_linkPassword;
        public string LinkPassword
        {
            get { return m_linkPassword; }
            set
            {
                m_linkPassword = value;
                NotifyOfPropertyChange(() => LinkPassword);
            }
        }

        public SectorIdViewModel SectorIdControl { get; set; }

        public string BsaRecommendation {get; private set;}

        public bool IsBsaRecommendationVisible { get; private set; }

        /// <summary>
        /// Snapshot of the values last read or applied; dirty checks and the unicode rule compare
        /// against it, so InitialValues must be set before most members are used.
        /// </summary>
        private ISystem m_initialValues;

        internal override bool IsPageDirty
        {
            get { return FindDirtyAttrebutes(); }
        }

        /// <summary>
        /// The sector-id control shows its validation only when it has an error. Each field then
        /// runs its checks in order, and the first failure marks the page as having an error.
        /// </summary>
        internal override bool IsErrorOnPage
        {
            get
            {
                string errorMessage;
                bool isValidSectorId = SectorIdControl.HaveError;
                SectorIdControl.ValidationEnabled = isValidSectorId;

                if (isValidSectorId)
                {
                    return true;
                }

                // && binds tighter than ||, so the unicode check is one term that applies only
                // when the name differs from the snapshot and unicode is disabled; an unchanged
                // name is never rejected by it.
                if (!UiHelper.TxtBoxValidation(SectorName, out errorMessage)
                   || !UiHelper.DefaultNameAvoidValidation(SectorName,"Name", ref errorMessage)
                   || !UiHelper.TxtBoxRestrictedSymbolsValidation(SectorName, ref errorMessage, restrictedSymbols:null)
                   || !SectorName.Equals(m_initialValues.SysName) && !Settings.IsUnicodeEnabled && !UiHelper.UnicodeCharsValidation(SectorName, ref errorMessage))
                {
                    return true;
                }

                if (!UiHelper.TxtBoxValidation(Location, out errorMessage)
                   || !UiHelper.DefaultNameAvoidValidation(Location, "Location", ref errorMessage)
                   || !UiHelper.TxtBoxRestrictedSymbolsValidation(Location, ref errorMessage, restrictedSymbols: null)
                   || !Location.Equals(m_initialValues.SysLocation) && !Settings.IsUnicodeEnabled && !UiHelper.UnicodeCharsValidation(Location, ref errorMessage))
                {
                    return true;
                }

                // The password gets only the basic text-box check.
                if (!UiHelper.TxtBoxValidation(LinkPassword, out errorMessage))
                {
                    return true;
                }

                return false;
            }
            
        }

        /// <summary>
        /// Raising change for the three bound fields makes WPF re-query the indexer, so switching
        /// validation shows or clears their messages at once; the sector-id control follows the
        /// same switch.
        /// </summary>
        internal override bool ValidationEnabled
        {
            get { return m_beginValidation; }
            set
            {
                m_beginValidation = value;
                NotifyOfPropertyChange(() => SectorName);
                NotifyOfPropertyChange(() => Location);
                NotifyOfPropertyChange(() => LinkPassword);

                SectorIdControl.ValidationEnabled = value;
            }
        }

        /// <summary>
        /// A dictionary without a system entry, or whose entry is not an ISystem, is ignored and
        /// the fields keep their values; otherwise the entry becomes the snapshot and fills the
        /// fields.
        /// </summary>
        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                if (!value.ContainsKey(BLConsts.eConfigPages.eSystem))
                {
                    return;
                }

                var initialDictValue = value[BLConsts.eConfigPages.eSystem] as ISystem;
                if (initialDictValue == null)
                {
                    return;
                }

                m_initialValues = initialDictValue;
                InitPageFields();
            }
        }

        /// <summary>
        /// Point-to-point BTS devices label the field as a link, other devices as a sector.
        /// </summary>
        public string TitleForName
        {
            get
            {
                if (!(Model is IBtsPtp))
                {
                    return GlobalResource.SectorTxt + " Name";
                }
                return GlobalResource.frmMDIMsg_Link + " Name";
            }
        }

        /// <summary>
        /// Always enabled; opens a modal password dialog for the device, building a new command on
        /// each read.
        /// </summary>
        public ICommand ChangeLinkPasswordCommand
        {
            get
            {
                return ActionCommand<object>.When((a) => true).Do((a) =>
                                                        {
                                                            IoC.Get<IWindowManager>().ShowDialog(new ChangeLinkPasswordViewModel(m_device));

                                                        });
            }
        }

        /// <summary>
        /// The dialog is chosen from the data layer's type on each read: a PTP data layer gets the
        /// PTP coordinates dialog, any other the BTS one. GPS is offered unless the GPS state is
        /// Disabled, and the command is enabled while the device is set.
        /// </summary>
        public ICommand ChangeCoordinatesCommand
        {
            get
            {
                Action ptpCommand = () =>
                    {
                        var vm = new PtpCoordinatesViewModel(m_device, false)
                        {
                            IsGpsEnabled =
                                m_device.GeoInformation.GpsState != GpsStates.Disabled
                        };

                        IoC.Get<IWindowManager>().ShowDialog(vm);
                    };

                Action btsCommand = () =>
                    {
                        var vm = new CoordinatesViewModel(m_device, false)
                        {
                            IsGpsEnabled =
                                m_device.GeoInformation.GpsState != GpsStates.Disabled
                        };

                        IoC.Get<IWindowManager>().ShowDialog(vm);
                    };

                Action jobPtp = (IoC.Get<IDataAccess>().DataLayer is IPtpDataLayer) ? ptpCommand : btsCommand;

                return ActionCommand.When(() => m_device != null).Do(jobPtp);
            }
        }
        #region Constructors

        public SystemViewModel(IDevice device)
            : base(device)
        {
            SectorIdControl = new SectorIdViewModel(device)
            {
                IsSectorIdVisible = true,
                IsSmallControl = true,              
                IsActivationWizard = true
            };

            // The azimuth recommendation shows only for BTS devices whose antenna connection type
            // is unknown; where BSA mode is supported, BSA operation must also not be disabled.
            // The casts assume each such device implements IHaveAntenna and throw otherwise.
            if (device is IBts)
            {
                if(device.Support.BsaModeSupported) 
                {
                    if (device.GlobalData.BsaOperationMode != BsaOperationModes.Disabled && ((IHaveAntenna)device).Antenna.AntennaConnectionType == eAntennaConnectionType.eUnknown)
                    {
                        BsaRecommendation = GlobalResource.BsaAzimuthRecommendation;
                        IsBsaRecommendationVisible = true;
                    }
                }
                else
                {
                   if(((IHaveAntenna)device).Antenna.AntennaConnectionType == eAntennaConnectionType.eUnknown)
                   {
                       BsaRecommendation = GlobalResource.BsaAzimuthRecommendation;
                       IsBsaRecommendationVisible = true;
                   }
                }

             
            }
        }

        #endregion


        /// <summary>
        /// Validation starts off, so a freshly shown page displays no errors until the dialog
        /// enables it.
        /// </summary>
        protected override void OnViewLoaded(object view)
        {
            ValidationEnabled = false;

            Name = "System";
            base.OnViewLoaded(view);
        }

        /// <summary>
        /// Re-bases the snapshot on the current name and location so the next dirty check finds
        /// them clean; the sector-id control re-bases its own values.
        /// </summary>
        internal override void UpdateInitialValues()
        {
            SectorIdControl.UpdateInitialValues();
           

            m_initialValues.SysName = m_sectorName;
            m_initialValues.SysLocation = m_location;
        }

        /// <summary>
        /// Queues the changed attributes, then sends them in one config-changed request. The
        /// snapshot moves forward only when a response arrives without error, so a failed apply
        /// leaves the page dirty; the response reaches the callback in both cases.
        /// </summary>
        internal override void SetDirtyAttributes(LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            if (FindDirtyAttrebutes(true))
            {
                m_device.SetDataRequest(BLConsts.eMPBLInterrupts.eConfigChanged, (e) =>
                {
                    if (e != null && e.Error == null)
                    {
                        UpdateInitialValues();
                    }
                    callback(e);
                });
            }
        }

        /// <summary>
        /// Nulls become empty strings, which the later Equals calls and validators rely on. The
        /// network-id mode is used only when the device supports network ids and is not
        /// point-to-point.
        /// </summary>
        protected override void InitPageFields()
        {
            SectorName = m_initialValues.SysName ?? string.Empty;
            Location = m_initialValues.SysLocation ?? string.Empty;
            LinkPassword = m_initialValues.LinkPassword ?? string.Empty;

            SectorIdControl.FullSectorId = m_initialValues.SectorId ?? string.Empty;
            SectorIdControl.Mode = (m_device.Support.NetworkId && !(m_device is IBtsPtp))
                                   ? SectorIdModes.eNetworkIdChange
                                   : SectorIdModes.eNoSectorId;
        }

        /// <summary>
        /// Recomputes the dirty flag from scratch on each call; with the argument true it also
        /// queues every changed attribute. The link password is not compared. Example: name
        /// changed, location untouched gives true, with only SysName queued.
        /// </summary>
        protected bool FindDirtyAttrebutes(bool isAddToQueueRequired = false)
        {
            m_isPageDirty = false;
            if (SectorIdControl.IsDirty)
            {
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.SectorId, SectorIdControl.FullSectorId);
                }
                m_isPageDirty = true;
            }

            if (m_sectorName != m_initialValues.SysName)
            {
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.SysName, m_sectorName);
                }
                m_isPageDirty = true;
            }

            if (m_location != m_initialValues.SysLocation)
            {
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.SysLocation, m_location);
                }
                m_isPageDirty = true;
            }

            return m_isPageDirty;

        }

        #region IDataErrorInfo implementation

        public override string Error
        {
            get { return string.Empty; }
        }

        /// <summary>
        /// Returns nothing while validation is off. For name and location the conditions run only
        /// for the message they leave in errorString, which is the first failing check's because ||
        /// stops there; only the password case sets m_isErrorOnPage, which each call first resets
        /// to false.
        /// </summary>
        public override string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled)
                    return String.Empty;

                m_isErrorOnPage = false;
                var errorString = string.Empty;

                switch (columnName)
                {
                    case ("SectorName"):
                        if (!UiHelper.TxtBoxValidation(SectorName, out errorString)
                            || !UiHelper.DefaultNameAvoidValidation(SectorName, "Name", ref errorString)
                            || !UiHelper.TxtBoxRestrictedSymbolsValidation(SectorName, ref errorString, restrictedSymbols: null)
                            || !SectorName.Equals(m_initialValues.SysName)
                            && !Settings.IsUnicodeEnabled
                            && !UiHelper.UnicodeCharsValidation(SectorName,
                                                                    ref errorString))
                        {
                        }
                        break;
                    case ("Location"):
                        if (!UiHelper.TxtBoxValidation(Location, out errorString)
                            || !UiHelper.DefaultNameAvoidValidation(Location, "Location", ref errorString)
                            || !UiHelper.TxtBoxRestrictedSymbolsValidation(Location, ref errorString, restrictedSymbols: null)
                            || !Location.Equals(m_initialValues.SysLocation)
                            && !Settings.IsUnicodeEnabled
                            && !UiHelper.UnicodeCharsValidation(Location,
                                                                    ref errorString))
                        {
                        }
                        break;
                    case ("LinkPassword"):
                        m_isErrorOnPage = !UiHelper.TxtBoxValidation(LinkPassword, out errorString);
                        break;
                }


                return errorString;
            }
        }
        #endregion
    }
}
