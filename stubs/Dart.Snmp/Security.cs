// Stand-in for Dart.Snmp (see Dart.Snmp.csproj): SNMPv3 user-based security (RFC 3414) - the security
// parameters of a message, a user's passwords, the authoritative engine, and the USM key, digest and
// privacy work (HMAC-MD5-96, HMAC-SHA-96; DES-CBC, AES-128-CFB (RFC 3826), AES-192-CFB).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Threading;

namespace Dart.Snmp
{
    /// <summary>
    /// Authentication protocol. The callers use both spellings. Des stands for the second choice of
    /// the manager's authentication setting (MD5 or "DES"), which 012's other path (SNMPManagerSwu)
    /// turns into SHA-1, so it is SHA-1 here too.
    /// </summary>
    public enum AuthenticationProtocol
    {
        None = 0,
        MD5 = 1,
        SHA1 = 2,
        Md5 = MD5,
        Sha1 = SHA1,
        Des = SHA1
    }

    /// <summary>Privacy protocol; the callers use both spellings, Aes being AES-128.</summary>
    public enum PrivacyProtocol
    {
        None = 0,
        DES = 1,
        AES128 = 2,
        Aes192 = 3,
        Des = DES,
        Aes128 = AES128,
        Aes = AES128
    }

    /// <summary>The v3 security parameters of a message.</summary>
    public class Security
    {
        public Security()
        {
            Username = string.Empty;
            ContextName = new byte[0];
            EngineId = new byte[0];
        }

        public string Username { get; set; }

        /// <summary>Empty for no authentication.</summary>
        public string AuthenticationPassword { get; set; }

        public AuthenticationProtocol AuthenticationProtocol { get; set; }

        /// <summary>Empty for no privacy.</summary>
        public string PrivacyPassword { get; set; }

        public PrivacyProtocol PrivacyProtocol { get; set; }

        public byte[] ContextName { get; set; }

        /// <summary>The authoritative engine; empty lets the manager discover it.</summary>
        public byte[] EngineId { get; set; }

        public int EngineBoots { get; set; }

        public int EngineTime { get; set; }

        internal bool Authenticates
        {
            get { return !string.IsNullOrEmpty(AuthenticationPassword) && AuthenticationProtocol != AuthenticationProtocol.None; }
        }

        internal bool Encrypts
        {
            get { return Authenticates && !string.IsNullOrEmpty(PrivacyPassword) && PrivacyProtocol != PrivacyProtocol.None; }
        }
    }

    /// <summary>A v3 user's passwords and protocols.</summary>
    public class Passwords
    {
        public Passwords(string authenticationPassword, AuthenticationProtocol authenticationProtocol, string privacyPassword, PrivacyProtocol privacyProtocol)
        {
            AuthenticationPassword = authenticationPassword;
            AuthenticationProtocol = authenticationProtocol;
            PrivacyPassword = privacyPassword;
            PrivacyProtocol = privacyProtocol;
        }

        public string AuthenticationPassword { get; set; }

        public AuthenticationProtocol AuthenticationProtocol { get; set; }

        public string PrivacyPassword { get; set; }

        public PrivacyProtocol PrivacyProtocol { get; set; }
    }

    /// <summary>The local SNMP engine, authoritative for what it receives (requests, informs): its id,
    /// boots and time, and its users.</summary>
    public class Engine
    {
        private static readonly RandomNumberGenerator Random = RandomNumberGenerator.Create();
        private readonly Stopwatch _clock = Stopwatch.StartNew();
        private readonly Dictionary<string, int> _counters = new Dictionary<string, int>();

        public Engine()
        {
            // RFC 3411 engine id: enterprise 0 with the "octets" format and eight random bytes.
            var id = new byte[13];
            id[0] = 0x80;
            id[4] = 0x05;
            var random = new byte[8];
            Random.GetBytes(random);
            Buffer.BlockCopy(random, 0, id, 5, 8);
            Id = id;
            Boots = 1;
            Users = new Dictionary<string, Passwords>();
        }

        public byte[] Id { get; set; }

        public int Boots { get; set; }

        /// <summary>Seconds since the engine started.</summary>
        public int Time { get { return (int)(_clock.ElapsedMilliseconds / 1000); } }

        /// <summary>User name to passwords.</summary>
        public Dictionary<string, Passwords> Users { get; private set; }

        internal uint Count(string statistic)
        {
            lock (_counters)
            {
                int value;
                _counters.TryGetValue(statistic, out value);
                _counters[statistic] = ++value;
                return (uint)value;
            }
        }
    }

    /// <summary>USM keys, digests and privacy.</summary>
    internal static class Usm
    {
        public const int DigestLength = 12;
        private static readonly Dictionary<string, byte[]> KeyCache = new Dictionary<string, byte[]>();
        private static long _salt = DateTime.UtcNow.Ticks;

        private static HashAlgorithm Hash(AuthenticationProtocol protocol)
        {
            return protocol == AuthenticationProtocol.SHA1 ? (HashAlgorithm)SHA1.Create() : MD5.Create();
        }

        /// <summary>RFC 3414 A.2: the password stretched to 1 MB and hashed, then localized to the engine.</summary>
        public static byte[] LocalizedKey(string password, AuthenticationProtocol protocol, byte[] engineId)
        {
            var cacheKey = (int)protocol + "|" + password + "|" + BitConverter.ToString(engineId);
            lock (KeyCache)
            {
                byte[] cached;
                if (KeyCache.TryGetValue(cacheKey, out cached)) return cached;
            }
            var pwd = Encoding.UTF8.GetBytes(password);
            if (pwd.Length == 0) throw new ArgumentException("Empty SNMPv3 password.");
            byte[] ku;
            using (var hash = Hash(protocol))
            {
                var block = new byte[64];
                var index = 0;
                for (var count = 0; count < 1048576; count += 64)
                {
                    for (var i = 0; i < 64; i++) block[i] = pwd[index++ % pwd.Length];
                    hash.TransformBlock(block, 0, 64, null, 0);
                }
                hash.TransformFinalBlock(new byte[0], 0, 0);
                ku = hash.Hash;
            }
            byte[] kul;
            using (var hash = Hash(protocol))
            {
                kul = hash.ComputeHash(Ber.Concat(ku, engineId, ku));
            }
            lock (KeyCache)
            {
                KeyCache[cacheKey] = kul;
            }
            return kul;
        }

