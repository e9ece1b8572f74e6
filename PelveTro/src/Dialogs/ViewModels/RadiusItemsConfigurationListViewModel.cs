using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Linq;
using LogoFX.Infra;
using WmuxDALIntefaces;
using System.Windows.Input;
using LogoFX.ViewModels;
using LogoFX.Async;
using Caliburn.Micro;
using BraveRo.Dialogs.ViewModels;
using WmuxCommonCS;
using System.Windows;
using System.Collections.Extensions;
using WmuxDALCommon;

namespace PelveTro.Dialogs.ViewModels
{
    public class RadiusItemsConfigurationListViewModel<T> : ObjectViewModel where T : IRadiusAuthenticationTableItem
    {
        private const string ARE_YOU_SURE = "Are you sure you want to remove this item?";

        private string _featureName;
        private IDevice _device;
        private bool _isRadiusEnabled;

        /// <summary>
        /// Editing is offered only when the device is an IBts.
        /// </summary>
        public bool IsEditAllowed
        {
            get
            {
                return _device is IBts;
            }
        }

        /// <summary>
        /// Set by the owning page. While it is true, OpenClearItemRequest refuses to clear the last
        /// remaining entry.
        /// </summary>
        public bool IsRadiusEnabled
        {
            get
            {
                return _isRadiusEnabled;
            }
            set
            {
                _isRadiusEnabled = value;
                NotifyOfPropertyChange(() => IsRadiusEnabled);
            }
        }

        public ObservableCollection<T> ItmsList
        {
            get;
            set;
        }

        public ICommand EditItemCommand
        {
            get
            {
                // The bound entry arrives as the typed command parameter.
                return ActionCommand<T>.Do((a => OpenEditItemDialog(a)));
            }
        }

        public ICommand ClearItemCommand
        {
            get
            {
                return ActionCommand<T>.Do((a => OpenClearItemRequest(a)));
            }
        }

        public RadiusItemsConfigurationListViewModel(IDevice device, string featureName)
        {
            _device = device;
            _featureName = featureName;
            ItmsList = new AddRangeObservableCollection<T>();
        }

        /// <summary>
        /// Replaces the whole contents: the list is emptied first, then the given items are added
        /// in order. The owning page calls this once the device data arrives.
        /// </summary>
        public void UpdateCollection(List<T> items)
        {
            ItmsList.Clear();
            ItmsList.AddRange(items);
        }

        /// <summary>
        /// ShowDialog blocks until the dialog closes, so IsUpdateRequired is read only after the
        /// user has finished. Nothing is sent after a cancel or an OK with no change.
        /// </summary>
        private void OpenEditItemDialog(T item)
        {
            EditRadiusAuthenticationItemViewModel dc = new EditRadiusAuthenticationItemViewModel(_featureName, item);
            IoC.Get<IWindowManager>().ShowDialog(dc, null);
            if (true == dc.IsUpdateRequired)
            {
                string ip = dc.IpAddress;
                string subNet = dc.SubnetMask;

                PerformSetData(ip, subNet, item);
            }
        }

        private void OpenClearItemRequest(T item)
        {
            if (true == IsRadiusEnabled)
            {
                if (1 == ItmsList.Count(a => !a.IsEmpty) && false == item.CanUserDeleteAll)
                {
                    MessageBoxViewModel.Show(GlobalResource.RadiusAtLeastOneAclShouldBe, _featureName, MessageBoxButton.OK, MessageBoxImage.None, false, null);
                    return;
                }
            }

            if (MessageBoxResult.No == MessageBoxViewModel.Show(ARE_YOU_SURE, _featureName, MessageBoxButton.YesNo, MessageBoxImage.Question, false, null))
            {
                return;
            }

            // Clearing writes the all-zero address and mask, which is the same value the edit
            // dialog refuses as input.
            string ip = "0.0.0.0";
            string subnet = "0.0.0.0";

            PerformSetData(ip, subnet, item);
        }

        /// <summary>
        /// The two SetAttributeData calls stage values for the item's row (item.Index), and
        /// SetDataRequest sends them. item.UpdateData runs only in the success callback, so the
        /// list shows new values only after the device accepted them. On a null or failed response,
        /// the item keeps its old values and a message is shown.
        /// </summary>
        private void PerformSetData(string ip, string subnet, T item)
        {
            _device.SetAttributeData(item.MibForIpAddress, ip, item.Index);
            _device.SetAttributeData(item.MibForSubnet, subnet, item.Index);
            _device.SetDataRequest(BLConsts.eMPBLInterrupts.MPBL_CALL_FLOW_NOTHING, (e =>
                {
                    if (null == e || null != e.Error)
                    {
                        MessageBoxViewModel.Show(GlobalResource.SetCouldNotBePerformedMsg, "MessageBox", MessageBoxButton.OK, MessageBoxImage.None, false, null);
                        return;
                    }

                    item.UpdateData(ip, subnet);
                }));
        }
    }
}
