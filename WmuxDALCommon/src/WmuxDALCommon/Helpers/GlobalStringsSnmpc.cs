// Texts of the upgrade states that SwuSnmpBasedDeviceBaseHelper.GenerateDeviceDescription shows
// and that 018's GlobalResource does not hold (plain English).
namespace WmuxDALCommon.Helpers
{
    /// <summary>
    /// Being const, each text is copied at compile time into every assembly that reads it, so an
    /// edited text reaches another assembly only once that assembly is rebuilt.
    /// </summary>
    public static class GlobalStringsSnmpc
    {
        public const string unableToIdentifyProduct = "Unable to identify the product";
        public const string packageIncompatible = "The package is not compatible with the device";
        public const string deviceIsNotInDb = "The device is not in the device list";
        public const string packageDownloadFailed = "Package download failed";
        /// <summary>
        /// The same message as packageDownloadFailed with the timeout named as its cause, so a
        /// change to one wording should be matched in the other.
        /// </summary>
        public const string packageDownloadFailedDueToTimeout = "Package download failed due to a timeout";
        public const string readingCurrentReleaseFailed = "Reading the current release failed";
        public const string internalErrorOccurred = "An internal error occurred";
        public const string packageNotFound = "The package was not found";
        public const string uploadToFtpFailed = "Upload to the FTP server failed";
    }
}
