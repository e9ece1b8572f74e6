/*
 * Backs one row of a QoS queue editor. The row's enabled flag and its minimum and maximum priority
 * strings live in a QueueData value. _currentData holds the edits, and _initialData is the
 * baseline that IsDirty compares against and that re-enabling restores from. The owner loads a row
 * with UpdateValues and calls UpdateInitial after committing, while SetVoipStatus renames the row
 * and reloads it. IDataErrorInfo validation parses each priority field and range-checks it against
 * QosMaxValueAllowed, but only while the queue is enabled.
 */
using System;
using System.ComponentModel;
using LogoFX.ViewModels;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    public abstract class QosBtsQueueViewModel : ObjectViewModel<QosBtsQueueViewModel.QueueData>, IDataErrorInfo
    {
        public struct QueueData : IEquatable<QueueData>
        {
            public bool QosQueueEnabled;
            public string QosMinPriority;
            public string QosMaxPriority;
            public int QosMaxValueAllowed;

            /// <summary>
            /// Equals compares only the enabled flag and the two priority strings, so changing
            /// QosMaxValueAllowed alone never makes IsDirty true.
            /// </summary>
            public bool Equals(QueueData other)
            {
                return (QosQueueEnabled == other.QosQueueEnabled &&
                        QosMinPriority == other.QosMinPriority &&
                        QosMaxPriority == other.QosMaxPriority);
            }

            public bool IsEnabled { get { return true; } }

        }
        private const string VOIP_TITLE = "Voice over IP";

        private string _initialName;
        private QueueData _initialData;
        private QueueData _currentData;
        private int _maxCharacterLength;

        private bool _isVoipEnabled;
        private string _qosQueueName;

        public bool QosQueueEnabled
        {
            get { return _currentData.QosQueueEnabled; }
            set
            {
                _currentData.QosQueueEnabled = value;

                // Re-enabling restores the priorities from the last baseline, and disabling blanks
                // them. A blank minimum is what the owner's BuildPrioritiesStr turns into -1.
                if(value)
                {
                    QosMinPriority = _initialData.QosMinPriority;
                    QosMaxPriority = _initialData.QosMaxPriority;
                }
                else
                {
                    QosMinPriority = string.Empty;
                    QosMaxPriority = string.Empty;
                }

                OnPropertyChanged(() => QosQueueEnabled);
            }
        }

        public string QosQueueName
        {
            get { return _qosQueueName; }
            private set
            {
                _qosQueueName = value;
                NotifyOfPropertyChange(() => QosQueueName);
            }
        }
        
        public GlobalConsts.eQoSQueues QosQueueType { get; private set;}        
        public string QosMinPriority
        {
            get { return _currentData.QosMinPriority; }
            set
            {
                _currentData.QosMinPriority = value;

                OnPropertyChanged(() => QosMinPriority);
            }
        }
        
        public string QosMaxPriority
        {
            get { return _currentData.QosMaxPriority; }
            set
            {
                _currentData.QosMaxPriority = value; 

                OnPropertyChanged(() => QosMaxPriority);
            }
        }

        public int QosMaxCharacterLength { get { return _maxCharacterLength; } }
        public int QosMaxValueAllowed 
        { 
            get { return _currentData.QosMaxValueAllowed; }
            set
            {
                _currentData.QosMaxValueAllowed = value;
                // The digit count of the largest allowed value: 63 gives 2 and 7 gives 1.
                _maxCharacterLength = _currentData.QosMaxValueAllowed.ToString().Length;
                OnPropertyChanged(() => QosMaxValueAllowed);
                OnPropertyChanged(() => QosMaxCharacterLength);
            }
        }

        public bool IsDirty
        {
            get { return (!_currentData.Equals(_initialData)); }
        }

        public bool IsVoipEnabled
        {
            get { return _isVoipEnabled; }
            set
            {
                _isVoipEnabled = value;
                NotifyOfPropertyChange(() => IsVoipEnabled);
            }
        }
        protected QosBtsQueueViewModel(string name, GlobalConsts.eQoSQueues qosQueueType)
        {           
            _initialName = name;
            QosQueueName = _initialName;
            QosQueueType = qosQueueType;
        }

        /// <summary>
        /// Loads one snapshot as both baseline and current data, so IsDirty reads false afterward.
        /// It then re-raises a notification for every bound property.
        /// </summary>
        public void UpdateValues(QueueData queueData)
        {
            _initialData = queueData;
            _currentData = queueData;
            _maxCharacterLength = _currentData.QosMaxValueAllowed.ToString().Length;

            OnPropertyChanged(()=> QosMinPriority);
            OnPropertyChanged(()=> QosMaxPriority);
            OnPropertyChanged(()=> QosMaxValueAllowed);
            OnPropertyChanged(()=> QosMaxCharacterLength);
            OnPropertyChanged(()=> QosQueueEnabled);
            OnPropertyChanged(() => QosQueueName);
        }

        public void UpdateInitial()
        {
            // Called after a commit so the saved values become the new baseline for IsDirty and
            // for restoring on re-enable.
            _initialData = _currentData;
        }

        public string this[string columnName]
        {
            get
            {
                // A disabled queue never reports an error, whatever its fields hold.
                string error = string.Empty;

                if (QosQueueEnabled)
                {
                    string value = string.Empty;
                    switch (columnName)
                    {
                        case "QosMinPriority":
                            value = QosMinPriority;
                            break;
                        case "QosMaxPriority":
                            value = QosMaxPriority;
                            break;
                        default:
                            break;
                    }

                    int intValue;
                    // Text that is not a number, including an empty field, gets the digits-only
                    // message. A number is checked by GlobalMethods.CheckRange, and its message is
                    // formatted with 0 and QosMaxValueAllowed.
                    if (int.TryParse(value, out intValue))
                    {
                        if (!GlobalMethods.CheckRange(intValue, 0, QosMaxValueAllowed))
                            error = string.Format(GlobalResource.QosPriorityErrorTooltip, 0, QosMaxValueAllowed);
                    }
                    else
                        error = GlobalResource.QosOnlyDigitsErrorTooltip;
                }
                return error;
            }
        }

        public string Error
        {
            get
            {
                return string.Empty;
            }
        }

        public void SetVoipStatus(bool isVoipEnabled)
        {
            // A queue whose baseline has no maximum (it was disabled when loaded) is left alone,
            // so it keeps its name and VoIP flag.
            if(string.IsNullOrEmpty(_initialData.QosMaxPriority))
            {
                return;
            }
            IsVoipEnabled = isVoipEnabled;
            QosQueueName = isVoipEnabled ? VOIP_TITLE : _initialName;
            // Reloading _currentData re-raises every notification. Because UpdateValues also
            // copies it into the baseline, any unsaved edits become the baseline too.
            UpdateValues(_currentData);
        }

    }
}
