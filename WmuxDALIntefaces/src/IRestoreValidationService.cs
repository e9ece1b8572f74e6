using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IRestoreValidationService
    {
        /// <summary>
        /// Init takes the backup's parameters as string pairs before any Validate call uses them.
        /// </summary>
        void Init(Dictionary<string, string> backupParams);
        /// <summary>
        /// Clients are able to ignore backup validation for LUMIA device => ignore MAC, HW and product ID + SW version
        /// check with LUMIA limitations
        /// </summary>
        /// <param name="continueValidate"> return true to disable any further validation</param>
        /// <param name="fullRestore">If true - full restore, otherwise - partial</param>
        bool ValidateRestoreBasic(string mac, string release, GlobalConsts.eProjectType projectType, out string msg, out bool continueValidate, bool fullRestore, GlobalConsts.ExtendedImageSupportModes extendedImageMode);

        /// <param name="shouldExit">If False - should display msgBox and prompt again a 2 ok/cancel btns</param>
        bool ValidateRestore(IRestoreParameters restoreParams, bool isfull, out string msg, out bool shouldExit);

        /// <summary>
        /// BackupVersion and IsSameSwRelease give callers backup-level information alongside the
        /// Validate methods.
        /// </summary>
        bool IsSameSwRelease(string release);
        int BackupVersion { get; }
    }

}
