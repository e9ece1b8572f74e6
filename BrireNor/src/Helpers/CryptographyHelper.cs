using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;

namespace BrireNor.Helpers
{
	///<summary>
	/// Static utility class for encrypting/decrypting files for given passwords using
	/// the AES encryption algorithm. Methods accept both a source and target file path
	/// and read/generate using file stream.
	///</summary>
	internal class CryptographyHelper
	{
		
		/// <summary>
		/// Derives a key & initialization vector (IV) from the given pass phrase and random
		/// salt data. This methods uses an iterative method, applying the MD5 hash a number
		/// of times to derive the key. Because this is a one-way hash, a brute force attempt
		/// would be required for each iteration to find a possible source bytes for the hash.
		/// Applying the hash iteratively complicates the process for an attacker.
		/// </summary>
		/// <param name="passphrase">Password used for the key (must match when encrypting & decrypting).</param>
		/// <param name="salt">Random salt data - recommend an 8-byte salt length.</param>
		/// <param name="key">Output parameter for the derived key.</param>
		/// <param name="iv">Output parameter for the derived IV.</param>
		private static void DeriveKeyAndIV(string passphrase, byte[] salt, out byte[] key, out byte[] iv)
		{
			// no salt means an empty salt
			salt = salt ?? new byte[0];

			// generate a key from a random salt
			List<byte> ltHashes = new List<byte>(48);

			byte[] ltPassword = Encoding.UTF8.GetBytes(passphrase);
			byte[] ltHash = new byte[0];

			MD5 ltMd5 = MD5.Create();

			// loop until we have enough hashes to produce a key & iv
			bool ltComplete = false;
			while (!ltComplete)
			{
				// combine the last hash, password & salt
				int ltSize = ltHash.Length + ltPassword.Length + salt.Length;
				byte[] ltCombined = new byte[ltSize];

				// copy hash, password & salt into combined
				Buffer.BlockCopy(ltHash, 0, ltCombined, 0, ltHash.Length);
				Buffer.BlockCopy(ltPassword, 0, ltCombined, ltHash.Length, ltPassword.Length);
				Buffer.BlockCopy(salt, 0, ltCombined, ltHash.Length + ltPassword.Length, salt.Length);

				// hash combined & salt
				ltHash = ltMd5.ComputeHash(ltCombined);

				// append the hash to our key/IV
				ltHashes.AddRange(ltHash);

				// completed when we have enough data
				if (ltHashes.Count >= 48) { ltComplete = true; }
			}

			// split the key & iv from the total hashes we created
			key = new byte[32];
			iv = new byte[16];
			ltHashes.CopyTo(0, key, 0, 32);
			ltHashes.CopyTo(32, iv, 0, 16);

			// cleanup
			ltMd5.Clear();
			ltMd5 = null;
		}

		/// <summary>
		/// Decrypts the contents of one file into another. If the file was
		/// encrypted with password it will require the same password for
		/// decrypting - otherwise the file won't decrypt or it will be empty.
		/// </summary>
		/// <param name="fileIn">The path to the source (encrpyted) file.</param>
		/// <param name="fileOut">The path the decrypted content will be written to.</param>
		/// <param name="password">The matching password used for encrypting.</param>
		/// <remarks>
		/// This method will not encrypt/decrypt a file in place - therefore the
		/// output of the source file content shouldn't match the path of the source
		/// file. Pass in another file path in to the fileOut parameter to resolve
		/// it. Beyond that, after the encrypted content is read into the byte buffer
		/// the first time, the source file could be safely removed and/or replaced.
		/// </remarks>
		public static void DecryptFile(string fileIn, string fileOut, string password)
		{
			// remove any existing output file
			if (File.Exists(fileOut)) { File.Delete(fileOut); }

			// read all bytes for the encrypted file
			byte[] ltEncryptedBytes = File.ReadAllBytes(fileIn);

			// search the file for the magic bytes (to see if we should look for a salt)
			bool ltMatch = false;
			byte[] ltSalt = null;
			if (ltEncryptedBytes.Length > 16)
			{
				// check for the salt (magic "Salted__")
				byte[] ltSaltedMagic = Encoding.UTF8.GetBytes("Salted__");
				byte[] ltTestBytes = new byte[8];
				Buffer.BlockCopy(ltEncryptedBytes, 0, ltTestBytes, 0, ltSaltedMagic.Length);

				if (ltTestBytes.SequenceEqual(ltSaltedMagic))
				{
					ltMatch = true;

					// extract the salt
					ltSalt = new byte[8];
					Buffer.BlockCopy(ltEncryptedBytes, 8, ltSalt, 0, 8);
				}
			}

			// chop off the header so we're left with just the content ... 
			byte[] ltCipherBytes = null;
			if (ltMatch)
			{
				int ltLength = ltEncryptedBytes.Length - 16;
				ltCipherBytes = new byte[ltLength];
				Buffer.BlockCopy(ltEncryptedBytes, 16, ltCipherBytes, 0, ltLength);
			}
			else
			{
				// no salt header was found (set the salt to null)
				ltSalt = null;

				// just use the bytes if no "salt" was found (openssl compatibility)
				ltCipherBytes = ltEncryptedBytes;
			}

			// derive the key/iv
			DeriveKeyAndIV(password, ltSalt, out byte[] ltKey, out byte[] ltIV);

			// create the decryption
			var ltCipher = new RijndaelManaged
			{
				Mode = CipherMode.CBC,
				Padding = PaddingMode.PKCS7,
				KeySize = 256,
				BlockSize = 128,
				Key = ltKey,
				IV = ltIV
			};

			// decrypt the bytes
			ICryptoTransform ltDecryptor = ltCipher.CreateDecryptor();

			// decrypt the content
			byte[] ltDecrypted = ltDecryptor.TransformFinalBlock(ltCipherBytes, 0, ltCipherBytes.Length);

			// output to the file
			File.WriteAllBytes(fileOut, ltDecrypted);
		}
		

