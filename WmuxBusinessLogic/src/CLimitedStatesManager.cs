/*
 * Decides whether the application runs in a limited state because the local or remote product
 * reports a future agent version or an unrecognized product, and builds the user or log text for
 * that state. The constructor stores the two CProductID wrappers and fills a table of messages
 * keyed by action and condition. CheckSiteLimitedState and CheckLimitedState read the wrapper
 * flags, GetLimitedStateMessage looks messages up in the table and joins them, and
 * ValidateLabelMessage trims a message to its first line. Dispose empties the table and drops the
 * wrappers, so calls made afterward fall into the logging path. The constructor and each public
 * method log exceptions through ErrorLogger and return a fallback value instead of throwing.
 */
using System;
using WmuxDALIntefaces;
using System.Collections;
using WmuxCommonCS;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;

namespace WmuxBusinessLogic
{
    public class CLimitedStatesManager : IDisposable 
    {
        #region Members

        /// <summary>
        /// Guards Dispose so the table is cleared and the wrappers dropped only once.
        /// </summary>
        private bool m_disposed;
        private CProductID m_localProductIDWrapper;
        private CProductID m_remoteProductIDWrapper;
        /// <summary>
        /// Maps keys made of the action name, an underscore and the condition name, for example
        /// "eOpenApplication_eFutureAgentVersionLocal", to message text. InitStateMessages fills it
        /// once.
        /// </summary>
        private Hashtable m_stateMessagesValues;

        private const string KEY_DELIMETER = "_";
        private const int LABEL_ROW_LENGTH_CONFIG = 40;
        /// <summary>
        /// Also the value of eApplicationStates.eNone and the IndexOf result that
        /// ValidateLabelMessage tests for.
        /// </summary>
        private const int NOT_FOUND = -1;

        /// <summary>
        /// Suffix appended after an open-application message: a blank line, then the upgrade text.
        /// </summary>
        private readonly string OPEN_APP_ADD = Environment.NewLine + Environment.NewLine + GlobalResource.CLimitedStatesManagerMsg_UpgradeMnager;
        /// <summary>
        /// Suffix appended after an open-config message: a blank line, the disabled-features text,
        /// a line break and the upgrade recommendation.
        /// </summary>
        private readonly string OPEN_CONFIG_ADD = Environment.NewLine + Environment.NewLine + GlobalResource.CLimitedStatesManagerMsg_DisabledFeatures + Environment.NewLine + GlobalResource.genMsg_UPGRADE_MNG_RECOMMENDED;

        /// <summary>
        /// The open-app, open-config and write-log variants below read the same resource strings,
        /// so these three actions give identical text for an unrecognized product.
        /// </summary>
        private readonly string UNRECOGNIZED_PRODUCT_LOCAL_OPEN_APP = GlobalResource.CLimitedStatesManagerMsg_UnrecognizedProductLocal;
        private readonly string UNRECOGNIZED_PRODUCT_REMOTE_OPEN_APP = GlobalResource.CLimitedStatesManagerMsg_UnrecognizedProductRemote;
        private readonly string UNRECOGNIZED_PRODUCT_BOTH_OPEN_APP = GlobalResource.CLimitedStatesManagerMsg_UnrecognizedProductBoth;
        private readonly string UNRECOGNIZED_PRODUCT_LOCAL_OPEN_CONFIG = GlobalResource.CLimitedStatesManagerMsg_UnrecognizedProductLocal;
        private readonly string UNRECOGNIZED_PRODUCT_REMOTE_OPEN_CONFIG = GlobalResource.CLimitedStatesManagerMsg_UnrecognizedProductRemote;
        private readonly string UNRECOGNIZED_PRODUCT_BOTH_OPEN_CONFIG = GlobalResource.CLimitedStatesManagerMsg_UnrecognizedProductBoth;
        private readonly string UNRECOGNIZED_PRODUCT_LOCAL_WRITE_LOG = GlobalResource.CLimitedStatesManagerMsg_UnrecognizedProductLocal;
        private readonly string UNRECOGNIZED_PRODUCT_REMOTE_WRITE_LOG = GlobalResource.CLimitedStatesManagerMsg_UnrecognizedProductRemote;
        private readonly string UNRECOGNIZED_PRODUCT_DISPLAY_LABEL = GlobalResource.genMsg_UnrecognizedProduct;

