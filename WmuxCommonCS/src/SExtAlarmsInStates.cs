namespace WmuxCommonCS
{
    #region SExtAlarmsInStates

    /// <summary>
    /// ODU External Alarms In Table
    /// </summary>
    public struct SExtAlarmsInStates
    {
        /// <summary>
        /// One row of the table. InpuText stays null until assigned.
        /// </summary>
        public string InpuText;
        public int AdminState;
        public int Status;
    } 
    #endregion
}
