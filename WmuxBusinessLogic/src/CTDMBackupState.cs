/*
 * Holds the TDM backup state reported by the device and turns it into localized display and
 * tooltip strings. That state is the configured backup mode and the currently active link. The
 * constructor takes both values as given, while UpdateValues keeps the previous mode when the new
 * one is eNone but always replaces the active link. The display properties read the stored fields
 * on each access, so they follow the latest update. The backup link setting is kept apart and is
 * written only through SetTDMBackupLink.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
  public class CTDMBackupState
  {

     /// <summary>
     /// Each alias below shares the numeric value of an e-prefixed member, so a switch reaches the
     /// same case whichever name is used. eNone (-1) falls to the empty-string default in every
     /// display property.
     /// </summary>
     public enum eTDMBackupModes
    {
        eNone = -1,
        eUseAirLinkAsBackupLink = 1,
        eUseExternalLinkAsBackupLink = 2,
        eUseExternalLinkAsMainLink = 3,
        eUseAirLinkAsMainLink = 4,
        // The names 026's TDM backup wizard pages give these modes: the main link first, and
        // ENABLED / Enabled when the other link backs it up.
        UNKNOWN = eNone, Unknown = eNone, Disable = eNone,
        BACKUP_LINK_AIR_EXTERNAL_ENABLED = eUseExternalLinkAsBackupLink, BackupByAirEnabled = eUseExternalLinkAsBackupLink,
        BACKUP_LINK_EXTERNAL_AIR_ENABLED = eUseAirLinkAsBackupLink, BackupByExternalEquipmentEnabled = eUseAirLinkAsBackupLink,
        BACKUP_LINK_AIR_EXTERNAL = eUseAirLinkAsMainLink, BackupByAirDisabled = eUseAirLinkAsMainLink,
        BACKUP_LINK_EXTERNAL_AIR = eUseExternalLinkAsMainLink, BackupByExternalEquipmentDisabled = eUseExternalLinkAsMainLink,
    }

    public enum eTDMBackupCurrentActiveLinks
    {
        eNone = -1,
        eNotAvailable = 1,
        eAirLinkIsActive = 2,
        eExternalLinkIsActive = 3,
        eNoLinkIsActive = 4,
    }

    public enum eTDMBackupLinks
    {
        eNone = -1,
        eIndependent = 1,
        eRepeater = 2,
        eLine = 3,
        // The names 026's TDM backup wizard pages give these links (this end first).
        UNKNOWN = eNone, Unknown = eNone,
        AsLineOnly = eIndependent, AsRepeaterToLine = eRepeater, AsLineToRepeater = eLine, Active = eLine,
    }

     public const int TDM_DEFAULT_AVAILABLE_LINKS = 0;

    private eTDMBackupModes m_tdmBackupMode;
    private eTDMBackupCurrentActiveLinks m_tdmBackupCurrentActiveLink;
    private eTDMBackupLinks m_tdmBackupLink;

    /// <summary>
    /// These strings are read from GlobalResource once, when the instance is built, and each
    /// instance keeps those copies for its lifetime.
    /// </summary>
    readonly string TDM_BACKUP_ENABLED = GlobalResource.tdmBackEnabled;
    readonly string TDM_BACKUP_DISABLED = GlobalResource.tdmBackDisabled;
    readonly string TDM_BACKUP_ENABLED_AIRLINK_AS_BACKUP = GlobalResource.tdmBackAirBackup;
    readonly string TDM_BACKUP_ENABLED_EXTERNAL_EQUIPMENT_LINK_AS_BACKUP = GlobalResource.tdmBackExtBackup;
    readonly string TDM_BACKUP_DISABLED_AIRLINK_AS_MAIN = GlobalResource.tdmBackAirMain;
    readonly string TDM_BACKUP_DISABLED_EXTERNAL_EQUIPMENT_LINK_AS_MAIN = GlobalResource.tdmBackExtMain;
    readonly string TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_MAIN = GlobalResource.tdmBackActiveMain;
    readonly string TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_BACKUP = GlobalResource.tdmBackActiveBackup;
    readonly string TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_NONE = GlobalResource.tdmBackActiveNone;

    /// <summary>
    /// Both values are copied as given, even eNone. The backup link field keeps its default of 0
    /// until SetTDMBackupLink is called.
    /// </summary>
    internal CTDMBackupState(STDMBackupValues p_data)
    {
      m_tdmBackupMode = p_data.Mode;
      m_tdmBackupCurrentActiveLink = p_data.ActiveLinksState;
    }

    internal void UpdateValues(STDMBackupValues p_data)
    {
      // A report with mode eNone leaves the last known mode in place. The active link is
      // overwritten on every call, even with eNone.
      if (p_data.Mode != eTDMBackupModes.eNone)
      {
        m_tdmBackupMode = p_data.Mode;
      }
      m_tdmBackupCurrentActiveLink = p_data.ActiveLinksState;
    }

    public eTDMBackupModes TDMBackupMode
    {
      get
      {
        return m_tdmBackupMode;
      }
    }

    public string TDMBackupModeDisplayValue
    {
      get
      {
        // Groups the four modes into two texts: either backup-link mode gives the enabled string,
        // and either main-link mode gives the disabled string.
        switch (m_tdmBackupMode)
        {
          case eTDMBackupModes.eUseAirLinkAsBackupLink:
          case eTDMBackupModes.eUseExternalLinkAsBackupLink:
            {
              return TDM_BACKUP_ENABLED;
            }
          case eTDMBackupModes.eUseExternalLinkAsMainLink:
          case eTDMBackupModes.eUseAirLinkAsMainLink:
            {
              return TDM_BACKUP_DISABLED;
            }
          default:
            {
              return "";
            }
        }
      }
    }

    public string TDMBackupModeTooltip
    {
      get
      {
        switch (m_tdmBackupMode)
        {
          case eTDMBackupModes.eUseAirLinkAsBackupLink:
            {
              // The product name, or "Air" when it is empty, is the format argument for the two
              // air-link texts. The external-equipment texts are returned without formatting.
              if (GlobalConsts.WmuxProductName != "")
              {
                return String.Format(TDM_BACKUP_ENABLED_AIRLINK_AS_BACKUP, GlobalConsts.WmuxProductName);
              }
              return String.Format(TDM_BACKUP_ENABLED_AIRLINK_AS_BACKUP, "Air");
            }
          case eTDMBackupModes.eUseExternalLinkAsBackupLink:
            {
              return TDM_BACKUP_ENABLED_EXTERNAL_EQUIPMENT_LINK_AS_BACKUP;
            }
          case eTDMBackupModes.eUseAirLinkAsMainLink:
            {
              if (GlobalConsts.WmuxProductName != "")
              {
                return String.Format(TDM_BACKUP_DISABLED_AIRLINK_AS_MAIN, GlobalConsts.WmuxProductName);
              }
              return String.Format(TDM_BACKUP_DISABLED_AIRLINK_AS_MAIN, "Air");
            }
          case eTDMBackupModes.eUseExternalLinkAsMainLink:
            {
              return TDM_BACKUP_DISABLED_EXTERNAL_EQUIPMENT_LINK_AS_MAIN;
            }
          default:
            {
              return "";
            }
        }
      }
    }

    public eTDMBackupCurrentActiveLinks TDMBackupCurrentActiveLink
    {
      get
      {
        return m_tdmBackupCurrentActiveLink;
      }
    }

    public string TDMBackupCurrentActiveLinkDisplayValue
    {
      get
      {
        // The text depends on both the mode and the active link. For example, mode
        // eUseAirLinkAsBackupLink gives the backup text with eAirLinkIsActive and the main text
        // with eExternalLinkIsActive, and eUseExternalLinkAsBackupLink gives the reverse.
        eTDMBackupCurrentActiveLinks l_currentActiveLink = m_tdmBackupCurrentActiveLink;
        switch (m_tdmBackupMode)
        {
          case eTDMBackupModes.eUseAirLinkAsBackupLink:
            {
              if (l_currentActiveLink == eTDMBackupCurrentActiveLinks.eAirLinkIsActive)
              {
                return TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_BACKUP;
              }
              if (l_currentActiveLink == eTDMBackupCurrentActiveLinks.eExternalLinkIsActive)
              {
                return TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_MAIN;
              }
              break;
            }
          case eTDMBackupModes.eUseExternalLinkAsBackupLink:
            {
              if (l_currentActiveLink == eTDMBackupCurrentActiveLinks.eAirLinkIsActive)
              {
                return TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_MAIN;
              }
              if (l_currentActiveLink == eTDMBackupCurrentActiveLinks.eExternalLinkIsActive)
              {
                return TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_BACKUP;
              }
              break;
            }
          // In the main-link modes, only the main link being active yields text. Only
          // eUseExternalLinkAsMainLink also maps eNoLinkIsActive to the none text.
          case eTDMBackupModes.eUseAirLinkAsMainLink:
            {
              if (l_currentActiveLink == eTDMBackupCurrentActiveLinks.eAirLinkIsActive)
              {
                return TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_MAIN;
              }
              break;
            }
          case eTDMBackupModes.eUseExternalLinkAsMainLink:
            {
              if (l_currentActiveLink == eTDMBackupCurrentActiveLinks.eExternalLinkIsActive)
              {
                return TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_MAIN;
              }
              if (l_currentActiveLink == eTDMBackupCurrentActiveLinks.eNoLinkIsActive)
              {
                return TDM_BACKUP_CURRENT_ACTIVE_LINK_IS_NONE;
              }
              break;
            }
        }
        // Every combination not matched above ends here with an empty string, including mode eNone
        // or an active link of eNotAvailable.
        return "";
      }
    }

    public eTDMBackupLinks TDMBackupLinkMode
    {
      get
      {
        return m_tdmBackupLink;
      }
    }

    /// <summary>
    /// Write-only: TDMBackupLinkMode reads back the value set here.
    /// </summary>
    internal eTDMBackupLinks SetTDMBackupLink
    {
      set
      {
        m_tdmBackupLink = value;
      }
    }
  }
}
