/*
 * Checks a batch of bulk-configuration orders before they are sent. Validator rebuilds, on each
 * call, a map from MIB name to a list of rule objects. It then runs every rule of an order on the
 * string form of its SetValue and copies the first error onto the order. The rules here derive
 * from EmptyValueValidation, which stores the value and flags blank input, and subclasses call it
 * first and stop once an error is recorded. Cross-order rules keep the whole batch to demand
 * companion MIBs, and the channel rule also writes a generated bitmap back into the
 * channel-allowability order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl.BulkConfig
{
    internal class Validator
    {
        #region message consts

        /// <summary>
        /// Templates containing {0} are filled by string.Format inside the rules; the others are
        /// used verbatim as error descriptions or order status.
        /// </summary>
        public const string VALUE_IS_EMPTY = "Value is empty";
        public const string VALUE_IS_TOO_SHORT = "Value should should contain at least {0} characters";
        public const string VALUE_IS_TOO_LONG = "Value should not be longer then {0} characters";
        public const string VALUE_IS_NOT_NUMERIC = "Value {0} is not numeric";
        public const string VALUE_IS_GREATER = "Value should be less than {0}";
        public const string VALUE_IS_LESS = "Value should be greater than {0}";

        public const string MIB_IS_REQUIRED = "Parameter {0} is mandatory for this set";

        public const string CBW_IS_OUT_OF_LIST = "CBW list does not contains value {0}";
        public const string FREQ_IS_OUT_OF_LIST = "Frequency {0} is out of permitted range";
        public const string FREQ_IS_NOT_ALLOWABLE = "Frequency {0} is not permitted";
        public const string COMMUNICATION_PROBLEM = "Network connectivity problem";
        public const string NO_CBW_WAS_PASSED = "No Channel bandwidth is found";
        public const string CBW_LIST_IS_EMPTY = "No Channel bandwidth list is found";
        public const string INCOMPATIBLE_LINK_STATE = "Incompatible link state";
        public const string INVALID_IP_ADDRESS = "IP Address is invalid";
        public const string NOT_ENOUGH_PARAMETERS = "Not enough parameters";

        public const string TOTAL_SUM_IS_GREATER_THEN = "Total sum is greater than {0}";
        public const string PTP_LINK_IS_REQUIRED = "PTP link is required";

        public const string SNMPV3_CONNECTION_IS_REQUIRED = "SNMPv3 Connection is required";

        public const string VALIDATION_FAILED = "Validation failed";
        #endregion

        /// <summary>
        /// Cleared and refilled at the start of every Validate call, because several rules capture
        /// the orders list and device passed to that call.
        /// </summary>
        private readonly Dictionary<string, List<ICanValidate>> _validationRules;

        public Validator()
        {
            _validationRules = new Dictionary<string, List<ICanValidate>>();
            AllowableOrders = new List<ConfigSetOrder>();
        }

        /// <summary>
        /// Supplies display names for missing-parameter messages. It must be filled before
        /// Validate, since the names are looked up while the rules are being built.
        /// </summary>
        public List<ConfigSetOrder> AllowableOrders { get; set; }

        /// <summary>
        /// Determines name of the set to wich mibName belongs to 
        /// </summary>
        /// <param name="mibName"></param>
        /// <returns></returns>
        private string GetOrderNameByMibOid(string mibName)
        {
            // Returns the OrderName of the first allowable order with this MIB name, or the MIB
            // name itself when none matches, so the message always has some text.
            if (AllowableOrders.Any(a => a.MibName.Equals(mibName)))
            {
                return AllowableOrders.Find(a => a.MibName.Equals(mibName)).OrderName;
            }
            return mibName;
        }

        /// <summary>
        /// Always returns an empty string. Results are reported only through each order's IsValid,
        /// ErrorDescription and OrderStatus.
        /// </summary>
        public string Validate(List<ConfigSetOrder> orders, ILocalDevice device)
        {
            _validationRules.Clear();

            // The channel and bandwidth rules each require the other's MIB in the same batch, so a
            // frequency cannot be set without a bandwidth and vice versa. Constructing
            // ChannelSetValidation also sends an asynchronous channel request to the device.
            _validationRules.Add(MibAttributes.ChannelAllowabilityStr, new List<ICanValidate>()
                                                                           {
                                                                               new ChannelSetValidation(orders,
                                                                                                        MibAttributes.
                                                                                                            ChannelBW,
                                                                                                        device,
                                                                                                        GetOrderNameByMibOid(
                                                                                                            MibAttributes
                                                                                                                .
                                                                                                                ChannelBW))
                                                                           });
            _validationRules.Add(MibAttributes.ChannelBW, new List<ICanValidate>()
                                                              {
                                                                  new CbwSetValidation(orders, MibAttributes.ChannelAllowabilityStr, device, GetOrderNameByMibOid(MibAttributes.ChannelAllowabilityStr))
                                                              });
            // SectorId
            _validationRules.Add(MibAttributes.SectorId, new List<ICanValidate>()
                                                             {
                                                                 new StringLengthValidation(8, 24)
                                                             });

            _validationRules.Add(MibAttributes.SysLocation, new List<ICanValidate>()
                                                                {
                                                                    new StringLengthValidation(1, 32)
                                                                });

            _validationRules.Add(MibAttributes.SysName, new List<ICanValidate>()
                                                            {
                                                                new StringLengthValidation(1, 32)
                                                            });

            // IP Address
            _validationRules.Add(MibAttributes.IpAddress, new List<ICanValidate>()
                                                              {
                                                                  new IpAddressValidation()
                                                              });

            // IntValueValidation bounds are inclusive: VlanId accepts 0 to 4094 and VlanPriority
            // accepts 0 to 7.
            _validationRules.Add(MibAttributes.VlanId, new List<ICanValidate>()
                                                              {
                                                                  new IntValueValidation(0, 4094)
                                                              });

            _validationRules.Add(MibAttributes.VlanPriority, new List<ICanValidate>()
                                                                  {
                                                                      new IntValueValidation(0, 7)
                                                                  });

            // Tx Power
            _validationRules.Add(MibAttributes.DesiredTxPower, new List<ICanValidate>()
                                                                   {
                                                                       new IntValueValidation(-1, 25)
                                                                   });

            // Traps (username, pass, destination)
            _validationRules.Add(MibAttributes.TrapUserName, new List<ICanValidate>()
                                                                 {
                                                                     new StringLengthValidation(1, 24),
                                                                     new MibExistanceValidation(orders, MibAttributes.TrapPassword, GetOrderNameByMibOid(MibAttributes.TrapPassword))
                                                                 });

            // TrapPassword has only a length rule, while the trap user name rule above also
            // demands a TrapPassword order. The pairing is therefore enforced from the user name
            // side only.
            _validationRules.Add(MibAttributes.TrapPassword, new List<ICanValidate>()
                                                                 {
                                                                     new StringLengthValidation(8, 24)
                                                                 });

            _validationRules.Add(MibAttributes.TrapDestination, new List<ICanValidate>()
                                                                    {
                                                                        new IpAddressValidation()
                                                                    });

            _validationRules.Add(MibAttributes.NtpServerIp, new List<ICanValidate>()
                                                                {
                                                                    new IpAddressValidation()
                                                                });



            _validationRules.Add(MibAttributes.BtsOpMode, new List<ICanValidate>()
                                                              {
                                                                  new IntValueValidation(1, 2)
                                                              });



            // Configuring HSS
            _validationRules.Add(MibAttributes.HssDesiredState, new List<ICanValidate>()
                                                                    {
                                                                        new IntValueValidation(4, 5)
                                                                    });

            // The range 4 to 4 accepts only the value 4, and the order also needs an
            // HssDesiredState order in the same batch.
            _validationRules.Add(MibAttributes.HssDesiredSyncProtocol, new List<ICanValidate>()
                                                                           {
                                                                               new IntValueValidation(4, 4),
                                                                               new MibExistanceValidation(orders, MibAttributes.HssDesiredState, GetOrderNameByMibOid(MibAttributes.HssDesiredState))
                                                                           });

            _validationRules.Add(MibAttributes.TrapPort, new List<ICanValidate>()
                                                             {
                                                                 new IntValueValidation(1, 65535)
                                                             });

            _validationRules.Add(MibAttributes.WiFiPowerMode, new List<ICanValidate>()
                                                                  {
                                                                      new IntValueValidation(2, 3)
                                                                  });

            // The SNMP user name and password each require the other in the batch, unlike the trap
            // pair.
            _validationRules.Add(MibAttributes.SnmpUserName, new List<ICanValidate>()
                                                                 {
                                                                     new StringLengthValidation(1, 24),
                                                                     new MibExistanceValidation(orders, MibAttributes.SnmpPassword, GetOrderNameByMibOid(MibAttributes.SnmpPassword)),
                                                                     new SnmpV3Validation()
                                                                 });

            _validationRules.Add(MibAttributes.SnmpPassword, new List<ICanValidate>()
                                                                 {
                                                                     new StringLengthValidation(8, 24),
                                                                     new MibExistanceValidation(orders, MibAttributes.SnmpUserName, GetOrderNameByMibOid(MibAttributes.SnmpUserName)),
                                                                     new SnmpV3Validation()
                                                                 });

            _validationRules.Add(MibAttributes.TrapSecurityModel, new List<ICanValidate>()
                                                                      {
                                                                          new IntValueValidation(1, 3)
                                                                      });

            _validationRules.Add(MibAttributes.SecurityModel, new List<ICanValidate>()
                                                                  {
                                                                      new IntValueValidation(1, 3)
                                                                  });

            _validationRules.Add(MibAttributes.QosCpeAdminState, new List<ICanValidate>()
                                                                     {
                                                                         new IntValueValidation(1, 2),
                                                                         new SetToHbsValidation(orders, MibAttributes.QosCpeAdminState)
                                                                     });

            // Weights must be at least four comma-separated integers totalling no more than 100.
            // For example, "40,30,20,10" passes and "50,30,20,10" fails with a sum of 110.
            _validationRules.Add(MibAttributes.QosUpWeight, new List<ICanValidate>()
                                                                {
                                                                    new ValidateCommaSeparatedSum(4, 100),
                                                                    new SetToHbsValidation(orders, MibAttributes.QosUpWeight)
                                                                });

            _validationRules.Add(MibAttributes.QosDownWeight, new List<ICanValidate>()
                                                                  {
                                                                      new ValidateCommaSeparatedSum(4, 100),
                                                                      new SetToHbsValidation(orders, MibAttributes.QosDownWeight)
                                                                  });

	        _validationRules.Add(MibAttributes.QoSUpStrict, new List<ICanValidate>()
		                                                                  {
			                                                                  new ValidateCommaSeparatedMaxOfEachOne(4, 0,1),
																			  new SetToHbsValidation(orders, MibAttributes.QoSUpStrict)
		                                                                  });

	        _validationRules.Add(MibAttributes.QoSDownStrict, new List<ICanValidate>()
		                                                                  {
			                                                                  new ValidateCommaSeparatedMaxOfEachOne(4, 0,1),
																			  new SetToHbsValidation(orders, MibAttributes.QoSDownStrict)
		                                                                  });

            _validationRules.Add(MibAttributes.QosMode, new List<ICanValidate>()
                                                            {
                                                                new IntValueValidation(3, 4)
                                                            });

			_validationRules.Add(MibAttributes.QosVlanPriorities, new List<ICanValidate>()
                                                                      {
                                                                          new ValidateCommaSeparatedMaxOfEachOne(4, -1,7)
                                                                      });

            _validationRules.Add(MibAttributes.QosDiffServPriorities, new List<ICanValidate>()
                                                                          {
                                                                              new ValidateCommaSeparatedMaxOfEachOne(4, 0,63)
                                                                          });
            // IP address, subnet mask and gateway arrive as one pipe-separated string and are
            // checked together by IpConfigValidation.
            _validationRules.Add(MibAttributes.IpAddressSubnetMaskDefaultGateWaty,
                                 new List<ICanValidate>()
                                     {
                                         new IpConfigValidation()
                                     });

            // validate each of the passed sets against its validation rules
            foreach (var order in orders)
            {
                // Orders whose MIB has no rule are only logged. They keep their current IsValid,
                // which the ConfigSetOrder constructor sets to true.
                if (!_validationRules.Keys.Contains(order.MibName))
                {
                    ErrorLogger.AddToLog(string.Format("Bulk Config: No validation for ({0})", order.MibName));
                    continue;
                }

                var validationRules = _validationRules[order.MibName];
                // Every rule runs, even after an earlier one in the list has failed. For the
                // channel-allowability order, SetValue here is still the raw frequency.
                // ChannelSetValidation then replaces it with a bitmap while it runs.
                validationRules.ForEach(a => a.Validate(order.SetValue.ToString()));

                // An order is valid only if no rule holds an error, and the reported error is the
                // first in list order. For example, an over-long SnmpUserName reports the length
                // message even when the SnmpPassword order is also missing.
                order.IsValid = validationRules.All(a => string.IsNullOrEmpty(a.ErrorDescription));

                if (!order.IsValid)
                {
                    var rule = validationRules.First(a => !string.IsNullOrEmpty(a.ErrorDescription));
                    order.ErrorDescription = rule.ErrorDescription;
                    order.OrderStatus = VALIDATION_FAILED;
                }
            }

            return string.Empty;
        }

        
    }

    /// <summary>
    /// Base of the rules in this file. It records VALUE_IS_EMPTY for null, empty or whitespace-only
    /// input and keeps the value in _mibValue for subclasses.
    /// </summary>
    internal class EmptyValueValidation : ICanValidate
    {
        protected string _mibValue;

        /// <summary>
        /// Once written, the error stays on the instance. Validator creates fresh rule instances on
        /// every Validate call.
        /// </summary>
        protected string _errorDescription;

        public bool IsValid { get; protected set; }
        public string ErrorDescription
        {
            get
            {
                return _errorDescription;
            }
        }

        /// <summary>
        /// Subclasses call this first and return if _errorDescription is set, so blank input gets
        /// only the empty-value message.
        /// </summary>
        public virtual void Validate(string mibValue)
        {
            _mibValue = mibValue;
            if (string.IsNullOrWhiteSpace(_mibValue))
            {
                _errorDescription = Validator.VALUE_IS_EMPTY;
            }
        }
    }

    /// <summary>
    /// Length bounds are inclusive character counts. With (8, 24) a 7-character value reports
    /// VALUE_IS_TOO_SHORT and a 25-character value reports VALUE_IS_TOO_LONG. The minimum is tested
    /// last, so its message would win if both tests failed.
    /// </summary>
    internal class StringLengthValidation : EmptyValueValidation
    {
        private int _minValue;

        private int _maxValue;

        public StringLengthValidation(int minVAlue, int maxValue)
        {
            _minValue = minVAlue;
            _maxValue = maxValue;
        }

        public override void Validate(string mibValue)
        {
            base.Validate(mibValue);
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            if ((mibValue.Length > _maxValue))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_TOO_LONG, _maxValue);
            }

            if ((mibValue.Length < _minValue))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_TOO_SHORT, _minValue);
            }
        }
    }

    internal class IntValueValidation : EmptyValueValidation
    {
        private int _minValue;

        private int _maxValue;

        public IntValueValidation(int minVAlue, int maxValue)
        {
            _minValue = minVAlue;
            _maxValue = maxValue;
        }

        public override void Validate(string mibValue)
        {
            base.Validate(mibValue);
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            int val;

            // int.TryParse rejects decimals such as "4.0" and numbers outside the Int32 range,
            // which are reported as not numeric rather than out of range.
            if (!int.TryParse(mibValue, out val))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_NOT_NUMERIC, mibValue);
                return;
            }

            // Both bounds are inclusive. With (-1, 25), the values -1 and 25 pass, while 26
            // reports VALUE_IS_GREATER.
            if ((val > _maxValue))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_GREATER, _maxValue);
            }

            if ((val < _minValue))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_LESS, _minValue);
            }
        }
    }

    /// <summary>
    /// Follows the same flow as IntValueValidation with double bounds. double.TryParse uses the
    /// current culture, so the accepted decimal separator follows the machine settings.
    /// </summary>
    internal class DoubleValueValidation : EmptyValueValidation
    {
        private double _minValue;

        private double _maxValue;

        public DoubleValueValidation(double minVAlue, double maxValue)
        {
            _minValue = minVAlue;
            _maxValue = maxValue;
        }

        public override void Validate(string mibValue)
        {
            base.Validate(mibValue);
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            double val;

            if (!double.TryParse(mibValue, out val))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_NOT_NUMERIC, mibValue);
                return;
            }

            if ((val > _maxValue))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_GREATER, _maxValue);
            }

            if ((val < _minValue))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_LESS, _minValue);
            }
        }
    }

    /// <summary>
    /// Passes when any order in the batch has the required MIB name, regardless of that order's
    /// value or validity.
    /// </summary>
    internal class MibExistanceValidation : EmptyValueValidation
    {
        /// <summary>
        /// The same list instance that Validator iterates. These rules read it but never add or
        /// remove orders.
        /// </summary>
        protected List<ConfigSetOrder> _orders;

        protected string _requiredMibName;

        private string _missingParameter;

        public MibExistanceValidation(List<ConfigSetOrder> orders, string mibName, string missingParameter)
        {
            _orders = orders;
            _requiredMibName = mibName;
            _missingParameter = missingParameter;
        }

        public override void Validate(string mibValue)
        {
            base.Validate(mibValue);
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }
            // When no order matches, the message names _missingParameter, the display name that
            // Validator resolved through AllowableOrders.
            if (_orders.Any(a => a.MibName.Equals(_requiredMibName)))
            {
                return;
            }

            _errorDescription = string.Format(Validator.MIB_IS_REQUIRED, _missingParameter);
        }
    }

    /// <summary>
    /// Checks the frequency in the channel-allowability order against the device's channel lists
    /// for the bandwidth in the same batch. It then replaces that order's value with a string
    /// holding a single "1" at the requested channel.
    /// </summary>
    internal class ChannelSetValidation : MibExistanceValidation
    {
        private readonly ILocalDevice _device;
        /// <summary>
        /// Filled by the TryParse in Validate and read by both list checks, and after scaling by
        /// the bitmap.
        /// </summary>
        private double _desiredFrequency;

        public ChannelSetValidation(List<ConfigSetOrder> orders, string mibName, ILocalDevice device, string missingParameter) : base(orders, mibName, missingParameter)
        {
            _device = device;

            // The request completes asynchronously. Its callback can record COMMUNICATION_PROBLEM,
            // which Validate checks before anything else.
            _device.GetDataRequest(WmuxCommonCS.BLConsts.eMPBLInterrupts.DEVICE_CYCLE_CHANNELS, ChannelInitCallback, 0);
        }

        public override void Validate(string mibValue)
        {
            // An error already recorded, for instance by ChannelInitCallback, ends validation at
            // once so it is neither overwritten nor followed by list checks.
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            // The base checks for a blank value and for a ChannelBW order in the batch, since
            // Validator passes ChannelBW as the required MIB.
            base.Validate(mibValue);

            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }


            // A non-numeric value is reported as a validation error.
            if (!double.TryParse(mibValue, out _desiredFrequency))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_NOT_NUMERIC, mibValue);
                return;
            }

            // Exceptions from device or order lookups are only logged. They leave
            // _errorDescription unchanged, so the order can still count as valid.
            try
            {
                if (!_orders.Any(a => a.MibName.Equals(MibAttributes.ChannelBW)))
                {
                    _errorDescription = Validator.NO_CBW_WAS_PASSED;
                    return;
                }

                // The bandwidth comes from the first ChannelBW order, read as the string form of
                // its SetValue.
                string cbw = _orders.First(a => a.MibName.Equals(MibAttributes.ChannelBW)).SetValue.ToString();


                InitFreqList(cbw);

            }
            catch (Exception e)
            {
                ErrorLogger.AddToLog(e.Message, e.StackTrace);
            }

        }

        private void ChannelInitCallback(LogoFX.Async.AsyncResponceEventArgs<WmuxDALIntefaces.IUIResponse> ev)
        {
            // && binds tighter than ||, so the response counts as failed when it is null, or when
            // it carries an error and has no data object. An error that still comes with data is
            // accepted.
            if (ev == null || ev.Error != null && (ev.Responce == null || ev.Responce.DataObject == null))
            {
                ErrorLogger.AddToLog("ERROR::AlignAntennaBeamsViewModel: Measuring data received with error", string.Empty);
                _errorDescription = Validator.COMMUNICATION_PROBLEM;
                return;
            }
        }

        private void InitFreqList(string cbw)
        {
            // A high-resolution manager checks the frequency alone, unscaled and without the
            // bandwidth, and generates no bitmap. Other managers take the bandwidth path, which
            // also builds the bitmap.
            if (_device.ChannelManager is IChannelManagerHR)
            {
                UpdateChannelsListHighRes();
            }
            else
            {
                UpdateChannelsList(cbw);
            }
        }

        private void UpdateChannelsListHighRes()
        {
            // Uses exact double equality, so the requested value must equal a list entry exactly.
            if (
                !((IChannelManagerHR)_device.ChannelManager).ChannelsList.Any(
                    a => a == _desiredFrequency))
            {
                _errorDescription = string.Format(Validator.FREQ_IS_OUT_OF_LIST, _desiredFrequency);
            }
        }

        private void UpdateChannelsList(string cbw)
        {
            int cbwIntVal;

            // An order with no parameters yields an empty string from SetValue, not null. Such a
            // cbw fails the integer parse below instead of this check.
            if (cbw == null)
            {
                _errorDescription = Validator.NO_CBW_WAS_PASSED;
                return;
            }

            // An empty device bandwidth list fails the order before the bandwidth value is parsed.
            if (_device.ChannelManager.CbwList.Count == 0)
            {
                _errorDescription = Validator.CBW_LIST_IS_EMPTY;
                return;
            }

            if (!int.TryParse(cbw, out cbwIntVal))
            {
                _errorDescription = string.Format(Validator.VALUE_IS_NOT_NUMERIC, cbw);
                return;
            }

            // Integer division matches the scale of CbwValue: "20000" becomes 20, and "20999" also
            // becomes 20. The values are then compared through their string forms.
            cbwIntVal = cbwIntVal / 1000;

            if (_device.ChannelManager.CbwList.All(a => !a.CbwValue.ToString().Equals(cbwIntVal.ToString())))
            {
                _errorDescription = string.Format(Validator.CBW_IS_OUT_OF_LIST, cbw);
                return;
            }

            var channelsList = _device.ChannelManager.CbwList.First(a => a.CbwValue.ToString().Equals(cbwIntVal.ToString())).ChannelsList;

            // The frequency is scaled by the same factor before exact comparison with the channel
            // values; for example, 5180000 becomes 5180.
            double freq = _desiredFrequency / 1000;

            if (channelsList.All(a => a.Value != freq))
            {
                _errorDescription = string.Format(Validator.FREQ_IS_OUT_OF_LIST, freq);
                return;
            }

            var availableFrequncy = channelsList.First(a => a.Value == freq);

            // A channel that is not admin-enabled records FREQ_IS_NOT_ALLOWABLE but does not
            // return, so the bitmap is still generated and stored.
            if (!availableFrequncy.IsAdminEnabled)
            {
                _errorDescription = string.Format(Validator.FREQ_IS_NOT_ALLOWABLE, freq);
            }

            // One character per step from MinFrequency to MaxFrequency inclusive, "1" only at the
            // requested channel; e.g. min 5, max 5.02, step 0.01 gives three characters.
            // Each step is matched to the requested channel within half a step.
            string bitMap = BuildFreqString(freq);

            // This rule runs only for orders keyed by ChannelAllowabilityStr, so at least one such
            // order exists for First to find.
            var allowabilityOrder = _orders.First(a => a.MibName.Equals(MibAttributes.ChannelAllowabilityStr));
            // ValuePresentation must be taken before GeneratedSetValue is assigned, because
            // SetValue returns any non-empty GeneratedSetValue. This keeps the original frequency
            // for display, while later reads of SetValue return the bitmap.
            allowabilityOrder.ValuePresentation = allowabilityOrder.SetValue.ToString();
            allowabilityOrder.GeneratedSetValue = bitMap;
        }

        private string BuildFreqString(double requiredChannel)
        {
            double minValue = _device.ChannelManager.MinFrequency;
            double maxValue = _device.ChannelManager.MaxFrequency;
            double resolution = _device.ChannelManager.Resolution;

            var sb = new StringBuilder();

            // Rounding absorbs floating-point error in the division. With min 5, max 5.02 and
            // resolution 0.01, the quotient can come out just under 2; Math.Round still gives 2,
            // so the last step is kept.
            int steps = (int)Math.Round((maxValue - minValue) / resolution);
            for (int i = 0; i <= steps; i++)
            {
                double d = minValue + i * resolution;
                // Each step is recomputed from minValue instead of repeatedly adding resolution,
                // so rounding error does not build up over many steps.
                sb.Append(Math.Abs(d - requiredChannel) < resolution / 2 ? "1" : "0");
            }
            return sb.ToString();
        }
    }

    internal class CbwSetValidation : MibExistanceValidation
    {
        private ILocalDevice _device;

        public CbwSetValidation(List<ConfigSetOrder> orders, string mibName, ILocalDevice device, string missingParameter)
            : base(orders, mibName, missingParameter)
        {
            _device = device;
        }

        /// <summary>
        /// Requires a channel-allowability order in the batch and a bandwidth whose value divided
        /// by 1000, truncated, appears in the device's CbwList.
        /// </summary>
        public override void Validate(string mibValue)
        {
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            base.Validate(mibValue);
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            try
            {
                int cbwIntVal;

                if (!_orders.Any(a => a.MibName.Equals(MibAttributes.ChannelAllowabilityStr)))
                {
                    _errorDescription = Validator.NO_CBW_WAS_PASSED;
                    return;
                }


                if (!int.TryParse(mibValue, out cbwIntVal))
                {
                    _errorDescription = string.Format(Validator.VALUE_IS_NOT_NUMERIC, mibValue);
                    return;
                }

                // Uses the same scaling as ChannelSetValidation: "20500" becomes 20 and is
                // accepted if CbwList has an entry whose CbwValue prints as "20".
                cbwIntVal = cbwIntVal / 1000;

                if (_device.ChannelManager.CbwList.All(a => !a.CbwValue.ToString().Equals(cbwIntVal.ToString())))
                {
                    // _mibValue equals mibValue here, because the base Validate stored it.
                    _errorDescription = string.Format(Validator.CBW_IS_OUT_OF_LIST, _mibValue);
                }
            }
            catch (Exception e)
            {

                ErrorLogger.AddToLog(e.Message, e.StackTrace);
            }
        }
    }

    internal class IpAddressValidation : EmptyValueValidation
    {
        public override void Validate(string mibValue)
        {
            base.Validate(mibValue);
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            // The helper reports a failure by writing its message into _errorDescription through
            // the ref parameter.
            CValidateIPs.IpAddressesInputValidation(mibValue, ref _errorDescription);
        }
    }

    internal class IpConfigValidation : EmptyValueValidation
    {
        public override void Validate(string mibValue)
        {
            base.Validate(mibValue);
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            // Expects "ip|mask|gateway" and ignores any parts after the third. Fewer than three
            // parts, or any blank one, gives NOT_ENOUGH_PARAMETERS; for example, "a|b|" splits
            // into three parts with the last one blank.
            string[] elements = mibValue.Split('|');
            if (elements.Count() < 3)
            {
                _errorDescription = Validator.NOT_ENOUGH_PARAMETERS;
                return;
            }

            if (string.IsNullOrWhiteSpace(elements[0]) ||
                string.IsNullOrWhiteSpace(elements[1]) ||
                string.IsNullOrWhiteSpace(elements[2]))
            {
                _errorDescription = Validator.NOT_ENOUGH_PARAMETERS;
                return;
            }

            string ip = elements[0];
            string mask = elements[1];
            string gw = elements[2];

            // Each address is checked on its own in order, and the first failure stops the rest,
            // leaving its message in _errorDescription.
            if (!CValidateIPs.IpAddressesInputValidation(ip, ref _errorDescription))
            {
                return;
            }

            if (!CValidateIPs.IpAddressesInputValidation(mask, ref _errorDescription))
            {
                return;
            }

            if (!CValidateIPs.IpAddressesInputValidation(gw, ref _errorDescription))
            {
                return;
            }


            int pingResponce = 0;
            // The combined check of address, mask and gateway runs only after all three pass
            // individually. It can also write its message through the ref parameter.
            CValidateIPs.IsIpParamsValid(ip, string.Empty, mask, gw, true, ref _errorDescription, ref pingResponce, false);
        }
    }

    internal class ValidateCommaSeparatedSum : EmptyValueValidation
    {
        private readonly int _num;

        private readonly int _sum;

        public ValidateCommaSeparatedSum(int num, int sum)
        {
            _num = num;
            _sum = sum;
        }

        public override void Validate(string mibValue)
        {
            base.Validate(mibValue);
            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            string[] elements = mibValue.Split(',');

            // At least _num parts are required, but more are allowed and all of them are summed.
            // With (4, 100), "25,25,25" fails for having too few parts.
            if (elements.Count() < _num)
            {
                _errorDescription = Validator.NOT_ENOUGH_PARAMETERS;
                return;
            }

            var parsedParameters = new List<int>();

            foreach (string s in elements)
            {
                int val;
                // int.TryParse tolerates surrounding whitespace, so "10, 20" parses, while the
                // empty part left by a trailing comma fails as not numeric.
                if (!int.TryParse(s, out val))
                {
                    _errorDescription = _errorDescription = string.Format(Validator.VALUE_IS_NOT_NUMERIC, s);
                    break;
                }
                parsedParameters.Add(val);
            }

            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            // The limit is inclusive, so a total of exactly 100 passes. Negative parts are
            // accepted and lower the total.
            if (parsedParameters.Aggregate(0, (current, item) => current + item) > _sum)
            {
                _errorDescription = _errorDescription = string.Format(Validator.TOTAL_SUM_IS_GREATER_THEN, _sum);
            }
        }
    }
}
