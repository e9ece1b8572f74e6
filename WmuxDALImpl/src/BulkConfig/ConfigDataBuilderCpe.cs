/*
 * Builds configuration orders for a CPE device. The bulk XML is read as ConfigHolderCpe, and five
 * QoS entries with index 1 and RegistrationCancel priority are added to the shared mappings. When
 * any of those entries is set in the file, a registration order is appended. It is only created if
 * the device reports an active link state and no Registration entry exists yet.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;
using WmuxDALIntefaces;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces.Interfaces;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALImpl.BulkConfig
{
    internal class ConfigDataBuilderCpe : ConfigDataBuilderBase
    {
        public ConfigDataBuilderCpe(ILocalDevice device)
            : base(device)
        {
        }

        protected override ConfigHolder ReadConfigFile(string filePath)
        {
            string allXml = File.ReadAllText(filePath);
            string holderName = typeof(ConfigHolder).Name;
            string holderCpeName = typeof(ConfigHolderCpe).Name;
            // Same name substitution as the BTS builder: ConfigHolder in the text becomes
            // ConfigHolderCpe so the root element maps to this type.
            allXml = allXml.Replace(holderName, holderCpeName);
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(ConfigHolderCpe));
            xmlSerializer.UnknownElement += OnUnknownElement;
            ConfigHolderCpe retVal = null;
            try
            {
                XmlReaderSettings settings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };
                retVal = (ConfigHolderCpe)xmlSerializer.Deserialize(XmlReader.Create(new StringReader(allXml), settings));
            }
            catch (Exception e)
            {
                // A deserialization failure is logged and stored in ParsingError, and null is
                // returned.
                WmuxCommonCS.ErrorLogger.addToLog(e.Message, e.StackTrace);
                ParsingError = e.Message;
            }

            return retVal;
        }

        protected override List<PropertyInfo> GetProps()
        {
            // Includes inherited properties. Frequency and ChannelBandwidth exist here but have no
            // CPE mapping, so CreateSetData ignores them.
            return typeof(ConfigHolderCpe).GetProperties().ToList();
        }

        protected override void InitInternalData()
        {
            base.InitInternalData();
            // Index 1 is passed to each QoS order created below.
            int index = 1;
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("QoSState", CreateSetConfig(MibAttributes.QosCpeAdminState, typeof(string), SetPrioritys.RegistrationCancel, index)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("QoSWeightUp", CreateSetConfig(MibAttributes.QosUpWeight, typeof(string), SetPrioritys.RegistrationCancel, index)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("QoSWeightDown", CreateSetConfig(MibAttributes.QosDownWeight, typeof(string), SetPrioritys.RegistrationCancel, index)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("QoSStrictUp", CreateSetConfig(MibAttributes.QoSUpStrict, typeof(string), SetPrioritys.RegistrationCancel, index)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("QoSStrictDown", CreateSetConfig(MibAttributes.QoSDownStrict, typeof(string), SetPrioritys.RegistrationCancel, index)));
        }

        /// <summary>
        /// Called by CreateSetData after unset values are filtered and before deduplication and
        /// sorting. The Registration key check keeps it from adding a second registration order.
        /// </summary>
        protected override void AddRegistrationRequest()
        {
            if (!_setDict.Any(a => a.Key.Equals("Registration")))
            {
                if (((ICpe)_device).LinkState == eCpeStates.E_STATE_ACTIVE)
                {
                    // Fields left unset in the file fall back to fixed defaults. For example, a
                    // missing RadioName becomes Name1, while a given one is used as is.
                    string name = _data.RadioName.Equals(ConfigHolder.Unset) ? "Name1" : _data.RadioName;
                    string location = _data.Location.Equals(ConfigHolder.Unset) ? "location1" : _data.Location;
                    // Register command for this device's MAC address with fixed values for the
                    // other fields; its string form becomes the order's set value.
                    CpeOperationCmd cmd = new CpeOperationCmd
                    {
                        Operation = CpeOperation.Register,
                        MacAddress = _device.Product.MacAddress,
                        AntTxMode = 3,
                        MirUL = 0,
                        MirDL = 0,
                        NumOfTS = 64,
                        NumOfTSUL = 64,
                        Name = name,
                        Location = location,
                        GeoLocation = "0,0",
                        Parameter = 1,
                    };

                    // Built directly rather than through CreateSetConfig. Its value is
                    // pre-generated in GeneratedSetValue instead of ParamsToSet, and it falls in
                    // the Registration priority group when CreateSetData sorts the orders.
                    ConfigSetOrder setOrder = new ConfigSetOrder
                    {
                        MibName = MibAttributes.ServiceCommandStr,
                        SetType = typeof(string),
                        SetPriority = SetPrioritys.Registration,
                        GeneratedSetValue = cmd.ToString(),
                        IsSetToHbs = true,
                        OrderName = "Registration",
                        ValuePresentation = "Register",
                    };

                    _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("Registration", setOrder));
                }
            }
        }
    }
}
