/*
 * Builds configuration orders for a base station. The bulk XML is read with ConfigHolderBts as the
 * target type, and the shared mappings are extended with sector, channel, sync, operating-mode and
 * QoS entries. ActivateBase and the three QoS entries use RegistrationCancel priority, but this
 * builder keeps the base class's empty AddRegistrationRequest.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl.BulkConfig
{
    internal class ConfigDataBuilderBts : ConfigDataBuilderBase
    {
        public ConfigDataBuilderBts(ILocalDevice device)
            : base(device)
        {
        }

        protected override ConfigHolder ReadConfigFile(string filePath)
        {
            // Every occurrence of the base holder's type name is replaced with the BTS one. A file
            // whose root element is ConfigHolder therefore deserializes as ConfigHolderBts.
            string allXml = File.ReadAllText(filePath);
            string holderName = typeof(ConfigHolder).Name;
            string holderBtsName = typeof(ConfigHolderBts).Name;
            allXml = allXml.Replace(holderName, holderBtsName);
            XmlSerializer xmlSerializer = new XmlSerializer(typeof(ConfigHolderBts));
            xmlSerializer.UnknownElement += OnUnknownElement;
            ConfigHolderBts retVal = null;
            try
            {
                // DTDs are refused and no external resources are resolved while reading.
                XmlReaderSettings settings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };
                retVal = (ConfigHolderBts)xmlSerializer.Deserialize(XmlReader.Create(new StringReader(allXml), settings));
            }
            catch (Exception e)
            {
                // A deserialization failure is logged and kept in ParsingError, and null is
                // returned, which makes CreateSetData return null.
                WmuxCommonCS.ErrorLogger.addToLog(e.Message, e.StackTrace);
                ParsingError = e.Message;
            }

            return retVal;
        }

        protected override List<PropertyInfo> GetProps()
        {
            // The public properties include those inherited from ConfigHolder, so the base
            // mappings survive the key filter in CreateSetData.
            return typeof(ConfigHolderBts).GetProperties().ToList();
        }

        protected override void InitInternalData()
        {
            base.InitInternalData();

            // These entries use CreateSetConfig's default DefaultUserSet priority.
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("LinkID", CreateSetConfig(MibAttributes.SectorId, typeof(string))));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("Frequency", CreateSetConfig(MibAttributes.ChannelAllowabilityStr, typeof(string))));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("ChannelBandwidth", CreateSetConfig(MibAttributes.ChannelBW, typeof(string))));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("HssState", CreateSetConfig(MibAttributes.HssDesiredState, typeof(int))));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("GPSSync", CreateSetConfig(MibAttributes.HssDesiredSyncProtocol, typeof(int))));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("ActivateBase", CreateSetConfig(MibAttributes.BtsOpMode, typeof(int), SetPrioritys.RegistrationCancel)));

            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("QoSMode", CreateSetConfig(MibAttributes.QosMode, typeof(string), SetPrioritys.RegistrationCancel)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("QoSVlanGroup", CreateSetConfig(MibAttributes.QosVlanPriorities, typeof(string), SetPrioritys.RegistrationCancel)));
            _setDict.Add(new KeyValuePair<string, ConfigSetOrder>("QoSDiffGroup", CreateSetConfig(MibAttributes.QosDiffServPriorities, typeof(string), SetPrioritys.RegistrationCancel)));
        }
    }
}
