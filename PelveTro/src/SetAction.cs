/*
 * Actions numbered 0 to 3: no action, resync, reset and log off.
 */
namespace PelveTro
{
    public enum SetAction
    {
        NoAction = 0,
        ReSync = 1,
        Reset = 2, 
        LogOff = 3,
    }
}
