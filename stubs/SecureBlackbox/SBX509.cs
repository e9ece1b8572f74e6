// Stand-in for SecureBlackbox's SBX509, SBCustomCertStorage and SBWinCertStorage: a certificate
// (loaded from a PFX/DER/PEM buffer with .NET's X509Certificate2), a certificate list kept in
// memory, and the system certificate stores (on Mono: its own Root/CA stores for the user or machine).
using System;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;
using SBCryptoProv;
using SBCustomCertStorage;
using SBTypes;

namespace SBX509
{
    public class TElX509Certificate
    {
        public TElX509Certificate() { }

        internal TElX509Certificate(X509Certificate certificate)
        {
            Use(new X509Certificate2(certificate));
        }

        /// <summary>The loaded certificate, with its private key when the buffer held one.</summary>
        internal X509Certificate2 Certificate { get; private set; }

        public int BelongsTo { get; set; }
        public bool CAAvailable { get; set; }
        public TElCustomCertStorage CertStorage { get; set; }
        public TElCustomCryptoProvider CryptoProvider { get; set; }
        public TElCustomCryptoProviderManager CryptoProviderManager { get; set; }
        public bool ReportErrorOnPartialLoad { get; set; }
        public byte[] SerialNumber { get; set; }
        public string StorageName { get; set; }
        public bool StrictMode { get; set; }
        public object Tag { get; set; }
        public bool UseUTF8 { get; set; }
        public DateTime ValidFrom { get; set; }
        public DateTime ValidTo { get; set; }
        public int Version { get; set; }

        public bool PrivateKeyExists
        {
            get { return Certificate != null && Certificate.HasPrivateKey; }
        }

        /// <summary>Loads a certificate from buffer[start..start+count) (PFX with password, DER or PEM).
        /// Returns 0 on success, else a non-zero error code.</summary>
        public int LoadFromBufferAuto(byte[] buffer, int start, int count, string password)
        {
            if (buffer == null || start < 0 || count <= 0 || start + count > buffer.Length)
                return 1;
            byte[] data = new byte[count];
            Array.Copy(buffer, start, data, 0, count);
            try
            {
                Use(new X509Certificate2(data, password, X509KeyStorageFlags.Exportable));
                return 0;
            }
            catch (System.Security.Cryptography.CryptographicException)
            {
                return 2;
            }
        }

        private void Use(X509Certificate2 certificate)
        {
            Certificate = certificate;
            SerialNumber = certificate.GetSerialNumber();
            ValidFrom = certificate.NotBefore.ToUniversalTime();
            ValidTo = certificate.NotAfter.ToUniversalTime();
            Version = certificate.Version;
        }
    }
}

namespace SBCustomCertStorage
{
    using SBX509;

    /// <summary>A list of certificates.</summary>
    public abstract class TElCustomCertStorage
    {
        public object CRL { get; set; }
        public TElCustomCryptoProviderManager CryptoProviderManager { get; set; }
        public int Options { get; set; }
        public object Tag { get; set; }

        /// <summary>The certificates the storage holds now.</summary>
        internal abstract IEnumerable<X509Certificate2> Certificates { get; }

        internal bool Contains(X509Certificate2 certificate)
        {
            foreach (X509Certificate2 c in Certificates)
                if (c.Thumbprint == certificate.Thumbprint)
                    return true;
            return false;
        }
    }

    public class TElMemoryCertStorage : TElCustomCertStorage
    {
        private readonly List<TElX509Certificate> _list = new List<TElX509Certificate>();

        public int Count
        {
            get { return _list.Count; }
        }

        public void Clear()
        {
            _list.Clear();
        }

        /// <summary>Adds a loaded certificate; without copyPrivateKey only its public part is kept.</summary>
        public void Add(TElX509Certificate certificate, bool copyPrivateKey)
        {
            if (certificate == null || certificate.Certificate == null)
                throw new ArgumentException("The certificate is not loaded.");
            _list.Add(copyPrivateKey ? certificate : new TElX509Certificate(new X509Certificate2(certificate.Certificate.RawData)));
        }

        internal override IEnumerable<X509Certificate2> Certificates
        {
            get
            {
                foreach (TElX509Certificate c in _list)
                    yield return c.Certificate;
            }
        }
    }
}

namespace SBWinCertStorage
{
    using SBCustomCertStorage;

    /// <summary>The system certificate stores (trusted roots and intermediate CAs) of the user or machine.</summary>
    public class TElWinCertStorage : TElCustomCertStorage
    {
        public TSBStorageAccessType AccessType { get; set; }
        public TElCustomCryptoProvider CryptoProvider { get; set; }
        public TSBStorageProviderType Provider { get; set; }
        public bool ReadOnly { get; set; }
        public TSBStorageType StorageType { get; set; }
        public bool TryCurrentUser { get; set; }

        internal override IEnumerable<X509Certificate2> Certificates
        {
            get
            {
                var locations = new List<StoreLocation>();
                if (AccessType == TSBStorageAccessType.atCurrentUser || TryCurrentUser)
                    locations.Add(StoreLocation.CurrentUser);
                // Every access type other than atCurrentUser, including atCurrentService and
                // atUsers, reads the LocalMachine stores in this stub, whereas SecureBlackbox
                // opens the Windows system-store location that each access type names.
                if (AccessType != TSBStorageAccessType.atCurrentUser)
                    locations.Add(StoreLocation.LocalMachine);
                var result = new List<X509Certificate2>();
                foreach (StoreLocation location in locations)
                    foreach (StoreName name in new[] { StoreName.Root, StoreName.CertificateAuthority })
                        result.AddRange(Read(name, location));
                return result;
            }
        }

        internal static IEnumerable<X509Certificate2> Read(StoreName name, StoreLocation location)
        {
            var store = new X509Store(name, location);
            try
            {
                store.Open(OpenFlags.ReadOnly | OpenFlags.OpenExistingOnly);
                var list = new List<X509Certificate2>();
                foreach (X509Certificate2 c in store.Certificates)
                    list.Add(c);
                return list;
            }
            catch (System.Security.Cryptography.CryptographicException)
            {
                return new X509Certificate2[0]; // no such store on this machine
            }
            finally
            {
                store.Close();
            }
        }
    }
}
