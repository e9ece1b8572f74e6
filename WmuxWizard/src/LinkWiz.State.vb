#Region " Imports "
Imports System.ComponentModel
Imports System.Threading
Imports Wmux.Wizard.WhatToConfigureEditors

Imports WmuxDALIntefaces.wmuxPOSDAL
Imports WmuxDALIntefaces.wmuxAuditDAL

Imports WmuxMVCInterfaces.WmuxPOSMVC
Imports WmuxMVCInterfaces.wmuxFieldChangeMVC
Imports WmuxMVCInterfaces.wmuxSharedNodeMVC
Imports WmuxMVCInterfaces.wmuxNodeMVC
Imports WmuxMVCInterfaces.wmuxCommonMVC
Imports WmuxMVCInterfaces.wmuxPM_StatisticsMVC
Imports WmuxMVCInterfaces.wmuxPM_ThresholdPMMVC
Imports WmuxMVCInterfaces.wmuxLinkLoggerMVC
Imports WmuxMVCInterfaces.wmuxAlarmLoggerMVC

Imports WmuxBusinessLogic.wmuxNodeBL
Imports WmuxBusinessLogic.wmuxSharedNodeBL
Imports WmuxBusinessLogic.wmuxFreeFormAttributeBL
Imports WmuxBusinessLogic.wmuxNodeBLWizards
Imports WmuxBusinessLogic.wmuxPM_StatisticsBL
Imports WmuxBusinessLogic.wmuxCommonBL
Imports WmuxBusinessLogic.wmuxFieldChangeBL
Imports WmuxBusinessLogic.WmuxCBWBL
Imports WmuxBusinessLogic.WmuxThresholdBL
Imports WmuxBusinessLogic.wmuxPOSBL
Imports WmuxBusinessLogic.wmuxLinkLoggerBL
Imports WmuxBusinessLogic.wmuxAntennaBL
Imports WmuxBusinessLogic.wmuxRingProtectionBL

Imports WmuxDALCommon.wmuxFreeFormAttributeDAL
Imports WmuxDALCommon.wmuxPOSDAL
Imports WmuxDALCommon.wmuxNodeDAL
Imports WmuxDALCommon.wmuxSharedNodeDAL
Imports WmuxDALCommon.WmuxCommonDALGeneric
Imports WmuxDALCommon.wmuxCommonDAL
Imports WmuxDALCommon.wmuxFieldChangeDAL
Imports WmuxDALCommon.WmuxCBWDAL
Imports WmuxDALCommon.WmuxThresholdDAL
Imports WmuxDALCommon.wmuxPM_StatisticsDAL
Imports WmuxDALCommon.wmuxLinkLoggerDAL
Imports WmuxDALCommon.wmuxAlarmLoggerDAL
Imports WmuxDALCommon.wmuxRingProtectionDAL

Imports System.Math

Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports BraveRo.WinForm

Imports WmuxSnmpMng
Imports WmuxSnmpMng.AutomationProduct
Imports WmuxSnmpMng.AutomationProduct.WizNodeChecker
Imports WmuxSnmpMng.AutomationProduct.WizStateMachine
Imports WmuxSnmpMng.AutomationProduct.WizFrequencySearch
Imports WmuxSnmpMng.CustomizedChannels

Imports WmuxBusinessLogic.WhatToConfigureEditors

#End Region

Partial Public Class LinkWiz
    Inherits Form

#Region " Controls "
#End Region

#Region " Methods "
    ' ## START GLOBAL METHODS ##

#Region "ctor"
    ' ## METHOD ## ##################################################################################
    '    <summary>
    '    Purpose : this ctor is a private because we use a singleton for the singleton feature
    '    </summary>
    '    <remarks>Don't call</remarks>
    '    <creation>13/02/2006</creation>
    ' ###################################################################################################
    Private Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Reseting labels values..... in Run-time 
        BraveRo.UIMethods.ApplyCultureToForm(Me)
        ' The rate text is built as prefix + rate + postfix. With a rate of 12000 the label reads
        ' "<EvaluatingRate> (12000 <Kbps>)". The prefix ends in " (" and the postfix supplies the
        ' closing ")", so the two must always be used together.
        RATE_EVALUATION_PREFIX_STR = GlobalResource.LinkWzdMsg_EvaluatingRate + " ("
        RATE_EVALUATION_POSTFIX_STR = " " + GlobalResource.ctlEthService1000Txt_rbtKbps + ")"

        ' Add any initialization after the InitializeComponent() call.

        TTC_STATE_TRANSPARENT = GlobalResource.LinkWzdMsg_Transparent
        ' These TTC texts are ReadOnly fields with no initializer, so they can only be assigned in
        ' a constructor. Any other constructor added later must set them too, or they stay
        ' Nothing.
        TTC_STATE_INTERNAL = GlobalResource.frmLoggerMsg_Internal
        TTC_STATE_LOOP_TIMED = GlobalResource.LinkWzdMsg_LoopTimed
        TTC_STATE_RECOVERED = GlobalResource.LinkWzdMsg_Recovered

        '' Wizard Control
        WizardControl.BackText = "&" & GlobalResource.wizardTxtBack
        ' The leading "&" makes the next character the button's access key, so "&Next" responds to
        ' Alt+N. FinishCloseText below has no "&" and therefore gets no access key.
        WizardControl.NextText = "&" & GlobalResource.wizardTxtNext
        WizardControl.CancelText = "&" & GlobalResource.genTxt_btnCancel
        WizardControl.DoneText = "&" & GlobalResource.wizardTxtDone
        WizardControl.FinishText = "&" & GlobalResource.wizardTxtFinish
        WizardControl.FinishCloseText = GlobalResource.wizardTxtCloseWizard
        ' String.Format gets a single argument here. The resource text may only use the {0}
        ' placeholder; a {1} or higher throws a FormatException when the form is constructed.
        WizardControl.WelcomeHeadingText = String.Format(GlobalResource.wizardTxtWelcome, "<data>")
        WizardControl.FinishHeadingText = String.Format(GlobalResource.wizardTxtCompleteing, "<data>")
        WizardControl.FinishSuccessText = String.Format(GlobalResource.wizardTxtCompleteingSuccess, "<data>")

        ' CheckForIllegalCrossThreadCalls is a shared property, so this turns off the cross-thread
        ' check for every control in the application, not only this form. After this, a worker
        ' thread can update a control without an InvalidOperationException being raised.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
    End Sub
