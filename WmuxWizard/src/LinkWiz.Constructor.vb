' Sets up the link wizard form that configures both sites of a radio link and supplies its
' read-only locking, link-password dialog, TTC option list and DFS channel warning. The
' constructor takes the operation from the caller and titles the form for configuration or
' installation. It localizes page texts, locks pages when read-only and lays out the ARA
' link-quality views. It then starts radio monitoring with the local and remote PER arrays and
' finally raises a wizard-initialized interrupt. The TTC list is built into lstTTC, and the
' tooltip text is stored in m_TTCTooltipMessage for the hover handler to show. The link-password
' dialog is tracked by m_linkPasswordDialogIsOpened so that closeLinkPasswordDialog can close it
' while it is shown modally.
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.ErrorLogger

Imports WmuxDALIntefaces

Imports BraveRo

Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.CEnumerations
Imports WmuxBusinessLogic.CProduct
Imports WmuxBusinessLogic.GlobalConsts
Imports WmuxBusinessLogic.Link
Imports WmuxBusinessLogic.RadioLinkShellDB
Imports WmuxBusinessLogic.CBaseStation

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form
    'A link wizard that assists the users in configuring both sites in a link
    'This include access to the Manager and MINI SNMP agent of a RLT-xxxxx or RDU-xxx

#Region "Variable Declaration"
    'Wizard related variables
    'Community type used when changing the link password

    'Title to be used in message dialog of Link wizard
    'flag that Wizard is in RO mode or RW mode.

    'Enumeration to be used for tagging in Link wizard page

#End Region
#Region "Const declaration"
#End Region

#Region "Private constants"
#End Region

