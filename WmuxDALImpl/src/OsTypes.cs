/*
 * Lists Windows editions with their bitness. Members take implicit values counting up from zero,
 * so inserting one shifts every later value.
 */
namespace WmuxDALImpl
{
    internal enum OsTypes
    {
        /// <summary>
        /// Being first, unknown is zero, the default of an unset OsTypes.
        /// </summary>
        unknown,
        win2000,
        winXP,
        winSrv2003,
        winVista32,
        winVista64,
        winSrv200832,
        winSrv200864,
        win732,
        win764,
        win832,
        win864,
        winSrv2008R232,
        winSrv2008R264,
        winSrv201232,
        winSrv201264,
        win64_seven,
        win64_srv2008,
        win64_srv2008R2,
        win64_srv2012,
        win64_vista,
        win64_win8,
        win7,
        win8,
        winSrv2008,
        winSrv2008R2,
        winSrv2012,
        winVista,
    }
}
