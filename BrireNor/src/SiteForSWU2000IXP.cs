/*
 * Sets up per-model upgrade site variants. Each constructor runs after its base constructor and
 * adds entries to the inherited IDU binary list, ODU binary list and delete list, each keyed by a
 * FilesOrder value with a path under /Bin. Some constructors also set CpuDetected and
 * BackupFileName. So a class holds its ancestors' entries plus its own: SiteForSWU2000IXPIDU880,
 * for example, gets IduComp from SiteForSWU2000, vxComp from SiteForSWU2000IXP and IduComp880 from
 * itself. No class here overrides a member, so the variants differ only in this data.
 */
using WmuxCommonCS;

namespace BrireNor
{
  /// <summary>
  /// Every 2000 variant gets IduComp under the iduComp key from this constructor before its own
  /// entries are added.
  /// </summary>
  public abstract class SiteForSWU2000 : SiteForSWU
  {
    protected SiteForSWU2000(SiteDataSwu siteData) : base(siteData)
    {
      this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.iduComp, "/Bin/IduComp");
    }
  }
  /// <summary>
  /// Adds nothing of its own, so SiteForSWUGSSPQ2 holds only what SiteForSWU sets plus its own ODU
  /// entry.
  /// </summary>
  public abstract class SiteForSWUGSS : SiteForSWU
  {
    protected SiteForSWUGSS(SiteDataSwu siteData)
      : base(siteData)
    {

    }
  }

  public class SiteForSWU2000IXP : SiteForSWU2000
  {
    public SiteForSWU2000IXP(SiteDataSwu siteData)
      : base(siteData)
    {
      // The IXP variants register vxComp as their ODU binary, where the PQ and P1010 variants use
      // oduComp-named files.
      this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.vxComp, "/Bin/vxComp");

      // Each class here that registers an ODU binary sets this; the None variants leave it as the
      // base class sets it.
      CpuDetected = true;
    }
  }
    
    public class SiteForSWU2000IXPIDU880 : SiteForSWU2000IXP
    {
        public SiteForSWU2000IXPIDU880(SiteDataSwu siteData) 
            : base(siteData)
        {
            // IDU880 variants add IduComp880 on top of the inherited IduComp, so both IDU binaries
            // are listed.
            this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");
        }
    }

    public class SiteForSWU2000PQ3 : SiteForSWU2000
    {
        public SiteForSWU2000PQ3(SiteDataSwu siteData)
            : base(siteData)
        {

          this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduComp, "/Bin/oduComp");
          CpuDetected = true;
        }
    }

    public class SiteForSWU2000PQ3IDU880 : SiteForSWU2000PQ3
    {
        public SiteForSWU2000PQ3IDU880(SiteDataSwu siteData)
            : base(siteData)
        {
            this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");
        }
    }
    public class SiteForSWU2000PQ2 : SiteForSWU2000
    {
      public SiteForSWU2000PQ2(SiteDataSwu siteData)
        : base(siteData)
      {
        // Filed under the oduCompPQ2 key here, whereas SiteForSWU5000PQ2 files the same path under
        // oduComp.
        this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduCompPQ2, "/Bin/oduCompPQ2");
        CpuDetected = true;
      }
    }

    public class SiteForSWU2000PQ2IDU880 : SiteForSWU2000PQ2
    {
      public SiteForSWU2000PQ2IDU880(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");
      }
    }

    /// <summary>
    /// Registers no ODU binary and leaves CpuDetected untouched, so only the inherited IduComp is
    /// listed.
    /// </summary>
    public class SiteForSWU2000None : SiteForSWU2000
    {
      public SiteForSWU2000None(SiteDataSwu siteData)
        : base(siteData)
      {
      }
    }
    public class SiteForSWU2000NoneIDU880 : SiteForSWU2000None
    {
      public SiteForSWU2000NoneIDU880(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");
      }
    }

    /// <summary>
    /// Derives from SiteForSWU2000 rather than SiteForSWU2000PQ2, so it inherits no oduCompPQ2
    /// entry; its only ODU binary is oduCompPQ2L under the oduComp key.
    /// </summary>
    public class SiteForSWU2000PQ2LowIDU880 : SiteForSWU2000
    {
      public SiteForSWU2000PQ2LowIDU880(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduComp, "/Bin/oduCompPQ2L");
        CpuDetected = true;
        this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");

        // The delete list names both IDU files, IduComp from the base and IduComp880 added above,
        // so those paths appear in both the binary list and the delete list.
        this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.iduComp,    "/Bin/IduComp");
        this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.idu880,     "/Bin/IduComp880");

        // Matches the ODU binary path registered above.
        BackupFileName = "/Bin/oduCompPQ2L";
      }
    }

    /// <summary>
    /// Same shape as SiteForSWU2000PQ2LowIDU880, with uOduCompPQ2L as both the ODU binary and the
    /// backup file.
    /// </summary>
    public class SiteForSWU2000PQ2ULowIDU880 : SiteForSWU2000
    {
      public SiteForSWU2000PQ2ULowIDU880(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduComp, "/Bin/uOduCompPQ2L");
        CpuDetected = true;
        this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");

        this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.iduComp, "/Bin/IduComp");
        this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");

        BackupFileName = "/Bin/uOduCompPQ2L";
      }
    }
    /// <summary>
    /// Unlike the PQ2 low variants, it fills no delete list and sets no BackupFileName.
    /// </summary>
    public class SiteForSWU2000P1010IDU880 : SiteForSWU2000
    {
      public SiteForSWU2000P1010IDU880(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduComp, "/Bin/oduCompP10");
        CpuDetected = true;
        this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");
      }
    }

    /// <summary>
    /// Every 1000 variant starts with two IDU files, IduComp and idu.arj, which is why its IDU880
    /// variants delete three files rather than two.
    /// </summary>
    public abstract class SiteForSWU1000 : SiteForSWU
    {
        protected SiteForSWU1000(SiteDataSwu siteData)
            : base(siteData)
        {
            this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.iduComp, "/Bin/IduComp");
            this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.iduArj, "/Bin/idu.arj");
        }
    }

    public class SiteForSWU1000PQ2 : SiteForSWU1000
    {
      public SiteForSWU1000PQ2(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduCompPQ2, "/Bin/oduCompPQ2");
        CpuDetected = true;

        // SiteForSWU1000PQ2IDU880 inherits this backup name, since it sets none of its own.
        BackupFileName = "/Bin/oduCompPQ2";
      }

    }




    

    public class SiteForSWU1000PQ2IDU880 : SiteForSWU1000PQ2
    {
        public SiteForSWU1000PQ2IDU880(SiteDataSwu siteData)
            : base(siteData)
        {
            this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");

            // Deletes all three IDU files the 1000 family can hold: IduComp and idu.arj from
            // SiteForSWU1000, and IduComp880 added above.
            this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.iduComp,       "/Bin/IduComp");
            this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.iduArj,        "/Bin/idu.arj");
            this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.idu880,        "/Bin/IduComp880");
        }
    }

    public class SiteForSWU1000IXP : SiteForSWU1000
    {
        public SiteForSWU1000IXP(SiteDataSwu siteData)
            : base(siteData)
        {
            this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.vxComp, "/Bin/vxComp");

            CpuDetected = true;
        }
    }
    
    public class SiteForSWU1000IXPIDU880 : SiteForSWU1000IXP
    {
        public SiteForSWU1000IXPIDU880(SiteDataSwu siteData)
            : base(siteData)
        {
            this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");

            this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.iduComp,       "/Bin/IduComp");
            this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.iduArj,        "/Bin/idu.arj");
            this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.idu880,        "/Bin/IduComp880");

            // The vxComp path registered by SiteForSWU1000IXP.
            BackupFileName = "/Bin/vxComp";
        }
    }


    public class SiteForSWU1000None : SiteForSWU1000
    {
      public SiteForSWU1000None(SiteDataSwu siteData)
        : base(siteData)
      {
      }
    }

    public class SiteForSWU1000NoneIDU880 : SiteForSWU1000None
    {
      public SiteForSWU1000NoneIDU880(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfIduBinFiles.Add(SiteForSWU.FilesOrder.idu880, "/Bin/IduComp880");

        this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.iduComp,       "/Bin/IduComp");
        this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.iduArj,        "/Bin/idu.arj");
        this.m_listOfFilesToDelete.Add(SiteForSWU.FilesOrder.idu880,        "/Bin/IduComp880");

        // Same backup path as SiteForSWU1000IXPIDU880, although this class registers no ODU
        // binary.
        BackupFileName = "/Bin/vxComp";
      }
    }

    public class SiteForSWUGSSPQ2 : SiteForSWUGSS
    {
        public SiteForSWUGSSPQ2(SiteDataSwu siteData)
            : base(siteData)
        {
          this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduCompPQ2, "/Bin/oduCompPQ2");
          CpuDetected = true;
        }
    }

    /// <summary>
    /// The 5000 classes derive straight from SiteForSWU, so they list no IDU binaries and one ODU
    /// binary, each under the oduComp key.
    /// </summary>
    public class SiteForSWU5000 : SiteForSWU
    {
        public SiteForSWU5000(SiteDataSwu siteData)
            : base(siteData)
        {
          this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduComp, "/Bin/oduComp");
          CpuDetected = true;
        }
    }

    public class SiteForSWU5000PQ2 : SiteForSWU
    {
        public SiteForSWU5000PQ2(SiteDataSwu siteData)
            : base(siteData)
        {
          // The same path as SiteForSWU2000PQ2, but under the oduComp key instead of oduCompPQ2.
          this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduComp, "/Bin/oduCompPQ2");
          CpuDetected = true;
        }
    }
    public class SiteForSwu5000Pq2L : SiteForSWU
    {
      public SiteForSwu5000Pq2L(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduComp, "/Bin/oduCompPQ2L");
        CpuDetected = true;
      }
    }
    public class SiteForSwu5000UPq2L : SiteForSWU
    {
      public SiteForSwu5000UPq2L(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduComp, "/Bin/uOduCompPQ2L");
        CpuDetected = true;
      }
    }
    public class SiteForSwu5000P1010 : SiteForSWU
    {
      public SiteForSwu5000P1010(SiteDataSwu siteData)
        : base(siteData)
      {
        this.m_listOfOduBinFiles.Add(SiteForSWU.FilesOrder.oduComp, "/Bin/oduCompP10");
        CpuDetected = true;
      }
    }
    
}
