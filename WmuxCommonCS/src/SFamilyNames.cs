/*
 * Holds eight string fields, one per family name, and all of them are null in a default instance.
 */
namespace WmuxCommonCS
{
    #region Structures
    public struct SFamilyNames
    {
        public string Access;
        public string VsAccess;
        public string WL1000;
        public string EVNELIA2000;
        public string GSS;
        public string EVNELIA5000;
        public string EVNELIA5000Jet;
        public string EVNELIA5000JetPtp;
    }
    #endregion
}
