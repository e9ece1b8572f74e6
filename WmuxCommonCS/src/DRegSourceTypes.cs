/*
 * Defines small value types for display: RFP button states with their text and colors, TX ratio
 * limits with values scaled for the UI, and a cached list of QoS modes with display text. Display
 * strings and colors come from GlobalMethods and GlobalResource, so the structs hold only what
 * those helpers return at construction or first access.
 */
using System;
using WmuxCommonCS;

namespace WmuxCommonCS
{
    /// <summary>
    /// Struct with RFP Button behavior data.
    /// </summary>
    public struct RFPTableValue
    {
        #region Variable Declarations
        public GlobalConsts.eRFPState TDMState;
        public GlobalConsts.eRFPState EDOState;

        public GlobalConsts.eRFPStateGSS TDMStateGss;
        public GlobalConsts.eRFPStateGSS EDOStateGss;

        public string TDMStateDisplayValue;
        public string EDOStateDisplayValue;

        public System.Drawing.Color TDMStateColor;
        public System.Drawing.Color EDOStateColor;
        #endregion Variable Declarations

        #region Constructor
        /// <summary>
        /// Built from plain RFP states: display text follows the given states, while both GSS
        /// states are set to eNotDefined and the colors are taken from those, not from the given
        /// states.
        /// </summary>
        public RFPTableValue(GlobalConsts.eRFPState p_TDMState, GlobalConsts.eRFPState p_EDOState)
        {
            TDMState = p_TDMState;
            EDOState = p_EDOState;

            TDMStateDisplayValue = GlobalMethods.GetRFPDispalyValue(p_TDMState);
            EDOStateDisplayValue = GlobalMethods.GetRFPDispalyValue(p_EDOState);

            TDMStateGss = GlobalConsts.eRFPStateGSS.eNotDefined;
            EDOStateGss = GlobalConsts.eRFPStateGSS.eNotDefined;

            TDMStateColor = GlobalMethods.GetRFPDispalyColor(TDMStateGss);
            EDOStateColor = GlobalMethods.GetRFPDispalyColor(EDOStateGss);
        }

        /// <summary>
        /// The mirror case: colors follow the given GSS states, the plain states are set to
        /// eRFPSNotDefined and the display text comes from that, so every field is still assigned
        /// as a struct constructor requires.
        /// </summary>
        public RFPTableValue(GlobalConsts.eRFPStateGSS p_TDMState, GlobalConsts.eRFPStateGSS p_EDOState)
        {
            TDMStateGss = p_TDMState;
            EDOStateGss = p_EDOState;

            TDMStateColor = GlobalMethods.GetRFPDispalyColor(p_TDMState);
            EDOStateColor = GlobalMethods.GetRFPDispalyColor(p_EDOState);

            TDMState = GlobalConsts.eRFPState.eRFPSNotDefined;
            EDOState = GlobalConsts.eRFPState.eRFPSNotDefined;

            TDMStateDisplayValue = GlobalMethods.GetRFPDispalyValue(TDMState);
            EDOStateDisplayValue = GlobalMethods.GetRFPDispalyValue(EDOState);
        }
        #endregion Constructor
    }

    /// <summary>Struct with min and max TX ratio values.</summary>
    public struct SCbwMinMaxTxRatio
    {
        #region Variables
        
        private int m_minTxRatio;
        
        private int m_maxTxRatio;
        
        private int m_maxTxRatioDisplay;
        
        private int m_minTxRatioDisplay;

        #endregion
        
        #region Properties
        /// <summary>MIN TX Ratio Value</summary>
        public int MinTxRatio { get { return m_minTxRatio; } }
        /// <summary>MAX TX Ratio Value</summary>
        public int MaxTxRatio { get { return m_maxTxRatio; } }
        /// <summary>MAX TX Ratio displayed on the UI</summary>
        public int MaxTxRatioDisplay { get { return m_maxTxRatioDisplay; } }
        /// <summary>MIN TX Ratio displayed on the UI</summary>
        public int MinTxRatioDisplay { get { return m_minTxRatioDisplay; } }
        #endregion

        #region Constuctor
        /// <summary>Constructor.</summary>
        /// <param name="p_min">MIN TX Ratio Value</param>
        /// <param name="p_max">MAX TX Ratio Value</param>
        public SCbwMinMaxTxRatio(int p_min, int p_max) 
        {
            m_minTxRatio = p_min; m_maxTxRatio = p_max;
            // Calculates the UI min max values.
            m_minTxRatioDisplay = (p_min * 2) / 10;
            // Display values are a fifth of the raw ones, truncated by integer division: p_min 253
            // gives 506 / 10 = 50.
            m_maxTxRatioDisplay = (p_max * 2) / 10;
        }
        #endregion
        
        /// <summary>Inverts the MIN MAX TX Ratio UI Visual.</summary>
        public void InvertMinMaxDisplayValues() 
        {
            // Mirrors the raw values around 1000 before the same scaling, e.g. min 250 and max 750
            // give 150 and 50, so the min display can exceed the max display. It reads the raw
            // fields, so repeated calls give the same result rather than toggling back; as this is
            // a struct, only the instance it is called on changes.
            m_minTxRatioDisplay = (1000 - m_minTxRatio) * 2 / 10;
            m_maxTxRatioDisplay = (1000 - m_maxTxRatio) * 2 / 10;
        }
    }

    /// <summary>Struct with QoS settings.</summary>
    public struct SQosMode
    {
        #region Variables
        
        /// <summary>
        /// These strings equal the names of the DisplayValue and Mode properties below.
        /// </summary>
        public const string DisplayMember = "DisplayValue", 
                      ValueMember = "Mode";
        
        /// <summary>Array of QoS modes data.</summary>
        private static SQosMode[] m_modeArr = null;
        #endregion

        #region Properties
        /// <summary>QoS Display modes.</summary>
        public static SQosMode[] QoSModeList
        {
            get
            {
                // Built on first access and kept; Clear drops it so the next access builds it
                // again, reading the resource strings anew.
                if (m_modeArr == null) 
                {
                    m_modeArr = new SQosMode[]{
                        new SQosMode() { Mode = GlobalConsts.eQoSMode.eNotActive, DisplayValue = GlobalResource.genTxtDisabled },
                        new SQosMode() { Mode = GlobalConsts.eQoSMode.eVlan, DisplayValue = GlobalResource.qosVlanMode },
                        new SQosMode() { Mode = GlobalConsts.eQoSMode.eDiffServ, DisplayValue = GlobalResource.qosDiffServMode } };
                }
                // Every caller gets this same array instance until Clear is called.
                return m_modeArr;
            }
        }
        /// <summary>Gets the selected QoS mode type.</summary>
        public GlobalConsts.eQoSMode Mode { get; private set; }
        /// <summary>Gets the displayed QoS mode.</summary>
        public string DisplayValue { get; private set; }
	    #endregion
        /// <summary>Clears the stored QoS mode data.</summary>
        public static void Clear() { m_modeArr = null; }
    }
  
}
