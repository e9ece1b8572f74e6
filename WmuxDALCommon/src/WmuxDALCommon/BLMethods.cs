/*
 * Stateless helpers for the device data layer. They build pipe-separated MIB attribute strings,
 * split variable lists into packets, parse capability and status strings, compare four-part
 * version numbers, and answer per-device questions about secure upgrade, FTP use, extended images
 * and UCBP support. Several methods take a LogoFX model and branch on which device interface it
 * implements, so one call serves both full devices and SNMP-based upgrade devices. The ones that
 * talk to a device go through DeviceBase: they store a value with SetAttributeData and then send
 * it with SetDataRequest, or read with GetDataRequest. Several helpers catch exceptions, log them
 * through ErrorLogger and return an empty or default value.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;

using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALCommon;
using WmuxDALCommon.Holders;
using ZalmeRio;

namespace WmuxDALCommon
{
    public static class BLMethods
    {
		/// <summary>
		/// Builds the read form of an attribute, so name "x" with index "1" gives "x|1". Any
		/// exception is logged and an empty string is returned.
		/// </summary>
		public static string GetAttribute(string p_attrName, string p_index)
		{
			try
			{
				return BuildAttribute(new CObjItem(p_attrName, p_index), false);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return String.Empty;
			}
		}

		/// <summary>
		/// Returns "id|index", adding "|value" only for a set operation with a non-null Value. For
		/// example, id "a", index "2" and value 7 give "a|2|7" for a set and "a|2" for a get. A
		/// null item, or an empty id or index, yields an empty string, which callers must treat as
		/// no attribute.
		/// </summary>
		public static string BuildAttribute(CObjItem p_objItem, bool p_isSetOperation)
		{
			try
			{
				string attribute = "";
				if (p_objItem != null && !String.IsNullOrEmpty(p_objItem.MibObjectId) && !String.IsNullOrEmpty(p_objItem.MibIndex))
				{
					attribute = p_objItem.MibObjectId + "|" + p_objItem.MibIndex;
					if (p_isSetOperation && p_objItem.Value != null)
					{
						attribute += "|" + p_objItem.Value.ToString();
					}
				}

				return attribute;
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return "";
			}
		}

		/// <summary>
		/// Maps the query's IsSingle flag to eSingle or eMulti. A null query throws inside the try,
		/// and the logged fallback is eSingle.
		/// </summary>
		public static GlobalConsts.eBusinessLogicTypes GetBLType(CBLQueryObj p_queryStage)
		{
			try
			{
				GlobalConsts.eBusinessLogicTypes type = GlobalConsts.eBusinessLogicTypes.eNone;
				if (p_queryStage.IsSingle)
				{
					type = GlobalConsts.eBusinessLogicTypes.eSingle;
				}
				else
				{
					type = GlobalConsts.eBusinessLogicTypes.eMulti;
				}

				return type;
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return GlobalConsts.eBusinessLogicTypes.eSingle;
			}
		}


		// Fragments the SNMP OIDs in chunks of size "p_maxNumberOfAttributes".
		public static List<string>[] ApplyPacketFragmentation(List<string> p_variables, int p_maxNumberOfAttributes)
		{
			try
			{
				// The packet count is the ceiling of Count divided by the size. For example, 7
				// variables with size 3 leave 7 % 3 = 1, so 7 / 3 + 1 = 3 packets. An empty list
				// gives an empty array. A size of zero throws DivideByZeroException, which the
				// catch turns into a logged null.
				int maxAttributesNumber = p_maxNumberOfAttributes;
				int numberOfPackets = 0;
				if ((p_variables.Count % p_maxNumberOfAttributes) == 0)
				{
					numberOfPackets = p_variables.Count / p_maxNumberOfAttributes;
				}
				else
				{
					numberOfPackets = (p_variables.Count / p_maxNumberOfAttributes) + 1;
				}

				List<string>[] res = new List<string>[numberOfPackets];

				for (int cycleIndex = 0; cycleIndex < numberOfPackets; cycleIndex++)
				{
					// The last packet takes whatever is left, so the 7-by-3 example yields chunks
					// of 3, 3 and 1.
					if (cycleIndex == numberOfPackets - 1)
					{
						maxAttributesNumber = p_variables.Count;
					}

					res[cycleIndex] = new List<string>(maxAttributesNumber);
					// Each chunk is copied from the front of p_variables and then removed from it,
					// so after a successful call the caller's list is empty.
					res[cycleIndex].AddRange(p_variables.GetRange(0, maxAttributesNumber));
					p_variables.RemoveRange(0, maxAttributesNumber);
				}

				return res;
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return null;
			}
		}

		/// <summary>
		/// Joins the occupied range with the part of bandDescription that starts at its first
		/// "GHz". For example, "5725-5850" and "Band 5.8 GHz" give "5725-5850 GHz". If either
		/// argument is empty the result is empty, and bandDescription is expected to contain "GHz".
		/// </summary>
		public static string GetOccupiedBandwidth(string occupiedRange, string bandDescription)
		{
			if (occupiedRange.Equals("") || bandDescription.Equals(""))
			{
				return "";
			}

			string bandwidth = bandDescription.Substring(bandDescription.IndexOf("GHz"));
			return occupiedRange + " " + bandwidth;
		}


        /// <summary>
        /// Matches the device type without regard to case: "HBS" or "hbs" gives eBtsUnii and "su"
        /// gives eBtsUlc. Null, empty or any other text gives None.
        /// </summary>
        public static GlobalConsts.eProjectType GetProjectType(string deviceType)
        {
            if (string.IsNullOrEmpty(deviceType))
            {
                return GlobalConsts.eProjectType.None;
            }

            deviceType = deviceType.ToLower();

            switch (deviceType)
            {
                case "hbs":
                    return GlobalConsts.eProjectType.eBtsUnii;
                case "su":
                    return GlobalConsts.eProjectType.eBtsUlc;
                default:
                    return GlobalConsts.eProjectType.None;
            }
        }
        
        /// <summary>
        /// Rebuilds the capability dictionary from a string holding one character per feature.
        /// SECURED_SWU is always added with '1' and uses no character. Every other distinct enum
        /// value, in the order Enum.GetValues returns, takes the next character, and features past
        /// the end of the string get 'Z'. For example, with features F1, F2 and F3 and the string
        /// "10", F1 gets '1', F2 gets '0' and F3 gets 'Z'.
        /// </summary>
        public static bool UpdateCapabililitesFromString(string swString, Dictionary<SwFeature, ISwFeatureLogic> swCapabilitiesFeatures)
        {
            try
            {
                // An empty string returns false before Clear runs, so the previous capabilities
                // stay in place.
                if (swString.IsNullOrEmpty())
                {
                    return false;
                }
                
                // The dictionary is cleared before any Add, so the Adds cannot hit existing keys.
                // An exception part-way through is logged and returns false, and the dictionary
                // may then be partly filled.
                swCapabilitiesFeatures.Clear();
                var swFeatureChars = swString.ToCharArray();
                int charArrayIndex = 0;

                swCapabilitiesFeatures.Add(SwFeature.SECURED_SWU, FeatureLogicCreator.Create(SwFeature.SECURED_SWU, '1'));
                foreach (SwFeature sf in Enum.GetValues(typeof(SwFeature)).Cast<SwFeature>().Distinct()) // one character a value; other spellings share it
                {
                    if (sf == SwFeature.SECURED_SWU)
                    {
                        continue;
                    }

                    if (charArrayIndex < swFeatureChars.Length)
                    {
                        swCapabilitiesFeatures.Add(sf, FeatureLogicCreator.Create(sf, swFeatureChars[charArrayIndex]));
                    }
                    else
                    {
                        swCapabilitiesFeatures.Add(sf, FeatureLogicCreator.Create(sf, 'Z'));
                    }
                    charArrayIndex++;
                }

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Classifies by keyword in a fixed order, after upper-casing: READY wins first. UPGRADE
        /// gives Error if the unconverted string contains "ERR" and Upgrading otherwise. COMPLETE
        /// then gives Completed, and any other text gives Error. So "upgrade complete" is
        /// Upgrading, not Completed.
        /// </summary>
        public static GlobalConsts.VxWorks2LinuxStatus GetVxWorks2LinuxStatus(string statusString)
        {
            var status = statusString.ToUpper();
            if (status.Contains("READY"))
            {
                return GlobalConsts.VxWorks2LinuxStatus.Ready;
            }

            if (status.Contains("UPGRADE"))
            {
                return statusString.Contains("ERR") ? GlobalConsts.VxWorks2LinuxStatus.Error : GlobalConsts.VxWorks2LinuxStatus.Upgrading;
            }

            if (status.Contains("COMPLETE"))
            {
                return GlobalConsts.VxWorks2LinuxStatus.Completed;
            }

            return GlobalConsts.VxWorks2LinuxStatus.Error;
        }

        /// <summary>
        /// Returns the text after the last ':' when the string has at least two colons. For
        /// example, "a:b:c" gives "c", while "a:b" gives an empty string.
        /// </summary>
        public static string GetErrorDataFromString(string strVal)
        {
            char[] separators = { ':' };
            string[] val = strVal.Split(separators);
            if (val.Length < 3)
            {
                return string.Empty;
            }
            else
            {
                return val[val.Length - 1];
            }
        }

        public static bool VersionGreatOrEqual(VersionNumber v1, VersionNumber v2)
        {
            if (v1 == v2)
            {
                return true;
            }

            return  v1.FirstNumber != v2.FirstNumber ? v1.FirstNumber > v2.FirstNumber :
                    v1.SecondNumber != v2.SecondNumber ? v1.SecondNumber > v2.SecondNumber :
                    v1.ThirdNumber != v2.ThirdNumber ? v1.ThirdNumber > v2.ThirdNumber :
                    v1.BuildNumber >= v2.BuildNumber;
        }

        public static bool VersionLessOrEqual(VersionNumber v1, VersionNumber v2)
        {
            if (v1 == v2)
            {
                return true;
            }

            return v1.FirstNumber != v2.FirstNumber ? v1.FirstNumber < v2.FirstNumber :
                    v1.SecondNumber != v2.SecondNumber ? v1.SecondNumber < v2.SecondNumber :
                    v1.ThirdNumber != v2.ThirdNumber ? v1.ThirdNumber < v2.ThirdNumber :
                    v1.BuildNumber <= v2.BuildNumber;
        }

        public static bool VersionEqualNoBuildNumber(VersionNumber v1, VersionNumber v2)
        {
            if (v1 == v2)
            {
                return true;
            }

            return  v1.FirstNumber == v2.FirstNumber            &&
                    v1.SecondNumber == v2.SecondNumber          &&
                    v1.ThirdNumber == v2.ThirdNumber;
        }

        /// <summary>
        /// Returns true only when First and Second are equal and v1's Third is at least v2's. A
        /// different First or Second gives false even if v1 is higher, so 3.2.0 against 3.1.9 is
        /// false.
        /// </summary>
        public static bool VersionThirdNumberIsGreaterOrEqual(VersionNumber v1, VersionNumber v2)
        {
            if (v1 == v2)
            {
                return true;
            }

            if (v1.FirstNumber == v2.FirstNumber && v1.SecondNumber == v2.SecondNumber && v1.ThirdNumber >= v2.ThirdNumber)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Writes operationToReport to the ReportSwOperation attribute and sends it, but only when
        /// the device's support data allows report operations. The support object comes from
        /// IDevice, or for any other model from a cast to SwuSnmpBasedDeviceBase. A failed cast, or
        /// a model that is not a DeviceBase, throws, and the catch logs it without rethrowing.
        /// </summary>
        public static void SendReportSwOperationToDevice(LogoFX.Data.IModel device, string operationToReport)
        {
            try
            {
            var isDevice = device is IDevice;
            ISupportMp supportMp = isDevice ? ((IDevice)device).Support : ((SoftwareUpgrade.SwuSnmpBasedDeviceBase)device).Support;
            if (supportMp != null && supportMp.ReportOperationsSupported)
            {
                ((DeviceBase)device).SetAttributeData(MibAttributes.ReportSwOperation, operationToReport, 0);
                ((DeviceBase)device).SetDataRequest(BLConsts.eMPBLInterrupts.BinaryAttributesBuilder, null); // must call with 'BinaryAttributesBuilder'
            }
            }
            catch (Exception ex)
            {
                GlobalMethods.Log("SendReportSwOperationToDevice failed", false);
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Returns true only for the software downloading, installing and activating modes.
        /// </summary>
        public static bool IsSetModeReadonly(GlobalConsts.eOduSetModes setMode)
        {
            switch (setMode)
            {
                case GlobalConsts.eOduSetModes.SOFTWARE_DOWNLOADING:
                case GlobalConsts.eOduSetModes.SOFTWARE_INSTALLING:
                case GlobalConsts.eOduSetModes.SOFTWARE_ACTIVATING:
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Downloading and activating share one combined status, and installing has its own. Every
        /// other mode, including modes that are not read-only, gives None.
        /// </summary>
        public static SwuStatus GetStatusFromReadonlyMode(GlobalConsts.eOduSetModes setMode)
        {
            switch (setMode)
            {
                case GlobalConsts.eOduSetModes.SOFTWARE_DOWNLOADING:
                case GlobalConsts.eOduSetModes.SOFTWARE_ACTIVATING:
                    return SwuStatus.DownloadingOrActivatingOrInstall;
                case GlobalConsts.eOduSetModes.SOFTWARE_INSTALLING:
                    return SwuStatus.Installing;
            }

            return SwuStatus.None;
        }

        // Replace the last 2 characters of the password with the last 2 characters of the MAC address
        public static string ProcessOneTimePassword(string srcPassword, string macAddress)
        {
            if (String.IsNullOrEmpty(srcPassword) || String.IsNullOrEmpty(macAddress))
            {
                return srcPassword;
            }

            // Example: password "abcdef" and a MAC ending in "5E" give "abcd5e", because the MAC
            // pair is lowercased. Both strings need at least two characters at this point.
            int PWDChangeIndex = srcPassword.Length - 2;
            String macAddrStr = macAddress.Substring(macAddress.Length - 2).ToLower();
            return srcPassword.Remove(PWDChangeIndex, 2).Insert(PWDChangeIndex, macAddrStr);
        }

        /// <summary>
        /// Secure upgrade is refused for any product in FTP_ONLY_PRODUCTS before the support flag
        /// is read. Both device kinds are checked the same way. A model of neither kind, or one
        /// whose flag is off, gives false.
        /// </summary>
        public static bool SecuredSwuSupported(LogoFX.Data.IModel device)
        {
			if (device is IDevice)
			{
				var deviceCasted = device as IDevice;
				// First check for FTP-only devices in check list to overcome req casting problems
				if (GlobalConsts.FTP_ONLY_PRODUCTS.Contains(deviceCasted.Product.ProductId))
				{
					return false;
				}

				if (deviceCasted.Support.SecuredSwuSupported)
				{
					return true;
				}
			}

			if (device is SoftwareUpgrade.SwuSnmpBasedDeviceBase)
			{
				var deviceCasted = device as SoftwareUpgrade.SwuSnmpBasedDeviceBase;
				// First check for FTP-only devices in check list to overcome req casting problems
				if (GlobalConsts.FTP_ONLY_PRODUCTS.Contains(deviceCasted.ProductId))
				{
					return false;
				}

				if (deviceCasted.Support.SecuredSwuSupported)
				{
					return true;
				}
			}

            return false;
        }

        /// <summary>
        /// Stores the RADIUS access parameters in the service-user authentication attribute and
        /// sends them. The outcome is reported to SetAuthenticationRadiusAccessCallback.
        /// </summary>
        public static void SetRadiusAttenticationAccess(LogoFX.Data.IModel device, string p_commandParams)
        {
            ((DeviceBase)device).SetAttributeData(MibAttributes.OduServiceUserAuthenticationRadiusAccess, p_commandParams, 0);

            ((DeviceBase)device).SetDataRequest(BLConsts.eMPBLInterrupts.BinaryAttributesBuilder, SetAuthenticationRadiusAccessCallback); // must call with 'BinaryAttributesBuilder'
        }

        /// <summary>
        /// Only logs: an error is written with its description, and a success needs no further
        /// action.
        /// </summary>
        private static void SetAuthenticationRadiusAccessCallback(LogoFX.Async.AsyncResponceEventArgs<IUIResponse> ev)
        {
            GlobalMethods.Log("SetAuthenticationRadiusAccessCallback called", false);

            if (ev == null || ev.Error != null)
            {
                GlobalMethods.Log(string.Format("SetAuthenticationRadiusAccessCallback - error {0}", ev.Error.Description), false);
                return;
            }
        }

        /// <summary>
        /// Generates a new message id, reads a token line through the helper and lets the helper
        /// fill p_InternalUserParameters with SNMP credentials from that line. The return value is
        /// "msgId|user|password|" with a trailing separator, so id 12 gives "12|u|p|".
        /// </summary>
        public static string RadiusServiceParametersAccess(string p_ipAddress, string p_snmpUserName, string p_snmpPassword,
            ref Dictionary<string, string> p_InternalUserParameters)
        {
            var connectionHelper = new WmuxDALCommon.Helpers.RadiusSnmpConnectionAddBaseHelper();
            connectionHelper.GenerateNewMsgId();
            string line = connectionHelper.GetTokenLineFromFile();
            connectionHelper.SnmpCredentialsFromTokenFileToSettings(ref p_InternalUserParameters, line);
            return String.Format("{0}|{1}|{2}|", connectionHelper.CurrentMsgId, p_snmpUserName, p_snmpPassword);
        }

        /// <summary>
        /// For devices that support secure upgrade, requests a one-time password and blocks the
        /// calling thread, polling every 500 ms until the callback clears waitingForPwd. A null or
        /// failed response ends the wait with an empty result. With ignoreResponse true the loop
        /// sleeps once and returns whatever has arrived by then. Unsupported devices return empty
        /// at once.
        /// </summary>
        public static string GetOtPasswordifNeed(LogoFX.Data.IModel device, bool ignoreResponse = false)
        {
            var strResult = string.Empty;

            if (SecuredSwuSupported(device))
            {
                bool waitingForPwd = true;
                ((DeviceBase)device).GetDataRequest(BLConsts.eMPBLInterrupts.SwuOperOtPwdGenericCallbackProcess,
                    response => {
                        if ((response == null) || (response.Error != null))
                        {
                            waitingForPwd = false;
                            return;
                        }

                        strResult = response.Responce.DataObject.ToString();
                        waitingForPwd = false;
                        return;
                    }, 0);

                do
                {
                    Thread.Sleep(500);
                } while (waitingForPwd && !ignoreResponse);

                return strResult;
            }

            return strResult;
        }

        /// <summary>
        /// Checks the interfaces in a fixed order (SWU BTS, SWU CPE, BTS, CPE) and returns the
        /// first match's mode. A model that implements none of them gives Unknown.
        /// </summary>
        public static GlobalConsts.ExtendedImageSupportModes GetExtendedImageMode(LogoFX.Data.IModel device)
        {
            if (device is ISwuDeviceBts)
            {
                return (device as ISwuDeviceBts).ExtendedImageMode;
            }
            else if (device is ISwuDeviceCpe)
            {
                return (device as ISwuDeviceCpe).ExtendedImageMode;
            }
            else if (device is IBts)
            {
                return (device as IBts).ExtendedImageMode;
            }
            else if (device is ICpe)
            {
                return (device as ICpe).ExtendedImageMode;
            }

            return GlobalConsts.ExtendedImageSupportModes.Unknown;
        }

        /// <summary>
        /// Starts from the runtime setting, and a full device also forces FTP when its web protocol
        /// state is FTP-only. For a ULC upgrade device the value is recomputed from the setting,
        /// its HTTP state and ForceFtpUsageForSwu. This replaces the IDevice result if the model
        /// implements both interfaces.
        /// </summary>
        public static bool UseFtpForDevice(LogoFX.Data.IModel device, bool valueFromRtSetttings)
        {
            bool isFtpRequired = valueFromRtSetttings;

            if (device is IDevice)
            {
                IDevice dev = device as IDevice;

                isFtpRequired = isFtpRequired || dev.GlobalData.WebProtocolState == GlobalConsts.eWISupportState.eWISupportStateOnlyFTP;
            }

            if (device is ISwuDeviceUlc)
            {
                ISwuDeviceUlc ulcDev = device as ISwuDeviceUlc;

                isFtpRequired = valueFromRtSetttings || ulcDev.HttpState == GlobalConsts.eWISupportState.eWISupportStateOnlyFTP || ulcDev.ForceFtpUsageForSwu;
            }

            return isFtpRequired;
        }

		/// <summary>
		/// UCBP needs all of the following: a BTS with BTS global data, the UCBP feature flag, a
		/// sharing percentage above zero and a qualifying current band. A band qualifies if its
		/// BandId contains both "F3" and "FCC" or its FreqId starts with "5103". A null CurrentBand
		/// fails the band test.
		/// </summary>
		public static bool DeviceSupportUcbp(IDevice device)
		{
			var bts = device as IBts;
			if (bts == null)
			{
				return false;
			}

			var globalData = bts.GlobalData as IGlobalDataBts;
			if (globalData == null)
			{
				return false;
			}

			var isUcbpSupportedBand = ((bts.CurrentBand != null) && (bts.CurrentBand.BandId.Contains("F3")) && (bts.CurrentBand.BandId.Contains("FCC"))) || ((bts.CurrentBand != null) && (bts.CurrentBand.FreqId != null && bts.CurrentBand.FreqId.StartsWith("5103")));
			return bts.Support.UCBPFeatureSupported && globalData.SharingPercentage > 0 && isUcbpSupportedBand;
		}

        /// <summary>
        /// Telnet state can be changed except in the TKernel and TBreeze states. A null device or
        /// null global data gives false.
        /// </summary>
        public static bool CanModifyTelnetState(IDevice device)
        {
            if (device == null || device.GlobalData == null)
            {
                return false;
            }

            var telnetState = device.GlobalData.TelnetProtocolState;
            return telnetState != GlobalConsts.TelnetSupportState.TKernel && telnetState != GlobalConsts.TelnetSupportState.TBreeze;
        }

        /// <summary>
        /// Joins ip and port with a colon, so port 1812 gives "&lt;ip&gt;:1812".
        /// </summary>
        public static string GetRadiusServerKey(string ip, string port)
        {
            return string.Format("{0}:{1}", ip, port);
        }

        /// <summary>
        /// A full device uses its IpParams address. An SNMP-based upgrade device uses OriginalIp
        /// when the settings mark the SNMP RADIUS path as indirect, and its current IpAddress
        /// otherwise. Any other model gives an empty string.
        /// </summary>
        public static string GetDeviceIpForSwuTransfer(LogoFX.Data.IModel device, ISwuSettings settings)
        {
            var devIp = string.Empty;
            if (device is IDevice)
            {
                devIp = (device as IDevice).IpParams.IPAddress;
            }
			else if (device is ISnmpBasedDeviceForSwu)
			{
				var swuDev = device as ISnmpBasedDeviceForSwu;
				devIp = settings.IsIndirectForSnmpRadius ? swuDev.OriginalIp : swuDev.IpAddress;
			}

            return devIp;
        }

        /// <summary>
        /// Picks the plural or single resource title for each known server type. Any other type
        /// falls back to the generic RADIUS title, whatever isPlural is.
        /// </summary>
        public static string GetTitleForServerType(RadiusServerType radiusType, bool isPlural)
        {
            string title;
            switch (radiusType)
            {
                case RadiusServerType.RADIUS_SERVER_TYPE_ETHERNET_AUTHORIZATION:
                    title = isPlural ? GlobalResource.AuthorizationServersTitle : GlobalResource.AuthorizationSingleServerTitle;
                    break;

                case RadiusServerType.RADIUS_SERVER_TYPE_ACCOUNTING_SERVICE:
                    title = isPlural ? GlobalResource.AccountingServersTitle : GlobalResource.AccountingSingleServer;
                    break;

                case RadiusServerType.RADIUS_SERVER_TYPE_SERVICE_USER_AUTHENTICAION:
                    title = isPlural ? GlobalResource.AuthenticationServersTitle : GlobalResource.AuthenticationSingleServer;
                    break;

                case RadiusServerType.RADIUS_SERVER_TYPE_AUTHENTICATION_8021X:
                    title = isPlural ? GlobalResource.Auth8021xServers : GlobalResource.Auth8021xSingleServer;
                    break;

                case RadiusServerType.RADIUS_SERVER_TYPE_ACCOUNTING_8021X:
                    title = isPlural ? GlobalResource.Accounting8021xServersTitle : GlobalResource.Accounting8021xSingleServerTitle;
                    break;

                default:
                    title = GlobalResource.RadiusServersTitle;
                    break;
            }

            return title;
        }
    }
}
