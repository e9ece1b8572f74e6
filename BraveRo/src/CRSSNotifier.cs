/*
 * Maps a description of a link's two antennas and its RSS balance to one of eight resource
 * strings. A single instance, reached through Singleton<CRSSNotifier>.Instance, fills a dictionary
 * once in its constructor. Each key joins the local type, the opposite type, the local integrated
 * flag and the opposite integrated flag with "_", then appends the balance with no separator, as
 * in "INTEGRATED_EXTERNAL_False_True-1". getRSSNote builds the same key from its arguments and
 * turns the stored eAlarms value into an index into m_rssBalanace; any combination never added
 * yields an empty string. The static GetRSSNote and RSS_BALANCE wrap that instance.
 */
using System;
using WmuxCommonCS;
using System.Collections.Generic;

namespace BraveRo
{
    public sealed class CRSSNotifier : Singleton<CRSSNotifier>, IDisposable
    {
        /// <summary>
        /// Only the initial capacity of the dictionary. The loops over eAntennaType decide the real
        /// count, and the dictionary grows if that count is larger.
        /// </summary>
        private const int NUMBER_OF_RSS_NOTES = 54;

        #region Members
	    /// <summary>
	    /// Set once disposal has run, so a second Dispose call does nothing.
	    /// </summary>
	    private bool m_disposed;
        /// <summary>
        /// Maps the combined key text to an eAlarms number that is used as an array index. It is
        /// null after disposal.
        /// </summary>
        Dictionary<string,short> m_rssNotesDictionary;

        /// <summary>
        /// Order matters: position n is returned for a stored value of n, so Alarm1 selects
        /// rssMsgRssBalance0 and Alarm8 selects rssMsgRssBalance7.
        /// </summary>
        readonly string[] m_rssBalanace = new string[] { GlobalResource.rssMsgRssBalance0 ,
                                                         GlobalResource.rssMsgRssBalance1 ,
                                                         GlobalResource.rssMsgRssBalance2 ,
                                                         GlobalResource.rssMsgRssBalance3 ,
                                                         GlobalResource.rssMsgRssBalance4 ,
                                                         GlobalResource.rssMsgRssBalance5 ,
                                                         GlobalResource.rssMsgRssBalance6 ,
                                                         GlobalResource.rssMsgRssBalance7 };
        #endregion

        #region Enums
        /// <summary>
        /// The stored values 0 to 7 are indexes into m_rssBalanace. NoAlarm is only the starting
        /// value of a lookup and is never stored.
        /// </summary>
        private enum eAlarms : short
        {
            NoAlarm = -1,
            Alarm1 = 0,
            Alarm2 = 1,
            Alarm3 = 2,
            Alarm4 = 3,
            Alarm5 = 4,
            Alarm6 = 5,
            Alarm7 = 6,
            Alarm8 = 7
        }
        #endregion

        /// <summary>
        /// Ctor
        /// </summary>
        private CRSSNotifier()
        {
            // The whole table is built here, once per instance, before any lookup.
            buildRSSNotesDict();
        }

