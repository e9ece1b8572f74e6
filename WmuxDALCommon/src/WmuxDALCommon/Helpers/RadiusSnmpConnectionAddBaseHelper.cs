/*
 * Stores and reads a token in an encrypted file in the Files folder beside the executing assembly.
 * SaveTokenLineToFile appends a two-character XOR checksum, writes the line to a plain-text
 * staging file, encrypts that into the token file with RadiusFileKey and deletes the plain copy.
 * GetTokenLineFromFile decrypts back to the same staging path, reads the first TOKEN_LENGTH
 * characters of the first line and deletes the copy again. Both methods log failures and return an
 * empty string instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using WmuxCommonCS;

namespace WmuxDALCommon.Helpers
{
    class RadiusSnmpConnectionAddBaseHelper
    {
        #region constants

        private const string ENCRYPTED_FILE_NAME = @"\radius.dat";
        private const string ENCRYPTED_FILE_RELATIVE_PATH = @"\Files\radius.dat";
        private const string DECRYPTED_FILE_RELATIVE_PATH = @"\Files\radius.txt";

        #endregion

        /// <summary>
        /// Plain-text staging file, GlobalConsts.NmsTempFolderPath plus \Files\radius.txt, shared
        /// by both token methods and deleted after each successful use.
        /// </summary>
        private string _decryptedPath;
        private string _systemEncryptedPath;
        private readonly string _customEncryptedFileLocation;


        /// <summary>
        /// Characters of the first decrypted line that GetTokenLineFromFile keeps; a shorter line
        /// makes Substring throw, which ends in the logged empty result.
        /// </summary>
        public const int TOKEN_LENGTH = 16;

        // AES key of Files\radius.dat: app setting "radiusfilekey", as 009 RadiusTokenFileHelper reads the same file.
        private static readonly string RadiusFileKey = GlobalMethods.GetAppSettingsKey("radiusfilekey");

        private int _currentMsgId;

        Random _random;

        public RadiusSnmpConnectionAddBaseHelper()
        {
            _random = new Random();

            SetSystemFilesLocations();
            _customEncryptedFileLocation = _systemEncryptedPath;
        }

        /// <summary>
        /// Adds or overwrites the InternalUserName and InternalPassword entries, the latter taking
        /// the password read from the token file.
        /// </summary>
        public void SnmpCredentialsFromTokenFileToSettings(ref Dictionary<string, string> p_InternalUserParameters, string pwdFromToken)
        {
            p_InternalUserParameters["InternalUserName"] = "<INTERNAL_USER_NAME>";
            p_InternalUserParameters["InternalPassword"] = pwdFromToken;
        }

        public int CurrentMsgId
        {
            get
            {
                return _currentMsgId;
            }
        }

        /// <summary>
        /// Random.Next excludes its upper bound, so the id falls in 0 to 254.
        /// </summary>
        public void GenerateNewMsgId()
        {
            _currentMsgId = _random.Next(0, 255);
        }


        /// <summary>
        /// Returns empty without logging when the encrypted file is absent, and empty after logging
        /// when decryption or reading fails.
        /// </summary>
        public string GetTokenLineFromFile()
        {
            string tokenToConversion = string.Empty;

            if (File.Exists(_systemEncryptedPath))
            {
                try
                {
                    CAESCryptoNEW.DecryptFile(_systemEncryptedPath, _decryptedPath, RadiusFileKey);

                    using (StreamReader sr = new StreamReader(_decryptedPath, true))
                    {
                        // For a 16-character stored token this drops the two checksum characters
                        // that SaveTokenLineToFile appended.
                        tokenToConversion = sr.ReadLine().Substring(0, TOKEN_LENGTH);
                    }

                    File.Delete(_decryptedPath);
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return string.Empty;
                }
            }
            return tokenToConversion;
        }

        /// <summary>
        /// Returns the line written, token plus checksum, or empty after a logged failure; the
        /// plain file is written first because encryption goes from file to file.
        /// </summary>
        public string SaveTokenLineToFile(string tokenToStore)
        {
            string tokenLineToMib;
            try
            {
                var crcString = GetChecksumString(tokenToStore);
                tokenLineToMib = tokenToStore + crcString;

                using (StreamWriter sw = new StreamWriter(_decryptedPath, false))
                {
                    sw.WriteLine(tokenLineToMib);
                }

                CAESCryptoNEW.EncryptFile(_decryptedPath, _systemEncryptedPath, RadiusFileKey);

                if (_systemEncryptedPath != _customEncryptedFileLocation)
                {
                    File.Copy(_systemEncryptedPath, _customEncryptedFileLocation, true);
                }

                File.Delete(_decryptedPath);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return string.Empty;
            }

            return tokenLineToMib;
        }

        /// <summary>
        /// XORs the ASCII bytes and writes the result as uppercase hex padded to two digits: "AB"
        /// gives 0x41 ^ 0x42 = 0x03, then "3", then "03". Encoding.ASCII yields bytes below 0x80,
        /// so the result never needs more than two digits. Null or empty input gives an empty
        /// checksum.
        /// </summary>
        private static string GetChecksumString(string srcString)
        {
            if (string.IsNullOrEmpty(srcString))
            {
                return string.Empty;
            }

            byte[] bytes = Encoding.ASCII.GetBytes(srcString);

            int result = bytes.Aggregate(0, (current, t) => current ^ t);
            var resultString = result.ToString("X");

            int resultLen = resultString.Length;

            if (resultLen >= 2)
            {
                return resultString;
            }

            return resultString.PadLeft(resultLen + 1, '0');
        }

        private void SetSystemFilesLocations()
        {
            _decryptedPath = GlobalConsts.NmsTempFolderPath + DECRYPTED_FILE_RELATIVE_PATH;
            _systemEncryptedPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + ENCRYPTED_FILE_RELATIVE_PATH;
        }
    }
}
