/*
 * Defines query builders, each of which registers one stage's set of MIB attributes in a shared
 * dictionary keyed by query stage. Every FillQuery follows the same path: it returns at once if
 * the stage is already present, builds a candidate list of CMibAttribute entries tagged with that
 * stage, passes the list through the inherited GetFilteredAttributes, stores the result in the
 * inherited _attributes field, and adds it under the stage key only when it is non-empty. Several
 * builders can therefore be run against one dictionary in any order. The first builder to register
 * a stage wins, and a later call for the same stage changes nothing.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// Registers the ComboInfo stage. It is the widest set of band attributes in this file, with
    /// thirteen candidate entries, and it overlaps with FreqIdSubBandDataQuery and
    /// RestoreValidationQuery on ComboBandId.
    /// </summary>
    public class ComboInfoQuery : TypeQueryBase
    {
        /// <summary>
        /// The caller owns the queries dictionary and this method may add at most one entry to it.
        /// A null dictionary fails at the ContainsKey call with a NullReferenceException before
        /// anything is built.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // This guard keeps the method from running twice for the same stage. Without it, the
            // Add at the end would throw ArgumentException for a duplicate key, because
            // Dictionary.Add rejects existing keys. When it returns early, _attributes also keeps
            // whatever value it had before.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.ComboInfo))
            {
                return;
            }

            // Each entry gets the same single-element index list holding "0". The list is rebuilt
            // on every call that gets past the guard, so no list is shared between separate calls.
            List<string> attrIdx = new List<string>(1) { "0" };
            // The first eleven entries share one device mask, the bitwise OR of six device type
            // flags. The last two, ComboBandInstallAllowed and ComboBandDfsOn, are limited to
            // BtsPtp and BtsSector. The fourth constructor argument is 1 for some entries and 32
            // for others; the existing notes say only that the 32 is a guess that is usually
            // larger than needed.
            List<CMibAttribute> m = new List<CMibAttribute>
                                 {   // All fields needed for devices details
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandId,
                                                       attrIdx, 1,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandDescription,
                                                       attrIdx, 1,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandInstallFreq,
                                                       attrIdx, 1,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandAdminState,
                                                       attrIdx, 1,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboFreqBandId,
                                                       attrIdx, 1,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandDefaultChannels,
                                                       attrIdx, 32, // Hard to know the size in advance. Usually smaller. 
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandAvailableCbw,
                                                       attrIdx, 32, // Hard to know the size in advance. Usually smaller.
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandDefaultCbw,
                                                       attrIdx, 32, // Hard to know the size in advance. Usually smaller.
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandMaxFreq, 
                                                       attrIdx, 32, 
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandMinFreq, 
                                                       attrIdx, 32, 
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo, MibAttributes.ComboBandResolution, 
                                                       attrIdx, 32, 
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo,MibAttributes.ComboBandInstallAllowed, 
                                                       attrIdx,1, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                                     new CMibAttribute(GlobalConsts.eQueryStages.ComboInfo,MibAttributes.ComboBandDfsOn, 
                                                       attrIdx,32, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector)
                                 };

            // The filtered result replaces _attributes even if an earlier call on this instance
            // had set it. After this line the field always reflects the most recent call that got
            // past the guard.
            _attributes = GetFilteredAttributes(m);

            // An empty result is not registered, so the ComboInfo key stays absent and a later
            // FillQuery can still attempt it. Callers that look up the stage must handle the
            // missing key instead of an empty dictionary.
            if (_attributes.Count > 0)
            {
                // At this point the key is known to be absent, because of the guard at the top and
                // because nothing between the guard and here touches queries, so Add cannot throw
                // for a duplicate.
                queries.Add(GlobalConsts.eQueryStages.ComboInfo, _attributes);
            }
        }
    }

    /// <summary>
    /// Registers the RestoreValidation stage with three candidate attributes. It covers a wider
    /// range of device types than ComboInfoQuery, including the Swu and Ulc types.
    /// </summary>
    public class RestoreValidationQuery : TypeQueryBase
    {
        /// <summary>
        /// Works like the other builders. It can add only the RestoreValidation key and never
        /// modifies an entry that another builder has already placed in queries.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // If RestoreValidation is already present, the method returns without building
            // anything, and the existing entry and _attributes are left as they were.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.RestoreValidation))
            {
                return;
            }

            // A new single-element index list holding "0" is built here and passed to all three
            // entries of this call.
            List<string> attrIdx = new List<string>(1) { "0" };
            // The two combo band entries share a ten-flag device mask. The Aes256Supported entry
            // differs in three ways: it has a narrower four-flag mask, a fourth argument of 2048,
            // and an extra sixth argument, SwFeature.Aes256SupportFeatureVersion. No other entry
            // in this file passes that sixth argument.
            List<CMibAttribute> m = new List<CMibAttribute>
                                 {   // Combo Band Info. 
                                     new CMibAttribute(GlobalConsts.eQueryStages.RestoreValidation, MibAttributes.ComboBandId, 
                                         attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                         MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.BtsUpload | MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu |
                                         MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc),
                                     new CMibAttribute(GlobalConsts.eQueryStages.RestoreValidation, MibAttributes.ComboBandAdminState,
                                         attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                         MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.BtsUpload | MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu |
                                         MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc),

                                     // 256 AES feature.
                                     new CMibAttribute(GlobalConsts.eQueryStages.RestoreValidation, MibAttributes.Aes256Supported,
                                         attrIdx, 2048,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.BtsSwu | MibDeviceTypes.HbsUlc, SwFeature.Aes256SupportFeatureVersion)
                                 };

            // Whatever GetFilteredAttributes returns becomes the new _attributes. How the device
            // masks and the feature argument affect which entries remain is decided in that
            // inherited method.
            _attributes = GetFilteredAttributes(m);

            // If filtering leaves none of the three entries, no RestoreValidation key is added at
            // all.
            if (_attributes.Count > 0)
            {
                // Add is reached only after the guard has confirmed the key is absent, so a
                // duplicate-key exception cannot occur here.
                queries.Add(GlobalConsts.eQueryStages.RestoreValidation, _attributes);
            }
        }
    }

    /// <summary>
    /// Registers the FreqIdSubBandData stage. Its three attributes are a subset of ComboInfoQuery's
    /// list with the same six-flag device mask, but they are tagged with their own stage, so the
    /// two registrations are stored under separate keys.
    /// </summary>
    public class FreqIdSubBandDataQuery : TypeQueryBase
    {
        /// <summary>
        /// Follows the shared pattern: check for the stage key, build, filter, then add if the
        /// result is non-empty.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // An existing FreqIdSubBandData entry short-circuits the method. It is not merged with
            // or replaced by new data.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.FreqIdSubBandData))
            {
                return;
            }

            // All three entries receive this one index list holding "0".
            List<string> attrIdx = new List<string>(1) { "0" };
            // ComboBandId, ComboBandDescription and ComboFreqBandId each use the same fourth
            // argument, 1, and the same device mask as their counterparts in ComboInfoQuery.
            List<CMibAttribute> m = new List<CMibAttribute>
                                 {   // All fields needed for devices details
                                     new CMibAttribute(GlobalConsts.eQueryStages.FreqIdSubBandData, MibAttributes.ComboBandId, 
                                         attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector |
                                         MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.FreqIdSubBandData, MibAttributes.ComboBandDescription, 
                                         attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector |
                                         MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.FreqIdSubBandData, MibAttributes.ComboFreqBandId,
                                         attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector |
                                         MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.BtsUpload)
                                 };

            // The filtered dictionary is assigned to the inherited field before it is checked, so
            // _attributes can end up empty even when nothing is added to queries.
            _attributes = GetFilteredAttributes(m);

            // Registration is skipped when filtering removes every entry.
            if (_attributes.Count > 0)
            {
                // The stage key is added only here, after the guard has ruled out a duplicate.
                queries.Add(GlobalConsts.eQueryStages.FreqIdSubBandData, _attributes);
            }
        }
    }
    
    /// <summary>
    /// Registers the CheckUpdatesValidation stage with six identity and status attributes. Its
    /// device mask also includes BtsPtpRemote, CpePtpRemote, Gsu and Isu.
    /// </summary>
    public class CheckUpdatesQuery : TypeQueryBase
    {
        /// <summary>
        /// Uses the CheckUpdatesValidation key, which does not match the class name, for the guard,
        /// the attribute tags and the Add.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // If CheckUpdatesValidation is already registered, the method returns early and the
            // dictionary is left unchanged.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.CheckUpdatesValidation))
            {
                return;
            }

            // Five of the six entries use this index list holding "0".
            List<string> attrIdx = new List<string>(1) { "0" };
            // A second list holding "1" is used only by MacAddress. It is kept separate so that
            // the index for that one attribute differs from the others in the same stage.
            List<string> attrIdx1 = new List<string>(1) { "1" };

            // All six entries use the same ten-flag device mask and a fourth argument of 1. For
            // example, HwRevision is indexed with "0" and MacAddress with "1", so changing the
            // index of one entry means choosing the matching list and not editing a shared one.
            List<CMibAttribute> m = new List<CMibAttribute>
                                 {
                                     new CMibAttribute(GlobalConsts.eQueryStages.CheckUpdatesValidation, MibAttributes.HwRevision, 
                                         attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                         MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.Gsu | MibDeviceTypes.Isu |
                                         MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.CheckUpdatesValidation,MibAttributes.SwRevision, 
                                        attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                         MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.Gsu | MibDeviceTypes.Isu |
                                         MibDeviceTypes.BtsUpload),
                                      new CMibAttribute(GlobalConsts.eQueryStages.CheckUpdatesValidation,MibAttributes.SerialNumber, 
                                        attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                         MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.Gsu | MibDeviceTypes.Isu |
                                         MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.CheckUpdatesValidation, MibAttributes.ComboSwitchBand, 
                                        attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                         MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.Gsu | MibDeviceTypes.Isu |
                                         MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.CheckUpdatesValidation, MibAttributes.SysUpTime, 
                                        attrIdx, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                         MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.Gsu | MibDeviceTypes.Isu |
                                         MibDeviceTypes.BtsUpload),
                                     new CMibAttribute(GlobalConsts.eQueryStages.CheckUpdatesValidation, MibAttributes.MacAddress, 
                                        attrIdx1, 1,
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                         MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.Gsu | MibDeviceTypes.Isu |
                                         MibDeviceTypes.BtsUpload)
                                     
                                 };

            // Filtering happens after the full list is built, so any entry not allowed by the
            // inherited filter is dropped here and not at construction time.
            _attributes = GetFilteredAttributes(m);

            // An empty result leaves CheckUpdatesValidation unregistered.
            if (_attributes.Count > 0)
            {
                // The stage is added once, with the filtered dictionary as its value.
                queries.Add(GlobalConsts.eQueryStages.CheckUpdatesValidation, _attributes);
            }
        }
    }

    /// <summary>
    /// Registers the License stage with a single ActivationKey attribute, using the same ten-flag
    /// device mask as CheckUpdatesQuery.
    /// </summary>
    public class LicenseQuery : TypeQueryBase
    {
        /// <summary>
        /// Because there is only one candidate, the stage is added exactly when
        /// GetFilteredAttributes keeps ActivationKey, and left out otherwise.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
           // An existing License key ends the method immediately.
           if (queries.ContainsKey(GlobalConsts.eQueryStages.License))
            {
                return;
            }

            // The single entry is indexed with "0".
            List<string> attrIdx = new List<string>(1) { "0" };
            // ActivationKey is read with a fourth argument of 1, and the device mask covers the
            // remote PTP types, Gsu and Isu as well as the local types.
            List<CMibAttribute> m = new List<CMibAttribute>
                                 {
                                     // This is the way to discover current license.
                                     new CMibAttribute(GlobalConsts.eQueryStages.License, MibAttributes.ActivationKey,
                                                       attrIdx, 1,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote |
                                                       MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector |
                                                       MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote |
                                                       MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.Gsu | MibDeviceTypes.Isu |
                                                       MibDeviceTypes.BtsUpload)
                                 };

            // The filtered result, holding one entry or none, replaces the inherited field.
            _attributes = GetFilteredAttributes(m);

            // Zero entries means no License key is added, so later lookups must allow the key to
            // be missing.
            if (_attributes.Count > 0)
            {
                // Reached only after the guard has confirmed the key is absent.
                queries.Add(GlobalConsts.eQueryStages.License, _attributes);
            }
        }
    }

    /// <summary>
    /// Registers the PerfMonCurrentData stage with one PerfMonCurrent attribute, a fourth argument
    /// of 2 and a six-flag device mask.
    /// </summary>
    public class PerfMonCurrentDataQuery : TypeQueryBase
    {
        /// <summary>
        /// Shares its shape and device mask with the interval and day builders that follow; only
        /// the stage key and the attribute differ between the three.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns without change if PerfMonCurrentData is already registered.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.PerfMonCurrentData))
            {
                return;
            }

            // One index list holding "0" is used for the single entry.
            List<string> attrIdx = new List<string>(1) { "0" };
            List<CMibAttribute> m = new List<CMibAttribute>
                                 { 
                                    // Performance monitoring
                                     new CMibAttribute(GlobalConsts.eQueryStages.PerfMonCurrentData, MibAttributes.PerfMonCurrent,
                                                       attrIdx, 2,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | 
                                                       MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | 
                                                       MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload)
                                 };

            // With a single candidate, the stored dictionary holds one entry or none.
            _attributes = GetFilteredAttributes(m);

            // The stage is skipped when the one entry is filtered out.
            if (_attributes.Count > 0)
            {
                // Adds the stage under its own key, separate from the interval and day stages.
                queries.Add(GlobalConsts.eQueryStages.PerfMonCurrentData, _attributes);
            }
        }
    }
    
    /// <summary>
    /// Registers the PerfMonIntervalData stage with the single PerfMonInterval attribute, using the
    /// same fourth argument and device mask as PerfMonCurrentDataQuery.
    /// </summary>
    public class PerfMonIntervalDataQuery : TypeQueryBase
    {
        /// <summary>
        /// A separate stage key lets interval data be registered apart from current and day data.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // The guard makes repeated calls for this stage no-ops.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.PerfMonIntervalData))
            {
                return;
            }

            // Index list holding "0" for the single entry.
            List<string> attrIdx = new List<string>(1) { "0" };
            List<CMibAttribute> m = new List<CMibAttribute>
                                 {                                   
                                     new CMibAttribute(GlobalConsts.eQueryStages.PerfMonIntervalData,MibAttributes.PerfMonInterval, 
                                                       attrIdx, 2,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                                       MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload)
                                 };

            // The result overwrites _attributes for this instance.
            _attributes = GetFilteredAttributes(m);

            // Nothing is registered if filtering removes PerfMonInterval.
            if (_attributes.Count > 0)
            {
                // Add is reached only after the guard has confirmed the key is absent.
                queries.Add(GlobalConsts.eQueryStages.PerfMonIntervalData, _attributes);
            }
        }
    }
    
    /// <summary>
    /// Registers the PerfMonDayData stage with the single PerfMonDay attribute, in the same form as
    /// the other two performance monitoring builders.
    /// </summary>
    public class PerfMonDayDataQuery : TypeQueryBase
    {
        /// <summary>
        /// Affects only the PerfMonDayData key in queries.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // An existing PerfMonDayData entry ends the call with no change.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.PerfMonDayData))
            {
                return;
            }

            // Index list holding "0" for the one entry.
            List<string> attrIdx = new List<string>(1) { "0" };
            List<CMibAttribute> m = new List<CMibAttribute>
                                 { 
     
                                     new CMibAttribute(GlobalConsts.eQueryStages.PerfMonDayData, MibAttributes.PerfMonDay, 
                                                       attrIdx, 2,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                                       MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                                       MibDeviceTypes.CpeDirectSector |
                                                       MibDeviceTypes.BtsUpload)
                                 };

            // The filtered result replaces the inherited field.
            _attributes = GetFilteredAttributes(m);

            // An empty result leaves the stage unregistered.
            if (_attributes.Count > 0)
            {
                // Registers the day data stage.
                queries.Add(GlobalConsts.eQueryStages.PerfMonDayData, _attributes);
            }
        }
    }

    /// <summary>
    /// Registers the PerfMonThresholds stage with six threshold attributes, each with a fourth
    /// argument of 2.
    /// </summary>
    public class PerfMonThresholdsQuery : TypeQueryBase
    {
        /// <summary>
        /// The device masks here are narrower than in the other performance monitoring builders, so
        /// this stage may be added for fewer device types.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // If PerfMonThresholds is already present, the method returns and nothing else runs.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.PerfMonThresholds))
            {
                return;
            }

            // All six entries share this index list holding "0".
            List<string> attrIdx = new List<string>(1) { "0" };
            // The first five thresholds, from PerfMonTxThresh to PerfMonEthCapacityThreshKbps,
            // carry only the three Cpe flags. PerfMonHighTrafficThreshKbps also adds BtsPtp and
            // BtsSector. A Bts-only mask can therefore overlap this set on that last entry alone.
            List<CMibAttribute> m = new List<CMibAttribute>
                                 { 
     
                                     new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholds, 
                                                       MibAttributes.PerfMonTxThresh, 
                                                       attrIdx, 2,
                                                       MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                                       MibDeviceTypes.CpeDirectSector),
                                     new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholds, 
                                                       MibAttributes.PerfMonRxThresh1, 
                                                       attrIdx, 2,
                                                       MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                                       MibDeviceTypes.CpeDirectSector),
                                     new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholds, 
                                                       MibAttributes.PerfMonRxThresh2, 
                                                       attrIdx, 2,
                                                       MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                                       MibDeviceTypes.CpeDirectSector),
                                     new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholds, 
                                                       MibAttributes.PerfMonBBERThresh, 
                                                       attrIdx, 2,
                                                       MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                                       MibDeviceTypes.CpeDirectSector),
                                     new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholds, 
                                                       MibAttributes.PerfMonEthCapacityThreshKbps, 
                                                       attrIdx, 2,
                                                       MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                                       MibDeviceTypes.CpeDirectSector),
                                     new CMibAttribute(GlobalConsts.eQueryStages.PerfMonThresholds, 
                                                       MibAttributes.PerfMonHighTrafficThreshKbps, 
                                                       attrIdx, 2,
                                                       MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | 
                                                       MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                                       MibDeviceTypes.CpeDirectSector)
                                 };

            // Whatever entries survive filtering become the stored set; the Add below does not
            // depend on how many survive.
            _attributes = GetFilteredAttributes(m);

            // The stage is registered only if at least one threshold survives filtering.
            if (_attributes.Count > 0)
            {
                // Adds the stage once, guarded against duplicates by the check at the top.
                queries.Add(GlobalConsts.eQueryStages.PerfMonThresholds, _attributes);
            }
        }
    }

    /// <summary>
    /// Registers the SpectrumNumberOfChannels stage with one NumberOfSpectrumChannels attribute, a
    /// fourth argument of 8 and a six-flag device mask.
    /// </summary>
    public class NumberOfSpectrumChannelsQuery : TypeQueryBase
    {
        /// <summary>
        /// The stage key SpectrumNumberOfChannels differs in wording from the class name; the guard
        /// and the Add both use the key.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early when the stage has already been registered.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.SpectrumNumberOfChannels))
            {
                return;
            }

            // Index list holding "0" for the one entry.
            List<string> attrIdx = new List<string>(1) { "0" };
            List<CMibAttribute> m = new List<CMibAttribute>
                                 { 
     
                                     new CMibAttribute(GlobalConsts.eQueryStages.SpectrumNumberOfChannels, 
                                        MibAttributes.NumberOfSpectrumChannels, 
                                        attrIdx, 8,
                                        MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector |
                                         MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp |
                                         MibDeviceTypes.CpeDirectSector |
                                         MibDeviceTypes.BtsUpload)
                                 };

            // The filtered dictionary becomes the new _attributes.
            _attributes = GetFilteredAttributes(m);

            // No key is added when the one entry is filtered out.
            if (_attributes.Count > 0)
            {
                // Registers the channel count stage.
                queries.Add(GlobalConsts.eQueryStages.SpectrumNumberOfChannels, _attributes);
            }
        }
    }

    /// <summary>
    /// Registers the SpectrumViewPreData stage with five attributes, each with a fourth argument of
    /// 8. It is built and keyed separately from the SpectrumViewData stage below.
    /// </summary>
    public class PreSpectrumViewDataQuery : TypeQueryBase
    {
        /// <summary>
        /// Touches only the SpectrumViewPreData key.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Skips all work when SpectrumViewPreData is already present.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.SpectrumViewPreData))
            {
                return;
            }

            // This list holding "0" is used by four of the five entries.
            List<string> attrIdx = new List<string>(1) { "0" };
            // A second list holding "1" is used only by SpectrumTimestamp, so SysUpTime and
            // SpectrumTimestamp are indexed differently within the same stage.
            List<string> attrIdx1 = new List<string>(1) { "1" };
            // SysUpTime and SpectrumTimestamp use the six-flag mask. ChannelAllowabilityStr,
            // MinFrequency and MaxFrequency are limited to BtsPtp and BtsSector. Depending on how
            // the inherited filter uses the mask, a device outside those two types may end up with
            // only the first two entries.
            List<CMibAttribute> m = new List<CMibAttribute>
                                 { 
     
                                     new CMibAttribute(GlobalConsts.eQueryStages.SpectrumViewPreData, MibAttributes.SysUpTime, 
                                        attrIdx, 8,
                                        MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector |
                                        MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                        MibDeviceTypes.BtsUpload),
                                    new CMibAttribute(GlobalConsts.eQueryStages.SpectrumViewPreData, MibAttributes.SpectrumTimestamp,
                                        attrIdx1, 8, 
                                        MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector |
                                        MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                        MibDeviceTypes.BtsUpload),
                                    new CMibAttribute(GlobalConsts.eQueryStages.SpectrumViewPreData, MibAttributes.ChannelAllowabilityStr,
                                        attrIdx, 8, 
                                        MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                                    new CMibAttribute(GlobalConsts.eQueryStages.SpectrumViewPreData, MibAttributes.MinFrequency,
                                        attrIdx, 8, 
                                        MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector),
                                     new CMibAttribute(GlobalConsts.eQueryStages.SpectrumViewPreData, MibAttributes.MaxFrequency,
                                        attrIdx, 8, 
                                         MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector)
                                 };

            // The filtered result replaces the inherited field before it is registered.
            _attributes = GetFilteredAttributes(m);

            // The stage is not added when no entries remain.
            if (_attributes.Count > 0)
            {
                // Adds SpectrumViewPreData under its own key.
                queries.Add(GlobalConsts.eQueryStages.SpectrumViewPreData, _attributes);
            }
        }
    }

    /// <summary>
    /// Registers the SpectrumViewData stage with the single SpectrumChannelComp attribute, a fourth
    /// argument of 8 and the same six-flag mask used elsewhere for the spectrum stages.
    /// </summary>
    public class SpectrumViewQuery : TypeQueryBase
    {
        /// <summary>
        /// Works like the other builders, but for the SpectrumViewData key only.
        /// </summary>
        public override void FillQuery(
            Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // An existing SpectrumViewData entry ends the call unchanged.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.SpectrumViewData))
            {
                return;
            }

            // Index list holding "0" for the single entry.
            List<string> attrIdx = new List<string>(1) { "0" };
            List<CMibAttribute> m = new List<CMibAttribute>
                                 { 
     
                                     new CMibAttribute(GlobalConsts.eQueryStages.SpectrumViewData, MibAttributes.SpectrumChannelComp, 
                                        attrIdx, 8,
                                        MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector |
                                        MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                                        MibDeviceTypes.BtsUpload)
                                 };

            // The one-entry-or-empty result is stored in the inherited field.
            _attributes = GetFilteredAttributes(m);

            // Registration is skipped when filtering removes SpectrumChannelComp.
            if (_attributes.Count > 0)
            {
                // Adds the stage; the guard above ensures the key was absent.
                queries.Add(GlobalConsts.eQueryStages.SpectrumViewData, _attributes);
            }
        }
    }
}