        ~CRSSNotifier()
        {
            // Exceptions from disposal during finalization are logged instead of escaping the
            // finalizer.
            try
            {
                Dispose();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                // This guard makes repeated calls harmless.
                if (!m_disposed)
                {
                    // Only the disposing path releases the table and calls the base class. After
                    // that a lookup hits the null dictionary, throws, and getRSSNote returns an
                    // empty string.
                    if (disposing)
                    {
                        m_rssNotesDictionary.Clear(); m_rssNotesDictionary = null;
                        base.Dispose(disposing);
                    }

                    // Indicate that the instance has been disposed.
                    m_disposed = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }



        private void buildRSSNotesDict()
        {
            try
            {
                string key = string.Empty;

                // Dictionary.Add throws on a repeated key. Such an exception would land in the
                // catch below and leave every later combination out of the table.
                m_rssNotesDictionary = new Dictionary<string,short>(NUMBER_OF_RSS_NOTES);

                GlobalConsts.eAntennaType AntennaType = GlobalConsts.eAntennaType.NOT_DEFINED;
                GlobalConsts.eAntennaType opositeAntennaType = GlobalConsts.eAntennaType.NOT_DEFINED;

                //integrated = false && oposite integrated = false

                AntennaType = GlobalConsts.eAntennaType.INTEGRATED;
                //external
                foreach (GlobalConsts.eAntennaType op in Enum.GetValues(typeof(GlobalConsts.eAntennaType)))
                {
                    // Integrated local antenna, neither flag set: for every opposite type except
                    // NOT_DEFINED, balances -2, -1 and 0 give Alarm1, Alarm2 and Alarm3.
                    // NOT_DEFINED never appears as the opposite type in these keys.
                    if (op != GlobalConsts.eAntennaType.NOT_DEFINED)
                    {
                        key = AntennaType + "_" + op + "_False_False-2";
                        m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                        key = AntennaType + "_" + op + "_False_False-1";
                        m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm2);
                        key = AntennaType + "_" + op + "_False_False0";
                        m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm3);
                        // Only an external opposite antenna gets the same three entries with the
                        // opposite integrated flag set as well.
                        if (op == GlobalConsts.eAntennaType.EXTERNAL)
                        {
                            key = AntennaType + "_" + op + "_False_True-2";
                            m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                            key = AntennaType + "_" + op + "_False_True-1";
                            m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm2);
                            key = AntennaType + "_" + op + "_False_True0";
                            m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm3);
                        }
                    }
                }

                // External local antenna with the local flag false. Against an integrated
                // opposite, only balances -2 and -1 have notes.
                AntennaType = GlobalConsts.eAntennaType.EXTERNAL;
                opositeAntennaType = GlobalConsts.eAntennaType.INTEGRATED;

                key = AntennaType + "_" + opositeAntennaType + "_False_False-2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                key = AntennaType + "_" + opositeAntennaType + "_False_False-1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm2);

