/*
 * Holds the editable VLAN tagging state of a device. CInterfacePort stores one port's ingress and
 * egress mode, default VLAN ID and priority, and up to eight untagged egress VLAN IDs;
 * CVLANTaggingData groups the LAN1, LAN2, SFP and WAN ports. Data moves in and out as
 * pipe-separated strings: PortDefVID, IngressModes, EgressModes and each port's UntaggedVIDs parse
 * a loaded string into the ports and rebuild the string from current values. Each setter records
 * the loaded text as a baseline, and each Is...Dirty property compares the rebuilt string with
 * that baseline.
 */
using System;
using System.Collections.Generic;
using WmuxMVCInterfaces;


namespace WmuxBusinessLogic
{
    public class CInterfacePort : IInterfacePort
    {
        /// <summary>
        /// Created once in the constructor and kept; the EgressMode and IngressMode setters copy
        /// only DataValue into these objects.
        /// </summary>
        protected IIngressMode m_ingressMode;
        protected IEgressMode m_egressMode;
        protected int m_vlanID;
        protected int m_priority;

        /// <summary>
        /// Untagged egress VIDs in slots 0 to 7 for UntaggedVID1 to UntaggedVID8; zero marks an
        /// empty slot.
        /// </summary>
        protected int[] m_vlanIDsEgress;

        
        /// <summary>
        /// Text last loaded through UntaggedVIDs, compared by IsUntaggedVIDsDirty.
        /// </summary>
        protected String m_vlanIDsEgressInitial = string.Empty;
        protected bool m_supported;
        protected const int MAX_NUMBER_OF_VLANS = 8;

        protected List<IIngressMode> m_availableIngressModes;
        protected List<IEgressMode> m_availableEgressModes;

        public CInterfacePort()
        {
            // Every port offers Disable and UntaggedVLANPositive for ingress and five egress
            // modes; CInterfacePortWithFiltering appends Filtering to the egress list.
            m_availableIngressModes = new List<IIngressMode>(2);
            m_availableIngressModes.Add(new CIngressMode(eVLANIngressModes.Disable));
            m_availableIngressModes.Add(new CIngressMode(eVLANIngressModes.UntaggedVLANPositive));

            m_availableEgressModes = new List<IEgressMode>(5);
            m_availableEgressModes.Add(new CEgressMode(eVLANEgressModes.Tagged));
            m_availableEgressModes.Add(new CEgressMode(eVLANEgressModes.Transparent));
            m_availableEgressModes.Add(new CEgressMode(eVLANEgressModes.Untagged));
            m_availableEgressModes.Add(new CEgressMode(eVLANEgressModes.TaggedRemLANTrans));
            m_availableEgressModes.Add(new CEgressMode(eVLANEgressModes.UntaggedRemLANTrans));

            m_vlanIDsEgress = new int[MAX_NUMBER_OF_VLANS];
             
            // Both modes start as Unknown until the EgressModes and IngressModes setters of
            // CVLANTaggingData load real values.
            m_ingressMode = new CIngressMode(eVLANIngressModes.Unknown);
            m_egressMode = new CEgressMode(eVLANEgressModes.Unknown);
        }

        public bool Supported
        {
            get { return m_supported; }
            set { m_supported = value; }
        }
        

        public IEgressMode EgressMode
        {
            get { return m_egressMode; }
            // Copies the incoming DataValue into the existing object, so a reference read earlier
            // from the getter stays current; a null value throws NullReferenceException.
            set { m_egressMode.DataValue = value.DataValue; }
        }

        public IIngressMode IngressMode
        {
            get { return m_ingressMode; }
            set { m_ingressMode.DataValue = value.DataValue;}
        }

        public string VLAN_ID_Priority
        {
            get {
                // Encodes the default VLAN ID and its priority as one number whose last digit is
                // the priority: ID 100 with priority 5 gives 1005. An ID of 0 gives 0 whatever the
                // priority.
                if (m_vlanID == 0)
                { return "0"; }
                else { return (m_vlanID.ToString() + m_priority.ToString()); }
            }
            internal set
            {
                // Reverses the encoding: 1005 gives ID 1005 / 10 = 100 and priority 1005 % 10 = 5.
                // The round trip holds only while the priority is a single digit from 0 to 9, and
                // non-numeric text throws FormatException.
                if (value.Equals("0"))
                {
                    m_vlanID = 0;
                    m_priority = 0;
                    return;
                }
                int vlanID_priority = Convert.ToInt32(value);
                m_vlanID = vlanID_priority / 10;
                m_priority = vlanID_priority % 10;
            }
        }

