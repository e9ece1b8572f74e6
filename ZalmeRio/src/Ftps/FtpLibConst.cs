/*
 * Defines integer user-mode codes 0, 1 and 2 and one string constant for FTP user handling.
 */
namespace ZalmeRio.Ftps
{
    public static class FtpLibConst
    {
        public const int USER_MODE_SWU = 1;
        public const int USER_MODE_BACKUP = 2;
        public const int USER_MODE_DEFAULT = 0;
        public const string SWU_AND_BAKUP_USER = "swu_and_backup";
    }
}
