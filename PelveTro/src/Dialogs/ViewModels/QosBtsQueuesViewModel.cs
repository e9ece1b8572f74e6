/*
 * Edits a base station's QoS priority queues as a list of row view models, one per entry in the
 * model's PrioritiesData. The subclass builds each row through CreateQueue. Whenever the mode
 * changes, UpdateModelsInitData rebuilds every row from the stored per-mode priorities and chains
 * each row's maximum to the previous enabled row's minimum. IsValid checks that the enabled rows
 * cover the whole range without gaps. UpdateInitialValues commits the mode and VoIP flag to
 * Device.Qos and resets each row's baseline. EnableVoipForAllCpes separately asks the sector to
 * turn VoIP on for every HSU.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using WmuxDALIntefaces;
using LogoFX.Async;
using LogoFX.Infra;

namespace PelveTro.Dialogs.ViewModels
{
    public abstract class QosBtsQueuesViewModel : ObjectViewModel<IQosBtsData>
    {
        private const int MAX_VLAN_PRIORITY = 7;
        private const int MAX_DIFFSERV_PRIORITY = 63;

        private GlobalConsts.eQoSMode _qosInitalPriorityMode;
        private GlobalConsts.eQoSMode _qosPriorityMode;

        private bool _isVoipEnabled;
        private bool _qosInitalVoipMode;

        /// <summary>
        /// The constructor calls this once per model priority, in order. Each call must append
        /// exactly one row to Queues, because UpdateModelsInitData pairs Queues[i] with
        /// PrioritiesData[i].
        /// </summary>
        protected abstract void CreateQueue(IQosPriority priority);

        public GlobalConsts.eQoSMode QosPriorityMode
        {
            get { return _qosPriorityMode; }
            set 
            { 
                _qosPriorityMode = value;
                // VoIP depends on QoS, so choosing NONE also switches VoIP off, which renames the
                // first row back.
                if (_qosPriorityMode == GlobalConsts.eQoSMode.NONE)
                    IsVoipEnabled = false;

                ValidationErrorMsg = "";
                // Rebuilds every row's range from the stored priorities for the newly chosen mode.
                UpdateModelsInitData();
                OnPropertyChanged(() => QosPriorityMode);
                OnPropertyChanged(() => IsQosEnabled);
                OnPropertyChanged(() => ValidationError);
                OnPropertyChanged(() => IsCorrectModeForVoipSelected);
                OnPropertyChanged(() => VoIpNotification);
            }
        }

        public bool IsQosEnabled{ get { return (_qosPriorityMode != GlobalConsts.eQoSMode.NONE); } }

        protected List<QosBtsQueueViewModel> Queues { get; set; }
        
        public string VoIpNotification
        {
            get
            {
                string value = "";
                // Notes appear only for unsaved changes: a QoS note when the mode has changed to
                // DIFFSERV or VLAN, and a VoIP note when VoIP has just been turned on.
                if (IsModeDirty)
                {
                    if (GlobalConsts.eQoSMode.DIFFSERV == QosPriorityMode || GlobalConsts.eQoSMode.VLAN == QosPriorityMode)
                    {
                        value += "To enable QOS, this option must also be enabled for each HSU separately. \n";
                    }
                        
                }

                if (IsVoipDirty && IsVoipEnabled)
                {
                    value += "To enable VoIP, this option must also be enabled for each HSU separately.";
                }
                return value;
            }
        }

        public bool IsModeDirty
        {
            get {return (_qosPriorityMode != _qosInitalPriorityMode); }
        }

        public bool IsVoipDirty
        {
            get { return (_isVoipEnabled != _qosInitalVoipMode); }
        }

        public bool AreValuesDirty
        {
            get
            {
                return Queues.Any(queue => queue.IsDirty);
            }
        }

        public bool ValidationError
        {
            get
            {
                return (!string.IsNullOrEmpty(ValidationErrorMsg));
            }
        }

        public string ValidationErrorMsg { get; private set; }

        public IBts Device { get; private set; }

        public bool IsVoipEnabled
        {
            get { return _isVoipEnabled; }
            set
            {
                _isVoipEnabled = value;
                NotifyOfPropertyChange(() => IsVoipEnabled);
                // Reapplies the VoIP state to the first row, which carries the VoIP title.
                UpdateVoipControlsState();
                NotifyOfPropertyChange(() => VoIpNotification);
            }
        }

        public bool IsCorrectModeForVoipSelected
        {
            get { return (QosPriorityMode != GlobalConsts.eQoSMode.NONE); }
        }

        public bool IsVoipSupport
        {
            get
            {
                // VoIP is offered only when the device reports support for it and is not an
                // IBtsPtp.
                if (Device.Support.VoiceOverIp && !(Device is IBtsPtp))
                    return true;

                return false;
            }
        }

        public ICommand EnableVoipForAllCpesCommend
        {
            get
            {
                return ActionCommand.Do(EnableVoipForAllCpes);
            }
        }

        protected QosBtsQueuesViewModel(IBts device, IQosBtsData qosBtsData): base(qosBtsData)
        {
            Device = device;
            _qosInitalPriorityMode = Model.Mode;
            _qosInitalVoipMode = Model.IsVoIpEnabled;

            _qosPriorityMode = Model.Mode;
            _isVoipEnabled = Model.IsVoIpEnabled;
            Queues = new List<QosBtsQueueViewModel>();
            // Queues has to be filled by CreateQueue before UpdateModelsInitData indexes into it.
            Model.PrioritiesData.ForEach(CreateQueue);
            UpdateModelsInitData();
        }

        private void UpdateModelsInitData()
        {
            for(int i = 0; i < Model.PrioritiesData.Count; i++)
            {
                // Initializing data for all queues
                QosBtsQueueViewModel.QueueData data = new QosBtsQueueViewModel.QueueData();
                IQosPriority priority = Model.PrioritiesData[i];

                if (_qosPriorityMode == GlobalConsts.eQoSMode.VLAN)
                {
                    // A stored priority of -1 means this queue has no priority in the mode, so it
                    // loads as an empty field and a disabled row.
                    data.QosMinPriority = (priority.VlanPriority == -1) ? string.Empty : priority.VlanPriority.ToString();
                }
                else if (_qosPriorityMode == GlobalConsts.eQoSMode.DIFFSERV)
                {
                    data.QosMinPriority = (priority.DiffServPriotrity == -1) ? string.Empty : priority.DiffServPriotrity.ToString();
                }
                else
                {
                    data.QosMinPriority = string.Empty;

                }
                data.QosQueueEnabled = (data.QosMinPriority != string.Empty);
                // In NONE mode the maximum string is empty, so TryParse fails and
                // QosMaxValueAllowed becomes 0.
                int.TryParse(MaxQosPriorityNumber, out data.QosMaxValueAllowed);
                // Rows before i have already been reloaded in this loop, so CalcMaxValue sees
                // their new minimums.
                data.QosMaxPriority = CalcMaxValue(data.QosQueueEnabled, i);
                Queues[i].UpdateValues(data);
            }

            Queues[0].SetVoipStatus(_isVoipEnabled);
        }

        private void UpdateVoipControlsState()
        {
            Queues[0].SetVoipStatus(_isVoipEnabled);
        }

        /// <summary>
        /// A row's maximum is one below the minimum of the nearest earlier enabled row that has a
        /// minimum, and the mode maximum when no such row exists. In VLAN mode, take row 0 with
        /// minimum 5: it gets maximum "7", and row 1 gets "4". If row 1 is disabled, row 2 looks
        /// back past it to row 0 and also gets "4".
        /// </summary>
        private string CalcMaxValue(bool currentQueueEnabled, int index)
        {
            if (!currentQueueEnabled)
                return string.Empty;

            int getMinPriorityIndex = index - 1;

            bool found = false;
            while ((getMinPriorityIndex >= 0) && !found)
            {
                if (Queues[getMinPriorityIndex].QosQueueEnabled &&
                    (Queues[getMinPriorityIndex].QosMinPriority != string.Empty))
                {
                    found = true;
                }
                else
                    getMinPriorityIndex--;
            }

            if (getMinPriorityIndex >= 0)
            {
                int value;
                // A minimum that does not parse yields an empty maximum rather than an error.
                if (int.TryParse(Queues[getMinPriorityIndex].QosMinPriority, out value))
                    return (value - 1).ToString();
                else
                    return string.Empty;
            }

            return MaxQosPriorityNumber;
        }

        private string MaxQosPriorityNumber
        {
            get
            {
                if (_qosPriorityMode == GlobalConsts.eQoSMode.VLAN)
                {
                    return MAX_VLAN_PRIORITY.ToString();
                }
                if (_qosPriorityMode == GlobalConsts.eQoSMode.DIFFSERV)
                {
                    return MAX_DIFFSERV_PRIORITY.ToString();
                }
                return string.Empty;
            }
        }

        /// <summary>
        /// The enabled rows must tile the range exactly. The first one's maximum equals the mode
        /// maximum, the last one's minimum is "0", and each minimum is one above the next row's
        /// maximum. In VLAN mode, 7–4 followed by 3–0 passes, while 7–4 followed by 2–0 fails.
        /// Reading this property also sets ValidationErrorMsg and raises notifications. With mode
        /// NONE and no row enabled, nothing is checked and it returns true.
        /// </summary>
        public bool IsValid
        {
            get
            {
                var allSame = false;
                ValidationErrorMsg = string.Empty;

                if (QosPriorityMode != GlobalConsts.eQoSMode.NONE)
                {
                    // Whenever QoS is on, at least one row must be enabled.
                    if (Queues.All(queue => !queue.QosQueueEnabled))
                    {
                        allSame = true;
                        ValidationErrorMsg = GlobalResource.qosAtLeastOneQueueSelectedError;
                    }
                }

                if (!allSame)
                {
                    IList<QosBtsQueueViewModel> queuesEnabled = Queues.Where(queue => queue.QosQueueEnabled).ToList();

                    if (queuesEnabled.Count > 0)
                    {
                        // The outer ends are checked first; the loop below only runs if they
                        // match.
                        if (queuesEnabled.First().QosMaxPriority != MaxQosPriorityNumber ||
                            queuesEnabled.Last().QosMinPriority != "0")
                        {
                            allSame = true;
                        }

                        for (int i = 0; !allSame && i < queuesEnabled.Count - 1; i++)
                        {
                            // A non-numeric field counts as a priority error; the boundary check
                            // above only looks at the outer ends.
                            int min, max;
                            if (!int.TryParse(queuesEnabled[i].QosMinPriority, out min) ||
                                !int.TryParse(queuesEnabled[i + 1].QosMaxPriority, out max) ||
                                min != max + 1)
                            {
                                allSame = true;
                            }
                        }

                        if (allSame)
                        {
                            ValidationErrorMsg = GlobalResource.qosPriorityError;
                        }
                    }
                }
                
                OnPropertyChanged(() => ValidationError);
                OnPropertyChanged(() => ValidationErrorMsg);
                return (!allSame);
            }
        }

        /// <summary>
        /// Commits the mode and VoIP flag to Device.Qos and makes every row's current values its
        /// new baseline. Afterwards IsModeDirty, IsVoipDirty and AreValuesDirty all read false.
        /// </summary>
        public void UpdateInitialValues()
        {
            // Update initial mode value
            _qosInitalPriorityMode = _qosPriorityMode;
            Device.Qos.Mode = _qosPriorityMode;
         
            //Update initial VoIp value
            _qosInitalVoipMode = _isVoipEnabled;
            Device.Qos.IsVoIpEnabled = _isVoipEnabled;

            Queues.ForEach(a => a.UpdateInitial());

            Queues[0].SetVoipStatus(_isVoipEnabled);
        }

        /// <summary>
        /// Copies incoming settings into the model. Both baselines are set before QosPriorityMode,
        /// so neither reads dirty. Setting QosPriorityMode last rebuilds the rows from the
        /// priorities just copied.
        /// </summary>
        public void InitData(IQosBtsData data)
        {
            if (Model == null)
            {
                return;
            }

            IsVoipEnabled = data.IsVoIpEnabled;
            _qosInitalVoipMode = IsVoipEnabled;

            Model.Mode = data.Mode;

            data.PrioritiesData.ForEach(queue =>
                                            {
                                                // First throws when no model priority has the
                                                // incoming Type, so every incoming entry must match
                                                // one.
                                                IQosPriority qosQueue = Model.PrioritiesData.First(a => a.Type == queue.Type);
                                                qosQueue.VlanPriority = queue.VlanPriority;
                                                qosQueue.DiffServPriotrity = queue.DiffServPriotrity;
                                            });
            _qosInitalPriorityMode = Model.Mode;
            ValidationErrorMsg = "";

            QosPriorityMode = Model.Mode;
        }

        /// <summary>
        /// Joins each row's minimum with commas, sending -1 for an empty one: minimums "6", "" and
        /// "0" give "6,-1,0". Removing the trailing comma needs at least one row.
        /// </summary>
        internal StringBuilder BuildPrioritiesStr()
        {
            var prioritiesSb = new StringBuilder();

            Queues.ForEach(queue => prioritiesSb.Append(queue.QosMinPriority.Equals("") ?
                                          "-1," : queue.QosMinPriority + ","));

            prioritiesSb.Remove(prioritiesSb.Length - 1, 1);
            return prioritiesSb;
        }

        public void EnableVoipForAllCpes()
        {
            // The order is: require a sector, get the user's confirmation, stop if there are no
            // HSUs, then send the request asynchronously and report its outcome from the callback.
            var sector = IoC.Get<IDataAccess>().Sector;
            if (sector == null)
                return;

            var result = MessageBoxViewModel.Show("VoIP is going to be activated for all the HSUs", "QoS Voice over IP", MessageBoxButton.OKCancel);

            if (result != MessageBoxResult.OK)
                return;

            if (sector.Cpes.Count == 0)
            {
                result = MessageBoxViewModel.Show("No HSU devices found to enable the feature", "QoS Voice over IP", MessageBoxButton.OK);
                return;
            }
            sector.SetVoIpEnabledForAllHsus(resp =>
                {
                    // A null response, a missing payload or an error all count as failure.
                    if (resp == null || resp.Responce == null || resp.Error != null)
                    {
                        MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg, "QoS Voice over IP", MessageBoxButton.OK);
                    }
                    else
                    {
                        MessageBoxViewModel.Show("Voice over IP enabled successfully", "QoS Voice over IP", MessageBoxButton.OK);
                    }
                });
        }

    }
}
