' Drives the wizard's TDM quality panel and answers the link capability questions it depends on.
' BarConditions uses the current page name, ARA support and link status (through
' ConfigurationAvailable and InstallationAvailable) to decide whether the panel is shown and
' monitoring, and how large the radio view is. Once addARAHandlers has attached TDMQualityUpdated
' to both the local and remote monitors, each quality event is compared with the value already
' shown in the panel's first row and is pushed to the panel only when something changed;
' removeARAHandlers detaches the same handler. The other members read the shared Link object to
' answer product and HSS questions (indoor units, access products, HSS presence, pulse type
' mismatch, master site), and most of them log exceptions instead of raising them.
Option Strict On
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalFunctions
Imports WmuxBusinessLogic
Imports BraveRo
Imports WmuxCommonCS.Serialization
Imports BraveRo.common

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the panel's Visible and MonitorEnabled flags and the radio view type from the link
    ''' state, then relays the layout. bEvaluated lets a caller treat TDM as already evaluated
    ''' before the local monitor reports it. bForced has two effects: with a trunk present it only
    ''' shrinks the radio view and leaves the panel as it was, and after evaluation it keeps the
    ''' panel hidden even on the services pages.
    ''' </summary>
    Friend Sub BarConditions(Optional ByVal bEvaluated As Boolean = False, Optional ByVal bForced As Boolean = False)
        Try
            'Handle the scenarios of TDM and ARA (ARA present)
            Dim strCurrentPageName As String

            strCurrentPageName = ""

            ' If reading the current page fails, the name stays empty, and the Select blocks below
            ' treat an empty name like the first wizard pages.
            Try
                If WizardControl.CurrentPage IsNot Nothing Then
                    strCurrentPageName = CType(WizardControl.CurrentPage, Control).Name
                End If
            Catch obx As Exception
                strCurrentPageName = ""
            End Try

            With TDMViewARA
                ' When either end lacks ARA, the panel is hidden and the radio view is shown at
                ' normal size in the Else branch at the bottom.
                If ARASupported Then

                    If ConfigurationAvailable() Then
                        ' If at least one trunk already exists, the panel is shown on every page
                        ' unless forced. No page check is made on this path.
                        If Link.BasicDataObj.CurrentTrunks >= 1 Then
                            If bForced Then
                                RadioView.Type = RadioViewCtrl.eType.Minimal
                            Else
                                RadioView.Type = RadioViewCtrl.eType.Minimal
                                .Visible = True
                                .MonitorEnabled = True
                            End If
                        Else
                            ' With no trunk, the early pages hide the panel. The TDM and services
                            ' pages show it after evaluation only on the ARA or MC services page.
                            ' Before evaluation they show it only if there is a trunk. Any other
                            ' page name leaves everything unchanged.
                            Select Case strCurrentPageName
                                Case "wpSystem", "wpChannel", "wpDFSChannels", "wpAntennaGain", ""
                                    RadioView.Type = RadioViewCtrl.eType.Minimal
                                    .Visible = False
                                    .MonitorEnabled = False
                                Case "wpARAServices", "wpTDMParameters", "wpTDMBackup", "wpHSS", "wpMCServices"
                                    RadioView.Type = RadioViewCtrl.eType.Minimal

                                    If bEvaluated OrElse Link.LocalMonitor.IsTDMEvaluated Then
                                        If ((strCurrentPageName = "wpARAServices") OrElse (strCurrentPageName = "wpMCServices")) AndAlso bForced = False Then
                                            .Visible = True
                                            .MonitorEnabled = True
                                        Else
                                            .Visible = False
                                            .MonitorEnabled = False
                                        End If
                                    Else
                                        If Link.BasicDataObj.CurrentTrunks >= 1 Then
                                            .CaptionSub = TDM_QUALITY
                                            .Visible = True
                                            .MonitorEnabled = True
                                        Else
                                            .Visible = False
                                            .MonitorEnabled = False
                                        End If
                                    End If
                                Case Else
                            End Select
                        End If
                    ElseIf InstallationAvailable() Then
                        Select Case strCurrentPageName
                            Case "wpSystem", "wpChannel", "wpDFSChannels", "wpAntennaGain", ""
                                RadioView.Type = RadioViewCtrl.eType.Normal
                                .Visible = False
                                .MonitorEnabled = False
                            Case "wpARAServices", "wpTDMParameters", "wpTDMBackup", "wpHSS", "wpMCServices"
                                RadioView.Type = RadioViewCtrl.eType.Minimal

                                If bEvaluated OrElse Link.LocalMonitor.IsTDMEvaluated Then

                                    If ((strCurrentPageName = "wpARAServices") OrElse (strCurrentPageName = "wpMCServices")) AndAlso bForced = False Then
                                        .Visible = True
                                        .MonitorEnabled = True
                                    Else
                                        .Visible = False
                                        .MonitorEnabled = False
                                    End If
                                Else
                                    .Visible = False
                                    .MonitorEnabled = False
                                End If
                            Case Else
                        End Select
                    Else
                    End If
                Else
                    RadioView.Type = RadioViewCtrl.eType.Normal
                    RadioView.Visible = True
                    .Visible = False
                End If
            End With

            ' Called with Nothing so that the expander layout is recalculated after the visibility
            ' changes above.
            XPander1_XPanderExpanded(Nothing)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region "TDM QUALITY Intialization"
    ''' <summary>
    ''' True only when both the local and the remote product IDs exist and both support ARA. If the
    ''' check throws, the error is logged and the property falls through to the default False.
    ''' </summary>
    Friend ReadOnly Property ARASupported() As Boolean
        Get
            Try
                If Link.LocalProductId IsNot Nothing AndAlso Link.RemoteProductId IsNot Nothing Then
                    Return (Link.LocalProductId.ARASupported And Link.RemoteProductId.ARASupported)
                Else
                    Return False
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Handler shared by the local and remote monitors. The community type decides which monitor is
    ''' read and which column of the panel's first row is compared. The panel is updated only when
    ''' the shown text, the last pushed value or the caption differs from the current state.
    ''' </summary>
    Friend Sub TDMQualityUpdated(ByVal p_communityType As eCommunityType)
        ' Static locals keep the last pushed value for each side between events on this form.
        ' Because they are integers, the 0.1 threshold below means any change of at least 1.
        Static m_nTDMQualityLinepage As Integer
        Static m_nTDMQualityLinepageRemote As Integer

        Try
            Dim bUpdated As Boolean

            Dim strARAQuality As String
            Dim g_TDMQuality As Integer = 0

            Dim objMonitorReflect As CMonitorReflectionObj
            bUpdated = False

            objMonitorReflect = Nothing

            Select Case p_communityType
                Case eCommunityType.EthernetModem
                    objMonitorReflect = Link.LocalMonitor

                    If TDMViewARA.Items.Count > 0 Then
                        strARAQuality = TDMViewARA.Items(0).SubItems(1).Text
                        If strARAQuality <> "" Then
                            g_TDMQuality = objMonitorReflect.TDMQuality
                            If Math.Abs(g_TDMQuality - Convert.ToDouble(strARAQuality)) > 0 Then
                                bUpdated = True
                            End If
                        Else
                            bUpdated = True
                        End If
                    End If
                    ' Catches a change from the last pushed value even when the panel text already
                    ' matches. For example, last pushed 40 and now 41 gives 1 > 0.1, so the panel
                    ' is updated.
                    If Math.Abs(m_nTDMQualityLinepage - g_TDMQuality) > 0.1 Then
                        bUpdated = True
                    End If
                    If bUpdated Then
                        m_nTDMQualityLinepage = g_TDMQuality
                    End If

                ' The remote side uses column 2. It reads the monitor's quality before testing the
                ' text, so the comparison with the last pushed value always uses the live reading.
                Case eCommunityType.RemoteEthernetModem

                    objMonitorReflect = Link.RemoteMonitor
                    If TDMViewARA.Items.Count > 0 Then
                        strARAQuality = TDMViewARA.Items(0).SubItems(2).Text
                        g_TDMQuality = objMonitorReflect.TDMQuality
                        If strARAQuality <> "" Then
                            If Math.Abs(g_TDMQuality - Convert.ToDouble(strARAQuality)) > 0 Then
                                bUpdated = True
                            End If
                        Else
                            bUpdated = True
                        End If
                    End If
                    If Math.Abs(m_nTDMQualityLinepageRemote - g_TDMQuality) > 0.1 Then
                        bUpdated = True
                    End If
                    If bUpdated Then
                        m_nTDMQualityLinepageRemote = g_TDMQuality

                    End If
            End Select

            'Change message to eval when tdm quality is evaluated
            If Link.LocalMonitor.IsTDMEvaluated Then
                ' The caption follows the local monitor's evaluation flag for both sides. A
                ' caption change alone also forces the current quality to be pushed.
                If TDMViewARA.CaptionSub <> TDM_QUALITY_EVAL Then
                    TDMViewARA.CaptionSub = TDM_QUALITY_EVAL
                    bUpdated = True
                End If
            Else
                If TDMViewARA.CaptionSub <> TDM_QUALITY Then
                    TDMViewARA.CaptionSub = TDM_QUALITY
                    bUpdated = True
                End If
            End If

            If bUpdated Then
                ' Sends the side and the monitor's current quality, as text, to the panel.
                TDMViewARA.TDMUpdatedData(p_communityType, objMonitorReflect.TDMQuality.ToString)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Detaches the handler that addARAHandlers attached. Each monitor is handled separately, so a
    ''' missing monitor is simply skipped.
    ''' </summary>
    Friend Sub removeARAHandlers()
        Try
            If Link.LocalMonitor IsNot Nothing Then
                RemoveHandler Link.LocalMonitor.TDMQualityUpdated, AddressOf TDMQualityUpdated
            End If
            If Link.RemoteMonitor IsNot Nothing Then
                RemoveHandler Link.RemoteMonitor.TDMQualityUpdated, AddressOf TDMQualityUpdated
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The same method handles both monitors and is told apart by the community type the event
    ''' passes. Each AddHandler call adds another subscription, so calling this twice without
    ''' removeARAHandlers makes each event run the handler twice.
    ''' </summary>
    Private Sub addARAHandlers()
        Try
            If Link.LocalMonitor IsNot Nothing Then
                AddHandler Link.LocalMonitor.TDMQualityUpdated, AddressOf TDMQualityUpdated
            End If
            If Link.RemoteMonitor IsNot Nothing Then
                AddHandler Link.RemoteMonitor.TDMQualityUpdated, AddressOf TDMQualityUpdated
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

#Region " If it is Indoor Products.            "
    ''' <summary>
    ''' Treats a site as indoor when the product inventory name, the ODU name or the IDU name
    ''' contains the "AIND" marker.
    ''' </summary>
    Private Function IsIndoor(ByVal Community As eCommunityType) As Boolean

        Try

            Select Case Community

                Case eCommunityType.LocalSite

                    ' The ODU, product ID and IDU must all be present. If any one is missing, the
                    ' site is reported as not indoor even if another name contains the marker.
                    If (CType(Link.LocalSiteReflector, CDeviceReflection).ODUObj IsNot Nothing) AndAlso (Link.LocalProductId IsNot Nothing) AndAlso (Link.LocalSiteReflector.IDUObj IsNot Nothing) Then

                        ' IndexOf with a string argument is case-sensitive, so only the upper-case
                        ' marker matches.
                        If ((Link.LocalProductId.InventoryName.IndexOf("AIND") <> -1) OrElse (CType(Link.LocalSiteReflector, CDeviceReflection).ODUObj.Name.IndexOf("AIND") <> -1)) OrElse (Link.LocalSiteReflector.IDUObj.Name.IndexOf("AIND") <> -1) _
                        Then
                            Return True
                        End If
                    End If

                Case eCommunityType.RemoteSite

                    If (CType(Link.RemoteSiteReflector, CDeviceReflection).ODUObj IsNot Nothing) AndAlso (Link.RemoteProductId IsNot Nothing) AndAlso _
                        (Link.RemoteSiteReflector.IDUObj IsNot Nothing) Then

                        If ((Link.RemoteProductId.InventoryName.IndexOf("AIND") <> -1) OrElse (CType(Link.RemoteSiteReflector, CDeviceReflection).ODUObj.Name.IndexOf("AIND") <> -1)) OrElse (Link.RemoteSiteReflector.IDUObj.Name.IndexOf("AIND") <> -1) _
                        Then
                            Return True
                        End If
                    End If
            End Select

            ' Reached for any other community type, or when no name contains the marker. After an
            ' exception the function returns the default False.
            Return False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Sets m_isAccessProduct when either end is an access product, checking the local end first.
    ''' If both IDs are missing it is set to False, and if an exception occurs the field keeps its
    ''' previous value.
    ''' </summary>
    Private Sub IsAccessProduct()
        Try
            If Not Link.LocalProductId Is Nothing AndAlso Link.LocalProductId.IsAccessProduct Then
                m_isAccessProduct = True
            ElseIf Not Link.RemoteProductId Is Nothing AndAlso Link.RemoteProductId.IsAccessProduct Then
                m_isAccessProduct = True
            Else
                m_isAccessProduct = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True when the link status is TrunkConfigured, or when it is RemoteTrunkConfigured and the
    ''' remote product allows link install and configuration. BarConditions checks this only after
    ''' ConfigurationAvailable has returned False.
    ''' </summary>
    Friend Function InstallationAvailable() As Boolean

        Try
            If Not Link.BasicDataObj Is Nothing AndAlso Not Link.LocalProductId Is Nothing Then

                ' And does not short-circuit, so the remote product flag is read even when the
                ' status does not match. Any exception is logged, and the default False is
                ' returned.
                Return (Link.BasicDataObj.LinkStatus = eLinkStatus.TrunkConfigured OrElse _
                    ((Link.BasicDataObj.LinkStatus = eLinkStatus.RemoteTrunkConfigured) And (Link.RemoteProductId.LinkInstallAndConfigurationAvailable)))

            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same form as InstallationAvailable but for the Installed and RemoteInstalled statuses. For
    ''' example, a RemoteInstalled status with a remote product that allows it returns True.
    ''' BarConditions tests this one first.
    ''' </summary>
    Friend Function ConfigurationAvailable() As Boolean
        Try
            If Not Link.BasicDataObj Is Nothing AndAlso Not Link.LocalProductId Is Nothing Then

                Return (Link.BasicDataObj.LinkStatus = eLinkStatus.Installed OrElse _
                    ((Link.BasicDataObj.LinkStatus = eLinkStatus.RemoteInstalled) And (Link.RemoteProductId.LinkInstallAndConfigurationAvailable)))

            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Needs HSS support on both ends, plus at least one site whose HSS state exists and is not
    ''' UnProtected. There is no Try here, so exceptions reach the caller.
    ''' </summary>
    Friend ReadOnly Property HSSSupported() As Boolean
        Get
            Dim isHSSPresent As Boolean = False
            If Not (Link.LocalProductId Is Nothing OrElse Link.RemoteProductId Is Nothing) Then
                If Link.LocalProductId.HSSSupported AndAlso Link.RemoteProductId.HSSSupported Then

                    ' Either site alone is enough. A missing reflector or HSS state on one side
                    ' just makes that side not count.
                    If ((Not Link.LocalSiteReflector Is Nothing AndAlso Not CType(Link.LocalSiteReflector, CDeviceReflection).HSSState Is Nothing) AndAlso _
                    (CType(Link.LocalSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState <> eHSSOperatingStates.UnProtected)) OrElse (Not (Link.RemoteSiteReflector Is Nothing) AndAlso Not CType(Link.RemoteSiteReflector, CDeviceReflection).HSSState Is Nothing AndAlso CType(Link.RemoteSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState <> eHSSOperatingStates.UnProtected) Then
                        isHSSPresent = True
                    End If
                End If
            End If
            Return isHSSPresent
        End Get
    End Property
#End Region

#Region "Disable contol on Current Wizard Page"

    ''' <summary>
    ''' Enables or disables the whole WizardControl, not only the current page. It does nothing
    ''' while no page is current.
    ''' </summary>
    Friend Sub disableCurrentWizardPage(ByVal p_disablePage As Boolean)
        Try
            If Not (WizardControl Is Nothing) Then
                If Not (WizardControl.CurrentPage Is Nothing) Then
                    WizardControl.Enabled = Not (p_disablePage)
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#Region "Set Master (ETM/REMOTE ETM) ReflectionObj,ProductID on WizClose"

    ''' <summary>
    ''' Picks the master side from the local reflector's MasterCommunityType and sets the master
    ''' monitor, product ID and Community together, so that they always refer to the same site.
    ''' </summary>
    Friend Sub setMasterReflectionObjRef()
        Try
            If Not (Link.LocalSiteReflector Is Nothing OrElse Link.RemoteSiteReflector Is Nothing) Then
                ' Both reflectors must exist. If the master type is neither the local nor the
                ' remote value, the three fields keep their previous values.
                If Link.LocalSiteReflector.MasterCommunityType = eCommunityType.eLocalSiteCommunityType Then
                    m_pMasterEthTDM = Link.LocalMonitor
                    m_pProductID = Link.LocalProductId
                    Me.Community = eCommunityType.eLocalSiteCommunityType
                ElseIf Link.LocalSiteReflector.MasterCommunityType = eCommunityType.eRemoteSiteCommunityType Then
                    m_pMasterEthTDM = Link.RemoteMonitor
                    m_pProductID = Link.RemoteProductId
                    Me.Community = eCommunityType.eRemoteSiteCommunityType
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region


    'Check if HSSP2capable device is forced to use HSSP1-> Show warning message. OR If HSSP2 is not supported -> Disable service selection
    Private Function IsHSSServicesMismatch() As Boolean

        Try
            ' The result is kept in the function-name variable. It starts as False, and any branch
            ' below can only set it to True.
            IsHSSServicesMismatch = False

            If HSSSupported Then
                'if HSSP2 is supported by the HSS site unit, then skipping the below code
                If Not (getHSSSite() = eCommunityType.EthernetModem AndAlso Link.LocalProductId.HSSP2Supported) AndAlso Not (getHSSSite() = eCommunityType.RemoteEthernetModem AndAlso Link.RemoteProductId.HSSP2Supported) Then
                    ' Runs only when neither HSS site unit supports HSSP2, and only for the 15 MHz
                    ' and 30 MHz scenarios. Other bandwidths leave the result False.
                    Select Case CType(getDesiredCBWValue(), eHSSCapacityScenario)

                        Case eHSSCapacityScenario.Fifteen_MHz, eHSSCapacityScenario.Thirty_MHz

                            'If selection is not already terminated (i.e. non ARA HSSP2), then if p1/p2 does not match with logic, do not check
                            'if it is terminated already , then dont perform any checks as there is no need of validation
                            Dim intSelectedServiceValue As Integer = getARAServicesSelectedValue()

                            'Local HSS
                            Dim penumHSSOperatingState As eHSSOperatingStates = getCurrentHSSOperatingState(eCommunityType.EthernetModem)
                            Dim penumHSSExtPulseType As eHSSExtPulseTypes = getHSSExtPulseType(eCommunityType.EthernetModem)

                            ' The check applies only in the Protection_Started, Protection_Changed
                            ' and Revertive_FastReturn states. For example, a selected service
                            ' value of 2 with a pulse type other than P2 is a mismatch, and so is
                            ' a value of 0 or -1 with P2.
                            If ((penumHSSOperatingState = eHSSOperatingStates.Protection_Started) OrElse (penumHSSOperatingState = eHSSOperatingStates.Protection_Changed) OrElse (penumHSSOperatingState = eHSSOperatingStates.Revertive_FastReturn)) Then
                                If (intSelectedServiceValue > 0 AndAlso penumHSSExtPulseType <> eHSSExtPulseTypes.P2) Then
                                    IsHSSServicesMismatch = True
                                End If
                                If ((intSelectedServiceValue = 0 OrElse intSelectedServiceValue = -1) AndAlso (penumHSSExtPulseType = eHSSExtPulseTypes.P2)) Then
                                    IsHSSServicesMismatch = True
                                End If
                            End If

                            'Remote HSS
                            penumHSSOperatingState = getCurrentHSSOperatingState(eCommunityType.RemoteEthernetModem)
                            penumHSSExtPulseType = getHSSExtPulseType(eCommunityType.RemoteEthernetModem)

                            ' The remote site gets the same test, so a mismatch on either site
                            ' makes the result True.
                            If ((penumHSSOperatingState = eHSSOperatingStates.Protection_Started) OrElse (penumHSSOperatingState = eHSSOperatingStates.Protection_Changed) OrElse (penumHSSOperatingState = eHSSOperatingStates.Revertive_FastReturn)) Then
                                If (intSelectedServiceValue > 0 AndAlso penumHSSExtPulseType <> eHSSExtPulseTypes.P2) Then
                                    IsHSSServicesMismatch = True
                                End If
                                If ((intSelectedServiceValue = 0 OrElse intSelectedServiceValue = -1) AndAlso (penumHSSExtPulseType = eHSSExtPulseTypes.P2)) Then
                                    IsHSSServicesMismatch = True
                                End If
                            End If

                    End Select
                End If
            Else
                IsHSSServicesMismatch = False
            End If

            Return IsHSSServicesMismatch

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' Errors are logged and reported as no mismatch.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns UnProtected when the reflector or its HSS state is missing, or when the community
    ''' type is neither modem side. Callers therefore see such a site as unprotected.
    ''' </summary>
    Private Function getCurrentHSSOperatingState(ByVal p_communityType As eCommunityType) As eHSSOperatingStates
        Try
            Dim penumHSSOperatingState As eHSSOperatingStates = eHSSOperatingStates.UnProtected

            If (p_communityType = eCommunityType.EthernetModem) Then
                If ((Not Link.LocalSiteReflector Is Nothing) AndAlso (Not CType(Link.LocalSiteReflector, CDeviceReflection).HSSState Is Nothing)) Then
                    penumHSSOperatingState = CType(Link.LocalSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState
                End If
            ElseIf (p_communityType = eCommunityType.RemoteEthernetModem) Then
                If ((Not Link.RemoteSiteReflector Is Nothing) AndAlso (Not CType(Link.RemoteSiteReflector, CDeviceReflection).HSSState Is Nothing)) Then
                    penumHSSOperatingState = CType(Link.RemoteSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState
                End If
            End If

            Return penumHSSOperatingState

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return eHSSOperatingStates.UnProtected
        End Try
    End Function

End Class
