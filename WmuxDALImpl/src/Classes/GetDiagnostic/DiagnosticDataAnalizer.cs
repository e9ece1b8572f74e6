/*
 * Turns a device's collected configuration pages into a plain-text diagnostic report, with one
 * tab-separated header and value line per item. AnalyzeDeviceRecievedData is the entry point: it
 * tests the stored device against each concrete device type and appends the output of every
 * section writer whose type matches. AnalizePtpConfigData formats a single page model on its own.
 * Each section writer builds its own StringBuilder, reads pages from the siteData dictionary keyed
 * by eConfigPages, and skips most blocks when their page is absent or the device's Support flags
 * rule them out. Some blocks read live values from the device object, or from the Sector obtained
 * through Caliburn's IoC container, rather than from siteData; all text goes through AddLine, with
 * WriteVlanConfiguration and WriteRadiusServersData shared for repeated tables.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using CaliBurn = Caliburn.Micro;
using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxCommonCS;
using WmuxDALCommon.Converters;
using BraveRo;
using LogoFX.Data;


namespace WmuxDALImpl.Classes.GetDiagnostic
{
    /// <summary>
    /// Holds no state except the device given at construction, and every call builds fresh text, so
    /// one instance can serve repeated reports on the same device.
    /// </summary>
    class DiagnosticDataAnalizer
    {
        /// <summary>
        /// Decides which sections are written. Inside each section writer it is cast to a concrete
        /// type; those casts succeed because AnalyzeDeviceRecievedData calls a writer only after
        /// the matching is-test.
        /// </summary>
        readonly IDevice _device;
        /// <summary>
        /// Text used for every on/off value in the report, so boolean and admin-state lines all
        /// read the same.
        /// </summary>
        private const string DISABLED = "Disabled";
        private const string ENABLED = "Enabled";

        /// <summary>
        /// Stores the device without checks. With a null device every is-test in
        /// AnalyzeDeviceRecievedData is false and that method returns an empty string;
        /// AnalizePtpConfigData reads _device only in its IEthernetCpe branch.
        /// </summary>
        public DiagnosticDataAnalizer(IDevice device)
        {
            _device = device;
        }

        /// <summary>
        /// Sections are appended in a fixed order: common MP data, BTS common, BTS sector, sync
        /// device, CPE manager, remote CPE, direct CPE. The tests are separate ifs, not else-ifs,
        /// so a device that is an instance of several of these types gets each matching section in
        /// that order. radiusAutentication is only passed on to the BTS common section, which
        /// prints the RADIUS block only when it is not null.
        /// </summary>
        public string AnalyzeDeviceRecievedData(Dictionary<BLConsts.eConfigPages, IModel> siteData, RadiusAuthentication radiusAutentication = null)
        {
            // Each writer returns its own text, so the order of the ifs below is the order of the
            // sections in the report.
            StringBuilder result = new StringBuilder();
            // Runs first, so system, antenna, product and IP data head the report for any device
            // of this type.
            if (_device is CMpDeviceBase)
            {
                result.Append(AnalizeMpDeviceBaseCommonData(siteData));
            }
            if (_device is BtsCommon)
            {
                result.Append(AnalizeBtsCommonData(siteData, radiusAutentication));
            }
            // When the device also matches BtsCommon, these sector-only lines follow the common
            // base station lines.
            if (_device is CBtsManager)
            {
                result.Append(AnalizeBtsSectorData(siteData));
            }
            // Sync devices get their own system and product block instead of relying on the MP
            // block above.
            if (_device is SyncDevice)
            {
                result.Append(AnalizeSyncDeviceData(siteData));
            }
            if (_device is CCpeManager)
            {
                result.Append(AnalizeCpeManagerData(siteData));
            }
            if (_device is CCpeManagerRemote)
            {
                result.Append(AnalizeCpeManagerRemoteData(siteData));
            }
            // Written last, after any other matching section.
            if (_device is CpeDirectSector)
            {
                result.Append(AnalizeCpeDirectSectorData(siteData));
            }

            // Empty when the device matches none of the types above.
            return result.ToString();

        }

        /// <summary>
        /// Formats one page model and returns at the first interface it matches, checked in the
        /// order VLAN, BTS QoS, CPE QoS, antenna, asymmetric, Ethernet CPE; a model implementing
        /// two of them gets only the first. Each check is preceded by a log line that is written
        /// even when that check fails, so the log shows how far matching went. A model matching
        /// none returns an empty string.
        /// </summary>
        public string AnalizePtpConfigData(IModel model)
        {
            StringBuilder dataStr = new StringBuilder();

            // Logged before the type test, so every call records this step whatever the model is.
            GlobalMethods.Log("Analyzing VLAN configuration",true);
            if (model is IVlanConfig)
            {
                IVlanConfig config = (IVlanConfig)model;
                // Exactly two ports are printed as LAN1 and LAN2. Any other count prints only the
                // first port, so the list needs at least one entry. WriteVlanConfiguration adds
                // its own 'VLAN configuration:' line under each LAN heading.
                if (config.VlanPorts.Count == 2)
                {
                    AddLine("LAN1 VLAN configuration:", "", dataStr);
                    WriteVlanConfiguration(config.VlanPorts[0], dataStr);
                    AddLine("LAN2 VLAN configuration:", "", dataStr);
                    WriteVlanConfiguration(config.VlanPorts[1], dataStr);
                }
                else
                {
                    AddLine("VLAN configuration:", "", dataStr);
                    WriteVlanConfiguration(config.VlanPorts[0], dataStr);
                }

                // Returns at once, so the QoS, antenna and later checks are never reached for a
                // VLAN model.
                return dataStr.ToString();
            }
            GlobalMethods.Log("Analyzing QoS Bts configuration", true);
            if (model is IQosBtsData)
            {
                IQosBtsData config = (IQosBtsData)model;

                // The converter's result goes through ToString, so the converter must not return
                // null.
                AddLine("QoS Mode:     ", new QosModeToStringConverter().Convert(config.Mode, null, null, null).ToString(), dataStr);
                // Priority rows are listed only for Vlan and Diffserv modes. LinkAggregation and
                // None print the mode line alone, and any other mode prints the 'QoS Priorities'
                // heading with no rows.
                if (config.Mode != GlobalConsts.eQoSMode.LinkAggregation && config.Mode != GlobalConsts.eQoSMode.None)
                {
                    AddLine("\tQoS Priorities:\tFrom", "", dataStr);
                    if (config.Mode == GlobalConsts.eQoSMode.Vlan)
                    {
                        config.PrioritiesData.ForEach(a =>
                             {
                                 // {0,-16} left-aligns the name in 16 characters so values line
                                 // up; a name of 5 letters is followed by 11 spaces. A
                                 // VlanPriority of -1 prints 'Off' instead of a number.
                                 AddLine(string.Format("\t{0,-16}", a.Name), a.VlanPriority == -1 ? "Off" : a.VlanPriority.ToString(), dataStr);
                             });
                    }

                    if (config.Mode == GlobalConsts.eQoSMode.Diffserv)
                    {
                        config.PrioritiesData.ForEach(a =>
                             {
                                 // Prints the DiffServ priority, with 'Off' written when
                                 // VlanPriority is -1.
                                 AddLine(string.Format("\t{0,-16}", a.Name), a.VlanPriority == -1 ? "Off" : a.DiffServPriotrity.ToString(), dataStr);
                             });
                    }

                }

                // Only the mode line is guaranteed; the rows depend on the mode as described
                // above.
                return dataStr.ToString();
            }
            GlobalMethods.Log("Analyzing QoS Cpe configuration", true);
            if (model is IQosCpeData)
            {
                IQosCpeData config = (IQosCpeData)model;
                AddLine("QoS configuration:", "", dataStr);
                AddLine("\tMode:", config.Mode.ToString(), dataStr);
                // Queue tables appear only when the mode is Enabled; any other admin state prints
                // the mode line alone.
                if (config.Mode == GlobalConsts.eAdminState.Enabled)
                {
                    AddLine("\tQoS Up Data:", "", dataStr);
                    // Header and data rows are joined with single tabs and no widths, so column
                    // alignment depends on the viewer's tab stops.
                    AddLine("\tQueue\tStrictQoS\tWeight [%]\tMIR [Kbps]\tConfigurable TTL [ms]", "", dataStr);
                    config.QosUpData.ForEach(a =>
                    {
                        // Fields are concatenated through their default ToString, so a strict
                        // queue with weight 40 gives 'True' then a tab then '40'. The trailing tab
                        // and AddLine's own tab leave an empty value column at the end.
                        AddLine("\t" + a.QueueName + "\t" + a.IsStrict + "\t" + a.Weight + "\t" + a.Mir + "\t" + a.Ttl + "\t", "", dataStr);
                    });

                    AddLine("\tQoS Down Data:", "", dataStr);
                    AddLine("\tQueue\tStrictQoS\tWeight [%]\tMIR [Kbps]\tConfigurable TTL [ms]", "", dataStr);
                    config.QosDownData.ForEach(a =>
                    {
                        AddLine("\t" + a.QueueName + "\t" + a.IsStrict + "\t" + a.Weight + "\t" + a.Mir + "\t" + a.Ttl + "\t", "", dataStr);
                    });
                }
                return dataStr.ToString();
            }
            GlobalMethods.Log("Analyzing Antenna configuration", true);
            if (model is IAntenna)
            {
                IAntenna config = (IAntenna)model;
                // Only the transmit mode is reported for an antenna model here; the MP section
                // prints the full antenna data.
                AddLine("Antenna Tx Mode:        ", config.AntennaTxMode.ToString(), dataStr);
                return dataStr.ToString();
            }
            GlobalMethods.Log("Analyzing Asymmetric configuration", true);
            if (model is IAsymmetric)
            {
                IAsymmetric config = (IAsymmetric)model;
                // Passes 'NoUnits' as the converter parameter; the MP and sync sections make the
                // same call, so all three print the ratio alike. The result goes through ToString
                // and must not be null.
                AddLine("Tx Ratio [%]:         ", new AsymmetricRatioValueConverter().Convert(config.CurrentRatio, null, "NoUnits", null).ToString(), dataStr);
                return dataStr.ToString();
            }
            // No log line precedes this check, unlike the branches above.
            if (model is IEthernetCpe)
            {
                IEthernetCpe config = (IEthernetCpe)model;
                AddLine("MIR Up Link [Mbps]:     ", config.MIRUpLink.ToString(), dataStr);
                AddLine("MIR Down Link [Mbps]:   ", config.MIRDownLink.ToString(), dataStr);
                // Bridging is reported only when the device supports a second LAN port; this is
                // the only branch in this method that reads _device.
                if (_device.Support.Lan2Supported)
                {
                    AddLine("LAN1 to LAN2 Bridging:     ", config.LanPortsConnection ? ENABLED : DISABLED, dataStr);
                }
                return dataStr.ToString();
            }
            // Reached when the model implements none of the interfaces tested above.
            return string.Empty;
        }

        /// <summary>
        /// Writes the direct-login CPE section: mobility settings, automatic realignment on
        /// startup, and the IGMP multicast group. Mobility is written only when the Mobility page
        /// exists, a mobility type greater than zero is set and the unit is not residential.
        /// </summary>
        private string AnalizeCpeDirectSectorData(Dictionary<BLConsts.eConfigPages, IModel> siteData)
        {
            StringBuilder dataStr = new StringBuilder();
            CpeDirectSector device = (CpeDirectSector)_device;
            if (siteData.ContainsKey(BLConsts.eConfigPages.Mobility) && device.MobilityTypeInCpe > 0 && !GlobalMethods.IsResidentialHsu(device.MobilityTypeInCpe))
            {
                AddLine("Mobility settings:", "", dataStr);
                // The converter result is passed as object, so AddLine appends whatever it
                // returns; a null result leaves the value empty.
                AddLine("\tType:", new MobilityTypeConverter().Convert(device.MobilityTypeInCpe, null, null, null), dataStr);
                // Level is written for every unit that passes the mobility test, fixed ones
                // included.
                AddLine("\tLevel:", device.MobilityLevelInCpe.ToString(), dataStr);
                // The RSS threshold and channel list are written only for units that are not
                // fixed, as in the remote method; the sections below follow in every case.
                if (!GlobalMethods.IsFixedHsu(device.MobilityTypeInCpe))
                {
                    // The Mobility page is cast to IRss, so the model stored under that key must
                    // implement it.
                    IRss mobilityRssCpe = (IRss)siteData[BLConsts.eConfigPages.Mobility];
                    AddLine("\tRss Threshold [dBm]:", mobilityRssCpe.RssMobilityThresholdCpe.ToString(), dataStr);
                    // The channel list is printed only for Normal mobility on products without
                    // high resolution. The Channels page is then read without a ContainsKey test,
                    // so it must be present or the lookup throws KeyNotFoundException.
                    if (device.MobilityTypeInCpe == BLConsts.MobilityTypes.Normal && !device.Product.IsHighResolution)
                    {
                        IChannelManagerCommon chanelManager = (IChannelManagerCommon)siteData[BLConsts.eConfigPages.Channels];
                        if (chanelManager.ChannelsList != null)
                        {
                            // Each channel is cloned through IClonable<IChannel> before printing;
                            // every channel must implement that interface or the cast throws
                            // InvalidCastException.
                            List<IChannel> scannedChannels = chanelManager.ChannelsList.Select(a => ((IClonable<IChannel>)a).Clone()).ToList();
                            AddLine("\tSelected channels:", "", dataStr);
                            scannedChannels.ForEach(a =>
                            {

                                // One line per channel, its Value and whether it is allowed; a
                                // channel with Value 10 and IsAllowable true gives two tabs, '10',
                                // a tab and 'Enabled'.
                                AddLine("\t\t" + a.Value, a.IsAllowable ? ENABLED : DISABLED, dataStr);
                            });
                        }
                    }
                }
            }
            // Needs both the support flag and the Antenna page; only the on-startup setting is
            // shown here.
            if (device.Support.AutoReAlignmentSupported && siteData.ContainsKey(BLConsts.eConfigPages.Antenna))
            {
                AddLine("Automatic Realignment Configuration:", "", dataStr);
                IAntenna antenna = (IAntenna)siteData[BLConsts.eConfigPages.Antenna];
                AddLine("\tAutomatic Realignment on startup is ", antenna.IsReAlignmentOnStartupEnabled ? ENABLED : DISABLED, dataStr);
            }

            // IGMP support is read from the base station at the other end of the direct link, not
            // from this device (a direct login has no sector). The multicast group number is
            // printed only when the base station supports it.
            if (device.SupportBts.IgmpSupported)
            {
                AddLine("IGMP:", "", dataStr);
                // The number is prefixed with a tab inside the value, so the line has two tabs
                // between label and number.
                AddLine("\tMulticast group:", string.Format("\t{0}", device.MgNumber), dataStr);
            }

            return dataStr.ToString();
        }
        /// <summary>
        /// Writes IGMP and, for fast-mobility CPEs with short-list support, the high-resolution
        /// frequency list and the scanning threshold.
        /// </summary>
        private string AnalizeCpeManagerData(Dictionary<BLConsts.eConfigPages, IModel> siteData)
        {
            StringBuilder dataStr = new StringBuilder();
            CCpeManager device = (CCpeManager)_device;

            if (device.Support.IgmpSupported)
            {
                AddLine("IGMP:", "", dataStr);
                // Same two-tab layout as the multicast group line in the direct CPE section.
                AddLine("\tMulticast group:", string.Format("\t{0}", device.MgNumber), dataStr);
            }
            // The ?. with == true makes the test false when Support is not an ISupportCpe. The
            // device must also be an IMobilityDevice with Fast mobility, and the Channels page
            // must be present.
            if ((device.Support as ISupportCpe)?.FrequencyShortListSupported == true && device is IMobilityDevice && ((IMobilityDevice)device).MobilityTypeInCpe == BLConsts.MobilityTypes.Fast && siteData.ContainsKey(BLConsts.eConfigPages.Channels))
            {
                // The Channels page must hold an IChannelManagerHR here; any other channel manager
                // type throws on this cast.
                IChannelManagerHR channelManagerHr = (IChannelManagerHR)siteData[BLConsts.eConfigPages.Channels];
                // The frequency list needs a high-resolution product and a non-null list, but the
                // threshold line below is written in either case.
                if (device.Product.IsHighResolution && channelManagerHr.DynamicChannelsList != null)
                {
                    AddLine("High Resolution Frqquency short List:", "", dataStr);
                    // Select(a => a).ToList() copies the values into a new list, so the loop does
                    // not iterate the manager's own collection.
                    List<double> scannedChannels = channelManagerHr.DynamicChannelsList.Select(a => a).ToList();

                    scannedChannels.ForEach(a =>
                    {
                        // Each frequency is a double joined to a string, so it is formatted under
                        // the current culture and its decimal separator follows the machine's
                        // settings.
                        AddLine("\t\t" + a, "", dataStr);
                    });
                }
                AddLine("\tThreshold For Scanning:", string.Format("\t{0}", channelManagerHr.ThresholdForScanning), dataStr);
            }

            return dataStr.ToString();
        }
        /// <summary>
        /// Writes the remote CPE section, mixing values from siteData with live properties of the
        /// device and with base station support flags taken from the IoC container.
        /// </summary>
        private string AnalizeCpeManagerRemoteData(Dictionary<BLConsts.eConfigPages, IModel> siteData)
        {
            StringBuilder dataStr = new StringBuilder();
            CCpeManagerRemote device = (CCpeManagerRemote)_device;
            // Range is converted with target type int and the 'Km' parameter; the result goes
            // through ToString, so the converter must not return null.
            AddLine("Link Range [km]:     ", new RangeConverter().Convert(device.Range, typeof(int), "Km", null).ToString(), dataStr);
            if (siteData.ContainsKey(BLConsts.eConfigPages.Ethernet))
            {
                // MIR and bridging come from the Ethernet page, while resources, antenna mode and
                // DHCP filtering below are read from the device itself; all of them are written
                // only when the Ethernet page is present.
                IEthernetCpe ethCpe = (IEthernetCpe)siteData[BLConsts.eConfigPages.Ethernet];
                AddLine("MIR Up Link [Mbps]:     ", ethCpe.MIRUpLink.ToString(), dataStr);
                AddLine("MIR Down Link [Mbps]:   ", ethCpe.MIRDownLink.ToString(), dataStr);
                if (device.Support.Lan2Supported)
                {
                    AddLine("LAN1 to LAN2 Bridging:     ", ethCpe.LanPortsConnection ? ENABLED : DISABLED, dataStr);
                }

                // Downlink and uplink resource counts come from device.NumOfResources, which must
                // be set when the Ethernet page exists.
                AddLine("Resources DL:    ", device.NumOfResources.DownLink.ToString(), dataStr);
                AddLine("Resources UL:    ", device.NumOfResources.UpLink.ToString(), dataStr);
                AddLine("Antenna Tx Mode:        ", device.Antenna.AntennaTxMode.ToString(), dataStr);
                if (device.Support.PppoeAndDhcpFilteringSupported)
                {
                    // device.Ethernet is cast to IEthernetCpe and the converter result to string;
                    // a converter returning anything other than a string or null throws here.
                    AddLine("DHCP/PPoE Filtering Mode:        ", (string)new DhcpFilterModeConverter().Convert(((IEthernetCpe)device.Ethernet).DhcpFiltering, null, null, null), dataStr);
                }
            }

            // Same two-port rule as AnalizePtpConfigData: two ports print as LAN1 and LAN2, any
            // other count prints only the first, so at least one port is needed.
            if (siteData.ContainsKey(BLConsts.eConfigPages.VLAN))
            {
                IVlanConfig config = (IVlanConfig)siteData[BLConsts.eConfigPages.VLAN];
                if (config.VlanPorts.Count == 2)
                {
                    AddLine("LAN1 VLAN configuration:", "", dataStr);
                    WriteVlanConfiguration(config.VlanPorts[0], dataStr);
                    AddLine("LAN2 VLAN configuration:", "", dataStr);
                    WriteVlanConfiguration(config.VlanPorts[1], dataStr);
                }
                else
                {
                    AddLine("VLAN configuration:", "", dataStr);
                    WriteVlanConfiguration(config.VlanPorts[0], dataStr);
                }
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.QoS))
            {

                // Uses the same layout as the CPE QoS branch of AnalizePtpConfigData, so reports
                // from both paths read alike.
                IQosCpeData config = (IQosCpeData)siteData[BLConsts.eConfigPages.QoS];
                AddLine("QoS configuration:", "", dataStr);
                // Mode is printed through the enum's ToString, so the text is the admin state's
                // member name.
                AddLine("\tMode:", config.Mode.ToString(), dataStr);
                if (config.Mode == GlobalConsts.eAdminState.Enabled)
                {
                    AddLine("\tQoS Up Data:", "", dataStr);
                    AddLine("\tQueue\tStrictQoS\tWeight [%]\tMIR [Kbps]\tConfigurable TTL [ms]", "", dataStr);
                    config.QosUpData.ForEach(a =>
                    {
                        AddLine("\t" + a.QueueName + "\t" + a.IsStrict + "\t" + a.Weight + "\t" + a.Mir + "\t" + a.Ttl + "\t", "", dataStr);
                    });

                    AddLine("\tQoS Down Data:", "", dataStr);
                    AddLine("\tQueue\tStrictQoS\tWeight [%]\tMIR [Kbps]\tConfigurable TTL [ms]", "", dataStr);
                    config.QosDownData.ForEach(a =>
                    {
                        AddLine("\t" + a.QueueName + "\t" + a.IsStrict + "\t" + a.Weight + "\t" + a.Mir + "\t" + a.Ttl + "\t", "", dataStr);
                    });
                }
            }
            // The block needs the Mobility page, a MobilityType greater than zero, and a unit that
            // is not residential according to MobilityTypeInCpe.
            if (siteData.ContainsKey(BLConsts.eConfigPages.Mobility) && device.MobilityType > 0 && !GlobalMethods.IsResidentialHsu(device.MobilityTypeInCpe))
            {
                AddLine("Mobility settings:", "", dataStr);
                AddLine("\tType:", new MobilityTypeConverter().Convert(device.MobilityType, null, null, null), dataStr);
                AddLine("\tLevel:", device.MobilityLevel.ToString(), dataStr);
                // Fixed units stop after type and level. Others add the RSS threshold and, for
                // Normal mobility on products without high resolution, the channel list, which
                // reads the Channels page without a key test.
                if (!GlobalMethods.IsFixedHsu(device.MobilityType))
                {
                    IRss mobilityRss = (IRss)siteData[BLConsts.eConfigPages.Mobility];
                    // The threshold comes from the Mobility page, which must implement IRss.
                    AddLine("\tRss Threshold [dBm]:", mobilityRss.RssMobilityThresholdCpe.ToString(), dataStr);
                    if (device.MobilityType == BLConsts.MobilityTypes.Normal && !device.Product.IsHighResolution)
                    {
                        IChannelManagerCommon chanelManager = (IChannelManagerCommon)siteData[BLConsts.eConfigPages.Channels];
                        if (chanelManager.ChannelsList != null)
                        {
                            List<IChannel> scannedChannels = chanelManager.ChannelsList.Select(a => ((IClonable<IChannel>)a).Clone()).ToList();
                            AddLine("\tSelected channels:", "", dataStr);
                            scannedChannels.ForEach(a =>
                            {
                                AddLine("\t\t" + a.Value, a.IsAllowable ? ENABLED : DISABLED, dataStr);
                            });
                        }
                    }
                }
            }

            // IGMP support is read from the base station of the current Sector held by the
            // IDataAccess service in Caliburn's IoC container; that Support must be an ISupportMp
            // or the cast throws.
            if (((ISupportMp)CaliBurn.IoC.Get<IDataAccess>().Sector.Bts.Support).IgmpSupported)
            {
                AddLine("IGMP:", "", dataStr);
                AddLine("\tMulticast group:", string.Format("\t{0}", device.MgNumber), dataStr);
            }


            // Link quality detection is also gated by the base station's support, but the values
            // come from the device's own Ethernet object, which must be an EthernetCpe.
            if (CaliBurn.IoC.Get<IDataAccess>().Sector.Bts.Support.LinkQualityDetectionSupported)
            {
                AddLine("Link Quality Detection", "", dataStr);
                // IsEnabled is written as lowercase 'true' or 'false' rather than ENABLED or
                // DISABLED.
                AddLine("\tLink Quality Detection Enable:  ", ((EthernetCpe)device.Ethernet).LinkQualityDetection.IsEnabled ? "true" : "false", dataStr);
                AddLine("\tLink Quality Detection Base Down link:  ", ((EthernetCpe)device.Ethernet).LinkQualityDetection.BaseDownlink, dataStr);
                AddLine("\tLink Quality Detection Base Up link:  ", ((EthernetCpe)device.Ethernet).LinkQualityDetection.BaseUplink, dataStr);
            }

            // Syslog needs both the GlobalConfiguration page and the device's own support flag.
            if (siteData.ContainsKey(BLConsts.eConfigPages.GlobalConfiguration))
            {
                IGlobalData globalData = (IGlobalData)siteData[BLConsts.eConfigPages.GlobalConfiguration];
                if (device.Support.SysLogSupported)
                {
                    AddLine("Syslog IP Address: ", globalData.SysLogIpAddress, dataStr);
                }
            }
            return dataStr.ToString();

        }

        /// <summary>
        /// Writes the sync device report: system info, product, IP, management VLAN, protocols,
        /// date and time, Ethernet ports, Tx ratio and HSS. Each block depends only on its page
        /// being in siteData; no Support flags are checked here.
        /// </summary>
        private string AnalizeSyncDeviceData(Dictionary<BLConsts.eConfigPages, IModel> siteData)
        {
            StringBuilder dataStr = new StringBuilder();
            SyncDevice device = (SyncDevice)_device;
            // Created once for the HSS protocol line further down.
            HssProtocolsConverter converter = new HssProtocolsConverter();

            // Same system block as in the MP section, with the same labels and padding.
            if (siteData.ContainsKey(BLConsts.eConfigPages.System))
            {
                ISystem system = (ISystem)siteData[BLConsts.eConfigPages.System];
                AddLine("SysDescription:       ", system.SysDescription, dataStr);
                AddLine("SysObjectId:          ", system.SysObjectId, dataStr);
                AddLine("SysName:              ", system.SysName, dataStr);
                AddLine("SysContact:           ", system.SysContact, dataStr);
                AddLine("SysLocation:          ", system.SysLocation, dataStr);
                // SysUpTime is shown through UpTimeConverter and ToString, so the converter must
                // not return null.
                AddLine("SysUpTime:            ", new UpTimeConverter().Convert(system.SysUpTime, null, null, null).ToString(), dataStr);
            }

            if (siteData.ContainsKey(BLConsts.eConfigPages.EthernetManagement))
            {
                IProductDataMp product = (IProductDataMp)siteData[BLConsts.eConfigPages.EthernetManagement];
                int num;
                string hwVersionStr;
                // The radio revision is appended only when HwVersion parses as an integer and
                // RadioRevision is not empty: '5' with revision '2' gives '5.2', '5' with an empty
                // revision gives '5', and a non-numeric HwVersion is shown unchanged. The
                // antenna-based rule of UpdateHwVersionString is not applied here.
                if (int.TryParse(product.HwVersion, out num))
                {
                    hwVersionStr = string.IsNullOrEmpty(product.RadioRevision) ? product.HwVersion : product.HwVersion + "." + product.RadioRevision;
                }
                else
                {
                    hwVersionStr = product.HwVersion;
                }
                AddLine("Product Name:         ", product.ProductName, dataStr);
                AddLine("HW Version:           ", hwVersionStr, dataStr);
                AddLine("SW Version:           ", product.SwVersion, dataStr);
                AddLine("MAC Address:          ", product.EthMacAddress, dataStr);
                AddLine("Serial Number:        ", product.SerialNumber, dataStr);

            }
            // IPv4 only; the MP section also prints IPv6 fields.
            if (siteData.ContainsKey(BLConsts.eConfigPages.IPAdress))
            {
                IIpParams ipAddressParams = (IIpParams)siteData[BLConsts.eConfigPages.IPAdress];
                AddLine("IP Address:           ", ipAddressParams.IPAddress, dataStr);
                AddLine("Subnet Mask:          ", ipAddressParams.SubnetMask, dataStr);
                AddLine("Default Gateway:      ", ipAddressParams.DefaultGateway, dataStr);
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.VLANManagement))
            {
                IVlanManagement vlanRC = (IVlanManagement)siteData[BLConsts.eConfigPages.VLANManagement];
                AddLine("VLAN Management:", "", dataStr);
                // ID and priority are printed through ToString of their numeric values.
                AddLine("\tVLAN ID:              ", vlanRC.VlanId.ToString(), dataStr);
                AddLine("\tVLAN Priority:        ", vlanRC.VlanPriorityId.ToString(), dataStr);
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.GlobalConfiguration))
            {
                IGlobalData globalData = (IGlobalData)siteData[BLConsts.eConfigPages.GlobalConfiguration];
                AddLine("Protocols:      ", "", dataStr);
                AddLine("\tTelnet protocol:      ", globalData.TelnetProtocolState.ToString(), dataStr);
                AddLine("\tWI protocol:          ", globalData.WebProtocolState.ToString(), dataStr);
            }

            if (siteData.ContainsKey(BLConsts.eConfigPages.DateAndTime))
            {
                IDateTime dataAndTime = (IDateTime)siteData[BLConsts.eConfigPages.DateAndTime];
                AddLine("Date and Time:", dataAndTime.IpNtpServer, dataStr);
                AddLine("\tNTP Server:        ", dataAndTime.IpNtpServer, dataStr);
                AddLine("\tOffset [Minutes]:    ", dataAndTime.Offset.ToString(), dataStr);
                // Custom format with two-digit month first, then day, four-digit year and 24-hour
                // time; the '/' in a custom format is replaced by the current culture's date
                // separator.
                AddLine("\tReal Date and Time:", string.Format("{0:MM/dd/yyyy HH:mm:ss}", dataAndTime.RealDateTime), dataStr);
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.Ethernet))
            {
                IEthernet ethernetParam = (IEthernet)siteData[BLConsts.eConfigPages.Ethernet];
                LanDesiredModeEnumConverter converterMode = new LanDesiredModeEnumConverter();

                AddLine("Ethernet Ports:", "", dataStr);
                // Four columns: current state left-aligned in 20 characters and mode in 13. The
                // name column has no width, so a long port name shifts the rest of its row.
                string formatStr = "\t{0}\t{1,-20}\t{2, -13}\t{3}";
                AddLine(string.Format(formatStr, "Name", "Current", "Mode", "CRC errors"), "", dataStr);
                foreach (var port in ethernetParam.Ports)
                {
                    // Only ports with PortIndex up to 3 are listed; higher indexes are skipped.
                    if (port.PortIndex <= 3)
                    {
                        // LanDesiredModeEnumConverter is called as a multi-value converter with a
                        // one-item array, with 'current' or 'desired' as the parameter.
                        object currentMode = converterMode.Convert(new object[] { port.CurrentState }, null, "current", null);
                        object desiredMode = converterMode.Convert(new object[] { port.DesiredState }, null, "desired", null);
                        // The shown CRC count is the sum of two counters: CrcErrors 5 and
                        // CrcErrorsZeroBasedCounter 2 print 7. The int sum wraps on overflow in
                        // the default unchecked context.
                        int crcErrors = port.CrcErrors + port.CrcErrorsZeroBasedCounter;

                        AddLine(string.Format(formatStr, port.PortName, currentMode, desiredMode, crcErrors), "", dataStr);
                    }
                }

                // PoE data is printed once, from the first port that has properties; further ports
                // with properties are not shown.
                if (ethernetParam.Ports.Any(a => a.HasProperties))
                {
                    IEthernetPortProperties props = ethernetParam.Ports.First(a => a.HasProperties).PortProperties;
                    AddLine("\tPoE Data", "", dataStr);
                    AddLine("\t\tConsumption [mA]:", props.Consumption, dataStr);
                    AddLine("\t\tVoltage [V]:     ", props.Voltage, dataStr);
                }
            }

            if (siteData.ContainsKey(BLConsts.eConfigPages.Asymmetric))
            {
                IAsymmetric assymetricParams = (IAsymmetric)siteData[BLConsts.eConfigPages.Asymmetric];
                // Same 'NoUnits' conversion as the MP section and AnalizePtpConfigData.
                AddLine("Tx Ratio [%]:         ", new AsymmetricRatioValueConverter().Convert(assymetricParams.CurrentRatio, null, "NoUnits", null).ToString(), dataStr);
            }

            if (siteData.ContainsKey(BLConsts.eConfigPages.Hss))
            {
                IHssData hssParam = (IHssData)siteData[BLConsts.eConfigPages.Hss];
                HssEnumsConverter hssEnumConverter = new HssEnumsConverter();
                IHssMonitorData monitorData = hssParam.HssMonitorData;
                AddLine("HSS configuration:", "", dataStr);
                // The same HssEnumsConverter handles several enums, chosen by the 'state',
                // 'pulseStatus' and 'pulseType' parameters.
                AddLine("\tOperation         ", hssEnumConverter.Convert(monitorData.CurrentOperatingState, null, "state", null), dataStr);
                AddLine("\tDomain            ", hssParam.HssDomainId, dataStr);
                AddLine("\tProtocol          ", converter.Convert(hssParam.DesiredSyncProto, null, null, null), dataStr);
                AddLine("\tExternal Pulses   ", hssEnumConverter.Convert(monitorData.ExternalPulsesDetectionStatus, null, "pulseStatus", null), dataStr);
                AddLine("\tRFP               ", hssEnumConverter.Convert(hssParam.ExternalPulseType, null, "pulseType", null), dataStr);
                AddLine("\tVLAN ID           ", hssParam.HssVlanId.ToString(), dataStr);
                AddLine("\tVLAN Priority     ", hssParam.HssVlanPriority.ToString(), dataStr);

                // The EHSC table is written whenever HssData is not null, so an empty list still
                // prints the heading and column row; the BTS section also requires at least one
                // entry.
                if (device.HssData != null)
                {
                    AddLine("Associated EHSCs :", "", dataStr);
                    // After the name, nine columns left-aligned in 20 characters; header and rows
                    // share this string, so they line up.
                    string formatStr = "\t{0}\t{1,-20}\t{2, -20}\t{3, -20}\t{4, -20}\t{5, -20}\t{6, -20}\t{7, -20}\t{8, -20}\t{9, -20}";
                    AddLine(string.Format(formatStr, "Name", "IP Address", "Sync Status", "Acquisition Seconds", "Delay[us]", "Eth. Speed [Mbps]", "Rx Eth. Rate [Mbps]", "Compatibility with HSM", "VLAN ID", "VLAN Priority"), "", dataStr);
                    foreach (var hsc in device.HssData.EthernetHSCes)
                    {
                        AddLine(string.Format(formatStr, hsc.Name, hsc.Ip, hsc.Status, hsc.SyncSeconds, hsc.Delay, hsc.Speed, hsc.Rx, hsc.Compatibility, hsc.VlanId, hsc.VlanPriority), "", dataStr);
                    }
                }
            }
            // Empty when none of the pages above is present.
            return dataStr.ToString();
        }

        /// <summary>
        /// Builds the HW version for the MP section. ULC CPE products get HwVersion as is;
        /// otherwise a full version is formed as in the sync section. With no antenna description
        /// the plain HwVersion is returned, a full version other than '3.1' is returned as is, and
        /// for '3.1' the antenna description decides.
        /// </summary>
        private string UpdateHwVersionString(Dictionary<BLConsts.eConfigPages, IModel> siteData)
        {
            // Read without a key test; the only caller checks for the EthernetManagement page
            // first.
            IProductDataMp product = (IProductDataMp)siteData[BLConsts.eConfigPages.EthernetManagement];
            string hwVersionStr = product.HwVersion;
            if (_device is ICpe && ((ICpe)_device).IsUlcProduct)
            {
                return hwVersionStr;
            }
            int num;
            string fullHwVersionStr;
            // HwVersion '5' with RadioRevision '2' gives '5.2'; a non-numeric HwVersion stays as
            // it is.
            if (int.TryParse(product.HwVersion, out num))
            {
                fullHwVersionStr = string.IsNullOrEmpty(product.RadioRevision) ? product.HwVersion : product.HwVersion + "." + product.RadioRevision;
            }
            else
            {
                fullHwVersionStr = product.HwVersion;
            }

            // A null or empty antenna description returns HwVersion without the radio revision,
            // even when one exists.
            if (string.IsNullOrEmpty(_device.Product.AntennaDescription))
            {
                return hwVersionStr;
            }
            if (!fullHwVersionStr.Equals("3.1"))
            {
                return fullHwVersionStr;
            }
            // A '3.1' version whose antenna description lacks 'Active' also falls back to the
            // plain HwVersion.
            if (!_device.Product.AntennaDescription.Contains("Active"))
            {
                return hwVersionStr;
            }
            // Removes 'Active' and every space, then splits on dots: a description 'Active 1.4.7'
            // gives parts 1, 4 and 7, which pass the test below, so the result is '3.1+'. Fewer
            // than three parts, or a first part of 0, 2, 32 or 33, returns an empty string and
            // leaves the HW Version line blank.
            var parts = _device.Product.AntennaDescription.Replace("Active", "").Replace(" ", "").Split('.');
            if (parts.Length < 3 || parts[0].Equals("0") || parts[0].Equals("2") || parts[0].Equals("32") || parts[0].Equals("33"))
            {
                return "";
            }
            fullHwVersionStr = string.Format("{0}+", fullHwVersionStr);
            return fullHwVersionStr;
        }

        /// <summary>
        /// Writes the section common to MP devices: system, antenna, channel, product, security,
        /// IPv4 and IPv6, management VLAN, protocols, date and time, Ethernet ports, VoIP, Tx ratio
        /// and automatic realignment. Most blocks depend on their page in siteData, with extra
        /// lines gated by the device's Support flags; some values, such as temperature, boot
        /// revision and site survey, come from the device rather than siteData.
        /// </summary>
        private string AnalizeMpDeviceBaseCommonData(Dictionary<BLConsts.eConfigPages, IModel> siteData)
        {
            StringBuilder dataStr = new StringBuilder();
            CMpDeviceBase device = (CMpDeviceBase)_device;
            if (siteData.ContainsKey(BLConsts.eConfigPages.System))
            {
                ISystem system = (ISystem)siteData[BLConsts.eConfigPages.System];
                AddLine("SysDescription:       ", system.SysDescription, dataStr);
                AddLine("SysObjectId:          ", system.SysObjectId, dataStr);
                AddLine("SysName:              ", system.SysName, dataStr);
                AddLine("SysContact:           ", system.SysContact, dataStr);
                AddLine("SysLocation:          ", system.SysLocation, dataStr);
                AddLine("SysUpTime:            ", new UpTimeConverter().Convert(system.SysUpTime, null, null, null).ToString(), dataStr);
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.Antenna))
            {
                IAntenna antennaConfig = (IAntenna)siteData[BLConsts.eConfigPages.Antenna];
                // Every numeric antenna value is printed through its default ToString.
                AddLine("Feeder Loss [dB]:     ", antennaConfig.FeederLoss.ToString(), dataStr);
                AddLine("Min Antenna Gain [dB]:", antennaConfig.MinAntennaGain.ToString(), dataStr);
                AddLine("Max Antenna Gain [dB]:", antennaConfig.MaxAntennaGain.ToString(), dataStr);
                AddLine("Antenna Gain [dB]:    ", antennaConfig.AntennaGain.ToString(), dataStr);
                AddLine("Min TxPower [dBm]:    ", antennaConfig.MinTxPower.ToString(), dataStr);
                AddLine("Max TxPower [dBm]:    ", antennaConfig.MaxTxPower.ToString(), dataStr);
                AddLine("Current TxPower [dBm]:", antennaConfig.CurrentTxPower.ToString(), dataStr);
                AddLine("Desired TxPower [dBm]:", antennaConfig.DesiredTxPower.ToString(), dataStr);
                AddLine("Antenna Type:         ", antennaConfig.AntennaType.ToString(), dataStr);
                AddLine("Antenna Connection Type: ", antennaConfig.AntennaConnectionType.ToString(), dataStr);
                // Temperature is read from device.Antenna, not from the Antenna page, and is left
                // out when it equals Int32.MaxValue.
                if (device.Antenna.Temperature != Int32.MaxValue)
                {
                    AddLine("Temperature [ºC]: ", device.Antenna.Temperature.ToString(), dataStr);
                }
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.Channels))
            {
                IChannelManager channelManager = (IChannelManager)siteData[BLConsts.eConfigPages.Channels];
                // Frequency and bandwidth come from the Channels page, which must implement
                // IChannelManager.
                AddLine("Frequency [GHz]:      ", channelManager.Frequency.ToString(), dataStr);
                AddLine("Channel BW [MHz]:     ", channelManager.ChannelBW.ToString(), dataStr);
                // GlobalData is tried as IGlobalDataBts; when it is of another type the as-cast
                // yields null and the secured sync and UCBP lines are skipped.
                IGlobalDataBts globalData = _device.GlobalData as IGlobalDataBts;
                if (globalData != null)
                {
                    if (device.Support.SecuredSyncSupported)
                    {
                        AddLine("Secured Sync Type:    ", globalData.SecuritySyncType.ToString(), dataStr);
                    }
                    // MinCS length and sharing percentage are printed only when BLMethods reports
                    // UCBP support for the device.
                    if (BLMethods.DeviceSupportUcbp(_device))
                    {
                        AddLine("MinCS Length:         ", globalData.MinCSLength.ToString(), dataStr);
                        AddLine("Sharing Percentage:   ", globalData.SharingPercentage.ToString(), dataStr);
                    }
                }
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.EthernetManagement))
            {
                IProductDataMp product = (IProductDataMp)siteData[BLConsts.eConfigPages.EthernetManagement];
                // UpdateHwVersionString reads the same page again and applies the ULC and antenna
                // rules, so the shown version can differ from product.HwVersion or be empty.
                String hwVersionStr = UpdateHwVersionString(siteData);
                AddLine("Product Name:                ", product.ProductName, dataStr);
                AddLine("HW Version:                  ", hwVersionStr, dataStr);
                AddLine("SW Version:                  ", product.SwVersion, dataStr);
                // Boot revision, extended image and antenna description each need their own
                // support flag; the first two come from the device and the third from the page.
                if (device.Support.BootRevisionSupported)
                {
                    AddLine("Boot Revision:         ", device.BootRevision, dataStr);
                }
                if (device.Support.ExtendedImageSupported)
                {
                    AddLine("Extended Image Mode:         ", device.ExtendedImageMode, dataStr);
                }
                if (device.Support.AntennaDescription)
                {
                    AddLine("Antenna Description:         ", product.AntennaDescription, dataStr);
                }
                AddLine("MAC Address:                 ", product.EthMacAddress, dataStr);
                AddLine("Serial Number:               ", product.SerialNumber, dataStr);
                AddLine("Aggregate Capacity [Mbps]:   ", product.AggregateCapacity, dataStr);
                // These lines read device.GlobalData directly, unlike the as-cast in the channel
                // block, and each value is left out when it equals Int32.MaxValue.
                if (device.GlobalData.Temperature != Int32.MaxValue)
                {
                    AddLine("Temperature [ºC]:         ", device.GlobalData.Temperature.ToString(), dataStr);
                }
                if (device.GlobalData.PowerConsumption != Int32.MaxValue)
                {
                    AddLine("Power Consumption [mA]:   ", device.GlobalData.PowerConsumption.ToString(), dataStr);
                }
                if (device.GlobalData.IsSiteSurveySupported)
                {
                    AddLine("Site Survey status:       ", device.GlobalData.IsSiteSurveyActive ? "Active" : "Inactive", dataStr);
                }
                if (device.Support.She1Supported)
                {
                    // Any authentication mode other than Sha prints 'MD5'.
                    AddLine("SNMPV3 authentication mode :       ", GlobalConsts.AuthenticationMode.Sha == device.GlobalData.AuthenticationMode ? "Sha1" : "MD5", dataStr);
                }
                // AddLine appends a tab and another newline after this one, which leaves a
                // separator line holding only a tab after the product block.
                AddLine(Environment.NewLine, string.Empty, dataStr);
            }
            // Both branches print the same line. Together they show the security mode when the
            // Security page is present, security mode is supported, and either SwCapability is
            // supported or the product is not ULC.
            if (_device.Support.SwCapabilitySupported && _device.Support.SecurityModeSupported && siteData.ContainsKey(BLConsts.eConfigPages.Security))
            {
                var sc = (WmuxDALIntefaces.Interfaces.ISecurity)siteData[BLConsts.eConfigPages.Security];
                AddLine("Security mode:             ", new SecurityModeEnumConverter().Convert(sc.SecurityMode, null, null, null), dataStr);
            }
            else if (!_device.IsUlcProduct && _device.Support.SecurityModeSupported && siteData.ContainsKey(BLConsts.eConfigPages.Security))
            {
                var sc = (WmuxDALIntefaces.Interfaces.ISecurity)siteData[BLConsts.eConfigPages.Security];
                AddLine("Security mode:             ", new SecurityModeEnumConverter().Convert(sc.SecurityMode, null, null, null), dataStr);
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.IPAdress))
            {
                IIpParams ipAddressParams = (IIpParams)siteData[BLConsts.eConfigPages.IPAdress];
                AddLine("IP Address:             ", ipAddressParams.IPAddress, dataStr);
                AddLine("Subnet Mask:            ", ipAddressParams.SubnetMask, dataStr);
                AddLine("Default Gateway:        ", ipAddressParams.DefaultGateway, dataStr);
                // The IPv6 prefix is numeric and goes through ToString; the address fields are
                // appended as they are.
                AddLine("IPv6 Address:           ", ipAddressParams.IPv6Address, dataStr);
                AddLine("IPv6 Subnet prefix:     ", ipAddressParams.IPv6SubnetPrefix.ToString(), dataStr);
                AddLine("IPv6 Default Gateway:   ", ipAddressParams.IPv6DefaultGateway, dataStr);
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.VLANManagement))
            {
                IVlanManagement vlanRC = (IVlanManagement)siteData[BLConsts.eConfigPages.VLANManagement];
                AddLine("VLAN Management:", "", dataStr);
                AddLine("\tVLAN ID:              ", vlanRC.VlanId.ToString(), dataStr);
                AddLine("\tVLAN Priority:        ", vlanRC.VlanPriorityId.ToString(), dataStr);
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.GlobalConfiguration))
            {
                IGlobalData globalData = (IGlobalData)siteData[BLConsts.eConfigPages.GlobalConfiguration];
                // The Protocols heading appears if either flag is set. Telnet is gated by
                // VlanSuppoted and WI by AsymmetricSupported, so the heading can be followed by
                // only one protocol line.
                if (device.Support.VlanSuppoted || device.Support.AsymmetricSupported)
                {
                    AddLine("Protocols:      ", "", dataStr);
                }
                if (device.Support.VlanSuppoted)
                {
                    AddLine("\tTelnet protocol:      ", globalData.TelnetProtocolState.ToString(), dataStr);
                }
                if (device.Support.AsymmetricSupported)
                {
                    AddLine("\tWI protocol:          ", globalData.WebProtocolState.ToString(), dataStr);
                }
                // Strict HTTPS is printed only when supported and when the web state is
                // HttpAndHttps.
                if (_device.Support.StrictHttpsSupported && globalData.WebProtocolState == GlobalConsts.eWISupportState.HttpAndHttps)
                {
                    AddLine("\tHttps Strict:          ", globalData.StrictHttpsState.ToString(), dataStr);
                }
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.DateAndTime))
            {
                IDateTime dataAndTime = (IDateTime)siteData[BLConsts.eConfigPages.DateAndTime];
                AddLine("Date and Time:", dataAndTime.IpNtpServer, dataStr);
                AddLine("\tNTP Server:        ", dataAndTime.IpNtpServer, dataStr);
                AddLine("\tOffset [Minutes]:    ", dataAndTime.Offset.ToString(), dataStr);
                AddLine("\tReal Date and Time:", string.Format("{0:MM/dd/yyyy HH:mm:ss}", dataAndTime.RealDateTime), dataStr);
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.Ethernet))
            {
                IEthernet ethernetParam = (IEthernet)siteData[BLConsts.eConfigPages.Ethernet];
                // The whole Ethernet ports table is gated by AsymmetricSupported.
                if (device.Support.AsymmetricSupported)
                {
                    LanDesiredModeEnumConverter converterMode = new LanDesiredModeEnumConverter();
                    AddLine("Ethernet Ports:", "", dataStr);
                    // Without Link32 support the format has three placeholders; string.Format
                    // ignores the extra CRC argument, so that column is dropped from both header
                    // and rows.
                    string formatStr = device.Support.Link32Supported ? "\t{0}\t{1,-20}\t{2, -13}\t{3}" : "\t{0}\t{1,-20}\t{2, -13}";
                    AddLine(string.Format(formatStr, "Name", "Current", "Mode", "CRC errors"), "", dataStr);
                    foreach (var port in ethernetParam.Ports)
                    {
                        // Same index limit as the sync section: ports above index 3 are not
                        // listed.
                        if (port.PortIndex <= 3)
                        {
                            object currentMode = converterMode.Convert(new object[] { port.CurrentState }, null, "current", null);
                            object desiredMode = converterMode.Convert(new object[] { port.DesiredState }, null, "desired", null);
                            int crcErrors = port.CrcErrors + port.CrcErrorsZeroBasedCounter;

                            AddLine(string.Format(formatStr, port.PortName, currentMode, desiredMode, crcErrors), "", dataStr);
                        }
                    }

                    // As in the sync section, PoE comes only from the first port that has
                    // properties.
                    if (ethernetParam.Ports.Any(a => a.HasProperties))
                    {
                        IEthernetPortProperties props = ethernetParam.Ports.First(a => a.HasProperties).PortProperties;
                        AddLine("\tPoE Data", "", dataStr);
                        AddLine("\t\tConsumption [mA]:", props.Consumption, dataStr);
                        AddLine("\t\tVoltage [V]:     ", props.Voltage, dataStr);
                    }
                }
            }
            // VoIP state comes from the CPE QoS page for ICpe devices and from the BTS QoS page
            // for IBts devices; a device matching both would get two lines.
            if(_device is ICpe && siteData.ContainsKey(BLConsts.eConfigPages.QoS))
            {
                IQosCpeData config = (IQosCpeData)siteData[BLConsts.eConfigPages.QoS];
                AddLine("Voip enabled    ", config.VoIpState, dataStr);
            }
            if(_device is IBts && siteData.ContainsKey(BLConsts.eConfigPages.QoSBts))
            {
                IQosBtsData config = (IQosBtsData)siteData[BLConsts.eConfigPages.QoSBts];
                AddLine("Voip enabled    ", config.IsVoIpEnabled, dataStr);
            }

            if (siteData.ContainsKey(BLConsts.eConfigPages.Asymmetric))
            {
                IAsymmetric assymetricParams = (IAsymmetric)siteData[BLConsts.eConfigPages.Asymmetric];
                AddLine("Tx Ratio [%]:         ", new AsymmetricRatioValueConverter().Convert(assymetricParams.CurrentRatio, null, "NoUnits", null).ToString(), dataStr);
            }
            // The Automatic page drives this block; the Antenna page adds the on-startup line only
            // when it is present.
            if (siteData.ContainsKey(BLConsts.eConfigPages.Automatic))
            {
                AddLine("Automatic Realignment Configuration:", "", dataStr);
                if (siteData.ContainsKey(BLConsts.eConfigPages.Antenna))
                {
                    IAntenna antenna = (IAntenna)siteData[BLConsts.eConfigPages.Antenna];
                    AddLine("\tAutomatic Realignment on startup: ", antenna.IsReAlignmentOnStartupEnabled ? ENABLED : DISABLED, dataStr);
                }
                IAutomaticRealignmentConfig automaticRealignment = (IAutomaticRealignmentConfig)siteData[BLConsts.eConfigPages.Automatic];
                // The converter's object result is unboxed with a direct cast, so it must return a
                // bool.
                bool isEnabled = (bool)(new ReAlignmentModeToCheckedConverter()).Convert(automaticRealignment.ReAlignmentMode, null, null, null);
                AddLine("\tMode:", isEnabled ? "\tEnabled" : "\tDisabled", dataStr);
                // Limits and time frame are listed only when the mode converts to true.
                if (isEnabled)
                {
                    // Each limit prints its Enabled or Disabled state and then its value in Mbps.
                    AddLine("\tUpLink:", string.Format("\t{0}\t\t{1}[Mbps]", automaticRealignment.ImmediateLimitUlEnabled ? ENABLED : DISABLED, automaticRealignment.ImmediateLimitUl), dataStr);
                    AddLine("\tDownLink:", string.Format("{0}\t\t{1}[Mbps]", automaticRealignment.ImmediateLimitDlEnabled ? ENABLED : DISABLED, automaticRealignment.ImmediateLimitDl), dataStr);
                    AddLine("\tAggregated:", string.Format("{0}\t\t{1}[Mbps]", automaticRealignment.ImmediateLimitAggEnabled ? ENABLED : DISABLED, automaticRealignment.ImmediateLimitAgg), dataStr);
                    AddLine("\tTime Frame:", string.Format("{0} [sec]", automaticRealignment.ImmediateTimeFrame), dataStr);
                }
            }
            return dataStr.ToString();
        }

        /// <summary>
        /// Writes settings shared by base stations: Ethernet aging, DHCP relay, storm control,
        /// multicast MIR, HSS and EHSS, IGMP, QoS, remote traps, syslog, realignment timing, and
        /// RADIUS authentication servers with ACL and white list. Several flags are read through
        /// ISupportMp, so device.Support must implement it.
        /// </summary>
        private string AnalizeBtsCommonData(Dictionary<BLConsts.eConfigPages, IModel> siteData, RadiusAuthentication radiusAutentication)
        {
            StringBuilder dataStr = new StringBuilder();
            BtsCommon device = (BtsCommon)_device;

            if (siteData.ContainsKey(BLConsts.eConfigPages.Ethernet))
            {
                IEthernetBts ethernetParam = (IEthernetBts)siteData[BLConsts.eConfigPages.Ethernet];
                // The Ethernet page must hold an IEthernetBts for this section.
                AddLine("Aging Time [sec]:     ", ethernetParam.AgingTime.ToString(), dataStr);
                CircuitIdSourceEnumConverter circuitIdConverter = new CircuitIdSourceEnumConverter();
                RemoteIdSourceEnumConverter remoteIdConverter = new RemoteIdSourceEnumConverter();
                // DHCP relay lines need a sector device as well as support; their labels come from
                // GlobalResource.
                if (device is IBtsSector && device.Support.DhcpRelaySupported)
                {
                    AddLine(GlobalResource.DHCPRelayTitle + ":     ", ethernetParam.DhcpRelayState ? ENABLED : DISABLED, dataStr);
                    AddLine(GlobalResource.CircuitIdSourceTitle + ":     ", circuitIdConverter.Convert(ethernetParam.CircuitIdSource, null, null, null), dataStr);
                    AddLine(GlobalResource.RemoteIdSourceTitle + ":     ", remoteIdConverter.Convert(ethernetParam.RemoteIdSource, null, null, null), dataStr);
                    AddLine(GlobalResource.ConcatenateSourcesTitle + ":     ", ethernetParam.ConcatenateSources ? ENABLED : DISABLED, dataStr);
                }

                if (device.Support.StormProtectionSupported)
                {
                    AddLine("Storm Control:     ", "", dataStr);
                    // Flood states are compared with Enabled; any other admin state prints
                    // Disabled.
                    AddLine("Broadcast flooding Enable ", ethernetParam.FloodProtectEnabled == GlobalConsts.eAdminState.Enabled ? ENABLED : DISABLED, dataStr);
                    AddLine("Broadcast flooding protection limit [%] ", ethernetParam.BroadcastProtectionValue, dataStr);

                    AddLine("Multicast flooding Enable ", ethernetParam.FloodMulticastProtectEnabled == GlobalConsts.eAdminState.Enabled ? ENABLED : DISABLED, dataStr);
                    AddLine("Multicast flooding protection limit [%] ", ethernetParam.MulticastProtectionValue, dataStr);
                }

                // The multicast MIR value is appended as it is after the label.
                if (device.Support.MirTclSupported)
                {
                    AddLine("Sector Multicast MIR [Kbps] ", ethernetParam.SectorMulticastMirValue, dataStr);
                }
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.Hss))
            {
                IHssData hssParam = (IHssData)siteData[BLConsts.eConfigPages.Hss];
                HssEnumsConverter hssEnumConverter = new HssEnumsConverter();
                HssOpStatesConverter opStatesConverter = new HssOpStatesConverter();
                HssProtocolsConverter protConverter = new HssProtocolsConverter();
                IHssMonitorData monitorData = hssParam.HssMonitorData;
                AddLine("HSS configuration:", "", dataStr);
                // Monitored states come from HssMonitorData and are converted with the matching
                // HssEnumsConverter parameter.
                AddLine("\tOperation      ", hssEnumConverter.Convert(monitorData.CurrentOperatingState, null, "state", null), dataStr);
                AddLine("\tSynchronization", hssEnumConverter.Convert(monitorData.SynchronizationStatus, null, "sync", null), dataStr);
                AddLine("\tExternal Pulses", hssEnumConverter.Convert(monitorData.ExternalPulsesDetectionStatus, null, "pulseStatus", null), dataStr);
                AddLine("\tRFP            ", hssEnumConverter.Convert(hssParam.ExternalPulseType, null, "pulseType", null), dataStr);

                AddLine("EHSS configuration:", "", dataStr);
                // The desired EHSS state and protocol use their own converters, separate from the
                // monitored states above.
                AddLine("\tOperating State      ", opStatesConverter.Convert(hssParam.DesiredOperatingState, null, null, null), dataStr);
                AddLine("\tProtocol      ", protConverter.Convert(hssParam.DesiredSyncProto, null, null, null), dataStr);
                AddLine("\tDomain            ", hssParam.HssDomainId, dataStr);
                AddLine("\tVLAN ID           ", hssParam.HssVlanId.ToString(), dataStr);
                AddLine("\tVLAN Priority     ", hssParam.HssVlanPriority.ToString(), dataStr);



                // The EHSC table needs non-null HssData with at least one entry.
                if (device.HssData != null && device.HssData.EthernetHSCes.Count > 0)
                {
                    AddLine("Associated EHSCs :", "", dataStr);
                    string formatStr = "\t{0}\t{1,-20}\t{2, -20}\t{3, -20}\t{4, -20}\t{5, -20}\t{6, -20}\t{7, -20}\t{8, -20}\t{9, -20}";
                    AddLine(string.Format(formatStr, "Name", "IP Address", "Sync Status", "Acquisition Seconds", "Delay[us]", "Eth. Speed [Mbps]", "Rx Eth. Rate [Mbps]", "Compatibility with HSM", "VLAN ID", "VLAN Priority"), "", dataStr);
                    foreach (var hsc in device.HssData.EthernetHSCes)
                    {
                        AddLine(string.Format(formatStr, hsc.Name, hsc.Ip, hsc.Status, hsc.SyncSeconds, hsc.Delay, hsc.Speed, hsc.Rx, hsc.Compatibility, hsc.VlanId, hsc.VlanPriority), "", dataStr);
                    }
                }
            }
            // The Igmp page is cast to the concrete Igmp class, and the block needs both the page
            // and IGMP support.
            if (siteData.ContainsKey(BLConsts.eConfigPages.Igmp))
            {
                Igmp igmp = (Igmp)siteData[BLConsts.eConfigPages.Igmp];
                if (((ISupportMp)device.Support).IgmpSupported)
                {
                    AddLine("IGMP:", "", dataStr);
                    // Each value gets a leading tab inside the value, so two tabs follow the
                    // label.
                    AddLine("\tIGMP Snooping Mode:", string.Format("\t{0}", igmp.SnoopingEnable), dataStr);
                    AddLine("\tRobustness Variable:", string.Format("\t{0}", igmp.RobustnessVariable), dataStr);
                    AddLine("\tTotal multicast group:", string.Format("\t{0}", igmp.TotalIgmpOfCpes), dataStr);
                }
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.QoSBts))
            {
                IQosBtsData config = (IQosBtsData)siteData[BLConsts.eConfigPages.QoSBts];

                AddLine("QoS Mode:     ", new QosModeToStringConverter().Convert(config.Mode, null, null, null).ToString(), dataStr);
                // Same rule as in AnalizePtpConfigData: priority rows are listed only for Vlan and
                // Diffserv modes.
                if (config.Mode != GlobalConsts.eQoSMode.LinkAggregation && config.Mode != GlobalConsts.eQoSMode.None)
                {
                    AddLine("\tQoS Priorities:\tFrom", "", dataStr);
                    if (config.Mode == GlobalConsts.eQoSMode.Vlan)
                    {
                        config.PrioritiesData.ForEach(a =>
                        {
                            AddLine(string.Format("\t{0,-16}", a.Name), a.VlanPriority == -1 ? "Off" : a.VlanPriority.ToString(), dataStr);
                        });
                    }

                    if (config.Mode == GlobalConsts.eQoSMode.Diffserv)
                    {
                        config.PrioritiesData.ForEach(a =>
                        {
                            AddLine(string.Format("\t{0,-16}", a.Name), a.VlanPriority == -1 ? "Off" : a.DiffServPriotrity.ToString(), dataStr);
                        });
                    }

                }
            }

            if (siteData.ContainsKey(BLConsts.eConfigPages.GlobalConfiguration))
            {
                // GlobalConfiguration must hold an IGlobalDataBts here; the same object is cast to
                // IGlobalData for the syslog address.
                IGlobalDataBts globalData = (IGlobalDataBts)siteData[BLConsts.eConfigPages.GlobalConfiguration];
                if (device.Support.RemoteTrapMode)
                {
                    AddLine("\tRemote Trap Mode: ", globalData.RemoteTrapMode ? ENABLED : DISABLED, dataStr);
                }

                // The backwards compatibility line needs a sector device with Gen4 support; its
                // label comes from GlobalResource.
                if (device is IBtsSector && ((ISupportMp)device.Support).Gen4Supported)
                {
                    AddLine("\t" + GlobalResource.BackwardsCompatibilityMode + ": ", globalData.Gen4BackwardsCompatibilityState ? ENABLED : DISABLED, dataStr);
                }
                if (((ISupportMp)device.Support).SysLogSupported)
                {
                    AddLine("Syslog IP Address: ", ((IGlobalData)globalData).SysLogIpAddress, dataStr);
                }
            }

            if (((ISupportMp)device.Support).AutoReAlignmentSupported && siteData.ContainsKey(BLConsts.eConfigPages.Antenna))
            {
                AddLine("Automatic Realignment Configuration:", "", dataStr);
                IAntenna antennaConfig = (IAntenna)siteData[BLConsts.eConfigPages.Antenna];
                // The seconds value is joined with ' [sec]' inside the value.
                AddLine("\tMinimal time between auto Realignment: ", antennaConfig.MinTimeBetwinReAlignment + " [sec]", dataStr);
            }

            // The RADIUS block is skipped when the caller passes no authentication object, even if
            // RADIUS is supported.
            if (((ISupportMp)device.Support).RadiusAuthenticationSupported && radiusAutentication != null)
            {
                AddLine("Radius Authentication servers:", "", dataStr);
                AddLine("\tRadius Authentication is: ", radiusAutentication.IsRadiusAuthenticationAllowed ? ENABLED : DISABLED, dataStr);
                // Five left-aligned columns; the header and each server row use this one string,
                // so columns line up.
                string formatStr = "\t{0, -13}\t{1,-6}\t{2, -20}\t{3,-10}\t{4,-9}";
                AddLine(string.Format(formatStr, "IP Address", "Port", "Number of Retries", "Timeout", "Status"), "", dataStr);
                foreach (var radius in radiusAutentication.Servers)
                {
                    AddLine(string.Format(formatStr, radius.Ip, radius.Port, radius.Retries, radius.Timeout, radius.RadiusServerConnectivity, radius.AccountingPort), "", dataStr);
                }

                AddLine("\tAccess Control List is: ", radiusAutentication.IsAclAllowed ? ENABLED : DISABLED, dataStr);
                AddLine("Access Control List items:", "", dataStr);
                // The ACL and white list tables use the same two-column layout: address padded to
                // 13 characters, mask to 6.
                string formatStr2 = "\t{0, -13}\t{1,-6}";
                AddLine(string.Format(formatStr2, "IP Address", "Subnet Mask"), "", dataStr);
                foreach (var acl in radiusAutentication.AclItems)
                {
                    AddLine(string.Format(formatStr2, acl.IpAddress, acl.SubnetMask), "", dataStr);
                }
                AddLine("White List items", "", dataStr);
                string formatStr3 = "\t{0, -13}\t{1,-6}";
                AddLine(string.Format(formatStr3, "IP Address", "Subnet Mask"), "", dataStr);
                // An empty white list leaves only its heading and column row.
                foreach (var wl in radiusAutentication.WhiteListItems)
                {
                    AddLine(string.Format(formatStr3, wl.IpAddress, wl.SubnetMask), "", dataStr);
                }
            }
            return dataStr.ToString();
        }

        /// <summary>
        /// Writes the sector-only part of a base station report: mobility or nomadic distance,
        /// per-level RSS thresholds, the 802.1X authenticator, RADIUS authorization, CIR/BE ratio
        /// and link quality detection.
        /// </summary>
        private string AnalizeBtsSectorData(Dictionary<BLConsts.eConfigPages, IModel> siteData)
        {
            StringBuilder dataStr = new StringBuilder();
            CBtsManager device = (CBtsManager)_device;
            if (siteData.ContainsKey(BLConsts.eConfigPages.GlobalConfiguration))
            {
                IGlobalDataBts globalData = (IGlobalDataBts)siteData[BLConsts.eConfigPages.GlobalConfiguration];
                if (((ISupportMp)device.Support).Link32Supported)
                {
                    // The heading names the mobility or nomadic page depending on whether mobility
                    // is enabled on the product; both print MobilityMaxDistance.
                    string exZone = device.Product.IsMobilityEnabled ? GlobalResource.MobilityPageName : GlobalResource.NomadicPageName;
                    AddLine(string.Format("{0} settings:", exZone), "", dataStr);
                    AddLine("\tMax Distance [km]: ", globalData.MobilityMaxDistance.ToString(), dataStr);
                }
                if (((ISupportMp)device.Support).RssForMobilitySupported && device.Product.IsMobilityEnabled)
                {
                    AddLine("Threshold Parameters for Mobility Synchronization:", "", dataStr);
                    AddLine("\tRSS Threshold for Resynchronization", "", dataStr);
                    // Per-level thresholds come from the Sector through the IoC container, not
                    // from siteData. Each of levels A to D is printed only if the dictionary has
                    // it, always in A to D order.
                    Dictionary<BLConsts.MobilityLevels, int> rssLvl = CaliBurn.IoC.Get<IDataAccess>().Sector.GetHoRssThresholdPerLevel();
                    if (rssLvl.ContainsKey(BLConsts.MobilityLevels.LevelA))
                        AddLine("\t\tLevelA [dBm]", rssLvl[BLConsts.MobilityLevels.LevelA].ToString(), dataStr);
                    if (rssLvl.ContainsKey(BLConsts.MobilityLevels.LevelB))
                        AddLine("\t\tLevelB [dBm]", rssLvl[BLConsts.MobilityLevels.LevelB].ToString(), dataStr);
                    if (rssLvl.ContainsKey(BLConsts.MobilityLevels.LevelC))
                        AddLine("\t\tLevelC [dBm]", rssLvl[BLConsts.MobilityLevels.LevelC].ToString(), dataStr);
                    if (rssLvl.ContainsKey(BLConsts.MobilityLevels.LevelD))
                        AddLine("\t\tLevelD [dBm]", rssLvl[BLConsts.MobilityLevels.LevelD].ToString(), dataStr);
                    // The time to trigger is read from the device, not from the
                    // GlobalConfiguration page.
                    AddLine("\tTime to Trigger [sec]", device.RssHoMobilityThresholdInterval, dataStr);
                }
            }

            // The Security page is read without a key test, so it must be present whenever 802.1X
            // is supported, and it must implement ISecurityBts.
            if (_device is IBts && ((ISupportMp)((IBts)_device).Support).Athenticator8021XSupported)
            {
                var security = (WmuxDALIntefaces.Interfaces.ISecurityBts)siteData[BLConsts.eConfigPages.Security];
                // Any state other than Enabled prints one Disabled line; Enabled prints the
                // settings and a server table from device.RadiusAuthenticationDotx.
                if (BLConsts.Authenticator8021X.Enabled != security.Authenticator8021X)
                {
                    AddLine("Authenticator8021X:", DISABLED, dataStr);
                }
                else
                {
                    AddLine("Authenticator8021X", "", dataStr);
                    AddLine("Athenticator 8021X Enable:             ", security.Authenticator8021X, dataStr);
                    AddLine("Re-athentication time:                 ", security.ServicedotXReAuthenticatePeriod, dataStr);
                    AddLine("8021X Accounting Enable:               ", security.AccountingMode8021x, dataStr);
                    AddLine("NAS Identifier Convention:             ", new RadiusModeConverter().Convert(security.NasIdentifier, null, "nasIdentifier", null), dataStr);
                    AddLine("Authenticator8021X Radius configuration:", "", dataStr);
                    // Four left-aligned columns, with the accounting port last and padded to 18
                    // characters.
                    string formatStr = "\t{0, -13}\t{1,-6}\t{2,-9}\t{3,-18}";
                    AddLine(string.Format(formatStr, "IP Address", "Port", "Status", "Accounting Port"), "", dataStr);
                    foreach (IRadiusServer radius in device.RadiusAuthenticationDotx.Servers)
                    {
                        AddLine(string.Format(formatStr, radius.Ip, radius.Port, radius.RadiusServerConnectivity, radius.AccountingPort), "", dataStr);
                    }
                }
            }
            if (siteData.ContainsKey(BLConsts.eConfigPages.Radius))
            {
                IRadius radius = (IRadius)siteData[BLConsts.eConfigPages.Radius];
                AddLine("RADIUS configuration:", "", dataStr);

                // With authorization off only one line is written; otherwise the page's settings
                // follow, and the server tables come from device.Radius rather than from the page.
                if (!radius.AuthorizationEnabled)
                {
                    AddLine("Authorization Mode", DISABLED, dataStr);
                }
                else
                {
                    AddLine("Authorization Mode:  ", ENABLED, dataStr);
                    AddLine("User Name:  ", radius.UserName, dataStr);
                    // Written as lowercase 'true' or 'false', like the link quality lines.
                    AddLine("Install Confirmation Required:     ", radius.IsInstallConfirmationRequired ? "true" : "false", dataStr);
                    AddLine("HSU Accounting Enable:             ", radius.IsRadiusHsuAccountingMode, dataStr);
                    AddLine("NAS Identifier Convention:         ", new RadiusModeConverter().Convert(radius.NasIdentifier, null, "nasIdentifier", null), dataStr);
                    // With enhanced authorization, authentication and accounting servers get
                    // separate tables without an accounting port column; otherwise one table
                    // includes the accounting port.
                    WriteRadiusServersData(device.Radius.Servers, "RADIUS Servers:", device.Support.EnhancedRadiusAuthorizationSupported, dataStr);
                    if (device.Support.EnhancedRadiusAuthorizationSupported)
                    {
                        WriteRadiusServersData(device.Radius.AccountingServers, "Accounting RADIUS Servers:", true, dataStr);
                    }

                }
            }
            if (((ISupportMp)device.Support).Gen4Supported)
            {
                // Gen4 devices show device.BeRatio.DownlinkPercentage, converted with the
                // 'NoUnitsForBe' parameter.
                AddLine("CIR/BE Ratio [%]: ", new AsymmetricRatioValueConverter().Convert(device.BeRatio.DownlinkPercentage, null, "NoUnitsForBe", null).ToString(), dataStr);
            }

            // All link quality values come from the device object; only the support flag gates
            // them.
            if (device.Support.LinkQualityDetectionSupported)
            {
                AddLine("Link Quality Detection:", "", dataStr);
                AddLine("\tLink Quality Detection Supported:  ", device.LinkQualityDetection.IsSupported ? "true" : "false", dataStr);
                AddLine("\tLink Quality Detection Enable:  ", device.LinkQualityDetection.IsEnabled ? "true" : "false", dataStr);
                AddLine("\tLink Quality Detection Time:  ", device.LinkQualityDetection.DetectionTime, dataStr);
                AddLine("\tLink Quality Detection Threshold:  ", device.LinkQualityDetection.DetectionThreshold, dataStr);
                AddLine("\tAdditional Data", "", dataStr);
                AddLine("\t\tCurrent Quality Down link:  ", device.LinkQualityDetection.CurrentQualityDl, dataStr);
                AddLine("\t\tCurrent Quality Up link:  ", device.LinkQualityDetection.CurrentQualityUl, dataStr);
                AddLine("\t\tAlarm Threshold Down link:  ", device.LinkQualityDetection.AlarmThresholdDl, dataStr);
                AddLine("\t\tAlarm Threshold Up link:  ", device.LinkQualityDetection.AlarmThresholdUl, dataStr);
                AddLine("\t\tAlarm ClearThreshold Down link:  ", device.LinkQualityDetection.AlarmClearThresholdDl, dataStr);
                AddLine("\t\tAlarm ClearThreshold Up link:  ", device.LinkQualityDetection.AlarmClearThresholdUl, dataStr);
            }

            // Empty when no global, security, RADIUS, Gen4 or link quality block applies.
            return dataStr.ToString();
        }


        /// <summary>
        /// Writes a heading and a server table. With enhancedRadiusSupported the table has five
        /// columns; otherwise a sixth, Accounting Port, is added. Header and rows use the same
        /// format string, and an empty list leaves only the heading and column row.
        /// </summary>
        private void WriteRadiusServersData(List<IRadiusServer> servers, string titleLine, bool enhancedRadiusSupported, StringBuilder dataStr)
        {
            AddLine(titleLine, "", dataStr);
            if (enhancedRadiusSupported)
            {
                string formatStr = "\t{0, -13}\t{1,-6}\t{2, -20}\t{3,-10}\t{4,-9}";
                AddLine(string.Format(formatStr, "IP Address", "Port", "Number of Retries", "Timeout", "Status"), "", dataStr);
                foreach (var radius in servers)
                {
                    // Status is the server's connectivity value, formatted through its ToString.
                    AddLine(string.Format(formatStr, radius.Ip, radius.Port, radius.Retries, radius.Timeout, radius.RadiusServerConnectivity), "", dataStr);
                }

            }
            else
            {
                string formatStr = "\t{0, -13}\t{1,-6}\t{2, -20}\t{3,-10}\t{4,-9}\t{5,-18}";
                AddLine(string.Format(formatStr, "IP Address", "Port", "Number of Retries", "Timeout", "Status", "Accounting Port"), "", dataStr);
                foreach (var radius in servers)
                {
                    AddLine(string.Format(formatStr, radius.Ip, radius.Port, radius.Retries, radius.Timeout, radius.RadiusServerConnectivity, radius.AccountingPort), "", dataStr);
                }

            }
        }

        /// <summary>
        /// Writes one port's VLAN settings under its own 'VLAN configuration:' line. Tagged mode
        /// adds ingress and egress details, Q_in_Q adds provider ID, priority and the TPID when
        /// supported, and any other mode prints only the mode.
        /// </summary>
        private void WriteVlanConfiguration(IVlanPort vlanConfig, StringBuilder dataStr)
        {
            AddLine("VLAN configuration:", "", dataStr);
            AddLine("\tVLAN Mode:", vlanConfig.VlanMode.ToString(), dataStr);
            switch (vlanConfig.VlanMode)
            {
                case eVlanMode.Tagged:
                    {
                        AddLine("\tIngress Mode:", vlanConfig.IngressMode.ToString(), dataStr);
                        // Tag ID and priority matter only for tagged ingress, so they are printed
                        // only then.
                        if (vlanConfig.IngressMode == eVlanIngressMode.Tagged)
                        {
                            AddLine("\tTag VLAN ID:", vlanConfig.TagVlanId.ToString(), dataStr);
                            AddLine("\tTag VLAN Priority:", vlanConfig.TagVlanPriority.ToString(), dataStr);
                        }
                        AddLine("\tEgress Mode:", vlanConfig.EgressMode.ToString(), dataStr);
                        // Tag filters are printed for AllFilteredOut and SomeNotFilteredOut; untag
                        // filters are printed only for SomeNotFilteredOut.
                        if (vlanConfig.EgressMode == eVlanEgressMode.AllFilteredOut || vlanConfig.EgressMode == eVlanEgressMode.SomeNotFilteredOut)
                        {
                            AddLine("\tAllowed filters:", "", dataStr);
                            AddLine("\tFilter1:", vlanConfig.TagVlanFilter1.ToString(), dataStr);
                            AddLine("\tFilter2:", vlanConfig.TagVlanFilter2.ToString(), dataStr);
                            AddLine("\tFilter3:", vlanConfig.TagVlanFilter3.ToString(), dataStr);
                            AddLine("\tFilter4:", vlanConfig.TagVlanFilter4.ToString(), dataStr);
                            if (vlanConfig.EgressMode == eVlanEgressMode.SomeNotFilteredOut)
                            {
                                AddLine("\tUntag Filters:", "", dataStr);
                                AddLine("\tUntag Filter1:", vlanConfig.UntagFiltered1.ToString(), dataStr);
                                AddLine("\tUntag Filter2:", vlanConfig.UntagFiltered2.ToString(), dataStr);
                                AddLine("\tUntag Filter3:", vlanConfig.UntagFiltered3.ToString(), dataStr);
                                AddLine("\tUntag Filter4:", vlanConfig.UntagFiltered4.ToString(), dataStr);
                            }
                        }
                        break;
                    }

                case eVlanMode.Q_in_Q:
                    {
                        AddLine("\t", vlanConfig.ProviderVlanId.ToString(), dataStr);
                        AddLine("\t", vlanConfig.ProviderVlanPriority.ToString(), dataStr);
                        // The TPID line is written only when the port reports TPID support.
                        if (vlanConfig.VlanTpidSupported)
                            AddLine("\t", "VLAN TPID: " + vlanConfig.VlanProviderTpid, dataStr);

                        break;
                    }
            }
        }

        /// <summary>
        /// Every report line goes through here: header, a tab, the value, then Environment.NewLine,
        /// so AddLine("Mode:", "On", sb) appends 'Mode:', a tab, 'On' and a newline. val is
        /// appended through StringBuilder.Append(object), which calls ToString; a null val appends
        /// nothing and leaves header and tab.
        /// </summary>
        private void AddLine(string header, object val, StringBuilder dataStr)
        {
            dataStr.Append(header);
            dataStr.Append("\t");
            dataStr.Append(val);
            // Environment.NewLine is CRLF on Windows and LF elsewhere, so the report's line
            // endings depend on the platform.
            dataStr.Append(Environment.NewLine);
        }

    }
}
