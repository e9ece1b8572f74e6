/*
 * Debug helper that maps more HSU indexes and session IDs than exist onto the real ones. The
 * constructor reads registry settings; when the simulator flag is off, the desired count and
 * full-monitor flag stay 0 and false. GenerateSessionId records session IDs and hands out fake IDs
 * above 10000 for indexes past the real count, ProvideCorrectSessionId maps them back, and
 * GetHsuCounter folds any counter onto the real HSU indexes. RealNumOfHsus must be set first for
 * these methods to give mapped results.
 */
namespace WmuxBusinessLogicCS.Utilites
{
    using System;
    using System.Collections.Generic;
    using System.Linq;

    using Microsoft.Win32;

    using WmuxCommonCS;

    public class DebugHsuMultiplier : WmuxDALIntefaces.DebugTools.IDebugHsuMultiplier
    {
        #region Fields

        /// <summary>
        /// Session IDs below this value are real; fake IDs are the HSU index plus this value.
        /// </summary>
        private const int DELIMETER = 10000;
        
        private List<int> _realHsusIndexList;

        private int _realNomOfHsus;
        #endregion

        #region properties

        public int DesiredNumOfHsus { get; private set; }

        public int RealNumOfHsus
        {
            get
            {
                return _realNomOfHsus;
            }

            set
            {
                _realNomOfHsus = value;
                // Rebuilding gives indexes 1 through N; zero or a negative count leaves the list
                // empty, so GetHsuCounter returns counters unchanged.
                _realHsusIndexList = new List<int>();
                for (var i = 1; i <= _realNomOfHsus; i++)
                {
                    _realHsusIndexList.Add(i);
                }
            }
        }

        public bool IsSimulatorActive { get; private set; }

        public bool IsFullMonitorRequired { get; private set; }

        private Dictionary<int, string> FakeSessionId { get { return _fakeSessionId; } }

        private readonly Dictionary<int, String> _fakeSessionId = new Dictionary<int, string>();

        #endregion

        #region c'tor

        public DebugHsuMultiplier()
        {
            InitSimulator();
        }

        #endregion

        #region Private methods

        private void InitSimulator()
        {
            IsSimulatorActive = RegistryReaderHelper.IsDebugModeActiveViaReg();
            if (!IsSimulatorActive)
            {
                return;
            }

            DesiredNumOfHsus = RegistryReaderHelper.DesiredNumberOfHsusViaRegistry();
            IsFullMonitorRequired = RegistryReaderHelper.IsFullMonitorRequestActiveViaReg();
        }

        #endregion

        #region Public methods

        public string GenerateSessionId(int index, string sessionId)
        {
            var intSessionId = int.Parse(sessionId);

            // Example with RealNumOfHsus 3: the first call with "57" stores 57 and returns "57"; a
            // later call with index 5 stores 10005 mapped to "57" and returns "10005"; a repeat
            // with index 2 returns "57". Non-numeric input makes int.Parse throw.
            if (!FakeSessionId.ContainsKey(intSessionId))
            {
                FakeSessionId.Add(intSessionId, sessionId);
            }
            else if (index > RealNumOfHsus)
            {
                intSessionId = index + DELIMETER;

                if (!FakeSessionId.ContainsKey(intSessionId))
                {
                    FakeSessionId.Add(intSessionId, sessionId);
                }
            }

            return intSessionId.ToString();
        }

        public string ProvideCorrectSessionId(string sessionId)
        {
            var intSessionId = int.Parse(sessionId);

            if (intSessionId < DELIMETER)
            {
                return sessionId;
            }

            if (FakeSessionId.ContainsKey(intSessionId))
            {
                return FakeSessionId[intSessionId];    
            }
    
            // An unknown ID of 10000 or more falls back to the entry for key 0, and the indexer
            // throws KeyNotFoundException if no such entry was stored.
            return FakeSessionId[0];
        }

        public int GetHsuCounter(int counter)
        {
            if (_realHsusIndexList == null || _realHsusIndexList.Count == 0)
            {
                return counter;
            }

            var index = counter;
            // With 3 real HSUs, counter 7 steps to 4, then to 1, and returns 1; a counter of 0 or
            // below gives a negative position, and the list indexer throws.
            while (index > _realHsusIndexList.Count)
            {
                index -= _realHsusIndexList.Count;
            }

            return _realHsusIndexList[index - 1];
        }

        public string GetSessionIdByIndex(int i)
        {
            // i is a 1-based position over the dictionary's keys; past the count it returns null.
            if (FakeSessionId.Count < i)
            {
                return null;
            }
            
            var sessionId = FakeSessionId.Keys.ToList()[i - 1];

            return sessionId.ToString();
        }

        #endregion
    }
}
