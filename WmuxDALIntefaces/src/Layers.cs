/*
 * Names of the display layers a surveyor view can show.
 */
namespace VelmeVan.Surveyor.ViewModels
{
    public enum Layers 
    {
        Acs,
        Cbw,
        Channels,
        Averages,
        Max,
        Tooltips,
        DfsInfo,
        BeaconRss
    }
}