        /// <summary>
        /// For a future agent version, open-app and open-config share the release texts, while
        /// write-log uses separate version texts and has no both-sites text.
        /// </summary>
        private readonly string FUTURE_AGENT_VERSION_LOCAL_OPEN_APP = GlobalResource.CLimitedStatesManagerMsg_NewReleaseLocal;
        private readonly string FUTURE_AGENT_VERSION_REMOTE_OPEN_APP = GlobalResource.CLimitedStatesManagerMsg_NewReleaseRemote;
        private readonly string FUTURE_AGENT_VERSION_BOTH_OPEN_APP = GlobalResource.CLimitedStatesManagerMsg_NewReleaseBoth;
        private readonly string FUTURE_AGENT_VERSION_LOCAL_OPEN_CONFIG = GlobalResource.CLimitedStatesManagerMsg_NewReleaseLocal;
        private readonly string FUTURE_AGENT_VERSION_REMOTE_OPEN_CONFIG = GlobalResource.CLimitedStatesManagerMsg_NewReleaseRemote;
        private readonly string FUTURE_AGENT_VERSION_BOTH_OPEN_CONFIG = GlobalResource.CLimitedStatesManagerMsg_NewReleaseBoth;
        private readonly string FUTURE_AGENT_VERSION_LOCAL_WRITE_LOG = GlobalResource.CLimitedStatesManagerMsg_NewVersionLocal;
        private readonly string FUTURE_AGENT_VERSION_REMOTE_WRITE_LOG = GlobalResource.CLimitedStatesManagerMsg_NewVersionRemote;
        private readonly string FUTURE_AGENT_VERSION_DISPLAY_LABEL = GlobalResource.genMsg_NewVersion;

        #endregion Members

        #region Constructor/Destructor

