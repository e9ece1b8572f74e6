namespace WmuxSpectrum
{
    /// <summary>
    /// Notices the providers raise through SpectrumCommunicationService.ErrorNotification; the
    /// window shows each one (warnings ask whether to go on).
    /// </summary>
    public enum SpectrumMessageTypes
    {
        SectorOutOfRange,
        SectorSpectrumWarning,
        CpePointToPointSpectrumWarning,
        DirectSpectrumWarning,
        NoDeviceSelectedWarning,
        SingleSpectrumWarning,
        NoCommunicationtoBts,
        SpectrumStartFailed
    }
}
