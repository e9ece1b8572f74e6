/*
 * Encrypts and decrypts byte arrays, strings and files with Rijndael, using either a
 * caller-supplied key and IV or a 32-byte key and 16-byte IV drawn in turn from
 * PasswordDeriveBytes over the password and the shared Salt. The string and password overloads all
 * funnel into the key/IV byte-array methods, so a value encrypted by one password method decrypts
 * with its counterpart only if both draw key then IV in the same order. Failures are logged
 * through ErrorLogger and turned into null, an empty string or a missing output file instead of
 * being thrown.
 */
using System;
using System.IO;
using System.Text;
using System.Security.Cryptography;

namespace WmuxCommonCS
{
    /// <summary>
    /// AES cryptography helper class
    /// this should only be used to protect the client side password/s (local storage)
    /// AES cipherkey extracted from user password
    /// </summary>
    public static class CAESCryptoNEW
    {
        /// <summary>
        /// Shared by every password-based method, so the same password always yields the same key
        /// and IV; changing these bytes makes everything stored earlier undecryptable.
        /// </summary>
        static readonly byte[] Salt = new byte[] { 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00 }; // placeholder salt

        /// <summary>
        /// Encrypt specified data, using parameters provided
        /// </summary>        
        public static byte[] EncryptBytes(byte[] clearData, byte[] Key, byte[] IV)
        {
            try
            {
                MemoryStream ms = new MemoryStream();
                // Rijndael.Create uses a 128-bit block with CBC mode and PKCS7 padding by default,
                // so the IV must be 16 bytes and the output length is the input rounded up to the
                // next multiple of 16.
                Rijndael alg = Rijndael.Create();
                alg.Key = Key;
                alg.IV = IV;
                CryptoStream cs = new CryptoStream(ms, alg.CreateEncryptor(), CryptoStreamMode.Write);
                cs.Write(clearData, 0, clearData.Length);
                // Closing the CryptoStream flushes the final padded block into ms; reading ms
                // before this would miss the last block.
                cs.Close();
                byte[] encryptedData = ms.ToArray();
                return encryptedData;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return null;
        }

        /// <summary>
        /// Encrypt a string, using key derived from a password
        /// </summary>        
        public static string EncryptString(string clearText, string Password)
        {
            try
            {
                // Encoding.Unicode is UTF-16LE, so DecryptString must decode with the same
                // encoding; an empty string still encrypts to one 16-byte block, which is 24
                // Base64 characters.
                byte[] clearBytes = System.Text.Encoding.Unicode.GetBytes(clearText);
                PasswordDeriveBytes pdb = new PasswordDeriveBytes(Password, Salt);
                // GetBytes continues the derived stream, so the key is the first 32 bytes and the
                // IV the next 16; swapping the two calls would change both values.
                byte[] encryptedData = EncryptBytes(clearBytes, pdb.GetBytes(32), pdb.GetBytes(16));

                if (encryptedData != null)
                    return Convert.ToBase64String(encryptedData);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return string.Empty;
        }

        /// <summary>
        /// Encrypt bytes, using key derived from a password
        /// </summary>
        public static byte[] EncryptBytes(byte[] clearData, string Password)
        {
            PasswordDeriveBytes pdb = new PasswordDeriveBytes(Password, Salt);
            return EncryptBytes(clearData, pdb.GetBytes(32), pdb.GetBytes(16));
        }

        /// <summary>
        /// Encrypt a file, using key derived from a pw
        /// </summary>        
        public static void EncryptFile(string fileIn, string fileOut, string Password)
        {
            // FileMode.OpenOrCreate does not truncate, so without this delete a shorter result
            // would keep trailing bytes from an older, longer file.
            if (File.Exists(fileOut))
                File.Delete(fileOut);

            FileStream fsIn = new FileStream(fileIn, FileMode.Open, FileAccess.Read);
            FileStream fsOut = new FileStream(fileOut, FileMode.OpenOrCreate, FileAccess.Write);
            PasswordDeriveBytes pdb = new PasswordDeriveBytes(Password, Salt);
            Rijndael alg = Rijndael.Create();
            alg.Key = pdb.GetBytes(32);
            alg.IV = pdb.GetBytes(16);
            CryptoStream cs = new CryptoStream(fsOut, alg.CreateEncryptor(), CryptoStreamMode.Write);

            int bufferLen = 4096;
            byte[] buffer = new byte[bufferLen];
            int bytesRead;

            do
            {
                bytesRead = fsIn.Read(buffer, 0, bufferLen);
                // The final pass writes zero bytes once Read returns 0, which adds nothing and
                // ends the loop.
                cs.Write(buffer, 0, bytesRead);
            } while (bytesRead != 0);

            // Closing cs writes the padded final block and also closes fsOut beneath it.
            cs.Close();
            fsIn.Close();
        }

        /// <summary>
        /// Decrypt specified data, using parameters provided
        /// </summary>        
        public static byte[] DecryptBytes(byte[] cipherData, byte[] Key, byte[] IV)
        {
            try
            {
                MemoryStream ms = new MemoryStream();
                Rijndael alg = Rijndael.Create();
                alg.Key = Key;
                alg.IV = IV;
                // A wrong key or IV usually surfaces as a CryptographicException from the padding
                // check when cs is closed, which the catch turns into a null result.
                CryptoStream cs = new CryptoStream(ms, alg.CreateDecryptor(), CryptoStreamMode.Write);
                cs.Write(cipherData, 0, cipherData.Length);
                cs.Close();
                byte[] decryptedData = ms.ToArray();
                return decryptedData;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return null;
        }

        /// <summary>
        /// Decrypt a string, using key derived from a password
        /// </summary>        
        public static string DecryptString(string cipherText, string Password)
        {
            try
            {
                byte[] cipherBytes = Convert.FromBase64String(cipherText);
                PasswordDeriveBytes pdb = new PasswordDeriveBytes(Password, Salt);
                byte[] decryptedData = DecryptBytes(cipherBytes, pdb.GetBytes(32), pdb.GetBytes(16));

                // A null result and an empty plaintext both come back as an empty string, so
                // callers cannot tell the two apart.
                if (decryptedData != null)
                    return System.Text.Encoding.Unicode.GetString(decryptedData);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return string.Empty;
        }

        /// <summary>
        /// Decrypt bytes, using key derived from a password
        /// </summary>
        public static byte[] DecryptBytes(byte[] cipherData, string Password)
        {
            PasswordDeriveBytes pdb = new PasswordDeriveBytes(Password, Salt);
            return DecryptBytes(cipherData, pdb.GetBytes(32), pdb.GetBytes(16));
        }

        /// <summary>
        /// Decrypt a file, using a key derived from a password
        /// </summary>        
        public static void DecryptFile(string fileIn, string fileOut, string Password)
        {
            FileStream fsIn = null;
            CryptoStream cs = null;
            FileStream fsOut = null;
            try
            {
                if (File.Exists(fileOut))
                    File.Delete(fileOut);

                fsIn = new FileStream(fileIn, FileMode.Open, FileAccess.Read);
                fsOut = new FileStream(fileOut, FileMode.OpenOrCreate, FileAccess.Write);
                PasswordDeriveBytes pdb = new PasswordDeriveBytes(Password, Salt);
                Rijndael alg = Rijndael.Create();
                alg.Key = pdb.GetBytes(32);
                alg.IV = pdb.GetBytes(16);
                // Same derivation order as EncryptFile, key first and IV second, so a file
                // decrypts only with the password it was encrypted with.
                cs = new CryptoStream(fsOut, alg.CreateDecryptor(), CryptoStreamMode.Write);

                int bufferLen = 4096;
                byte[] buffer = new byte[bufferLen];
                int bytesRead;

                do
                {
                    bytesRead = fsIn.Read(buffer, 0, bufferLen);
                    cs.Write(buffer, 0, bytesRead);
                } while (bytesRead != 0);

                cs.Close();
                fsIn.Close();

            }
            catch (CryptographicException cryptEx)
            {
                ErrorLogger.addToLog(cryptEx.StackTrace, cryptEx.Message);
                // A wrong password or corrupt data leaves no output file: the callers look for it.
                cs = null;
                // fsOut is disposed directly rather than through cs, releasing the file handle so
                // the following delete can succeed.
                if (fsOut != null)
                    fsOut.Dispose();
                if (File.Exists(fileOut))
                    File.Delete(fileOut);
            }
            catch (Exception ex)
            {
                // Other failures leave whatever was already written to fileOut in place, unlike
                // the cryptographic case.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            finally
            {
                if (fsIn != null)
                    fsIn.Dispose();
                // Disposing cs also closes fsOut, which is how the output file is released on the
                // success path and in the general catch.
                if (cs != null)
                    cs.Dispose();
            }
        }

    }
}
