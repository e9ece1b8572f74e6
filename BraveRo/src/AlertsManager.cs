/*
 * Collects configuration alerts that screens queue up and shows them to the user in one modal
 * confirmation dialog, then returns whether the user chose to go on. All access goes through
 * static methods that switch on an eSenders value and forward to one lazily created instance.
 * AddAlert, AddAlerts and RemoveAlert fill a pending list for each sender. PromptAlerts then sorts
 * that list, builds a header and a grouped body, shows a frmMultAlert owned by the caller's form,
 * and empties the list in a finally block. Config-site alerts are looked up by id in a table of
 * prebuilt CAlertObj entries, while HSS-wizard alerts arrive as ready-made lists.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxBusinessLogic;

namespace BraveRo
{
    /// <summary>
    /// Sealed with a private constructor, so the only instance is the one GetInstance stores in
    /// m_instance.
    /// </summary>
    public sealed class AlertsManager : IDisposable
    {
        /// <summary>
        /// Identifies whose alerts are being handled, and each public method switches on it.
        /// eConfigSiteLoad is accepted everywhere, but no method acts on it, and PromptAlerts
        /// returns false for it.
        /// </summary>
        public enum eSenders
        {
            eConfigSiteApply    = 1,
            eConfigSiteLoad     = 2,
            eWizardHSS          = 3
        }

        //for ConfigSiteApply
        private readonly string CONFIG_SITE_APPLY_GENERAL = GlobalResource.AlertsManagerMsg_ChangeParams;
        /// <summary>
        /// These readonly strings are instance fields, so the resource texts are read when the
        /// singleton is built, and read again when a new one is made after Kill.
        /// </summary>
        private readonly string CONFIG_SITE_APPLY_QUESTION = GlobalResource.genMsg_IF_CONTINUE;
        /// <summary>
        /// Each node heading wraps its resource text in dashes, so a text X becomes "- X -". A
        /// heading appears in the dialog body only when its group holds at least one alert.
        /// </summary>
        private readonly string CONFIG_SITE_AIR_NODE 
                   = "- " + GlobalResource.frmPMDialogTxt_grpAir + " -";
        private readonly string CONFIG_SITE_HSS_NODE 
                   = "- " + GlobalResource.frmCnfgMilRTMsg_HSSHeading + " -";
        private readonly string CONFIG_SITE_ETHERNET_NODE 
                   = "- " + GlobalResource.frmCnfgMilRTTxt_tpAdvEthernet + " -";
        private readonly string CONFIG_SITE_MANAGEMENT_NODE 
                   = "- " + GlobalResource.frmCnfgMilRTTxt_tpManagement + " -";
        private readonly string CONFIG_SITE_SECURITY_NODE 
                   = "- " + GlobalResource.frmCnfgMilRTTxt_tpSecurity + " -";
        private readonly string CONFIG_SITE_ADVANCED_NODE 
                   = "- " + GlobalResource.frmOptionsTxt_TP2 + " -";

        //for HSS Wizard
        private readonly string WIZARD_HSS_QUESTION = GlobalResource.frmCBWAlertTxt_lblQuestion;

        #region members
        /// <summary>
        /// Set once Dispose(bool) has run, so later calls to it do nothing.
        /// </summary>
        private bool                                 m_disposed;

        /// <summary>
        /// Maps each GlobalConsts.eAlertIds value to the prebuilt CAlertObj for that id; only ids
        /// present here can be queued or removed by id.
        /// </summary>
        private Hashtable                            m_hConfigSiteApply;
        /// <summary>
        /// Pending config-site alerts waiting for PromptConfigSiteApplyAlerts. The list is created
        /// on the first add and emptied after each prompt, and queuing an id adds the table's own
        /// CAlertObj instance.
        /// </summary>
        private List<CAlertObj>                      m_aConfigSiteApplyAlerts;
        /// <summary>
        /// Pending HSS-wizard alerts; this holds the caller's own list object, not a copy.
        /// </summary>
        private List<CAlertObj>                      m_aWizardHSSAlerts;  
      
        /// <summary>
        /// The dialog currently being shown, kept in a field so CloseAlertDialog or Dispose can
        /// dispose it; it is null when no dialog is open.
        /// </summary>
        private frmMultAlert                         m_frmAlert;      

        /// <summary>
        /// The single instance behind the static methods; Dispose(bool) clears it, after which
        /// GetInstance creates a new one.
        /// </summary>
        private static AlertsManager                 m_instance;
        #endregion

        #region constructor/destructor
        /// <summary>
        /// InitConfigSiteApplyAlerts logs its own failures, so an exception while filling the table
        /// leaves only the entries added before it, and the instance is still created.
        /// </summary>
        private AlertsManager()
        {
            try
            {
                this.InitConfigSiteApplyAlerts();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Exceptions from Dispose are logged here instead of escaping the finalizer.
        /// </summary>
        ~AlertsManager()
        {
            try
            {
                this.Dispose();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Creates the instance on first use. Every public static method except Kill goes through
        /// here, so the lookup table exists before any alert is queued.
        /// </summary>
        private static AlertsManager GetInstance()
        {
            if (m_instance == null)
            {
                m_instance = new AlertsManager();
            }

            return m_instance;
        }

        /// <summary>
        /// Fills the table with one CAlertObj per config-site alert id, pairing the id with the
        /// node its message is grouped under and with its severity. The table is cleared first
        /// because Hashtable.Add throws on a key already present, so a second call would otherwise
        /// stop at the first entry.
        /// </summary>
        private void InitConfigSiteApplyAlerts()
        {
            try
            {
                if (m_hConfigSiteApply == null)
                {
                    m_hConfigSiteApply = new Hashtable();
                }
                else
                {
                    m_hConfigSiteApply.Clear();
                }

                GlobalConsts.eAlertIds eAlertId;
                CAlertObj              alertObj;

                //0. proc load
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert48;
                // Ids 48, 49, 50 and 57 use node eConfigSite, which has no group in the prompt
                // body; PromptConfigSiteApplyAlerts handles them by id instead.
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eConfigSite, 
                                         GlobalConsts.eSeverities.eWarning);
                // Keys are boxed enum values, and boxed enums compare by value, so later Contains
                // and indexer lookups with the same id find this entry.
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                //1. HW bad
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert49;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eConfigSite,
                                         GlobalConsts.eSeverities.eMinor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                //2. software bad
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert50;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eConfigSite,
                                         GlobalConsts.eSeverities.eMajor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                //3. ClockFrame interval bad
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert57;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eConfigSite,
                                         GlobalConsts.eSeverities.eMajor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                //4.Logging level bad
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert51;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAir,
                                         GlobalConsts.eSeverities.eCritical);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                //5. IGMP Robustness bad 
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert55;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAir,
                                         GlobalConsts.eSeverities.eMinor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                //6. IGMP Query Interval bad
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert56;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAir,
                                         GlobalConsts.eSeverities.eMinor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                //7. Proc network SAs go Inactive
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert52;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eEthernet,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                //8. Host Array
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert53;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eManagement,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                //9. NTP Server changed
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert54;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eManagement,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                // These two air alert ids are also accepted in the config-site queue, and their
                // messages are grouped under management.
                eAlertId = GlobalConsts.eAlertIds.eAirAlert22;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eManagement,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eAirAlert23;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eManagement,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert60;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eManagement,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert61;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eSecurity,
                                         GlobalConsts.eSeverities.eMajor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert62;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eSecurity,
                                         GlobalConsts.eSeverities.eMajor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert63;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAir,
                                         GlobalConsts.eSeverities.eMinor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert64;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAir,
                                         GlobalConsts.eSeverities.eMinor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert65;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAir,
                                         GlobalConsts.eSeverities.eCritical);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert66;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAir,
                                         GlobalConsts.eSeverities.eMinor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert67;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAir,
                                         GlobalConsts.eSeverities.eMinor);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                // The advanced-node entries are grouped under the advanced heading, which the
                // prompt body puts last.
                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert69;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAdvanced,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert70;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAdvanced,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert72;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAdvanced,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert71;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAdvanced,
                                         GlobalConsts.eSeverities.eInformational);
                m_hConfigSiteApply.Add(eAlertId, alertObj);

                eAlertId = GlobalConsts.eAlertIds.eConfigSiteAlert73;
                alertObj = new CAlertObj(eAlertId,
                                         GlobalConsts.eNodeNames.eAir,
                                         GlobalConsts.eSeverities.eWarning);
                m_hConfigSiteApply.Add(eAlertId, alertObj);
            }
            catch (Exception ex)
            {
                // An exception stops the filling at the failing entry; entries already added stay
                // in the table.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Queues the table's CAlertObj for the id and ignores ids not in the table. Queuing an id
        /// twice adds the same object twice, and it then appears twice in the prompt.
        /// </summary>
        private void AddConfigSiteApplyAlert(GlobalConsts.eAlertIds p_eAlertId)
        {
            try
            {
                if (m_aConfigSiteApplyAlerts == null)
                {
                    // 11 is only the starting capacity; the list grows past it as needed.
                    m_aConfigSiteApplyAlerts = new List<CAlertObj>(11);
                }

                if (m_hConfigSiteApply.Contains(p_eAlertId))
                {
                    CAlertObj alertObj = (CAlertObj)this.m_hConfigSiteApply[p_eAlertId];
                    m_aConfigSiteApplyAlerts.Add(alertObj);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Appends the caller's alerts to the pending list, so later changes to the caller's list
        /// do not alter the queue, and ignores a null list. RemoveConfigSiteApplyAlert searches for
        /// the table's object, so it removes one of these only if it compares equal to that object.
        /// </summary>
        private void AddConfigSiteApplyAlerts(List<CAlertObj> p_configSiteApplyAlerts)
        {
            try
            {
                if (p_configSiteApplyAlerts != null)
                {
                    if (m_aConfigSiteApplyAlerts == null)
                    {
                        m_aConfigSiteApplyAlerts = new List<CAlertObj>(11);
                    }
                    m_aConfigSiteApplyAlerts.AddRange(p_configSiteApplyAlerts);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Removes the first queued entry that equals the table's object for the id, so if the id
        /// was queued twice one copy stays. Does nothing before any alert has been queued, or for
        /// ids missing from the table.
        /// </summary>
        private void RemoveConfigSiteApplyAlert(GlobalConsts.eAlertIds p_eAlertId)
        {
            try
            {               
                if (m_aConfigSiteApplyAlerts != null &&
                    m_hConfigSiteApply.Contains(p_eAlertId))
                {
                    CAlertObj alertObj = (CAlertObj)this.m_hConfigSiteApply[p_eAlertId];
                    m_aConfigSiteApplyAlerts.Remove(alertObj);
                }
            }
            catch(Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Empties the sender's pending list without releasing it, so the next add reuses the same
        /// list object. For eWizardHSS this clears the list the caller passed to AddAlerts, because
        /// that reference is stored as it is. eConfigSiteLoad has no case here and clears nothing.
        /// </summary>
        private void ClearAlerts(eSenders p_eSender )
        {
            try
            {
                switch (p_eSender)
                {
                    case eSenders.eConfigSiteApply:
                        if (m_aConfigSiteApplyAlerts != null)
                        {
                            m_aConfigSiteApplyAlerts.Clear();
                        }
                        break;
                    case eSenders.eWizardHSS:
                        if (m_aWizardHSSAlerts != null)
                        {
                            m_aWizardHSSAlerts.Clear(); 
                        }
                        break;
                }                     
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
       
        /// <summary>
        /// Builds and shows the config-site confirmation dialog and returns the dialog's result.
        /// Returns true without a dialog when nothing is queued, and false when the owner is null
        /// or anything throws. On every path the finally block empties the pending list, so each
        /// batch of alerts is prompted at most once.
        /// </summary>
        private bool PromptConfigSiteApplyAlerts(object p_configSiteObj)
        {
            bool bRes = false;

            try
            {
                string generalStr             = string.Empty;
                string airNodeMsg             = string.Empty;
                string hssNodeMsg             = string.Empty;
                string mgmtNodeMsg            = string.Empty;
                string securNodeMsg           = string.Empty;
                string etherNodeMsg           = string.Empty;
                string advanNodeMsg           = string.Empty;
            
                string promptMsgBody          = string.Empty;
                string promptMsg              = string.Empty;
                // Stays a warning icon unless the first sorted alert is informational.
                GlobalConsts.eNotifyIcon icon = GlobalConsts.eNotifyIcon.eWarning;

                // Set when the header's alert is not one of ids 48, 49, 50 or 57. It lets at most
                // one later alert with one of those ids be shown, and is cleared once that alert
                // is used.
                bool                        wasGeneralAddedFlg = false;              
                CAlertObj                   alert  = null;

                // The owner must be a Windows Forms Form, because it owns the dialog and its Text
                // becomes the caption. Any other type throws a cast exception, which is logged,
                // and the method returns false.
                if (p_configSiteObj != null)
                {

                    #region 0.collect alerts to prompt
                        // An empty queue reports true, the same as the user accepting, and the
                        // finally block still runs.
                        if (m_aConfigSiteApplyAlerts == null ||
                            m_aConfigSiteApplyAlerts.Count == 0)
                        {
                            return true;
                        }

                        // Sorts in place by ascending numeric Severity value, so index 0 holds the
                        // smallest value; it becomes the header line and also decides the icon
                        // below.
                        m_aConfigSiteApplyAlerts.Sort(delegate(CAlertObj a, CAlertObj b)
                        {
                            return a.Severity.CompareTo(b.Severity);
                        });

                        alert = m_aConfigSiteApplyAlerts[0];                        
                        // The header is the general change text followed by the first alert. That
                        // alert is not repeated in any node group, because the loop starts at
                        // index 1.
                        promptMsg = CONFIG_SITE_APPLY_GENERAL + "\r\n" + alert.AlertStr;                        
                        if (alert.AlertId != GlobalConsts.eAlertIds.eConfigSiteAlert48 &&
                            alert.AlertId != GlobalConsts.eAlertIds.eConfigSiteAlert49 &&
                            alert.AlertId != GlobalConsts.eAlertIds.eConfigSiteAlert50 &&
                            alert.AlertId != GlobalConsts.eAlertIds.eConfigSiteAlert57)                        
                        {
                            wasGeneralAddedFlg = true;
                        }

                        // With a single alert the body stays empty, and the dialog shows only the
                        // header and the question.
                        if (m_aConfigSiteApplyAlerts.Count > 1)
                        {         
                            for (int i = 1; i < m_aConfigSiteApplyAlerts.Count; i++)
                            {                                
                                // Each alert after the first goes into its node's group. Node
                                // eConfigSite, used in the table by ids 48, 49, 50 and 57, has no
                                // case here, so those alerts appear only where the id switch below
                                // puts them.
                                alert = m_aConfigSiteApplyAlerts[i];

                                //$ separate the messages according to the nodes
                                switch (alert.NodeName)
                                {
                                    case GlobalConsts.eNodeNames.eAir:
                                        airNodeMsg = airNodeMsg + alert.AlertStr + "\n";
                                        break;

                                    //hss
                                    case GlobalConsts.eNodeNames.eHSS:
                                        hssNodeMsg = hssNodeMsg + alert.AlertStr + "\n";
                                        break;

                                    case GlobalConsts.eNodeNames.eManagement:
                                        mgmtNodeMsg = mgmtNodeMsg + alert.AlertStr + "\n";
                                        break;

                                    case GlobalConsts.eNodeNames.eSecurity:
                                        securNodeMsg = securNodeMsg + alert.AlertStr + "\n";                                    
                                        break;

                                    case GlobalConsts.eNodeNames.eEthernet:
                                        etherNodeMsg = etherNodeMsg + alert.AlertStr + "\n";
                                        break;

                                    case GlobalConsts.eNodeNames.eAdvanced:
                                        advanNodeMsg = advanNodeMsg + alert.AlertStr + "\n";
                                        break;
                                    default:
                                        break;                                
                                }
                                
                                // Worked case: the sorted list is [id 51 on eAir, id 48, id 49].
                                // Index 0 is not one of the four ids, so the flag is set. At index
                                // 1, id 48 is appended to the header and the flag is cleared. At
                                // index 2, id 49 finds the flag false and is left out, since it
                                // has no node group either. When index 0 is itself one of the four
                                // ids, none of them is added here.
                                switch (alert.AlertId)
                                {
                                    case GlobalConsts.eAlertIds.eConfigSiteAlert48:
                                        if (wasGeneralAddedFlg)
                                        {
                                            promptMsg = promptMsg + "\r\n" + alert.AlertStr;
                                            wasGeneralAddedFlg = false;
                                        }
                                        //otherwise, don't add it to the prompting message. 
                                        break;
                                    // Unlike id 48, these go into generalStr, which starts the
                                    // body instead of the header.
                                    case GlobalConsts.eAlertIds.eConfigSiteAlert49:
                                    case GlobalConsts.eAlertIds.eConfigSiteAlert50:
                                    case GlobalConsts.eAlertIds.eConfigSiteAlert57:                                        
                                        //would be used when prompting as is
                                        if (wasGeneralAddedFlg)
                                        {
                                            generalStr += alert.AlertStr;
                                            wasGeneralAddedFlg = false;
                                        }
                                        break;                                  

                                    default:
                                        break;

                                }

                            }

                            //group the messages
                            if (!generalStr.Equals(string.Empty))
                            {
                                // The body is built in a fixed order: general text, then air, HSS,
                                // management, security, Ethernet and advanced. Empty groups and
                                // their headings are skipped.
                                promptMsgBody = promptMsgBody + generalStr + "\n\n";
                            }
                            if (!airNodeMsg.Equals(string.Empty))
                            {
                                promptMsgBody = promptMsgBody + CONFIG_SITE_AIR_NODE + "\n" + airNodeMsg + "\n\n";
                            }
                            if (!hssNodeMsg.Equals(string.Empty))
                            {
                                promptMsgBody = promptMsgBody + CONFIG_SITE_HSS_NODE + "\n" + hssNodeMsg + "\n\n";
                            }                    
                            if (!mgmtNodeMsg.Equals(string.Empty))
                            {
                                promptMsgBody = promptMsgBody + CONFIG_SITE_MANAGEMENT_NODE + "\n" + mgmtNodeMsg + "\n\n";
                            }                           
                            if (!securNodeMsg.Equals(string.Empty))
                            {
                                promptMsgBody = promptMsgBody + CONFIG_SITE_SECURITY_NODE + "\n" + securNodeMsg + "\n\n";
                            }
                            if (!etherNodeMsg.Equals(string.Empty))
                            {
                                // The Ethernet and advanced groups get no trailing blank line.
                                // Each group line still ends in a newline, so the advanced heading
                                // starts on its own line right after the last Ethernet line.
                                promptMsgBody = promptMsgBody + CONFIG_SITE_ETHERNET_NODE + "\n" + etherNodeMsg;
                            }
                            if (!advanNodeMsg.Equals(string.Empty))
                            {
                                promptMsgBody = promptMsgBody + CONFIG_SITE_ADVANCED_NODE + "\n" + advanNodeMsg;
                            }
                        }
                    #endregion

                    #region 1.prompt the user with the msg
                        // At this point promptMsg already holds the general text and a line break,
                        // so this test passes whenever alerts were queued.
                        if (promptMsg != "")
                        {
                            promptMsg = promptMsg + "\n\n" + CONFIG_SITE_APPLY_QUESTION;
                        
                            alert = m_aConfigSiteApplyAlerts[0];         
                            // Only eInformational changes the icon; any other severity keeps the
                            // warning icon.
                            if (alert.Severity == GlobalConsts.eSeverities.eInformational)
                            {
                                icon = GlobalConsts.eNotifyIcon.eInformation;
                            }        

                            // Blocks until the modal dialog closes; the result is the AlertResult
                            // that frmMultAlert reports.
                            bRes = PromptAlertDialog(p_configSiteObj,
                                                     icon,
                                                     ((System.Windows.Forms.Form)p_configSiteObj).Text,
                                                     promptMsg,
                                                     promptMsgBody);
                        }
                    #endregion
                    }
                return bRes;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            finally
            {
                // Runs after every path above, including the early return for an empty queue and
                // the exception path.
                ClearAlerts(eSenders.eConfigSiteApply);
            }
        }

        /// <summary>
        /// Shows frmMultAlert modally over the owner form, returns its AlertResult, and disposes
        /// the dialog afterwards. The dialog stays in m_frmAlert while it is open so
        /// CloseAlertDialog can reach it. A null owner shows nothing and returns false.
        /// </summary>
        private bool PromptAlertDialog(object p_ownerObj, 
                                       GlobalConsts.eNotifyIcon p_icon,
                                       string p_caption, 
                                       string p_headerText, 
                                       string p_bodyText)
        {
            try
            {                
                bool promtRes = false;

                if (p_ownerObj != null)
                {
                    m_frmAlert = new frmMultAlert(p_icon, 
                                                  p_caption, 
                                                  p_headerText, 
                                                  p_bodyText);
                    m_frmAlert.ShowDialog((System.Windows.Forms.Form)p_ownerObj);
                    promtRes = m_frmAlert.AlertResult;
                    
                    m_frmAlert.Dispose();
                    m_frmAlert = null;
                }
                return promtRes;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Stores the caller's list itself, so the later sort and clear in PromptWizardHSSAlerts
        /// reorder and empty that same list object. A second call before prompting replaces the
        /// earlier list instead of adding to it; null is ignored and keeps the previous list.
        /// </summary>
        private void AddWizardHSSAlerts(List<CAlertObj> p_hssAlerts)
        {
            try
            {
                if (p_hssAlerts != null)
                {
                    m_aWizardHSSAlerts = p_hssAlerts;                  
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        
        /// <summary>
        /// After the ascending severity sort, the first alert and every later alert on node
        /// eHSSWizard form the header, and all other alerts form the detail body. The icon is
        /// always informational. Returns true when nothing is queued, false for a null owner or an
        /// exception, and empties the list in the finally block.
        /// </summary>
        private bool PromptWizardHSSAlerts(object p_wizardObj)
        {
            bool bRes = false;
            try
            {
                string generelMsg       = "";
                string detailedMsgBody  = "";
                GlobalConsts.eNotifyIcon icon = GlobalConsts.eNotifyIcon.eInformation;

                CAlertObj alert         = null;               

                if (p_wizardObj != null)
                {
                      if (m_aWizardHSSAlerts == null ||
                            m_aWizardHSSAlerts.Count == 0)
                        {
                            return true;
                        }

                        m_aWizardHSSAlerts.Sort(delegate(CAlertObj a, CAlertObj b)
                        {
                            return a.Severity.CompareTo(b.Severity);
                        });

                        alert = m_aWizardHSSAlerts[0];
                        generelMsg = alert.AlertStr;

                        if (m_aWizardHSSAlerts.Count > 1)
                        {
                            for (int i = 1; i < m_aWizardHSSAlerts.Count; i++)
                            {
                                alert = m_aWizardHSSAlerts[i];

                                // Example: the sorted list [a, b on eHSSWizard, c on another node]
                                // gives the header a, newline, b, followed by the question. The
                                // body is a newline, then c, then two newlines.
                                if (alert.NodeName == GlobalConsts.eNodeNames.eHSSWizard)
                                {
                                    generelMsg = generelMsg + "\n" + alert.AlertStr;
                                }
                                else
                                {
                                    detailedMsgBody = detailedMsgBody + "\n" + alert.AlertStr + "\n\n";
                                }

                            }
                        }
                      

                    #region 1.prompt the user with the msg
                        if (generelMsg != string.Empty)
                        {
                            generelMsg = generelMsg + "\n\n" + WIZARD_HSS_QUESTION;                                               
                           
                            // As in the config-site prompt, the owner must be a Form for the
                            // caption cast.
                            bRes = PromptAlertDialog(p_wizardObj,
                                                     icon,
                                                     ((System.Windows.Forms.Form)p_wizardObj).Text,
                                                     generelMsg,
                                                     detailedMsgBody);
                        }
                    #endregion
                    }
                return bRes;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            finally
            {
                ClearAlerts(eSenders.eWizardHSS);
            }
        }
 
        /// <summary>
        /// Disposes the dialog, if any, and forgets it. PromptAlertDialog sets m_frmAlert back to
        /// null after each dialog, so this finds a dialog only while one is open.
        /// </summary>
        private void CloseAlertDialog()
        {
            try
            {
                if (m_frmAlert != null)
                {
                    m_frmAlert.Dispose();
                    m_frmAlert = null;
                }            
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion

        #region public methods
        /// <summary>
        /// Builds the instance and its lookup table now, instead of on the first alert call.
        /// </summary>
        public static void CreateAlertsManager()
        {
            try
            {
                GetInstance();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Queues one alert by id. Only eConfigSiteApply acts; wizard alerts come in only through
        /// AddAlerts as a list.
        /// </summary>
        public static void AddAlert(eSenders                  p_eSender,
                                    GlobalConsts.eAlertIds    p_eAlertId)
        {
            try
            {
                switch (p_eSender)
                {
                    case eSenders.eConfigSiteApply:
                        GetInstance().AddConfigSiteApplyAlert(p_eAlertId);                        
                        break;
                    case eSenders.eConfigSiteLoad:
                        //not interested in adding these alerts. 
                        break;
                    case eSenders.eWizardHSS:
                        break;
                    default:
                        break;
                }                             
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// For eConfigSiteApply the elements are appended to the pending list; for eWizardHSS the
        /// list replaces the pending one. Other senders are ignored.
        /// </summary>
        public static void AddAlerts(eSenders p_eSender, List<CAlertObj> p_alerts)
        {
            try
            {
                switch (p_eSender)
                {
                    case eSenders.eWizardHSS:
                        GetInstance().AddWizardHSSAlerts(p_alerts);
                        break;
                    case eSenders.eConfigSiteApply:
                        GetInstance().AddConfigSiteApplyAlerts(p_alerts);                        
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Only the config-site queue supports removal by id.
        /// </summary>
        public static void RemoveAlert(eSenders                  p_eSender,
                                       GlobalConsts.eAlertIds    p_eAlertId)
        {
            try
            {
                switch (p_eSender)
                {
                    case eSenders.eConfigSiteApply:
                        GetInstance().RemoveConfigSiteApplyAlert(p_eAlertId);
                        break;

                    default:
                        break;
                }    
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Shows and clears the sender's queued alerts. Returns the user's choice, true when
        /// nothing was queued, and false for other senders or on error.
        /// </summary>
        public static bool PromptAlerts(eSenders p_eSender, object p_senderObj)
        {
            try
            {
                bool          bRes = false;
                switch (p_eSender)
                {
                    case eSenders.eConfigSiteApply:
                        bRes = GetInstance().PromptConfigSiteApplyAlerts(p_senderObj);
                        break;
                    case eSenders.eWizardHSS:
                        bRes = GetInstance().PromptWizardHSSAlerts(p_senderObj);
                        break;
                    default:
                        break;
                }

                return bRes;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Both senders share the one dialog field, so either value closes whichever dialog is
        /// open; eConfigSiteLoad does nothing.
        /// </summary>
        public static void CloseAlert(eSenders p_eSender)
        {
            try
            {
                switch (p_eSender)
                {
                    case eSenders.eConfigSiteApply:
                        GetInstance().CloseAlertDialog();
                        break;
                    case eSenders.eWizardHSS:
                        GetInstance().CloseAlertDialog();
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }
        #endregion

        #region IDisposable Members
        /// <summary>
        /// Disposes the current instance without creating one. Dispose clears m_instance, so the
        /// next static call builds a new manager with a fresh table.
        /// </summary>
        public static void Kill()
        {
            if (m_instance != null)
            {
                m_instance.Dispose();
            }
        }

        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Releases the lookup table entries, the config-site queue and any open dialog, then
        /// clears m_instance. The disposed flag makes later calls do nothing; the HSS wizard list
        /// is left as it is.
        /// </summary>
        public void Dispose(bool disposing)
        {
            try
            {
                if (!this.m_disposed)
                {
                    if (disposing)
                    { 
                        //release all components
                        if (m_hConfigSiteApply != null)
                        {
                            m_hConfigSiteApply.Clear();
                        }

                        if (m_aConfigSiteApplyAlerts != null)
                        {
                            m_aConfigSiteApplyAlerts.Clear();
                        }
                        
                        if (m_frmAlert != null)
                        {
                            m_frmAlert.Dispose();
                            m_frmAlert = null;
                        }
                        
                        // Clearing the static reference stops GetInstance from returning this
                        // disposed object.
                        m_instance = null;
                    }
                    m_disposed = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion
    }
}
