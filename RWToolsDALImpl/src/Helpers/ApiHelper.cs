/*
 * Reads a JSON file into ApiParams and rewrites each DevicesAccess entry in place, so later code
 * sees only "sha1" or "md5" for authentication and only "aes128" or "des" for encryption. LoadJson
 * does the authentication mapping inline and hands encryption to GetUpdatedEncryptType. Dispose is
 * empty because the class holds no state.
 */
using System;
using System.IO;
using Newtonsoft.Json;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;

namespace RW_ToolsDALImpl.Helpers
{
    public class ApiHelper : IApiHelper
    {
        public ApiParams LoadJson(string fileName)
        {
            ApiParams apiParams;
            using (StreamReader reader = new StreamReader(fileName))
            {
                apiParams = JsonConvert.DeserializeObject<ApiParams>(reader.ReadToEnd());
            }

            // The file must deserialize to an object with a DevicesAccess collection. Entries are
            // changed in place, so the returned object already carries the normalized values.
            foreach (DevicesAccess devicesAccess in apiParams.DevicesAccess)
            {
                // "SHA" and "SHA1", in any case or padding, map to sha1; any other value, or none,
                // becomes md5.
                string authType = (devicesAccess.AuthType ?? string.Empty).Trim();
                if (authType.Equals("SHA", StringComparison.OrdinalIgnoreCase) || authType.Equals("SHA1", StringComparison.OrdinalIgnoreCase))
                {
                    devicesAccess.AuthType = "sha1";
                }
                else
                {
                    devicesAccess.AuthType = "md5";
                }

                devicesAccess.EncryptType = GetUpdatedEncryptType(devicesAccess.EncryptType);
            }

            return apiParams;
        }

        public void Dispose()
        {
        }

        private string GetUpdatedEncryptType(string valueFromFile)
        {
            if (String.IsNullOrEmpty(valueFromFile))
            {
                return "des";
            }

            //In SnmpLib AES128 = AES = "aes128"
            string strupr = valueFromFile.ToLower().Trim();
            if ((strupr == "aes") || (strupr == "aes128"))
            {
                return "aes128";
            }

            return "des";
        }
    }
}
