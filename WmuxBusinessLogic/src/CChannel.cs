/*
 * Turns the per-channel records of one community into the channel lists a WinForms view shows, and
 * answers queries about them. UpdateData is the entry point: it sets the master flag, reads the
 * channel count and two product flags, then builds one of two layouts. Without central-frequency
 * support it fills a flat ListViewItem list and a parallel list of scaled integers. With that
 * support it fills one list per CBW (5, 10, 20, 40) from the admin-state lists of the site's
 * available bandwidths, plus a default list. Queries choose the layout from the same flag; in the
 * per-CBW case the general ones read the CBW 20 list. Values are stored scaled to a base of 1000,
 * so displayed text and typed input map to one integer.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Channel Class
    /// </summary>
    public class CChannel : IDisposable
    {
        #region Construction

        /// <summary>
        /// Only stores references and creates empty flat lists. No data is read until UpdateData
        /// runs, so m_isUpdated starts false.
        /// </summary>
        public CChannel(GlobalConsts.eCommunityType p_community, CODUReflectionObj p_siteReflector, CProductID p_productId)
        {
            try
            {
                m_communityStr = p_community;
                m_channelsList = new ArrayList();
                m_channelValuesList = new ArrayList();
                m_isUpdated = false;
                m_productId = p_productId;
                m_siteReflectionObj = p_siteReflector;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region IDisposable Members

        /// <summary>
        /// Call for destructing the object
        /// </summary>
        public void Dispose()
        {
            // Drops the product and reflection references. Later calls that read them, such as
            // UpdateData, end in their catch blocks and are logged.
            try
            {
                m_productId = null;
                m_siteReflectionObj = null;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region Constants

        #region Channels arrays Contants

        /// <summary>
        /// Scale between channel text and stored integers: values above it are taken as already
        /// scaled, and values at or below it are multiplied by it. Example: 5745 stays 5745 and
        /// shows as 5.745, while 36 becomes 36000 and shows as 36.
        /// </summary>
        private const int CHANNEL_FORMAT_BASE = 1000;
        public const int MIN_CHANNELS_INDEX = 1;
        /// <summary>
        /// The manual entry in the default list is keyed one past this value, at 151.
        /// </summary>
        public const int MAX_CHANNELS_INDEX = 150;

        public const string CHANNEL_ALLOWED_STATE = "1";
        public const string CHANNEL_UN_ALLOWED_STATE = "0";

        #endregion

        #region CBW Contants

        public const int MIN_CBW_INDEX = 1;

        public const int MAX_CBW_INDEX = 3;

        /// <summary>
        /// The CBW constants serve both as keys of m_channelsCBWList and as the result of dividing
        /// CurrentChannelBandwidthValue by 1000, e.g. 20000 gives 20.
        /// </summary>
        public const int CBW_INDEX_5 = 5;

        public const int CBW_INDEX_10 = 10;

        public const int CBW_INDEX_20 = 20;

        public const int CBW_INDEX_40 = 40;

        /// <summary>
        /// Key of the manual-entry item in the default list. Defaults are keyed by channel index,
        /// so this key lies past the last channel index and sorts the manual entry last.
        /// </summary>
        private const int OTHER_INDEX = MAX_CHANNELS_INDEX + 1;

        #endregion

        #endregion

        #region Local Structures

        /// <summary>
        /// Display text and scaled integer of one default-list entry; the manual entry uses -1 as
        /// its integer.
        /// </summary>
        private struct ChannelValue
        {
            public string ValueStr;
            public int ValueInt;

            public ChannelValue(string p_valueStr, int p_valueInt)
            {
                ValueStr = p_valueStr;
                ValueInt = p_valueInt;
            }
        }

        #endregion

        #region GUI Interface

        /// <summary>
        /// Copied from the reflection object on each UpdateData. A value of zero or less makes both
        /// builders skip their work.
        /// </summary>
        public int ChannelsNumber
        {
            get { return m_channelsNumber; }
        }

        /// <summary>
        /// Holds a meaningful value only after UpdateData has set it.
        /// </summary>
        public bool isMaster
        {
            get { return m_isMaster; }
        }

        /// <summary>
        /// Returns the stored list itself, not a copy, so a caller that changes it changes this
        /// object's state. In per-CBW mode it returns the CBW 20 list, or a new empty list when
        /// none was built.
        /// </summary>
        public ArrayList ChannelsList
        {
            get
            {
                if (m_isCentralFrequencySupported)
                {
                    return (GetChannelsList(CBW_INDEX_20));
                }
                return m_channelsList;
            }
        }

        /// <summary>
        /// In flat mode this counts m_channelValuesList, which has one entry per item in
        /// m_channelsList. In per-CBW mode it counts the CBW 20 list, unchecked items included.
        /// </summary>
        public int NumOfEnabledChannels
        {
            get
            {
                if (m_isCentralFrequencySupported)
                {
                    return (GetNumberOfEnabledChannels(CBW_INDEX_20));
                }
                else
                {
                    if (m_channelValuesList != null)
                    {
                        return (m_channelValuesList.Count);
                    }
                    else
                    {
                        return (0);
                    }
                }
            }
        }

        /// <summary>
        /// Set true by UpdateData; the setter lets callers clear it again.
        /// </summary>
        public bool IsUpdated
        {
            get { return m_isUpdated; }
            set { m_isUpdated = value; }
        }

        /// <summary>
        /// Order matters here: m_channelsNumber and the two product flags must be set before
        /// building, because the builders read them. The builders' return values are ignored, so
        /// m_isUpdated becomes true even if a build failed and logged internally. Only an exception
        /// in this method, such as a null reflection object, leaves m_isUpdated unchanged.
        /// </summary>
        public void UpdateData(SortedList<int, CChannelData> p_channelsDataList)
        {
            try
            {
                // m_isMaster is set to true only when the community matches the master type, and
                // is set back to false on every update where it does not match.
                m_isMaster = false;
                if (m_communityStr == GlobalConsts.eCommunityType.GENERAL &&
                    m_siteReflectionObj.MasterCommunityType == GlobalConsts.eCommunityType.GENERAL)
                {
                    m_isMaster = true;
                }
                else if (m_communityStr == GlobalConsts.eCommunityType.PRIVATE &&
                    m_siteReflectionObj.MasterCommunityType == GlobalConsts.eCommunityType.PRIVATE)
                {
                    m_isMaster = true;
                }

                m_channelsNumber = m_siteReflectionObj.ChannelsNumber;
                m_isDisabledFrequenciesSupported = m_productId.DisabledFrequenciesSupported;

                m_isCentralFrequencySupported = m_productId.CentralFrequencySupported;

                if (m_isCentralFrequencySupported)
                {
                    GetChannelsLists(p_channelsDataList);
                }
                else
                {
                    GetChannelsList(p_channelsDataList);
                }

                m_isUpdated = true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Accepts text such as "5.745" or "5745": values under 1000 are scaled up, so both give
        /// 5745 and match the stored form. Null, non-numeric input or an empty value list gives
        /// false.
        /// </summary>
        public bool isChannelEnabled(string p_channelValue)
        {
            try
            {
                int channelValue = 0;
                bool isEnabled = false;

                if (m_isCentralFrequencySupported)
                {
                    return (IsChannelEnabled(p_channelValue, CBW_INDEX_20));
                }
                else
                {
                    if (m_channelValuesList != null && m_channelValuesList.Count > 0 && p_channelValue != null && GlobalMethods.IsNumeric(p_channelValue))
                    {
                        if (double.Parse(p_channelValue) < CHANNEL_FORMAT_BASE)
                        {
                            // Convert.ToInt32 rounds to the nearest integer. This absorbs floating
                            // error, since 5.745 × 1000 is not exact in double, and it also maps
                            // "5.7454" to 5745.
                            channelValue = System.Convert.ToInt32(double.Parse(p_channelValue) * CHANNEL_FORMAT_BASE);
                        }
                        else
                        {
                            channelValue = System.Convert.ToInt32(double.Parse(p_channelValue));
                        }

                        // ArrayList.Contains compares the boxed ints by value.
                        if (m_channelValuesList.Contains(channelValue))
                        {
                            isEnabled = true;
                        }
                    }
                }

                return isEnabled;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Only the per-CBW builder fills the default list, so in flat mode this method always
        /// returns null.
        /// </summary>
        public string[] GetDefaultListStr()
        {
            string[] defaultList = null;
            int index = 0;

            try
            {
                // Returns null when no defaults exist. The order follows the sorted channel index,
                // so the manual entry comes last.
                if (m_channelsDefaultList != null && m_channelsDefaultList.Count > 0)
                {
                    defaultList = new string[m_channelsDefaultList.Count];
                    foreach (ChannelValue channelValue in m_channelsDefaultList.Values)
                    {
                        defaultList[index] = channelValue.ValueStr;
                        index++;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }

            return defaultList;
        }

        /// <summary>
        /// Walks the same sorted list as GetDefaultListStr, so position i in both arrays describes
        /// the same entry; the manual entry gives -1 in the last slot.
        /// </summary>
        public int[] GetDefaultListInt()
        {
            int[] defaultList = null;
            int index = 0;

            try
            {
                if (m_channelsDefaultList != null && m_channelsDefaultList.Count > 0)
                {
                    defaultList = new int[m_channelsDefaultList.Count];
                    foreach (ChannelValue channelValue in m_channelsDefaultList.Values)
                    {
                        defaultList[index] = channelValue.ValueInt;
                        index++;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }

            return defaultList;
        }

        /// <summary>
        /// A CBW key that was never built makes the SortedList indexer throw; the catch logs it,
        /// and the method falls through to a new empty list. A list that was built is returned by
        /// reference.
        /// </summary>
        public ArrayList GetChannelsList(int p_CBWindex)
        {
            try
            {
                if (m_channelsCBWList != null && m_channelsCBWList[p_CBWindex] != null)
                {
                    return m_channelsCBWList[p_CBWindex];
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return new ArrayList();
        }

        /// <summary>
        /// Counts every item the admin state allowed for that CBW, checked or not. An unknown key
        /// is logged and gives 0.
        /// </summary>
        public int GetNumberOfEnabledChannels(int p_CBWindex)
        {
            try
            {
                if (m_channelsCBWList != null && m_channelsCBWList[p_CBWindex] != null)
                {
                    return (m_channelsCBWList[p_CBWindex].Count);
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return 0;
        }

        /// <summary>
        /// Parses and scales the input the same way as isChannelEnabled, then scans the CBW list in
        /// order, comparing each item's Tag value, which the builder stored already scaled.
        /// </summary>
        public bool IsChannelEnabled(string p_channelValue, int p_CBWindex)
        {
            try
            {
                int channelValue = 0;
                bool isEnabled = false;

                if (m_channelsCBWList != null && m_channelsCBWList[p_CBWindex] != null && m_channelsCBWList[p_CBWindex].Count > 0 &&
                    p_channelValue != null && GlobalMethods.IsNumeric(p_channelValue))
                {
                    if (double.Parse(p_channelValue) < CHANNEL_FORMAT_BASE)
                    {
                        channelValue = System.Convert.ToInt32(double.Parse(p_channelValue) * CHANNEL_FORMAT_BASE);
                    }
                    else
                    {
                        channelValue = System.Convert.ToInt32(double.Parse(p_channelValue));
                    }

                    foreach (ListViewItem channelValueItem in m_channelsCBWList[p_CBWindex])
                    {
                        if ((((CChannelData)(channelValueItem.Tag)).ChannelValue) == channelValue)
                        {
                            isEnabled = true;
                            break;
                        }
                    }
                }

                return isEnabled;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Builds the grid from AirMinfreq to AirMaxfreq inclusive, in whole steps of
        /// AirFrequencyResolution. Example: 5000, 5010 and step 5 give count 10 / 5 + 1 = 3, so the
        /// result is 5000, 5005, 5010. A maximum below the minimum by a step or more gives a count
        /// of zero or less and returns null. A step of 0 makes the count conversion throw, which is
        /// logged and returns null.
        /// </summary>
        internal double[] GetChannelsArrayDouble()
        {
            double[] freqs = null;

            try
            {
                double start = m_siteReflectionObj.AirMinfreq;
                int reso = m_siteReflectionObj.AirFrequencyResolution;
                int count = System.Convert.ToInt32((m_siteReflectionObj.AirMaxfreq - start) / reso) + 1;
                if (count > 0)
                {
                    freqs = new double[count];
                    for (int i = 0; i < count; i++)
                    {
                        freqs[i] = start;
                        start = start + reso;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }

            return freqs;
        }

        /// <summary>
        /// Returns the band edges around the current frequency, half the bandwidth on each side:
        /// midFreq 5800 with CBW 20 gives 5790 and 5810. A bandwidth other than 5, 10, 20 or 40
        /// leaves both edges at 0.
        /// </summary>
        internal double[] GetCbwArrayDouble()
        {
            double[] freqs = null;

            try
            {
                double start = 0;
                double end = 0;
                double midFreq = Link.BasicDataObj.CurrentFrequencyObj.AttrValue;
                switch (System.Convert.ToInt32(m_siteReflectionObj.CurrentChannelBandwidthValue / CHANNEL_FORMAT_BASE))
                {

                    case CBW_INDEX_5:
                        start = midFreq - 2.5;
                        end = midFreq + 2.5;
                        break;
                    case CBW_INDEX_10:
                        start = midFreq - 5;
                        end = midFreq + 5;
                        break;
                    case CBW_INDEX_20:
                        start = midFreq - 10;
                        end = midFreq + 10;
                        break;
                    case CBW_INDEX_40:
                        start = midFreq - 20;
                        end = midFreq + 20;
                        break;

                }
                // start < end holds only when a case matched, so an unknown bandwidth returns
                // null.
                if (start < end)
                {
                    freqs = new double[2] { start, end };
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }

            return freqs;
        }

        /// <summary>
        /// Collects the scaled values of the checked items in the current CBW's list, in list
        /// order. Returns null when that list is empty or has no checked item. It also returns null
        /// when the list was never built, because the indexer throws and the catch logs it.
        /// </summary>
        internal double[] GetAcsChannelsArrayDouble()
        {
            double[] freqs = null;
            List<double> freqsList = null;

            try
            {
                int index = System.Convert.ToInt32(m_siteReflectionObj.CurrentChannelBandwidthValue / CHANNEL_FORMAT_BASE);

                if (m_channelsCBWList[index] != null && m_channelsCBWList[index].Count > 0)
                {
                    freqsList = new List<double>();

                    foreach (ListViewItem item in m_channelsCBWList[index])
                    {
                        if (((CChannelData)(item.Tag)).IsChannelChecked)
                        {
                            freqsList.Add((double)((CChannelData)(item.Tag)).ChannelValue);
                        }
                    }
                    if (freqsList.Count > 0)
                    {
                        freqs = new double[freqsList.Count];
                        for (int i = 0; i < freqsList.Count; i++)
                        {
                            freqs[i] = freqsList[i];
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }

            return freqs;
        }

        /// <summary>
        /// Converts the current bandwidth to a CBW key the same way as the other queries, e.g.
        /// 10000 gives 10, then returns that bandwidth's frequency admin list or null.
        /// </summary>
        internal SortedList<int, bool> GetAdminChannelsFreqList()
        {
            int index = System.Convert.ToInt32(m_siteReflectionObj.CurrentChannelBandwidthValue / CHANNEL_FORMAT_BASE);

            return GetAdminChannelsFreqList(index);
        }

        /// <summary>
        /// Searches the site's available bandwidths in order; the first item whose CBWValue equals
        /// p_CBW supplies its ChannelsAdminStateList, which GetChannelsLists indexes by channel
        /// index. Returns null when no item matches or the scan throws.
        /// </summary>
        private SortedList<int, bool> GetAdminChannelsList(int p_CBW)
        {
            try
            {
                foreach (CCBWItemWrapper item in m_siteReflectionObj.AvailableChannelBandwidths)
                {
                    if (item.CBWValue == p_CBW)
                    {
                        return item.ChannelsAdminStateList;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return null;
        }

        /// <summary>
        /// Performs the same search as GetAdminChannelsList but returns the matching item's
        /// ChannelsAdminStateFreqList.
        /// </summary>
        internal SortedList<int, bool> GetAdminChannelsFreqList(int p_CBW)
        {
            try
            {
                foreach (CCBWItemWrapper item in m_siteReflectionObj.AvailableChannelBandwidths)
                {
                    if (item.CBWValue == p_CBW)
                    {
                        return item.ChannelsAdminStateFreqList;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return null;
        }
        #endregion

        #region Data member

        private int m_channelsNumber;
        /// <summary>
        /// Community this instance serves; UpdateData compares it with the site's master community
        /// type.
        /// </summary>
        private GlobalConsts.eCommunityType m_communityStr;
        /// <summary>
        /// Flat-mode ListViewItems, each with a new CChannelData in its Tag that holds the scaled
        /// value.
        /// </summary>
        private ArrayList m_channelsList;
        /// <summary>
        /// Flat-mode scaled values, added in step with m_channelsList, so both lists have the same
        /// count and order.
        /// </summary>
        private ArrayList m_channelValuesList;
        private bool m_isMaster;
        private bool m_isDisabledFrequenciesSupported;
        /// <summary>
        /// Selects the flat or per-CBW layout for every query; set from the product ID on each
        /// UpdateData.
        /// </summary>
        private bool m_isCentralFrequencySupported;
        /// <summary>
        /// Per-CBW mode only. Keys are channel indexes, with the manual entry under OTHER_INDEX, so
        /// iteration runs in channel order with the manual entry last.
        /// </summary>
        private SortedList<int, ChannelValue> m_channelsDefaultList;
        /// <summary>
        /// Per-CBW mode only. Keys are the four CBW constants, and each list holds clones of the
        /// items the admin state allows for that CBW.
        /// </summary>
        private SortedList<int, ArrayList> m_channelsCBWList;
        private bool m_isUpdated = false;
        private CProductID m_productId = null;
        private CODUReflectionObj m_siteReflectionObj;

        #endregion

        #region Misc methodes

        /// <summary>
        /// Flat-mode builder. When m_channelsNumber is zero or less nothing is cleared, so the
        /// previous lists stay. Otherwise it clears both lists and adds every channel, or only
        /// those marked Available when disabled frequencies are supported. Returns false only after
        /// logging an exception, which can leave the lists partly filled.
        /// </summary>
        private bool GetChannelsList(SortedList<int, CChannelData> p_channelsDataList)
        {
            try
            {
                ListViewItem item = null;
                string channelStr = string.Empty;
                int channelValue = 0;
                CChannelData channelData = null;

                if (m_channelsNumber > 0)
                {
                    if (m_channelValuesList == null)
                    {
                        m_channelValuesList = new ArrayList();
                    }
                    else
                    {
                        m_channelValuesList.Clear();
                    }

                    if (m_channelsList == null)
                    {
                        m_channelsList = new ArrayList();
                    }
                    else
                    {
                        m_channelsList.Clear();
                    }


                    foreach (CChannelData channelDataTmp in p_channelsDataList.Values)
                    {
                        if (!m_isDisabledFrequenciesSupported || (m_isDisabledFrequenciesSupported && channelDataTmp.Available))
                        {
                            // Values at or below 1000 are scaled up and shown as the plain number;
                            // 1000 itself becomes 1000000 and shows as 1000.
                            if (channelDataTmp.ChannelValue > CHANNEL_FORMAT_BASE)
                            {
                                channelValue = channelDataTmp.ChannelValue;
                                channelStr = string.Format("{0:0.000}", (double.Parse(System.Convert.ToString(channelDataTmp.ChannelValue))) / CHANNEL_FORMAT_BASE);
                            }
                            else
                            {
                                channelValue = channelDataTmp.ChannelValue * CHANNEL_FORMAT_BASE;
                                channelStr = channelDataTmp.ChannelValue.ToString();
                            }

                            m_channelValuesList.Add(channelValue);

                            item = new ListViewItem();
                            item.Text = channelStr;
                            item.Checked = channelDataTmp.IsChannelChecked;
                            // A new CChannelData is created rather than reusing channelDataTmp, so
                            // the item holds the scaled value while the caller's record keeps its
                            // original one.
                            channelData = new CChannelData();
                            channelData.ChannelValue = channelValue;
                            channelData.ChannelIndex = channelDataTmp.ChannelIndex;
                            channelData.IsChannelChecked = channelDataTmp.IsChannelChecked;
                            item.Tag = channelData;
                            m_channelsList.Add(item);
                        }
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Per-CBW builder. It clears and refills the default list. For each channel, with no
        /// Available filter, it builds one item and adds a clone to each CBW list whose admin state
        /// is true for that channel index. The four lists are stored only after the loop, so an
        /// exception inside it, such as a channel index missing from an admin list, leaves
        /// m_channelsCBWList empty and returns false. With m_channelsNumber zero or less nothing is
        /// cleared or rebuilt.
        /// </summary>
        private bool GetChannelsLists(SortedList<int, CChannelData> p_channelsDataList)
        {
            try
            {
                ListViewItem item = null;
                string channelStr = string.Empty;
                int channelValue = 0;
                CChannelData channelData = null;

                SortedList<int, bool> cbwAvailableList = null;


                ArrayList cbw5Lists = new ArrayList();
                ArrayList cbw10Lists = new ArrayList();
                ArrayList cbw20Lists = new ArrayList();
                ArrayList cbw40Lists = new ArrayList();

                if (m_channelsNumber > 0)
                {
                    if (m_channelsDefaultList == null)
                    {
                        m_channelsDefaultList = new SortedList<int, ChannelValue>();
                    }
                    else
                    {
                        m_channelsDefaultList.Clear();
                    }
                    // The manual entry is added before the channels; its key is no channel index.
                    m_channelsDefaultList.Add(OTHER_INDEX, new ChannelValue(GlobalConsts.MANUAL_STR, -1));

                    if (m_channelsCBWList == null)
                    {
                        m_channelsCBWList = new SortedList<int, ArrayList>();
                    }
                    else
                    {
                        m_channelsCBWList.Clear();
                    }

                    foreach (CChannelData channelDataTmp in p_channelsDataList.Values)
                    {
                        if (channelDataTmp.ChannelValue > CHANNEL_FORMAT_BASE)
                        {
                            channelValue = channelDataTmp.ChannelValue;
                            channelStr = string.Format("{0:0.000}", (double.Parse(System.Convert.ToString(channelDataTmp.ChannelValue))) / CHANNEL_FORMAT_BASE);
                        }
                        else
                        {
                            channelValue = channelDataTmp.ChannelValue * CHANNEL_FORMAT_BASE;
                            channelStr = channelDataTmp.ChannelValue.ToString();
                        }

                        item = new ListViewItem();
                        item.Text = channelStr;
                        item.Checked = channelDataTmp.IsChannelChecked;
                        channelData = new CChannelData();
                        channelData.ChannelValue = channelValue;
                        channelData.ChannelIndex = channelDataTmp.ChannelIndex;
                        channelData.IsChannelChecked = channelDataTmp.IsChannelChecked;
                        item.Tag = channelData;

                        //Build defaultList
                        if (channelDataTmp.IsDefault)
                        {
                            // Add throws on a repeated channel index, and the catch then ends the
                            // whole build.
                            m_channelsDefaultList.Add(channelData.ChannelIndex, new ChannelValue(channelStr, channelValue));
                        }

                        cbwAvailableList = GetAdminChannelsList(CBW_INDEX_5);
                        // A null list means no bandwidth with that CBWValue was found or the
                        // search failed, so the channel is left out of that CBW. Each CBW list
                        // that takes the channel gets its own clone rather than the shared item.
                        if (cbwAvailableList != null && cbwAvailableList[channelDataTmp.ChannelIndex] == true)
                        {
                            cbw5Lists.Add(item.Clone());
                        }

                        cbwAvailableList = GetAdminChannelsList(CBW_INDEX_10);
                        if (cbwAvailableList != null && cbwAvailableList[channelDataTmp.ChannelIndex] == true)
                        {
                            cbw10Lists.Add(item.Clone());
                        }

                        cbwAvailableList = GetAdminChannelsList(CBW_INDEX_20);
                        if (cbwAvailableList != null && cbwAvailableList[channelDataTmp.ChannelIndex] == true)
                        {
                            cbw20Lists.Add(item.Clone());
                        }

                        cbwAvailableList = GetAdminChannelsList(CBW_INDEX_40);
                        if (cbwAvailableList != null && cbwAvailableList[channelDataTmp.ChannelIndex] == true)
                        {
                            cbw40Lists.Add(item.Clone());
                        }


                    }

                    // These keys are the CBW constants that GetChannelsList(int) and the other
                    // queries look up. Add would throw on a repeated key, which the Clear above
                    // prevents.
                    m_channelsCBWList.Add(CBW_INDEX_5, cbw5Lists);
                    m_channelsCBWList.Add(CBW_INDEX_10, cbw10Lists);
                    m_channelsCBWList.Add(CBW_INDEX_20, cbw20Lists);
                    m_channelsCBWList.Add(CBW_INDEX_40, cbw40Lists);
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        #endregion

    }
}
