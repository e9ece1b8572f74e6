namespace PelveTro.Dialogs.ViewModels.Pages
{
    /// <summary>
    /// Classic is the zero default.
    /// </summary>
    public enum SectorIdModes
    {
        Classic = 0,
        Hbs = 1,
        Mobile = 2,
        // Members 016 names (their own values, after the device values).
        Bts = 1000,
        eNetworkIdChange = 1001,
        eNoSectorId = 1002,
    }
}
