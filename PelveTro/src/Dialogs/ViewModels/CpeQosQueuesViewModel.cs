/*
 * Builds one row view model per QoS queue of a CPE and combines their dirty flags, validation
 * messages and comma-joined value strings. The constructor picks the row type once: strict-QoS/TTL
 * rows when the Bts supports strict QoS, plain rows otherwise. It subscribes to each model's
 * PropertyChanged so that weight and TTL edits refresh the validation properties. It also keeps a
 * clone of each model and the initial IsStrict flags, so that strict queues report their original
 * weight or are left out of the weight sum. The validation getters set their text properties as a
 * side effect, so the text is only current after the flag has been read.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Text;
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Extensions;

namespace PelveTro.Dialogs.ViewModels
{
    public class CpeQosQueuesViewModel : ObjectViewModel<ICpe>
    {
        private const double MIN_TTL_THREESHOLD_PERECENTAGE = 80;

        private readonly ObservableCollection<CpeQosQueueViewModel> _queues;

        private readonly IQosCpeData _cpeDataModel;
        private readonly int _comuptedMinTtlThreshold;

        private readonly StrictQosPolicyService _strictQosPolicy;
        private readonly List<IQosMpData> _initialModels;
        List<bool> _InitialStrictConfiguration;

        public IBts Bts { get; private set; }

        public CpeQosQueuesViewModel(ICpe device, DSDirection dsDirection, IEnumerable<IQosMpData> models, IQosCpeData cpeDataObj, double globalMir)
            : base(device)
        {
            _strictQosPolicy = new StrictQosPolicyService();
            // PTP devices take their Bts from the PTP data layer; every other device takes it from
            // the sector.
            if (device is ICpePtp)
            {
                Bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
            }
            else
            {
                Bts = IoC.Get<IDataAccess>().Sector.Bts;
            }

            _cpeDataModel = cpeDataObj;

            _queues = new ObservableCollection<CpeQosQueueViewModel>();
            _initialModels = new List<IQosMpData>();

            // check HSU support
            bool hsuSupportQos = device.Support.StrictQosSupported;
            // TTL counts as supported only when both the device and the Bts report it.
            bool hsuSupportTtl = device.Support.TtlSupported && Bts.Support.TtlSupported;
            double maxMir = Bts.Support.Mir250Supported ? 250 : 100;
            Func<IQosMpData, CpeQosQueueViewModel> act = Bts.Support.StrictQosSupported ?
                new Func<IQosMpData, CpeQosQueueViewModel>(a => new CpeStrictQosTtlQueueViewModel(hsuSupportQos, hsuSupportTtl, dsDirection, _strictQosPolicy, a, globalMir) { MaxMir = maxMir }) :
                new Func<IQosMpData, CpeQosQueueViewModel>(a => new CpeQosQueueViewModel(a, globalMir) { MaxMir = maxMir });

            models.ForEach(a => 
            {
                // The clone is taken before the row can edit the model, so GetWeightValues can
                // later send a strict queue's original weight.
                _initialModels.Add((IQosMpData)a.Clone()); //backup for restore all
                _queues.Add(act(a));
                a.PropertyChanged += ModelPropertyChanged;
            });

            // The divisor stays 1 when NumOfResources is null or the direction matches neither
            // case.
            int c = 1;
            if (Model.NumOfResources != null)
            {
                switch (dsDirection)
                {
                    case DSDirection.OutDirection: // UP link == number of HSUs
                        c = Model.NumOfResources.UpLink;
                        break;
                    case DSDirection.InDirection: // DOWN link == number of HSUs
                        c = Model.NumOfResources.DownLink;
                        break;
                }
            }
            var maxRate = ((IDevice)Bts).TxRxRate.Rfd / 1000d;  // Get rate (may downgrade, if other HSUs are better) - since remote is 1
            // Worked example: Rfd 50000 gives maxRate 50, and 50 * 80 / 4 with c = 4 gives a
            // threshold of 1000. The cast truncates any fraction.
            _comuptedMinTtlThreshold = (int)(maxRate * MIN_TTL_THREESHOLD_PERECENTAGE / c);

            // Reading IsImproperTtlVisible sets ImproperTtlText, so the text notification is
            // raised after that read.
            if (IsImproperTtlVisible)
                OnPropertyChanged(() => ImproperTtlText);

            _InitialStrictConfiguration = new List<bool>();
            // Flags are stored in queue order. IsWeightExceeds100 indexes this list by Model.Id,
            // so it relies on Ids matching these positions from 0.
            _queues.ForEach(a => _InitialStrictConfiguration.Add(a.Model.IsStrict));
        }

        private void ModelPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("Weight"))
            {
                OnPropertyChanged(() => IsWeightValidationVisible);
                OnPropertyChanged(() => WeightValidationText);
            }

            // TTL
            if (e.PropertyName.Equals("Ttl"))
            {
                OnPropertyChanged(() => IsImproperTtlVisible);
                OnPropertyChanged(() => ImproperTtlText);
            }
        }

        public ObservableCollection<CpeQosQueueViewModel> Children
        {
            get { return _queues; }
        }

        public bool IsDirty
        {
            get { return _queues.Any(a => a.IsDirty); }
        }

        public bool IsMirDirty
        {
            get { return _queues.Any(a => a.IsMirDirty); }
        }

        public bool IsWeightDirty
        {
            get { return _queues.Any(a => a.IsWeightDirty); }
        }

        public bool IsStrictQosDirty
        {
            // Plain CpeQosQueueViewModel rows, used when the base station lacks strict QoS
            // support, are skipped.
            get { return _queues.OfType<CpeStrictQosTtlQueueViewModel>().Any(a => a.IsStrictQosDirty); }
        }
        public bool IsTtlDirty
        {
            get { return _queues.OfType<CpeStrictQosTtlQueueViewModel>().Any(a => a.IsTtlDirty); }
        }

        public string GetMirValues()
        {
            var mirStr = new StringBuilder();
            // Mir is cast to int before joining, giving for example "10,0,5". The next line drops
            // the trailing comma.
            _queues.ForEach(a => mirStr.Append((int)a.Model.Mir).Append(","));
            mirStr.Remove(mirStr.Length - 1, 1);

            return mirStr.ToString();
        }

        public string GetWeightValues()
        {
            var weightStr = new StringBuilder();
            _queues.ForEach(a =>
            {
                if (a.Model.IsStrict)
                {
                    // Each queue has a clone with the same QueueType from the constructor, so
                    // First finds one for it.
                    var initModel = _initialModels.First(q => q.QueueType == a.Model.QueueType);
                    weightStr.Append(initModel.Weight).Append(",");
                    return;
                }

                weightStr.Append(a.Model.Weight).Append(",");

                return;
            });
            weightStr.Remove(weightStr.Length - 1, 1);

            return weightStr.ToString();
        }
        public bool IsWeightExceeds100
        {
            // Unlike IsWeightValidationVisible, this excludes queues by their strict flag at
            // dialog open, not by the current flag.
            get { return _queues.Where(a => !_InitialStrictConfiguration[a.Model.Id]).Sum(a => a.Model.Weight) > 100; }
        }
        public string GetTtlValues()
        {
            var ttlStr = new StringBuilder();
            _queues.ForEach(a => ttlStr.Append(a.Model.Ttl).Append(","));
            ttlStr.Remove(ttlStr.Length - 1, 1);

            return ttlStr.ToString();
        }

        public string GetStrictQosValues()
        {
            var strictQosStr = new StringBuilder();
            // Each queue becomes 1 if strict and 0 otherwise, for example "1,0,0".
            _queues.ForEach(a => strictQosStr.Append(Convert.ToInt32(a.Model.IsStrict).ToString()).Append(","));
            strictQosStr.Remove(strictQosStr.Length - 1, 1);

            return strictQosStr.ToString();
        }

        public bool IsWeightValidationVisible
        {
            get
            {
                bool res = true;
                // The total of non-strict weights is checked first; the RT+EF limit is checked
                // only if the total passes. For example, weights 60 and 50 give 110 and the total
                // error.
                if (_queues.Where(a => !a.Model.IsStrict).Sum(a => a.Model.Weight) > 100)
                {
                    res = false;
                    WeightValidationText = String.Format(GlobalResource.qosTotalQWeightError, 100);
                }
                else if (_queues.Where(a => a.Model.QueueType == GlobalConsts.eQoSQueues.RT || a.Model.QueueType == GlobalConsts.eQoSQueues.EF).ToList().Sum(a => a.Model.Weight) > _cpeDataModel.MaximumRtQueueWeight)
                {
                    res = false;
                    WeightValidationText = String.Format(GlobalResource.qosRtWeightError, _cpeDataModel.MaximumRtQueueWeight);
                }
                else
                {
                    WeightValidationText = "";
                }

                // Inverted: true means a rule failed and the message should show.
                return (!res);
            }
        }

        public bool IsImproperTtlVisible
        {
            get
            {
                // Plain queue rows are skipped by OfType below, so only strict/TTL rows can raise
                // the warning.
                if (Bts.Support.TtlSupported == false) return false;

                bool res = true;
                var queues = _queues.OfType<CpeStrictQosTtlQueueViewModel>();
                if (queues.Any(a => a.IsImproperTtl(_comuptedMinTtlThreshold)))
                {
                    res = false;
                    ImproperTtlText = string.Format(GlobalResource.qosImproperTtlwarning, _comuptedMinTtlThreshold);
                }
                else
                {
                    ImproperTtlText = "";
                }

                return (!res);
            }
        }

        public string WeightValidationText { get; private set; }
        public string ImproperTtlText { get; private set; }

        public void UpdateVoIpState(bool isVoIpEnabled)
        {
            if (_queues == null || _queues.Count == 0)
                return;

            // RT\VoIP is always the first queue!
            _queues[0].SetVoipState(isVoIpEnabled);
        }
    }
}
