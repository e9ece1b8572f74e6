using System;

namespace WmuxCommonCS
{
    /// <summary>Struct for holding SWU related site data.</summary>
    public struct SiteDataSwu
    {
        /// <summary>The Session Id.</summary>
        public string SessionId { get; set; }

        /// <summary>Gets and sets the Link's Name.</summary>
        public string LinkName { get; set; }

        /// <summary>Gets and sets the Site's IP Address.</summary>
        public string IPAddress { get; set; }

        /// <summary>Gets and sets the Site's Name.</summary>
        public string SiteName { get; set; }

        /// <summary>Gets and sets the Site's SysLocation.</summary>
        public string SysLocation { get; set; }

        /// <summary>Gets and sets the Site's releaseName.</summary>
        public string ReleaseName { get; set; }

        /// <summary>Gets and sets the Site's remoteIP.</summary>
        public string RemoteIP { get; set; }

        /// <summary>Gets and sets the Site's connection Type.</summary>
        public string ConnectionType { get; set; }
        
        /// <summary>Gets and sets the Site's readCommunity.</summary>
        public string ReadCommunity { get; set; }
        
        /// <summary>Gets and sets the Site's writeCommunity.</summary>
        public string WriteCommunity { get; set; }
        
        /// <summary>Gets and sets the Site's macAddress.</summary>
        public string MacAddress { get; set; }

        /// <summary>Gets and sets the agent version.</summary>
        public int AgentVersion { get; set; }

        /// <summary>Gets and sets the product Type.</summary>
        public GlobalConsts.eProjectType ProjectType { get; set; }
        
        /// <summary>Gets and sets the linkType.</summary>
        public GlobalConsts.eProjectType LinkType { get; set; }
        
        /// <summary>Gets and sets the sector Cpu type linkType.</summary>
        public GlobalConsts.eCPUId CpuId { get; set; }

        /// <summary>Gets and sets the sector ID.</summary>
        public string SectorId { get; set; }

        /// <summary>Gets and sets if ssh/sftp connection is allowed by the agent.</summary>
        public bool SshSftpSupport { get; set; }

        /// <summary>Gets and sets the ssh protocol.</summary>
        public GlobalConsts.SshProtocol SshProtocol { get; set; }
        
        /// <summary>SiteData constructor</summary>
        /// <param name="linkName">Link Name</param>
        /// <param name="ipAddress">IP Address</param>
        /// <param name="siteName">Sie Name</param>
        /// <param name="releaseName">Release Name</param>
        /// <param name="linkType">Link Type </param>
        /// <param name="remoteIp">Remote IP</param>
        /// <param name="connectionType">Connection Type(Satelite/Airpath)</param>
        /// <param name="readCommunity">Read Community</param>
        /// <param name="writeCommunity">Write Community</param>
        /// <param name="macAddress">MAC Address,Svn Id,FW Version</param>
        /// <param name="agentVersion">Agent version</param>
        /// <param name="cpuId">Cpu Id</param>
        /// <param name="sessionId">Session ID</param>
        public SiteDataSwu(string linkName, string ipAddress, string siteName, string releaseName, GlobalConsts.eProjectType linkType, string remoteIp,
                           string connectionType, string readCommunity, string writeCommunity, string macAddress, int agentVersion, GlobalConsts.eCPUId cpuId, string sessionId = "-1")
            : this() 
        {
            // The this() call above zero-initialises the struct. This is needed because the
            // auto-property setters may not run until every field is assigned.
            LinkName = linkName; 
            IPAddress = ipAddress; 
            SiteName = siteName; 
            ReleaseName = releaseName; 
            LinkType = linkType; 
            RemoteIP = remoteIp;
            ConnectionType = connectionType;
            ReadCommunity = readCommunity; 
            WriteCommunity = writeCommunity; 
            MacAddress = macAddress;
            AgentVersion = agentVersion;
            CpuId = cpuId;
            // Defaults to "-1", the no-session marker. SysLocation, ProjectType, SectorId,
            // SshSftpSupport and SshProtocol stay at their zero values.
            SessionId = sessionId;
        }
        #region Functions
        /// <summary>Initializes the site data to default values.</summary>
        public void InitDefaultValues()
        {
            // Strings are reset to empty rather than null. On a copy of the struct, such as one
            // read from a property, only that copy changes.
            LinkName = string.Empty;
            IPAddress = string.Empty;
            SiteName = string.Empty;
            SysLocation = string.Empty;
            ReleaseName = string.Empty;
            LinkType = GlobalConsts.eProjectType.eUnknown;
            RemoteIP = string.Empty;
            ConnectionType = string.Empty;
            ReadCommunity = string.Empty;
            WriteCommunity = string.Empty;
            MacAddress = string.Empty;
            SectorId = string.Empty;
            // SshSftpSupport and SshProtocol are not reset here and keep their previous values.
            AgentVersion = 0;
            ProjectType = GlobalConsts.eProjectType.eUnknown;
            CpuId = GlobalConsts.eCPUId.eNone;
            // "-1" is the no-session marker, matching the constructor's default.
            SessionId = "-1";
        }
        #endregion
    }
}
