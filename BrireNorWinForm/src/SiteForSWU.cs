/*
 * Describes which files are copied to or deleted from a site, chosen by the site's hardware
 * combination. SiteDataSwu holds a site's connection and identity values, and SiteForSWU wraps it
 * with five SortedLists keyed by FilesOrder, so each list enumerates its paths in the enum's
 * numeric order. The base constructor seeds default text and config files, and each subclass
 * constructor then adds ODU or IDU binaries, delete entries, a CPUDetected flag and sometimes a
 * BackupFileName on top of what its bases already added. UpdateFilesList later replaces every list
 * from a path-to-action map, and IsWebIntSupported adds or removes the two web-interface files.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using WmuxCommonCS;
using System.Text.RegularExpressions;
// WorkingModes is nested in BLConsts (018).
using WorkingModes = WmuxCommonCS.BLConsts.WorkingModes;

namespace BrireNor.WinForm
{
    /// <summary>
    /// Because this is a struct, SiteForSWU.SiteData hands out a copy, so changing one value means
    /// reading it into a local, changing the local and assigning the whole struct back.
    /// </summary>
    public struct SiteDataSwu
    {
        public string SessionId { get; set; }
        public string LinkName { get; set; }
        public string IPAddress { get; set; }
        public string SiteName { get; set; }
        public string SysLocation { get; set; }
        public string ReleaseName { get; set; }
        public string RemoteIP { get; set; }
        public GlobalConsts.eProjectType LinkType { get; set; }
        public string ConnectionType { get; set; }
        public string ReadCommunity { get; set; }
        public string WriteCommunity { get; set; }
        public string MacAddress { get; set; }
        public int AgentVersion { get; set; }
        public GlobalConsts.eProjectType ProjectType { get; set; }
        public GlobalConsts.eCPUId CPUId { get; set; }
        public string SectorId { get; set; }

        /// <summary>
        /// The this() call zero-initialises every auto-property first, so the struct is fully
        /// assigned before the body runs. SysLocation, SectorId and ProjectType are not set here
        /// and keep their defaults (null strings, enum zero), while SnmpMode is always forced to
        /// DalSnmp and SessionId falls back to "-1" when omitted.
        /// </summary>
        public SiteDataSwu(string p_LinkName, string p_IPAddress, string p_SiteName, string p_ReleaseName,
                           GlobalConsts.eProjectType p_LinkType, string p_RemoteIP, string p_ConnectionType,
                           string p_readCommunity, string p_writeCommunity, string p_macAddress, 
                           int p_AgentVersion, GlobalConsts.eCPUId p_cpuId, string p_sessionId = "-1")
            : this()
        {
            LinkName = p_LinkName;
            IPAddress = p_IPAddress;
            SiteName = p_SiteName;
            ReleaseName = p_ReleaseName;
            LinkType = p_LinkType;
            RemoteIP = p_RemoteIP;
            ConnectionType = p_ConnectionType;
            ReadCommunity = p_readCommunity;
            WriteCommunity = p_writeCommunity;
            MacAddress = p_macAddress;
            AgentVersion = p_AgentVersion;
            CPUId = p_cpuId;
            SessionId = p_sessionId;
            SnmpMode = GlobalConsts.SnmpMode.DalSnmp;
        }

        /// <summary>
        /// Resets strings to empty rather than null, both enums to None, CPUId to CPU_NONE,
        /// AgentVersion to 0, SessionId to "-1" and SnmpMode to DalSnmp; ServiceMode is left
        /// unchanged.
        /// </summary>
        public void InitDefaultValues()
        {
            LinkName = string.Empty;
	        IPAddress = string.Empty;
	        SiteName = string.Empty;
            SysLocation = string.Empty;
	        ReleaseName = string.Empty;
            LinkType = GlobalConsts.eProjectType.None;
	        RemoteIP = string.Empty;
	        ConnectionType = string.Empty; 
	        ReadCommunity = string.Empty;
	        WriteCommunity = string.Empty;
	        MacAddress = string.Empty;
            SectorId = string.Empty;
            AgentVersion = 0;
	        ProjectType = GlobalConsts.eProjectType.None;
            CPUId = GlobalConsts.eCPUId.CPU_NONE;
            SessionId = "-1";
            SnmpMode = GlobalConsts.SnmpMode.DalSnmp;
        }

        /// <summary>
        /// Neither constructor nor InitDefaultValues assigns this, so it holds whatever the caller
        /// set or the enum's zero value.
        /// </summary>
        public WorkingModes ServiceMode { get; set; }
        public GlobalConsts.SnmpMode SnmpMode { get; set; }
    }

    public class SiteForSWU
    {
        /// <summary>
        /// The numeric values are the sort keys of every file list, so a list holding vxComp (10),
        /// iduComp (40) and cfgINI (70) enumerates them in that order. The key, not the path,
        /// identifies an entry: several subclasses store different paths under oduComp.
        /// </summary>
        public enum FilesOrder
        {
            vxComp = 10, oduComp = 20, oduCompPQ2 = 30, iduComp = 40, 
            iduArj = 50, idu880 = 60, cfgINI = 70, mibLNK = 80, 
            deviceINI = 90, carrier1DeviceINI = 95, defaultINI = 100,
            carrier1DefaultsINI = 103, default2INI = 105, carrier1Defaults2INI = 108, comboBandsINI = 110,
            WIComp = 120, WICompOEM = 130, mibLNK2 = 140
        }
        /// <summary>
        /// Each list holds at most one path per FilesOrder key; SortedList.Add throws
        /// ArgumentException when the key is already present, which is why each constructor in a
        /// chain adds keys its bases have not used in the same list.
        /// </summary>
        protected SortedList<FilesOrder, string> m_listOfOduBinFiles;
        protected SortedList<FilesOrder, string> m_listOfIduBinFiles;
        protected SortedList<FilesOrder, string> m_listOfTextFiles;
        protected SortedList<FilesOrder, string> m_listOfConfigFiles;
        protected SortedList<FilesOrder, string> m_listOfFilesToDelete;

        public virtual string BackupFileName { get; protected set; }
        public virtual bool CPUDetected { get; protected set; }

        /// <summary>
        /// Discards every list, including the defaults and anything subclass constructors added,
        /// and rebuilds them from a map of path to action. Action values are lower-cased, so "Copy"
        /// and "COPY" both match, and any value other than copy or delete is skipped.
        /// m_isWebIntSupported is not touched, so a later IsWebIntSupported assignment still
        /// compares against the flag from before this call.
        /// </summary>
        public void UpdateFilesList(Dictionary<string, string> dictCopyDelete)
        {
            m_listOfOduBinFiles = new SortedList<FilesOrder, string>();
            m_listOfIduBinFiles = new SortedList<FilesOrder, string>();
            m_listOfTextFiles = new SortedList<FilesOrder, string>();
            m_listOfConfigFiles = new SortedList<FilesOrder, string>();
            m_listOfFilesToDelete = new SortedList<FilesOrder, string>();

            foreach (var pathAction in dictCopyDelete)
            {
                // Only the last '/' segment is used: "/Bin/IduComp880" gives "IduComp880" and then
                // "iducomp880". A path ending in '/' yields an empty name, which matches no branch
                // below.
                var parts = new List<string>(pathAction.Key.Split('/'));
                var fname = parts[parts.Count - 1];
                var name = fname.ToLower();
                var action = pathAction.Value.ToLower();

                // Get the name to check the order
                var order = (FilesOrder)0;
                // All comparisons are exact on the lower-cased name except the oducomp test, which
                // uses Contains, so "oducomppq2l", "uoducomppq2l" and "oducompp10" all get oduComp
                // (20). A name matching no branch keeps order 0, which no FilesOrder member uses;
                // two such files landing in the same list collide on key 0 and Add throws.
                if (name == "vxcomp")
                    order = FilesOrder.vxComp;
                else if (name == "oducomppq2")
                    order = FilesOrder.oduCompPQ2;
                else if (name.Contains("oducomp")) // needs to be afterwards oducomppq2 because oducomp exists in oducomppq2 as well
                    order = FilesOrder.oduComp;
                else if (name == "iducomp")
                    order = FilesOrder.iduComp;
                else if (name == "iducomp880")
                    order = FilesOrder.idu880;
                else if (name == "idu.arj")
                    order = FilesOrder.iduArj;
                else if (name == "cfg.ini")
                    order = FilesOrder.cfgINI;
                else if (name == "miblnk.txt")
                    order = FilesOrder.mibLNK;
                else
                {
                    int val;
                    if(int.TryParse(Regex.Match(name, @"miblnk(\d+)").Value, out val))
                    {
                        order = FilesOrder.mibLNK + val;
                    }
                    else if (name == "device.ini")
                        order = FilesOrder.deviceINI;
                    else if (name == "defaults.ini")
                        order = FilesOrder.defaultINI;
                    else if (int.TryParse(Regex.Match(name, @"defaults(\d+)").Value, out val))
                    {
                        order = FilesOrder.defaultINI + val;
                    }
                    else if (name == "combobands.ini")
                        order = FilesOrder.comboBandsINI;
                    else if (name == "wicomp")
                        order = FilesOrder.WIComp;
                    else if (name == "wicompoem")
                        order = FilesOrder.WICompOEM;
                    else if (name == "miblnk2.txt")
                        order = FilesOrder.mibLNK2;
                    else if (name == "defaults2.ini")
                        order = FilesOrder.default2INI;
                    else if (name == "carrier1device.ini")
                        order = FilesOrder.carrier1DeviceINI;
                    else if (name == "carrier1defaults.ini")
                        order = FilesOrder.carrier1DefaultsINI;
                    else if (name == "carrier1defaults2.ini")
                        order = FilesOrder.carrier1Defaults2INI;
                }

                switch (action)
                {
                    case "delete":
                        // Delete entries go to a single list whatever the file type, so two
                        // deletes resolving to the same order throw on the second Add.
                        m_listOfFilesToDelete.Add(order, pathAction.Key);
                        break;
                    // Worked cases: "wicompoem" goes to the text list under 130; "iducomp880"
                    // contains no "odu", reaches the idu test and goes to the IDU list under 60;
                    // "vxcomp" goes to the ODU list under 10.
                    case "copy":
                        // The checks run in this order: the .ini extension first, then .txt or a
                        // name containing "wicomp", then "odu" or vxcomp, then "idu". A name that fits none
                        // of these is not copied, although its order was still computed.
                        if (name.EndsWith(".ini"))
                            m_listOfConfigFiles.Add(order, pathAction.Key);
                        else if (name.EndsWith(".txt") || name.Contains("wicomp"))
                            m_listOfTextFiles.Add(order, pathAction.Key);
                        else if (name.Contains("odu") || name == "vxcomp")
                            m_listOfOduBinFiles.Add(order, pathAction.Key);
                        else if(name.Contains("idu"))
                            m_listOfIduBinFiles.Add(order, pathAction.Key);
                        break;
                }
            }
        }

        /// <summary>
        /// The lists are seeded before anything else, so subclass constructors, which run after
        /// this body, can add to lists that already exist.
        /// </summary>
        public SiteForSWU(SiteDataSwu siteData)
        {
            InitFilesList();
            SiteData = siteData;
        }

        /// <summary>
        /// The struct is built with an object initializer rather than SiteDataSwu's constructor, so
        /// SnmpMode is not assigned and keeps its enum type's default value, and ProjectType
        /// receives p_LinkType alongside LinkType.
        /// </summary>
        public SiteForSWU(string p_LinkName, string p_IPAddress, string p_SiteName, string p_ReleaseName,
            GlobalConsts.eProjectType p_LinkType, string p_RemoteIP, String p_ConnectionType, string p_readCommunity, string p_writeCommunity, string p_macAddress, int p_AgentVersion, GlobalConsts.eCPUId p_cpuId, string p_sessionId = "-1")
            : this(new SiteDataSwu
                   {
                       LinkName = p_LinkName,
                       IPAddress = p_IPAddress,
                       SiteName = p_SiteName,
                       ReleaseName = p_ReleaseName,
                       LinkType = p_LinkType,
                       ProjectType = p_LinkType,
                       RemoteIP = p_RemoteIP,
                       ConnectionType = p_ConnectionType,
                       ReadCommunity = p_readCommunity,
                       WriteCommunity = p_writeCommunity,
                       MacAddress = p_macAddress,
                       AgentVersion = p_AgentVersion,
                       CPUId = p_cpuId,
                       SessionId = p_sessionId
                   })
        {
            // The chained constructor has already seeded the lists; this call replaces them with
            // the same defaults again.
            InitFilesList();
        }

        /// <summary>
        /// Replaces all five lists, so anything added before is lost. The defaults are MibLnk.txt
        /// as text under 80 and, as config, cfg.ini (70), device.ini (90), defaults.ini (100) and
        /// ComboBands.ini (110), enumerating in that order; the delete list starts empty.
        /// </summary>
        private void InitFilesList()
        {
            m_listOfOduBinFiles = new SortedList<FilesOrder, string>();
            m_listOfIduBinFiles = new SortedList<FilesOrder, string>();
            m_listOfTextFiles = new SortedList<FilesOrder, string>();
            m_listOfConfigFiles = new SortedList<FilesOrder, string>();
            m_listOfTextFiles.Add(FilesOrder.mibLNK, "/MNG/MibLnk.txt");
            m_listOfConfigFiles.Add(FilesOrder.cfgINI, "/CFG/cfg.ini");
            m_listOfConfigFiles.Add(FilesOrder.deviceINI, "/Config/Odu/device.ini");
            m_listOfConfigFiles.Add(FilesOrder.defaultINI, "/Config/Defaults/defaults.ini");
            m_listOfConfigFiles.Add(FilesOrder.comboBandsINI, "/Config/Defaults/ComboBands.ini");
            m_listOfFilesToDelete = new SortedList<FilesOrder, string>();
        }

        /// <summary>
        /// Plain strings with no logic in this class; nothing here reads or sets them.
        /// </summary>
        public string Status { get; set; }
        public string Error { get; set; }
        public string Progress { get; set; }

        public SiteDataSwu SiteData { get; set; }

        #region List of files
        /// <summary>
        /// The getters return the live lists, not copies, so a caller's Add or Remove changes
        /// FilesCount and can make a later constructor-style Add throw on a duplicate key.
        /// </summary>
        public SortedList<FilesOrder, string> OduBinFiles
        {
            get { return m_listOfOduBinFiles; }
        }

        public SortedList<FilesOrder, string> IduBinFiles
        {
            get { return m_listOfIduBinFiles; }
        }
        
        public SortedList<FilesOrder, string> TextFiles
        {
            get { return m_listOfTextFiles; }
        }

        public SortedList<FilesOrder, string> ConfigFiles
        {
            get { return m_listOfConfigFiles; }
        }

        public SortedList<FilesOrder, string> FilesToDelete
        {
            get { return m_listOfFilesToDelete; }
        }
        #endregion

        /// <summary>
        /// Starts false, so the two web-interface files are absent until the property is first set
        /// to true.
        /// </summary>
        private bool m_isWebIntSupported;
        public bool IsWebIntSupported
        {
            get { return m_isWebIntSupported; }
            // Assigning the current value does nothing; otherwise the files are added or removed
            // first and the flag is stored afterwards.
            set
            {
                if (value == m_isWebIntSupported)
                    return;

                if(value)
                {
                    AddWebIntFiles();
                }
                else
                {
                    RemoveWebIntFiles();
                }
                
                m_isWebIntSupported = value;
            }
        }

        /// <summary>
        /// Counts only the four copy lists; FilesToDelete is excluded. For SiteForSWU2000PQ3IDU880:
        /// 1 text + 4 config + oduComp + IduComp + IduComp880 = 8.
        /// </summary>
        public int FilesCount
        {
            get { return m_listOfOduBinFiles.Count
                       + m_listOfIduBinFiles.Count
                       + m_listOfTextFiles.Count
                       + m_listOfConfigFiles.Count; }
        }

        /// <summary>
        /// The ContainsKey guards keep Add from throwing when an entry already exists, for example
        /// after UpdateFilesList put "wicomp" into the text list under 120.
        /// </summary>
        private void AddWebIntFiles()
        {
            if (!m_listOfTextFiles.ContainsKey(FilesOrder.WIComp))
                m_listOfTextFiles.Add(FilesOrder.WIComp, "/MNG/WIComp");

            if (!m_listOfTextFiles.ContainsKey(FilesOrder.WICompOEM))
                m_listOfTextFiles.Add(FilesOrder.WICompOEM, "/MNG/WICompOEM");
        }

        /// <summary>
        /// Entries are removed by key, so whatever path UpdateFilesList stored under WIComp or
        /// WICompOEM is removed too.
        /// </summary>
        private void RemoveWebIntFiles()
        {
            if (m_listOfTextFiles.ContainsKey(FilesOrder.WIComp))
                m_listOfTextFiles.Remove(FilesOrder.WIComp);

            if (m_listOfTextFiles.ContainsKey(FilesOrder.WICompOEM))
                m_listOfTextFiles.Remove(FilesOrder.WICompOEM);
        }
    }

    /// <summary>
    /// Adds IduComp (40) and idu.arj (50) to the IDU list after the base defaults; every
    /// SiteForSWU1000 subclass starts from these two.
    /// </summary>
    public abstract class SiteForSWU1000 : SiteForSWU
    {
        public SiteForSWU1000(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfIduBinFiles.Add(FilesOrder.iduComp, "/Bin/IduComp");
            m_listOfIduBinFiles.Add(FilesOrder.iduArj, "/Bin/idu.arj");
        }
    }

    /// <summary>
    /// Adds only IduComp (40); idu.arj is not part of this family's IDU list.
    /// </summary>
    public abstract class SiteForSWU2000 : SiteForSWU
    {
        public SiteForSWU2000(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfIduBinFiles.Add(FilesOrder.iduComp, "/Bin/IduComp");
        }
    }

    /// <summary>
    /// Adds no files, so CPUDetected stays false unless a subclass sets it.
    /// </summary>
    public abstract class SiteForSWUGSS : SiteForSWU
    {
        public SiteForSWUGSS(SiteDataSwu siteData) : base(siteData)
        {
            
        }

    }

    public class SiteForSWUGSSPQ2 : SiteForSWUGSS
    {
        /// <summary>
        /// Puts oduCompPQ2 under its own key 30 and marks the CPU as detected.
        /// </summary>
        public SiteForSWUGSSPQ2(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduCompPQ2, "/Bin/oduCompPQ2");
            CPUDetected = true;
        }
    }

    /// <summary>
    /// IXP - with IDU 850 or IDU 800
    /// </summary>
    public class SiteForSWU2000IXP : SiteForSWU2000
    {
        /// <summary>
        /// Runs after the SiteForSWU2000 constructor, so the IDU list already holds IduComp; adds
        /// vxComp (10) as the single ODU binary.
        /// </summary>
        public SiteForSWU2000IXP(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.vxComp, "/Bin/vxComp");
            CPUDetected = true;
        }
    }

    public class SiteForSWU2000IXPIDU880 : SiteForSWU2000IXP
    {
        /// <summary>
        /// Adds IduComp880 (60), so the IDU list enumerates IduComp (40) then IduComp880 (60).
        /// </summary>
        public SiteForSWU2000IXPIDU880(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
        }
    }

    /// <summary>
    /// PQ3 - with IDU 850 or IDU 800
    /// </summary>
    public class SiteForSWU2000PQ3 : SiteForSWU2000
    {
        /// <summary>
        /// Adds oduComp (20) as the ODU binary; no delete entries or backup name are set.
        /// </summary>
        public SiteForSWU2000PQ3(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduComp, "/Bin/oduComp");
            CPUDetected = true;
        }
    }

    public class SiteForSWU2000PQ3IDU880 : SiteForSWU2000PQ3
    {
        /// <summary>
        /// Same IduComp880 (60) addition as the IXP variant, after IduComp from SiteForSWU2000.
        /// </summary>
        public SiteForSWU2000PQ3IDU880(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
        }
    }

    /// <summary>
    /// PQ2 - with IDU 850 or IDU 800
    /// </summary>
    public class SiteForSWU2000PQ2 : SiteForSWU2000
    {
        /// <summary>
        /// Stores oduCompPQ2 under key 30 rather than oduComp.
        /// </summary>
        public SiteForSWU2000PQ2(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduCompPQ2, "/Bin/oduCompPQ2");
            CPUDetected = true;
        }
    }

    public class SiteForSWU2000PQ2IDU880 : SiteForSWU2000PQ2
    {
        /// <summary>
        /// Adds IduComp880 (60) after the inherited IduComp (40).
        /// </summary>
        public SiteForSWU2000PQ2IDU880(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
        }
    }

    public class SiteForSWU2000None : SiteForSWU2000
    {
        /// <summary>
        /// Adds no ODU binary, so CPUDetected stays false and the copy lists hold the defaults plus
        /// IduComp.
        /// </summary>
        public SiteForSWU2000None(SiteDataSwu siteData) : base(siteData)
        {
            
        }
    }

    public class SiteForSWU2000NoneIDU880 : SiteForSWU2000None
    {
        /// <summary>
        /// Adds IduComp880 (60) only; the ODU list stays empty and CPUDetected stays false.
        /// </summary>
        public SiteForSWU2000NoneIDU880(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
        }
    }

    /// <summary>
    /// PQ2L - THIS CONFIGURATION SHOULD ALWAYS BE WITH IDU 880 !!!
    /// </summary>
    public class SiteForSWU2000PQ2LowIDU880 : SiteForSWU2000
    {
        /// <summary>
        /// The ODU path is oduCompPQ2L but its key is oduComp (20). Both IDU binaries are also
        /// listed for deletion, enumerated IduComp (40) then IduComp880 (60), and BackupFileName is
        /// the same path as the ODU binary.
        /// </summary>
        public SiteForSWU2000PQ2LowIDU880(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduComp, "/Bin/oduCompPQ2L");
            CPUDetected = true;

            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
            m_listOfFilesToDelete.Add(FilesOrder.iduComp, "/Bin/IduComp");
            m_listOfFilesToDelete.Add(FilesOrder.idu880, "/Bin/IduComp880");

            BackupFileName = "/Bin/oduCompPQ2L";
        }
    }

    // For uOdu - PQ2L Tower - SWU Upgarde 
    public class SiteForSWU2000PQ2ULowIDU880 : SiteForSWU2000
    {
        /// <summary>
        /// Mirrors the PQ2L tower layout with uOduCompPQ2L as both the ODU binary and
        /// BackupFileName.
        /// </summary>
        public SiteForSWU2000PQ2ULowIDU880(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduComp, "/Bin/uOduCompPQ2L");
            CPUDetected = true;

            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
            m_listOfFilesToDelete.Add(FilesOrder.iduComp, "/Bin/IduComp");
            m_listOfFilesToDelete.Add(FilesOrder.idu880, "/Bin/IduComp880");

            BackupFileName = "/Bin/uOduCompPQ2L";
        }
    }

    /// <summary>
    /// PQ2LP1010 - THIS CONFIGURATION SHOULD ALWAYS BE WITH IDU 880 !!!
    /// </summary>
    public class SiteForSWU2000P1010IDU880 : SiteForSWU2000
    {
        /// <summary>
        /// Stores oduCompP10 under oduComp and adds IduComp880, but sets no delete entries, so
        /// BackupFileName stays null.
        /// </summary>
        public SiteForSWU2000P1010IDU880(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduComp, "/Bin/oduCompP10");
            CPUDetected = true;
            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
        }
    }

    public class SiteForSWU1000PQ2 : SiteForSWU1000
    {
        /// <summary>
        /// Runs after SiteForSWU1000, so the IDU list already holds IduComp and idu.arj;
        /// BackupFileName matches the ODU binary.
        /// </summary>
        public SiteForSWU1000PQ2(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduCompPQ2, "/Bin/oduCompPQ2");
            CPUDetected = true;

            BackupFileName = "/Bin/oduCompPQ2";
        }
    }

    public class SiteForSWU1000PQ2IDU880 : SiteForSWU1000PQ2
    {
        /// <summary>
        /// All three IDU entries, IduComp (40), idu.arj (50) and IduComp880 (60), appear in both
        /// the copy and delete lists; BackupFileName is inherited from SiteForSWU1000PQ2.
        /// </summary>
        public SiteForSWU1000PQ2IDU880(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
            m_listOfFilesToDelete.Add(FilesOrder.iduComp, "/Bin/IduComp");
            m_listOfFilesToDelete.Add(FilesOrder.iduArj, "/Bin/idu.arj");
            m_listOfFilesToDelete.Add(FilesOrder.idu880, "/Bin/IduComp880");
        }
    }

    public class SiteForSWU1000IXP : SiteForSWU1000
    {
        /// <summary>
        /// Adds vxComp (10) but no backup name, which only the IDU880 subclass sets.
        /// </summary>
        public SiteForSWU1000IXP(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.vxComp, "/Bin/vxComp");
            CPUDetected = true;
        }
    }

    public class SiteForSWU1000IXPIDU880 : SiteForSWU1000IXP
    {
        /// <summary>
        /// Lists the three IDU binaries for deletion in order 40, 50, 60 and sets BackupFileName to
        /// the vxComp path added by the base.
        /// </summary>
        public SiteForSWU1000IXPIDU880(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
            m_listOfFilesToDelete.Add(FilesOrder.iduComp, "/Bin/IduComp");
            m_listOfFilesToDelete.Add(FilesOrder.iduArj, "/Bin/idu.arj");
            m_listOfFilesToDelete.Add(FilesOrder.idu880, "/Bin/IduComp880");

            BackupFileName = "/Bin/vxComp";
        }
    }

    public class SiteForSWU1000None : SiteForSWU1000
    {
        /// <summary>
        /// Adds nothing beyond IduComp and idu.arj, so CPUDetected stays false.
        /// </summary>
        public SiteForSWU1000None(SiteDataSwu siteData) : base(siteData)
        {
            
        }
    }

    public class SiteForSWU1000NoneIDU880 : SiteForSWU1000None
    {
        /// <summary>
        /// Adds IduComp880 and lists all three IDU binaries for deletion, in order 40, 50, 60.
        /// </summary>
        public SiteForSWU1000NoneIDU880(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfIduBinFiles.Add(FilesOrder.idu880, "/Bin/IduComp880");
            m_listOfFilesToDelete.Add(FilesOrder.iduComp, "/Bin/IduComp");
            m_listOfFilesToDelete.Add(FilesOrder.iduArj, "/Bin/idu.arj");
            m_listOfFilesToDelete.Add(FilesOrder.idu880, "/Bin/IduComp880");

            BackupFileName = "/Bin/vxComp";
        }
    }

    public class SiteForSWU5000 : SiteForSWU
    {
        /// <summary>
        /// Derives straight from SiteForSWU, so no IDU binaries are listed; the copy set is the
        /// five defaults plus oduComp.
        /// </summary>
        public SiteForSWU5000(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduComp, "/Bin/oduComp");
            CPUDetected = true;
        }
    }

    public class SiteForSWU5000PQ2 : SiteForSWU
    {
        /// <summary>
        /// The path is oduCompPQ2 but the key is oduComp (20), not oduCompPQ2 (30); with a single
        /// ODU entry the key affects only collisions, not ordering.
        /// </summary>
        public SiteForSWU5000PQ2(SiteDataSwu siteData) : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduComp, "/Bin/oduCompPQ2");
            CPUDetected = true;
        }
    }

    // enum of OduCompPQ2 name
    public class SiteForSwu5000Pq2L : SiteForSWU
    {
        /// <summary>
        /// oduCompPQ2L under key oduComp, with no IDU binaries and no delete entries.
        /// </summary>
        public SiteForSwu5000Pq2L(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduComp, "/Bin/oduCompPQ2L");
            CPUDetected = true;
        }
    }


    // For uOdu - PQ2L Indoor - SWU Upgarde

    // enum of uOduCompPQ2 name
    public class SiteForSwu5000UPq2L : SiteForSWU
    {
        /// <summary>
        /// As the PQ2L variant above, but the ODU path is uOduCompPQ2L.
        /// </summary>
        public SiteForSwu5000UPq2L(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduComp, "/Bin/uOduCompPQ2L");
            CPUDetected = true;
        }
    }

    /// <summary>
    /// PQ2LP1010 - THIS CONFIGURATION SHOULD ALWAYS BE WITH IDU 880 !!!
    /// </summary>
    public class SiteForSwu5000P1010 : SiteForSWU
    {
        /// <summary>
        /// oduCompP10 under key oduComp; unlike the 2000 P1010 class, no IduComp880 is added
        /// because this family has no IDU list entries.
        /// </summary>
        public SiteForSwu5000P1010(SiteDataSwu siteData)
            : base(siteData)
        {
            m_listOfOduBinFiles.Add(FilesOrder.oduComp, "/Bin/oduCompP10");
            CPUDetected = true;
        }
    }
}
