// Stand-in for Dart.Snmp (see Dart.Snmp.csproj): namespace Dart.Snmp.OID (012 imports it), holding the
// object identifiers of the user-based security statistics that v3 reports carry (RFC 3414).
namespace Dart.Snmp.OID
{
    public static class Usm
    {
        public const string UnsupportedSecLevels = "1.3.6.1.6.3.15.1.1.1";
        public const string NotInTimeWindows = "1.3.6.1.6.3.15.1.1.2";
        public const string UnknownUserNames = "1.3.6.1.6.3.15.1.1.3";
        public const string UnknownEngineIds = "1.3.6.1.6.3.15.1.1.4";
        public const string WrongDigests = "1.3.6.1.6.3.15.1.1.5";
        public const string DecryptionErrors = "1.3.6.1.6.3.15.1.1.6";
    }
}
