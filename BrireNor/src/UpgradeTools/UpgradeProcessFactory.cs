using WmuxCommonCS;
using WmuxDALIntefaces;

namespace BrireNor.UpgradeTools
{
    /// <summary>
    /// Creates <see cref="LanmeraDALIntefaces.IUpgradeProcessController"/> implementation.
    /// </summary>
    public sealed class UpgradeProcessFactory
    {
        /// <summary>
        /// Creates the upgrade management process controler, which depends on the provider's mode and the package's project type.
        /// </summary>
        /// <param name="provider">Provider information about the project to upgrade.</param>
        /// <param name="packageProvider">The package provider.</param>
        /// <returns>Upgrade management process controler</returns>
        public static IUpgradeProcessController GetProcessController(ISoftwareUpgradeProvider provider, PackageServiceProvider packageProvider)
        {
            GlobalConsts.SwuProviderMode mode = provider.ProviderMode;

            // Both restore modes are handled before the package is read, so the project type never
            // affects a restore and packageProvider is not used on this path.
            // With no package (bulk backup, 010's scheduled backup) the run is a backup too.
            if (mode == GlobalConsts.SwuProviderMode.RESTORE || mode == GlobalConsts.SwuProviderMode.AUTHORIZED_RESTORE || packageProvider == null)
                return new BackupProcessController(provider, null);
            
            GlobalConsts.eProjectType projType = packageProvider.PackageProjectType;
            // Every supported project type shares the same controller; a new type must be added to
            // this list, or it falls to the default branch.
            switch (projType)
            {
                case GlobalConsts.eProjectType.eMMX_BASE:
                case GlobalConsts.eProjectType.eMMX_PRO:
                case GlobalConsts.eProjectType.eDAG_4:
                case GlobalConsts.eProjectType.eWPP2_MAS_MMX:
                case GlobalConsts.eProjectType.eMMX_STANDALONE:
                case GlobalConsts.eProjectType.GPS_P50C:
                case GlobalConsts.eProjectType.eWPP2_VMS: return new UpgradeProcessController5K(provider, packageProvider);
                default:
                {
                    string strLogErr = string.Format("ERROR - UpgradeProcessFactory::GetProcessController: ProjectType type not recognized ({0}).", projType);
                    ErrorLogger.addToLog(strLogErr, string.Empty, LogLevel.LERROR);
                    // Unsupported project types yield null after logging, so callers must check
                    // for null before starting an upgrade.
                    return null;
                }
            }
        }
    }
}
