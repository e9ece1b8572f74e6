' Serves as the shared base for the wizard managers. It keeps the Info, operation and read-only
' flag given at construction, and holds the wizard pages in a table keyed by eWizardPages, with a
' typed property for each page that yields Nothing when the page is absent. Its Set functions read
' desired values from the services and TDM parameters panels, write them onto the Link's site
' reflectors and commit each with setObjData. IsTDMParamsNeedToBeSet tells whether any of those
' values changed, and MasterODUReflector picks which site reflector receives master-side commands.
' Every method traps exceptions, logs them through ErrorLogger and falls back to a default such as
' False or Nothing.
Imports Microsoft.VisualBasic
Imports WmuxDALIntefaces
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports BraveRo
Imports BraveRo.Forms.HSS
Imports BraveRo.Interfaces
Imports BraveRo.Forms

Partial Public MustInherit Class CSubWizardMgr
    Implements ISubWizardMgr

#Region "Overrides"
    ''' <summary>
    ''' Only stores its arguments and creates the empty page table. Derived managers add the pages,
    ''' and every panel property below looks them up there. A failure is logged and construction
    ''' still completes.
    ''' </summary>
    Protected Sub New(ByRef p_info As Info, ByVal p_operation As GlobalConsts.eOperation, ByVal p_readOnlyMode As Boolean)

        Try

            'save the data
            m_info = p_info
            m_operation = p_operation
            m_readOnlyMode = p_readOnlyMode
            m_wizardPages = New Hashtable
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Members"

    ''Handles all database activities
    Private m_info As Info
    ''Keeps operation type (New, Edit, Delete...)
    Private m_operation As GlobalConsts.eOperation
    ''' <summary>
    ''' Returned unchanged by ReadOnlyMode; nothing in this class changes it after construction.
    ''' </summary>
    Private m_readOnlyMode As Boolean
    ''Holds the wizard possible pages as subroutines
    Protected m_wizardPages As Hashtable
    ''' <summary>
    ''' The one timer that both wizard managers run the HSS and BRS resyncs on (each creates it in
    ''' its InitResyncTimer), and the resync settings they share.
    ''' </summary>
    Protected m_resyncTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Protected, so both derived managers use the same progress bar maximum for the HSS resync.
    ''' </summary>
    Protected Const HSS_RESYNC_PROGRESS_BAR_MAX As Integer = 15
    ''' <summary>
    ''' Read as a Forms.Timer Interval, which is in milliseconds, 1000 gives one tick per second.
    ''' </summary>
    Protected Const BRS_RESYNC_TIMER_INTERVAL As Integer = 1000

#End Region

#Region "Properities"

#Region "Functions"
    ''' <summary>
    ''' Applies the TDM type chosen on the services panel to both the local and remote reflectors,
    ''' then commits through the slave and master reflectors. Returns True only when both commits
    ''' succeed.
    ''' </summary>
    Protected Function SetTDMType() As Boolean

        Try

            Dim isOk As Boolean = False
            Link.LocalSiteReflector.TDMType = ServicesPanel.DesiredTDMType
            Link.RemoteSiteReflector.TDMType = ServicesPanel.DesiredTDMType

            'commit all changes
            isOk = CType(Link.SlaveSiteReflector, CReflectionObj).setObjData()
            ' VB And does not short-circuit, so the master commit still runs when the slave commit
            ' failed. The result is True only if both calls returned True.
            isOk = isOk And CType(Link.MasterSiteReflector, CReflectionObj).setObjData()

            Return isOk
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Writes the desired local and remote jitter buffer sizes, each multiplied by ten before the
    ''' Integer conversion, so a desired value of 3 is stored as 30. Both commits run because And
    ''' does not short-circuit.
    ''' </summary>
    Protected Function SetTDMJitterBuffer() As Boolean

        Try

            Dim isOk As Boolean = False
            Dim opCommunityType As GlobalConsts.eCommunityType = GlobalConsts.eCommunityType.eRemote
            ' The opposite of the local reflector's master community type decides which site is
            ' written and committed first. If it is neither local nor remote, nothing is written
            ' and the function returns False.
            opCommunityType = CType(Link.LocalSiteReflector, CReflectionObj).getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType)

            If (opCommunityType = GlobalConsts.eCommunityType.eLocal) Then
                Link.LocalSiteReflector.TdmJitterBufferSize = CType(ServicesPanel.DesiredLocalJBValue * 10, Integer)
                Link.RemoteSiteReflector.TdmJitterBufferSize = CType(ServicesPanel.DesiredRemoteJBValue * 10, Integer)
                isOk = CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
                isOk = isOk And CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()

                'Local Site Master
            ElseIf (opCommunityType = GlobalConsts.eCommunityType.eRemote) Then
                Link.RemoteSiteReflector.TdmJitterBufferSize = CType(ServicesPanel.DesiredRemoteJBValue * 10, Integer)
                Link.LocalSiteReflector.TdmJitterBufferSize = CType(ServicesPanel.DesiredLocalJBValue * 10, Integer)
                isOk = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
                isOk = isOk And CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
            End If

            Return isOk
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Sends the desired Tx clock for each trunk to the master reflector and commits it. A local
    ''' master gets the table as is. Otherwise each external TTM or NTM clock has its 1P544 and
    ''' 2P048 variants exchanged, so a trunk set to eTxClockStateExtTTM1P544Mhz is sent as
    ''' eTxClockStateExtTTM2P048Mhz, while any other state passes through unchanged.
    ''' </summary>
    Protected Function SetTxClock() As Boolean

        Try

            Dim isOk As Boolean = False

            If (Not MasterODUReflector Is Nothing) Then
                If (MasterODUReflector.MasterCommunityType = GlobalConsts.eCommunityType.eLocal) Then
                    For Each trunkIndex As GlobalConsts.eTrunkIndices In TDMParamsPanel.DesiredTxClockTable.Keys
                        MasterODUReflector.setTxClockValue(trunkIndex, TDMParamsPanel.DesiredTxClockTable(trunkIndex))
                    Next
                Else
                    Dim localClockTable As SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates) = TDMParamsPanel.DesiredTxClockTable
                    ' The keys are copied into a fixed array first, so the loop enumerates that
                    ' array rather than the table's live key collection while entries are
                    ' rewritten below.
                    Dim trunkKeys(TDMParamsPanel.DesiredTxClockTable.Keys.Count - 1) As GlobalConsts.eTrunkIndices
                    TDMParamsPanel.DesiredTxClockTable.Keys.CopyTo(trunkKeys, 0)
                    For Each trunkIndex As GlobalConsts.eTrunkIndices In trunkKeys
                        Dim tempClockValue As GlobalConsts.eTXClockStates
                        tempClockValue = localClockTable(trunkIndex)
                        
                        If (tempClockValue = GlobalConsts.eTXClockStates.eTxClockStateExtTTM1P544Mhz) Then
                            localClockTable(trunkIndex) = GlobalConsts.eTXClockStates.eTxClockStateExtTTM2P048Mhz
                        ElseIf (tempClockValue = GlobalConsts.eTXClockStates.eTxClockStateExtTTM2P048Mhz) Then
                            localClockTable(trunkIndex) = GlobalConsts.eTXClockStates.eTxClockStateExtTTM1P544Mhz
                        ElseIf (tempClockValue = GlobalConsts.eTXClockStates.eTxClockStateExtNTM1P544Mhz) Then
                            localClockTable(trunkIndex) = GlobalConsts.eTXClockStates.eTxClockStateExtNTM2P048Mhz
                        ElseIf (tempClockValue = GlobalConsts.eTXClockStates.eTxClockStateExtNTM2P048Mhz) Then
                            localClockTable(trunkIndex) = GlobalConsts.eTXClockStates.eTxClockStateExtNTM1P544Mhz
                        End If

                        MasterODUReflector.setTxClockValue(trunkIndex, localClockTable.Item(trunkIndex))

                    Next
                End If
            End If
            ' The commit runs after either branch, and its result is what the function returns.
            isOk = CType(MasterODUReflector, CReflectionObj).setObjData()
            Return isOk
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Copies the desired line code from the TDM parameters panel onto the master reflector and
    ''' returns the result of committing it.
    ''' </summary>
    Protected Function SetLineCoding() As Boolean

        Try

            'Line Coding Command
            Dim isOk As Boolean = False

            If (Not MasterODUReflector Is Nothing) Then
                MasterODUReflector.TDMLineCoding = TDMParamsPanel.DesiredTDMLineCode()
            End If
            isOk = CType(MasterODUReflector, CReflectionObj).setObjData
            Return isOk
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' True when any services or TDM parameters value changed or service activation is required.
    ''' OrElse stops at the first True, so a dirty services set skips the remaining checks. A
    ''' missing panel raises inside the Try and yields False.
    ''' </summary>
    Protected Function IsTDMParamsNeedToBeSet() As Boolean
        Try
            Dim needToBeSet As Boolean = False

            If (ServicesPanel.IsServicesDirty OrElse ServicesPanel.IsTDMTypeDirty OrElse ServicesPanel.IsLocalJBDirty OrElse _
                ServicesPanel.IsRemoteJBDirty OrElse TDMParamsPanel.IsTxClockDirty OrElse TDMParamsPanel.IsLineCodeDirty OrElse ServicesPanel.IsHotStandbyDirty OrElse _
                TDMParamsPanel.IsLineInterfaceDirty OrElse ServicesPanel.ServiceActivationRequired) Then
                needToBeSet = True
            End If

            Return needToBeSet
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

        Return False
    End Function
#End Region

#End Region

#Region "ISubWizardMgr"
    ''Properity function in ISubWizardMgr
    Friend ReadOnly Property Info() As Info Implements ISubWizardMgr.Info
        Get
            Return m_info
        End Get
    End Property

    ''' <summary>
    ''' Returns the operation passed to the constructor; nothing here changes it later.
    ''' </summary>
    Friend ReadOnly Property Operation() As GlobalConsts.eOperation Implements ISubWizardMgr.Operation
        Get
            Return m_operation
        End Get
    End Property

    ''' <summary>
    ''' Chooses the site reflector that receives master-side commands. It takes the local one if it
    ''' reports a local master, otherwise the remote one if it reports a remote master, and Nothing
    ''' in any other case. Local is tested first, so it wins when both qualify. AndAlso keeps the
    ''' MasterCommunityType reads from running on an absent reflector.
    ''' </summary>
    Friend ReadOnly Property MasterODUReflector() As CODUReflectionObj Implements ISubWizardMgr.MasterODUReflector
        Get
            Dim masterReflector As CODUReflectionObj = Nothing
            Try
                'Local Site Command
                If (Not Link.LocalSiteReflector Is Nothing AndAlso Link.LocalSiteReflector.MasterCommunityType = GlobalConsts.eCommunityType.eLocal) Then
                    masterReflector = Link.LocalSiteReflector
                    'Remote Site Command
                ElseIf (Not Link.RemoteSiteReflector Is Nothing AndAlso Link.RemoteSiteReflector.MasterCommunityType = GlobalConsts.eCommunityType.eRemote) Then
                    masterReflector = CType(Link.RemoteSiteReflector, CODUReflectionObj)
                End If

                Return masterReflector

            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try

            Return masterReflector
        End Get
    End Property

    Friend ReadOnly Property ReadOnlyMode() As Boolean Implements ISubWizardMgr.ReadOnlyMode
        Get
            Return m_readOnlyMode
        End Get
    End Property
