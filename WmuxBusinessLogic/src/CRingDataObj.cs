/*
 * Holds one link's ring-protection state: whether rings are supported, the link mode, the RPL
 * status, a four-slot array of ring ids and two timing values. The constructor creates the id
 * array and sets both enum properties to none (-1), which marks them as not yet read. Every setter
 * is internal, so only this assembly fills the object.
 */
namespace WmuxBusinessLogic
{
    public class CRingDataObj
    {
        #region const, enums
        /// <summary>
        /// RmxRingMaxNumberOfRings
        /// </summary>
        public const int MAX_NUMBER_OF_RINGS = 4;

        public enum eRingSupport
        {
            notSupported = 1,
            supported = 2
        }

        /// <summary>
        /// RmxLinkMode ::= INTEGER {
        ///                      notPartOfRing(1),
        ///                      nonRPL(2),
        ///                      rpl(3)
        ///                 }
        /// </summary>
        public enum eRingLinkMode
        {
            /// <summary>
            /// -1 lies outside the 1 to 3 range listed above and is the unset value the constructor
            /// uses. The aliases below share numbers with NonRPL and RPL, so a switch cannot list
            /// both an alias and its original as case labels.
            /// </summary>
            none = -1,
            NotPartOfRing = 1,
            NonRPL = 2,
            RPL = 3,
            // 025's names of the ring states.
            RPLblockageClosd = NonRPL, RPLblockageOpen = RPL
        }
      

        /// <summary>
        /// RmxRPLStatus ::= INTEGER {
        ///                      unBlocked(1), 
        ///                      blocked(2), 
        ///                      notApplicable(3)
        ///                  }
        /// </summary>
        public enum eRPLStatuses
        {
            /// <summary>
            /// Same -1 unset convention as eRingLinkMode.none.
            /// </summary>
            none = -1,
            UnBlocked = 1,
            Blocked = 2,
            NotApplicable = 3
        }

        #endregion


        #region member data
        private int[] m_ringIds;
        private int m_maxAllowedTimeFromLastRPM;
        private int m_minTimeRequiredForRecovery;
        #endregion


        #region constructor/methods
        public CRingDataObj()
        {
            // Sized by MAX_NUMBER_OF_RINGS, but the internal RingIds setter can later replace it
            // with an array of any length.
            m_ringIds = new int[MAX_NUMBER_OF_RINGS];
            LinkMode = eRingLinkMode.none;
            RPLStatus = eRPLStatuses.none;
        }
        #endregion


        #region properties
        public bool Supported
        {
            get;
            internal set;
        }

        public eRingLinkMode LinkMode
        {
            get;
            internal set;
        }


        public eRPLStatuses RPLStatus
        {
            get;
            internal set;
        }

        
        public int[] RingIds
        {
            // Returns the live array, so a caller that writes to an element changes this object's
            // ids.
            get { return m_ringIds; }
            internal set { m_ringIds = value; }
        }

        public int MaxAllowedTimeFromLastRPM
        {
            get { return m_maxAllowedTimeFromLastRPM; }
            internal set { m_maxAllowedTimeFromLastRPM = value; }
        }

        
        public int MinTimeRequiredForRecovery
        {
            // The stored value is divided by 1000 with integer division on every read, so setting
            // 2500 reads back 2 and anything under 1000 reads back 0. MaxAllowedTimeFromLastRPM
            // above, by contrast, is returned unchanged.
            get { return m_minTimeRequiredForRecovery / 1000; }
            internal set { m_minTimeRequiredForRecovery = value; }
        }


        
        #endregion
    }
}
