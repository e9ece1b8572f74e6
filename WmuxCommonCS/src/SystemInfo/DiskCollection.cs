// Missing piece of the project, written from its callers (SysInfo, the diagnostics reports of
// 009 and 019): the machine's ready drives with name, free space and size, through DriveInfo.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;

namespace SystemInfo
{
    public class DiskCollection : IEnumerable
    {
        public class LogicalDriveInfo
        {
            public string Name;
            public long FreeSpace;
            public long Size;
        }

        private readonly List<LogicalDriveInfo> m_drives = new List<LogicalDriveInfo>();

        /// <summary>
        /// Reads the ready drives again; false when the drive list cannot be read.
        /// </summary>
        public bool Load()
        {
            try
            {
                m_drives.Clear();
                foreach (DriveInfo drive in DriveInfo.GetDrives())
                {
                    try
                    {
                        if (drive.IsReady)
                        {
                            m_drives.Add(new LogicalDriveInfo { Name = drive.Name, FreeSpace = drive.AvailableFreeSpace, Size = drive.TotalSize });
                        }
                    }
                    catch (Exception)
                    {
                        // A drive that cannot be asked (no access, gone) is left out.
                    }
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public IEnumerator GetEnumerator()
        {
            return m_drives.GetEnumerator();
        }
    }
}