#End Region

#Region "ISubWizardMgr, by the wizard managers"
    ''' <summary>
    ''' The rest of ISubWizardMgr, which each wizard manager (CWizardMgr, CWizardMgr2000) overrides
    ''' for its own wizard.
    ''' </summary>
    Public MustOverride Sub UpdateWizardButtons(ByVal sender As Object, ByVal p_backEnabledState As Boolean, ByVal p_nextEnabledState As Boolean, ByVal p_cancelEnabledState As Boolean) Implements ISubWizardMgr.UpdateWizardButtons
    ''' <summary>
    ''' Both flags default to False when the caller omits them.
    ''' </summary>
    Public MustOverride Sub BarConditions(Optional ByVal bEvaluated As Boolean = False, Optional ByVal bForced As Boolean = False) Implements ISubWizardMgr.BarConditions
    Public MustOverride Sub HSSConfigurationChanged(ByVal p_localDesiredHSSOperatingState As GlobalConsts.eHSSOperatingStates, ByVal p_remoteDesiredHSSOperatingState As GlobalConsts.eHSSOperatingStates, ByVal p_desiredRFPValue As GlobalConsts.eHSSExtPulseTypes) Implements ISubWizardMgr.HSSConfigurationChanged
#End Region

#Region "Sub Classes Members"
    
#Region "HSS Panel Classes Properties"
    ''' <summary>
    ''' Each panel property looks up its page in m_wizardPages by its eWizardPages key and casts it.
    ''' It returns Nothing when the derived manager has not registered that page, so callers must
    ''' check before use.
    ''' </summary>
    Protected ReadOnly Property HSSPanel() As CPagePanelHSS
        Get
            If m_wizardPages.ContainsKey(eWizardPages.eWPHSS) Then
                Return CType(m_wizardPages.Item(eWizardPages.eWPHSS), CPagePanelHSS)
            End If

            Return Nothing
        End Get
    End Property
