/*
 * CPE utilization view choices: none, sector-related or HSU-based, valued 0 to 2.
 */
namespace PelveTro.MainScreen.ViewModels
{
    public enum CpeUtilizationViews
    {
        None = 0,
        SectorRelated = 1,
        HsuBasedRelated = 2,
    }
}