#End Region
    ' ## END GLOBAL METHODS ##

#End Region


#Region " Variables - Threshold "

    ''' <summary>
    ''' Aditional Iterections for threshold deactivation busy.
    ''' </summary>
    Private tmrEvaluateCounter As Integer = 0

    ''' <summary>
    ''' Mutex for PM evaluations
    ''' </summary>
    Private m_bEvaluate As Boolean = False

#End Region

#Region "Unusual Behaviour"

    '<summary>
    ' Indicate whether the Wizard is loaded or not because Wizard launches additional ETH/FR services.
    'When it happens Node services are updated independent of user interactions with the Object Selector or Service Manager
    'We must prevent our NodeOptional grids to be updated in order to avoid modifying the SOM, 
    'and mainly while we change service params mapping
    'originated from ObjectSelector onto ServiceMgr onto ObjectSelector onto Host Project onto GridHostReferenceData onto Wizard
    '</summary>
    Public Loaded As Boolean = False

#End Region

#Region "Step 2 Step Linkage"

    Private m_Operation As eOperation = eOperation.eLinkBackup

    ''' <summary>
    ''' The exception we got after a poll by a WMUX DB task.Exception object
    ''' </summary>
    ''' <remarks>To avoid duplicates using events.</remarks>
    Private m_lastPollFromNodeDBError As Exception  ' the DB node exception type is declared in no part

#End Region

#Region "ACS ReSync & Load Config"

    Private m_bAfterDownService As Boolean = False

    Private m_ManagerName As String = ""

    Private m_ACSReSynchOn As Boolean = False

    Private m_reSynchOccurred As Boolean = False


#End Region

#Region "ReRate,Counters"

    ''' <summary>Members variables to store the read config  number of the counters </summary>
    Private m_ratePageOnWait As Boolean = False

    Private m_installCounter As Long = 0

    Private m_configCounter As Long = 0

    Private m_activeCounter As Long = 0
    ''' <summary>
    ''' Progress bars used in multiple phases (> 6 steps) in order to follow the process.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_progressBarUnit As Integer = 1

#End Region

#Region " Members Variables "

    ''' <summary>
    ''' True if the channels values were changed manually
    ''' </summary>
    Private m_channelsManuallyChanged As Boolean = False

    ''' <summary>
    ''' Stores the ReSync value before entering the ReSync evaluation page.
    ''' </summary>
    Private m_oldReSynchOn As Boolean = False

    ''' <summary>
    ''' Gets or sets the initial channel that must be selected after a wizard refresh.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_initChannel As String = String.Empty
#End Region

#Region " Rate Loading "
    ''' <summary>
    ''' Four default rate entries, kept in the order listed.
    ''' </summary>
    Private m_defaultRateValues() As Object = {RATE_VALUE_12Mbps, RATE_VALUE_18Mbps, RATE_VALUE_36Mbps, RATE_VALUE_48Mbps}
#End Region

#Region "Changes Detected For Read Only Mode"
    ''' <summary>
    ''' Indicates that some changes were detected in a read only mode.
    ''' </summary>
    ''' <remarks>The "Save" button and the Configuration question pages must be ignored for this mode</remarks>
    Private m_readOnlyMode As Boolean = False
#End Region

#Region " Global Access Operations "
    ''' <summary>
    ''' The ENCRYPTED selected mac address read from the POS DB
    ''' </summary>
    Private m_encMACAddress As String = ""

    Private m_linkPasswordMustbeModified As Boolean = False

    ''' <summary>
    ''' Indicates whether the global access password dialog is opened or not.
    ''' </summary>
    ''' <remarks>To avoid duplicates or useless dialogboxes.</remarks>
    Private m_linkPasswordDialogIsOpened As Boolean = False
#End Region

    Private m_ignoreTTCEvent As Boolean = False

    Private m_TTCItemManuallyChecked As Boolean = False


#Region "k1054 Services Default Indexes"

    ''' <summary>
    ''' Seven indices, 2 through 8 inclusive; 0 and 1 are not part of the list.
    ''' </summary>
    Private POSSIBLE_SERVICES_NEW_INDICES() As Integer = {2, 3, 4, 5, 6, 7, 8}

