using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace WmuxCommonCS
{
    public static class DesCrypto
    {
        private const int DesCryptoKeySize = 8;

        /// <summary>
        /// Encrypt file to file
        /// </summary>
        /// <param name="fileIn">input unencrypted file including path</param>
        /// <param name="fileOut">output encrypted file including path</param>
        /// <param name="password">encript password</param>
        /// <returns>is file encrypted succesfully</returns>
        public static bool EncryptFile(string fileIn, string fileOut, string password)
        {
            FileStream fin = null;
            CryptoStream encStream = null;

            try
            {
                // First we are going to open the file streams 
                if (File.Exists(fileOut))
                {
                    File.Delete(fileOut);
                }

                fin = new FileStream(fileIn, FileMode.Open, FileAccess.Read);
                var fout = new FileStream(fileOut, FileMode.OpenOrCreate, FileAccess.Write);
                byte[] salt = Encoding.ASCII.GetBytes("SALT_PLACEHOLDER");

                // Then we will create the crypto stream that will 
                // do the encryption.
                var des = new Rfc2898DeriveBytes(password, salt); // generate password to 8 bytes
                var encrypt = new DESCryptoServiceProvider();

                encrypt.Key = des.GetBytes(DesCryptoKeySize);
                encrypt.IV = des.GetBytes(DesCryptoKeySize);

                encStream = new CryptoStream(fout, encrypt.CreateEncryptor(), CryptoStreamMode.Write);

                const int BufferSize = 4096;
                var fileBytes = new Byte[BufferSize];

                // Read from the input file, then encrypt and write to the output file. 
                int readLen;
                do
                {
                    readLen = fin.Read(fileBytes, 0, BufferSize);
                    encStream.Write(fileBytes, 0, readLen);
                } while (readLen != 0);

                return true;
            }
            catch (CryptographicException cryptoEx)
            {
                ErrorLogger.addToLog(cryptoEx.StackTrace, cryptoEx.Message);
                return false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            finally
            {
                // Finally close down the streams 
                if (encStream != null)
                {
                    encStream.Close();
                }

                if (fin != null)
                {
                    fin.Close();
                }
            }
        }

        /// <summary>
        /// Decrypt file to file
        /// </summary>
        /// <param name="fileIn">input encrypted file including path</param>
        /// <param name="fileOut">output unencrypted file including path</param>
        /// <param name="password">encript password</param>
        /// <returns>is file decrypted succesfully</returns>
        public static bool DecryptFile(string fileIn, string fileOut, string password)
        {
            FileStream fin = null;
            CryptoStream encStream = null;

            try
            {
                // First we are going to open the file streams 
                if (File.Exists(fileOut))
                {
                    File.Delete(fileOut);
                }

                fin = new FileStream(fileIn, FileMode.Open, FileAccess.Read);
                var fout = new FileStream(fileOut, FileMode.OpenOrCreate, FileAccess.Write);
                byte[] salt = Encoding.ASCII.GetBytes("SALT_PLACEHOLDER");

                // Then we will create the crypto stream that will 
                // do the decryption
                var des = new Rfc2898DeriveBytes(password, salt);
                var encrypt = new DESCryptoServiceProvider();

                encrypt.Key = des.GetBytes(DesCryptoKeySize);
                encrypt.IV = des.GetBytes(DesCryptoKeySize);

                encStream = new CryptoStream(fout, encrypt.CreateDecryptor(), CryptoStreamMode.Write);

                const int BufferSize = 4096;
                var fileBytes = new Byte[BufferSize];

                // Read from the input file, then decrypt and write to the output file. 
                int readLen;
                do
                {
                    readLen = fin.Read(fileBytes, 0, BufferSize);
                    encStream.Write(fileBytes, 0, readLen);
                } while (readLen != 0);


                // Close both file streams 
                fin.Close();
                encStream.Close();

                return true;
            }
            catch (CryptographicException cryptoEx)
            {
                ErrorLogger.addToLog(cryptoEx.StackTrace, cryptoEx.Message);
                return false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            finally
            {
                // Finally close down the file stream 
                if (fin != null)
                {
                    fin.Dispose();
                }

                if (encStream != null)
                {
                    encStream.Dispose();
                }
            }
        }

        public static string Encrypt(string message, string password)
        {
            byte[] dataInByteArray = Encoding.ASCII.GetBytes(message);
            byte[] pss = Encoding.ASCII.GetBytes(password);

            byte[] keyArray = new byte[DesCryptoKeySize];
            Array.Copy(pss, 0, keyArray, 0, DesCryptoKeySize);

            var desProvider = new DESCryptoServiceProvider { Key = keyArray, IV = keyArray };
            var iCryptoTransform = desProvider.CreateEncryptor();
            const CryptoStreamMode WRITE_ONLY = CryptoStreamMode.Write;
            var memoryStream = new MemoryStream();
            var cryptoStream = new CryptoStream(memoryStream, iCryptoTransform, WRITE_ONLY);

            cryptoStream.Write(dataInByteArray, 0, dataInByteArray.Length);
            cryptoStream.FlushFinalBlock();

            byte[] dataOutByteArray = new byte[memoryStream.Length];
            memoryStream.Position = 0;

            // read our encrypted byte array back out to our result array
            memoryStream.Read(dataOutByteArray, 0, dataOutByteArray.Length);
            string output = Convert.ToBase64String(dataOutByteArray);
            return output;
        }

        public static string Decrypt(string encryptedMessage, string password)
        {
            byte[] encryptedMessageInBytes = Convert.FromBase64String(encryptedMessage);
            byte[] pss = Encoding.ASCII.GetBytes(password);

            byte[] keyArray = new byte[DesCryptoKeySize];
            Array.Copy(pss, 0, keyArray, 0, DesCryptoKeySize);

            var desProvider = new DESCryptoServiceProvider { Key = keyArray, IV = keyArray };
            var iCryptoTransform = desProvider.CreateDecryptor();
            const CryptoStreamMode WRITE_ONLY = CryptoStreamMode.Write;
            var memoryStream = new MemoryStream();
            var cryptoStream = new CryptoStream(memoryStream, iCryptoTransform, WRITE_ONLY);

            cryptoStream.Write(encryptedMessageInBytes, 0, encryptedMessageInBytes.Length);
            cryptoStream.FlushFinalBlock();

            byte[] dataOutByteArray = new byte[memoryStream.Length];
            memoryStream.Position = 0;

            // read our decrypted byte array back out to our result array
            memoryStream.Read(dataOutByteArray, 0, dataOutByteArray.Length);

            string output = Encoding.ASCII.GetString(dataOutByteArray);
            return output;
        }

        /// <summary>
        /// Decrypt file to file
        /// </summary>
        /// <param name="fileIn">input encrypted file including path</param>
        /// <param name="fileOut">output unencrypted file including path</param>
        /// <param name="password">encript password</param>
        /// <returns>is file decrypted succesfully</returns>
        public static bool DecryptFileDesNoSalt(string fileIn, string fileOut, string password)
        {
            FileStream fin = null;
            CryptoStream encStream = null;

            try
            {
                // First we are going to open the file streams 
                if (File.Exists(fileOut))
                {
                    File.Delete(fileOut);
                }

                fin = new FileStream(fileIn, FileMode.Open, FileAccess.Read);
                var fout = new FileStream(fileOut, FileMode.OpenOrCreate, FileAccess.Write);

                // Then we will create the crypto stream that will 
                // do the decryption
                byte[] pss = Encoding.ASCII.GetBytes(password);
                byte[] keyArray = new byte[DesCryptoKeySize];
                Array.Copy(pss, 0, keyArray, 0, DesCryptoKeySize);

                var desProvider = new DESCryptoServiceProvider { Key = keyArray, IV = keyArray };

                encStream = new CryptoStream(fout, desProvider.CreateDecryptor(), CryptoStreamMode.Write);

                var fileBytes = new Byte[fin.Length];

                // Read from the input file, then decrypt and write to the output file. 
                int readLen = fin.Read(fileBytes, 0, (int)fin.Length);
                encStream.Write(fileBytes, 0, readLen);

                // Close both file streams 
                fin.Close();
                encStream.Close();

                return true;
            }
            catch (CryptographicException cryptoEx)
            {
                ErrorLogger.addToLog(cryptoEx.StackTrace, cryptoEx.Message);
                return false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            finally
            {
                // Finally close down the file stream 
                if (fin != null)
                {
                    fin.Dispose();
                }

                if (encStream != null)
                {
                    encStream.Dispose();
                }
            }
        }

        /// <summary>
        /// Encrypt file to file
        /// </summary>
        /// <param name="fileIn">input unencrypted file including path</param>
        /// <param name="fileOut">output encrypted file including path</param>
        /// <param name="password">encript password</param>
        /// <returns>is file encrypted succesfully</returns>
        public static bool EncryptFileDesNoSalt(string fileIn, string fileOut, string password)
        {
            FileStream fin = null;
            CryptoStream encStream = null;

            try
            {
                // First we are going to open the file streams 
                if (File.Exists(fileOut))
                {
                    File.Delete(fileOut);
                }

                fin = new FileStream(fileIn, FileMode.Open, FileAccess.Read);
                var fout = new FileStream(fileOut, FileMode.OpenOrCreate, FileAccess.Write);

                // Then we will create the crypto stream that will 
                // do the encryption.

                byte[] pss = Encoding.ASCII.GetBytes(password);
                byte[] keyArray = new byte[DesCryptoKeySize];
                Array.Copy(pss, 0, keyArray, 0, DesCryptoKeySize);

                var desProvider = new DESCryptoServiceProvider { Key = keyArray, IV = keyArray };

                encStream = new CryptoStream(fout, desProvider.CreateEncryptor(), CryptoStreamMode.Write);

                const int BufferSize = 4096;
                var fileBytes = new Byte[BufferSize];

                // Read from the input file, then encrypt and write to the output file. 
                int readLen;
                do
                {
                    readLen = fin.Read(fileBytes, 0, BufferSize);
                    encStream.Write(fileBytes, 0, readLen);
                } while (readLen != 0);

                return true;
            }
            catch (CryptographicException cryptoEx)
            {
                ErrorLogger.addToLog(cryptoEx.StackTrace, cryptoEx.Message);
                return false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            finally
            {
                // Finally close down the streams 
                if (encStream != null)
                {
                    encStream.Close();
                }

                if (fin != null)
                {
                    fin.Close();
                }
            }
        }
    }
}
