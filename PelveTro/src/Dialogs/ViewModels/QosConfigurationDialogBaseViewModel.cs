using System.Windows.Input;
using BraveRo.Dialogs.ViewModels;
using WmuxCommonCS;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Base of the QoS dialogs of an HSU (sector) and of a point-to-point link: the HSU's QoS queues
    /// (QosCpeConfiguration), OK that applies the changes and Cancel. The derived dialog decides what
    /// is valid, what changed and which SNMP sets apply it.
    /// </summary>
    public abstract class QosConfigurationDialogBaseViewModel : Screen
    {
        protected QosCpeConfigurationDialogViewModel _qosCpeConfiguration;
        private bool _isQosBtsConfigurationVisible;

        protected QosConfigurationDialogBaseViewModel(ICpe cpe, IBts bts)
        {
            _qosCpeConfiguration = new QosCpeConfigurationDialogViewModel(cpe, bts);
        }

        public QosCpeConfigurationDialogViewModel QosCpeConfiguration
        {
            get { return _qosCpeConfiguration; }
        }

        /// <summary>Whether the base station's priority settings are shown too (point-to-point only).</summary>
        public bool IsQosBtsConfigurationVisible
        {
            get { return _isQosBtsConfigurationVisible; }
            set
            {
                _isQosBtsConfigurationVisible = value;
                NotifyOfPropertyChange(() => IsQosBtsConfigurationVisible);
            }
        }

        private bool _isBusy;

        /// <summary>True while the sets or gets of the dialog are in progress (the view shows a busy sign).</summary>
        public bool IsBusy
        {
            get { return _isBusy; }
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        /// <summary>The unit did not answer a get or set.</summary>
        protected void CommunicationProblemMessage()
        {
            MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxUnableToCommunicate, DisplayName);
        }

        public abstract bool IsConfigurationValid { get; }

        public ICommand OkCommand
        {
            get { return ActionCommand.When(() => IsConfigurationValid).Do(ApplyChanges); }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(() => TryClose()); }
        }

        protected abstract void ApplyChanges();

        protected abstract void SetParameters();
    }
}
