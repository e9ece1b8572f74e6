/*
 * Opens a SWU upgrade package and exposes what it supports as bindable properties. OpenSwuPackage
 * runs the package opening on a background delegate and stores the outcome in _isPackageValid.
 * ActionFinishedCallBack then hands that outcome to the caller's callback on the UI thread.
 * UpdateSwuPropertiesFromXml parses swu.xml from the extracted source folder and sets the
 * direction, project type, release and feature flags. The OEM and ULC update methods branch on the
 * project type it sets, so it has to run before them. CleanUp removes the extracted folders
 * afterwards.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Threading;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BrireNor.Helpers;
using logofx = LogoFX.Data;

namespace BrireNor.UpgradeTools
{
    /// <summary>
    /// Derives from the LogoFX Model so the setters below can raise change notifications through
    /// NotifyOfPropertyChange for bound views.
    /// </summary>
    public class PackageServiceProvider : logofx.Model
    {
        #region Property and Field(s)

        private const int MAX_NUMBER_OF_SITES_TO_BE_UPGRADED = 256;
        private const char IP_PARAMS_SEPARATOR = ',';
        private const int MIN_HEIGHT = 620;
        private const int MIN_WIDTH = 940;
        private const int MAX_DELAY_DAYS = 14;
        private const int MIN_DELAY_SEC = 30;

        private const int SWU_VERSION_MAJOR_1000 = 3;
        private const int SWU_VERSION_MINOR_1000 = 0;

        private const int SWU_VERSION_MAJOR_2000_CPU = 3;
        private const int SWU_VERSION_MINOR_2000 = 0;
        private const int SWU_VERSION_MAJOR_2000_WI = 4;

        private const int SWU_VERSION_MAJOR_3000 = 1;
        private const int SWU_VERSION_MINOR_3000 = 0;
        private const int SWU_VERSION_MAJOR_3000_WI = 2;
        private const int SWU_VERSION_MAJOR_3000_DOWNGRADE = 3;
        private const int SWU_VERSION_MAJOR_3000_LITE = 4;
        private const int SWU_VERSION_UPLOAD_FILES_LIST = 5;
        private const int SWU_VERSION_SU2_MODIFICATION = 6;
        private const int SWU_VERSION_HSUR_WITH_GEN3 = 7;
        private const int SWU_VERSION_HSUR_WITH_GEN4 = 8;
        private const int SWU_VERSION_EXTENDED_IMAGE_SUPPORT = 9;
        private const int SWU_VERSION_RENAME_FILE_SUPPORT = 10;

        private const int SWU_VERSION_MAJOR_GPS = 1;
        private const int SWU_VERSION_MINOR_GPS = 0;
        private const int SWU_VERSION_MAJOR_GPS_WI = 2;

        private const int SWU_VERSION_MAJOR_SAVANNA = 2;

        private const int SWU_VERSION_MAJOR_AP = 1;

        private const int CURRENT_FORM_HEIGHT = 720;
        private const int CURRENT_FORM_WIDTH = 1080;

        private const string UPDATE_FROM_XML_ERROR = "ERROR::UpdateSwuPropertiesFromXml - Incorrect Project type passed.";

        private bool _isBusy;

        /// <summary>
        /// Raises a change notification on every set, even when the new value equals the old one.
        /// </summary>
        public bool IsBusy
        {
            get { return _isBusy; }
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        /// <summary>
        /// Written by the background delegate in OpenSwuPackage and read by ActionFinishedCallBack
        /// only after that delegate has completed.
        /// </summary>
        private bool _isPackageValid;

        private bool _isUpgrade;
        private bool _isDowngrade;
        private string _releaseDescription;
        private string _availableRelease;
        /// <summary>
        /// Keeps the enum default until UpdateSwuPropertiesFromXml parses a package, and the OEM
        /// and ULC methods decide what to check from it.
        /// </summary>
        private GlobalConsts.eProjectType _projectType;
        private string _swuOem;
        private bool _cpuIdSupported;
        private bool _webIntSupported;
        private bool _litePackageSupported;
        private SwuResetOption _resetOptions;
        private bool _isGen4CompatibilityValidation;

        public string ReleaseDescription
        {
            get { return _releaseDescription; }
            set
            {
                _releaseDescription = value;
                NotifyOfPropertyChange(() => ReleaseDescription);
            }
        }

        public string AvailableRelease
        {
            get { return _availableRelease; }
            set
            {
                _availableRelease = value;
                NotifyOfPropertyChange(() => AvailableRelease);
            }
        }

        public GlobalConsts.eProjectType PackageProjectType
        {
            get { return _projectType; }
            set
            {
                _projectType = value;
                NotifyOfPropertyChange(() => PackageProjectType);
            }
        }

        public string OEM
        {
            get { return _swuOem; }
        }

        /// <summary>
        /// False until a parsed package names a type other than UNKNOWN.
        /// </summary>
        public bool IsProjectTypeDetected
        {
            get { return _projectType != GlobalConsts.eProjectType.UNKNOWN; }
        }

        public bool IsCpuTypeSupported
        {
            get { return _cpuIdSupported; }
        }

        public bool IsWebIntSupported
        {
            get { return _webIntSupported; }
        }

        public bool IsDowngrade
        {
            get { return _isDowngrade; }
        }

        public bool IsUpgrade
        {
            get { return _isUpgrade; }
        }

        public bool IsLitePackageSupported
        {
            get { return _litePackageSupported; }
        }

        public bool IsUploadFilesFromFile { get; private set; }
        /// <summary>
        /// Settable from outside with change notification; nothing in this class derives it from
        /// the package.
        /// </summary>
        public SwuResetOption ResetOptions
        {
            get { return _resetOptions; }
            set
            {
                _resetOptions = value;
                NotifyOfPropertyChange(()=>ResetOptions);
            }
        }
        public VersionNumber ReleaseNumber { get; private set; }

        public bool IsNewSu2Handling { get; private set; }

        public bool Gen4CompatibilityValidation { get { return _isGen4CompatibilityValidation; } }

        public bool IsUlcPackageExist { get; private set; }
        public bool IsUlcDuoPackageExists { get; private set; }
        public string UlcPackageId { get; private set; }
        public bool ExtendedImageSwuSupported { get; private set; }
        public bool RenameFileSupported { get; private set; }
        public bool RecoverySupported { get; private set; }

        #endregion

        #region Public

        /// <summary>
        /// Returns at once for an empty path without invoking callBack, so the caller receives no
        /// result in that case. Otherwise it creates the SWU folder under the temp path if needed,
        /// runs SwuProcessHelper.OpenSwuPacket on a background delegate, and passes callBack as the
        /// async state so ActionFinishedCallBack can retrieve it.
        /// </summary>
        public void OpenSwuPackage(string packagePath, Action<bool> callBack)
        {
            if (packagePath.Equals(string.Empty))
            {
                return;
            }

            if (!Directory.Exists(GlobalConsts.NmsTempFolderPath + "SWU"))
            {
                Directory.CreateDirectory(GlobalConsts.NmsTempFolderPath + "SWU");
            }

            Action a = () => { _isPackageValid = SwuProcessHelper.OpenSwuPacket(packagePath); };

            // BeginInvoke returns immediately, and ActionFinishedCallBack runs on a pool thread
            // once the delegate finishes.
            a.BeginInvoke(ActionFinishedCallBack, callBack);
        }

        /// <summary>
        /// Only GPS packages carry an OEM; for any other project type the OEM is cleared and the
        /// method reports success. For GPS it needs an OEMs folder with exactly one subfolder,
        /// whose name becomes the OEM. A missing OEMs folder returns false without logging, while
        /// zero or several subfolders are logged as errors.
        /// </summary>
        public bool UpdateSwuOemProperty(string pathToSwuDirOfExtractedFiles)
        {
            _swuOem = string.Empty;
            if (_projectType == GlobalConsts.eProjectType.GPS)
            {
                var strOEMsFolderPath = String.Format("{0}\\OEMs", pathToSwuDirOfExtractedFiles);
                if (!Directory.Exists(strOEMsFolderPath))
                {
                    return false;
                }

                var dirs = Directory.GetDirectories(strOEMsFolderPath);
                if ((dirs.Length == 0) || (dirs.Length > 1))
                {
                    ErrorLogger.addToLog("Package error - Package doesn't contain OEM.", "PackageServiceProvider - Loading of SWU package",
                        LogLevel.ERROR);
                    GlobalMethods.Log("Package choose step - Package doesn't contain a directory with the OEM.", true);
                    return false;
                }

                var oemPath = dirs[0];
                var stringToSplit = Path.GetFileName(oemPath);
                // A path ending in a separator makes GetFileName return empty, so the name is
                // taken from the parent path instead; for example "X\OEMs\Abc\" yields "Abc".
                if (stringToSplit == string.Empty)
                {
                    stringToSplit = Path.GetFileName(Path.GetDirectoryName(oemPath));
                }
                _swuOem = stringToSplit;
            }
            return true;
        }

        /// <summary>
        /// Returns false with isVersionCompatible false when swu_type is neither "swu" nor
        /// "swDown", or when the package major version exceeds the limit for its project type. Any
        /// exception, such as a missing key, an unknown project_type or a version without a dot,
        /// returns false but sets isVersionCompatible true. A true return always comes with
        /// isVersionCompatible true.
        /// </summary>
        public bool UpdateSwuPropertiesFromXml(out bool isVersionCompatible)
        {
            isVersionCompatible = false;
            try
            {
                var filepath = SwuProcessHelper.SwuSourcePath + "\\swu.xml";
                Dictionary<string, string> dict = SwuProcessHelper.GetDictOfAllSettings(filepath);

                if (dict["swu_type"].Equals("swu"))
                {
                    _isUpgrade = true;
                    _isDowngrade = false;
                }
                else if (dict["swu_type"].Equals("swDown"))
                {
                    _isDowngrade = true;
                    _isUpgrade = false;
                }
                else
                {
                    return false;
                }

                int majorVersionPerPackage = 0;
                int minorVersionPerPackage = 0;
                // The value is "major.minor", so "6.0" gives major 6 and minor 0. A part that is
                // not numeric stays 0, and a value with no dot throws on index 1 and lands in the
                // catch. Without the key the major stays 0, which passes every version limit
                // below.
                if (dict.ContainsKey("swu_version"))
                {
                    var versionPerPackageStrings = dict["swu_version"].Split('.');
                    int.TryParse(versionPerPackageStrings[0], out majorVersionPerPackage);
                    int.TryParse(versionPerPackageStrings[1], out minorVersionPerPackage);
                }

                // Enum.Parse throws for a name that is not an eProjectType member, which ends in
                // the catch and returns false.
                _projectType =
                        (GlobalConsts.eProjectType)
                            Enum.Parse(typeof(GlobalConsts.eProjectType), dict["project_type"]);

                // The bound properties are set inside Dispatch.OnUiThread, the same route
                // ActionFinishedCallBack uses for the caller's callback.
                Dispatch.OnUiThread(() =>
                {
                    AvailableRelease = dict["release"];
                    ReleaseDescription = dict["description"];
                    PackageProjectType = _projectType;
                });

                // Only the exact value "1" turns this validation on; any other value or a missing
                // key leaves it off.
                _isGen4CompatibilityValidation = false;
                if (dict.ContainsKey("GEN4UpgradeCompatibilityValidation"))
                {
                    _isGen4CompatibilityValidation = dict["GEN4UpgradeCompatibilityValidation"].Equals("1");
                }

                // Parsed from AvailableRelease, so it relies on the assignment made inside the
                // dispatched block above having taken effect.
                ReleaseNumber = VersionNumber.TryParse(AvailableRelease);

                // Every feature flag is reset first, so flags from a previously loaded package
                // cannot survive when this one returns early or sets fewer flags.
                _cpuIdSupported = false;
                _webIntSupported = false;
                _litePackageSupported = false;
                ExtendedImageSwuSupported = false;
                IsUploadFilesFromFile = false;
                IsNewSu2Handling = false;
                RenameFileSupported = false;
                RecoverySupported = false;

                // Each project type accepts package majors up to its own limit and rejects higher
                // ones. Flags are switched on by how far the major reaches past each threshold.
                switch (_projectType)
                {
                    // Accepts majors up to 4. For example, major 3 turns on CPU-ID only, and major
                    // 4 turns on both CPU-ID and the web interface.
                    case GlobalConsts.eProjectType.GEOS4:
                    {
                        if (majorVersionPerPackage > SWU_VERSION_MAJOR_2000_WI)
                        {
                            return false;
                        }

                        _cpuIdSupported = (majorVersionPerPackage >= SWU_VERSION_MAJOR_2000_CPU);
                        _webIntSupported = (majorVersionPerPackage >= SWU_VERSION_MAJOR_2000_WI);
                        break;
                    }
                    case GlobalConsts.eProjectType.GEOS3:
                    {
                        // Example: major 3 enables CPU-ID, majors 0 to 2 leave it off, and 4
                        // or higher is rejected.
                        if (majorVersionPerPackage > 3)
                        {
                            return false;
                        }

                        if (majorVersionPerPackage == SWU_VERSION_MAJOR_1000)
                        {
                            _cpuIdSupported = true;
                        }
                        break;
                    }

                    // Accepts majors up to 10 and enables features step by step. Example with
                    // major 6: web interface (2+), lite package (4+), upload list (5+) and new SU2
                    // handling (6+) are on. Extended images (9+) and rename and recovery (10+)
                    // stay off. CPU-ID is on for any accepted major.
                    case GlobalConsts.eProjectType.SAVANNA:
                    case GlobalConsts.eProjectType.AVALON:
                    {
                        if (majorVersionPerPackage > SWU_VERSION_RENAME_FILE_SUPPORT)
                        {
                            return false;
                        }

                        ExtendedImageSwuSupported = (majorVersionPerPackage >= SWU_VERSION_EXTENDED_IMAGE_SUPPORT);
                        _webIntSupported = (majorVersionPerPackage >= SWU_VERSION_MAJOR_3000_WI);
                        _litePackageSupported = (majorVersionPerPackage >= SWU_VERSION_MAJOR_3000_LITE);
                        IsUploadFilesFromFile = (majorVersionPerPackage >= SWU_VERSION_UPLOAD_FILES_LIST);
                        IsNewSu2Handling = (majorVersionPerPackage >= SWU_VERSION_SU2_MODIFICATION);
                        RenameFileSupported = (majorVersionPerPackage >= SWU_VERSION_RENAME_FILE_SUPPORT);
                        RecoverySupported = (majorVersionPerPackage >= SWU_VERSION_RENAME_FILE_SUPPORT);
                        _cpuIdSupported = true;
                        break;
                    }
                    // Accepts majors up to 2 and sets no feature flags.
                    case GlobalConsts.eProjectType.GPS_P50C:
                    {
                        if (majorVersionPerPackage > SWU_VERSION_MAJOR_SAVANNA)
                        {
                            return false;
                        }
                        break;
                    }
                    // Accepts majors up to 1 with no feature flags; its OEM is filled later by
                    // UpdateSwuOemProperty.
                    case GlobalConsts.eProjectType.GPS:
                    {
                        if (majorVersionPerPackage > SWU_VERSION_MAJOR_GPS)
                        {
                            return false;
                        }
                        break;
                    }

                    // Accepts majors up to 2. CPU-ID is on for any accepted major, and the web
                    // interface only from major 2.
                    case GlobalConsts.eProjectType.GPSWI:
                    {
                        if (majorVersionPerPackage > SWU_VERSION_MAJOR_GPS_WI)
                        {
                            return false;
                        }

                        _cpuIdSupported = true;
                        _webIntSupported = (majorVersionPerPackage >= SWU_VERSION_MAJOR_GPS_WI);
                        break;
                    }
                    // Other project types are logged and leave every feature flag off.
                    default:
                    {
                        ErrorLogger.addToLog(UPDATE_FROM_XML_ERROR, string.Empty, LogLevel.ERROR);
                        break;
                    }
                }

                isVersionCompatible = true;
                return true;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                isVersionCompatible = true; // default - check version at SU validation.
                return false;
            }
        }

        /// <summary>
        /// Recursively deletes the extracted source and destination folders when they exist;
        /// exceptions from Directory.Delete are not caught here.
        /// </summary>
        public void CleanUp()
        {
            if (Directory.Exists(SwuProcessHelper.SwuSourcePath))
            {
                Directory.Delete(SwuProcessHelper.SwuSourcePath, true);
            }
            if (Directory.Exists(SwuProcessHelper.SwuDestinationPath))
            {
                Directory.Delete(SwuProcessHelper.SwuDestinationPath, true);
            }
        }

        #endregion

        #region Private
        
        /// <summary>
        /// Runs on a pool thread after the background open completes. The async state is the
        /// callBack given to BeginInvoke; when it is present, it is invoked on the UI thread with
        /// the stored validity result. A null or differently typed state means nothing is called.
        /// </summary>
        private void ActionFinishedCallBack(IAsyncResult ar)
        {
            var finalCallBack = ar.AsyncState as Action<bool>;
            if (finalCallBack != null)
            {
                Dispatch.OnUiThread(() =>
                {
                    finalCallBack(_isPackageValid);
                });
            }
        }

        /// <summary>
        /// Only SAVANNA and AVALON packages can carry the ULC package. It counts as present only
        /// when SWUpgrade\ULC exists under the extracted path and holds SWUL_5k.swul. For any other
        /// type the property stays false, so the project type must already have been set by
        /// UpdateSwuPropertiesFromXml.
        /// </summary>
        public void UpdateIsUlcPackageExistProperty(string pathToSwuDirOfExtractedFiles)
        {
            IsUlcPackageExist = false;
            if ((_projectType == GlobalConsts.eProjectType.SAVANNA) ||
                (_projectType == GlobalConsts.eProjectType.AVALON))
            {
                var ulcFolderPath = string.Format("{0}\\SWUpgrade\\ULC", pathToSwuDirOfExtractedFiles);
                if (!Directory.Exists(ulcFolderPath))
                {
                    return;
                }
                var swulFilePath = Path.Combine(ulcFolderPath, "SWUL_5k.swul");
                if (!File.Exists(swulFilePath))
                {
                    return;
                }
                IsUlcPackageExist = true;
            }
        }

        /// <summary>
        /// Checks the file path returned by GlobalMethods.GetSwuUlcSourceFilePath(true) for any
        /// project type. It reports true only when both that file and its containing folder exist.
        /// </summary>
        public void UpdateIsUlcDuoPackageExistProperty(string pathToSwuDirOfExtractedFiles)
        {
            IsUlcDuoPackageExists = false;
            var ulcPackagePath = GlobalMethods.GetSwuUlcSourceFilePath(true);
            var ulcFolderPath = Path.GetDirectoryName(ulcPackagePath);
            IsUlcDuoPackageExists = (Directory.Exists(ulcFolderPath) && File.Exists(ulcPackagePath));
        }
        #endregion
    }
}
