/*
 * Wraps one QoS queue data object for editing in a dialog. The constructor clones the incoming
 * data as a baseline, and edits go straight to the live object, so the dirty flags compare the
 * live object with that clone. A Mir of 0 means best effort. The Mir setter raises change
 * notifications for each flag derived from Mir, because those flags are computed on every read
 * rather than stored.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Extensions;

namespace PelveTro.Dialogs.ViewModels
{
    public class CpeQosQueueViewModel : ObjectViewModel<IQosMpData>
    {
        private const double MIR_RESULTION_MBPS = 0.1;

       
        protected const double MIN_MIR_VAL_MBPS = 0.5;
        protected const double MAX_MIR_VAL_MBPS = 250;
        protected IQosMpData _initData;
        protected IQosMpData _currentData;
        public bool IsRadiusConfig { get; set; }

        protected double _globalMir;

        public CpeQosQueueViewModel(IQosMpData qosData, double globalMir)
            : base(qosData)
        {
            // The clone is taken before any edit. Without it, the baseline would be the same
            // object as the live data, and IsDirty, IsMirDirty and IsWeightDirty would always be
            // false.
            _initData = (IQosMpData)qosData.Clone();
            // This is the same object passed to the base, so edits made through this view model
            // change that object directly.
            _currentData = qosData;

            _globalMir = globalMir;
        }
      
        public double CurrentMir
        {
            get { return _currentData.Mir; }
            set
            {
                _currentData.Mir = value;
                OnPropertyChanged(() => CurrentMir);
                OnPropertyChanged(() => IsMirBestEffort);
                OnPropertyChanged(() => IsMirValueVisible);
                OnPropertyChanged(() => IsMirWarningVisible); 
            }
        }

        public bool IsMirValueVisible
        {
            get
            {
                return (!IsMirBestEffort);
            }
        }

        internal IQosMpData InitialData
        {
            get { return _initData; }
        }

        public bool IsMirBestEffort
        {
            // Best effort is encoded as Mir exactly 0. The setter below writes the literal 0, so
            // the exact double comparison matches it.
            get { return (_currentData.Mir == 0); }
            set
            {
                // Only when the user checks the checkbox set the value, otherwise the text box in the VM will over write
                //  the the value 0 (even if the text box is empty). When the box is empty the mir is not best effort, but 0.
                if (value) CurrentMir = 0;
                OnPropertyChanged(() => IsMirBestEffort);
                OnPropertyChanged(() => IsMirValueVisible);
            }
        }

        public double MaxMir { get; set; }

        public double MinMir
        {
            get { return MIN_MIR_VAL_MBPS; }
        }

        public double MirValueResulotion
        {
            get { return MIR_RESULTION_MBPS; }
        }

        public bool IsDirty
        {
            get { return !_currentData.Equals(_initData); }
        }

        public bool IsMirDirty
        {
            get { return (_currentData.Mir != _initData.Mir); }
        }

        public bool IsWeightDirty
        {
            get { return (_currentData.Weight != _initData.Weight); }
        }

        public bool IsMirWarningVisible
        {
            get
            {
                // All three conditions must hold. For example, with a global MIR of 50 and a Mir
                // of 60 the warning shows while IsRadiusConfig is false. A global MIR of 0 or less
                // never shows it.
                return ((_globalMir > 0) && (_currentData.Mir > _globalMir) && (!IsRadiusConfig));
            }
        }

        public string MirWarningText
        {
            get { return GlobalResource.QosCpeMirWarning; }
        }

        public string QueueStateText
        {
            get
            {
                // The text follows the enabled state at the time the dialog opened (_initData),
                // not the edited state.
                if (!_initData.IsEnabled)
                    return GlobalResource.QosCpeInactiveTooltip;
                return GlobalResource.QosCpeActiveTooltip;
            }
        }

        /// <summary>
        /// Empty here. It is virtual so a subclass can override it;
        /// CpeQosQueuesViewModel.UpdateVoIpState calls it on the first queue only.
        /// </summary>
        public virtual void SetVoipState(bool isVoIpEnabled)
        { }
    }
}