#Region "Controls"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Me.New() runs the parameterless constructor first so the designer controls exist before they
    ''' are used below. Setup is split into two Try blocks, so an exception in the first is logged
    ''' and the second still runs. An unavailable operation instead returns early, and then neither
    ''' the titles nor anything in the second block is applied.
    ''' </summary>
    Public Sub New(ByRef p_BLCLAdapter As ICommunicationAdapter, ByVal Operation As WmuxCommonCS.GlobalConsts.eOperation, ByRef pLocalLQ() As WmuxSnmpMng.CPER.PER, ByRef pRemoteLQ() As WmuxSnmpMng.CPER.PER, ByVal ManagerName As String, _
                     ByVal CompanyNameName As String, ByRef pInfo As WmuxCommonCS.Info, ByVal p_ReadOnlyMode As Boolean, ByVal p_encMACAddress As String)
        'This constructor is to be called by the surveillance wizard or Manager

        Me.New()
        Try
            'This part is for creating the wizard links
            m_BLCLAdapter = p_BLCLAdapter
            m_Info = pInfo
            m_ManagerName = ManagerName
            m_Operation = Operation

            ' Only configuration and installation are handled here; any other operation value
            ' leaves the form and wizard titles unset and setup continues.
            Select Case m_Operation
                Case eOperation.eConfiguration
                    If ConfigurationAvailable() Then
                        Me.Text = TTL_LINK_CONFIGURATION
                        WizardControl.Title = frmMDITxt_Configure
                        m_msgTitle = TTL_LINK_CONFIGURATION
                    Else
                        ' The warning is built from the operation's menu text plus the "not
                        ' available" message and a final period, and the constructor then exits.
                        System.Windows.Forms.MessageBox.Show(frmMDITxt_Configure & " " & LinkWzdMsg_NotAvailable & ".", TTL_LINK_CONFIGURATION, _
                                                             System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                Case eOperation.eInstallation
                    If InstallationAvailable() Then
                        Me.Text = TTL_LINK_INSTALLATION
                        WizardControl.Title = frmMDITxt_Install
                        m_msgTitle = TTL_LINK_INSTALLATION
                    Else
                        System.Windows.Forms.MessageBox.Show(frmMDITxt_Install & " " & LinkWzdMsg_NotAvailable & ".", TTL_LINK_INSTALLATION, _
                                                             System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                        Exit Sub
                    End If
            End Select

            '---------------------------------------------------------

            'Handle TDM LineCoding wizard page
            rbtLineCode1.set_VarName("winlink1000IduTdmLineCoding")
            ' Both line-coding radio buttons get the same variable name, so both refer to one
            ' setting.
            rbtLineCode3.set_VarName("winlink1000IduTdmLineCoding")

            'Set Wizard Welcome Message
            WizardControl.WelcomeText = LinkWzdMsg_Welcome

            'Customizing the headings and description pages into the language selected.
            wpSystem.Heading = LinkWizTxt_wpSystemHeading
            wpSystem.Description = LinkWizTxt_wpSystemDescription
            wpDFSChannels.Heading = LinkWizTxt_wpDFSChannelsHeading
            wpDFSChannels.Description = LinkWizTxt_wpBRSDescription
            wpBRS.Heading = LinkWizTxt_wpBRSHeading
            wpBRS.Description = LinkWizTxt_wpBRSDescription
            wpAntennaGain.Heading = LinkWizTxt_wpAntennaGainHeading
            wpAntennaGain.Description = LinkWizTxt_wpAntennaGainDescription
            wpHSS.Heading = LinkWizTxt_wpHSSHeading
            wpHSS.Description = LinkWizTxt_wpHSSDescription
            wpMCServices.Heading = CPagePanelServicesTxt_lblServices
            wpMCServices.Description = LinkWizTxt_wpMCServicesDescription
            wpARAServices.Heading = CPagePanelServicesTxt_lblServices
            wpARAServices.Description = LinkWizTxt_wpARAServicesDescription
            wpTDMParameters.Heading = LinkWizTxt_wpMCTdmParametersHeading
            wpTDMParameters.Description = LinkWizTxt_wpMCTdmParametersDescription
            wpMCTdmParameters.Heading = LinkWizTxt_wpMCTdmParametersHeading
            wpMCTdmParameters.Description = LinkWizTxt_wpMCTdmParametersDescription
            wpTDMBackup.Heading = LinkWizTxt_wpTDMBackupHeading
            wpTDMBackup.Description = LinkWizTxt_wpTDMBackupDescription
            XPander1.CaptionText = LinkWizTxt_Xpander1

            TDMViewARA.CaptionSub = LinkWizTxt_TdmViewAraTitle
            ' Padding to 4 plus the current length adds exactly four leading spaces, e.g. a
            ' 10-character caption becomes 14 characters wide.
            TDMViewARA.CaptionSub = TDMViewARA.CaptionSub.PadLeft(4 + TDMViewARA.CaptionSub.Length) 'Used to give some space in the left side 
            RadioView.CaptionSub = ctlRadioInterfaceTxt_RssTitle
            RadioView.CaptionSub = RadioView.CaptionSub.PadLeft(4 + RadioView.CaptionSub.Length)
        Catch e As Exception
            addToLog(e.StackTrace, e.Message)
        End Try


        Try
            ' The read-only flag must be stored before checkWorkingMode runs, because that method
            ' reads it to decide whether to lock pages.
            m_readOnlyMode = p_ReadOnlyMode
            m_encMACAddress = p_encMACAddress
            m_linkPasswordMustbeModified = False

            'Check working mode while in main thread for accessing to MDI menu items states.
            checkWorkingMode()

            'Initial Tooltips attributes of all Pages.
            initialTTCTooltip()

            ' Starts with an empty services table each time the wizard is built.
            m_possibleServicesTable = New Hashtable()

            m_Regional = New CRegional(ManagerName, CompanyNameName)

            AddEvents()
            addARAHandlers()

            IsAccessProduct()

            If ARASupported Then
                ' Calculate RadioView size in ARA wizard page
                With RadioView
                    .Visible = True
                    .Type = RadioViewCtrl.eType.Normal

                    .StartBarColor = Color.LightGreen
                    .BarColor = Color.ForestGreen

                    .BarSize = 44
                    .BarSizeW = 95
                    .LimitBorder = False
                    .LimitColor = Color.MediumSeaGreen
                    Dim bounds As Integer
                    ' The margin is 10 pixels for small screen fonts and 11 otherwise.
                    If IsScreenFontSmall() Then
                        bounds = 10
                    Else
                        bounds = 11
                    End If

                    ' Row height is measured with a fixed 9.75 pt Arial sample string, independent
                    ' of the form's own font.
                    Dim stringSize As SizeF = CreateGraphics().MeasureString("Hello World123", New System.Drawing.Font("Arial", 9.75, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
                    ' Height is one measured text line per item plus the margin, e.g. a 16-pixel
                    ' line with 5 items on a small-font screen gives Round(80) + 10 = 90.
                    .Height = CInt(Math.Round(stringSize.Height * .Items.Count)) + bounds
                    ' The ARA TDM view gets the same width as the radio view so the two line up.
                    TDMViewARA.Width = .Width
                End With
            End If

            ' Columns 1 and 2 carry the local and remote site names, matching the order of the
            ' local and remote PER arrays passed to StartMonitor.
            RadioView.RadioView.Columns(1).Text = CType(Link.LocalSiteReflector, CDeviceReflection).Name
            RadioView.RadioView.Columns(2).Text = CType(Link.RemoteSiteReflector, CDeviceReflection).Name

            RadioView.StartMonitor(pLocalLQ, pRemoteLQ)
            RadioView.Visible = True

            TDMViewARA.BarSize = 90
            TDMViewARA.CaptionRelativePosition = True
            TDMViewARA.Style = LinkQualityCtrl.eStyle.SingleColor
            TDMViewARA.BlendColor1 = Color.LightGreen
            TDMViewARA.BlendColor2 = Color.ForestGreen
            TDMViewARA.LimitBorder = True

            TDMViewARA.Visible = True

            ' On larger screen fonts, the TDM view's small font is shrunk by a factor of 1.25,
            ' e.g. 10 pt becomes 8 pt.
            If Not (IsScreenFontSmall()) Then
                Dim FONT_NAME As String = TTC_FONT_NAME
                TDMViewARA.SmallFont = New Font(FONT_NAME, TDMViewARA.SmallFont.SizeInPoints / 1.25, FontStyle.Regular, GraphicsUnit.Point)
            End If
            If Not LinkManager Is Nothing Then
                ' The initialization interrupt is raised last, after every control is configured,
                ' and only when a LinkManager exists.
                LinkManager.RaiseBLInterrupt(eBLInterruptTypes.eWizardInitialized, Nothing, CType(-1, eCommunityType))
            End If
        Catch e As Exception
            addToLog(e.StackTrace, e.Message)
        End Try

    End Sub


#End Region


#Region "Working Mode and PI special behavior"

    ''' <summary>
    ''' Does nothing unless m_readOnlyMode is True. Each wizard page is handled by name. The ARA
    ''' services page keeps its tab control enabled but disables every tab except ring protection;
    ''' that applies only when TDMJBSupported, otherwise the page falls to the last branch. On the
    ''' DFS page the channel controls and auto-mode children are disabled, while the auto-mode group
    ''' itself stays enabled. The MC services page is left untouched, and every other page is
    ''' disabled as a whole.
    ''' </summary>
    Private Sub checkWorkingMode()
        Try
            Dim ctrl As System.Windows.Forms.Control
            Dim cltTabpage As System.Windows.Forms.TabPage

            If m_readOnlyMode = True Then

                If WizardControl.Controls IsNot Nothing AndAlso WizardControl.Controls.Count > 0 Then
                    For i As Integer = 0 To WizardControl.Controls.Count - 1
                        If TypeOf WizardControl.Controls(i) Is WizardControl.WizardPage Then

                            If WizardControl.Controls(i).Name = wpARAServices.Name AndAlso TDMJBSupported Then

                                tabCtrlService.Enabled = True

                                For Each cltTabpage In tabCtrlService.TabPages

                                    If Not cltTabpage.Name = tbRingProtection.Name Then
                                        cltTabpage.Enabled = False
                                    End If
                                Next

                            ElseIf WizardControl.Controls(i).Name = wpDFSChannels.Name Then

                                For Each ctrl In pnlChannels.Controls
                                    ctrl.Enabled = False
                                Next

                                grpAutoMode.Enabled = True

                                For Each ctrl In grpAutoMode.Controls
                                    ctrl.Enabled = False
                                Next

                            ElseIf WizardControl.Controls(i).Name <> wpMCServices.Name Then

                                WizardControl.Controls(i).Enabled = False

                            End If
                        End If
                    Next
                End If
            End If
        Catch e As Exception
            addToLog(e.StackTrace, e.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The button's error marker is cleared only when the dialog reports a successful change; on
    ''' failure or cancel it keeps its current state.
    ''' </summary>
    Private Sub btnChangeLinkPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeLinkPassword.Click
        Try
            Dim carryOutChangeLinkPassword As Boolean = False

            carryOutChangeLinkPassword = changeLinkPassword()

            If carryOutChangeLinkPassword Then
                setControlError(btnChangeLinkPassword, "")
            End If

        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows frmLinkPassword modally with the adapter, community, an empty password and the
    ''' encrypted MAC, and returns the dialog's success flag. The opened flag is True only while
    ''' ShowDialog blocks, which lets closeLinkPasswordDialog close it from elsewhere. Any exception
    ''' clears the flag and returns False.
    ''' </summary>
    Private Function changeLinkPassword() As Boolean
        Try
            Dim encMAC As String
            Dim Visible As Boolean = True
            Dim ChangedSuccessfully As Boolean = False

            Dim linkPassword, roPassword, rdPassword As String
            rdPassword = ""
            linkPassword = ""
            roPassword = ""
            encMAC = m_encMACAddress

            m_frmLinkPassword = New frmLinkPassword(m_BLCLAdapter, Community, rdPassword, Visible, encMAC)
            m_linkPasswordDialogIsOpened = True
            m_frmLinkPassword.ShowDialog()
            ' The result is read before Dispose, since the form is not used after that point.
            ChangedSuccessfully = m_frmLinkPassword.ChangedSuccessfully
            m_frmLinkPassword.Dispose()
            m_linkPasswordDialogIsOpened = False

            Return ChangedSuccessfully
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
            If m_linkPasswordDialogIsOpened Then
                m_linkPasswordDialogIsOpened = False
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closes the link-password dialog only while it is shown; the flag is cleared first, and
    ''' closing lets ShowDialog in changeLinkPassword return so it can read the result and dispose
    ''' the form.
    ''' </summary>
    Friend Sub closeLinkPasswordDialog()
        Try
            If m_linkPasswordDialogIsOpened Then
                If Not m_frmLinkPassword Is Nothing Then
                    m_linkPasswordDialogIsOpened = False
                    m_frmLinkPassword.Close()
                End If
            End If
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

#End Region

#Region "TTC listview Events Handlers"

    ''' <summary>
    ''' Shows the message last stored by createTTCTooltipMessage; an empty message produces no
    ''' tooltip.
    ''' </summary>
    Private Sub lstTTC_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTTC.MouseHover
        Try
            setTTCTooltip(m_TTCTooltipMessage)
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deactivating on leave hides the tooltip until the next hover reactivates it.
    ''' </summary>
    Private Sub lstTTC_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTTC.MouseLeave
        Try
            toolTipTTC.Active = False
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

#End Region

#Region "TTC tooptip specific manipulation"

    ''' <summary>
    ''' AutomaticDelay 0 makes the tooltip appear without delay. AutoPopDelay is set afterwards
    ''' because assigning AutomaticDelay also resets AutoPopDelay, so the reverse order would lose
    ''' the configured duration.
    ''' </summary>
    Private Sub initialTTCTooltip()
        Try
            toolTipTTC.AutomaticDelay = 0
            toolTipTTC.AutoPopDelay = TTC_TOOLTIP_DURATION
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The TTC state is read from lstTTC.Tag. Transparent-only gives one help text, and full
    ''' support joins the transparent, loop-timed and internal texts with blank lines between them.
    ''' Any other state, or a missing Tag, stores an empty string, so hovering shows nothing.
    ''' </summary>
    Private Sub createTTCTooltipMessage()
        Try
            Dim message As String = ""
            Dim ttcState As eTTCAvailableStates

            If lstTTC.Tag IsNot Nothing Then
                ttcState = CType(lstTTC.Tag, eTTCAvailableStates)
                If ttcState = eTTCAvailableStates.eTTCTransparentOnly Then
                    message = LinkWzdMsg_TTC_HELP_TRANSPARENT
                ElseIf ttcState = eTTCAvailableStates.eTTCFullSupport Then
                    message = LinkWzdMsg_TTC_HELP_TRANSPARENT & _
                                                Environment.NewLine & _
                                                Environment.NewLine & _
                                               LinkWzdMsg_TTC_HELP_LOOP_TIMED & _
                                               Environment.NewLine & _
                                               Environment.NewLine & _
                                               LinkWzdMsg_TTC_HELP_INTERNAL
                End If
            End If
            m_TTCTooltipMessage = message

        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
            m_TTCTooltipMessage = ""
        End Try
    End Sub

    ''' <summary>
    ''' Null or empty messages are ignored, leaving the tooltip inactive.
    ''' </summary>
    Private Sub setTTCTooltip(ByVal p_message As String)
        Try
            If Not p_message Is Nothing AndAlso Not p_message.Equals("") Then
                toolTipTTC.Active = True
                toolTipTTC.SetToolTip(lstTTC, p_message)
            End If
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

#End Region

#Region "TTC listview Construction / Loading"

    ''' <summary>
    ''' True only when ARA is supported, a service is selected, the service is neither the "Ethernet
    ''' only" nor the "None" label, and the product supports TTC. Without ARA the service stays
    ''' empty, so the result is False.
    ''' </summary>
    Private Function isTDMParametersRelevant() As Boolean
        Try
            Dim ret As Boolean = False
            Dim service As String = String.Empty

            If ARASupported Then
                service = cbxARAServices.Text
            End If

            If service IsNot Nothing AndAlso Not service.Equals("") Then
                If service.Equals(genMsg_WmuxEthernetOnly) OrElse service.Equals(WmuxNone) Then
                    ' possible values are "Ethernet only", "None"
                    ret = False
                Else
                    If Not m_pProductID Is Nothing AndAlso m_pProductID.TTCSupported Then
                        ' possible values are integer values in string format
                        ret = True
                    Else
                        ret = False
                    End If
                End If
            End If
            Return ret
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears the list, then adds columns, which fail when there is no product or no TTC support,
    ''' and only then adds items. After items exist, it resets to no option selected, adds radio
    ''' buttons and reads the actual and desired states. A negative translated actual value with
    ''' items present preselects "disable" and marks it as manually checked. The tooltip message is
    ''' rebuilt in every case. If columns fail, resultItems keeps its default False; after an
    ''' exception the function also returns False, since a VB Function without Return yields its
    ''' type's default.
    ''' </summary>
    Private Function buildTTCList() As Boolean
        Try
            Dim resultCols, resultItems As Boolean
            Dim ttcValue As Integer

            lstTTC.clearListview(False)
            resultCols = buildTTCListColumns()
            m_TTCItemManuallyChecked = False
            If resultCols Then
                resultItems = buildTTCListItems()
                If resultItems Then
                    lstTTC.CurrentState = eLinkTTCState.NoOptionSelected
                    lstTTC.AddRadioButtons()

                    'To know what should be the initial state of list options
                    m_TTCActualState = getTTCActualState()
                    'also, to know who are the available states
                    m_TTCDesiredState = getTTCDesiredState()

                    'Update List Control With Actual Values
                    ttcValue = translateTTCActualState(m_TTCActualState)
                    If ttcValue < 0 Then
                        If Not lstTTC.Items Is Nothing AndAlso lstTTC.Items.Count > 0 Then
                            m_TTCItemManuallyChecked = True
                            lstTTC.CurrentState = eLinkTTCState.TTCDisableSelected
                        End If
                    End If
                End If
            End If

            createTTCTooltipMessage()
            Return resultItems
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each site column takes 0.47 of the list width, e.g. 300 pixels gives about 141 each. The
    ''' first column uses TTC_OPTION_COL_RATIO. An empty reflector name falls back to the generic
    ''' local or remote site label.
    ''' </summary>
    Private Function buildTTCListColumns() As Boolean
        Try
            Dim columnHdr1, columnHdr2, ColumnHdr3 As ColumnHeader
            Dim localSiteName, remoteSiteName As String
            Dim isCompleted As Boolean
            Dim ColListwidth As Integer

            localSiteName = genTxt_LocalSite
            remoteSiteName = genTxt_RemoteSite
            isCompleted = False

            If Not (m_pProductID Is Nothing) AndAlso m_pProductID.TTCSupported Then

                If Not CType(LocalSiteReflector, CDeviceReflection).Name.Equals("") Then
                    localSiteName = CType(LocalSiteReflector, CDeviceReflection).Name
                End If
                If Not CType(RemoteSiteReflector, CDeviceReflection).Name.Equals("") Then
                    remoteSiteName = CType(RemoteSiteReflector, CDeviceReflection).Name
                End If

                ColListwidth = lstTTC.Width

                columnHdr1 = New ColumnHeader()
                columnHdr1.Text = ""
                columnHdr1.TextAlign = HorizontalAlignment.Left
                columnHdr1.Width = ColListwidth * TTC_OPTION_COL_RATIO

                columnHdr2 = New ColumnHeader()
                columnHdr2.Text = localSiteName
                columnHdr2.TextAlign = HorizontalAlignment.Left
                columnHdr2.Width = ColListwidth * 0.47

                ColumnHdr3 = New ColumnHeader()
                ColumnHdr3.Text = remoteSiteName
                ColumnHdr3.TextAlign = HorizontalAlignment.Left
                ColumnHdr3.Width = ColListwidth * 0.47

                lstTTC.Columns.AddRange(New ColumnHeader() {columnHdr1, columnHdr2, ColumnHdr3})
                isCompleted = True
            End If
            Return isCompleted
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
            Return False
        End Try
    End Function

#End Region

#Region "Handlers DFS window/ Atten/ Backup/ Hss / Transmit power"

    ''' <summary>
    ''' Returns Yes, meaning proceed, unless the channel list or bandwidth is dirty, the list has
    ''' items, the local site uses ETSI DFS, auto selection is checked, and a checked channel's band
    ''' overlaps 5600–5650. A band is the channel value plus or minus half the bandwidth; with
    ''' bandwidth 20, channel 5595 spans 5585–5605 and warns, while 5590 ends at exactly 5600 and
    ''' does not. The first overlapping channel returns the user's Yes/No answer, and any exception,
    ''' such as non-numeric bandwidth text, yields Yes.
    ''' </summary>
    Private Function HandleWarningForDFSChannelsETSI() As DialogResult
        Try
            If Not (lstAvailableChannels.IsDirty OrElse cmbCBWValues.IsDirty) Then
                Return System.Windows.Forms.DialogResult.Yes
            End If

            If lstAvailableChannels Is Nothing OrElse _
                lstAvailableChannels.Items Is Nothing OrElse _
                lstAvailableChannels.Items.Count <= 0 OrElse _
                Not LocalSiteReflector.DFSType = eDFSType.ETSI Then
                Return System.Windows.Forms.DialogResult.Yes
            End If

            Dim CBWRem As Double = Convert.ToDouble(cmbCBWValues.Text) / 2
            Dim channelValue As Integer

            If chkAutoChannelSelection.Checked = True Then
                For Each lvi As ListViewItem In lstAvailableChannels.Items
                    If lvi.Checked = True Then
                        channelValue = CType(lvi.Tag, CChannelData).ChannelValue
                        If (channelValue + CBWRem > 5600 AndAlso _
                            channelValue - CBWRem < 5650) Then
                            Return MessageBox.Show(WmuxETSIWarningChannels1000, m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        End If
                    End If
                Next
            End If
            Return System.Windows.Forms.DialogResult.Yes
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
            Return System.Windows.Forms.DialogResult.Yes
        End Try

    End Function

#End Region

End Class
