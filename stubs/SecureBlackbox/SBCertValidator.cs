// Stand-in for SecureBlackbox's SBCertValidator (TElX509CertificateValidator): checks a TLS
// server certificate against the system's trusted roots, its dates and the host it was reached at,
// with .NET's X509Chain. Revocation (CRL/OCSP) is not checked: there is no network to ask.
using System;
using System.Collections.Generic;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using SBCustomCertStorage;
using SBTypes;
using SBWinCertStorage;
using SBX509;

namespace SBCertValidator
{
    public class TElX509CertificateValidator
    {
        // Bits of the reason value.
        public const int vrBadData = 1;
        public const int vrInvalidDates = 2;
        public const int vrUnknownCA = 4;
        public const int vrIdentityMismatch = 8;
        public const int vrSelfSigned = 16;

        private readonly List<X509Certificate2> _trusted = new List<X509Certificate2>();
        private readonly List<X509Certificate2> _intermediate = new List<X509Certificate2>();

        /// <summary>Loads the trusted roots and the intermediate CAs of the user's and the machine's stores.</summary>
        public void InitializeWinStorages()
        {
            _trusted.Clear();
            _intermediate.Clear();
            foreach (StoreLocation location in new[] { StoreLocation.CurrentUser, StoreLocation.LocalMachine })
            {
                _trusted.AddRange(TElWinCertStorage.Read(StoreName.Root, location));
                _intermediate.AddRange(TElWinCertStorage.Read(StoreName.CertificateAuthority, location));
            }
        }

        /// <summary>
        /// This stub ignores completeChainValidation and resetCertificateCache: the chain is always
        /// built in full with .NET's X509Chain, and no certificate cache is kept between calls,
        /// whereas SecureBlackbox uses these two arguments to choose whether the whole chain is
        /// validated and whether its cache is cleared.
        /// </summary>
        public void ValidateForSSL(TElX509Certificate certificate, string domainName, string ipAddress, TSBHostRole hostRole,
            TElCustomCertStorage additionalCertificates, bool completeChainValidation, bool resetCertificateCache,
            DateTime validityMoment, ref TSBCertificateValidity validity, ref int reason)
        {
            reason = 0;
            X509Certificate2 cert = certificate == null ? null : certificate.Certificate;
            if (cert == null)
            {
                reason = vrBadData;
                validity = TSBCertificateValidity.cvInvalid;
                return;
            }
            if (validityMoment < cert.NotBefore.ToUniversalTime() || validityMoment > cert.NotAfter.ToUniversalTime())
                reason |= vrInvalidDates;
            if (hostRole != TSBHostRole.hrClient && !MatchesHost(cert, domainName, ipAddress))
                reason |= vrIdentityMismatch;

            bool selfSigned = cert.Subject == cert.Issuer;
            if (!IsTrustedChain(cert, additionalCertificates))
                reason |= selfSigned ? vrSelfSigned : vrUnknownCA;

            if (reason == 0)
                validity = TSBCertificateValidity.cvOk;
            else if (reason == vrSelfSigned)
                validity = TSBCertificateValidity.cvSelfSigned;
            else
                validity = TSBCertificateValidity.cvInvalid;
        }

        private bool IsTrustedChain(X509Certificate2 cert, TElCustomCertStorage additionalCertificates)
        {
            using (var chain = new X509Chain())
            {
                chain.ChainPolicy.RevocationMode = X509RevocationMode.NoCheck;
                chain.ChainPolicy.VerificationFlags = X509VerificationFlags.AllowUnknownCertificateAuthority;
                foreach (X509Certificate2 c in _intermediate) chain.ChainPolicy.ExtraStore.Add(c);
                foreach (X509Certificate2 c in _trusted) chain.ChainPolicy.ExtraStore.Add(c);
                if (additionalCertificates != null)
                    foreach (X509Certificate2 c in additionalCertificates.Certificates) chain.ChainPolicy.ExtraStore.Add(c);
                chain.Build(cert);
                foreach (X509ChainStatus status in chain.ChainStatus)
                    if (status.Status != X509ChainStatusFlags.UntrustedRoot && status.Status != X509ChainStatusFlags.PartialChain
                        && status.Status != X509ChainStatusFlags.NoError)
                        return false;
                if (chain.ChainElements.Count == 0)
                    return false;
                X509Certificate2 root = chain.ChainElements[chain.ChainElements.Count - 1].Certificate;
                return _trusted.Exists(t => t.Thumbprint == root.Thumbprint);
            }
        }

        /// <summary>True when the address or host name is among the certificate's subject
        /// alternative names or is its common name.</summary>
        private static bool MatchesHost(X509Certificate2 cert, string domainName, string ipAddress)
        {
            var names = new List<string> { cert.GetNameInfo(X509NameType.SimpleName, false) };
            var addresses = new List<IPAddress>();
            foreach (X509Extension ext in cert.Extensions)
                if (ext.Oid.Value == "2.5.29.17") // subject alternative name
                    ReadAlternativeNames(ext.RawData, names, addresses);
            foreach (string host in new[] { domainName, ipAddress })
            {
                if (string.IsNullOrEmpty(host)) continue;
                IPAddress ip;
                if (IPAddress.TryParse(host, out ip))
                {
                    if (addresses.Contains(ip) || names.Contains(ip.ToString())) return true;
                    continue;
                }
                foreach (string name in names)
                    if (!string.IsNullOrEmpty(name) && (string.Equals(name, host, StringComparison.OrdinalIgnoreCase)
                        || name.StartsWith("*.") && host.EndsWith(name.Substring(1), StringComparison.OrdinalIgnoreCase)))
                        return true;
            }
            return false;
        }

        /// <summary>Reads the DER SEQUENCE of GeneralName: [2] dNSName and [7] iPAddress.</summary>
        private static void ReadAlternativeNames(byte[] der, List<string> names, List<IPAddress> addresses)
        {
            int pos = 0;
            if (der.Length < 2 || der[pos++] != 0x30) return;
            int end = ReadLength(der, ref pos) + pos;
            while (pos < end && pos < der.Length)
            {
                byte tag = der[pos++];
                int length = ReadLength(der, ref pos);
                if (length < 0 || pos + length > der.Length) return;
                if (tag == 0x82)
                    names.Add(System.Text.Encoding.ASCII.GetString(der, pos, length));
                else if (tag == 0x87 && (length == 4 || length == 16))
                {
                    byte[] ip = new byte[length];
                    Array.Copy(der, pos, ip, 0, length);
                    addresses.Add(new IPAddress(ip));
                }
                pos += length;
            }
        }

        private static int ReadLength(byte[] der, ref int pos)
        {
            if (pos >= der.Length) return -1;
            int first = der[pos++];
            if (first < 0x80) return first;
            int length = 0;
            for (int i = 0; i < (first & 0x7f); i++)
            {
                if (pos >= der.Length) return -1;
                length = (length << 8) | der[pos++];
            }
            return length;
        }
    }
}