#End Region

    Private m_hideSummaryDetails As Boolean = False

    Private m_jumpToSummaryPage As Boolean = False

    Private m_CBWSetSuccessfully As Boolean = False

    Private m_ARAInventoryWasBuilt As Boolean = False

    Private m_messageUp As Boolean = False

    Private m_wereServicesUpdated As Boolean = False


    Private m_frequencySearchCounter As Integer = 0

    Private m_isAccessProduct As Boolean = False


    Private m_isCBWLoaded As Boolean = False

    Private m_isChannelsLoaded As Boolean = False

    Private m_incompatibleIstallCBWmessage As String = String.Empty


#Region "Constants"
    ''' <summary>
    ''' ReadOnly field initializers run before the constructor body. These texts are therefore read
    ''' from GlobalResource once per instance, before ApplyCultureToForm runs, and do not change for
    ''' the life of the form.
    ''' </summary>
    Private ReadOnly TMCC_STATE_AUTOMATIC As String = GlobalResource.LinkWzdMsg_Automatic
    Private ReadOnly TMCC_STATE_TRUNK_ONE As String = GlobalResource.frmPerformanceMonitorMsg_1Trunk
    Private ReadOnly TMCC_STATE_TRUNK_TWO As String = GlobalResource.frmPerformanceMonitorMsg_2Trunk
    Private ReadOnly TMCC_STATE_TRUNK_THREE As String = GlobalResource.frmPerformanceMonitorMsg_3Trunk
    Private ReadOnly TMCC_STATE_TRUNK_FOUR As String = GlobalResource.frmPerformanceMonitorMsg_4Trunk
    Private ReadOnly TMCC_STATE_MULTI_CLOCK As String = GlobalResource.LinkWzdMsg_IndependentClocksSupported
    Private ReadOnly TMCC_STATE_NOT_AVAILABLE As String = GlobalResource.LinkWzdMsg_NotAvailable

    ''' <summary>
    ''' The four leading spaces are part of the text and carry into TDM_QUALITY_EVAL. That gives "
    ''' &lt;title&gt; ( &lt;Evaluation&gt;)", with a space after "(" and none before ")".
    ''' </summary>
    Private ReadOnly TDM_QUALITY As String = "    " + GlobalResource.LinkWizTxt_TdmViewAraTitle
    Private ReadOnly TDM_QUALITY_EVAL As String = TDM_QUALITY & " ( " & GlobalResource.LinkWzdMsg_Evaluation & ")"

    Private ReadOnly OPERATING_TEXT As String = GlobalResource.LinkWizTxt_lblOperatingChannel
    Private ReadOnly INSTALLATION_TEXT As String = GlobalResource.LinkWizTxt_lblInstallationChannel

    Private ReadOnly ES_PASSWORD As Char = Convert.ToChar(9679)

    ''' <summary>
    ''' The title is built as the verb, one space, then the wizard word, for example
    ''' "&lt;Configure&gt; &lt;Wizard&gt;". TTL_LINK_INSTALLATION follows the same pattern.
    ''' </summary>
    Private ReadOnly TTL_LINK_CONFIGURATION As String = GlobalResource.frmMDITxt_Configure + " " + GlobalResource.LinkWzdMsg_Wizard


    Private ReadOnly TTL_LINK_INSTALLATION As String = GlobalResource.frmMDITxt_Install + " " + GlobalResource.LinkWzdMsg_Wizard

    Friend ReadOnly ST_TRANSMITTING As String = GlobalResource.LinkWzdMsg_Transmitting              '"Waiting for transmitting"
    Friend ReadOnly ST_PROBING As String = GlobalResource.LinkWzdMsg_Probing                        '"Waiting for probing"
    Friend ReadOnly ST_SCANNING As String = GlobalResource.LinkWzdMsg_Scanning                      '"Waiting for scanning"
    Friend ReadOnly ST_RESYNCH As String = GlobalResource.LinkWzdMsg_Resynchronizing                '"Waiting for resynchronizing"
    Friend ReadOnly ST_LINKDOWN As String = GlobalResource.LinkWzdMsg_LinkDown
    Friend ReadOnly ST_LINKACTIVE As String = GlobalResource.LinkWzdMsg_LinkActive

    ''' <summary>
    ''' The unit text always ends with "...", so callers should not add their own ellipsis.
    ''' </summary>
    Private ReadOnly GHz As String = GlobalResource.genTxtGHzUnits & "..."

    ''' <summary>
    ''' Boolean variable used to mark user request (intend) to end the whole Wizard
    ''' </summary>
    Private cancelClosing As Boolean = False




    Private m_TTCTooltipMessage As String = ""

#End Region

End Class
