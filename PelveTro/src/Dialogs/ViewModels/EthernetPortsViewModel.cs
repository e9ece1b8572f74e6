/*
 * Wraps a device's Ethernet port models as child view models and shows a QoS warning when any
 * port's desired state is Inactive or Disable. Subscribing to each model's PropertyChanged lets a
 * DesiredState change re-raise IsQosAffectedVisible, whose getter also sets QosAffectedText. With
 * a null model list no ports are built, NoDataVisibility is set and the warning stays hidden.
 * UpdateInternalData unsubscribes the old models before adding new ones.
 */
using System;
using LogoFX.ViewModels;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    public class EthernetPortsViewModel : ObjectViewModel<IEthernetPort>
    {
        private readonly ObservableCollection<EthernetPortViewModel> _ports;

        private string _qosAffectedText;
        private readonly IDevice _device;
        private bool _isBridgingEnabled;

        public bool IsSupportsTwoLans { get; set; }
        public bool IsTwoLansEnabled { get; set; }
        public bool IsBridgingEnabled
        {
            get
            {
                return _isBridgingEnabled;
            }
            set
            {
                _isBridgingEnabled = value;
                NotifyOfPropertyChange(() => IsBridgingEnabled);
            }
        }

        public EthernetPortsViewModel(IEnumerable<IEthernetPort> models, IDevice device)
        {
            _device = device;
            if (models != null)
            {
                _ports = new ObservableCollection<EthernetPortViewModel>();
                models.ForEach(a =>
                {
                    _ports.Add(new EthernetPortViewModel(a, _device));
                    a.PropertyChanged += ModelPropertyChanged;
                });

                UpdateQosWarningVisibility();

                // A product id containing "IDU" rules out two-LAN support further down.
                var isTN900 = device.Product.ProductId.Contains("IDU");
                //Lan2
                this.IsSupportsTwoLans = device.Support.Lan2Supported &&
                                      (device is ICpeRemote || device is ICpePtp) &&
                                      (device.Ethernet.NumberOfPorts == 2)
                                      && (!isTN900);

                // The && operators short-circuit, so the ICpe casts run only when two LANs are
                // supported and the device is accessible. Enabling then needs a full-mode,
                // HW-error or failed-ACM link state.
                this.IsTwoLansEnabled = IsSupportsTwoLans && device.IsAccessible &&
                      ((((ICpe)device).LinkState == BLConsts.eCpeStates.CPEStateFullMode) ||
                       (((ICpe)device).LinkState == BLConsts.eCpeStates.CPEStateHWErrorMode) ||
                       (((ICpe)device).LinkState == BLConsts.eCpeStates.CPEStateFailedACM));


                DataVisibility = true;
            }
            else
            {
                NoDataVisibility = true;
            }
        }

        private void ModelPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (e.PropertyName.Equals("DesiredState"))
            {
                UpdateQosWarningVisibility();
            }
        }

        public ObservableCollection<EthernetPortViewModel> Children
        {
            get { return _ports; }
        }

        public void UpdateInternalData(IEnumerable<IEthernetPort> models)
        {
            _ports.ForEach(a =>
            {
                // Unsubscribing before Clear stops the old models from still driving this view
                // model's warning.
                if (a.Model != null) a.Model.PropertyChanged -= ModelPropertyChanged;
            });

            _ports.Clear();

            models.ForEach(a =>
            {
                _ports.Add(new EthernetPortViewModel(a, _device));
                a.PropertyChanged += ModelPropertyChanged;
            });

            UpdateQosWarningVisibility();
        }

        private void UpdateQosWarningVisibility()
        {
            OnPropertyChanged(() => IsQosAffectedVisible);
        }

        public bool IsQosAffectedVisible
        {
            get
            {
                // This guard keeps the getter from touching _ports, which is not created when
                // there is no data.
                if (NoDataVisibility) return false;

                bool res = true;
                if (_ports.Any(a => (a.Model.DesiredState == GlobalConsts.eLanDesiredStatus.Inactive || a.Model.DesiredState == GlobalConsts.eLanDesiredStatus.Disable)))
                {
                    res = false;
                    QosAffectedText = GlobalResource.qosPortAffect;
                }
                else
                {
                    QosAffectedText = "";
                }

                // Inverted: true when at least one port is Inactive or Disable.
                return (!res);
            }
        }

        public string QosAffectedText
        {
            get { return _qosAffectedText; }
            private set
            {
                _qosAffectedText = value;
                OnPropertyChanged(() => QosAffectedText);
            }
        }

        public bool NoDataVisibility { get; private set; }
        public bool DataVisibility { get; private set; }

        public void UpdateBridging(bool lanPortsConnection)
        {
            IsBridgingEnabled = lanPortsConnection;
        }
    }
}
