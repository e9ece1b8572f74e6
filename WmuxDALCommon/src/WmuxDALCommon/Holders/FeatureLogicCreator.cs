/*
 * Picks the feature-logic object for a software feature: RADIUS accounting and EAP-SIM
 * authentication both get SwFeatureLogicSupportRadiusAccounting, and every other feature gets
 * SwFeatureLogic, each built with the given swChar.
 */
namespace WmuxDALCommon.Holders
{
    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Interfaces;

    using Caliburn.Micro;

    public class FeatureLogicCreator
    {
        public static ISwFeatureLogic Create(SwFeature feature, char swChar)
        {
            ISwFeatureLogic retVal;
            switch (feature)
            {
                case SwFeature.FeatureRADIUSAccounting:
                case SwFeature.FeatureEAPSIMAuthentication:
                    retVal = new SwFeatureLogicSupportRadiusAccounting(swChar);
                    break;
                default:
                    retVal = new SwFeatureLogic(swChar);
                    break;
            }

            return retVal;
        }
    }
}
