/*
 * MobilitySettings turns itself into indented XML with DataContractSerializer, encrypts that text
 * with CAESCrypto and writes it to a file, and the static reader reverses those steps.
 * AdvancedChangeBandOperationService builds on the base change-band service. It collects the
 * sector's bands either from one compressed base-station request or through the base path, then
 * narrows them to what every accessible legacy remote CPE also supports. It encodes the chosen
 * band as a semicolon-separated command string on the base station and decides completion by
 * comparing per-device change counters taken before and after.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using System.Windows.Threading;
using System.Xml;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// The empty namespace keeps the XML elements unqualified, and KnownType lets the serializer
    /// handle LevelSettings objects stored in lists typed as ILevelSettings.
    /// </summary>
    [DataContract(Name = "MobilitySettings", Namespace = "")]
    [KnownType(typeof(LevelSettings))]
    public class MobilitySettings : Model, IMobilitySettings
    {
        [DataMember]
        public int Revision { get; set; }
        [DataMember]
        public int MajorAgentVersion { get; set; }
        [DataMember]
        public int MinorAgentVersion { get; set; }
        [DataMember]
        public int MobilitySettingsVersion { get; set; }
        [DataMember]
        public string TargetRelease { get; set; }
        /// <summary>
        /// DataContractSerializer does not run the constructor when reading, so after
        /// deserialization this dictionary holds only the keys that were in the file.
        /// </summary>
        [DataMember]
        public Dictionary<BLConsts.MobilityTypes, List<ILevelSettings>> MobilityTypeSettings { get; private set; }

        /// <summary>
        /// Both mobility types are seeded with empty lists so callers can index S2SA and S1SA
        /// without a presence check.
        /// </summary>
        public MobilitySettings()
        {
            MobilityTypeSettings = new Dictionary<BLConsts.MobilityTypes, List<ILevelSettings>>
                {
                    {BLConsts.MobilityTypes.S2SA, new List<ILevelSettings>()},
                    {BLConsts.MobilityTypes.S1SA, new List<ILevelSettings>()} 
                };
        }

        /// <summary>
        /// The object is fully serialized into memory before the file is touched, so a
        /// serialization exception leaves any existing file unchanged.
        /// </summary>
        public void WriteToEncryptedFile(string filename)
        {
            var serializer = new DataContractSerializer(typeof(MobilitySettings));
            var outPutBuilder = new StringBuilder();
            using (var writer = new StringWriter(outPutBuilder))
            using (var xmlWriter = new XmlTextWriter(writer) { Formatting = Formatting.Indented })
            {
                serializer.WriteObject(xmlWriter, this);
            }

            if (File.Exists(filename))
            {
                File.Delete(filename);
            }

            File.WriteAllText(filename, CAESCrypto.EncryptString(outPutBuilder.ToString()));
        }

        /// <summary>
        /// A missing file raises a plain Exception; the as cast yields null instead of throwing if
        /// the root object is not a MobilitySettings.
        /// </summary>
        public static IMobilitySettings ReadObjectFromEncryptedFile(string filename)
        {
            if (!File.Exists(filename))
            {
                throw new Exception("Mobility setting file does not exists");
            }

            var deserializer = new DataContractSerializer(typeof(MobilitySettings));
            using (var xmlReader = new XmlTextReader(new StringReader(CAESCrypto.DecryptString(File.ReadAllText(filename)))))
            {
                return deserializer.ReadObject(xmlReader) as MobilitySettings;
            }
        }
    }

    /// <summary>
    /// Targets bases whose remote CPEs may lack compressed change-band support, so band options are
    /// intersected across devices before a change is sent.
    /// </summary>
    public class AdvancedChangeBandOperationService : ChangeBandOperationServiceBase, IChangeBandOperationService, IProgressReporter
    {
        /// <summary>
        /// These codes are cast to the switch-operation enum for comparisons and are also written
        /// as the command field of the command string.
        /// </summary>
        private const int SET_TO_HBS_ONLY = 1;
        private const int SET_TO_HSU_ONLY = 2;
        private const int SET_TO_HBS_AND_HSUS = 3;
       
        public AdvancedChangeBandOperationService()
        {
            // Overrides the base class's finish-wait period for this service.
            _timeToWaitForFinish = 12000;
        }

        /// <summary>
        /// Narrows each band to the options shared by every accessible ICpeRemote. For example,
        /// bandwidths {5,10,20} on the base and {10,20} on a CPE leave {10,20}. With no such CPEs
        /// nothing is removed. First throws if a CPE lacks the band, or lacks a bandwidth entry,
        /// that is being intersected.
        /// </summary>
        private void CreateExtendedBandsInfo(IEnumerable<IBand> bands, IEnumerable<IDevice> devices)
        {
            List<ICpeRemote> extendedCpes = devices.OfType<ICpeRemote>().Where(cpe => cpe.IsAccessible).ToList();           

            foreach (var band in bands)
            {
                // IsValid is true only when every CPE's matching band is set to the same channel
                // bandwidth as this band; with no CPEs, All returns true.
                band.IsValid = extendedCpes.All(cpe => cpe.Bands.First(b => b.Equals(band)).ChannelManager.ChannelBW == band.ChannelManager.ChannelBW);
                foreach (var cpe in extendedCpes)
                {
                    band.ChannelManager.CbwList =
                    band.ChannelManager.CbwList.Intersect(cpe.Bands.First(b => b.Equals(band)).ChannelManager.CbwList).ToList();
                }

                // For the combined base-and-subscriber switch, the single HR channel list is
                // intersected; otherwise each bandwidth entry's own channel list is intersected
                // separately.
                if (band.SwitchOperation == (BLConsts.eComboSwitchOperations)SET_TO_HBS_AND_HSUS)
                {
                    foreach (var cpe in extendedCpes)
                    {
                        ((IChannelManagerHR)band.ChannelManager).ChannelsList =
                            ((IChannelManagerHR)band.ChannelManager).ChannelsList.Intersect(
                                ((IChannelManagerHR)cpe.Bands.First(b => b.Equals(band)).ChannelManager).ChannelsList
                            ).ToList();
                    }
                }
                else
                {
                    foreach (var cbw in band.ChannelManager.CbwList)
                    {
                        foreach (var cpe in extendedCpes)
                        {
                            cbw.ChannelsList =
                        cbw.ChannelsList.Intersect(
                            cpe.Bands.First(b => b.Equals(band)).ChannelManager.CbwList.First(c => c.Equals(cbw)).ChannelsList).ToList();
                        }
                    }
                }
              
            }
        }

        /// <summary>
        /// The pulse type is adjusted before the command attribute is set, and the change request
        /// is sent last. The callback gets false with the E201 error if the request fails, and true
        /// otherwise.
        /// </summary>
        protected override void SendSectorChangeBandCommand(IBts bts, IBand selectedBand, Action<AsyncResponceEventArgs<bool>> callback)
        {          
            ChangeToRfpE(bts);

            bts.SetAttributeData(MibAttributes.ChangeBandCommandStr, CreateCommandStr(selectedBand), 0);
            bts.SetDataRequest(BLConsts.eMPBLInterrupts.eSetChangeBandInfo, delegate(AsyncResponceEventArgs<IUIResponse> e)
            {
                if (e.Error!=null)
                {
                    callback.Invoke(new AsyncResponceEventArgs<bool>(false)
                    {
                        Error = new Error(GlobalResource.frmComboMsg_E201_SET_BAND_FAILED, e.Error.Exception)
                    });
                }
                else
                {
                    callback.Invoke(new AsyncResponceEventArgs<bool>(true));
                }
            });
        }

        private void ChangeToRfpE(IBts bts)
        {
            // Only a WiMAX-capable base using the GPS 1pps-plus-10msec external pulse is switched
            // to the RFP 1pps pulse; every other base is left as it is.
            if (bts.Support.WiMaxSupported && bts.HssData.ExternalPulseType == GlobalConsts.eHSSExtPulseTypes.eHssEpt_Gps1ppsAnd10Msec)
            {
                bts.SetAttributeData(MibAttributes.HssDesiredPulseType, (int)GlobalConsts.eHSSExtPulseTypes.eHssEpt_Rfp_1pps, 0);
            }
        }
               
        /// <summary>
        /// Builds "FreqId;command;" followed by attribute;value;flag triples. Without configuration
        /// params and without the combined switch, only the prefix with command 0 is returned.
        /// </summary>
        private string CreateCommandStr(IBand selectedBand)
        {
            int command = 0;           

            var strBuilder = new StringBuilder();            

            if (selectedBand.UseConfigurationParams)
            {
                // The bandwidth is multiplied by 1000 before sending, so 10 becomes 10000.
                strBuilder.Append(string.Format("{0};{1};{2}", EcAttributes.ChannelBandwidth, selectedBand.ChannelManager.ChannelBW * 1000, 3));
                if (selectedBand.SwitchOperation == (BLConsts.eComboSwitchOperations)SET_TO_HBS_AND_HSUS)
                {
                    strBuilder.Append(string.Format(";{0};{1};{2}", EcAttributes.ChannelFrequency, selectedBand.ChannelManager.Frequency, 3));
                    // OpMode is always sent as value 1 with flag 1 in this string.
                    strBuilder.Append(string.Format(";{0};1;1", EcAttributes.OpMode));
                    command = SET_TO_HBS_AND_HSUS;
                }
                else
                {
                    var allowChannelIndicatorStr = new StringBuilder();
                    double minFreq = selectedBand.ChannelManager.MinFrequency;
                    double maxFreq = selectedBand.ChannelManager.MaxFrequency;

                    var channelsList =
                        selectedBand.ChannelManager.CbwList.First(cbw => cbw.CbwValue.Equals(selectedBand.ChannelManager.ChannelBW)).ChannelsList;

                    double resolution = selectedBand.ChannelManager.Resolution;
                    // With min 5000, max 5010 and resolution 5, steps is 2, and the loop emits
                    // three indicator characters.
                    int steps = (int)Math.Round((maxFreq - minFreq) / resolution);
                    for (int step = 0; step <= steps; step++)
                    {
                        // Each step is matched to a listed channel within half a step; frequencies
                        // not present in the channel list are marked as not allowed.
                        double freq = minFreq + step * resolution;
                        if (channelsList.Any(c => Math.Abs(c.Value - freq) < resolution / 2))
                        {
                            var channel = channelsList.First(c => Math.Abs(c.Value - freq) < resolution / 2);
                            allowChannelIndicatorStr.Append(channel.IsAllowable ? "1" : "0");
                        }
                        else
                        {
                            allowChannelIndicatorStr.Append("0");
                        }
                    }

                    string allowableChannelsStr = allowChannelIndicatorStr.ToString();

                    // The first and last '1' match when exactly one channel is allowed, or when
                    // none is (both -1). For example, "0100" sets a frequency, while "0110" leaves
                    // the choice to the subscribers.
                    bool needToSetFreq = allowableChannelsStr.IndexOf("1", StringComparison.Ordinal) == allowableChannelsStr.LastIndexOf("1", StringComparison.Ordinal);

                    strBuilder.Append(string.Format(";{0};{1};{2}", EcAttributes.AllowableChannels, allowableChannelsStr, 1));
                    if (needToSetFreq)
                    {
                        // With no allowed channel in the string, CalculateFreq returns the channel
                        // manager's current frequency.
                        strBuilder.Append(string.Format(";{0};{1};{2}", EcAttributes.ChannelFrequency, CalculateFreq(selectedBand.ChannelManager, allowableChannelsStr), 2));
                        command = SET_TO_HBS_AND_HSUS;
                    }
                    else
                    {
                        command = SET_TO_HSU_ONLY;
                    }                     
                }
            }
            else if (selectedBand.SwitchOperation == (BLConsts.eComboSwitchOperations)SET_TO_HBS_AND_HSUS)
            {
                strBuilder.Append(string.Format("{0};1;1", EcAttributes.OpMode));                
                command = SET_TO_HBS_ONLY;
            }

            // The prefix is inserted last because the command code is only known after the
            // branches; FreqId 4 with command 2 gives "4;2;" followed by the triples.
            return strBuilder.Insert(0, string.Format("{0};{1};", selectedBand.FreqId, command)).ToString();
        }

        /// <summary>
        /// Returns the frequency of the first '1' in the indicator string. If there is no '1', or
        /// reading past the string end throws and the exception is logged, the current frequency is
        /// returned.
        /// </summary>
        private double CalculateFreq(IChannelManager channelManager, string allowableChannelsStr)
        {
            try
            {
                // The steps are counted as in the loop that built the string, so each character
                // maps to its own frequency.
                double minFreq = channelManager.MinFrequency;
                double maxFreq = channelManager.MaxFrequency;
                double freqStep = channelManager.Resolution;
                int steps = (int)Math.Round((maxFreq - minFreq) / freqStep);
                char[] allowableChannels = allowableChannelsStr.ToCharArray();
                
                for (int channelNumberInStr = 0; channelNumberInStr <= steps; channelNumberInStr++)
                {
                    if (allowableChannels[channelNumberInStr].Equals('1'))
                    {
                        return minFreq + channelNumberInStr * freqStep;
                    }
                }  
            }
            catch (Exception ex)
            {
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }                       

            return channelManager.Frequency;
        }

        protected override void PostChangeBandOperations(IBts bts, IBand selectedBand)
        {
            // This service has no work to do after a band change.
            return;
        }        

        /// <summary>
        /// Base stations are keyed by name and other devices by MAC address. A local device uses
        /// ChangesCounter and a remote one uses MonitorChangesCounter. A base station is included
        /// even when it is not accessible. A duplicate key makes Add throw.
        /// </summary>
        protected override Dictionary<string, int> GetCounters(IEnumerable<IDevice> devices)
        {
            var counters = new Dictionary<string, int>();

            devices.ForEach(device =>
                                {
                                    if (device is IBts && device.Support.ManagedChangeBandSupported)
                                    {
                                        counters.Add(device.Name, device.GlobalData.ChangesCounter);
                                    }
                                    else if (device.Support.ManagedChangeBandSupported && device.IsAccessible)
                                    {
                                        counters.Add(device.Product.MacAddress, device.IsLocal ? device.GlobalData.ChangesCounter : device.GlobalData.MonitorChangesCounter);
                                    }
                                });
            return counters;
        }

        protected override bool? CheckCountersForFinish(Dictionary<string, int> former, Dictionary<string, int> current)
        {
            // Different counts mean the set of reporting devices changed, so the result is
            // undecided rather than finished or not.
            if (former.Count != current.Count)
            {
                return null;
            }

            bool finished = true;

            former.ForEach(formerCounter =>
                               {
                                   // Finishing requires every counter to strictly increase; former
                                   // {A:3,B:5} against current {A:4,B:5} stays false. A key absent
                                   // from current throws KeyNotFoundException.
                                   if (current[formerCounter.Key] <= formerCounter.Value)
                                   {
                                       finished = false;
                                   }
                               });

            return finished;
        }

        /// <summary>
        /// Uses the first base station in the list. The post-processing step intersects with CPE
        /// bands only on the base-class path, with a base station present and no error. With no
        /// base station at all, the base path runs with no intersection.
        /// </summary>
        public override void GetSectorBands(IList<IDevice> devices, Action<AsyncResponceEventArgs<IList<IBand>>> callback)
        {
            IBts bts = null;
            if (devices.OfType<IBts>().Any())
            {
                bts = devices.OfType<IBts>().First();
            }

            Action<AsyncResponceEventArgs<IList<IBand>>> actionAfterGetBands = delegate(AsyncResponceEventArgs<IList<IBand>> bandsResponse)
            {
                if (bandsResponse.Error == null && bts != null && !bts.Support.CompressedChangeBandSupported)
                {
                    CreateExtendedBandsInfo(bandsResponse.Responce, devices);
                }

                callback.Invoke(bandsResponse);
            };

            if (bts != null && bts.Support.CompressedChangeBandSupported)
            {
                NewProcessChangeBand(devices, bts, actionAfterGetBands);
            } 
            else 
            {
                base.GetSectorBands(devices, actionAfterGetBands);
            }
        }

        /// <summary>
        /// Fetches all band states in one base-station request. On failure the callback gets an
        /// empty list carrying the error. On success progress goes to 2, and then either a
        /// background worker merges the legacy CPE bands or progress goes straight to 100.
        /// </summary>
        private void NewProcessChangeBand(IList<IDevice> devices, IBts bts, Action<AsyncResponceEventArgs<IList<IBand>>> callback)
        {
            bts.GetDataRequest(BLConsts.eMPBLInterrupts.eGetChangeCurrentBandsStatePrePostDsSpectrum, delegate(AsyncResponceEventArgs<IUIResponse> btsBands)
            {
                if (btsBands.Error!=null)
                {
                    var result = new AsyncResponceEventArgs<IList<IBand>>(btsBands.Error.Description, btsBands.Error.Exception)
                    {
                        Responce = new List<IBand>()
                    };

                    callback.Invoke(result);
                    return;
                }
                else
                {
                    // The as cast leaves Bands null if the response object is not a List<IBand>.
                    bts.Bands = btsBands.Responce.DataObject as List<IBand>;
                    // Progress events are raised through the UI dispatcher, because this response
                    // handler may not run on the UI thread.
                    Dispatch.BeginOnUiThread(() => OnProgressValueChanged(2.0));

                    List<ICpe> oldCpes = devices.OfType<ICpe>().Where(cpe => cpe.IsAccessible && !cpe.Support.CompressedChangeBandSupported).ToList();
                    if (oldCpes.Count > 0)
                    {
                        var gettingBandsForNoCompressionDeviceWorker = new BackgroundWorker();
                        gettingBandsForNoCompressionDeviceWorker.DoWork += delegate(object o, DoWorkEventArgs e)
                                                                               {
                                                                                   GetIntesectedBands(oldCpes, new AsyncResponceEventArgs<IList<IBand>>(bts.Bands), callback);
                                                                               };
                        // From here the callback is passed to GetIntesectedBands, so the final
                        // invoke below is skipped on this path.
                        gettingBandsForNoCompressionDeviceWorker.RunWorkerAsync();
                        return;
                    }
                    else
                    {
                        Dispatch.BeginOnUiThread(() => OnProgressValueChanged(100.0));
                    }
                }
                callback.Invoke(new AsyncResponceEventArgs<IList<IBand>>(bts.Bands));
            }, 0);
        }

        /// <summary>
        /// Reports false when the list has no base station or the request fails, and true
        /// otherwise. The band is refreshed by its Index and then narrowed against legacy CPEs.
        /// </summary>
        public override void UpdateBandConfiguration(IList<IDevice> devices, IBand band, Action<bool> callback)
        {
            IBts bts = null;
            if (devices.OfType<IBts>().Any())
            {
                bts = devices.OfType<IBts>().First();
            }

            // Reports false if the device list holds no base station.
            if (bts == null)
            {
                callback.Invoke(false);
                return;
            }

            bts.GetDataRequest(BLConsts.eMPBLInterrupts.eGetChangeSpecificBands, delegate(AsyncResponceEventArgs<IUIResponse> bandResponse)
            {
                if (bandResponse.Error != null)
                {
                    callback.Invoke(false);
                }
                else
                {
                    // This list does not filter by IsAccessible, but CreateExtendedBandsInfo
                    // itself keeps only accessible ICpeRemote devices.
                    List<ICpe> oldCpes = devices.OfType<ICpe>().Where(cpe => !cpe.Support.CompressedChangeBandSupported).ToList();
                    if (oldCpes.Count > 0)
                    {
                        IList<IBand> updatedBand = new List<IBand> {band};
                        CreateExtendedBandsInfo(
                            updatedBand, oldCpes);
                    }
                    callback.Invoke(true);
                }
            }, band.Index);
        }

        /// <summary>
        /// One response object wrapping a ChangeBandDataHolder is passed into
        /// StartChangeSectorBand, and the same instance goes to the caller when the base operation
        /// signals completion.
        /// </summary>
        public void ChangeSectorBand(IList<IDevice> devices, IBand selectedBand, Action<AsyncResponceEventArgs<IChangeBandResponse>> callback)
        {
            var changeBandResponse = new AsyncResponceEventArgs<IChangeBandResponse>(new ChangeBandDataHolder());
            
            StartChangeSectorBand(devices, selectedBand, changeBandResponse, () => callback.Invoke(changeBandResponse));
        }
    }
}