        /// <summary>HMAC-MD5-96 / HMAC-SHA-96 of the whole message (its digest field zeroed).</summary>
        public static byte[] Digest(AuthenticationProtocol protocol, byte[] key, byte[] message)
        {
            using (var hmac = protocol == AuthenticationProtocol.SHA1 ? (HMAC)new HMACSHA1(key) : new HMACMD5(key))
            {
                return hmac.ComputeHash(message).Take(DigestLength).ToArray();
            }
        }

        /// <summary>The privacy key, lengthened for AES-192 by appending hashes of the key (the key
        /// extension of the Blumenthal draft for AES-192/256 USM).</summary>
        private static byte[] PrivacyKey(Security security, byte[] engineId, int length)
        {
            var key = LocalizedKey(security.PrivacyPassword, security.AuthenticationProtocol, engineId);
            var result = key;
            while (result.Length < length)
            {
                using (var hash = Hash(security.AuthenticationProtocol))
                {
                    key = hash.ComputeHash(key);
                }
                result = Ber.Concat(result, key);
            }
            return result.Take(length).ToArray();
        }

        public static byte[] Encrypt(Security security, byte[] engineId, int boots, int time, byte[] plain, out byte[] privParams)
        {
            var salt = BitConverter.GetBytes(Interlocked.Increment(ref _salt));
            if (BitConverter.IsLittleEndian) Array.Reverse(salt);
            if (security.PrivacyProtocol == PrivacyProtocol.DES)
            {
                var key = PrivacyKey(security, engineId, 16);
                Buffer.BlockCopy(BigEndian(boots), 0, salt, 0, 4);
                privParams = salt;
                var padded = new byte[(plain.Length + 7) / 8 * 8];
                Buffer.BlockCopy(plain, 0, padded, 0, plain.Length);
                using (var des = DES.Create())
                {
                    des.Mode = CipherMode.CBC;
                    des.Padding = PaddingMode.None;
                    using (var encryptor = des.CreateEncryptor(key.Take(8).ToArray(), DesIv(key, salt)))
                    {
                        return encryptor.TransformFinalBlock(padded, 0, padded.Length);
                    }
                }
            }
            privParams = salt;
            var aesKey = PrivacyKey(security, engineId, security.PrivacyProtocol == PrivacyProtocol.Aes192 ? 24 : 16);
            return AesCfb(aesKey, AesIv(boots, time, salt), plain);
        }

        public static byte[] Decrypt(Security security, byte[] engineId, int boots, int time, byte[] cipher, byte[] privParams)
        {
            if (privParams.Length != 8) throw new CryptographicException("Bad privacy parameters.");
            if (security.PrivacyProtocol == PrivacyProtocol.DES)
            {
                if (cipher.Length % 8 != 0) throw new CryptographicException("DES data is not a whole number of blocks.");
                var key = PrivacyKey(security, engineId, 16);
                using (var des = DES.Create())
                {
                    des.Mode = CipherMode.CBC;
                    des.Padding = PaddingMode.None;
                    using (var decryptor = des.CreateDecryptor(key.Take(8).ToArray(), DesIv(key, privParams)))
                    {
                        return decryptor.TransformFinalBlock(cipher, 0, cipher.Length);
                    }
                }
            }
            var aesKey = PrivacyKey(security, engineId, security.PrivacyProtocol == PrivacyProtocol.Aes192 ? 24 : 16);
            return AesCfb(aesKey, AesIv(boots, time, privParams), cipher, false);
        }

        private static byte[] DesIv(byte[] key, byte[] salt)
        {
            var iv = new byte[8];
            for (var i = 0; i < 8; i++) iv[i] = (byte)(key[8 + i] ^ salt[i]);
            return iv;
        }

        private static byte[] AesIv(int boots, int time, byte[] salt)
        {
            return Ber.Concat(BigEndian(boots), BigEndian(time), salt);
        }

        private static byte[] BigEndian(int value)
        {
            return new[] { (byte)(value >> 24), (byte)(value >> 16), (byte)(value >> 8), (byte)value };
        }

        /// <summary>AES in 128-bit cipher feedback mode, built on the block cipher.</summary>
        private static byte[] AesCfb(byte[] key, byte[] iv, byte[] input, bool encrypt = true)
        {
            var output = new byte[input.Length];
            using (var aes = Aes.Create())
            {
                aes.Mode = CipherMode.ECB;
                aes.Padding = PaddingMode.None;
                using (var block = aes.CreateEncryptor(key, null))
                {
                    var feedback = (byte[])iv.Clone();
                    var stream = new byte[16];
                    for (var offset = 0; offset < input.Length; offset += 16)
                    {
                        block.TransformBlock(feedback, 0, 16, stream, 0);
                        var n = Math.Min(16, input.Length - offset);
                        for (var i = 0; i < n; i++) output[offset + i] = (byte)(input[offset + i] ^ stream[i]);
                        if (n == 16) Buffer.BlockCopy(encrypt ? output : input, offset, feedback, 0, 16);
                    }
                }
            }
            return output;
        }
    }
}
