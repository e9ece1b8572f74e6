namespace WmuxBusinessLogic
{
    using System;
    using WmuxCommonCS;
    using WmuxDALCommon;

    /// <summary>
    /// CGSSReflection class
    /// </summary>
    public class CGSSReflection : CDeviceReflection
    {
        /// <summary>
        /// CGSSReflection constructor
        /// </summary>
        /// <param name="p_deviceManager"></param>
        public CGSSReflection(CDeviceManagerBase p_deviceManager)
            : base(p_deviceManager, true)
        {
        }


        /// <summary>
        /// The GSS MASTER DEVICE
        /// </summary>
        public override CAtddMasterObj AtddMasterObj
        {
            // The master object comes from the shared manager, so every reflection over that
            // manager reports the same master.
            get { return m_ODUManager.AtddMasterObj; }
        }

        /// <summary>
        /// Set desired MASTER DEVICE
        /// </summary>
        public override int AtddDesiredMaster
        {
            set
            {
                // The value is only queued as a dirty attribute against the GSS active field;
                // nothing is read back here.
                addDirtyAttribute(BLConsts.eObjFields.GSS_Active, value);
            }
        }
        /// <summary>
        /// GSS Status property
        /// </summary>
        public GlobalConsts.eHSSExtPulsesDetectionStatus GSSStatus
        {
            // Every GSS getter casts the manager to CGSSManager, so this reflection only works
            // when it was built over such a manager; any other manager throws
            // InvalidCastException.
            get { return ((CGSSManager)m_ODUManager).GSS_Status; }
        }

        /// <summary>
        /// GSS Time property
        /// </summary>
        public String GSSTime
        {
            get { return ((CGSSManager)m_ODUManager).GPSTime; }
        }

        /// <summary>
        /// GSS Latitue property
        /// </summary>
        public String GSSLatitude
        {
            get { return ((CGSSManager)m_ODUManager).Latitude; }
        }

        /// <summary>
        /// GSS Longitude property
        /// </summary>
        public String GSSLongitude
        {
            get { return ((CGSSManager)m_ODUManager).Longitude; }
        }

        /// <summary>
        /// GSS Altitude property
        /// </summary>
        public String GSSAltitude
        {
            get { return ((CGSSManager)m_ODUManager).Altitude; }
        }

        /// <summary>
        /// GSS NumOfSatellites property
        /// </summary>
        public int GSSNumOfSatellites
        {
            get { return ((CGSSManager)m_ODUManager).NumOfSatellites; }
        }


        /// <summary>
        /// GSS TxPhase property
        /// </summary>
        public GlobalConsts.eTxPhase GSSTxPhase
        {
            get { return ((CGSSManager)m_ODUManager).TxPhase; }
            // The getter reads the manager's current phase, but the setter only queues the change,
            // so reading right after setting still returns the old phase.
            set { addDirtyAttribute(BLConsts.eObjFields.GSS_TxPhase, (int)value); }
        }

        /// <summary>
        /// GSS TxPhase display property
        /// </summary>
        public String GSSTxPhaseDisplay
        {
            get
            {
                switch (((CGSSManager)m_ODUManager).TxPhase)
                {
                    case GlobalConsts.eTxPhase.eNormal:
                        return GlobalResource.GSSTxPhaseNormal;
                    case GlobalConsts.eTxPhase.eShifted:
                        return GlobalResource.GSSTxPhaseShifted;
                }
                // Phases other than normal and shifted show as empty text rather than throwing.
                return String.Empty;
            }
        }


        /// <summary>
        /// IDUObj property
        /// </summary>
        public override CIDU IDUObj { get { return null; } }

        // A GSS unit keeps no general cookie and no false-radar control: the cookie steps of
        // CDeviceReflection have nothing to read or write here.
        protected override string GetFromGeneralCookie(CReflectionObj.eGeneralCookies p_feature)
        {
            return String.Empty;
        }

        protected override bool SetToGeneralCookie(String p_value, CReflectionObj.eGeneralCookies p_feature, ref String p_generalCookie)
        {
            return false;
        }

        protected override void InitCookieAttribute() { }

        protected override void ReleaseReadonly() { }


    }
}
