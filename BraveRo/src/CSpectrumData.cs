/*
 * Builds the ZedGraph point lists that chart one site's spectrum from per-channel records holding
 * noise readings for antennas A and B. UpdateData rebuilds the common lists from the site's own
 * table, and rebuilds the DFS (radar and CAC) lists only when the site is the master.
 * UpdateDfsData rebuilds just the DFS lists, taking noise values from this site's table and radar
 * and CAC flags from the master's table. UpdateDataHr rebuilds the common lists from every record
 * and leaves the DFS lists untouched. The properties hand out the lists themselves, so a holder of
 * a list sees it cleared and refilled in place by later updates.
 */
using WmuxCommonCS;
using System;
using System.Collections.Generic;
using ZedGraph;

namespace BraveRo
{
    // the data of a single site, created from the data of the 2 antennas in the site
    internal class CSpectrumData
    {
        /// <summary>
        /// Per-antenna lists come in A/B pairs filled from the same records, so the two lists of a
        /// pair hold points at the same X values.
        /// </summary>
        private PointPairList m_channelsPointsAntA;
        private PointPairList m_channelsPointsAntB;
        private PointPairList m_maxPointsAntA;
        private PointPairList m_maxPointsAntB;
        private PointPairList m_averagePointsAntA;
        private PointPairList m_averagePointsAntB;
        /// <summary>
        /// A single list shared by both antennas, because an unscanned channel has no reading for
        /// either antenna.
        /// </summary>
        private PointPairList m_notScannedPoints;
        private PointPairList m_dfsAvailablePointsAntA;
        private PointPairList m_dfsAvailablePointsAntB;
        private PointPairList m_radarPointsAntA;
        private PointPairList m_radarPointsAntB;
        /// <summary>
        /// Filled from channel numbers, not frequencies, so its X values are keys of the site's
        /// admin-state list.
        /// </summary>
        private PointPairList m_barredPoints;
        private PointPairList m_cbwPointsAntA;
        private PointPairList m_cbwPointsAntB;
        /// <summary>
        /// Pairs with the CBW antenna lists, giving each CBW frequency a point at the -100 floor.
        /// </summary>
        private PointPairList m_cbwPointsBase;
        private PointPairList m_acsPoints;

        /// <summary>
        /// Set only by a successful common-data update and emptied by ClearCommonData.
        /// </summary>
        private String m_timeStamp;

        /// <summary>
        /// Every list is created here and never replaced, so the properties always return the same
        /// instances for the life of the object.
        /// </summary>
        internal CSpectrumData()
        {
            m_channelsPointsAntA = new PointPairList();
            m_channelsPointsAntB = new PointPairList();
            m_maxPointsAntA = new PointPairList();
            m_maxPointsAntB = new PointPairList();
            m_averagePointsAntA = new PointPairList();
            m_averagePointsAntB = new PointPairList();
            m_notScannedPoints = new PointPairList();
            m_dfsAvailablePointsAntA = new PointPairList();
            m_dfsAvailablePointsAntB = new PointPairList();
            m_radarPointsAntA = new PointPairList();
            m_radarPointsAntB = new PointPairList();
            m_barredPoints = new PointPairList();
            m_cbwPointsAntA = new PointPairList();
            m_cbwPointsAntB = new PointPairList();
            m_cbwPointsBase = new PointPairList();
            m_acsPoints = new PointPairList();

            m_timeStamp = String.Empty;
        }

