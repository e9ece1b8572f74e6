namespace WmuxCommonCS
{
    #region Operators

    /// <summary>
    /// QoS token queues numeration
    /// </summary>
    public enum QosQueuesNames
    {
        /// <summary>
        /// Queue numbers start at 1, so 0 names no queue.
        /// </summary>
        RT = 1,
        NRT = 2,
        Controlled = 3,
        BestEffort = 4,
        VoIp = 5
    }

    /// <summary>
    /// Wifi power modes
    /// represents GUI options of WiFi power modes:
    /// enable, disable, always on, enable auto, enable for 2:00 min only
    /// </summary>
    public enum WiFiPowerModes
    {
        /// <summary>
        /// Undefined is 1, so 0 is not a defined power mode.
        /// </summary>
        Undefined = 1,
        On = 2, //Enable
        Off = 3, //Disable
        AlwaysOn = 4, //Always on stands for operational without WiFi modulation
        OnAuto = 5, // Enable on auto
        OnFor2MinOnly = 6, //Enable tx for 2 min only,
        Desired,
        Disable,
        NotSupported,
        wpmOff,
        // The modes 004 and 016 name (exit warning, Wi-Fi page and status).
        Enabled, Service, ACTIVE, ACTIVE_SCAN, AUTOMATIC, ActiveAp, ActiveSta, Auto, BBOnly, CurrentlyForced, DISABLE,
        EnabledFor2Minutes, EnabledForever, EnabledTemporarily, NoWiFi, OffForced, OnForced, PwrOldSta, Security,
        WifiPowerModeOff, WifiPowerModeOn, WifiPowerModeStandby,
    }

    /// <summary>
    /// Single HSU mode states
    /// </summary>
    public enum SingleHsuMode
    {
        /// <summary>
        /// Here Undefined is 0, unlike WiFiPowerModes.
        /// </summary>
        Undefined = 0,
        NotApplicable = 1,
        SingleHsu = 2,
        MultipleHsus = 3,
        // Members 016 names (their own values, after the device values).
        Multi = 1000,
        NotSupported = 1001,
        Single = 1002,
    }
    #endregion
}