        public string VlanID
        {
            get {
                // Hidden when no ID is set or ingress is Disable; writing is allowed in any mode.
                if (m_vlanID <= 0)
                    return string.Empty;

                if (m_ingressMode.DataValue == eVLANIngressModes.Disable)
                    return string.Empty;

                return m_vlanID.ToString(); 
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_vlanID = 0; }
                else { m_vlanID = Convert.ToInt32(value); }
            }
        }

        public string VLANPriority
        {
            get {
                // Unlike VlanID, a priority of 0 is shown as 0; only a negative value or Disable
                // ingress gives an empty string.
                if (m_priority < 0)
                    return string.Empty;

                if (m_ingressMode.DataValue == eVLANIngressModes.Disable)
                    return string.Empty;

                return m_priority.ToString(); 
            }
            set
            {
                if (string.IsNullOrEmpty(value) == true) { m_priority = 0; }
                else { m_priority = Convert.ToInt32(value); }
            }
        }

        /// <summary>
        /// Empty when the slot is zero or less or the egress mode is not Untagged; empty text
        /// writes 0. UntaggedVID2 to UntaggedVID8 repeat this for slots 1 to 7.
        /// </summary>
        public string UntaggedVID1
        {
            get {
                if (m_vlanIDsEgress[0] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Untagged)
                    return string.Empty;
               
                return m_vlanIDsEgress[0].ToString(); 
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_vlanIDsEgress[0] = 0; }
                else
                {
                    m_vlanIDsEgress[0] = Convert.ToInt32(value);
                }
            }
        }

        public string UntaggedVID2
         {
            get {
                if (m_vlanIDsEgress[1] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Untagged)
                    return string.Empty;
               
                return m_vlanIDsEgress[1].ToString();
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_vlanIDsEgress[1] = 0; }
                else { m_vlanIDsEgress[1] = Convert.ToInt32(value); }
            }
        }

        public string UntaggedVID3
        {
            get {
                if (m_vlanIDsEgress[2] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Untagged)
                    return string.Empty;
               
                return m_vlanIDsEgress[2].ToString();
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_vlanIDsEgress[2] = 0; }
                else { m_vlanIDsEgress[2] = Convert.ToInt32(value); }
            }
        }

        public string UntaggedVID4
        {
            get {
                if (m_vlanIDsEgress[3] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Untagged)
                    return string.Empty;
               
                return m_vlanIDsEgress[3].ToString();
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_vlanIDsEgress[3] = 0; }
                else { m_vlanIDsEgress[3] = Convert.ToInt32(value); }
            }
        }

        public string UntaggedVID5
        {
            get {
                if (m_vlanIDsEgress[4] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Untagged)
                    return string.Empty;
               
                return m_vlanIDsEgress[4].ToString();
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_vlanIDsEgress[4] = 0; }
                else { m_vlanIDsEgress[4] = Convert.ToInt32(value); }
            }
        }

        public string UntaggedVID6
        {
            get {
                if (m_vlanIDsEgress[5] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Untagged)
                    return string.Empty;
               
                return m_vlanIDsEgress[5].ToString();
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_vlanIDsEgress[5] = 0; }
                else { m_vlanIDsEgress[5] = Convert.ToInt32(value); }
            }
        }

        public string UntaggedVID7
        {
            get {
                if (m_vlanIDsEgress[6] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Untagged)
                    return string.Empty;
               
                return m_vlanIDsEgress[6].ToString();
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_vlanIDsEgress[6] = 0; }
                else { m_vlanIDsEgress[6] = Convert.ToInt32(value); }
            }
        }

        public string UntaggedVID8
        {
            get {
                if (m_vlanIDsEgress[7] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Untagged)
                    return string.Empty;
               
                return m_vlanIDsEgress[7].ToString();
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_vlanIDsEgress[7] = 0; }
                else { m_vlanIDsEgress[7] = Convert.ToInt32(value); }
            }
        }

        public string UntaggedVIDs
        {
            get 
            {
                System.Text.StringBuilder sbVIDs = new System.Text.StringBuilder();
                // Writes all eight slots, zeros included, whatever the egress mode, for example
                // 100|200|0|0|0|0|0|0.
                for (int i = 0; i < m_vlanIDsEgress.Length; i++)
                {
                    sbVIDs.Append(m_vlanIDsEgress[i]);
                    if (i != m_vlanIDsEgress.Length - 1)
                    {
                        sbVIDs.Append("|");
                    }   
                }
                return sbVIDs.ToString();
            }
            set
            {
                // Null or empty text leaves the slots and the baseline as they were.
                if (string.IsNullOrEmpty(value))
                    return;

                // Stored verbatim before parsing; parts are copied from slot 0 upward and must be
                // at most eight integers.
                m_vlanIDsEgressInitial = value;
                string[] splitVIDs = value.Split('|');
                for (int i = 0; i < splitVIDs.Length; i++)
                {
                    m_vlanIDsEgress[i] = Convert.ToInt32(splitVIDs[i]);
                }
            }
        }

        public bool IsUntaggedVIDsDirty
        {
            get
            {
                // Until a load sets the baseline, a supported port always reads as dirty, and a
                // loaded string with fewer than eight parts never matches the eight-part rebuild.
                return Supported && UntaggedVIDs != m_vlanIDsEgressInitial;
            }
        }

        public List<IIngressMode> AvailableIngressModes
        {
            get { return m_availableIngressModes; }
            set { m_availableIngressModes = value; }
        }
        public List<IEgressMode> AvailableEgressModes
        {
            get { return m_availableEgressModes; }
            set { m_availableEgressModes = value; }
        }
    }

    public class CVLANTaggingData : IVLANTaggingData
    {
        private bool m_supported;
        private CInterfacePort m_LAN1;
        private CInterfacePort m_LAN2;
        private CInterfacePort m_SFP;
        /// <summary>
        /// WAN takes part only in PortDefVID; the mode strings and the VID dirty checks cover LAN1,
        /// LAN2 and SFP.
        /// </summary>
        private CInterfacePort m_WAN;

        /// <summary>
        /// Set once at construction; it decides the port type and gates the filtered dirty checks.
        /// </summary>
        private bool m_isVLANFilteringSupported;
        
        /// <summary>
        /// Baselines for the three internal string properties; each stays empty until its setter
        /// runs.
        /// </summary>
        private String m_PortDefVIDIinitial = String.Empty;
        private String m_IngressModesInitial = String.Empty;
        private String m_EgressModesInitial  = String.Empty;
      
        public CVLANTaggingData(bool p_isVLANFilteringSupported)
        {
            m_isVLANFilteringSupported = p_isVLANFilteringSupported;
            // All four ports share one type, so the casts in the filtered dirty properties hold
            // only when this flag was true.
            if (p_isVLANFilteringSupported)
            {
                m_LAN1 = new CInterfacePortWithFiltering();
                m_LAN2 = new CInterfacePortWithFiltering();
                m_SFP = new CInterfacePortWithFiltering();
                m_WAN = new CInterfacePortWithFiltering();
            }
            else
            {
                m_LAN1 = new CInterfacePort();
                m_LAN2 = new CInterfacePort();
                m_SFP = new CInterfacePort();
                m_WAN = new CInterfacePort();
            }
        }

        public bool Supported 
        {
            get
            {
                return m_supported;
            }
            internal set
            {
                m_supported = value;
            }
        }
        public IInterfacePort LAN1
        {
            get { return m_LAN1; }
        }
        public IInterfacePort LAN2
        {
            get { return m_LAN2; }
        }
        public IInterfacePort SFP
        {
            get { return m_SFP; }
        }
        public IInterfacePort WAN
        {
            get { return m_WAN; }
        }

        public bool IsPortDefVIDDirty
        {
            get {
                // The rebuilt string always has four parts, such as 0|0|0|0, so before any load
                // this reads as true.
                return PortDefVID != m_PortDefVIDIinitial; 
            }
        }
        public bool IsIngressModesDirty
        {
            get
            {
                // Same baseline comparison; the rebuilt text is never empty, so before
                // IngressModes is loaded this reads as true, and EgressModes below behaves the
                // same.
                return IngressModes != m_IngressModesInitial;
            }
        }
        public bool IsEgressModesDirty
        {
            get
            {
                return EgressModes != m_EgressModesInitial;
            }
        }
        /// <summary>
        /// Delegates to the port, so the port's Supported flag also gates the result.
        /// </summary>
        public bool IsLAN1VIDsDirty
        {
            get
            {
                return m_LAN1.IsUntaggedVIDsDirty;
            }
        }
        public bool IsLAN2VIDsDirty
        {
            get
            {
                return m_LAN2.IsUntaggedVIDsDirty;
            }
        }
        public bool IsSFPVIDsDirty
        {
            get
            {
                return m_SFP.IsUntaggedVIDsDirty;
            }
        }

        public bool IsLAN1FilteredVIDsDirty
        {
            get
            {
                // The && stops before the cast when filtering is not supported, so the cast only
                // runs on ports created as CInterfacePortWithFiltering.
                return m_isVLANFilteringSupported && ((CInterfacePortWithFiltering)m_LAN1).IsFilteredVIDsDirty;
            }
        }
        public bool IsLAN2FilteredVIDsDirty
        {
            get
            {
                return m_isVLANFilteringSupported && ((CInterfacePortWithFiltering)m_LAN2).IsFilteredVIDsDirty;
            }
        }
        public bool IsSFPFilteredVIDsDirty
        {
            get
            {
                return m_isVLANFilteringSupported && ((CInterfacePortWithFiltering)m_SFP).IsFilteredVIDsDirty;
            }
        }


        internal String PortDefVID
        {
            get
            {
                // Joins the four ports' encoded ID and priority in LAN1, LAN2, SFP, WAN order, for
                // example 1005|0|2003|0.
                return m_LAN1.VLAN_ID_Priority + "|" + m_LAN2.VLAN_ID_Priority + "|" + m_SFP.VLAN_ID_Priority + "|" + m_WAN.VLAN_ID_Priority;
            }
            set
            {
                // The baseline is stored before the length check, so a string with fewer than four
                // parts becomes the baseline while the ports keep their old values; parts beyond
                // the fourth are ignored.
                m_PortDefVIDIinitial = value;

                String[] splittedPortDefVID = value.Split('|');
                if (splittedPortDefVID.Length < 4) return;

                m_LAN1.VLAN_ID_Priority = splittedPortDefVID[0];
                m_LAN2.VLAN_ID_Priority = splittedPortDefVID[1];
                m_SFP.VLAN_ID_Priority = splittedPortDefVID[2];
                m_WAN.VLAN_ID_Priority = splittedPortDefVID[3];
            }
        }
        internal String IngressModes
        {
            get
            {
                // Modes are written as their enum integer values, for LAN1, LAN2 and SFP only.
                return ((int)m_LAN1.IngressMode.DataValue) + "|" +
                       ((int)m_LAN2.IngressMode.DataValue) + "|" +
                       ((int)m_SFP.IngressMode.DataValue);
            }
            set
            {
                // As with PortDefVID, the baseline is kept even when fewer than three parts
                // arrive; each part is cast to eVLANIngressModes as is, and the port setter copies
                // only its DataValue.
                m_IngressModesInitial = value;

                String[] splittedIngressModes = value.Split('|');
                if (splittedIngressModes.Length < 3) return;

                m_LAN1.IngressMode = new CIngressMode((eVLANIngressModes)Convert.ToInt32(splittedIngressModes[0]));
                m_LAN2.IngressMode = new CIngressMode((eVLANIngressModes)Convert.ToInt32(splittedIngressModes[1]));
                m_SFP.IngressMode = new CIngressMode((eVLANIngressModes)Convert.ToInt32(splittedIngressModes[2]));
            }
        }
        internal String EgressModes
        {
            get
            {
                return ((int)m_LAN1.EgressMode.DataValue) + "|" +
                       ((int)m_LAN2.EgressMode.DataValue) + "|" +
                       ((int)m_SFP.EgressMode.DataValue);
            }
            set
            {
                // Same handling for egress modes; loading a mode here also changes which VID slots
                // the port getters show.
                m_EgressModesInitial = value;

                String[] splittedEgressModes = value.Split('|');
                if (splittedEgressModes.Length < 3) return;

                m_LAN1.EgressMode = new CEgressMode((eVLANEgressModes)Convert.ToInt32(splittedEgressModes[0]));
                m_LAN2.EgressMode = new CEgressMode((eVLANEgressModes)Convert.ToInt32(splittedEgressModes[1]));
                m_SFP.EgressMode = new CEgressMode((eVLANEgressModes)Convert.ToInt32(splittedEgressModes[2]));                
            }
        }

        /// <summary>
        /// Readable by any caller but set only from inside this assembly.
        /// </summary>
        public bool IsGbeLimited{get; internal set;}
    }
}
