/*
 * Edits the mobility page of a BTS device: the maximum handover distance plus, on devices that
 * support it, RSS handover thresholds, alongside a mobility-levels table. The constructor picks
 * one of three table variants from the device's support flags and subscribes to mobility-type
 * changes. The InitialValues setter must run first: it stores the baseline that every dirty check
 * and save reads. Saving happens in two steps. FindDirtyAttributes(true) queues the changed values
 * on the device, and SetDirtyAttributes sends them. The page also exports the current mobility
 * settings to a file chosen by the user.
 */
using System;
using System.IO;
using System.Windows.Controls;
using Caliburn.Micro;
using Microsoft.Win32;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using System.Windows.Input;
using LogoFX.ViewModels;
using LogoFX.Infra;

namespace PelveTro.Dialogs.ViewModels
{
    public class MobilityBtsViewModel : MobilityViewModelBase
    {
        #region Fields
        private int _maxDistance;

        /// <summary>
        /// These are the bounds shown in the tooltip. InitPageFields scales the maximum by 1000 for
        /// MaxDistanceRange, so 40 becomes 40000.
        /// </summary>
        const double MIN_DISTANCE = 2;
        const double MAX_DISTANCE = 40;
        
        /// <summary>
        /// Baseline taken from the MobilityPage entry of InitialValues. Dirty checks compare
        /// MaxDistance against it and UpdateInitialValues writes back into it, so it must be set
        /// before either runs.
        /// </summary>
        private IGlobalDataBts _initialValues;
        
        private MobilityLevelsTableBase _mobilityLevelsTable;
        /// <summary>
        /// Stays null unless the device supports RSS for mobility. The rest of the class checks it
        /// for null instead of re-reading the support flag.
        /// </summary>
        private RssHoSyncLossThresholdViewModel _rssHoThresholds;

        private IConfigurationPagesService _configurationPagesService;
        #endregion

        public MobilityBtsViewModel(IBts device, BtsPageDataHelper sharedDataHelper)
            : base(device)
        {
            SharedDataHelper = sharedDataHelper;

            // Only one table variant is created. Gen4 takes priority over dynamic bandwidth
            // allocation, and the plain table is the fallback.
            if (device.Support.Gen4Supported)
            {
                _mobilityLevelsTable = new MobilityLevelsTableBtsGen4ViewModel(device)
                {
                    SetBusyWaitVal = a =>
                    {
                        if (SetBusyWaitVal != null)
                        {
                            SetBusyWaitVal(a);
                        }
                    }
                };
            }
            else if (device.Support.DynamicBandwidthAllocation)
            {
                _mobilityLevelsTable = new MobilityLevelsTableBtsDbaViewModel(device)
                    {
                        SetBusyWaitVal = a =>
                        {
                            if (SetBusyWaitVal != null)
                            {
                                SetBusyWaitVal(a);
                            }
                        }
                    };
            }
            else
            {
                _mobilityLevelsTable = new MobilityLevelsTableBtsViewModel(device)
                {
                    SetBusyWaitVal = a =>
                    {
                        if (SetBusyWaitVal != null)
                        {
                            SetBusyWaitVal(a);
                        }
                    }
                };
            }

            // The tooltip gets the unscaled bounds, 2 and 40, not the 2000 and 40000 used by the
            // range properties.
            MaxDistanceToolTip = string.Format(GlobalResource.MaxDistanceRange, MIN_DISTANCE, MAX_DISTANCE);

            if (device.Support.RssForMobilitySupported)
            {
                _rssHoThresholds = new RssHoSyncLossThresholdViewModel(device as IBtsSector);
            }

            // Subscribed here and unsubscribed in OnDeactivate. The handler only refreshes
            // RssHoThresholdsVisibility.
            _configurationPagesService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IConfigurationPagesService>();
            _configurationPagesService.OnMobilityTypeChanged += ConfigurationPagesServiceOnMobilityTypeChanged;
        }

        #region Properties