        /// <summary>
        /// Returns false without touching existing data when the table is null or empty or the site
        /// is invalid, because the check runs before any clearing.
        /// </summary>
        internal bool UpdateData(SortedDictionary<int, BLConsts.SSpectrumData> p_specTable, frmSpectrumView.SSiteData p_siteData, String p_timeStamp)
        {

            bool bRetVal = false;

            try
            {
                if (p_specTable == null || p_specTable.Count == 0 || !p_siteData.IsValid)
                    return false;

                ClearCommonData();

                // A non-master site keeps its DFS lists, which UpdateDfsData fills from the
                // master's table.
                if (p_siteData.IsMaster)
                    ClearDfsData();

                BLConsts.SSpectrumData specData;

                // Walks every channel in the site's admin-state list, so channels absent from the
                // table can still produce barred or ACS points.
                foreach (int channelNumber in p_siteData.AdminStateList.Keys)
                {
                    if (p_specTable.ContainsKey(channelNumber))
                    {
                        specData = p_specTable[channelNumber];
                        // Enabled channels only; a disabled channel gets no noise, not-scanned or
                        // DFS point.
                        if (p_siteData.AdminStateList[channelNumber])
                        {
                            if (p_specTable[channelNumber].SpecIsScanned)
                            {
                                // A zero reading on either antenna drops the channel from all six
                                // noise lists and from the DFS lists, keeping the A and B lists
                                // aligned.
                                if (specData.SpecLastNfAntA != 0 && specData.SpecLastNfAntB != 0)
                                {
                                    // Y is the latest noise value and Z is fixed at -100, the same
                                    // floor used by the CBW base list.
                                    m_channelsPointsAntA.Add(specData.SpecFrequency, specData.SpecLastNfAntA, -100);
                                    m_channelsPointsAntB.Add(specData.SpecFrequency, specData.SpecLastNfAntB, -100);
                                    m_maxPointsAntA.Add(specData.SpecFrequency, specData.SpecMaxNfAntA, -100);
                                    m_maxPointsAntB.Add(specData.SpecFrequency, specData.SpecMaxNfAntB, -100);
                                    // Z sits 0.5 above Y, so an average of -90 gives a point with
                                    // Y -90 and Z -89.5.
                                    m_averagePointsAntA.Add(specData.SpecFrequency, specData.SpecAvgNfAntA, specData.SpecAvgNfAntA + 0.5);
                                    m_averagePointsAntB.Add(specData.SpecFrequency, specData.SpecAvgNfAntB, specData.SpecAvgNfAntB + 0.5);

                                    if (p_siteData.IsMaster)
                                    {

                                        // Radar takes precedence: a channel with radar detected is
                                        // never also listed as DFS-available, even when its CAC
                                        // flags are set.
                                        if (specData.SpecIsRadarDetected)
                                        {
                                            // The radar timestamp is passed as the fourth
                                            // argument, so it travels with the point.
                                            m_radarPointsAntA.Add(specData.SpecFrequency, specData.SpecLastNfAntA, -100, specData.SpecRadarTimeStamp);
                                            m_radarPointsAntB.Add(specData.SpecFrequency, specData.SpecLastNfAntB, -100, specData.SpecRadarTimeStamp);
                                        }
                                        else if (specData.SpecIsCAC && specData.SpecDfsAvailable)
                                        {
                                            m_dfsAvailablePointsAntA.Add(specData.SpecFrequency, specData.SpecLastNfAntA, -100, specData.SpecCACTimeStamp);
                                            m_dfsAvailablePointsAntB.Add(specData.SpecFrequency, specData.SpecLastNfAntB, -100, specData.SpecCACTimeStamp);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // Plotted at a fixed -95 since no reading exists; this branch is
                                // reached only for enabled channels present in the table.
                                m_notScannedPoints.Add(specData.SpecFrequency, -95, -100);
                            }
                        }
                    }

                    // Checked outside the table lookup, so a disabled channel is marked barred
                    // whether or not the table has a record for it.
                    if (!p_siteData.AdminStateList[channelNumber])
                    {
                        m_barredPoints.Add(channelNumber, -95, -100);
                    }

                    // Added regardless of admin state or table contents, at a fixed -99.
                    if (p_siteData.AcsFreqList.Contains(channelNumber))
                    {
                        m_acsPoints.Add(channelNumber, -99, -100);
                    }
                }


                // CBW points do not depend on the spectrum table: every frequency gets the
                // site-wide RSS value of each antenna and a base point at -100.
                foreach (double frequency in p_siteData.CbwFreqList)
                {
                    m_cbwPointsAntA.Add(frequency, p_siteData.RssAntA);
                    m_cbwPointsAntB.Add(frequency, p_siteData.RssAntB);
                    m_cbwPointsBase.Add(frequency, -100);
                }

                m_timeStamp = p_timeStamp;

                bRetVal = true;
            }
            catch (Exception e)
            {
				// An exception partway through leaves the lists holding whatever was added before
				// it, with the timestamp emptied by ClearCommonData.
				ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }

            return bRetVal;
        }

        /// <summary>
        /// Rebuilds only the four DFS lists for a non-master site; noise values come from this
        /// site's table, while radar and CAC state and their timestamps come from the master's
        /// table.
        /// </summary>
        internal bool UpdateDfsData(SortedDictionary<int, BLConsts.SSpectrumData> p_specTableMaster, SortedDictionary<int, BLConsts.SSpectrumData> p_specTable, frmSpectrumView.SSiteData p_siteData)
        {

            bool bRetVal = false;

            try
            {
                // All checks run before ClearDfsData, so a rejected call keeps the previous DFS
                // points.
                if (p_specTable == null || p_specTable.Count == 0 || p_specTableMaster == null || p_specTableMaster.Count == 0 || !p_siteData.IsValid)
                    return false;

                ClearDfsData();

                BLConsts.SSpectrumData specData;
                BLConsts.SSpectrumData specDataMaster;
                foreach (int channelNumber in p_siteData.AdminStateList.Keys)
                {
                    // A channel is considered only when both tables hold it; a channel missing
                    // from either is skipped.
                    if (p_specTable.ContainsKey(channelNumber) && p_specTableMaster.ContainsKey(channelNumber))
                    {
                        specData = p_specTable[channelNumber];
                        specDataMaster = p_specTableMaster[channelNumber];
                        if (p_siteData.AdminStateList[channelNumber])
                        {
                            // Unlike UpdateData, there is no scanned check and no zero-noise
                            // filter here, so a channel with a zero reading still gets a DFS
                            // point.
                            if (specDataMaster.SpecIsRadarDetected)
                            {
                                m_radarPointsAntA.Add(specData.SpecFrequency, specData.SpecLastNfAntA, -100, specDataMaster.SpecRadarTimeStamp);
                                m_radarPointsAntB.Add(specData.SpecFrequency, specData.SpecLastNfAntB, -100, specDataMaster.SpecRadarTimeStamp);
                            }
                            else if (specDataMaster.SpecIsCAC && specDataMaster.SpecDfsAvailable)
                            {
                                m_dfsAvailablePointsAntA.Add(specData.SpecFrequency, specData.SpecLastNfAntA, -100, specDataMaster.SpecCACTimeStamp);
                                m_dfsAvailablePointsAntB.Add(specData.SpecFrequency, specData.SpecLastNfAntB, -100, specDataMaster.SpecCACTimeStamp);
                            }
                        }
                    }
                }

                bRetVal = true;
            }
            catch (Exception e)
            {
				ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }

            return bRetVal;
        }





        /// <summary>
        /// Empties every list and the timestamp, leaving HasData false.
        /// </summary>
        internal void Clear()
        {
            ClearCommonData();
            ClearDfsData();
        }


        /// <summary>
        /// Leaves the four DFS lists alone, so the update methods can refresh the two groups
        /// independently.
        /// </summary>
        private void ClearCommonData()
        {
            m_channelsPointsAntA.Clear();
            m_channelsPointsAntB.Clear();
            m_maxPointsAntA.Clear();
            m_maxPointsAntB.Clear();
            m_averagePointsAntA.Clear();
            m_averagePointsAntB.Clear();
            m_notScannedPoints.Clear();
            m_barredPoints.Clear();
            m_cbwPointsAntA.Clear();
            m_cbwPointsAntB.Clear();
            m_cbwPointsBase.Clear();
            m_acsPoints.Clear();

            m_timeStamp = String.Empty;
        }


        private void ClearDfsData()
        {
            m_dfsAvailablePointsAntA.Clear();
            m_dfsAvailablePointsAntB.Clear();
            m_radarPointsAntA.Clear();
            m_radarPointsAntB.Clear();
        }


        /// <summary>
        /// Judged from the antenna A channel list alone; after UpdateData or UpdateDataHr it is
        /// empty exactly when no channel had a nonzero reading on both antennas.
        /// </summary>
        internal bool HasData
        {
            get
            {
                if (m_channelsPointsAntA.Count == 0)
                    return false;

                return true;
            }
        }


        /// <summary>
        /// Returns the live list, not a copy, so callers see it cleared and refilled by later
        /// updates.
        /// </summary>
        internal PointPairList ChannelsPointsAntA
        {
            get
            {
                return m_channelsPointsAntA;
            }
        }

        internal PointPairList ChannelsPointsAntB
        {
            get
            {
                return m_channelsPointsAntB;
            }
        }

        internal PointPairList MaxPointsAntA
        {
            get
            {
                return m_maxPointsAntA;
            }
        }

        internal PointPairList MaxPointsAntB
        {
            get
            {
                return m_maxPointsAntB;
            }
        }

        internal PointPairList AveragePointsAntA
        {
            get
            {
                return m_averagePointsAntA;
            }
        }

        internal PointPairList AveragePointsAntB
        {
            get
            {
                return m_averagePointsAntB;
            }
        }

        internal PointPairList NotScannedPoints
        {
            get
            {
                return m_notScannedPoints;
            }
        }

        internal PointPairList DfsAvailablePointsAntA
        {
            get
            {
                return m_dfsAvailablePointsAntA;
            }
        }

        internal PointPairList DfsAvailablePointsAntB
        {
            get
            {
                return m_dfsAvailablePointsAntB;
            }
        }

        internal PointPairList RadarPointsAntA
        {
            get
            {
                return m_radarPointsAntA;
            }
        }

        internal PointPairList RadarPointsAntB
        {
            get
            {
                return m_radarPointsAntB;
            }
        }

        internal PointPairList BarredPoints
        {
            get
            {
                return m_barredPoints;
            }
        }

        internal PointPairList CbwPointsAntA
        {
            get
            {
                return m_cbwPointsAntA;
            }
        }

        internal PointPairList CbwPointsAntB
        {
            get
            {
                return m_cbwPointsAntB;
            }
        }


        internal PointPairList CbwPointsBase
        {
            get
            {
                return m_cbwPointsBase;
            }
        }

        internal PointPairList AcsPoints
        {
            get
            {
                return m_acsPoints;
            }
        }

        internal String TimeStamp
        {
            get
            {
                return m_timeStamp;
            }
        }

        /// <summary>
        /// Same common-list build as UpdateData, but every record in the table is used in ascending
        /// key order and the admin-state and ACS lists are ignored.
        /// </summary>
        internal bool UpdateDataHr(SortedDictionary<int, BLConsts.SSpectrumData> p_specTable, frmSpectrumView.SSiteData p_siteData, String p_timeStamp)
        {
            bool bRetVal = false;

            try
            {
                // IsValid is still required even though only the CBW fields of the site data are
                // read below.
                if (p_specTable == null || p_specTable.Count == 0 || !p_siteData.IsValid)
                    return false;

                // Barred and ACS lists are cleared here and never refilled, so they stay empty
                // after this call; DFS lists keep their earlier contents.
                ClearCommonData();

                foreach (BLConsts.SSpectrumData specData in p_specTable.Values)
                {
                    if (specData.SpecIsScanned)
                    {
                        // The same zero-reading rule applies: both antennas must report a nonzero
                        // value for the channel to be plotted.
                        if (specData.SpecLastNfAntA != 0 && specData.SpecLastNfAntB != 0)
                        {
                            m_channelsPointsAntA.Add(specData.SpecFrequency, specData.SpecLastNfAntA, -100);
                            m_channelsPointsAntB.Add(specData.SpecFrequency, specData.SpecLastNfAntB, -100);
                            m_maxPointsAntA.Add(specData.SpecFrequency, specData.SpecMaxNfAntA, -100);
                            m_maxPointsAntB.Add(specData.SpecFrequency, specData.SpecMaxNfAntB, -100);
                            m_averagePointsAntA.Add(specData.SpecFrequency, specData.SpecAvgNfAntA, specData.SpecAvgNfAntA + 0.5);
                            m_averagePointsAntB.Add(specData.SpecFrequency, specData.SpecAvgNfAntB, specData.SpecAvgNfAntB + 0.5);
                        }
                    }
                    else
                    {
                        // With no admin filter, every unscanned record in the table becomes a
                        // not-scanned point at -95.
                        m_notScannedPoints.Add(specData.SpecFrequency, -95, -100);
                    }
                }

                foreach (double frequency in p_siteData.CbwFreqList)
                {
                    m_cbwPointsAntA.Add(frequency, p_siteData.RssAntA);
                    m_cbwPointsAntB.Add(frequency, p_siteData.RssAntB);
                    m_cbwPointsBase.Add(frequency, -100);
                }

                // The timestamp is replaced only when the whole build completes without an
                // exception.
                m_timeStamp = p_timeStamp;
                bRetVal = true;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }

            return bRetVal;
        }
    }
}
