namespace PelveTro.Dialogs.ViewModels.Pages
{
    /// <summary>
    /// Classic is the zero default.
    /// </summary>
    public enum SectorIdModes
    {
        Classic = 0,
        Hbs = 1,
        Mobile = 2
    }
}
