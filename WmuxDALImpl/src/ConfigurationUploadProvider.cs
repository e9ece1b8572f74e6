/*
 * Backs up a device's configuration into a serializable set of features and restores it later,
 * reporting progress and messages while restoring. Backup chains asynchronous device requests,
 * first BTS information and then GEO information, before handing off to the derived GetBands.
 * CollectDeviceData and BackupFeatures then fill each feature from the device and record the types
 * the serializer must know. Restore may change the band and reset the device, re-reads device
 * information, and then applies the selected features one after another, each callback starting
 * the next step. The feature catalogue in _features, built by the derived CreateFeatures, is
 * shared by deserialization, version checks and progress arithmetic.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Text;
using System.Timers;
using System.Windows.Threading;
using System.Xml;
using System.Xml.Serialization;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using Execute = Caliburn.Micro.Execute;
using ElapsedEventArgs = System.Timers.ElapsedEventArgs;
using ElapsedEventHandler = System.Timers.ElapsedEventHandler;
using LogoFX.Async;

namespace WmuxDALImpl
{
    public abstract class ConfigurationUploadProvider : IConfigurationUploadProvider, IProgressReporter
    {
        /// <summary>
        /// Carries restore progress as a percentage, from 10 up to 100. Backup does not raise it.
        /// </summary>
        public event Action<double> ProgressValueChanged;
        /// <summary>
        /// Feature catalogue for this device type, filled by CreateFeatures. Backup puts these same
        /// instances into the configuration, and restore uses the catalogue for version checks and
        /// as the denominator of progress.
        /// </summary>
        protected List<IFeature> _features;

        /// <summary>
        /// Base for restore progress. It is set to 10 when Restore starts and to 20 once GEO
        /// information has been read, and per-feature progress is added on top of it.
        /// </summary>
        private double _restoreProgressValue;

        /// <summary>
        /// InitMessages runs first so that Messages exists when CreateFeatures runs. CreateFeatures
        /// is called before any derived constructor body, so it cannot rely on fields that the
        /// derived constructor sets.
        /// </summary>
        protected ConfigurationUploadProvider()
        {
            InitMessages();
            CreateFeatures();
        }

        /// <summary>
        /// Messages added during restore go through Dispatch.OnUiThread rather than straight into
        /// the collection.
        /// </summary>
        public ObservableCollection<string> Messages { get; private set; }
        public List<IFeature> Features
        {
            get { return _features; }
        }

        /// <summary>
        /// Backup ends by calling this after BTS and GEO information were read, so completing the
        /// callback from here on is left to the implementation.
        /// </summary>
        protected abstract void GetBands(IDevice device, ResultCallback<IBackupConfiguration> callback);
        protected abstract void CreateFeatures();

        public string SerializeBackupFile(IBackupConfiguration backupConfiguration)
        {
            // Known types come from the configuration itself, which BackupFeatures fills. A
            // feature type missing from that list makes WriteObject throw, and the exception is
            // logged and rethrown.
            var serializer = new DataContractSerializer(typeof(BackupConfiguration), backupConfiguration.SerializationKnowTypes);
            var sw = new StringBuilder();
            using (var sw102 = new StringWriter(sw))
            using (var writer = new XmlTextWriter(sw102)
            {
                Formatting = Formatting.Indented
            })
            {
                // A serialization failure is logged and then rethrown, so no partial output is
                // returned.
                try
                {
                    serializer.WriteObject(writer, backupConfiguration);
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    throw;
                }
            }
            // Disposing the writers flushes the XML into the StringBuilder before its text is
            // taken.
            return sw.ToString();
        }

        public IBackupConfiguration DeserializeBackupFile(string backupConfigurationFileName)
        {
            // Unlike serialization, known types here come from this provider's catalogue: each
            // feature's own type plus its extra types. A file can therefore only be read if its
            // features are types this provider creates.
            var knownTypes = new List<Type>();
            _features.Apply(feature =>
                            {
                                knownTypes.Add(feature.GetType());
                                knownTypes.AddRange(feature.SerializationKnowTypes);
                            });
            var serializer = new DataContractSerializer(typeof(BackupConfiguration), knownTypes);
            using (var xmlReader = new XmlTextReader(backupConfigurationFileName))
            {
                return serializer.ReadObject(xmlReader) as BackupConfiguration;
            }
        }

        /// <summary>
        /// First step: request BTS information. Any error ends the chain with the error's
        /// description and exception; otherwise GEO information is requested next.
        /// </summary>
        public void Backup(IDevice device, ResultCallback<IBackupConfiguration> callback)
        {
            device.GetDataRequest(BLConsts.eMPBLInterrupts.INTRP_Get_BTS_Information, (e =>
            {
                if (e.Error != null)
                {
                    callback.Invoke(new AsyncResponceEventArgs<IBackupConfiguration>(e.Error.Description, e.Error.Exception));
                    return;
                }

                GetGeoInformation(device, callback);
            })); 
        }

        /// <summary>
        /// Second step, with the same error handling; on success control passes to GetBands.
        /// </summary>
        private void GetGeoInformation(IDevice device, ResultCallback<IBackupConfiguration> callback)
        {
            device.GetDataRequest(BLConsts.eMPBLInterrupts.INTRP_Get_GEO_Information, e =>
            {
                if (e.Error != null)
                {
                    callback.Invoke(new AsyncResponceEventArgs<IBackupConfiguration>(e.Error.Description, e.Error.Exception));
                    return;
                }

                GetBands(device, callback);
            });
        }

        /// <summary>
        /// Builds a new configuration holding the catalogue's own feature instances and backs them
        /// up starting from the last one. The callback receives that configuration once every
        /// feature is done.
        /// </summary>
        protected void CollectDeviceData(IDevice device, ResultCallback<IBackupConfiguration> callback)
        {
            IBackupConfiguration result = new BackupConfiguration();
            result.Features.AddRange(_features);

            BackupFeatures(device, result, _features.Count, () => callback.Invoke(new AsyncResponceEventArgs<IBackupConfiguration>(result)));
        }

        /// <summary>
        /// Recursive, counting featuresCount down: with three features it handles index 2, then 1,
        /// then 0, and calls callback when the count reaches 0, so an empty list completes at once.
        /// HbsTerminals and mobility features wait for settings collected asynchronously from the
        /// data access layer and receive them in Backup. Every other feature gets null and
        /// continues synchronously. After each backup, the feature's type and its extra types are
        /// added to the known types so SerializeBackupFile can write them.
        /// </summary>
        protected void BackupFeatures(IDevice device, IBackupConfiguration backupConfiguration, int featuresCount, Action callback)
        {
            if (featuresCount == 0)
            {
                callback.Invoke();
                return;
            }

            var feature = backupConfiguration.Features[--featuresCount];
            if (feature is HbsTerminalsFeature)
            {
                IoC.Get<IDataAccess>().DataLayer
                    .CollectFixDevicesSettings(fs =>
                {
                    feature.Backup(device, fs);
                    backupConfiguration.SerializationKnowTypes.Add(feature.GetType());
                    backupConfiguration.SerializationKnowTypes.AddRange(feature.SerializationKnowTypes);
                    BackupFeatures(device, backupConfiguration, featuresCount, callback);
                });
                return;
            }

            if (feature is MobilityConfigurationFeature)
            {
                IoC.Get<IDataAccess>().Sector
                    .CollectMobilitySettings(fs =>
                    {
                        feature.Backup(device, fs);
                        backupConfiguration.SerializationKnowTypes.Add(feature.GetType());
                        backupConfiguration.SerializationKnowTypes.AddRange(feature.SerializationKnowTypes);
                        BackupFeatures(device, backupConfiguration, featuresCount, callback);
                    });
                return;
            }

            feature.Backup(device, null);
            backupConfiguration.SerializationKnowTypes.Add(feature.GetType());
            backupConfiguration.SerializationKnowTypes.AddRange(feature.SerializationKnowTypes);
            BackupFeatures(device, backupConfiguration, featuresCount, callback);   
        }

        public void Restore(IDevice device, IBackupConfiguration backupConfiguration, ResultCallback callback) 
        {
            _restoreProgressValue = 10;
            OnProgressValueChanged(_restoreProgressValue);

            var deviceBandFromBackup = backupConfiguration.DeviceBandId;
            // The device must implement IHaveAntenna, or this cast throws.
            var deviceCurrentBand = ((IHaveAntenna) device).CurrentBand;
            var dal = IoC.Get<IDataAccess>().DataLayer;
            // The band is changed only when it differs from the backup's band and the data layer
            // is a sector or PTP one. Otherwise restore goes straight to reading GEO information.
            if (!deviceCurrentBand.BandId.Equals(backupConfiguration.DeviceBandId) && (dal is ISector || dal is IPtpDataLayer))
            {
                Dispatch.OnUiThread(() => Messages.Add("Changing Band..."));

                //this is relevant only for sector & ptp.
                IBand deviceBand = new CBand()
                {
                    BandId = deviceBandFromBackup
                };

                var changeBandOperationService = new AdvancedChangeBandOperationService();
                changeBandOperationService.ChangeDeviceBand(device, deviceBand, result =>
                    {
                        if (result.Error == null)
                        {
                            // The follow-up restore is queued to run after the reset that the band
                            // change needs. When the band change fails, the error is shown and
                            // passed to the callback.
                            dal.AfterResetActions.Add(() => AfterResetCallback(device, backupConfiguration, callback));
                            dal.ResetDevice(new List<IDevice>() { device });
                            return;
                        }
                        Dispatch.OnUiThread(() => Messages.Add(result.Error.Description));
                        callback.Invoke(new AsyncResponceEventArgs(result.Error.Description));
                    },
                                                                true);
                return;
            }
            GetGeoInfoFromDevice(device, backupConfiguration, callback);
        }

        /// <summary>
        /// Skips the band check and the initial report of 10; progress jumps to 20 once GEO
        /// information is read.
        /// </summary>
        public void NewRestore(IDevice device, IBackupConfiguration backupConfiguration, ResultCallback callback)
        {
            GetGeoInfoFromDevice(device, backupConfiguration, callback);
        }

        /// <summary>
        /// Runs after the reset that Restore queued. It waits 2 seconds, then checks that the
        /// device answers a BTS information request before moving on to GEO information. A failure
        /// reports RestoreFailedCouldNotRetrieveData.
        /// </summary>
        private void AfterResetCallback(IDevice device, IBackupConfiguration backupConfiguration, ResultCallback callback)
        {
            var timer = new Timer(2000);
            // System.Timers.Timer repeats by default, so the handler stops and disposes it on the
            // first tick to make it fire once. The handler runs on a thread-pool thread.
            timer.Elapsed += (s, er) =>
            {
                timer.Stop();
                timer.Close();
                timer.Dispose();
                if (device == null)
                {
                    callback.Invoke(new AsyncResponceEventArgs(GlobalResource.RestoreFailedCouldNotRetrieveData));
                    return;
                }

                device.GetDataRequest(
                    BLConsts.eMPBLInterrupts.INTRP_Get_BTS_Information,
                    e =>
                    {
                        if (e.Error != null)
                        {
                            callback.Invoke(new AsyncResponceEventArgs(GlobalResource.RestoreFailedCouldNotRetrieveData));
                            return;
                        }
                        GetGeoInfoFromDevice(device, backupConfiguration, callback);
                    });

            };
            timer.Start();
        }

        /// <summary>
        /// An error here is reported as RestoreFailedCouldNotRetrieveData, not with the device's
        /// own error text.
        /// </summary>
        private void GetGeoInfoFromDevice(IDevice device, IBackupConfiguration backupConfiguration, ResultCallback callback)
        {
            device.GetDataRequest(
                BLConsts.eMPBLInterrupts.INTRP_Get_GEO_Information,
                e =>
                {
                    if (e.Error != null)
                    {
                        callback.Invoke(new AsyncResponceEventArgs(GlobalResource.RestoreFailedCouldNotRetrieveData));
                        return;
                    }

                    _restoreProgressValue = 20;
                    OnProgressValueChanged(_restoreProgressValue);

                    UploadConfiguartionToDevice(device, backupConfiguration, callback);
                });
        }

        private void UploadConfiguartionToDevice(IDevice device, IBackupConfiguration backupConfiguration, ResultCallback callback)
        {
            // Only selected features are restored, in their stored order. A fresh list is used
            // because ApplyFeaturesConfigurations removes items as it goes, which leaves the
            // configuration's list intact.
            var features = new List<IFeature>(backupConfiguration.Features.Count);
            features.AddRange(backupConfiguration.Features.Where(f => f.IsSelected));
            ApplyFeaturesConfigurations(device, features, () =>
            {
                // Reached once every feature has been tried, whatever the outcomes, which are
                // recorded only in Status and Messages. The attribute write and reset are issued
                // before success is reported.
                device.SetAttributeData(MibAttributes.BtsOpMode, 2, 0);

                device.SetDataRequest(BLConsts.eMPBLInterrupts.INTRP_Execute_Reset, null);

                callback.Invoke(new AsyncResponceEventArgs());
            });
        }

        /// <summary>
        /// Consumes features from the front one at a time, and each next call comes from the
        /// previous feature's restore callback, so features are restored strictly in sequence. A
        /// feature that fails its own Validate, or ValidateFeatureVersion against the agent
        /// version, is skipped with a message and reports no progress.
        /// </summary>
        private void ApplyFeaturesConfigurations(IDevice device, List<IFeature> features, Action callback)
        {
            if (features.Count == 0)
            {
                callback.Invoke();
                return;
            }

            var feature = features.First();
            features.RemoveAt(0);
            // device.Support must be the concrete Support type for this cast.
            int agentVersion = ((Support)device.Support).AgentVersion;
            if (!feature.Validate(device) || !ValidateFeatureVersion(feature, agentVersion))
            {
                Dispatch.OnUiThread(() => Messages.Add(string.Format("{0} will not be restored", feature.Name)));
                ApplyFeaturesConfigurations(device, features, callback);
                return;
            }

            feature.Status = "Restoring";
            feature.Restore(device, result =>
            {
                if (result.Error != null)
                {
                    feature.Status = "Error";
                    Dispatch.OnUiThread(() => Messages.Add(string.Format("Failed to restore {0}", feature.Name)));
                }
                else
                {
                    feature.Status = "OK";
                    Dispatch.OnUiThread(() => Messages.Add(string.Format("Succeed to restore {0}", feature.Name)));
                }

                // Measured against the catalogue count, not the selected count. With 10 catalogue
                // features and 4 selected, after the first restore 3 remain and the value is 20 +
                // 80 × 7 / 10 = 76; when all are done it reaches 100. The computed value is
                // reported but not stored.
                var newProgressValue = _restoreProgressValue + 80d * (_features.Count - features.Count) / _features.Count;//80% restore progress
                OnProgressValueChanged(newProgressValue);

                ApplyFeaturesConfigurations(device, features, callback);
            });
        }

        /// <summary>
        /// A backup feature passes only if the catalogue has a feature of the same type. For 5K
        /// features an equal backup and agent version passes; otherwise the check fails when the
        /// catalogue's VersionHistory holds a version above the lower and at or below the higher of
        /// the two. For example, agent 5 and backup 3 fail if the history contains 4 or 5, and pass
        /// with {2, 6} or a null history. A non-5K backup feature fails, a 2K backup feature needs
        /// the same version, and other features pass.
        /// </summary>
        public bool ValidateFeatureVersion(IFeature feature, int agentVersion)
        {
            //verify exists in this version
            if (!_features.Any(ftr => feature.GetType().IsEquivalentTo(ftr.GetType())))
            {
                return false;
            }

            var featureInVersion = _features.First(ftr => feature.GetType().IsEquivalentTo(ftr.GetType()));
            if (featureInVersion is IFeature5K)
            {
                var featureInVersion5K = featureInVersion as IFeature5K;
                var currentFeature5K = feature as IFeature5K;
                if (currentFeature5K == null)
                {
                    return false;
                }

                if (agentVersion == (int)currentFeature5K.Version)
                {
                    return true;
                }

                int featureVersion = (int)currentFeature5K.Version;
                int min = Math.Min(agentVersion, featureVersion);
                int max = Math.Max(agentVersion, featureVersion);

                if (featureInVersion5K.VersionHistory != null
                    && featureInVersion5K.VersionHistory.Any(a => (int)a > min && (int)a <= max))
                {
                    return false;
                }

                return true;
            }
            if (featureInVersion is IFeature2K)
            {
                var featureInVersion2K = featureInVersion as IFeature2K;
                var currentFeature2K = feature as IFeature2K;
                if (currentFeature2K != null && featureInVersion2K.Version != currentFeature2K.Version)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Replaces the collection rather than clearing it, so code that kept the earlier instance
        /// keeps seeing the earlier messages.
        /// </summary>
        public void InitMessages()
        {
            Messages = new ObservableCollection<string>();
        }

        //Make sure that a reset takes place.
        public void ResetDevice(IDevice device)
        {
            // Waits 1 second and asks the data layer to reset the device. If that reports an
            // error, it tries once more after 5 seconds, but the retry's outcome is not checked
            // and the caller is told nothing.
            var resetFinishTimer = new Timer(1000);
            resetFinishTimer.Elapsed += (s, e) =>
            {
                resetFinishTimer.Stop();
                resetFinishTimer.Close();
                resetFinishTimer.Dispose();
                var datalayer = IoC.Get<IDataAccess>().DataLayer;
                datalayer.ResetDevice(new List<IDevice>() { device },
                    e1 =>
                    {
                        if(e1.Error != null)    
                        {
                            var repeatResetTimer = new Timer(5000);
                            repeatResetTimer.Elapsed += (s1, ei) =>
                            {
                                repeatResetTimer.Stop();
                                repeatResetTimer.Close();
                                repeatResetTimer.Dispose();
                                datalayer.ResetDevice(new List<IDevice>() { device });
                            };
                            repeatResetTimer.Start();
                        }
                    });
            };
            resetFinishTimer.Start();
        }

        /// <summary>
        /// Raises ProgressValueChanged; with no subscribers it does nothing.
        /// </summary>
        private void OnProgressValueChanged(double value)
        {
            if (ProgressValueChanged != null)
            {
                ProgressValueChanged(value);
            }
        }
    }
}
