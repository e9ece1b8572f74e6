using WmuxCommonCS;
using WmuxDALIntefaces;

namespace BrireNor
{
    /// <summary>
    /// The base of the per-CPU upload file lists of this part (SiteForSWU2000IXP.cs). The lists, their
    /// order (FilesOrder) and the backup file name are those of 017's SiteForSWU, which this class
    /// extends; it adds the ISiteForSWU face with the site data of 018 (SiteDataSwu, CpuId) that
    /// ISwuStandAloneProvider.SiteForSWU hands out.
    /// </summary>
    public class SiteForSWU : BrireNor.WinForm.SiteForSWU, ISiteForSWU
    {
        private SiteDataSwu _siteData;

        public SiteForSWU()
            : this(new SiteDataSwu())
        {
        }

        public SiteForSWU(SiteDataSwu siteData)
            : base(ToWinForm(siteData))
        {
            _siteData = siteData;
        }

        /// <summary>Whether the file lists were chosen for a known CPU (017: CPUDetected).</summary>
        public bool CpuDetected
        {
            get { return CPUDetected; }
            protected set { CPUDetected = value; }
        }

        public void Init(SiteDataSwu siteData)
        {
            _siteData = siteData;
            SiteData = ToWinForm(siteData);
        }

        SiteDataSwu ISiteForSWU.SiteData
        {
            get { return _siteData; }
        }

        /// <summary>The file lists of the unit's CPU (the 5000 family lists; IXP and PQ3 those of the 2000 family).</summary>
        public static SiteForSWU ForCpu(SiteDataSwu siteData)
        {
            switch (siteData.CpuId)
            {
                case GlobalConsts.eCPUId.PQ2: return new SiteForSWU5000PQ2(siteData);
                case GlobalConsts.eCPUId.PQ2L: return new SiteForSwu5000Pq2L(siteData);
                case GlobalConsts.eCPUId.PQ2UL: return new SiteForSwu5000UPq2L(siteData);
                case GlobalConsts.eCPUId.P1010: return new SiteForSwu5000P1010(siteData);
                case GlobalConsts.eCPUId.IXP: return new SiteForSWU2000IXP(siteData);
                case GlobalConsts.eCPUId.PQ3: return new SiteForSWU2000PQ3(siteData);
                default: return new SiteForSWU5000(siteData);
            }
        }

        private static BrireNor.WinForm.SiteDataSwu ToWinForm(SiteDataSwu siteData)
        {
            return new BrireNor.WinForm.SiteDataSwu(siteData.LinkName, siteData.IPAddress, siteData.SiteName, siteData.ReleaseName,
                siteData.LinkType, siteData.RemoteIP, siteData.ConnectionType, siteData.ReadCommunity, siteData.WriteCommunity,
                siteData.MacAddress, siteData.AgentVersion, siteData.CpuId, siteData.SessionId ?? "-1")
            {
                ProjectType = siteData.ProjectType,
                SysLocation = siteData.SysLocation,
                SectorId = siteData.SectorId
            };
        }
    }
}