        /// <summary>
        /// Assigned by the owning page. Busy-state requests from the mobility table are forwarded
        /// through it.
        /// </summary>
        internal Action<bool> SetBusyWaitVal { get; set; }
        internal Action ForceRefresh { get; set; }

        public string UpgradeSettingText
        {
            get
            {
                return GlobalResource.upgradeMobilitySettings;
            }
        }

        public int MaxDistance
        {
            get { return _maxDistance; }
            set
            {
                _maxDistance = value; 
                NotifyOfPropertyChange(() => MaxDistance);
            }
        }

        public double MinDistanceRange
        {
            get;
            private set;
        }

        public double MaxDistanceRange
        {
            get;
            private set;
        }

        internal override bool IsPageDirty
        {
            get
            {
                return FindDirtyAttributes();
            }
        }

        /// <summary>
        /// True only when the device supports Link32 and mobility is enabled on the product.
        /// </summary>
        public bool MaxDistanceVisibility
        {
            get
            {
                if (m_device.Support.Link32Supported && m_device.Product.IsMobilityEnabled)
                {
                    return true;
                }

                return false;
            }
        }

        public string MaxDistanceToolTip
        {
            get;
            private set;
        }

        public MobilityLevelsTableBase MobilityLevelsTable
        {
            get { return _mobilityLevelsTable; } 
            set
            {
                if (_mobilityLevelsTable == value)
                {
                    return;
                }

                _mobilityLevelsTable = value;
                NotifyOfPropertyChange(() => MobilityLevelsTable);
            }
        }

        public RssHoSyncLossThresholdViewModel RssHoThresholds
        {
            get { return _rssHoThresholds; }
            set
            {
                if (_rssHoThresholds == value)
                {
                    return;
                }

                _rssHoThresholds = value;
                NotifyOfPropertyChange(() => RssHoThresholds);
            }
        }

        public bool RssHoThresholdsVisibility
        {
            get
            {
                // All of these must hold: RSS support, mobility enabled, and the shared helper's
                // selected mobility type set to Mobile. The cast requires SharedDataHelper to be a
                // BtsPageDataHelper.
                if (m_device != null && m_device.Support.RssForMobilitySupported && m_device.Product.IsMobilityEnabled
                    && ((BtsPageDataHelper) SharedDataHelper).SelectedMobilityType == MobilityTypes.Mobile)
                {
                    return true;
                }

                return false;
            }
        }

        public ICommand UploadMobileCommand
        {
            get
            {
                // Each read builds a new command. Running it opens, or brings forward, the upload
                // window for the current Model.
                return ActionCommand.Do(() =>
                    {
                        IoC.Get<IWindowFactory>().CreateOrShowWindow<UploadMobilitySettingsViewModel>(Model);
                    });
            }
        }

        public ICommand SaveMobileCommand
        {
            get
            {
                return ActionCommand.Do(SaveMobilitySettings);
            }
        }

        #endregion // Properties

        internal override System.Collections.Generic.Dictionary<BLConsts.eConfigPages, LogoFX.Data.IModel> InitialValues
        {
            set
            {
                // A dictionary without a MobilityPage entry, or whose entry is not an
                // IGlobalDataBts, leaves the page untouched.
                if (!value.ContainsKey(BLConsts.eConfigPages.MobilityPage))
                {
                    return;
                }

                var vm = value[BLConsts.eConfigPages.MobilityPage] as IGlobalDataBts;

                if (vm == null)
                {
                    return;
                }

                _initialValues = vm;
                
                // The snapshot is stored first because InitPageFields reads _initialValues. After
                // that, the table and the thresholds load their own data.
                InitPageFields();
                MobilityLevelsTable.Init();

                // we are able to not to check value because if it is not supported it is null
                if (RssHoThresholds != null)
                {
                    RssHoThresholds.InitData();
                }
            }
        }