                //external
                opositeAntennaType = GlobalConsts.eAntennaType.EXTERNAL;
                // Against an external opposite, balances -2, -1, 1 and 2 give Alarm1, Alarm2,
                // Alarm4 and Alarm5 for either opposite flag. Balance 0 has no entry here, so it
                // yields an empty note.
                key = AntennaType + "_" + opositeAntennaType + "_False_False-2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                key = AntennaType + "_" + opositeAntennaType + "_False_False-1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm2);
                key = AntennaType + "_" + opositeAntennaType + "_False_False1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm4);
                key = AntennaType + "_" + opositeAntennaType + "_False_False2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm5);
                key = AntennaType + "_" + opositeAntennaType + "_False_True-2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                key = AntennaType + "_" + opositeAntennaType + "_False_True-1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm2);
                key = AntennaType + "_" + opositeAntennaType + "_False_True1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm4);
                key = AntennaType + "_" + opositeAntennaType + "_False_True2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm5);


                //integrated = true && oposite integrated = false
                AntennaType = GlobalConsts.eAntennaType.EXTERNAL;
                // External local antenna with the local integrated flag set: against an integrated
                // opposite, balances -2 to 0 give Alarm1 to Alarm3.
                opositeAntennaType = GlobalConsts.eAntennaType.INTEGRATED;

                key = AntennaType + "_" + opositeAntennaType + "_True_False-2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                key = AntennaType + "_" + opositeAntennaType + "_True_False-1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm2);
                key = AntennaType + "_" + opositeAntennaType + "_True_False0";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm3);

                //external
                opositeAntennaType = GlobalConsts.eAntennaType.EXTERNAL;
                // Against an external opposite, the same four balances map to the same alarms as
                // in the unflagged external case, for both opposite flags.
                key = AntennaType + "_" + opositeAntennaType + "_True_False-2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                key = AntennaType + "_" + opositeAntennaType + "_True_False-1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm2);
                key = AntennaType + "_" + opositeAntennaType + "_True_False1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm4);
                key = AntennaType + "_" + opositeAntennaType + "_True_False2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm5);
                key = AntennaType + "_" + opositeAntennaType + "_True_True-2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                key = AntennaType + "_" + opositeAntennaType + "_True_True-1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm2);
                key = AntennaType + "_" + opositeAntennaType + "_True_True1";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm4);
                key = AntennaType + "_" + opositeAntennaType + "_True_True2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm5);

                //none
                opositeAntennaType = GlobalConsts.eAntennaType.NONE;
                // Against no opposite antenna, only balance -2 has a note.
                key = AntennaType + "_" + opositeAntennaType + "_True_False-2";
                m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);

                // No local antenna, local flag false: every defined opposite type gets balances -2
                // to 2 mapped to Alarm1, Alarm6, Alarm7, Alarm4 and Alarm8. Again, only an
                // external opposite also gets them with the opposite flag set.
                AntennaType = GlobalConsts.eAntennaType.NONE;

                foreach (GlobalConsts.eAntennaType op in Enum.GetValues(typeof(GlobalConsts.eAntennaType)))
                {
                    if (op != GlobalConsts.eAntennaType.NOT_DEFINED)
                    {
                        key = AntennaType + "_" + op + "_False_False-2";
                        m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                        key = AntennaType + "_" + op + "_False_False-1";
                        m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm6);
                        key = AntennaType + "_" + op + "_False_False0";
                        m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm7);
                        key = AntennaType + "_" + op + "_False_False1";
                        m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm4);
                        key = AntennaType + "_" + op + "_False_False2";
                        m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm8);

                        if (op == GlobalConsts.eAntennaType.EXTERNAL)
                        {
                            key = AntennaType + "_" + op + "_False_True-2";
                            m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm1);
                            key = AntennaType + "_" + op + "_False_True-1";
                            m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm6);
                            key = AntennaType + "_" + op + "_False_True0";
                            m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm7);
                            key = AntennaType + "_" + op + "_False_True1";
                            m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm4);
                            key = AntennaType + "_" + op + "_False_True2";
                            m_rssNotesDictionary.Add(key, (short)eAlarms.Alarm8);
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Only logged, so lookups then work on whatever was added before the failure.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private string getRSSNote(GlobalConsts.eAntennaType p_AntennaType, GlobalConsts.eAntennaType p_opositeAntennaType,
            bool p_isIntegrated, bool p_isOpositeIntegrated, int p_rssBalance)
        {
            try
            {
                // bool.ToString gives "True" or "False" and the enum gives its member name,
                // matching the built keys. Example: INTEGRATED, EXTERNAL, false, true, -1 builds
                // "INTEGRATED_EXTERNAL_False_True-1", which holds Alarm2 (1), so rssMsgRssBalance1
                // is returned. A balance of 3, or any unlisted combination, finds no key.
                string key = p_AntennaType + "_" + p_opositeAntennaType + "_" + p_isIntegrated.ToString() + "_" + 
                             p_isOpositeIntegrated.ToString() + p_rssBalance.ToString();

                // TryGetValue overwrites this with 0 when the key is missing, which is why the
                // branch below tests its return value rather than ret.
                short ret = (short)eAlarms.NoAlarm;

                if (m_rssNotesDictionary.TryGetValue(key,out ret))
                {
                    // This range check keeps the index inside the eight-entry array.
                    if (ret > (short)eAlarms.NoAlarm && ret < m_rssBalanace.Length)
                    {
                        return m_rssBalanace[ret];
                    }
                }

                // A missing key or an out-of-range value gives an empty string, not null.
                return string.Empty;
            }
            catch (Exception ex)
            {
                // This also catches a lookup after disposal, when the dictionary is null.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return string.Empty;
            }
        }

        public static string GetRSSNote(GlobalConsts.eAntennaType p_AntennaType, GlobalConsts.eAntennaType p_opositeAntennaType,
            bool p_isIntegrated, bool p_isOpositeIntegrated, int p_rssBalance)
        {
            // Runs the lookup on the instance returned by Instance, whose constructor built the
            // table.
            return (CRSSNotifier.Instance.getRSSNote(p_AntennaType, p_opositeAntennaType, p_isIntegrated, p_isOpositeIntegrated, p_rssBalance));
        }
        
        public static string[] RSS_BALANCE
        {
            // Returns the array itself rather than a copy, in the index order the lookups use.
            get { return CRSSNotifier.Instance.m_rssBalanace; }
        }
    }
}
