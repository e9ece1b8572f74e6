/*
 * Decides whether a backup descriptor, loaded as a name-to-value dictionary, may be restored onto
 * a device, and also writes such descriptors. Init must be called first with the parsed
 * properties. ValidateRestoreBasic then checks the file type, extended image mode, ownership by
 * MAC or project type, backup version and release. ValidateRestore compares product id, hardware
 * revision and each optional capability stored in the file against an IRestoreParameters. Each
 * optional check runs only when its key exists in the dictionary, and subclasses supply only
 * BackupVersion.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// The keys looked up here are the property names that ConstructXml writes, so renaming one
    /// side breaks the other.
    /// </summary>
    public abstract class RestoreValidationService : IRestoreValidationService
    {
        protected RestoreValidationService()
        {
        }

        /// <summary>
        /// Highest backup_version this service accepts: 1 for the 2K subclass and 4 for the 5K
        /// subclass.
        /// </summary>
        public abstract int BackupVersion { get; }

        /// <summary>
        /// The parsed descriptor, shared by every check and null until Init is called. Required
        /// keys are read with the indexer, which throws KeyNotFoundException when a key is absent.
        /// </summary>
        private Dictionary<string, string> _backupParams;

        /// <summary>
        /// Stores the reference without copying it. ValidateRestoreBasic reports a null dictionary
        /// as a corrupted file, but ValidateRestore assumes Init supplied a non-null one.
        /// </summary>
        public void Init(Dictionary<string, string> backupParams)
        {
            _backupParams = backupParams;
        }

        /// <summary>
        /// Returns false with a user message at the first check that fails. A foreign file, meaning
        /// one whose MAC differs, must pass the project, backup-version and product/hardware-key
        /// checks and then sets continueValidate. On success, msg holds the release warning chosen
        /// by CheckSwRelease.
        /// </summary>
        public bool ValidateRestoreBasic(string mac, string release, GlobalConsts.eProjectType projectType, out string msg, out bool continueValidate, bool isFullRestore, GlobalConsts.ExtendedImageSupportModes extendedImageMode)
        {
            msg = string.Empty;
            continueValidate = false;
            if (_backupParams == null)
            {
                msg = GlobalResource.frmCnfgMilRTMsg_RestoreFileCorrupted;
                return false;
            }

            // ConstructXml writes swu_type "bad" when its result flag is false, so such files are
            // refused here as corrupted.
            if (!_backupParams["swu_type"].Equals("backup"))
            {
                msg = GlobalResource.frmCnfgMilRTMsg_RestoreFileCorrupted;
                return false;
            }

            // Validate extended image mode
            if (IsExtendedImagemodeValidationRequired && isFullRestore && !ValidateExtendedImageMode(extendedImageMode, _backupParams["ExtenedImageMode"]))
            {
                // Reached only for a full restore of a file whose stored mode the device's mode
                // rejects; partial restores skip this check.
                msg = GlobalResource.frmCnfgMilRTMsg_IncompatibleExtImageMode;
                return false;
            }

            // A matching MAC means the file came from this device, so only the partial-restore
            // project check below applies to it.
            if (!_backupParams["mac_address"].Equals(mac))
            {
                 if (!ProjectTypesCompatible(_backupParams["project_type"], projectType.ToString()))
                {
                    msg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong;
                    return false;
                }

                // Refuses a file whose backup_version is newer than this service's BackupVersion.
                if (!CheckBackupVersion())
                {
                    msg = GlobalResource.genMsg_InvalidBackupVersion;
                    return false;
                }

                // Without product_id and hw_version a foreign file cannot be matched by
                // ValidateRestore, so it is refused.
                if (!IsValidationEnabled)
                {
                    msg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong;
                    return false;
                }

                // Set only on this foreign-file path; a same-device file leaves it false.
                continueValidate = true;
            }
            // If it is partial restore then we will not allow restore files to different project types
            else   if (!ProjectTypesCompatible(_backupParams["project_type"], projectType.ToString()) && !isFullRestore)
            {
                // A same-device file with a different project type is allowed for a full restore
                // but refused for a partial one.
                msg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong;
                return false;
            }

            // Runs on both paths. It fails only when the stored release does not parse, and on
            // success its warning text becomes msg.
            if (!CheckSwRelease(release, out msg))
            {
                msg = GlobalResource.frmCnfgMilRTMsg_RestoreFileCorrupted;
                return false;
            }

            return true;
        } 

        /// <summary>
        /// A residential mismatch sets shouldExit, and a product or hardware mismatch returns false
        /// at once. The optional capability checks all run, and each failure appends its message,
        /// so one call can report several mismatches. ValidateHwRevision may rewrite
        /// restoreParams.HwVersion.
        /// </summary>
        public bool ValidateRestore(IRestoreParameters restoreParams, bool isfull, out  string msg, out bool shouldExit)
        {
            msg = string.Empty;
            // Starts true and is combined with each optional result. The bands check assigns
            // rather than combines, which is harmless because it runs first.
            bool isValid = true;
            shouldExit = false;

            // new file created with HBS PRO cannot be restore in HBS-R
            if (!string.IsNullOrEmpty(restoreParams.IsResidentialHbs) && restoreParams.IsResidentialHbs.Equals("true"))
            {
                // The device reports residential "true": a backup lacking the key is refused.
                if (!_backupParams.ContainsKey("IsResidentialHbs"))
                {
                    msg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong + "\n\r";
                    shouldExit = true;
                    ErrorLogger.addToLog("ValidateRestore ERROR: old backup and device HBS-R", string.Empty);
                    return false;
                }

                // A stored residential value that differs from the device's value is refused as
                // well.
                if (!_backupParams["IsResidentialHbs"].Equals(restoreParams.IsResidentialHbs))
                {
                    msg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong + "\n\r";
                    shouldExit = true;
                    ErrorLogger.addToLog("ValidateRestore ERROR: new backup with HBS PRO and device HBS-R", string.Empty);
                    return false;
                }
            }

            // Some of the required parameters are not present in backup files created by older software versions
            if (!_backupParams["product_id"].Equals(restoreParams.ProductId) || !ValidateHwRevision(restoreParams))
            {
                // Both product_id and hw_version are read with the indexer in the condition above.
                msg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong + "\n\r";
                ErrorLogger.addToLog("ValidateRestore ERROR: Product Id mismatch or invalid HW revision", string.Empty);
                return false;
            }

            if (IsBandsValidationRequired)
            {
                string bandsValidationMessage;
                // Returns false with an empty message when the device lists no bands, so isValid
                // can drop while msg stays unchanged.
                isValid = ValidateBands(restoreParams, isfull, out bandsValidationMessage);
                if ( (!isValid) && (!string.IsNullOrEmpty(bandsValidationMessage)) )
                {
                    msg += bandsValidationMessage + "\n\r";
                }
            }

            if (IsCapacityValidationRequired)
            {
                string capacityValidationMessage;
                // The message test uses the combined isValid, but passing checks leave their
                // message empty, so only failures add text, without a separator.
                isValid &= ValidateCapacity(restoreParams, out capacityValidationMessage);
                if ((!isValid) && (!string.IsNullOrEmpty(capacityValidationMessage)))
                {
                    msg += capacityValidationMessage;
                }
            }
            if (IsAes256EncryptionValidationRequired)
            {
                string aes256encryptionMessage;
                isValid &= ValidateAes256Encryption(restoreParams, out aes256encryptionMessage);
                if ((!isValid) && (!string.IsNullOrEmpty(aes256encryptionMessage)))
                {
                    msg += aes256encryptionMessage;
                }
            }
            if (Is1588TcValidationRequired)
            {
                string tcMessage;
                isValid &= Validate1588Tc(restoreParams, out tcMessage);
                if ((!isValid) && (!string.IsNullOrEmpty(tcMessage)))
                {
                    msg += tcMessage;
                }
            }
            if (IsSynceValidationRequired)
            {
                string synceMessage;
                isValid &= ValidateSyncE(restoreParams, out synceMessage);
                if ((!isValid) && (!string.IsNullOrEmpty(synceMessage)))
                {
                    msg += synceMessage;
                }
            }
            
            return isValid;
        }

    #region Properties
        /// <summary>
        /// True only when the keys that ValidateRestore reads for its product and hardware match
        /// are both stored.
        /// </summary>
        private bool IsValidationEnabled 
        {
            get 
            { 
                return (_backupParams.ContainsKey("product_id") && _backupParams.ContainsKey("hw_version"));
            }
        }   
        /// <summary>
        /// ValidateBands reads both keys, so the bands check is skipped unless the file stores the
        /// current band and the band list.
        /// </summary>
        private bool IsBandsValidationRequired
        {
           get { return (_backupParams.ContainsKey("current_band") && _backupParams.ContainsKey("band_ids"));}
        } 
        /// <summary>
        /// This and the following presence tests mirror ConstructXml, which writes each capability
        /// key only when its value is non-empty.
        /// </summary>
        private bool IsCapacityValidationRequired
        {
            get { return (_backupParams.ContainsKey("capacity"));}
        }
        private bool IsAes256EncryptionValidationRequired
        {
            get { return (_backupParams.ContainsKey("aes_256_encryption"));}
        }
        private bool Is1588TcValidationRequired
        {
            get { return (_backupParams.ContainsKey("1588TcService"));}
        }
        private bool IsSynceValidationRequired
        {
            get { return (_backupParams.ContainsKey("SyncEService"));}
        }
        /// <summary>
        /// The key text must stay identical to the one ConstructXml writes.
        /// </summary>
        private bool IsExtendedImagemodeValidationRequired
        {
            get { return (_backupParams.ContainsKey("ExtenedImageMode")); }
        }

    #endregion  
  
        /// <summary>
        /// Lowercases both types before comparing. For example, stored "HBSULC" and device "eBTS"
        /// match, and ecpe and hsuulc pair up the same way. For md_monitor the device type is
        /// checked against the type derived from device_object_id instead.
        /// </summary>
        private bool ProjectTypesCompatible(string protectType1, string projectType2)
        {
            string _projType1 = protectType1.ToLower();
            string _projType2 = projectType2.ToLower();

            switch (_projType1)
            {
                /* In some releases the ELC eBTS software release contained the HBSULC_ name as prefix for release
                 * this was fixed at 12.1-503 release and we need be able to restore both releases 
                     */
                case "ebts":
                case "hbsulc":
                    return ( (_projType2 == "ebts") || (_projType2 == "hbsulc"));

                case "ecpe":
                case "hsuulc":
                    return ( (_projType2 == "ecpe")|| (_projType2 == "hsuulc"));

                    // if project type is mi then we need additional check 
                case "md_monitor":
                    {
                        // Passes the device string before lowering, so this comparison is
                        // case-sensitive against the enum's name.
                        return ( CheckProjectByObjectId(projectType2));
                    }
                default:
                    return (_projType2 == _projType1);
            }
        }

        /// <summary>
        /// Reads device_object_id with the indexer; ConstructXml writes that key only when the
        /// value is non-empty.
        /// </summary>
        private bool CheckProjectByObjectId(string deviceProjectType)
        {

            // In case of restore with md_project we need check real project type by object_id
            GlobalConsts.eProjectType _projType = GlobalMethods.GetMyProjectType(_backupParams["device_object_id"]);

            return deviceProjectType.Equals(_projType.ToString());
        }

        /// <summary>
        /// Exact string comparison with the stored release, unlike the numeric parsing in
        /// CheckSwRelease.
        /// </summary>
        public bool IsSameSwRelease(string release)
        {
            return _backupParams["release"].Equals(release);
        }

        /// <summary>
        /// Example with the 5K service (BackupVersion 4): a stored "3" or "4" passes, while "5" or
        /// non-numeric text fails.
        /// </summary>
        private bool CheckBackupVersion()
        {
            if (!_backupParams.ContainsKey("backup_version"))
            {
                //Will only happen with 2k backups created with releases not supporting backup version
                return true;
            }

            int backupVersion;

            if ( (int.TryParse(_backupParams["backup_version"], out backupVersion)) && (BackupVersion >=  backupVersion) )
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Turns each release into the part before its first underscore with dots removed, parsed
        /// as an integer; for example "1.2.3_45" becomes 123. The result is still true when the
        /// device number is greater: msg then carries the older-release warning, and otherwise the
        /// same-release warning.
        /// </summary>
        public bool CheckSwRelease(string release, out string msg)
        {
            msg = string.Empty;

            int backupRelease = 0;

            // The only false return: the stored release does not reduce to an integer.
            if (!int.TryParse(_backupParams["release"].Split('_')[0].Replace(".", ""), out backupRelease))
            {
                return false;
            }

            release = release.Split('_')[0].Replace(".", "");

            // int.Parse throws on non-numeric device text instead of returning false.
            int deviceRelease = int.Parse(release);

            msg = deviceRelease > backupRelease ? GlobalResource.PtMp_RestoreToOlderRelease_Warning : GlobalResource.PtMp_RestoreToSameRelease_Warning;
           
            return true;
        }

        /// <summary>
        /// A device with no band list fails with an empty message. For a full restore, every stored
        /// band id must be in the device list; for a partial restore, only current_band must be.
        /// All comparisons are exact strings.
        /// </summary>
        private bool ValidateBands(IRestoreParameters restoreParams, bool checkAllBands, out string bandsMsg)
        {
            bandsMsg = string.Empty;

            if( (restoreParams.DeviceBandIds == null) || ( restoreParams.DeviceBandIds.Count == 0) ) // device does not  suport band ids
            {
                return false;
            }

            if (checkAllBands)
            {
			    // Example: a stored "3,5," gives [3,5] because the trailing empty entry is
			    // dropped; a device list of [3,4] then fails on 5.
			    var aList = _backupParams["band_ids"].Split(new []{ ',' }, StringSplitOptions.RemoveEmptyEntries);

			    if (aList.Any(bandId => !restoreParams.DeviceBandIds.Contains(bandId)))
			    {
                    bandsMsg = GlobalResource.RestoreConfigurationErrorBandIds;
                    return false;
			    }
            }
            else if (!restoreParams.DeviceBandIds.Any(bandId => bandId.Equals(_backupParams["current_band"])))
            {
                // Partial restore: the stored current_band is missing from the device's list.
                bandsMsg = GlobalResource.RestoreConfigurationErrorBandIds;
                return false;
            }

            return true;
            
        }

        /// <summary>
        /// A device with no capacity value fails with the not-belonging message; otherwise the
        /// stored and device values must be equal strings.
        /// </summary>
        private bool ValidateCapacity(IRestoreParameters restoreParams, out string capacityMsg)
        {
            capacityMsg = string.Empty;

            // Update device type is capable 
            if (string.IsNullOrEmpty(restoreParams.AggregateCapacity))
            {
                capacityMsg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong;
                return false;
            }
            if (!_backupParams["capacity"].Equals(restoreParams.AggregateCapacity))
            {
                capacityMsg = "Capacity parameter should match device aggregate capacity.";
                return false;
            }
            return true;
        }

        /// <summary>
        /// Normalizes both sides to a dotted form before comparing, and writes the device value
        /// back into restoreParams.HwVersion. If exactly one side lacks a dot, ".1" is appended to
        /// it, so a stored "2" matches a device "2.1" but never a device "2.2".
        /// </summary>
        private bool ValidateHwRevision(IRestoreParameters restoreParams)
        {
            string backupHwVer = _backupParams["hw_version"];
            int hwVer;
            
            // WSP device criteria
            // If device HW revision is 1 then it is normal x.x
            // Else it is x.x.y, y= 1 or 2

            if (int.TryParse(restoreParams.HwVersion, out hwVer))
            {
                // A purely numeric device version takes RadioRevision as its suffix: "2" with
                // radio "1" becomes "2.1".
                restoreParams.HwVersion = !string.IsNullOrEmpty(restoreParams.RadioRevision) ? restoreParams.HwVersion + "." + restoreParams.RadioRevision : restoreParams.HwVersion;
            }
            else
            {
                restoreParams.HwVersion = restoreParams.HwVersion;
            }
            // Both dotted, or both plain: compared unchanged.
            if (backupHwVer.Contains(".") && restoreParams.HwVersion.Contains("."))
            {
                return backupHwVer.Equals(restoreParams.HwVersion);
            }
            if (!backupHwVer.Contains(".") && !restoreParams.HwVersion.Contains("."))
            {
                return backupHwVer.Equals(restoreParams.HwVersion);
            }
            else
            {
                // Mixed forms: the plain side is treated as revision 1.
                if (!backupHwVer.Contains(".")) // if backup has no second HW ver
                {
                    backupHwVer = backupHwVer + ".1";
                }
                if (!restoreParams.HwVersion.Contains("."))
                {
                    restoreParams.HwVersion = restoreParams.HwVersion + ".1";
                }

                return backupHwVer.Equals(restoreParams.HwVersion);
            }
        }

        /// <summary>
        /// Same pattern as the capacity check: an empty device value fails, otherwise the values
        /// must be equal strings.
        /// </summary>
        private bool ValidateAes256Encryption(IRestoreParameters restoreParams, out string aes256ecnryptionMsg)
        {
            aes256ecnryptionMsg = string.Empty;

            // Update device type is capable 
            if (string.IsNullOrEmpty(restoreParams.Aes256Encryption))
            {
                aes256ecnryptionMsg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong;
                return false;
            }
            if (!_backupParams["aes_256_encryption"].Equals(restoreParams.Aes256Encryption))
            {
                aes256ecnryptionMsg = "AES-256 Encryption parameter should match device AES-256 Encryption.";
                return false;
            }
            return true;
        }

        /// <summary>
        /// An empty device TcSupported fails; otherwise it must equal the stored 1588TcService
        /// value.
        /// </summary>
        private bool Validate1588Tc(IRestoreParameters restoreParams, out string tcMsg)
        {
            tcMsg = string.Empty;

            // Update device type is capable 
            if (string.IsNullOrEmpty(restoreParams.TcSupported))
            {
                tcMsg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong;
                return false;
            }
            if (!_backupParams["1588TcService"].Equals(restoreParams.TcSupported))
            {
                tcMsg = "1588 TC service parameter should match device 1588 TC service.";
                return false;
            }
            return true;
        }

        /// <summary>
        /// An empty device SyncESupported fails; otherwise it must equal the stored SyncEService
        /// value.
        /// </summary>
        private bool ValidateSyncE(IRestoreParameters restoreParams, out string synceMsg)
        {
            synceMsg = string.Empty;

            // Update device type is capable 
            if (string.IsNullOrEmpty(restoreParams.SyncESupported))
            {
                synceMsg = GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong;
                return false;
            }
            if (!_backupParams["SyncEService"].Equals(restoreParams.SyncESupported))
            {
                synceMsg = "SyncE service parameter should match device SyncE service.";
                return false;
            }
            return true;
        }

        /// <summary>
        /// A non-numeric stored mode fails. Devices in HighPri or Both mode accept any stored mode,
        /// Standard and Maximum devices refuse only a file stored as HighPri, and any other device
        /// mode accepts.
        /// </summary>
        private bool ValidateExtendedImageMode(GlobalConsts.ExtendedImageSupportModes deviceExtendedImageMode, string backupParamValue)
        {
            int backupExtendedImageMode;
            if (!int.TryParse(backupParamValue, out backupExtendedImageMode))
                return false;

            switch (deviceExtendedImageMode)
            {
                case GlobalConsts.ExtendedImageSupportModes.HighPri:
                case GlobalConsts.ExtendedImageSupportModes.Both:
                    return true;     // Allow restore from any mode in HighPri/Both modes
                case GlobalConsts.ExtendedImageSupportModes.Standard:
                case GlobalConsts.ExtendedImageSupportModes.Maximum:
                    return backupExtendedImageMode != (int)GlobalConsts.ExtendedImageSupportModes.HighPri;     // not allowing restore from HighPri mode in Standard/Maximum modes
                default:
                    return true;
            }
        }

        /// <summary>
        /// Writes a UTF-8 document whose properties root holds one property element per value, with
        /// newline text between elements. release, swu_type, description, project_type, mac_address
        /// and ExtenedImageMode are always written; every other key is written only when its value
        /// is non-empty. Errors are logged rather than thrown.
        /// </summary>
        public static void ConstructXml(IBackUpParameters backUpParameters, string xmlPath, bool result)
        {
            XmlTextWriter w = null;
            try
            {
                // This constructor creates or overwrites the file at xmlPath.
                w = new XmlTextWriter(xmlPath, Encoding.UTF8);

                w.WriteStartDocument();
                w.WriteStartElement("properties");
                w.WriteString(Environment.NewLine);

                w.WriteStartElement("property");
                w.WriteStartAttribute("name");
                w.WriteString("release");
                w.WriteEndAttribute();
                w.WriteString(backUpParameters.ReleaseName);
                w.WriteEndElement();
                w.WriteString(Environment.NewLine);

                w.WriteStartElement("property");
                w.WriteStartAttribute("name");
                w.WriteString("swu_type");
                w.WriteEndAttribute();
                // Marks the file "bad" when result is false, so ValidateRestoreBasic later refuses
                // it.
                w.WriteString(result ? "backup" : "bad");
                w.WriteEndElement();
                w.WriteString(Environment.NewLine);

                w.WriteStartElement("property");
                w.WriteStartAttribute("name");
                w.WriteString("description");
                w.WriteEndAttribute();
                w.WriteString("Backup");
                w.WriteEndElement();
                w.WriteString(Environment.NewLine);

                w.WriteStartElement("property");
                w.WriteStartAttribute("name");
                w.WriteString("project_type");
                w.WriteEndAttribute();
                w.WriteString(backUpParameters.ProjectType.ToString());
                w.WriteEndElement();
                w.WriteString(Environment.NewLine);

                w.WriteStartElement("property");
                w.WriteStartAttribute("name");
                w.WriteString("mac_address");
                w.WriteEndAttribute();
                w.WriteString(backUpParameters.MacAddress);
                w.WriteEndElement();
                w.WriteString(Environment.NewLine);


                // Omitting product_id makes IsValidationEnabled false, so foreign-MAC restores of
                // this file are refused.
                if (!string.IsNullOrEmpty(backUpParameters.ProductId))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("product_id");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.ProductId);
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }

                if (!string.IsNullOrEmpty(backUpParameters.HwVersion))
                {
                    int hwVer;

                    // The same normalization as ValidateHwRevision: "2" with radio "1" is stored
                    // as "2.1". The caller's object is changed too.
                    if (int.TryParse(backUpParameters.HwVersion, out hwVer))
                    {
                        backUpParameters.HwVersion = !string.IsNullOrEmpty(backUpParameters.RadioRevision) ? backUpParameters.HwVersion + "." + backUpParameters.RadioRevision : backUpParameters.HwVersion;
                    }
                    else
                    {
                        backUpParameters.HwVersion = backUpParameters.HwVersion;
                    }


                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("hw_version");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.HwVersion);
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }

                if (!string.IsNullOrEmpty(backUpParameters.CurrentBandId))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("current_band");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.CurrentBandId);
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }
                if (!string.IsNullOrEmpty(backUpParameters.DeviceBandIds))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("band_ids");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.DeviceBandIds.ToString());
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }

                if (!string.IsNullOrEmpty(backUpParameters.DeviceObjectId))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("device_object_id");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.DeviceObjectId.ToString());
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }

                if (!string.IsNullOrEmpty(backUpParameters.BackupVersion))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("backup_version");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.BackupVersion);
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }

                if (!string.IsNullOrEmpty(backUpParameters.AggregateCapacity))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("capacity");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.AggregateCapacity);
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }
                if (!string.IsNullOrEmpty(backUpParameters.Aes256Encryption))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("aes_256_encryption");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.Aes256Encryption);
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }
                if (!string.IsNullOrEmpty(backUpParameters.TcSupported))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("1588TcService");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.TcSupported);
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }
                if (!string.IsNullOrEmpty(backUpParameters.SyncESupported))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("SyncEService");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.SyncESupported);
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }
                if (!string.IsNullOrEmpty(backUpParameters.IsResidentialHbs))
                {
                    w.WriteStartElement("property");
                    w.WriteStartAttribute("name");
                    w.WriteString("IsResidentialHbs");
                    w.WriteEndAttribute();
                    w.WriteString(backUpParameters.IsResidentialHbs);
                    w.WriteEndElement();
                    w.WriteString(Environment.NewLine);
                }

                // Extended image support mode defaults to 1 (Standard) when not supported
                string extendedImageMode = backUpParameters.ExtendedImageMode != GlobalConsts.ExtendedImageSupportModes.NotSupported
                    ? ((int) backUpParameters.ExtendedImageMode).ToString()
                    : ((int) GlobalConsts.ExtendedImageSupportModes.Standard).ToString();
                // Always written, so files from this method always take the extended image check
                // on a full restore.
                w.WriteStartElement("property");
                w.WriteStartAttribute("name");
                w.WriteString("ExtenedImageMode");
                w.WriteEndAttribute();
                w.WriteString(extendedImageMode);
                w.WriteEndElement();
                w.WriteString(Environment.NewLine);

                // Closes the properties root. On error, WriteEndDocument in the finally block
                // closes whatever is still open.
                w.WriteEndElement();

            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            finally
            {
                // The writer is null only when the file could not be opened; otherwise the
                // document is ended and the file closed even after a logged error.
                if (w != null)
                {
                    w.WriteEndDocument();
                    w.Close();

                }
            }
        }
    }

    /// <summary>
    /// Accepts descriptors up to backup_version 1; files written without that key are also
    /// accepted.
    /// </summary>
    public class RestoreValidationService2K : RestoreValidationService
    {
        /// <summary>
        /// Major backup software version
        /// </summary>
        public static readonly int BACKUP_VERSION = 1;
        public override int BackupVersion
        {
            get { return BACKUP_VERSION; }
        }
    }

    /// <summary>
    /// Accepts descriptors whose backup_version is at most 4.
    /// </summary>
    public class RestoreValidationService5K : RestoreValidationService
    {
        /// <summary>
        /// Major backup software version
        /// </summary>
       public static readonly int BACKUP_VERSION = 4;
       public override int BackupVersion
        {
            get { return BACKUP_VERSION; }
        }
    }
}
