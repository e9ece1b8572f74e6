// Stand-in for SecureBlackbox's SBUtils, SBRandom, SBHTTPCRL and SBHTTPOCSPClient globals: the
// licence key, the random generator and the revocation-retriever registrations that 003 calls.
using System.Security.Cryptography;

namespace SBUtils
{
    public static class __Global
    {
        /// <summary>The key the library was given; the stand-in has no licence of its own to check.</summary>
        public static string LicenseKey { get; private set; }

        public static void SetLicenseKey(string key)
        {
            LicenseKey = key;
        }
    }
}

namespace SBRandom
{
    public static class __Global
    {
        /// <summary>Fills the first count bytes of buffer with cryptographic random bytes.</summary>
        public static void SBRndGenerate(ref byte[] buffer, int count)
        {
            byte[] random = new byte[count];
            using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
                rng.GetBytes(random);
            System.Array.Copy(random, buffer, count);
        }
    }
}

namespace SBHTTPCRL
{
    public static class __Global
    {
        /// <summary>Set once CRL retrieval is asked for; this stand-in checks no revocation (no network here).</summary>
        public static bool Registered { get; private set; }

        public static void RegisterHTTPCRLRetrieverFactory()
        {
            Registered = true;
        }
    }
}

namespace SBHTTPOCSPClient
{
    public static class __Global
    {
        /// <summary>Set once OCSP is asked for; this stand-in checks no revocation (no network here).</summary>
        public static bool Registered { get; private set; }

        public static void RegisterHTTPOCSPClientFactory()
        {
            Registered = true;
        }
    }
}
