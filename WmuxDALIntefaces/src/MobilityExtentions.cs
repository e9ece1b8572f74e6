/*
 * Extension checks telling whether a mobility device's MobilityType equals the shared Mobile or
 * Nomadic constant.
 */
namespace WmuxDALIntefaces
{
    public static class MobilityExtentions
    {
        public static bool IsMobilTypeMobile(this IMobilityDevice cpe) { return cpe.MobilityType == WmuxCommonCS.BLConsts.MobilityTypes.Mobile; }
        public static bool IsMobilTypeNomadic(this IMobilityDevice cpe) { return cpe.MobilityType == WmuxCommonCS.BLConsts.MobilityTypes.Nomadic; }
    }
}
