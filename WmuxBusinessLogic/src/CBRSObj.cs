/*
 * Builds the channel lists offered for selection as single, two-band and four-band entries over
 * fixed frequency ranges, plus an optional evenly stepped list built from runtime limits.
 * CBRSFreqItem pairs a band label with a float center value, exposing a scaled integer for binding
 * and a label-plus-value display string, while CExtBRSFreqItem shows only the value. The CBRSObj
 * constructor sizes six arrays, fills them in InitTransitionBandLists through
 * BuildTransitionBandsTable, then indexes them in a Hashtable keyed by width text plus band plan
 * number, which GetTransitionList reads. UpdateObjData rebuilds the separate stepped list on
 * demand, and Dispose empties everything.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// One selectable entry made of a label and a float center value; DISPLAY_MEMBER and
    /// VALUE_MEMBER hold the names of the two properties that list bindings read.
    /// </summary>
    public class CBRSFreqItem
    {
        protected String m_name;
        protected float m_value;
        /// <summary>
        /// InitExtTransitionList divides any resolution above this limit by FREQ_VALUE_KHZ_MULT
        /// before stepping.
        /// </summary>
        public const int HIGH_FREQ_RESOLUTION = 100;
        public const int FREQ_VALUE_KHZ_MULT = 1000;
        public const string DISPLAY_MEMBER = "BandDisplayValue";
        public const string VALUE_MEMBER = "BandValue";
        /// <summary>
        /// A value of 0 makes BandDisplayValue show the name alone.
        /// </summary>
        public const float EMPTY_VALUE = 0f;
        
        public CBRSFreqItem(string p_name, float p_value)
        {
            m_name = p_name;
            m_value = p_value;
        }

        public string BandName
        {
            get
            {
                return m_name;
            }
        }

        public int BandValue
        {
            get
            {
                // Scales by 1000 and rounds to the nearest integer (Convert.ToInt32 on a float
                // rounds halves to even), so fractional centers stay distinct, e.g. 2504.75 gives
                // 2504750.
                return Convert.ToInt32(m_value * FREQ_VALUE_KHZ_MULT);
            }
        }

        public virtual string BandDisplayValue
        {
            get
            {
                // Nonzero values append the center with four integer and two decimal digits, e.g.
                // "A1 (2503.00)".
                if (m_value != 0)
                    return m_name + " (" + String.Format("{0:0000.00}", m_value) + ")";
                else
                    return m_name;
            }
        }

        public override string ToString()
        {
            // Returns an empty string, so anything that shows the item through ToString shows
            // nothing; display text comes from BandDisplayValue.
            return String.Empty;
        }
    }

    /// <summary>
    /// Entry for the stepped list built by InitExtTransitionList, where the label is the value's
    /// own text.
    /// </summary>
    public class CExtBRSFreqItem : CBRSFreqItem
    {
        public CExtBRSFreqItem(string p_name, float p_value) : base(p_name, p_value) 
        {
        }

        public override string BandDisplayValue
        {
            get
            {
                // Shows only the formatted value, e.g. 2502.5 gives "2502.50"; unlike the base
                // class, a zero value still shows, as "0000.00".
                return String.Format("{0:0000.00}", m_value);
            }
        }
    }

    public class CBRSObj : IDisposable
    {
        private bool m_disposed = false;

        /// <summary>
        /// Single, two-band and four-band lists for the pre and post ranges; for n names in one
        /// contiguous segment, the two-band list gets n-1 entries and the four-band list gets n-3.
        /// </summary>
        private CBRSFreqItem[] m_preTransitionList = null;
        private CBRSFreqItem[] m_postTransitionList = null;
        private CBRSFreqItem[] m_preDoubleTransitionList = null;
        private CBRSFreqItem[] m_postDoubleTransitionList = null;
        private CBRSFreqItem[] m_preQuadTransitionList = null;
        private CBRSFreqItem[] m_postQuadTransitionList = null;
        /// <summary>
        /// Null until UpdateObjData produces at least one step; it is not in m_transitionLists and
        /// is reached only through ExtTransitionList.
        /// </summary>
        private CExtBRSFreqItem[] m_extTransitionList = null;
        /// <summary>
        /// Maps keys such as "52" (width "5" plus pre plan 2) to the list arrays; it holds the same
        /// array instances as the fields, so changes to a field array show up in lookups.
        /// </summary>
        private Hashtable m_transitionLists = null;

        /// <summary>
        /// Each MIN/MAX pair divided by its step must equal the length of its name array, or
        /// BuildTransitionBandsTable writes nothing: (2686-2500)/6 = 31 pre names, while the post
        /// ranges give (2568-2502)/5.5 = 12, (2614-2572)/6 = 7 and (2690-2624)/5.5 = 12.
        /// </summary>
        private const float BRS_PRE_Transition_MIN = 2500f;
        private const float BRS_PRE_Transition_MAX = 2686f;
        private const float BRS_POST_Transition_MIN_1 = 2502f;
        private const float BRS_POST_Transition_MAX_1 = 2568f;
        private const float BRS_POST_Transition_MIN_2 = 2572f;
        private const float BRS_POST_Transition_MAX_2 = 2614f;
        private const float BRS_POST_Transition_MIN_3 = 2624f;
        private const float BRS_POST_Transition_MAX_3 = 2690f;
        private const float BRS_Transition_STEP_6 = 6f;
        private const float BRS_Transition_STEP_5_5 = 5.5f;
        /// <summary>
        /// Names are listed in frequency order, and that order decides which neighbors are combined
        /// into two-band and four-band entries.
        /// </summary>
        private string[] m_aPreTransitionBandNames = { "A1", "B1", "A2", "B2", "A3", "B3", "A4", "B4", "C1", "D1", "C2", "D2", "C3", "D3", "C4", "D4", "E1", "F1", "E2", "F2", "E3", "F3", "E4", "F4", "G1", "H1", "G2", "H2", "G3", "H3", "G4" };
        /// <summary>
        /// The three post arrays are separate segments: entries are combined only within one
        /// segment, never across the gaps 2568-2572 and 2614-2624.
        /// </summary>
        private string[] m_aPostTransitionBandNames_1 = { "A1", "A2", "A3", "B1", "B2", "B3", "C1", "C2", "C3", "D1", "D2", "D3" };
        private string[] m_aPostTransitionBandNames_2 = { "A4", "B4", "C4", "D4", "G4", "F4", "E4" };
        private string[] m_aPostTransitionBandNames_3 = { "E1", "E2", "E3", "F1", "F2", "F3", "H1", "H2", "H3", "G1", "G2", "G3" };

        #region properties

        public CBRSFreqItem[] PreTransitionList
        {
            get
            {
                return m_preTransitionList;
            }
        }

        public CBRSFreqItem[] PostTransitionList
        {
            get
            {
                return m_postTransitionList;
            }
        }

        public CBRSFreqItem[] PreDoubleTransitionList
        {
            get
            {
                return m_preDoubleTransitionList;
            }
        }

        public CBRSFreqItem[] PostDoubleTransitionList
        {
            get
            {
                return m_postDoubleTransitionList;
            }
        }

        public CBRSFreqItem[] PreQuadTransitionList
        {
            get
            {
                return m_preQuadTransitionList;
            }
        }

        public CBRSFreqItem[] PostQuadTransitionList
        {
            get
            {
                return m_postQuadTransitionList;
            }
        }

        public CExtBRSFreqItem[] ExtTransitionList
        {
            get
            {
                return m_extTransitionList;
            }
        }

        #endregion

        /// <summary>
        /// Numbering starts at 1, so eBPPreTransition is 2 and eBPPostTransition is 3; these
        /// integers form the band plan part of the m_transitionLists keys, and no lists exist for
        /// the other two values.
        /// </summary>
        public enum eBandPalns
        {
            eBPNone = 1,
            eBPPreTransition,
            eBPPostTransition,
            eBPNotFCCNotation
        }

        public CBRSObj()
        {
            try
            {
                int nBandsNumber = 0;
                int nTransitionBandsNumber = 0;

                // 12 + 7 + 12 = 31 post names.
                nBandsNumber = m_aPostTransitionBandNames_1.Length +
                               m_aPostTransitionBandNames_2.Length +
                               m_aPostTransitionBandNames_3.Length;

                m_postTransitionList = new CBRSFreqItem[nBandsNumber];
                // Each of the three post segments loses one entry in the two-band list and three
                // in the four-band list, giving 28 and 22; the pre range is one segment, giving 30
                // and 28.
                m_postDoubleTransitionList = new CBRSFreqItem[nBandsNumber - 3];
                m_postQuadTransitionList = new CBRSFreqItem[nBandsNumber - 9];

                nTransitionBandsNumber = m_aPreTransitionBandNames.Length;

                m_preTransitionList = new CBRSFreqItem[nTransitionBandsNumber];
                m_preDoubleTransitionList = new CBRSFreqItem[nTransitionBandsNumber - 1];
                m_preQuadTransitionList = new CBRSFreqItem[nTransitionBandsNumber - 3];

                // The arrays must be allocated before this call, because it writes into them
                // rather than creating them.
                InitTransitionBandLists();

                InitTransitionListsTable();
            }
            catch (Exception exc)
            {
                // A failure is only logged, leaving whatever lists were built; lookups for missing
                // keys then return null.
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        #region Implementation of IDisposable

        public void Dispose()
        {
            Dispose(true);
            // With finalization suppressed, the finalizer does not run after an explicit dispose.
            GC.SuppressFinalize(this);
        }

        void IDisposable.Dispose()
        {
            Dispose();
        }

        protected virtual void Dispose(bool disposing)
        {
            try
            {
                // The flag turns repeated calls into no-ops; after disposal every list property
                // and GetTransitionList return null.
                if (!m_disposed)
                {
                    // From the finalizer (disposing false) only the flag is set, and the arrays
                    // are left to the garbage collector.
                    if (disposing)
                    {
                        Array.Clear(m_preTransitionList, 0, m_preTransitionList.Length);
                        m_preTransitionList = null;
                        Array.Clear(m_preDoubleTransitionList, 0, m_preDoubleTransitionList.Length);
                        m_preDoubleTransitionList = null;
                        Array.Clear(m_preQuadTransitionList, 0, m_preQuadTransitionList.Length);
                        m_preQuadTransitionList = null;
                        Array.Clear(m_postTransitionList, 0, m_postTransitionList.Length);
                        m_postTransitionList = null;
                        Array.Clear(m_postDoubleTransitionList, 0, m_postDoubleTransitionList.Length);
                        m_postDoubleTransitionList = null;
                        Array.Clear(m_postQuadTransitionList, 0, m_postQuadTransitionList.Length);
                        m_postQuadTransitionList = null;

                        Array.Clear(m_aPreTransitionBandNames, 0, m_aPreTransitionBandNames.Length);
                        m_aPreTransitionBandNames = null;
                        Array.Clear(m_aPostTransitionBandNames_1, 0, m_aPostTransitionBandNames_1.Length);
                        m_aPostTransitionBandNames_1 = null;
                        Array.Clear(m_aPostTransitionBandNames_2, 0, m_aPostTransitionBandNames_2.Length);
                        m_aPostTransitionBandNames_2 = null;
                        Array.Clear(m_aPostTransitionBandNames_3, 0, m_aPostTransitionBandNames_3.Length);
                        m_aPostTransitionBandNames_3 = null;

                        // These two may never have been created, so they are checked for null.
                        if (m_extTransitionList != null)
                        {
                            Array.Clear(m_extTransitionList, 0, m_extTransitionList.Length);
                            m_extTransitionList = null;
                        }

                        if (m_transitionLists != null)
                        {
                            m_transitionLists.Clear();
                            m_transitionLists = null;
                        }
                    }

                    m_disposed = true;
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// destructor will be here for during debug step don't remove it
        /// </summary>
        ~CBRSObj()
        {
            try
            {
                Dispose(false);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        #endregion Implementation of IDisposable

        /// <summary>
        /// Initialize Pre-Transition and Post-Transition lists of Bands
        /// </summary>
        /// <returns> True if the lists were successfully initialized</returns>
        private bool InitTransitionBandLists()
        {
            // Pre entries go straight into the field arrays, while each post segment is built in
            // temporary arrays and copied in at offsets that keep the segments contiguous: single
            // entries at 0, 12 and 19, two-band entries at 0, 11 and 17, and four-band entries at
            // 0, 9 and 13, filling 31, 28 and 22 slots.
            try
            {
                CBRSFreqItem[] concatPostTransitionList = null;
                CBRSFreqItem[] concatPostDoubleTransitionList = null;
                CBRSFreqItem[] concatPostQuadTransitionList = null;

                bool isSuccessful = false;

                //PRE-TRANSITION BANDS
                BuildTransitionBandsTable(ref m_preTransitionList,
                                          ref m_preDoubleTransitionList,
                                          ref m_preQuadTransitionList,
                                          ref m_aPreTransitionBandNames,
                                          BRS_PRE_Transition_MIN,
                                          BRS_PRE_Transition_MAX,
                                          BRS_Transition_STEP_6);

                //POST-TRANSITION BANDS_1
                concatPostTransitionList = new CBRSFreqItem[m_aPostTransitionBandNames_1.Length];
                concatPostDoubleTransitionList = new CBRSFreqItem[m_aPostTransitionBandNames_1.Length - 1];
                concatPostQuadTransitionList = new CBRSFreqItem[m_aPostTransitionBandNames_1.Length - 3];

                BuildTransitionBandsTable(ref concatPostTransitionList,
                                          ref concatPostDoubleTransitionList,
                                          ref concatPostQuadTransitionList,
                                          ref m_aPostTransitionBandNames_1,
                                          BRS_POST_Transition_MIN_1,
                                          BRS_POST_Transition_MAX_1,
                                          BRS_Transition_STEP_5_5);

                concatPostTransitionList.CopyTo(m_postTransitionList, 0);
                concatPostDoubleTransitionList.CopyTo(m_postDoubleTransitionList, 0);
                concatPostQuadTransitionList.CopyTo(m_postQuadTransitionList, 0);

                //POST-TRANSITION BANDS_2
                concatPostTransitionList = new CBRSFreqItem[m_aPostTransitionBandNames_2.Length];
                concatPostDoubleTransitionList = new CBRSFreqItem[m_aPostTransitionBandNames_2.Length - 1];
                concatPostQuadTransitionList = new CBRSFreqItem[m_aPostTransitionBandNames_2.Length - 3];

                BuildTransitionBandsTable(ref concatPostTransitionList,
                                          ref concatPostDoubleTransitionList,
                                          ref concatPostQuadTransitionList,
                                          ref m_aPostTransitionBandNames_2,
                                          BRS_POST_Transition_MIN_2,
                                          BRS_POST_Transition_MAX_2,
                                          BRS_Transition_STEP_6);

                concatPostTransitionList.CopyTo(m_postTransitionList, m_aPostTransitionBandNames_1.Length);
                concatPostDoubleTransitionList.CopyTo(m_postDoubleTransitionList, m_aPostTransitionBandNames_1.Length - 1);
                concatPostQuadTransitionList.CopyTo(m_postQuadTransitionList, m_aPostTransitionBandNames_1.Length - 3);

                //POST-TRANSITION BANDS_3
                concatPostTransitionList = new CBRSFreqItem[m_aPostTransitionBandNames_3.Length];
                concatPostDoubleTransitionList = new CBRSFreqItem[m_aPostTransitionBandNames_3.Length - 1];
                concatPostQuadTransitionList = new CBRSFreqItem[m_aPostTransitionBandNames_3.Length - 3];

                BuildTransitionBandsTable(ref concatPostTransitionList,
                                          ref concatPostDoubleTransitionList,
                                          ref concatPostQuadTransitionList,
                                          ref m_aPostTransitionBandNames_3,
                                          BRS_POST_Transition_MIN_3,
                                          BRS_POST_Transition_MAX_3,
                                          BRS_Transition_STEP_5_5);

                concatPostTransitionList.CopyTo(m_postTransitionList, m_aPostTransitionBandNames_1.Length + m_aPostTransitionBandNames_2.Length);
                // 12 + 7 - 2 = 17, because the earlier segments contributed 11 and 6 two-band
                // entries.
                concatPostDoubleTransitionList.CopyTo(m_postDoubleTransitionList, (m_aPostTransitionBandNames_1.Length + m_aPostTransitionBandNames_2.Length) - 2);
                // 12 + 7 - 6 = 13, because the earlier segments contributed 9 and 4 four-band
                // entries.
                concatPostQuadTransitionList.CopyTo(m_postQuadTransitionList, (m_aPostTransitionBandNames_1.Length + m_aPostTransitionBandNames_2.Length) - 6);

                isSuccessful = true;

                return isSuccessful;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }
        }

        /// <summary>
        /// Init standard transition lists of CBRSFreqItems
        /// </summary>
        /// <param name="p_min">min frequency</param>
        /// <param name="p_max">max frequency</param>
        /// <param name="p_step">minimal allowed step</param>
        private void BuildTransitionBandsTable(ref CBRSFreqItem[] p_preList,
                                                ref CBRSFreqItem[] p_preDoubleList,
                                                ref CBRSFreqItem[] p_preQuadList,
                                                ref string[] p_transBandNames,
                                                float p_min,
                                                float p_max,
                                                float p_step)
        {
            try
            {
                Int32 i = 0;

                // floatValue2 is the middle of band i (min + step/2), floatValue is the boundary
                // between bands i and i+1 and so the middle of the pair, and floatValue3 is the
                // middle of bands i..i+3 (min + 2*step); pre example: A1 at 2503, A1,B1 at 2506,
                // A1,B1,A2,B2 at 2512.
                float floatValue = p_min + p_step;
                float floatValue2 = p_min + p_step / 2;
                float floatValue3 = p_min + p_step * 2;
                // Convert.ToInt32 rounds the quotient to the nearest integer, so a range that is
                // not an exact multiple of the step still yields a count.
                Int32 nNumberOfBands = Convert.ToInt32((p_max - p_min) / p_step);

                // On a mismatch nothing is written and no log entry is made, so the arrays keep
                // null entries.
                if (nNumberOfBands == p_transBandNames.Length)
                {
                    // The caller's arrays need at least n, n-1 and n-3 slots; writing past them
                    // throws, and the exception is logged with the arrays partly filled.
                    for (i = 0; i < nNumberOfBands; i++)
                    {
                        p_preList[i] = new CBRSFreqItem(p_transBandNames[i], floatValue2);
                        floatValue2 += p_step;

                        // Two-band entries stop one short of the end and four-band entries three
                        // short, since they name the next one or three bands; labels join names
                        // with commas, e.g. "A1,B1,A2,B2".
                        if (i < nNumberOfBands - 1)
                        {
                            p_preDoubleList[i] = new CBRSFreqItem(p_transBandNames[i] + "," + p_transBandNames[i + 1], floatValue);
                            floatValue += p_step;

                            if (i < nNumberOfBands - 3)
                            {
                                p_preQuadList[i] = new CBRSFreqItem(p_transBandNames[i] + "," + p_transBandNames[i + 1] + ","
                                                                            + p_transBandNames[i + 2] + "," + p_transBandNames[i + 3], floatValue3);
                                floatValue3 += p_step;
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Build CBRSFreqList by extended MIB 
        /// </summary>
        /// <param name="p_minFrequency">Minimal  allowed frequency</param>
        /// <param name="p_maxFrequency">Maximal allowed frequency</param>
        /// <param name="p_frequencyResolution">Frequency resolution</param>
        private void InitExtTransitionList(Int32 p_minFrequency, Int32 p_maxFrequency, Int32 p_frequencyResolution)
        {
            try
            {
                float floatFreqValue = Convert.ToSingle(p_minFrequency);
                float floatFreqResolution = Convert.ToSingle(p_frequencyResolution);

                // Resolutions above 100 are divided by 1000, so 250 becomes 0.25 and 5000 becomes
                // 5, while 100 or less is used as given.
                if (floatFreqResolution > CBRSFreqItem.HIGH_FREQ_RESOLUTION)
                    floatFreqResolution = floatFreqResolution / CBRSFreqItem.FREQ_VALUE_KHZ_MULT;

                if (floatFreqResolution > 0)
                {
                    // Example: min 2500, max 2510 and resolution 2500 (so 2.5) give floor(10/2.5)
                    // = 4, and the list holds 5 entries from 2500 to 2510, both ends included.
                    Int32 nNumberOfBands = Convert.ToInt32(Math.Floor((p_maxFrequency - p_minFrequency) / floatFreqResolution));

                    Int32 i = 0;
                    // A non-positive resolution, or a range shorter than one step, leaves any
                    // previous m_extTransitionList in place.
                    if (nNumberOfBands > 0)
                    {
                        m_extTransitionList = new CExtBRSFreqItem[nNumberOfBands + 1];

                        for (i = 0; i <= nNumberOfBands; i++)
                        {
                            // Each value is computed from the start rather than accumulated, so
                            // rounding does not build up along the list.
                            floatFreqValue = Convert.ToSingle(p_minFrequency + (double)i * floatFreqResolution);
                            // The label is the float's ToString text, which follows the current
                            // culture.
                            m_extTransitionList[i] = new CExtBRSFreqItem(floatFreqValue.ToString(), floatFreqValue);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Build hashtable of lists by CBW and band plan names
        /// {key = CBW + BandPlanName; value = Array of CBRSFreqList}
        /// </summary>
        void InitTransitionListsTable()
        {
            try
            {
                // Clearing an existing table lets a second call rebuild it; otherwise Add would
                // throw on the keys already present.
                if (m_transitionLists == null)
                    m_transitionLists = new Hashtable();
                else
                    m_transitionLists.Clear();

                // Keys are "52", "102" and "202" for pre, and "53", "103" and "203" for post.
                m_transitionLists.Add("5" + ((int)eBandPalns.eBPPreTransition).ToString(), m_preTransitionList);
                m_transitionLists.Add("10" + ((int)eBandPalns.eBPPreTransition).ToString(), m_preDoubleTransitionList);
                m_transitionLists.Add("20" + ((int)eBandPalns.eBPPreTransition).ToString(), m_preQuadTransitionList);

                m_transitionLists.Add("5" + ((int)eBandPalns.eBPPostTransition).ToString(), m_postTransitionList);
                m_transitionLists.Add("10" + ((int)eBandPalns.eBPPostTransition).ToString(), m_postDoubleTransitionList);
                m_transitionLists.Add("20" + ((int)eBandPalns.eBPPostTransition).ToString(), m_postQuadTransitionList);

            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Can be called repeatedly, and each call that yields at least one step replaces the
        /// stepped list.
        /// </summary>
        internal void UpdateObjData(Int32 p_minFrequency, Int32 p_maxFrequency, Int32 p_frequencyResolution)
        {
            try
            {
                InitExtTransitionList(p_minFrequency, p_maxFrequency, p_frequencyResolution);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// The plan must be passed as its enum number in text, e.g. ("10", "3") looks up "103" and
        /// returns the post two-band list; any other pair, or a disposed object, yields null, and
        /// the array returned is the stored one itself.
        /// </summary>
        public CBRSFreqItem[] GetTransitionList(String p_CBW, String p_bandPlan)
        {
            CBRSFreqItem[] transitionList = null;

            try
            {
                if (m_transitionLists != null)
                {
                    if (m_transitionLists.ContainsKey(p_CBW + p_bandPlan))
                        transitionList = (CBRSFreqItem[])m_transitionLists[p_CBW + p_bandPlan];
                }

                return transitionList;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return transitionList;
            }
        }
    }
}
