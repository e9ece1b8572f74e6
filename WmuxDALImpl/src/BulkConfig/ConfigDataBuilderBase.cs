/*
 * Turns a bulk configuration XML file into an ordered, validated list of ConfigSetOrder objects
 * for a device. CreateSetData drives the work: a subclass parses the file into a ConfigHolder and
 * supplies its property list, and InitInternalData maps property names to orders. Values still
 * equal to ConfigHolder.Unset are dropped. Unknown XML elements collected by OnUnknownElement
 * during parsing become invalid error orders, and the AddRegistrationRequest hook runs when any
 * RegistrationCancel order remains. Orders sharing one MibName are collapsed, grouped by
 * SetPrioritys value and passed to the Validator before being returned.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Xml.Serialization;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl.BulkConfig
{
    internal abstract class ConfigDataBuilderBase
    {
        /// <summary>
        /// Ordered key-to-order pairs rather than a dictionary. Several keys can point at the same
        /// ConfigSetOrder object (see CreateSetConfig), so removing one pair leaves the shared
        /// order reachable through the others.
        /// </summary>
        protected List<KeyValuePair<string, ConfigSetOrder>> _setDict;
        protected ILocalDevice _device;
        protected Validator _validator;
        /// <summary>
        /// Filled by OnUnknownElement while the subclass deserializes the file, then read by
        /// CreateSetData.
        /// </summary>
        protected List<string> _unknownTagsList;
        /// <summary>
        /// Holder parsed by the latest CreateSetData call; AddRegistrationRequest overrides read it
        /// after it has been set.
        /// </summary>
        protected ConfigHolder _data;

        protected abstract ConfigHolder ReadConfigFile(string filePath);
        protected abstract List<PropertyInfo> GetProps();

        /// <summary>
        /// Set to the exception message when a subclass fails to deserialize the file, in which
        /// case CreateSetData returns null.
        /// </summary>
        public string ParsingError { get; protected set; }

        protected ConfigDataBuilderBase(ILocalDevice device)
        {
            _device = device;
            _setDict = new List<KeyValuePair<string, ConfigSetOrder>>();
            _unknownTagsList = new List<string>();
            _validator = new Validator();
        }


        /// <summary>
        /// Returns null when ReadConfigFile returns null, so callers should check ParsingError.
        /// Otherwise it returns the orders grouped by priority after the Validator has run on them.
        /// </summary>
        public List<ConfigSetOrder> CreateSetData(string filePath)
        {
            // _setDict is rebuilt by InitInternalData on each call.
            _setDict.Clear();
            _data = ReadConfigFile(filePath);
            if (_data == null)
            {
                return null;
            }

            List<PropertyInfo> props = GetProps();

            InitInternalData();

            List<string> keysList = new List<string>();
            _setDict.ForEach(a => keysList.Add(a.Key));

            _setDict.ForEach(a => _validator.AllowableOrders.Add(a.Value));

            // Iterates a separate copy of the keys so pairs can be removed from _setDict inside
            // the loop. Keys that name no property of the concrete holder type are discarded.
            foreach (string key in keysList)
            {
                if (!props.Any(a => a.Name.Equals(key)))
                {
                    _setDict.Remove(_setDict.Find(a => a.Key.Equals(key)));
                }
            }

            List<ConfigSetOrder> orders = new List<ConfigSetOrder>();
            // IpAddress, SubnetMask and DefaultGateway share one order object, so it is renamed
            // three times in list order and ends as IpParameters. Every other order takes its key
            // as its name.
            _setDict.ForEach(a => a.Value.OrderName = a.Key.Replace("DefaultGateway", "IpParameters").Replace("SubnetMask", "IpParameters"));

            foreach (PropertyInfo prop in props)
            {
                // The ConfigHolder constructor preset every property to Unset, so a setting
                // missing from the file reads as UnsetValue here.
                string val = prop.GetValue(_data, null).ToString();

                if (_setDict.Any(a => a.Key.Equals(prop.Name)))
                {
                    // An unset value drops only this key's pair; a shared order stays if another
                    // of its keys is still present.
                    if (val.Equals("UnsetValue"))
                    {
                        _setDict.Remove(_setDict.First(el => el.Key.Equals(prop.Name)));
                    }
                    if (_setDict.Any(a => a.Key.Equals(prop.Name)))
                    {
                        // ParamsToSet gets one entry per property name. This lets the shared IP
                        // order collect IpAddress, SubnetMask and DefaultGateway values together.
                        if (!_setDict.First(a => a.Key.Equals(prop.Name)).Value.ParamsToSet.Keys.Contains(prop.Name))
                        {
                            _setDict.First(a => a.Key.Equals(prop.Name)).Value.ParamsToSet.Add(prop.Name, val);
                        }
                    }
                }
            }

            if (_unknownTagsList.Any())
            {
                _unknownTagsList.ForEach(a =>
                {
                    // A tag name already used as a key is not added again, so repeated unknown
                    // tags yield one error order.
                    if (_setDict.All(pair => !pair.Key.Equals(a)))
                    {
                        _setDict.Add(new KeyValuePair<string, ConfigSetOrder>(a, new ConfigSetOrder
                        {
                            OrderName = a,
                            MibName = a,
                            Description = a,
                            OrderStatus = "Error",
                            IsValid = false,
                            ErrorDescription = "Not recognized"
                        }));
                    }
                });
            }

            // Only RegistrationCancel orders that survived the unset filter trigger the hook; the
            // base hook does nothing.
            if (_setDict.Any(a => a.Value.SetPriority == SetPrioritys.RegistrationCancel))
            {
                AddRegistrationRequest();
            }
            // Keeps the first pair for each MibName, which collapses the three IP keys into one
            // order.
            _setDict.ForEach(a =>
            {
                if (!orders.Any(o => o.MibName.Equals(a.Value.MibName)))
                {
                    orders.Add(a.Value);
                }
            });

            orders = ButifyOrders(orders);


            _validator.Validate(orders, _device);

            return orders;
        }

        /// <summary>
        /// Groups orders by priority in the sequence Enum.GetValues returns the SetPrioritys values
        /// and keeps input order within each group. For example, [IpAddress A, DefaultUserSet B,
        /// IpAddress C] comes back with A and C adjacent, A first. An order whose priority is not a
        /// defined value is left out, and Distinct stops aliased values from adding a group twice.
        /// </summary>
        private List<ConfigSetOrder> ButifyOrders(List<ConfigSetOrder> orders)
        {
            List<ConfigSetOrder> result = new List<ConfigSetOrder>();
            foreach (object enumVal in Enum.GetValues(typeof(SetPrioritys)).Cast<object>().Distinct())
            {
                result.AddRange(orders.Where(a => a.SetPriority == (SetPrioritys)enumVal));
            }
            return result;
        }

        /// <summary>
        /// Handler for XmlSerializer.UnknownElement, attached by the subclasses before
        /// deserializing; it records the element's name.
        /// </summary>
        protected void OnUnknownElement(object sender, XmlElementEventArgs e)
        {
            _unknownTagsList.Add(e.Element.Name);
        }

        /// <summary>
        /// Registers the property-to-order mappings shared by all device types; overrides call this
        /// first and then append their own.
        /// </summary>
        protected virtual void InitInternalData()
        {
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("Location", CreateSetConfig(MibAttributes.SysLocation, typeof(string), SetPrioritys.DefaultUserSet)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("RadioName", CreateSetConfig(MibAttributes.SysName, typeof(string), SetPrioritys.DefaultUserSet)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("TxPower", CreateSetConfig(MibAttributes.DesiredTxPower, typeof(int), SetPrioritys.DefaultUserSet)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("NtpServer", CreateSetConfig(MibAttributes.NtpServerIp, typeof(string), SetPrioritys.DefaultUserSet)));

            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("TrapDestination", CreateSetConfig(MibAttributes.TrapDestination, typeof(string), SetPrioritys.UiOnly)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("TrapPort", CreateSetConfig(MibAttributes.TrapPort, typeof(int), SetPrioritys.UiOnly)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("TrapVersion", CreateSetConfig(MibAttributes.TrapSecurityModel, typeof(int), SetPrioritys.UiOnly)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("TrapUser", CreateSetConfig(MibAttributes.TrapUserName, typeof(string), SetPrioritys.UiOnly)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("TrapPassword", CreateSetConfig(MibAttributes.TrapPassword, typeof(string), SetPrioritys.UiOnly)));

            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("SnmpUser", CreateSetConfig(MibAttributes.SnmpUserName, typeof(string), SetPrioritys.SnmpUser)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("SnmpPassword", CreateSetConfig(MibAttributes.SnmpPassword, typeof(string), SetPrioritys.SnmpUser)));

            // CreateSetConfig returns an order that already has the same MibName, so SubnetMask
            // and DefaultGateway receive the IpAddress order object rather than new ones.
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("IpAddress", CreateSetConfig(MibAttributes.IpAddressSubnetMaskDefaultGateWaty, typeof(string), SetPrioritys.IpAddress)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("SubnetMask", CreateSetConfig(MibAttributes.IpAddressSubnetMaskDefaultGateWaty, typeof(string), SetPrioritys.IpAddress)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("DefaultGateway", CreateSetConfig(MibAttributes.IpAddressSubnetMaskDefaultGateWaty, typeof(string), SetPrioritys.IpAddress)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("SnmpVersion", CreateSetConfig(MibAttributes.SecurityModel, typeof(int), SetPrioritys.IpAddress)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("ManagementVLAN", CreateSetConfig(MibAttributes.VlanId, typeof(string), SetPrioritys.IpAddress)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("ManagementVLANPriority", CreateSetConfig(MibAttributes.VlanPriority, typeof(string), SetPrioritys.IpAddress)));

            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("WiFiPowerMode", CreateSetConfig(MibAttributes.WiFiPowerMode, typeof(int), SetPrioritys.IpAddress)));
            // These settings land on the single order shared by the three IP keys. It carries
            // three values combined through SetFormat, so values v0, v1 and v2 give "v0|v1|v2|".
            _setDict.First(a => a.Key.Equals("IpAddress")).Value.IsMultiSet = true;
            _setDict.First(a => a.Key.Equals("IpAddress")).Value.NumberOfElements = 3;
            _setDict.First(a => a.Key.Equals("IpAddress")).Value.SetFormat = "{0}|{1}|{2}|";
            _setDict.First(a => a.Key.Equals("IpAddress")).Value.IsForceDisconnection = true;
        }

        /// <summary>
        /// Returns the existing order when one with this MibName is already in _setDict. A later
        /// key then shares that order, and its own type, priority, index and clear arguments are
        /// ignored.
        /// </summary>
        protected virtual ConfigSetOrder CreateSetConfig(string mibOid, Type type, SetPrioritys setPriority = SetPrioritys.DefaultUserSet, int index = 0, string clear = null)
        {
            if (_setDict.Any(a => a.Value.MibName.Equals(mibOid)))
            {
                return _setDict.First(a => a.Value.MibName.Equals(mibOid)).Value;
            }
            ConfigSetOrder configSetOrder = new ConfigSetOrder
            {
                MibName = mibOid,
                SetType = type,
                SetPriority = setPriority,
                Index = index,
                Clear = clear,
            };
            return configSetOrder;
        }
        protected virtual void AddRegistrationRequest() { }
    }
}
