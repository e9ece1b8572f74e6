/*
 * Dialog for PTP QoS settings, covering a BTS's queue priority mode and values and the per-CPE
 * queue parameters. OnActivate requests QOS_QUEUES_DATA for _cpeId. The reply holds CPE data at
 * index 0 and BTS data at index 1. InitView gives the CPE data to the shared _qosCpeConfiguration
 * and the BTS data to a 4- or 8-queue view model. ApplyChanges closes if nothing changed.
 * Otherwise SetParameters stages every dirty attribute on the BTS in a set order and sends one
 * QOS_QUEUES_DATA request, whose callback closes the dialog or reports a communication problem.
 */
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Threading;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("QosBtsConfigurationDialogView")]
    public class PtpQosConfigurationDialogViewModel : QosConfigurationDialogBaseViewModel, IHaveHelpId
    {
        #region [Members]

        private readonly IBts _bts;
        private readonly ICpe _cpe;
        private readonly int _cpeId;
        private QosBtsQueuesViewModel _qosViewModelData;

        /// <summary>
        /// Set to true in the constructor and never changed here.
        /// </summary>
        public bool IsReadOnly { get; private set; }

        public string HelpID
        {
            // The full type name serves as the help id.
            get { return GetType().ToString(); }
        }

        public override bool IsConfigurationValid
        {
            // Validity depends only on the CPE part, which is false until its queues are loaded.
            get { return _qosCpeConfiguration.IsQosCpeConfigurationValid; }
        }

        public IDevice Device
        {
            // The BTS is exposed as the device, even though the CPE is passed to the base as well.
            get { return _bts; }
        }

        public QosBtsQueuesViewModel QosViewModelData
        {
            get { return _qosViewModelData; }
            set
            {
                // Assigning the same instance again raises no change notification.
                if (ReferenceEquals(_qosViewModelData, value))
                    return;
                _qosViewModelData = value;
                NotifyOfPropertyChange(() => QosViewModelData);
            }
        }
        #endregion

        #region [C'tor]


        public PtpQosConfigurationDialogViewModel(IBtsPtp bts, ICpe cpe, int cpeId )
            :base( cpe,  bts)
        {
            _bts = bts;
            _cpeId = cpeId;
            _cpe = cpe;
            IsReadOnly = true;
            IsQosBtsConfigurationVisible = true;
            // Admin state is hidden in this dialog. The CPE part reads the same BTS for support
            // flags and VoIP state.
            _qosCpeConfiguration = new QosCpeConfigurationDialogViewModel(cpe, bts) { AdminStateVisibility = false };
        }

        #endregion

        #region [Properties]


        private bool IsDirty
        {
            get
            {
                // Dirty if the CPE part changed or the BTS queue mode or values changed. Queue
                // data that has not loaded counts as clean.
                if (_qosCpeConfiguration.IsDirty)
                {
                    return true;
                }
                if (_qosViewModelData != null)
                {
                    if ((_qosViewModelData.IsModeDirty || _qosViewModelData.AreValuesDirty))
                    {
                        return true;
                    }
                }
                return false;
            }
        }
        #endregion

        #region [Methods]

        private void Cancel()
        {
            // When the BTS supports strict QoS and a TTL value was edited, the calling thread is
            // blocked for one second before the dialog closes.
            if (_bts.Support.StrictQosSupported)
            {
                if (_qosCpeConfiguration.UpQosData.IsTtlDirty || _qosCpeConfiguration.DownQosData.IsTtlDirty)
                {
                    Thread.Sleep(1000);
                }
            }
            TryClose();
        }
        protected override void ApplyChanges()
        {
            // Does nothing if the queue data never loaded, for example after a failed read in
            // OnActivate.
            if (QosViewModelData == null || !QosViewModelData.IsValid) return;

            // With no changes, nothing is sent and the dialog just closes.
            if (!IsDirty)
            {
                Cancel();
                return;
            }
            
            SetParameters();
        }

        protected override void SetParameters()
        {
            // The mode is written as its enum number. Priority values go to the attribute that
            // matches the mode: DOT1P writes VLAN priorities and TOS writes DiffServ priorities.
            // Any other mode writes no priority string.
            if (QosViewModelData.IsModeDirty || QosViewModelData.AreValuesDirty)
            {
                if (QosViewModelData.IsModeDirty)
                {
                    _bts.SetAttributeData(MibAttributes.QosMode, (int) QosViewModelData.QosPriorityMode);
                }
                if (QosViewModelData.AreValuesDirty)
                {
                    var priorities = QosViewModelData.BuildPrioritiesStr();
                    if (QosViewModelData.QosPriorityMode == GlobalConsts.eQoSMode.DOT1P)
                    {
                        _bts.SetAttributeData(MibAttributes.QosVlanPriorities, priorities.ToString());
                    }
                    else
                    {
                        if (QosViewModelData.QosPriorityMode == GlobalConsts.eQoSMode.TOS)
                        {
                            _bts.SetAttributeData(MibAttributes.QosDiffServPriorities, priorities.ToString());
                        }
                    }
                }
            }
            // One id list is passed with every per-CPE attribute below.
            var cpeIds = new List<int> { 1 };
            if (_qosCpeConfiguration.AdminStateDirty)
            {
                _bts.SetAttributeData(MibAttributes.QosCpeAdminState, (int)_qosCpeConfiguration.AdminState, cpeIds);
            }
            if ((_qosCpeConfiguration.AdminState == GlobalConsts.eAdminState.on) &&
                _qosCpeConfiguration.UpQosData.IsDirty || _qosCpeConfiguration.DownQosData.IsDirty)
            {   
                if (_qosCpeConfiguration.UpQosData.IsDirty)
                {
                    if (_qosCpeConfiguration.UpQosData.IsMirDirty)
                    {
                        _bts.SetAttributeData(MibAttributes.QosUpMir, _qosCpeConfiguration.UpQosData.GetMirValues(), cpeIds);
                    }

                    // in case weight diff >100, send ttl/strict before weight
                    if (_qosCpeConfiguration.UpQosData.IsWeightExceeds100)    
                    {
                        SetUpQosTtl(cpeIds);
                        SetUpWeight(cpeIds);
                    }
                    else            // other way round
                    {
                        SetUpWeight(cpeIds);
                        SetUpQosTtl(cpeIds);
                    }
                }
                if (_qosCpeConfiguration.DownQosData.IsDirty)
                {
                    if (_qosCpeConfiguration.DownQosData.IsMirDirty)
                    {
                        _bts.SetAttributeData(MibAttributes.QosDownMir, _qosCpeConfiguration.DownQosData.GetMirValues(), cpeIds);
                    }
                    // Same ordering rule as the uplink, with the weight write done inline.
                    if (_qosCpeConfiguration.DownQosData.IsWeightExceeds100)     // in case weight diff >100, send ttl/strict before weight
                    {
                        SetDownQosTtl(cpeIds);
                        if (_qosCpeConfiguration.DownQosData.IsWeightDirty)
                        {
                            _bts.SetAttributeData(MibAttributes.QosDownWeight, _qosCpeConfiguration.DownQosData.GetWeightValues(), cpeIds);
                        }

                    }
                    else                        // other way round
                    {
                        if (_qosCpeConfiguration.DownQosData.IsWeightDirty)
                        {
                            _bts.SetAttributeData(MibAttributes.QosDownWeight, _qosCpeConfiguration.DownQosData.GetWeightValues(), cpeIds);
                        }
                        SetDownQosTtl(cpeIds);
                    }
                }
            }
            // Sends all staged attributes in one request. A null reply or an error shows a message
            // and keeps the dialog open; success closes it through Cancel.
            _bts.SetDataRequest(BLConsts.eMPBLInterrupts.QOS_QUEUES_DATA, e =>
                {
                    if (e == null || e.Error != null)
                    {
                        CommunicationProblemMessage();
                        return;
                    }
                    Cancel();
                });
        }

        /// <summary>
        /// Each value is staged only if the BTS supports the feature and the value was edited.
        /// </summary>
        private void SetDownQosTtl(List<int> cpeIds)
        {
            if (_bts.Support.StrictQosSupported)
            {
                if (_qosCpeConfiguration.DownQosData.IsStrictQosDirty)
                {
                    _bts.SetAttributeData(MibAttributes.QoSDownStrict, _qosCpeConfiguration.DownQosData.GetStrictQosValues(), cpeIds);
                }
            }
            if (_bts.Support.TtlSupported)
            {
                if (_qosCpeConfiguration.DownQosData.IsTtlDirty)
                {
                    _bts.SetAttributeData(MibAttributes.QoSDownTtlMs, _qosCpeConfiguration.DownQosData.GetTtlValues(), cpeIds);
                }
            }
        }

        private void SetUpWeight(List<int> cpeIds)
        {
            if (_qosCpeConfiguration.UpQosData.IsWeightDirty)
            {
                // When the BTS supports strict QoS but the CPE does not, all four uplink strict
                // flags are cleared before the weights are written.
                if (_bts.Support.StrictQosSupported && !_cpe.Support.StrictQosSupported)
                {
                    _bts.SetAttributeData(MibAttributes.QoSUpStrict, "0,0,0,0", cpeIds);
                }
                _bts.SetAttributeData(MibAttributes.QosUpWeight, _qosCpeConfiguration.UpQosData.GetWeightValues(), cpeIds);
            }
        }
        /// <summary>
        /// Same rules as SetDownQosTtl, applied to the uplink.
        /// </summary>
        private void SetUpQosTtl(List<int> cpeIds)
        {
            if (_bts.Support.StrictQosSupported)
            {
                if (_qosCpeConfiguration.UpQosData.IsStrictQosDirty)
                {
                    _bts.SetAttributeData(MibAttributes.QoSUpStrict, _qosCpeConfiguration.UpQosData.GetStrictQosValues(), cpeIds);
                }
            }
            if (_bts.Support.TtlSupported)
            {
                if (_qosCpeConfiguration.UpQosData.IsTtlDirty)
                {
                    _bts.SetAttributeData(MibAttributes.QoSUpTtlMs, _qosCpeConfiguration.UpQosData.GetTtlValues(), cpeIds);
                }
                
            }
        }

        protected override void OnActivate()
        {
            DisplayName = "QoS Configuration";
            // Stays busy until the reply comes; the callback resets it.
            IsBusy = true;
            
            // Busy is cleared on every path of the reply. The data is requested for this dialog's
            // CPE id.
            _bts.GetDataRequest(BLConsts.eMPBLInterrupts.QOS_QUEUES_DATA, e =>
                {
                    if (e == null || e.Error != null)
                    {
                        CommunicationProblemMessage();
                        IsBusy = false;
                        return;
                    }
                    // A reply is used only when it is a list whose first two items are present.
                    // Anything else counts as a communication problem.
                    if (e.Responce.DataObject is List<object> objectCollection &&
                        objectCollection[0] != null && objectCollection[1] != null)
                    {
                        InitView(objectCollection[0] as IQosCpeData, objectCollection[1] as IQosBtsData);
                        // Records the loaded BTS values as the baseline that IsModeDirty and
                        // AreValuesDirty compare against.
                        QosViewModelData.UpdateInitialValues();
                        IsBusy = false;
                    }
                    else
                    {
                        CommunicationProblemMessage();
                        IsBusy = false;
                    }

                }
                , _cpeId);
            base.OnActivate();
        }

        private void InitView(IQosCpeData cpeQosData, IQosBtsData btsQosData)
        {
            _qosCpeConfiguration.InitView(cpeQosData);
            // On a reload the existing queue view model is refreshed. Otherwise one is created
            // once, with 4 or 8 queues according to BTS support.
            if (QosViewModelData != null)
            {
                QosViewModelData.InitData(btsQosData);
            }
            else
            {
                if (!_bts.Support.Qos8Queues)
                {
                    QosViewModelData = new QosBts4QueuesViewModel(_bts, btsQosData);
                }
                else
                {
                    QosViewModelData = new QosBts8QueuesViewModel(_bts, btsQosData);
                }
            }
        }
        #endregion

    }
}