        /// <summary>
        /// The wrappers are kept by reference, so each check reads their flags as they are at the
        /// time of the call, not at construction.
        /// </summary>
        public CLimitedStatesManager(CProductID p_localProductIDWrapper, CProductID p_remoteProductIDWrapper)
        {
            try
            {
                m_localProductIDWrapper = p_localProductIDWrapper;
                m_remoteProductIDWrapper = p_remoteProductIDWrapper;

                InitStateMessages();
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        /// <summary>
        /// Hashtable.Add throws on a repeated key, and the catch would log it and leave the table
        /// partly filled; every key here is distinct. Open-app, open-config and display-label get
        /// six entries each, while write-log gets four with no both-sites key, 22 in all.
        /// </summary>
        private void InitStateMessages()
        {
            string funcKey = null;

            try
            {
                m_stateMessagesValues = new Hashtable();

                //case of open application and :
                funcKey = eActions.eOpenApplication + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionLocal;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_LOCAL_OPEN_APP);
                funcKey = eActions.eOpenApplication + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionRemote;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_REMOTE_OPEN_APP);
                funcKey = eActions.eOpenApplication + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionBothSites;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_BOTH_OPEN_APP);
                funcKey = eActions.eOpenApplication + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductLocal;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_LOCAL_OPEN_APP);
                funcKey = eActions.eOpenApplication + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductRemote;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_REMOTE_OPEN_APP);
                funcKey = eActions.eOpenApplication + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductBothSites;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_BOTH_OPEN_APP);

                //case of open config and :
                funcKey = eActions.eOpenConfigSite + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionLocal;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_LOCAL_OPEN_CONFIG);
                funcKey = eActions.eOpenConfigSite + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionRemote;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_REMOTE_OPEN_CONFIG);
                funcKey = eActions.eOpenConfigSite + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionBothSites;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_BOTH_OPEN_CONFIG);
                funcKey = eActions.eOpenConfigSite + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductLocal;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_LOCAL_OPEN_CONFIG);
                funcKey = eActions.eOpenConfigSite + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductRemote;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_REMOTE_OPEN_CONFIG);
                funcKey = eActions.eOpenConfigSite + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductBothSites;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_BOTH_OPEN_CONFIG);

                //case of write to error log and :
                funcKey = eActions.eWriteErrorLog + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionLocal;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_LOCAL_WRITE_LOG);
                funcKey = eActions.eWriteErrorLog + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionRemote;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_REMOTE_WRITE_LOG);
                funcKey = eActions.eWriteErrorLog + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductLocal;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_LOCAL_WRITE_LOG);
                funcKey = eActions.eWriteErrorLog + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductRemote;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_REMOTE_WRITE_LOG);

                //case of display label message and :
                funcKey = eActions.eDisplayLabel + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionLocal;
                // The display-label entries reuse one short text per condition family, whichever
                // site is affected.
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_DISPLAY_LABEL);
                funcKey = eActions.eDisplayLabel + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionRemote;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_DISPLAY_LABEL);
                funcKey = eActions.eDisplayLabel + KEY_DELIMETER + eLimitedFeatures.eFutureAgentVersionBothSites;
                m_stateMessagesValues.Add(funcKey, FUTURE_AGENT_VERSION_DISPLAY_LABEL);
                funcKey = eActions.eDisplayLabel + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductLocal;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_DISPLAY_LABEL);
                funcKey = eActions.eDisplayLabel + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductRemote;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_DISPLAY_LABEL);
                funcKey = eActions.eDisplayLabel + KEY_DELIMETER + eLimitedFeatures.eUnrecognizedProductBothSites;
                m_stateMessagesValues.Add(funcKey, UNRECOGNIZED_PRODUCT_DISPLAY_LABEL);
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        #endregion Constructor/Destructor

        #region Public methods    
        /// <summary>
        /// Returns eLimited when either wrapper flags a future agent version or an unrecognized
        /// product, otherwise eNormal. It ignores the common-version fields that CheckLimitedState
        /// also weighs.
        /// </summary>
        public eApplicationStates CheckSiteLimitedState()
        {
            try
            {
                if (m_localProductIDWrapper.FutureAgentVersion || m_remoteProductIDWrapper.FutureAgentVersion
                    || m_localProductIDWrapper.UnrecognizedProduct || m_remoteProductIDWrapper.UnrecognizedProduct)
                {
                    return eApplicationStates.eLimited;
                }
                else
                {
                    return eApplicationStates.eNormal;
                }
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }

            // Reached only after an exception has been logged, for example when the wrappers are
            // null after Dispose.
            return 0;
        }

        /// <summary>
        /// Starts from the per-site check. A limited site becomes eNormal only when the local
        /// wrapper reports a positive CommonAgentVersion and CommonFutureAgentVersion is false.
        /// Example: local FutureAgentVersion true, CommonAgentVersion 3 and
        /// CommonFutureAgentVersion false give eNormal, while the same flags with
        /// CommonAgentVersion 0 give eLimited.
        /// </summary>
        public eApplicationStates CheckLimitedState()
        {
            try
            {
                if (CheckSiteLimitedState() == eApplicationStates.eLimited)
                {
                    if (m_localProductIDWrapper.CommonAgentVersion > 0)
                    {
                        if (m_localProductIDWrapper.CommonFutureAgentVersion == true)
                        {
                            return eApplicationStates.eLimited;
                        }
                        else
                        {
                            return eApplicationStates.eNormal;
                        }
                    }
                    else
                    {
                        // A CommonAgentVersion of zero or less keeps the limited state.
                        return eApplicationStates.eLimited;
                    }
                }
                else
                {
                    return eApplicationStates.eNormal;
                }
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
                // eNone is -1 through NOT_FOUND.
                return eApplicationStates.eNone;
            }
        }

        /// <summary>
        /// Combines two independent conditions: localState carries the future-agent-version
        /// condition and remoteState the unrecognized-product condition, each naming local, remote
        /// or both sites. A condition is dropped when it concerns only the site other than
        /// p_neededSite. Otherwise it is looked up in the table, and the two results are joined in
        /// a layout chosen by p_action. Returns "" when no condition applies, and null after a
        /// logged exception.
        /// </summary>
        public string GetLimitedStateMessage(eActions p_action, GlobalConsts.eSites p_neededSite)
        {
            eLimitedFeatures localState = eLimitedFeatures.eNone;
            eLimitedFeatures remoteState = eLimitedFeatures.eNone;
            string retMsg = "";
            string returnMsg = "";
            string localMsg = "";
            string remoteMsg = "";

            try
            {
                // Both flags set takes priority, so a both-sites value is never replaced by a
                // single-site one.
                if (m_localProductIDWrapper.FutureAgentVersion && m_remoteProductIDWrapper.FutureAgentVersion)
                {
                    localState = eLimitedFeatures.eFutureAgentVersionBothSites;
                }
                else if (m_localProductIDWrapper.FutureAgentVersion)
                {
                    localState = eLimitedFeatures.eFutureAgentVersionLocal;
                }
                else if (m_remoteProductIDWrapper.FutureAgentVersion)
                {
                    localState = eLimitedFeatures.eFutureAgentVersionRemote;
                }
                else
                {
                    localState = eLimitedFeatures.eNone;
                }

                if (m_localProductIDWrapper.UnrecognizedProduct && m_remoteProductIDWrapper.UnrecognizedProduct)
                {
                    remoteState = eLimitedFeatures.eUnrecognizedProductBothSites;
                }
                else if (m_localProductIDWrapper.UnrecognizedProduct)
                {
                    remoteState = eLimitedFeatures.eUnrecognizedProductLocal;
                }
                else if (m_remoteProductIDWrapper.UnrecognizedProduct)
                {
                    remoteState = eLimitedFeatures.eUnrecognizedProductRemote;
                }
                else
                {
                    remoteState = eLimitedFeatures.eNone;
                }

                // Example: p_neededSite eLocal with a future version only on the remote wrapper
                // gives eFutureAgentVersionRemote, so localMsg stays empty and the remote issue is
                // not mentioned.
                if(localState != eLimitedFeatures.eNone)
                {
                    if (p_neededSite == GlobalConsts.eSites.eLocal && localState == eLimitedFeatures.eFutureAgentVersionRemote)
                    {
                        localMsg = "";
                    }
                    else if (p_neededSite == GlobalConsts.eSites.eRemote && localState == eLimitedFeatures.eFutureAgentVersionLocal)
                    {
                        localMsg = "";
                    }
                    else
                    {   
                        // The table has no write-log text for both sites, so a both-sites
                        // condition is narrowed to the requested site. For any other site value
                        // the lookup misses.
                        if (p_action == eActions.eWriteErrorLog && localState == eLimitedFeatures.eFutureAgentVersionBothSites)
                        {
                            if (p_neededSite == GlobalConsts.eSites.eLocal)
                            {
                                localState = eLimitedFeatures.eFutureAgentVersionLocal;
                            }
                            else if (p_neededSite == GlobalConsts.eSites.eRemote)
                            {
                                localState = eLimitedFeatures.eFutureAgentVersionRemote;
                            }
                        }

                        // A missing key makes the Hashtable indexer return null, which
                        // Convert.ToString turns into an empty string, so the message is left out.
                        localMsg = Convert.ToString(m_stateMessagesValues[p_action + KEY_DELIMETER + localState]);
                    }
                }

                // Mirrors the block above for the unrecognized-product condition.
                if(remoteState != eLimitedFeatures.eNone)
                {
                    if (p_neededSite == GlobalConsts.eSites.eLocal && remoteState == eLimitedFeatures.eUnrecognizedProductRemote)
                    {
                        remoteMsg = "";
                    }
                    else if (p_neededSite == GlobalConsts.eSites.eRemote && remoteState == eLimitedFeatures.eUnrecognizedProductLocal)
                    {
                        remoteMsg = "";
                    }
                    else
                    {
                        if (p_action == eActions.eWriteErrorLog && remoteState == eLimitedFeatures.eUnrecognizedProductBothSites)
                        {
                            if (p_neededSite == GlobalConsts.eSites.eLocal)
                            {
                                remoteState = eLimitedFeatures.eUnrecognizedProductLocal;
                            }
                            else if (p_neededSite == GlobalConsts.eSites.eRemote)
                            {
                                remoteState = eLimitedFeatures.eUnrecognizedProductRemote;
                            }
                        }

                        remoteMsg = Convert.ToString(m_stateMessagesValues[p_action + KEY_DELIMETER + remoteState]);
                    }
                }

                // Only open-application and open-config get a trailing suffix; write-log and
                // display-label text ends with the message itself.
                switch(p_action)
                {
                    case eActions.eOpenApplication:
                        {
                            retMsg = OPEN_APP_ADD;
                            break;
                        }
                    case eActions.eOpenConfigSite:
                        {
                            retMsg = OPEN_CONFIG_ADD;
                            break;
                        }
                }

                // Example: both conditions present with eOpenApplication give "- " plus localMsg,
                // a line break, "- " plus remoteMsg, then the blank line and upgrade text. A
                // future version on both sites with no unrecognized product fills only localMsg,
                // so only the later branch runs.
                if (localMsg != "" && remoteMsg != "")
                {
                    switch (p_action)
                    {
                        case eActions.eWriteErrorLog:
                            {
                                // The log form keeps both texts on one line separated by a
                                // semicolon.
                                returnMsg = (localMsg + ";" + remoteMsg);
                                break;
                            }
                        case eActions.eOpenApplication:
                        case eActions.eOpenConfigSite:
                            {
                                returnMsg = ("- " + localMsg + Environment.NewLine + "- " + remoteMsg + retMsg);
                                break;
                            }
                        case eActions.eDisplayLabel:
                            {
                                returnMsg = (localMsg + Environment.NewLine + remoteMsg);
                                break;
                            }
                    }
                }
                else if (localMsg != "")
                {
                    returnMsg = (localMsg + retMsg);                    
                }
                else if (remoteMsg != "")
                {
                    returnMsg = (remoteMsg + retMsg);
                }

                return returnMsg;                
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }

            return null;
        }

        /// <summary>
        /// Cuts a multi-line message to its first line followed by "...", so "Text A" plus a line
        /// break plus "Text B" becomes "Text A...". A single-line message comes back unchanged. A
        /// null message raises an exception inside, which is logged, and null is returned.
        /// </summary>
        public string ValidateLabelMessage(string p_msg)
        {
            try
            {
                if (p_msg.IndexOf(Environment.NewLine) != NOT_FOUND)
                {
                    // Substring(0) is the whole string, so Replace swaps the entire message for
                    // its first line plus the ellipsis.
                    p_msg = p_msg.Replace(p_msg.Substring(0), (p_msg.Substring(0, p_msg.IndexOf(Environment.NewLine)) + "..."));
                }
                return p_msg;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }

            return null;
        }
        #endregion Public methods

        #region IDisposable Members
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The table is cleared only on an explicit Dispose, while the wrapper references are
        /// dropped on both paths. After this the check methods find null wrappers and return their
        /// fallback values.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            try
            {
                if (m_disposed == false)
                {
                    if (disposing)
                    {
                        if (m_stateMessagesValues != null)
                        {
                            m_stateMessagesValues.Clear();
                            m_stateMessagesValues = null;
                        }
                    }

                    m_localProductIDWrapper = null;
                    m_remoteProductIDWrapper = null;
                    m_disposed = true;
                }
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        /// <summary>
        /// There is no try block here because Dispose(bool) already catches and logs.
        /// </summary>
        ~CLimitedStatesManager()
        {
            Dispose(false);
        }
        #endregion IDisposable Members
        #region Enums

        /// <summary>
        /// Table keys use these member names, so renaming a member changes the keys built in
        /// InitStateMessages and GetLimitedStateMessage alike.
        /// </summary>
        public enum eActions
        {
            eNone = 0,
            eOpenApplication = 1,
            eWriteErrorLog = 2,
            eOpenConfigSite = 3,
            eDisplayLabel = 4
        }

        /// <summary>
        /// eNone equals NOT_FOUND (-1) and is returned only by CheckLimitedState after an
        /// exception. eNormalApplicationState has the same value as eNormal.
        /// </summary>
        public enum eApplicationStates
        {
            eNone = NOT_FOUND,
            eLimited = 1,
            eNormal = 2,
            // 025's name.
            eNormalApplicationState = eNormal
        }

        /// <summary>
        /// Values 11 to 13 are the future-agent-version conditions and 14 to 16 the
        /// unrecognized-product conditions, each for local, remote and both sites.
        /// </summary>
        public enum eLimitedFeatures
        {
            eNone = 0,
            eFutureAgentVersionLocal = 11,
            eFutureAgentVersionRemote = 12,
            eFutureAgentVersionBothSites = 13,
            eUnrecognizedProductLocal = 14,
            eUnrecognizedProductRemote = 15,
            eUnrecognizedProductBothSites = 16        
        }
        #endregion Enums

    }
}
