/*
 * Turns the application's startup arguments into feature parameters, then into the Thrift-side
 * starter parameters. TryParseCommandArgs picks one of three sources: a query string with an
 * operation and a comma-separated IP list, a URL to an encrypted JSON file that is downloaded,
 * decrypted and deserialized, or a fixed periodic-backup request. Each source yields an ApiParams
 * object. CreateStarterParams then copies it into StarterParams, filling in a default port and
 * protocol for each device and replacing missing credentials with empty strings. Failures are
 * logged through ErrorLogger and reported as false or null rather than thrown.
 */
using NmsToolsComm.Thrift;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Web;
using System.Windows;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;
using BraneRex;

namespace RW_Tools.Helpers
{
    class AppInitHelperV2
    {
        #region Tries to parse console arguments

        /// <summary>
        /// Query string keys read by ProcessInputQueryString. The separator splits the ip value
        /// into addresses and is also trimmed from the end of the whole input.
        /// </summary>
        private const string QUERY_STRING_IP_KEY = "ip";
        private const string QUERY_STRING_OPERATION_KEY = "operation";
        private const char QUERY_STRING_IP_SEPARATOR = ',';

        /// <summary>
        /// Returns false only when an exception is caught. starterParams is assigned before the try
        /// block, so the caller still gets an object carrying Version and Feature even on failure.
        /// An invalid proxy port is skipped silently rather than treated as an error.
        /// </summary>
        internal static bool CreateStarterParams(ApiParams apiParams, out StarterParams starterParams)
        {
            starterParams = new StarterParams { Version = apiParams.Version, Feature = apiParams.Feature };
            try
            {
                if (!string.IsNullOrEmpty(apiParams.ProxyIp))
                {
                    starterParams.ProxyIp = apiParams.ProxyIp;
                }
                int tInt;
                if (!string.IsNullOrEmpty(apiParams.ProxyPort) && int.TryParse(apiParams.ProxyPort, out tInt))
                {
                    starterParams.ProxyPort = tInt;
                }
                if (apiParams.DevicesAccess != null && apiParams.DevicesAccess.Length > 0)
                {
                    // The list is created only when there is at least one device, so an empty or
                    // null DevicesAccess array leaves DevicesAccessList unset.
                    starterParams.DevicesAccessList = new List<NmsToolsComm.Thrift.DevicesAccess>();
                    foreach (var devicesAccess in apiParams.DevicesAccess)
                    {
                        // The default is written back into the input object. For example, a port
                        // of "abc" becomes "161", which guarantees that the int.Parse call below
                        // cannot fail. TryParse also rejects values that overflow an int, so they
                        // get the default too.
                        if (string.IsNullOrEmpty(devicesAccess.Port) || !int.TryParse(devicesAccess.Port, out tInt))
                        {
                            devicesAccess.Port = "161";
                        }
                        if (string.IsNullOrEmpty(devicesAccess.Protocol))
                        {
                            devicesAccess.Protocol = "snmpV1";
                        }
                        // Every credential field that is null or empty becomes string.Empty, so
                        // the Thrift object never receives null for these fields.
                        starterParams.DevicesAccessList.Add(
                            new NmsToolsComm.Thrift.DevicesAccess(devicesAccess.DeviceType, devicesAccess.Ip, int.Parse(devicesAccess.Port), devicesAccess.Protocol)
                            {
                                ReadComunity = !string.IsNullOrEmpty(devicesAccess.ReadCommunity) ? devicesAccess.ReadCommunity : string.Empty,
                                WriteCommunity = !string.IsNullOrEmpty(devicesAccess.WriteCommunity) ? devicesAccess.WriteCommunity : string.Empty,
                                TrapCommunity = !string.IsNullOrEmpty(devicesAccess.TrapCommunity) ? devicesAccess.TrapCommunity : string.Empty,
                                AuthUsername = !string.IsNullOrEmpty(devicesAccess.AuthUsername) ? devicesAccess.AuthUsername : string.Empty,
                                AuthPassword = !string.IsNullOrEmpty(devicesAccess.AuthPassword) ? devicesAccess.AuthPassword : string.Empty,
                                AuthType = !string.IsNullOrEmpty(devicesAccess.AuthType) ? devicesAccess.AuthType : string.Empty,
                                EncryptUsername = !string.IsNullOrEmpty(devicesAccess.EncryptUsername) ? devicesAccess.EncryptUsername : string.Empty,
                                EncryptPassword = !string.IsNullOrEmpty(devicesAccess.EncryptPassword) ? devicesAccess.EncryptPassword : string.Empty,
                                EncryptType = !string.IsNullOrEmpty(devicesAccess.EncryptType) ? devicesAccess.EncryptType : string.Empty,
                                TrapUsername = !string.IsNullOrEmpty(devicesAccess.TrapUsername) ? devicesAccess.TrapUsername : string.Empty,
                                TrapPassword = !string.IsNullOrEmpty(devicesAccess.TrapPassword) ? devicesAccess.TrapPassword : string.Empty
                            }
                        );
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                return false;
            }
            return true;
        }

        /// <summary>
        /// according to input parameter defines what script should be executed
        /// and in the case of url extraxt neccessary parameters
        /// </summary>
        /// <param name="parsedParams">parsed parameters for starter</param>
        /// <param name="e">input command args</param>
        /// <returns>false, when no feature can be activated, true otherwise</returns>
        internal static bool TryParseCommandArgs(out ParsedCmdLineParams parsedParams, StartupEventArgs e = null)
        {
            // Environment.GetCommandLineArgs puts the executable path first, while
            // StartupEventArgs.Args holds only the user arguments. The index used below therefore
            // depends on which source is taken.
            string[] commandLineArgs = e == null ? Environment.GetCommandLineArgs() : e.Args;
            parsedParams = new ParsedCmdLineParams();
            // The checks run in order, so an argument containing both ":wm" and "http" is handled
            // as a query string, not as a file URL. Only the query string path asks the UI to show
            // device credentials.
            if (commandLineArgs[0].Contains(":wm"))
            {
                string errorMessage;
                parsedParams.ApiParamsParsed = ProcessInputQueryString(commandLineArgs[0], out errorMessage);
                parsedParams.ShowDeviceCredentials = true;
                parsedParams.ErrorMessage = errorMessage;

            }
            else if (commandLineArgs[0].Contains("http"))
            {
                parsedParams.ApiParamsParsed = ProceedFile(commandLineArgs[0]);
            }
            else if (commandLineArgs[2].Contains("periodicBackup"))
            {
                parsedParams.ApiParamsParsed = new ApiParams
                {
                    Feature = "periodicBackup",
                    Version = "v1"
                };
            }
            else
            {
                ErrorLogger.addToLog("Wrong parameters received", "no url argument", LogLevel.Error);
                return false;
            }
            // Each branch can yield null or an ApiParams without a feature. Both cases count as
            // failure here, so true means a usable feature is set.
            if (parsedParams.ApiParamsParsed == null || string.IsNullOrEmpty(parsedParams.ApiParamsParsed.Feature))
            {
                ErrorLogger.addToLog("Wrong parameters received", "no feature activated", LogLevel.Error);
                return false;
            }
            return true;
        }

        /// <summary>
        /// process erm web query string
        /// </summary>
        /// <param name="inputString">input string with arguments</param>
        private static ApiParams ProcessInputQueryString(string inputString, out string errorMessage)
        {
            var apiParams = new ApiParams();
            errorMessage = string.Empty;
            try
            {
                var trimmedString = inputString.TrimEnd(new[] { QUERY_STRING_IP_SEPARATOR });
                var uriStringIndex = trimmedString.IndexOf('?');
                // If there is no '?', or nothing follows it, the query is empty, so both keys read
                // back as null.
                var uri = trimmedString.Length > uriStringIndex + 1 && uriStringIndex >= 0 ? trimmedString.Substring(uriStringIndex + 1) : string.Empty;
                NameValueCollection param = HttpUtility.ParseQueryString(uri);
                apiParams.Feature = param[QUERY_STRING_OPERATION_KEY];
                string ip = param[QUERY_STRING_IP_KEY];
                if (FillDevicesFromString(ip, apiParams))
                {
                    return apiParams;
                }
                else
                {
                    // The message comes from the resource file, so the caller shows it without a
                    // caught exception behind it.
                    errorMessage = GlobalResource.InvalidArgumentFromWeb;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.AddToLog("Exception occured: " + ex.Message);
                var message = string.Format("Input string {0} is wrong", inputString);
                ErrorLogger.addToLog(message, "no feature activated", LogLevel.Error);
                errorMessage = message;
            }
            return null;
        }
        #endregion

        #region Process "multicast" requests - when ERM pass a batch of devices
        private static bool IsValidIp(string ipstring)
        {
            IPAddress ipaddress;
            return IPAddress.TryParse(ipstring, out ipaddress);
        }

        private static List<string> GetValidValues(string inputString)
        {
            return inputString.Split(new[] { QUERY_STRING_IP_SEPARATOR })
                              .Where(ipValue => IsValidIp(ipValue)).ToList();
        }

        /// <summary>
        /// Processes string with ip addresses and fills the value from this string to the Api params object
        /// </summary>
        /// <param name="inputString">string with ip-adreesses</param>
        /// <param name="apiParams"> api params object</param>
        /// <returns> whether ip-addresses exist </returns>
        private static bool FillDevicesFromString(string inputString, ApiParams apiParams)
        {
            var validIpValues = GetValidValues(inputString);
            int size = validIpValues.Count;
            // Returning false here leaves apiParams without devices or a version, and the caller
            // then reports an invalid argument.
            if (size == 0)
            {
                return false;
            }
            apiParams.DevicesAccess = new WmuxDALIntefaces.Interfaces.BraneRex.DevicesAccess[size];
            for (int i = 0; i < size; i++)
            {
                var ip = IPAddress.Parse(validIpValues[i]);
                apiParams.DevicesAccess[i] = new WmuxDALIntefaces.Interfaces.BraneRex.DevicesAccess
                {
                    Ip = validIpValues[i],
                    DeviceType = "su"
                };
            }
            apiParams.Version = "v1";
            return true;
        }
        #endregion

        #region process update url (:nmstools)
        /// <summary>
        /// Reads file from update url and applies necessary changes
        /// </summary>
        /// <param name="url">url of file with parameters</param>
        private static ApiParams ProceedFile(string url)
        {
            // The https check runs on the original string, before the "nmstools:" prefix is
            // removed.
            bool isHttps = !string.IsNullOrEmpty(url) && url.ToLower().Contains("https:");
            // The temp folder must exist before downloading, because the downloaded and decrypted
            // files are both written into it.
            if (!Directory.Exists(GlobalConsts.NmsTempFolderRnmsPath))
            {
                Directory.CreateDirectory(GlobalConsts.NmsTempFolderRnmsPath);
            }

            try
            {
                url = url.Replace("nmstools:", "");
                var inApiPath = GlobalConsts.NmsTempFolderRnmsPath + "inapi.json";
                var outApiPath = GlobalConsts.NmsTempFolderRnmsPath + "outapi.json";

                if (isHttps)
                {
                    ServicePointManager.ServerCertificateValidationCallback += _callbackTrue;
                }

                using (var client = new WebClient())
                {
                    // The encrypted payload lands in inapi.json. The decrypted text is written to
                    // outapi.json, and that is the file actually parsed.
                    client.DownloadFile(url, inApiPath);
                }

                if (File.Exists(inApiPath))
                {
                    // The decryption key is read from application settings under the given key
                    // name.
                    var str = DesCrypto.Decrypt(File.ReadAllText(inApiPath), GlobalMethods.GetAppSettingsKey("mdapi"));
                    File.WriteAllText(outApiPath, str);
                }
                // If no decrypted file exists, the method falls through and returns null.
                if (File.Exists(outApiPath))
                {
                    ApiParams apiParams;
                    try
                    {
                        // The finally block deletes the decrypted file even when deserialization
                        // throws, so the plaintext copy does not stay on disk after a failed
                        // parse.
                        apiParams = LoadJson(outApiPath);
                    }
                    finally
                    {
                        File.Delete(outApiPath);
                    }
                    // For a backup request, the encrypted input is kept instead of deleted. The
                    // first one becomes inapi.json.backup. Later ones go to inapi.json.backuptmp,
                    // which is deleted first because File.Move throws if the destination already
                    // exists.
                    if (apiParams.Feature.Equals("backup"))
                    {
                        var backuppath = GlobalConsts.NmsTempFolderRnmsPath + "inapi.json.backup";
                        var tmppath = GlobalConsts.NmsTempFolderRnmsPath + "inapi.json.backuptmp";
                        if (File.Exists(backuppath))
                        {
                            if (File.Exists(tmppath))
                            {
                                File.Delete(tmppath);
                            }
                            File.Move(inApiPath, tmppath);
                        }
                        else
                        {
                            File.Move(inApiPath, backuppath);
                        }
                    }
                    else if (File.Exists(inApiPath))
                    {
                        File.Delete(inApiPath);
                    }
                    if (isHttps && _callbackTrue != null)
                    {
                        ServicePointManager.ServerCertificateValidationCallback -= _callbackTrue;
                    }
                    return apiParams;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.Message, e.StackTrace);
                if (isHttps && _callbackTrue != null)
                {
                    ServicePointManager.ServerCertificateValidationCallback -= _callbackTrue;
                }
            }
            return null;
        }

        private static RemoteCertificateValidationCallback _callbackTrue = (sender, cert, chain, sslPolicyErrors) => true;

        /// <summary>
        /// Normalizes the encryption type. For example, " AES " trims and lowercases to "aes" and
        /// returns "aes128". Null, empty or any other value, such as "3des", returns "des".
        /// </summary>
        private static string GetUpdatedEncryptType(string valueFromFile)
        {
            if (string.IsNullOrEmpty(valueFromFile))
            {
                return "des";
            }

            string val = valueFromFile.ToLower().Trim();
            if (val == "aes" || val == "aes128")
            {
                return "aes128";
            }
            return "des";
        }

        /// <summary>
        /// Loads input file api params from json file
        /// 
        /// modify sha->sha1, DES->des
        /// </summary>
        /// <param name="fileName">file name path</param>
        /// <returns>api parameters</returns>
        private static ApiParams LoadJson(string fileName)
        {
            ApiParams pms;
            using (StreamReader r = new StreamReader(fileName))
            {
                string json = r.ReadToEnd();
                pms = Newtonsoft.Json.JsonConvert.DeserializeObject<ApiParams>(json);
            }
            // A file without a devices list skips normalization, and the params are returned as
            // deserialized.
            if (pms.DevicesAccess != null)
            foreach (var p in pms.DevicesAccess)
            {
                if (p.AuthType != null && (p.AuthType.Trim().Equals("SHA", StringComparison.OrdinalIgnoreCase) || p.AuthType.Trim().Equals("SHA1", StringComparison.OrdinalIgnoreCase)))
                {
                    p.AuthType = "sha1";
                }
                else
                {
                    p.AuthType = "md5";
                }
                p.EncryptType = GetUpdatedEncryptType(p.EncryptType);
            }
            return pms;
        }
        #endregion
    }
}
