// Missing piece of the project, written from its callers (CAESCrypto): the AES block cipher with
// a fixed key, one 16-byte block at a time (FIPS-197, no chaining, no padding).
using System;
using System.Security.Cryptography;

namespace WmuxCommonCS
{
    public class CAES
    {
        public enum KeySize { Bits128 = 128, Bits192 = 192, Bits256 = 256 }

        private const int BLOCK_SIZE = 16;
        private readonly ICryptoTransform m_encryptor;
        private readonly ICryptoTransform m_decryptor;

        /// <summary>
        /// The key must hold at least keySize / 8 bytes; only that many are used.
        /// </summary>
        public CAES(KeySize keySize, byte[] keyBytes)
        {
            byte[] key = new byte[(int)keySize / 8];
            Array.Copy(keyBytes, key, key.Length);
            Aes aes = Aes.Create();
            aes.Mode = CipherMode.ECB;
            aes.Padding = PaddingMode.None;
            aes.KeySize = (int)keySize;
            aes.Key = key;
            m_encryptor = aes.CreateEncryptor();
            m_decryptor = aes.CreateDecryptor();
        }

        /// <summary>
        /// Encrypts the first 16 bytes of input into the first 16 bytes of output.
        /// </summary>
        public void Cipher(byte[] input, byte[] output)
        {
            lock (m_encryptor)
            {
                m_encryptor.TransformBlock(input, 0, BLOCK_SIZE, output, 0);
            }
        }

        /// <summary>
        /// Decrypts the first 16 bytes of input into the first 16 bytes of output.
        /// </summary>
        public void InvCipher(byte[] input, byte[] output)
        {
            lock (m_decryptor)
            {
                m_decryptor.TransformBlock(input, 0, BLOCK_SIZE, output, 0);
            }
        }
    }
}
