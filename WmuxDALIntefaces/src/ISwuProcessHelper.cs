/*
 * Groups file-level SWU helpers. It opens SWU and firmware packets, packs a directory into a named
 * zip file, reads a settings file into a string-to-string dictionary, and starts and stops a
 * security timer. It also exposes the source and destination paths and the package XML and backup
 * names.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface ISwuProcessHelper
    {
        bool OpenSwuPacket(string filePath);
        bool OpenFirmwarePacket(string packagePath);
        bool PackageSwu(string swuDir, string zipFileName);
        Dictionary<string, string> GetDictOfAllSettings(string filePath);

        string SwuSourcePath { get;}
        string SwuDestinationPath { get;}
        string SwuPackageXmlName { get;}
        string SwuPackageBackupName { get;}
        void StartSecurityTimer();
        void StopSecurityTimer();
        /// <summary>
        /// Returns the full backup file name built from a folder path and an IP address string.
        /// </summary>
        string GetPeriodicLoggingBackupFullName(string folderPath, string ipAddress);
    }
}