        protected override void InitPageFields()
        {
            Name = m_device.Product.IsMobilityEnabled ? GlobalResource.MobilityPageName : GlobalResource.NomadicPageName;

            // The ranges are the tooltip bounds times 1000, giving 2000 to 40000.
            MinDistanceRange = 2.0 * 1000;
            MaxDistanceRange = MAX_DISTANCE * 1000;

             MaxDistance = _initialValues.MobilityMaxDistance;
        }
     
        private void SaveMobilitySettings()
        {
            var saveDlg = new SaveFileDialog
            {
                AddExtension = true,
                FileName = "MobilitySettings",
                DefaultExt = "*.mob",
                CheckFileExists = false,
                Title = "Save Mobility Settings",
                Filter = "Mobility Settings (*.mob)|*.mob",
                InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
                RestoreDirectory = true
            };

            var res = saveDlg.ShowDialog();

            // ShowDialog returns a nullable bool. Anything other than true is treated as a cancel,
            // so nothing is written.
            if (res != true || string.IsNullOrEmpty(saveDlg.FileName))
            {
                return;
            }

            if (IoC.Get<IDataAccess>().Sector != null)
            {
                // Settings are collected through a callback, and the write to the chosen path
                // happens inside it. With no sector, nothing is saved.
                IoC.Get<IDataAccess>().Sector.CollectMobilitySettings(ms => ms.WriteToEncryptedFile(saveDlg.FileName));
            }

            Directory.SetCurrentDirectory("C:\\");
        }

        /// <summary>
        /// Recomputes m_isPageDirty from scratch on each call. With false it only compares; with
        /// true it also queues the maximum distance and pushes the threshold values, which is how
        /// SetDirtyAttributes builds its request. For example, a baseline of 10000 and a
        /// MaxDistance of 12000 return true, and when queuing, MobilityMaxDistanceInHbs is set to
        /// 12000.
        /// </summary>
        protected bool FindDirtyAttributes(bool isAddToQueueRequired = false)
        {
            m_isPageDirty = false;

            if(MaxDistance != _initialValues.MobilityMaxDistance)
            {
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.MobilityMaxDistanceInHbs, MaxDistance);
                }

                m_isPageDirty = true;
            }

            // we are able to not to check value because if it is not supported it is null
            if (_rssHoThresholds != null && _rssHoThresholds.IsDirty)
            {
                if (isAddToQueueRequired)
                {
                    _rssHoThresholds.SetData();
                }

                m_isPageDirty = true;
            }

            return m_isPageDirty;
        }

        internal override void UpdateInitialValues()
        {
            // Makes the current values the new baseline, so IsPageDirty reads false until the next
            // edit.
            _initialValues.MobilityMaxDistance = MaxDistance;

            // we are able to not to check value because if it is not supported it is null
            if (_rssHoThresholds != null)
            {
                _rssHoThresholds.UpdateInitialValues();
            }
        }

        internal override void SetDirtyAttributes(LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            // When nothing is dirty, no request is sent and callback is not called from here.
            if (FindDirtyAttributes(true))
            {
                m_device.SetDataRequest(BLConsts.eMPBLInterrupts.MP_GET_MOBILITY, e =>
                    {
                        // The baseline advances only on a response without an error, but the
                        // callback receives the response either way.
                        if (e != null && e.Error == null)
                        {
                            UpdateInitialValues();
                        }

                        callback(e);
                    });
            }
        }

        private void ConfigurationPagesServiceOnMobilityTypeChanged(MobilityTypes obj)
        {
            NotifyOfPropertyChange(() => RssHoThresholdsVisibility);
        }

        public override void OnDeactivate(bool close)
        {
            // Undoes the constructor's subscription and disposes the thresholds view model before
            // base deactivation.
            _configurationPagesService.OnMobilityTypeChanged -= ConfigurationPagesServiceOnMobilityTypeChanged;

            if (_rssHoThresholds != null)
            {
                _rssHoThresholds.Dispose();
            }

            base.OnDeactivate(close);
        }
    }
}