#End Region

#Region "Access Services Classes Properties"
    Protected ReadOnly Property BRSPanel() As CPagePanelBRS
        Get
            If m_wizardPages.ContainsKey(eWizardPages.eWPBRS) Then
                Return CType(m_wizardPages.Item(eWizardPages.eWPBRS), CPagePanelBRS)
            End If

            Return Nothing
        End Get
    End Property

#End Region

#Region "Services Classes Properties"
    Protected ReadOnly Property ServicesPanel() As CPagePanelServices
        Get
            If m_wizardPages.ContainsKey(eWizardPages.eWPServices) Then
                Return CType(m_wizardPages.Item(eWizardPages.eWPServices), CPagePanelServices)
            End If

            Return Nothing
        End Get
    End Property
#End Region

#Region "TDM Parameters Classes Properties"
    Protected ReadOnly Property TDMParamsPanel() As CPagePanelTDMParameters
        Get
            If m_wizardPages.ContainsKey(eWizardPages.eWPTDMParams) Then
                Return CType(m_wizardPages.Item(eWizardPages.eWPTDMParams), CPagePanelTDMParameters)
            End If

            Return Nothing
        End Get
    End Property
#End Region

    ''' <summary>
    ''' False if either site lacks an IDU object, Ethernet is unavailable, or an IDU reports that it
    ''' does not exist or is not loaded.
    ''' </summary>
    Protected ReadOnly Property IduExist() As Boolean
        Get
            ' OrElse short-circuits left to right, so both IDUObj Nothing checks run before any
            ' IsExist or IsLoaded read. Moving them later would dereference a missing IDU object.
            If (Link.LocalSiteReflector.IDUObj Is Nothing OrElse Link.RemoteSiteReflector.IDUObj Is Nothing OrElse Not (Link.LinkManager.EthernetAvailable) OrElse (Not (Link.LocalSiteReflector.IDUObj.IsExist) OrElse Not (Link.LocalSiteReflector.IDUObj.IsLoaded)) OrElse (Not (Link.RemoteSiteReflector.IDUObj.IsExist) OrElse Not (Link.RemoteSiteReflector.IDUObj.IsLoaded))) Then
                Return False
            End If
            Return True
        End Get
    End Property

#Region "Access Services Member"

    ''' <summary>
    ''' Works like the other page properties and returns Nothing when no access services page is
    ''' registered.
    ''' </summary>
    Protected ReadOnly Property AccServicesPanel() As CPagePanelServicesACC
        Get
            If m_wizardPages.ContainsKey(eWizardPages.eWPAccessServices) Then
                Return CType(m_wizardPages.Item(eWizardPages.eWPAccessServices), CPagePanelServicesACC)
            End If
            Return Nothing
        End Get
    End Property

#End Region

#End Region

End Class
