/*
 * Stores and reads a token in an AES-encrypted file in a Files folder beside the executing
 * assembly. Reading decrypts that file to a plain-text file in the temp folder, keeps the first
 * TOKEN_LENGTH characters of its first line and deletes the plain-text copy. Saving appends a
 * two-digit hex XOR checksum, writes the plain-text file, encrypts it over the system file,
 * optionally copies the result to a custom folder and deletes the plain-text copy. Both paths log
 * any exception, remove the plain-text file and return an empty string. Reads always use the
 * system path; the custom location is only a copy target.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using WmuxCommonCS;

namespace WmuxDALImpl.Classes.Helpers
{
    public class RadiusTokenFileHelper
    {
        private string _decryptedPath;
        private string _systemEncryptedPath;
        private readonly string _customEncryptedFileLocation;

        private const string ENCRYPTED_FILE_NAME = "\\radius.dat";
        private const string ENCRYPTED_FILE_RELATIVE_PATH = "\\Files\\radius.dat";
        private const string DECRYPTED_FILE_RELATIVE_PATH = "\\Files\\radius.txt";

        public const int TOKEN_LENGTH = 16;

        // AES key of Files\radius.dat: app setting "radiusfilekey" (the secret is not in the code).
        private static readonly string RadiusFileKey = GlobalMethods.GetAppSettingsKey("radiusfilekey");

        public RadiusTokenFileHelper()
        {
            SetSystemFilesLocations();
            _customEncryptedFileLocation = _systemEncryptedPath;
        }

        public RadiusTokenFileHelper(string customEncryptedFileLocation)
        {
            SetSystemFilesLocations();
            // The constant starts with a backslash, so the argument is a folder to which the file
            // name is appended.
            _customEncryptedFileLocation = customEncryptedFileLocation + ENCRYPTED_FILE_NAME;
        }

        public string GetTokenLineFromFile()
        {
            string tokenLine = String.Empty;

            if (File.Exists(_systemEncryptedPath))
            {
                try
                {
                    CAESCryptoNEW.DecryptFile(_systemEncryptedPath, _decryptedPath, RadiusFileKey);
                    using (var sr = new StreamReader(_decryptedPath, true))
                    {
                        // Radius token comes with checksum, so we have to cut it off here
                        tokenLine = sr.ReadLine().Substring(0, TOKEN_LENGTH);
                    }
                    // If reading throws, the plain text file is deleted in the catch block.
                    File.Delete(_decryptedPath);
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    DeleteDecryptedFile();
                    return String.Empty;
                }
            }
            return tokenLine;
        }

        public string SaveTokenLineToFile(string tokenToStore)
        {
            string tokenWithChecksum;

            try
            {
                string checksum = GetChecksumString(tokenToStore);
                tokenWithChecksum = tokenToStore + checksum;

                using (var sw = new StreamWriter(_decryptedPath, false))
                {
                    sw.WriteLine(tokenWithChecksum);
                }

                CAESCryptoNEW.EncryptFile(_decryptedPath, _systemEncryptedPath, RadiusFileKey);

                // With the parameterless constructor both paths are equal, so no copy is made.
                if (_systemEncryptedPath != _customEncryptedFileLocation)
                {
                    File.Copy(_systemEncryptedPath, _customEncryptedFileLocation, true);
                }
                File.Delete(_decryptedPath);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                DeleteDecryptedFile();
                return String.Empty;
            }

            return tokenWithChecksum;
        }

        private static string GetChecksumString(string srcString)
        {
            if (String.IsNullOrEmpty(srcString))
                return String.Empty;

            // XORs all ASCII bytes, so the value stays within 0 to 255; e.g. "AB" gives 0x41 ^
            // 0x42 = 0x03.
            int chsum = Encoding.ASCII.GetBytes(srcString).Aggregate(0, (current, t) => current ^ t);

            string validityString = chsum.ToString("X");
            int validitySize = validityString.Length;
            if (validitySize >= 2) return validityString;

            // Single hex digits are padded to two, so "3" becomes "03" and every non-empty
            // checksum is two characters, which GetTokenLineFromFile drops by keeping TOKEN_LENGTH
            // characters.
            return validityString.PadLeft(validitySize + 1, '0');
        }

        /// <summary>
        /// Logs instead of rethrowing, so cleanup called from inside a catch block cannot raise a
        /// second exception.
        /// </summary>
        private void DeleteDecryptedFile()
        {
            try
            {
                File.Delete(_decryptedPath);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Get files locations for radius.txt (decrypted) and radius.dat (radius token encrypted file)
        /// </summary>
        private void SetSystemFilesLocations()
        {
            _decryptedPath = GlobalConsts.NmsTempFolderPath + DECRYPTED_FILE_RELATIVE_PATH;
            _systemEncryptedPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + ENCRYPTED_FILE_RELATIVE_PATH;
        }
    }
}
