/*
 * Interference orders, valued 0 to 2: scan, enable and disable.
 */
namespace PelveTro.MainScreen.ViewModels
{
    public enum InterferenceOrder
    {
        Scan = 0, 
        Enable = 1, 
        Disable = 2
    }
}
