/*
 * Backs the advanced configuration page that edits which false-radar types are enabled on a device
 * and lists the radars it last detected. InitialValues supplies the false-radar data, which
 * becomes the baseline and seeds both the editable flag state and the detected-radar collection.
 * The view toggles single flags through RadarTypesState. IsPageDirty compares the edited flags
 * with the baseline. SetDirtyAttributes sends a changed value to the device and, on success,
 * copies it into the baseline. Members that read the baseline need InitialValues to have supplied
 * it first.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Extensions;
using System.Linq.Expressions;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using static WmuxCommonCS.BLConsts;
using PelveTro.Dialogs.ViewModels;

namespace PelveTro.Config.ViewModel
{
    internal class AdvancedViewModel : PageViewModel
    {
        #region ctor

        public AdvancedViewModel(IDevice device)
            : base(device)
        {
            Name = GlobalResource.AdvancedPageTitle;
        }
        #endregion

        #region Members
        private IFalseRadarData _falseRadarData;
        private eFalseRadarType _radarTypesState;
        private readonly ObservableCollection<IRadarDetectedInfo> _lastDetectedRadars = new ObservableCollection<IRadarDetectedInfo>();
        #endregion

        #region Property

        internal override Dictionary<eConfigPages, IModel> InitialValues
        {
            set
            {
                // Input without a FALSE_RADAR entry, or with one that is not IFalseRadarData, is
                // ignored and leaves the previous baseline and fields as they were.
                if (!value.ContainsKey(eConfigPages.FALSE_RADAR)) return;
                var falseRadarData = value[eConfigPages.FALSE_RADAR] as IFalseRadarData;
                if (falseRadarData == null) return;
                _falseRadarData = falseRadarData;
                InitPageFields();
            }

        }

        protected override void InitPageFields()
        {
            // The field is written directly instead of through the RadarTypesState setter, because
            // that setter toggles flags rather than assigning them.
            _radarTypesState = _falseRadarData.RadarsConfiguration;
            this.NotifyOfPropertyChange(() => RadarTypesState);
            // Clearing first keeps a repeated initialisation from appending the same radars twice,
            // while the same collection instance stays bound to RadarsDetected.
            _lastDetectedRadars.Clear();

            _lastDetectedRadars.AddRange(_falseRadarData.LastDetectedRadars);
        }


        internal override bool IsPageDirty
        {
            get
            {
                m_isPageDirty = false;

                if (_radarTypesState != _falseRadarData.RadarsConfiguration) 
                { 
                    m_isPageDirty = true; 
                }

                return m_isPageDirty;
            }
        }

        internal override void UpdateInitialValues()
        {
            _falseRadarData.RadarsConfiguration = _radarTypesState;
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            if (IsPageDirty)
            {
                // The value written is 31 minus the integer value of the flag set, so flags adding
                // up to 3 give 28. The request is then issued with the false-radar interrupt. When
                // the page is not dirty nothing is sent and the callback is not called.
                m_device.SetAttributeData(MibAttributes.FalseRadarAlgorithmTypeState, 31 - (int)_radarTypesState, 0);
                m_device.SetDataRequest(eMPBLInterrupts.OP_HBS_FALSE_RADAR, resp =>
                                                                                                         {
                                                                                                             if ((resp != null) && (resp.Error == null))
                                                                                                             {
                                                                                                                 // Only an error-free response makes the edited flags
                                                                                                                 // the new baseline, so after a failure IsPageDirty
                                                                                                                 // still reports the change.
                                                                                                                 UpdateInitialValues();
                                                                                                             }
                                                                                                             callback(resp);
                                                                                                         });

            }
        }
        #endregion

        #region NotificableProperties

        public eFalseRadarType RadarTypesState
        {
            get { return _radarTypesState; }
            set
            {
                // Each assignment toggles the given flag. If all its bits are already set,
                // subtracting its value clears them; otherwise OR sets them. With the state at 5
                // and value 4 the result is 1; with value 2 it becomes 7.
                if (_radarTypesState.HasFlag(value))
                {
                    _radarTypesState -= (int)value;
                }
                else
                {
                    _radarTypesState |= value;
                }
                this.NotifyOfPropertyChange(() => RadarTypesState);
            }
        }

        #endregion

        #region Properties
        /// <summary>
        /// Generic "supported" information for IDualBand:
        /// <para> .Device should be Administrator type </para>
        /// <para> .Device VLAN should be supported(HBS dependent)</para>
        /// <para> .Device should not be high resolution</para>
        /// <para> .Device belongs to a Sector that has DFS On</para>
        /// </summary>
        public bool IsFalseRadarSupported
        {
            get
            {
                // Starts from VLAN support, and each later check can only turn the result off.
                // True therefore needs VLAN support, an ADMIN user, a non high-resolution product
                // and DFS on in the sector.
                var res = m_device.Support.VlanSuppoted;
                if (m_settings.UserType != GlobalConsts.eUserType.ADMIN)
                {
                    res = false;
                }
                if (m_device.Product.IsHighResolution)
                    res = false;
                res = res && m_device.GlobalData.IsDFSOn;    //sector dfs is on

                return res;
            }
        }

        public ObservableCollection<IRadarDetectedInfo> RadarsDetected
        {
            get { return _lastDetectedRadars; }
        }
        #endregion
    }
}
