/*
 * Base for query builders that pick which MIB attributes apply to a device. UpdateQuery stores the
 * device type, release mask and software feature map in static fields shared by every instance of
 * every subclass. GetFilteredAttributes reads those fields, so UpdateQuery must run before any
 * filtering. Each subclass fills a query map in FillQuery. The instance _attributes map, which a
 * subclass must assign, is then edited by name through AddAttribute, UpdateAtrributesIndexes and
 * UpdateAttributesActivation.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections.Extensions;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public abstract class TypeQueryBase : ITypeQueryBase
    {
        // constants declaration
        protected const MibDeviceTypes ALL_TYPES = MibDeviceTypes.BtsPtp |
                                                 MibDeviceTypes.BtsPtpRemote |
                                                 MibDeviceTypes.BtsSector |
                                                 MibDeviceTypes.CpeRemoteSector |
                                                 MibDeviceTypes.CpePtp |
                                                 MibDeviceTypes.CpePtpRemote |
                                                 MibDeviceTypes.CpeDirectSector | 
                                                 MibDeviceTypes.Gsu |
                                                 MibDeviceTypes.Isu|
                                                 MibDeviceTypes.BtsUpload;

        /// <summary>
        /// Unlike ALL_TYPES, this set leaves out the two remote PTP types, Gsu and Isu.
        /// </summary>
        protected const MibDeviceTypes ALL_MP_TYPES = MibDeviceTypes.BtsPtp |
                                                 MibDeviceTypes.BtsSector |
                                                 MibDeviceTypes.CpeRemoteSector |
                                                 MibDeviceTypes.CpePtp |
                                                 MibDeviceTypes.CpeDirectSector |
                                                 MibDeviceTypes.BtsUpload;

        /// <summary>
        /// Includes Osu, which ALL_TYPES lacks.
        /// </summary>
        protected const MibDeviceTypes ALL_SYNC_TYPES = MibDeviceTypes.Gsu | 
                                                        MibDeviceTypes.Isu |
                                                        MibDeviceTypes.Osu;

        protected const MibDeviceTypes ALL_CPES_TYPES = MibDeviceTypes.CpeRemoteSector |
                                              MibDeviceTypes.CpePtp |
                                              MibDeviceTypes.CpeDirectSector;

        protected const MibDeviceTypes ALL_SWU_TYPES = MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu;

        protected const MibDeviceTypes ALL_DETECTION_TYPES = MibDeviceTypes.DetectionBts |
                                                             MibDeviceTypes.DetectionCpe |
                                                             MibDeviceTypes.DetectionOld;

        /// <summary>
        /// Null until a subclass assigns it. While it is null, AddAttribute does nothing, but the
        /// two Update methods below need it set.
        /// </summary>
        protected Dictionary<string,CMibAttribute>  _attributes;
            
        /// <summary>
        /// Static, so the last UpdateQuery call governs filtering for every subclass.
        /// </summary>
        static MibDeviceTypes       _deviceType;
        static long                 _supportedReleaseMask;

        static Dictionary<SwFeature, SwFeatureLogic>    _swCapabilityFeatures;


        public abstract void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries);
       
        /// <summary>
        /// Builds the indexes 1 to secondIndex, each prefixed with firstIndex and a dot unless
        /// firstIndex is zero. For example, (3, 2) gives "3.1", "3.2" and (0, 2) gives "1", "2"; a
        /// secondIndex below 1 gives an empty list.
        /// </summary>
        public static List<string> CreateIndexesList(int firstIndex, int secondIndex)
        {
            var indexList = new List<string>();
            var prefixIndex = string.Empty;

            for (var i = 1; i <= secondIndex; i++)
            {
                prefixIndex = firstIndex != 0 ? firstIndex.ToString() + "." : string.Empty;
                indexList.Add(prefixIndex + i);
            }
            return indexList;
        }

        public void UpdateQuery(MibDeviceTypes deviceType, long supportedReleaseMask, 
                                Dictionary<SwFeature, SwFeatureLogic> featuresList = null )
        {
            // A null or empty feature map is replaced by a one-entry map keyed SwFeature.NONE, so
            // the stored map is never null.
            if (featuresList == null || featuresList.Count == 0)
            {
                featuresList = new Dictionary<SwFeature, SwFeatureLogic>
                {
                    {SwFeature.NONE, new SwFeatureLogic('1')}
                };
            }
            _deviceType = deviceType;
            _supportedReleaseMask = supportedReleaseMask;
            _swCapabilityFeatures = featuresList;
        }
        
        public void AddAttribute(CMibAttribute attribute)
        {
            // Attributes are keyed by name: the first attribute with a given name is kept and
            // later ones are ignored.
            if (_attributes != null && !_attributes.ContainsKey(attribute.Name))
                _attributes.Add(attribute.Name, attribute);
        }

        protected static Dictionary<string,CMibAttribute> GetFilteredAttributes(List<CMibAttribute> attrList)
        {
            try
            {
                var dic = attrList.Where(attr =>
                {
                    var isSupported = true;
                   
                    var isDeviceSupported = Convert.ToBoolean(attr.MibDeviceMask & _deviceType);
                    // Each test is a bitwise AND. With release mask 4, SupportedMask 6 gives 4 & 6
                    // = 4, so the release is supported; SupportedToMask 8 gives 8 & 4 = 0, so the
                    // next line counts it as not over the limit.
                    var isReleaseSupported = Convert.ToBoolean(attr.SupportedMask & _supportedReleaseMask);
                    var isReleaseOverlimit = !Convert.ToBoolean(attr.SupportedToMask & _supportedReleaseMask);

                    // Feature checks apply only when SupportedMask is numerically at most the
                    // release mask. The first listed feature that is in the map, exists, is
                    // supported and matches the device returns the three mask tests. A feature
                    // that exists but fails marks the attribute rejected unless a later feature
                    // passes. Features missing from the map are skipped.
                    if (attr.SupportedMask <= _supportedReleaseMask && attr.SwFeatureList.Count > 0)
                    {
                         foreach (var featureAtt in attr.SwFeatureList)
                             if (_swCapabilityFeatures.ContainsKey(featureAtt) &&
                                 _swCapabilityFeatures[featureAtt].IsExist())
                             {
                                 if (_swCapabilityFeatures[featureAtt].IsSupported() &&
                                     Convert.ToBoolean(attr.MibDeviceMask & _deviceType))
                                     return isDeviceSupported && isReleaseSupported && isReleaseOverlimit;
                                 isSupported = false;
                             }
                         if (!isSupported)
                             return false;
                    }

                    // With a release mask of zero or less, releases are ignored and only the
                    // device mask decides.
                    if (_supportedReleaseMask > 0) 
                        return isDeviceSupported && isReleaseSupported && isReleaseOverlimit;
                    return Convert.ToBoolean(attr.MibDeviceMask & _deviceType);

                }).ToDictionary(attr => attr.Name);

                // Only kept attributes are marked; rejected ones keep whatever Supported value
                // they had.
                dic.ForEach(attr => attr.Value.Supported = true);

                return dic;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message + "  " + attrList.First().QueryStage);
                return new Dictionary<string, CMibAttribute>();
            }
        }

        public void UpdateAtrributesIndexes(List<string> attributes, List<string> indexes)
        {
            attributes.ForEach(attribute =>
            {
                if (_attributes.ContainsKey(attribute))
                {
                    _attributes[attribute].Indices = indexes;
                }
            });
        }

        public void UpdateAttributesActivation(List<string> attributes, bool activated)
        {
            attributes.ForEach(attribute =>
            {
                if (_attributes.ContainsKey(attribute))
                {
                    _attributes[attribute].Activated = activated;
                }
            });
        }
    }
}
