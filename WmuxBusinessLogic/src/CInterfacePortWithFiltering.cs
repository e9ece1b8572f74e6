/*
 * Adds per-port VLAN filtering to the interface port model. Up to eight filtered VLAN IDs are held
 * in an int array, shown one by one through FilteredVID1 to FilteredVID8 and moved in bulk through
 * the pipe-separated FilteredVIDs string. Loading FilteredVIDs also records the loaded text as a
 * baseline. IsFilteredVIDsDirty compares the current rebuilt string with that baseline, so edits
 * made through the single-slot setters show up as changes. The single-slot getters hide values
 * unless the inherited egress mode is Filtering, while the bulk string always carries every slot.
 */
using System;
using WmuxMVCInterfaces;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CInterfacePortWithFiltering : CInterfacePort, IInterfacePortWithFiltering
    {
        /// <summary>
        /// Eight slots, indexed 0 to 7 by FilteredVID1 to FilteredVID8; zero marks an empty slot.
        /// </summary>
        protected int[] m_filteringVID;
        /// <summary>
        /// Text last loaded through FilteredVIDs; it stays empty until a non-empty value is loaded.
        /// </summary>
        protected String m_filteringVIDInitial = string.Empty;

        public CInterfacePortWithFiltering()
        {
            m_filteringVID = new int[8];    
            // The base constructor has already filled m_availableEgressModes, so Filtering is
            // appended after the five inherited egress modes.
            m_availableEgressModes.Add(new CEgressMode(eVLANEgressModes.Filtering));
        
        }

        public string FilteredVID1
        {
            get {
                // A slot of zero or less, or any egress mode other than Filtering, reads as an
                // empty string.
                if (m_filteringVID[0] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Filtering)
                    return string.Empty;

                return m_filteringVID[0].ToString();
            }
            set {
                // Empty or null text clears the slot to 0; other text goes through
                // Convert.ToInt32, which throws FormatException for non-numeric input. The egress
                // mode is not checked when writing.
                if (string.IsNullOrEmpty(value) == true) { m_filteringVID[0] = 0; }
                else { m_filteringVID[0] = Convert.ToInt32(value); }
             }
        }

        /// <summary>
        /// FilteredVID2 to FilteredVID8 repeat the rules of FilteredVID1 for slots 1 to 7.
        /// </summary>
        public string FilteredVID2
        {
            get
            {
                if (m_filteringVID[1] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Filtering)
                    return string.Empty;

                return m_filteringVID[1].ToString();
            }
            set {
                if (string.IsNullOrEmpty(value) == true) { m_filteringVID[1] = 0; }
                else { m_filteringVID[1] = Convert.ToInt32(value); }
            }
        }

        public string FilteredVID3
        {
            get
            {
                if (m_filteringVID[2] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Filtering)
                    return string.Empty;

                return m_filteringVID[2].ToString();
            }

            set
            {
                if (string.IsNullOrEmpty(value) == true) { m_filteringVID[2] = 0; }
                else { m_filteringVID[2] = Convert.ToInt32(value); }
            }
        }

        public string FilteredVID4
        {
            get
            {
                if (m_filteringVID[3] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Filtering)
                    return string.Empty;

                return m_filteringVID[3].ToString();
            }

            set
            {
                if (string.IsNullOrEmpty(value) == true) { m_filteringVID[3] = 0; }
                else { m_filteringVID[3] = Convert.ToInt32(value); }
            }
        }

        public string FilteredVID5
        {
            get
            {
                if (m_filteringVID[4] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Filtering)
                    return string.Empty;

                return m_filteringVID[4].ToString();
            }
            set
            {
                if (string.IsNullOrEmpty(value) == true) { m_filteringVID[4] = 0; }
                else { m_filteringVID[4] = Convert.ToInt32(value); }
            }
        }

        public string FilteredVID6
        {
            get
            {
                if (m_filteringVID[5] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Filtering)
                    return string.Empty;
                
                return m_filteringVID[5].ToString();
            }
            
            set
            {
                if (string.IsNullOrEmpty(value) == true) { m_filteringVID[5] = 0; }
                else { m_filteringVID[5] = Convert.ToInt32(value); }
            }
        }

        public string FilteredVID7
        {
            get
            {
                if (m_filteringVID[6] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Filtering)
                    return string.Empty;

                return m_filteringVID[6].ToString();
            }
            set
            {
                if (string.IsNullOrEmpty(value) == true) { m_filteringVID[6] = 0; }
                else { m_filteringVID[6] = Convert.ToInt32(value); }
            }
        }

        public string FilteredVID8
        {
            get
            {
                if (m_filteringVID[7] <= 0)
                    return string.Empty;

                if (m_egressMode.DataValue != eVLANEgressModes.Filtering)
                    return string.Empty;

                return m_filteringVID[7].ToString();
            }
            set
            {
                if (string.IsNullOrEmpty(value) == true) { m_filteringVID[7] = 0; }
                else { m_filteringVID[7] = Convert.ToInt32(value); }
            }
        }

        public string FilteredVIDs
        {
            get
            {
                System.Text.StringBuilder sbVIDs = new System.Text.StringBuilder();
                // Writes every slot, zeros included, whatever the egress mode; for example 10 and
                // 20 followed by six empty slots give 10|20|0|0|0|0|0|0.
                for (int i = 0; i < m_filteringVID.Length; i++)
                {
                    sbVIDs.Append(m_filteringVID[i]);
                    if (i != m_filteringVID.Length - 1)
                    {
                        sbVIDs.Append("|");
                    }   
                }
                return sbVIDs.ToString();
            }
            set
            {
                // A null or empty value leaves both the slots and the baseline unchanged.
                if (string.IsNullOrEmpty(value)) return;

                // The raw text becomes the baseline before parsing, so it is later compared
                // verbatim with the getter's output.
                m_filteringVIDInitial = value;
                string[] splitVIDs = value.Split('|');
                // Only as many slots as there are parts are overwritten, starting at slot 0; the
                // rest keep their previous values. The value must hold at most eight parts, each
                // an integer.
                for (int i = 0; i < splitVIDs.Length; i++)
                {
                     m_filteringVID[i] = Convert.ToInt32( splitVIDs[i]);
                }
            }
        }
        public bool IsFilteredVIDsDirty
        {
            get {
                // Dirty when the port is supported and the rebuilt string differs from the
                // baseline: loading 10|20|0|0|0|0|0|0 and then setting FilteredVID2 to 30 rebuilds
                // 10|30|0|0|0|0|0|0, which differs. Before any load the baseline is empty, so a
                // supported port reads as dirty, and a loaded string with fewer than eight parts
                // never matches the eight-part rebuild.
                return Supported && FilteredVIDs != m_filteringVIDInitial;
            }
        }
    }
}
