/*
 * Edits the per-queue QoS settings of one service category, upload and download, and writes the
 * changes to the BTS. The constructor builds one queue view model per uplink and downlink queue of
 * the category and re-runs the weight checks whenever a queue's weight changes. OK first checks
 * whether anything changed and whether the non-strict weights fit in 100, then writes only the
 * changed attribute groups. It then sends a QoS-change request and closes the dialog once the
 * reply has no error. OnActivate subscribes to disconnect events, and CloseDialogWindow removes
 * that subscription.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using PelveTro.Extensions;

namespace PelveTro.Dialogs.ViewModels
{
    public class CpeQosQueuesSrvCategoriesViewModel : Screen
    {
        /// <summary>
        /// Strings written to the VoIP-state attribute; they are chosen from IsVoiceOverIpEnabled
        /// in SetQosParameters.
        /// </summary>
        private const string VOIP_ENABLED = "2";
        private const string VOIP_DISABLED = "1";

        private string _upWeightValidationText;
        private string _downWeightValidationText;
        private readonly IAppAdministrationService _appAdminService;
        private bool _isVoiceOverIpEnabled;

        public IBts Bts { get; private set; }

        /// <summary>
        /// Valid when neither direction's non-strict weights add up to more than 100. Reading it
        /// also re-runs both checks, which refresh the error texts and raise change notifications
        /// for both visibility flags.
        /// </summary>
        public bool IsConfigValid
        {
            get
            {
                var result = !IsUpWeightValidationVisible && !IsDownWeightValidationVisible;

                NotifyOfPropertyChange(() => IsUpWeightValidationVisible);
                NotifyOfPropertyChange(() => IsDownWeightValidationVisible);

                return result;
            }
        }

        public IServiceCategory InitialCategory { get; private set; }

        public string UpWeightValidationText
        {
            get { return _upWeightValidationText; }
            private set
            {
                _upWeightValidationText = value;
                NotifyOfPropertyChange(() => UpWeightValidationText);
            }
        }

        /// <summary>
        /// True when the BTS QoS mode is either strict or weighted.
        /// </summary>
        public bool IsVoipNotification
        {
            get { return GlobalConsts.eQoSMode.MODE_STRICT == Bts.Qos.Mode || GlobalConsts.eQoSMode.MODE_WEIGHTED == Bts.Qos.Mode; }
        }

        public string DownWeightValidationText
        {
            get { return _downWeightValidationText; }
            private set
            {
                _downWeightValidationText = value;
                NotifyOfPropertyChange(() => DownWeightValidationText);
            }
        }

        /// <summary>
        /// The setter also pushes the new state to the first queue of each direction. In the
        /// constructor this happens before the queues exist, so it does nothing there.
        /// </summary>
        public bool IsVoiceOverIpEnabled
        {
            get { return _isVoiceOverIpEnabled; }
            set
            {
                _isVoiceOverIpEnabled = value;
                NotifyOfPropertyChange(() => IsVoiceOverIpEnabled);
                UpdateVoipStatus(_isVoiceOverIpEnabled);
            }
        }

        public ObservableCollection<CpeStrictQosTtlQueueViewModel> UpQueues { get; private set; }
        public ObservableCollection<CpeStrictQosTtlQueueViewModel> DownQueues { get; private set; }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(CloseDialogWindow); }
        }

        public ICommand OkCommand
        {
            get { return ActionCommand.Do(ApplyChanges); }
        }

        /// <summary>
        /// Queues are built only when both the uplink and downlink lists are non-null. Otherwise
        /// both collections stay empty, and later VoIP updates and validations work on empty lists.
        /// </summary>
        public CpeQosQueuesSrvCategoriesViewModel(IServiceCategory category)
        {
            InitialCategory = category;
            Bts = IoC.Get<IDataAccess>().Sector.Bts;
            UpQueues = new ObservableCollection<CpeStrictQosTtlQueueViewModel>();
            DownQueues = new ObservableCollection<CpeStrictQosTtlQueueViewModel>();
            _appAdminService = IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>();

            if (category.CategoryQosUl != null && category.CategoryQosDl != null)
            {
                // All upload queues share one policy service instance and all download queues
                // share another, so each direction's queues are handled through their own shared
                // instance.
                var strictQosPolicyUp = new StrictQosPolicyService();
                var strictQosPolicyDown = new StrictQosPolicyService();
                IsVoiceOverIpEnabled = category.VoIpEnabled;
                // The MIR ceiling is 250 when the BTS reports Mir250Supported and 100 otherwise.
                // It is passed to the constructor and also set on MaxMir.
                var maxMir = Bts.Support.Mir250Supported ? 250d : 100d;
                category.CategoryQosUl.ForEach(a =>
                {
                    var model = new CpeStrictQosTtlQueueViewModel(true, Bts.Support.TtlSupported, DSDirection.UPLOAD, strictQosPolicyUp, a, maxMir) { MaxMir = maxMir };
                    model.IsRadiusConfig = true;
                    // Any weight edit re-runs both direction checks, so the error texts stay in
                    // step with the current sums.
                    model.NotifyOn("Weight", ValidateWeight);
                    UpQueues.Add(model);
                });

                category.CategoryQosDl.ForEach(a =>
                {
                    var model = new CpeStrictQosTtlQueueViewModel(true, Bts.Support.TtlSupported, DSDirection.DOWNLOAD, strictQosPolicyDown, a, maxMir) { MaxMir = maxMir };
                    model.IsRadiusConfig = true;
                    model.NotifyOn("Weight", ValidateWeight);
                    DownQueues.Add(model);
                });

                // Applies the VoIP state now that the queues exist, since the earlier assignment
                // ran while the collections were still empty.
                UpdateVoipStatus(IsVoiceOverIpEnabled);
            }
        }

        protected override void OnActivate()
        {
            base.OnActivate();
            // InitialCategory must be non-null by activation, since its name goes into the title.
            DisplayName = string.Format("QoS - {0}", InitialCategory.CategoryName);
            AddEvents();
        }

        private void AddEvents()
        {
            _appAdminService.OnDisconnectionDetected += AppAdminServiceOnDisconnectionDetected;
        }

        private void RemoveEvents()
        {
            _appAdminService.OnDisconnectionDetected -= AppAdminServiceOnDisconnectionDetected;
        }

        private void AppAdminServiceOnDisconnectionDetected()
        {
        }

        /// <summary>
        /// True means the error should be shown, meaning the upload non-strict weights add up to
        /// more than 100.
        /// </summary>
        public bool IsUpWeightValidationVisible
        {
            get { return ValidateUpWeight(); }
        }

        public bool IsDownWeightValidationVisible
        {
            get { return ValidateDownWeight(); }
        }

        /// <summary>
        /// Strict queues are left out of the sum. For example, non-strict weights 60 and 50 give
        /// 110, which sets the error text and returns true. Weights 60 and 40 give 100, which
        /// clears the text and returns false.
        /// </summary>
        private bool ValidateUpWeight()
        {
            var result = true;

            var sum = UpQueues.Where(a => !a.Model.IsStrict).Sum(a => a.Model.Weight);
            if (sum > 100)
            {
                result = false;
                UpWeightValidationText = string.Format(GlobalResource.qosTotalQWeightError, 100);
            }
            else
            {
                UpWeightValidationText = "";
            }

            return !result;
        }

        private bool ValidateDownWeight()
        {
            var result = true;

            var sum = DownQueues.Where(a => !a.Model.IsStrict).Sum(a => a.Model.Weight);
            if (sum > 100)
            {
                result = false;
                DownWeightValidationText = string.Format(GlobalResource.qosTotalQWeightError, 100);
            }
            else
            {
                DownWeightValidationText = "";
            }

            return !result;
        }

        /// <summary>
        /// Both arguments are ignored, because a change in either direction re-checks both.
        /// </summary>
        private void ValidateWeight(object arg1, object arg2)
        {
            ValidateUpWeight();
            ValidateDownWeight();
        }

        private void CloseDialogWindow()
        {
            // Unsubscribes before closing, matching the subscription made in OnActivate.
            RemoveEvents();
            TryClose();
        }

        private void ApplyChanges()
        {
            // If no queue in either direction has any dirty flag and VoIP is unchanged, the dialog
            // closes without writing anything.
            if (!IsQosDirty(UpQueues) && !IsQosDirty(DownQueues)
                && !IsMirDirty(UpQueues) && !IsMirDirty(DownQueues)
                && !IsTtlDirty(UpQueues) && !IsTtlDirty(DownQueues)
                && !IsStrictQosDirty(UpQueues) && !IsStrictQosDirty(DownQueues)
                && !IsWeightDirty(UpQueues) && !IsWeightDirty(DownQueues)
                && (IsVoiceOverIpEnabled == InitialCategory.VoIpEnabled))
            {
                CloseDialogWindow();
                return;
            }

            // Invalid weights leave the dialog open so the user can correct them. The error texts
            // were just refreshed by IsConfigValid.
            if (!IsConfigValid)
            {
                return;
            }

            SetQosParameters();
        }

        /// <summary>
        /// Each direction is written only if one of its queues reports IsDirty. Inside that, each
        /// attribute group is sent only if its own dirty flag is set.
        /// </summary>
        private void SetQosParameters()
        {
            var catId = InitialCategory.CategoryId;

            //Upload
            if (IsQosDirty(UpQueues))
            {
                if (IsMirDirty(UpQueues))
                {
                    Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSUpQueMir, GetMirValues(UpQueues), catId);
                }

                // The order depends on the sum of all weights, strict queues included, unlike the
                // validation. For example, weights 60 (strict) and 50 sum to 110, so strict and
                // TTL are written before the weights. With a sum of 100 or less, the weights go
                // first.
                if (IsWeightExceeds100(UpQueues))
                {
                    SetUpQosTtl(catId);
                    SetUpWeight(catId);
                }
                else
                {
                    SetUpWeight(catId);
                    SetUpQosTtl(catId);
                }
            }

            //Download
            if (IsQosDirty(DownQueues))
            {
                if (IsMirDirty(DownQueues))
                {
                    Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSDownQueMir, GetMirValues(DownQueues), catId);
                }

                if (IsWeightExceeds100(DownQueues))
                {
                    SetDownQosTtl(catId);
                    if (IsWeightDirty(DownQueues))
                    {
                        Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSDownQueWeight, GetWeightValues(DownQueues), catId);
                    }
                }
                else
                {
                    if (IsWeightDirty(DownQueues))
                    {
                        Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSDownQueWeight, GetWeightValues(DownQueues), catId);
                    }
                    SetDownQosTtl(catId);
                }
            }


            if (IsVoiceOverIpEnabled != InitialCategory.VoIpEnabled)
            {
                Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSVoIPState, (IsVoiceOverIpEnabled ? VOIP_ENABLED : VOIP_DISABLED), catId);
            }

            // Sends the QoS-change request after the attributes. A null reply or one with an error
            // shows a failure message and leaves the dialog open. Success updates the category and
            // closes the dialog.
            Bts.SetDataRequest(BLConsts.eMPBLInterrupts.QOS_CHANGE, new ResultCallback<IUIResponse>(
                ev =>
                {
                    if (null == ev || null != ev.Error)
                    {
                        BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, "Internal Error");
                        return;
                    }

                    UpdatesData();
                    CloseDialogWindow();
                }));
        }

        /// <summary>
        /// Only the VoIP flag is copied back to the category. The queue settings are not copied to
        /// it here.
        /// </summary>
        private void UpdatesData()
        {
            if (IsVoiceOverIpEnabled != InitialCategory.VoIpEnabled)
            {
                InitialCategory.VoIpEnabled = IsVoiceOverIpEnabled;
            }
        }

        /// <summary>
        /// Strict flags are written only when the BTS reports strict QoS support, and TTLs only
        /// when it reports TTL support. Either one is skipped otherwise, even if dirty.
        /// </summary>
        private void SetUpQosTtl(int id)
        {
            if (Bts.Support.StrictQosSupported && IsStrictQosDirty(UpQueues))
            {
                Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSUpStrict, GetStrictQosValues(UpQueues), id);
            }

            if (Bts.Support.TtlSupported && IsTtlDirty(UpQueues))
            {
                Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSUpTtlMs, GetTtlValues(UpQueues), id);
            }
        }

        private void SetDownQosTtl(int id)
        {
            if (Bts.Support.StrictQosSupported && IsStrictQosDirty(DownQueues))
            {
                Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSDownStrict, GetStrictQosValues(DownQueues), id);
            }

            if (Bts.Support.TtlSupported && IsTtlDirty(DownQueues))
            {
                Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSDownTtlMs, GetTtlValues(DownQueues), id);
            }
        }

        private void SetUpWeight(int id)
        {
            if (IsWeightDirty(UpQueues))
            {
                Bts.SetAttributeData(MibAttributes.ServiceCategoryQoSUpQueWeight, GetWeightValues(UpQueues), id);
            }
        }

        /// <summary>
        /// Sums every queue's weight, strict ones included, and decides the write order in
        /// SetQosParameters.
        /// </summary>
        private bool IsWeightExceeds100(IEnumerable<CpeStrictQosTtlQueueViewModel> items)
        {
            return items.Sum(a => a.Model.Weight) > 100;
        }

        private bool IsQosDirty(IEnumerable<CpeStrictQosTtlQueueViewModel> items)
        {
            return items.Any(a => a.IsDirty);
        }

        /// <summary>
        /// Produces a comma-separated list in queue order with each MIR cast to int, for example
        /// "10,20,30". The trailing comma is removed at the end, so the list must not be empty or
        /// Remove gets a negative index and throws.
        /// </summary>
        private object GetMirValues(IEnumerable<CpeStrictQosTtlQueueViewModel> items)
        {
            var mirStr = new StringBuilder();
            items.ForEach(a =>
                {
                    mirStr.Append((int)a.Model.Mir)
                        .Append(",");
                });

            mirStr.Remove(mirStr.Length - 1, 1);
            return mirStr.ToString();
        }

        private bool IsMirDirty(IEnumerable<CpeStrictQosTtlQueueViewModel> items)
        {
            return items.Any(a => a.IsMirDirty);
        }

        private bool IsTtlDirty(IEnumerable<CpeStrictQosTtlQueueViewModel> items)
        {
            return items.Any(a => a.IsTtlDirty);
        }

        private bool IsStrictQosDirty(IEnumerable<CpeStrictQosTtlQueueViewModel> items)
        {
            return items.Any(a => a.IsStrictQosDirty);
        }

        private bool IsWeightDirty(IEnumerable<CpeStrictQosTtlQueueViewModel> items)
        {
            return items.Any(a => a.IsWeightDirty);
        }

        /// <summary>
        /// Non-strict queues contribute their edited model weight. For a strict queue, the Weight
        /// of the first queue whose initial queue type equals this queue's current type is used
        /// instead. Values are comma-joined in queue order, and an empty collection makes Remove
        /// throw.
        /// </summary>
        private string GetWeightValues(ObservableCollection<CpeStrictQosTtlQueueViewModel> items)
        {
            var cptItems = items.ToList();
            var weightStr = new StringBuilder();
            cptItems.ForEach(a =>
                {
                    if (a.Model.IsStrict)
                    {
                        var weight = items.First(q => q.InitialData.QueueType == a.Model.QueueType).Weight;
                        weightStr.Append(weight).Append(",");
                    }
                    else
                    {
                        weightStr.Append(a.Model.Weight).Append(",");
                    }
                });
            weightStr.Remove(weightStr.Length - 1, 1);

            return weightStr.ToString();
        }

        /// <summary>
        /// Comma-joins each queue's model TTL in queue order. An empty collection makes Remove
        /// throw.
        /// </summary>
        private string GetTtlValues(IEnumerable<CpeStrictQosTtlQueueViewModel> items)
        {
            var ttlStr = new StringBuilder();
            items.ForEach(a =>
                {
                    ttlStr.Append(a.Model.Ttl)
                        .Append(",");
                });
            ttlStr.Remove(ttlStr.Length - 1, 1);

            return ttlStr.ToString();
        }

        /// <summary>
        /// Convert.ToInt32 maps each strict flag to 1 or 0, so flags true, false, true become
        /// "1,0,1".
        /// </summary>
        private string GetStrictQosValues(IEnumerable<CpeStrictQosTtlQueueViewModel> items)
        {
            var strictQosStr = new StringBuilder();
            items.ForEach(a =>
                {
                    strictQosStr.Append(Convert.ToInt32(a.Model.IsStrict).ToString())
                        .Append(",");
                });
            strictQosStr.Remove(strictQosStr.Length - 1, 1);

            return strictQosStr.ToString();
        }

        /// <summary>
        /// Only index 0 of each direction gets the VoIP state. If either collection is missing or
        /// empty, neither direction is updated.
        /// </summary>
        private void UpdateVoipStatus(bool isVoiceOverIpEnabled)
        {
            if (DownQueues == null || DownQueues.Count == 0) return;
            if (UpQueues == null || UpQueues.Count == 0) return;

            DownQueues[0].SetVoipState(isVoiceOverIpEnabled);
            UpQueues[0].SetVoipState(isVoiceOverIpEnabled);
        }
    }
}
