/*
 * Edits one RADIUS address entry in a modal dialog. The IP address and subnet mask start as the
 * entry's current values, and OK runs validation before closing. Typing in either field clears any
 * error being shown. The dialog writes nothing back itself: it only sets IsUpdateRequired and
 * closes, and the caller reads IpAddress and SubnetMask afterwards. Cancel closes with
 * IsUpdateRequired left false.
 */
using System;
using System.Net;
using WmuxDALIntefaces;
using Caliburn.Micro;
using System.Windows.Input;
using LogoFX.Infra;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    public class EditRadiusAuthenticationItemViewModel : Screen
    {
        private const string TITLE_PREFIX = "Edit - ";

        /// <summary>
        /// Values at open time. IsDataChanged compares the current fields against these to decide
        /// whether OK has anything to apply.
        /// </summary>
        private readonly string _initialIp;
        private readonly string _initialMask;
        private string _ipAddress;
        private string _subnetMask;
        private string _errorMessage;
        private string _title;
        private IRadiusAuthenticationTableItem _item;

        public string IpAddress
        {
            get
            {
                return _ipAddress;
            }
            // Every assignment raises the change notification and wipes ErrorMessage, including
            // the one made in the constructor. An error therefore stays only until the next edit
            // of either field.
            set
            {
                _ipAddress = value;
                NotifyOfPropertyChange(() => IpAddress);
                ClearError();
            }
        }

        public string SubnetMask
        {
            get
            {
                return _subnetMask;
            }
            set
            {
                _subnetMask = value;
                NotifyOfPropertyChange(() => SubnetMask);
                ClearError();
            }
        }

        public string ErrorMessage
        {
            get
            {
                return _errorMessage;
            }
            set
            {
                _errorMessage = value;
                NotifyOfPropertyChange(() => ErrorMessage);
            }
        }

        /// <summary>
        /// Empty fields count as changed so that OK goes on to validation and shows the empty-field
        /// message instead of silently closing. Otherwise the check is plain string equality with
        /// no parsing, so any textual difference, even an added space, counts as a change.
        /// </summary>
        public bool IsDataChanged
        {
            get
            {
                if (string.IsNullOrEmpty(IpAddress))
                {
                    return true;
                }

                if (string.IsNullOrEmpty(SubnetMask))
                {
                    return true;
                }

                return !(_initialIp.Equals(IpAddress) && _initialMask.Equals(SubnetMask));
            }
        }

        /// <summary>
        /// A new command is built on each read. Cancel only closes, so IsUpdateRequired stays false
        /// and the caller sends nothing.
        /// </summary>
        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(CloseDialog);
            }
        }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.Do(ApplyRequested);
            }
        }

        public bool IsUpdateRequired { get; private set; }

        /// <summary>
        /// item must be non-null, and its current address and mask become the baseline. Assigning
        /// through the property setters also runs ClearError, and ErrorMessage is then set empty
        /// explicitly.
        /// </summary>
        public EditRadiusAuthenticationItemViewModel(string featureName, IRadiusAuthenticationTableItem item)
        {
            _title = TITLE_PREFIX + featureName;
            _item = item;

            _initialIp = item.IpAddress;
            _initialMask = item.SubnetMask;

            IpAddress = _initialIp;
            SubnetMask = _initialMask;

            ErrorMessage = string.Empty;
        }

        /// <summary>
        /// DisplayName is set before the base handler runs, using the featureName given to the
        /// constructor. For example, the ACL list passes its title, giving "Edit - Access Control
        /// List".
        /// </summary>
        protected override void OnViewLoaded(Object view)
        {
            DisplayName = _title;

            base.OnViewLoaded(view);
        }

        /// <summary>
        /// Public hook for the view, with the same effect as editing a field: any shown error is
        /// cleared.
        /// </summary>
        public void DataChanged()
        {
            ClearError();
        }

        private void ClearError()
        {
            ErrorMessage = string.Empty;
        }

        private void CloseDialog()
        {
            TryClose();
        }

        /// <summary>
        /// Order matters here. An unchanged entry closes without setting IsUpdateRequired. A
        /// changed but invalid entry keeps the dialog open with ErrorMessage set. Only a valid
        /// change sets the flag and then closes.
        /// </summary>
        private void ApplyRequested()
        {
            if (false == IsDataChanged)
            {
                CloseDialog();
                return;
            }

            if (false == ValidateInputData())
            {
                return;
            }

            IsUpdateRequired = true;
            CloseDialog();
        }

        /// <summary>
        /// Checks run in sequence and stop at the first failure, leaving that failure's message in
        /// ErrorMessage. The method returns true only when every check passes.
        /// </summary>
        private bool ValidateInputData()
        {
            if (string.IsNullOrEmpty(IpAddress) || string.IsNullOrEmpty(SubnetMask))
            {
                ErrorMessage = "Fields cannot be empty";
                return false;
            }

            System.Net.IPAddress ipValue;
            if (!System.Net.IPAddress.TryParse(IpAddress, out ipValue))
            {
                ErrorMessage = "IP Address is Invalid";
                return false;
            }

            if (ipValue.ToString() == "0.0.0.0")
            {
                ErrorMessage = "IP Address is Invalid";
                return false;
            }

            System.Net.IPAddress maskValue;
            if (!System.Net.IPAddress.TryParse(SubnetMask, out maskValue))
            {
                ErrorMessage = "Subnet Mask is Invalid";
                return false;
            }

            if (maskValue.ToString() == "0.0.0.0")
            {
                ErrorMessage = "Subnet Mask is Invalid";
                return false;
            }

            String theResult = "";
            Int32 theErrorCode = 0;
            // IsIpParamsValid reports problems through theResult, and an empty string means no
            // complaint. Neither its return value nor theErrorCode is read afterwards.
            CValidateIPs.IsIpParamsValid(IpAddress, string.Empty, SubnetMask, "0.0.0.0", true, ref theResult, ref theErrorCode, false);

            // Set only when the library returns its all-zeros subnet result for the exact mask
            // 255.255.255.255. In that one case validation continues to the length check instead
            // of failing.
            bool inZeroErrorCode = false;
            if (theResult != string.Empty)
            {
                if (theResult == GlobalResource.ipEnterIp)
                {
                    ErrorMessage = "Please enter IP address";
                }
                else if (theResult == GlobalConsts.WmuxInvalidSubNetAllOnes)
                {
                    ErrorMessage = "Invalid Subnet Mask.";
                }
                else if (theResult == GlobalConsts.WmuxInvalidSubNetZeros)
                {
                    if (SubnetMask != "255.255.255.255")
                    {
                        ErrorMessage = "Invalid Subnet Mask.";
                    }
                    else
                    {
                        inZeroErrorCode = true;
                    }
                }
                else if (theResult == GlobalResource.ipInvalidSubnetCont)
                {
                    ErrorMessage = "Invalid Subnet Mask.";
                }
                else if (theResult == GlobalResource.ipInvalidSubnetZero)
                {
                    ErrorMessage = "Invalid Subnet Mask.";
                }
                else if (theResult == GlobalResource.ipInvalidSubnetOnes)
                {
                    ErrorMessage = "Invalid Subnet Mask.";
                }
                else
                {
                    // Any other message from the library is shown exactly as returned.
                    ErrorMessage = theResult;
                }

                if (!inZeroErrorCode)
                {
                    return false;
                }
            }

            byte[] inIpByte = ipValue.GetAddressBytes();
            byte[] inIpByte1 = maskValue.GetAddressBytes();

            if (inIpByte.Length != inIpByte1.Length)
            {
                ErrorMessage = "Lengths of IP address and subnet mask do not match.";
                return false;
            }

            return true;
        }
    }
}
