/*
 * Four site presentation modes, HbsSite through LinkSite, valued 0 to 3.
 */
namespace PelveTro.Dialogs.ViewModels
{
    public enum RealimentPresentationModes
    {
        HbsSite = 0,
        HsuRemoteSite = 1,
        HsuDirectSite = 2,
        LinkSite = 3
    }
}