		/// <summary>
		/// Encrypts the contents of one file into another. The same
		/// password used for encrypting this file will need to be used
		/// for decrypting. Use the DecryptFile method for this purpose.
		/// </summary>
		/// <param name="fileIn">>The path to the source (plaintext) file.</param>
		/// <param name="fileOut">The path the encrypted content will be written to.</param>
		/// <param name="password">The password that will be used for encrypting.</param>
		/// <remarks>
		/// This method will not encrypt/decrypt a file in place - therefore the
		/// output of the source file content shouldn't match the path of the source
		/// file. Pass in another file path in to the fileOut parameter to resolve
		/// it. Beyond that, after the encrypted content is read into the byte buffer
		/// the first time, the source file could be safely removed and/or replaced.
		/// </remarks>
		public static void EncryptFile(string fileIn, string fileOut, string password)
		{
			// remove any existing output file
			if (File.Exists(fileOut)) { File.Delete(fileOut); }

			// input & output streams
			var ltInStream = new FileStream(fileIn, FileMode.Open, FileAccess.Read);
			var ltOutStream = new FileStream(fileOut, FileMode.OpenOrCreate, FileAccess.Write);

			// create a salt for this file (this is prepended to the file)
			var ltSalt = new byte[8];
			var ltRandom = new RNGCryptoServiceProvider();
			ltRandom.GetNonZeroBytes(ltSalt);

			// derive a key (using the salt)
			DeriveKeyAndIV(password, ltSalt, out byte[] ltKey, out byte[] lsIV);

			// create a prefix for encrypted output which holds the salt
			var ltPrefix = new byte[ltSalt.Length + 8];
			Buffer.BlockCopy(Encoding.ASCII.GetBytes("Salted__"), 0, ltPrefix, 0, 8);
			Buffer.BlockCopy(ltSalt, 0, ltPrefix, 8, ltSalt.Length);

			// write the salt prefix to the target file
			ltOutStream.Write(ltPrefix, 0, ltPrefix.Length);

			// start the encryption engine
			var ltAlg = Rijndael.Create();
			ltAlg.Mode = CipherMode.CBC;
			ltAlg.Key = ltKey;
			ltAlg.IV = lsIV;

			// setup the cypto stream for encrypting
			var ltCryptoStream = new CryptoStream(ltOutStream, ltAlg.CreateEncryptor(), CryptoStreamMode.Write);

			// read & encrypt the file in chunks
			int ltChunkSize = 4096;
			byte[] ltBuffer = new byte[ltChunkSize];
			int ltBytesRead;
			do
			{
				// read a chunk of bytes
				ltBytesRead = ltInStream.Read(ltBuffer, 0, ltChunkSize);

				// write the encrypted data to the output file
				ltCryptoStream.Write(ltBuffer, 0, ltBytesRead);
			} while (ltBytesRead != 0);

			// allow the crypto stream to complete on close
			ltCryptoStream.Close();
			ltInStream.Close();
		}
	}
}
