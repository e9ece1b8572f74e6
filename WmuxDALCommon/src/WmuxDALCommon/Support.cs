// Base of the feature-flag holders of a device (008 SupportMp, 009 Support2K): the release mask
// from the agent version (a SupportedFeaturesBase table) and the software capabilities that the
// device reports as a string. Written from its callers (DeviceBase, SupportMp, SupportBts, ...).
using System;
using System.Collections.Generic;
using System.Linq;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon
{
    public abstract class Support : Model, ISupport
    {
        /// <summary>The release-mask table of the device family; set by the subclass.</summary>
        protected SupportedFeaturesBase _supportedFeatures;

        protected Support()
        {
            SwCapabilitiesFeatures = new Dictionary<SwFeature, SwFeatureLogic>();
        }

        /// <summary>Capability per feature, from the device's capability string.</summary>
        public Dictionary<SwFeature, SwFeatureLogic> SwCapabilitiesFeatures { get; set; }

        /// <summary>Agent version (major * 100 + minor) of the last UpdateSupportedFeatures, capped to the newest known.</summary>
        public int AgentVersion
        {
            get { return _supportedFeatures == null ? 0 : _supportedFeatures.AgentVersion; }
        }

        /// <summary>The cumulative release mask of the device.</summary>
        public long SupportedMask
        {
            get { return _supportedFeatures == null ? 0 : _supportedFeatures.SupportedMask; }
        }

        /// <summary>The unit runs a newer release than the table knows; it is treated as the newest known.</summary>
        public bool FutureAgentVersion
        {
            get { return _supportedFeatures != null && _supportedFeatures.FutureAgentVersion; }
        }

        /// <summary>The unit describes its antenna (set by the device families from the mask).</summary>
        public virtual bool AntennaDescription { get; protected set; }

        /// <summary>The same for an agent version given whole (major * 100 + minor).</summary>
        public bool UpdateSupportedFeatures(int agentVersion)
        {
            return UpdateSupportedFeatures(agentVersion / 100, agentVersion % 100);
        }

        /// <summary>
        /// True when the unit's release mask holds any of the releases (a feature that came with a
        /// different release on each line of units).
        /// </summary>
        protected bool IsFeatureSupportedInRelease(params SupportedFeaturesMp.eSupportedFeatures5K[] releases)
        {
            return releases.Any(release => (SupportedMask & (long)release) != 0);
        }

        /// <summary>Looks the agent version up in the table; false when the release is not known.</summary>
        public bool UpdateSupportedFeatures(int major, int minor)
        {
            return _supportedFeatures != null && _supportedFeatures.UpdateSupportedFeatures(major, minor);
        }

        /// <summary>Reads the capability string, one character a feature (BLMethods.UpdateCapabililitesFromString).</summary>
        public bool UpdateSupportedFeatures(string swCapabilities)
        {
            var features = new Dictionary<SwFeature, ISwFeatureLogic>();
            if (!BLMethods.UpdateCapabililitesFromString(swCapabilities, features))
                return false;
            SwCapabilitiesFeatures = features.ToDictionary(f => f.Key, f => f.Value as SwFeatureLogic ?? new SwFeatureLogic(f.Value.Mode().FirstOrDefault()));
            return true;
        }

        /// <summary>Sets the flags from the release mask; overridden by each device family.</summary>
        public virtual bool SetSupportedFeatures()
        {
            return _supportedFeatures != null;
        }

        /// <summary>Sets the flags that the capability string decides; overridden by each device family.</summary>
        public virtual bool SetSoftwareCapabilitiesFeatures()
        {
            return SwCapabilitiesFeatures != null;
        }
    }
}
