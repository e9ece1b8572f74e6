' Provides a user control for editing a radio link's channel bandwidth and air frequency in two
' modes that share the same two combo boxes and error provider. InitBRSData drives BRS mode, where
' a notation checkbox and pre/post-transition radio buttons choose which frequency list is loaded;
' InitData drives plain mode, which binds the extended transition list and can filter bandwidths
' by range restriction. Each Init detaches its mode's handlers, loads values from the ODU
' reflectors, records initial values and then reattaches the handlers, so loading neither runs the
' handlers nor raises Changed. Hosts then read validity, dirty flags and the value properties.
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports BraveRo
Imports WmuxDALCommon

Public Class ctlBRSConfig

#Region " Class Members "
    Private m_disposed As Boolean  'Flag indicating whether the object has been destroyed
    'Local ODU Reflector
    Private m_localODUReflectorObjRef As CODUReflectionObj
    'Remote ODU Reflector
    Private m_remoteODUReflectorObjRef As CODUReflectionObj
    'Master ODU Reflector
    Private m_masterODUReflectorObjRef As CODUReflectionObj
    Private m_displayedSites As GlobalConsts.eSites  ''Indicates which site Left,Right or Both are currently being discovered
    ''' <summary>
    ''' Taken from the BRSObj of the reflector that matches the displayed site. It supplies the
    ''' extended transition list and the per-bandwidth, per-plan transition lists that fill the
    ''' frequency combo.
    ''' </summary>
    Private m_BRSObj As CBRSObj
    ''' <summary>
    ''' Backs the shadowing Enabled property below. Both validators read this flag rather than the
    ''' base property, so a control disabled through that property always validates as True.
    ''' </summary>
    Private m_isEnabled As Boolean = True
    ''' <summary>
    ''' Set by m_rbtn_CheckedChanged while it swaps the frequency combo's data source, so the BRS
    ''' frequency handler ignores the selection changes that the rebinding causes.
    ''' </summary>
    Private m_isFrequencyUpdating As Boolean = False
    ''' <summary>
    ''' Cleared just before the notation checkbox is reverted after the user declines the
    ''' confirmation dialog. The nested handler call raised by that revert sees False, skips the
    ''' dialogs and resets the flag to True.
    ''' </summary>
    Private m_isUserOperation As Boolean = True
    ''' <summary>
    ''' ReadOnly instance fields, so these localized messages are read once per control, before the
    ''' constructor body runs; they are the texts the error provider shows when validation fails.
    ''' </summary>
    Private ReadOnly INVALID_CBW_VALUE As String = GlobalResource.frmCnfgMilRTMsg_InvalidCBW
    Private ReadOnly INVALID_TRANSITION_PLAN_VALUE As String = GlobalResource.ctlBRSConfigMsg_InvalidPlan
    Private ReadOnly INVALID_FREQUENCY_VALUE As String = GlobalResource.ctlBRSConfigMsg_InvalidFreq

#End Region

#Region " Constructor "

    'Constructor
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Apply the locale culture to the UC current form
        UIMethods.ApplyCultureToForm(Me)

        'Initially not disposed
        m_disposed = False

        'Initialize
        m_lblNotify.Visible = False

        'Set error alignment
        m_epBRSConfig.SetIconAlignment(m_grpBRSNotation, ErrorIconAlignment.MiddleRight)
        ' Icon padding is in pixels between each control and its error icon: 2 for the notation
        ' group and 5 for each combo.
        m_epBRSConfig.SetIconPadding(m_grpBRSNotation, 2)

        'Set error alignment
        m_epBRSConfig.SetIconAlignment(m_cbxFrequency, ErrorIconAlignment.MiddleRight)
        m_epBRSConfig.SetIconPadding(m_cbxFrequency, 5)

        'Set error alignment
        m_epBRSConfig.SetIconAlignment(m_cbxBandwidth, ErrorIconAlignment.MiddleRight)
        m_epBRSConfig.SetIconPadding(m_cbxBandwidth, 5)

        ' With NeverBlink the icon appears steadily whenever SetError receives a non-empty
        ' message, and it disappears when the message is empty.
        m_epBRSConfig.BlinkStyle = ErrorBlinkStyle.NeverBlink
        m_epBRSConfig.BlinkRate = 0
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised by the selection handlers when the matching dirty check is True, and after every pass
    ''' through the notation confirmation dialogs, even when the user cancels. It carries no
    ''' arguments, so listeners re-query the dirty and value properties.
    ''' </summary>
    Public Event Changed()

#Region " BRS Controls "

#Region " Frame Controls "
    ''' <summary>
    ''' Shared by both transition radio buttons. Switching from one to the other raises
    ''' CheckedChanged on each button, so the list is rebuilt for whichever button is checked at
    ''' each call. The bandwidth and notation handlers also call it directly, so the frequency list
    ''' follows the selected bandwidth and plan.
    ''' </summary>
    Private Sub m_rbtn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            CleanBRSErrors()

            ' Set before rebinding so that m_cbxFrequencyBRS_SelectedValueChanged ignores the
            ' selection changes produced by the new DataSource. The Finally block clears the flag
            ' and ends the update even if loading throws.
            m_isFrequencyUpdating = True
            m_cbxFrequency.BeginUpdate()
            If m_rbtnPreTransition.Checked = True Then
                ' The bandwidth combo's SelectedValue is the CBWValue in MHz, passed as text; for
                ' example, 20 becomes "20". When neither radio is checked, the frequency list is
                ' left unchanged.
                InitFrequencyList(m_cbxBandwidth.SelectedValue.ToString, GlobalConsts.eScanParameterType.PLAN_PRE_TRANSITION)
            ElseIf m_rbtnPostTransition.Checked = True Then
                InitFrequencyList(m_cbxBandwidth.SelectedValue.ToString, GlobalConsts.eScanParameterType.PLAN_POST_TRANSITION)
            End If
            ' Changed is raised only when the plan, bandwidth or frequency dirty check is True.
            If IsBRSDirty Then
                RaiseEvent Changed()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_isFrequencyUpdating = False
            m_cbxFrequency.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' BRS-mode frequency handler. It does nothing while m_isFrequencyUpdating is set, so only
    ''' selections made outside a rebind clear the error icons and can raise Changed.
    ''' </summary>
    Private Sub m_cbxFrequencyBRS_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            If Not m_isFrequencyUpdating Then
                CleanBRSErrors()
                If IsFrequencyDirty Then
                    RaiseEvent Changed()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With notation unchecked, this behaves like the plain-mode handler. With notation checked, a
    ''' changed selection of 20 MHz (CBWValue 20) first shows a warning; then the frequency list is
    ''' reloaded for the new bandwidth and current plan through m_rbtn_CheckedChanged, which also
    ''' raises Changed when anything is dirty.
    ''' </summary>
    Private Sub m_cbxBandwidthBRS_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Not m_chkBRSNotation.Checked Then
                CleanBRSErrors()
                If IsCBWDirty Then
                    RaiseEvent Changed()
                End If
            Else
                If IsCBWDirty AndAlso DirectCast(m_cbxBandwidth.SelectedItem, CCBWItemWrapper).CBWValue = 20 Then
                    MessageBox.Show(GlobalConsts.ChangeTo20MHzAtBrsNotation, GlobalResource.ctlBRSConfigMsg_Configuration, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                m_rbtn_CheckedChanged(sender, e)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation on each user toggle of the notation checkbox. Checking enables the
    ''' plan group and either reloads the checked plan's list or empties the frequency combo.
    ''' Unchecking restores the extended transition list and selects the local ODU's current
    ''' frequency. A No answer flips the checkbox back with m_isUserOperation cleared, so the
    ''' re-entrant call does nothing.
    ''' </summary>
    Private Sub m_chkBRSNotation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Me.m_isUserOperation Then
                Dim dlgResult As DialogResult

                If m_chkBRSNotation.Checked Then

                    ' A different warning text is shown when the selected bandwidth is 20 MHz;
                    ' both variants take a Yes/No answer.
                    If DirectCast(m_cbxBandwidth.SelectedItem, CCBWItemWrapper).CBWValue = 20 Then
                        'Message to alert user if BW is set to 20MHz
                        dlgResult = MessageBox.Show(GlobalConsts.ChangeToBrsNotation20MHz, GlobalResource.ctlBRSConfigMsg_Configuration, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    Else
                        dlgResult = MessageBox.Show(GlobalConsts.ChangeToBrsNotation, GlobalResource.ctlBRSConfigMsg_Configuration, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    End If

                    If dlgResult = DialogResult.Yes Then
                        'Go on
                        m_grpBRSNotation.Enabled = m_chkBRSNotation.Checked
                        ' With no plan chosen yet there is no list to load, so the frequency combo
                        ' is unbound and blanked. ValidateBRSControl then reports the missing plan
                        ' before it reports the missing frequency.
                        If Not (m_rbtnPreTransition.Checked OrElse m_rbtnPostTransition.Checked) Then
                            Me.m_cbxFrequency.ValueMember = Nothing
                            m_cbxFrequency.Text = String.Empty
                            m_cbxFrequency.DataSource = Nothing
                        Else
                            m_rbtn_CheckedChanged(sender, e)
                        End If

                    Else
                        'Cancel
                        Me.m_isUserOperation = False
                        ' Setting Checked here raises CheckedChanged again synchronously; with
                        ' m_isUserOperation False, that nested call only restores the flag.
                        Me.m_chkBRSNotation.Checked = Not Me.m_chkBRSNotation.Checked
                    End If
                Else
                    dlgResult = MessageBox.Show(GlobalConsts.ChangeToNonBrsNotation, GlobalResource.ctlBRSConfigMsg_Configuration, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

                    If dlgResult = DialogResult.Yes Then
                        'Go on
                        m_grpBRSNotation.Enabled = m_chkBRSNotation.Checked
                        'Init frequency list
                        m_cbxFrequency.DisplayMember = "BandDisplayValue"
                        m_cbxFrequency.ValueMember = "BandValue"
                        ' Unchecked notation corresponds to PLAN_ALL, which uses the same extended
                        ' list that InitBRSData binds for that plan.
                        m_cbxFrequency.DataSource = m_BRSObj.ExtTransitionList
                        If Not (m_localODUReflectorObjRef Is Nothing) Then
                            ' When the local ODU's frequency is not among the items, setting
                            ' SelectedValue leaves no item selected.
                            m_cbxFrequency.SelectedValue = m_localODUReflectorObjRef.CurrentAirFrequency
                        End If
                    Else
                        'Cancel
                        Me.m_isUserOperation = False
                        Me.m_chkBRSNotation.Checked = Not Me.m_chkBRSNotation.Checked
                    End If
                End If
                'Dirty event was raised
                RaiseEvent Changed()
            Else
                If Not Me.m_isUserOperation Then
                    Me.m_isUserOperation = True
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Attaches the BRS-mode handlers. InitBRSData calls this last, after the controls are loaded,
    ''' and calls RemoveBRSEvents first, so loading triggers no dialogs or Changed events.
    ''' </summary>
    Private Sub AddBRSEvents()
        Try
            AddHandler m_rbtnPreTransition.CheckedChanged, AddressOf Me.m_rbtn_CheckedChanged
            AddHandler m_rbtnPostTransition.CheckedChanged, AddressOf Me.m_rbtn_CheckedChanged
            AddHandler m_cbxBandwidth.SelectedValueChanged, AddressOf Me.m_cbxBandwidthBRS_SelectedValueChanged
            AddHandler m_cbxFrequency.SelectedValueChanged, AddressOf Me.m_cbxFrequencyBRS_SelectedValueChanged
            AddHandler m_chkBRSNotation.CheckedChanged, AddressOf Me.m_chkBRSNotation_CheckedChanged
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removing a handler that is not attached has no effect, so InitBRSData can call this on its
    ''' first use.
    ''' </summary>
    Private Sub RemoveBRSEvents()
        Try
            RemoveHandler m_rbtnPreTransition.CheckedChanged, AddressOf Me.m_rbtn_CheckedChanged
            RemoveHandler m_rbtnPostTransition.CheckedChanged, AddressOf Me.m_rbtn_CheckedChanged
            RemoveHandler m_cbxBandwidth.SelectedValueChanged, AddressOf Me.m_cbxBandwidthBRS_SelectedValueChanged
            RemoveHandler m_cbxFrequency.SelectedValueChanged, AddressOf Me.m_cbxFrequencyBRS_SelectedValueChanged
            RemoveHandler m_chkBRSNotation.CheckedChanged, AddressOf Me.m_chkBRSNotation_CheckedChanged
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the displayed site's available bandwidth list, current bandwidth, air frequency and
    ''' band plan into the ByRef arguments. For both sites, the list is the master reflector's
    ''' intersection of the local and remote lists, and the values come from the master. The outputs
    ''' are written and True is returned only when the list has at least one entry; otherwise the
    ''' arguments keep the caller's values.
    ''' </summary>
    Private Function LoadODUValues(ByRef p_currentCBWValue As Integer, ByRef p_currentFreqValue As Integer, ByRef p_bandPlan As Integer, ByRef p_CWBValues As List(Of CCBWItemWrapper)) As Boolean
        Try
            LoadODUValues = False
            Dim cbwValue As Integer = 0
            Dim freqValue As Integer = 0

            Dim cbwList As List(Of CCBWItemWrapper) = Nothing
            Dim l_bandPlan As Integer = 0
            Dim curFreq As Integer = 0

            ' A site value outside the three handled cases, or a missing master in the both-sites
            ' case, leaves cbwList Nothing, so the function returns False.
            Select Case m_displayedSites
                Case GlobalConsts.eSites.DISPLAY_SITES_BOTH

                    If Not (m_masterODUReflectorObjRef Is Nothing) Then
                        ''' If the displayed site is MODEM creation - Choose the intersection of the CBW arrays of the local and the remote ODUs.
                        cbwList = m_masterODUReflectorObjRef.intersectCBWArrays(m_localODUReflectorObjRef.AvailableChannelBandwidths, m_remoteODUReflectorObjRef.AvailableChannelBandwidths)
                        cbwValue = m_masterODUReflectorObjRef.CurrentChannelBandwidthValue()
                        curFreq = m_masterODUReflectorObjRef.CurrentAirFrequency()
                        l_bandPlan = m_masterODUReflectorObjRef.AirBandPlan()
                    End If
                Case GlobalConsts.eSites.DISPLAY_LEFT_SITE
                    cbwList = m_localODUReflectorObjRef.AvailableChannelBandwidths
                    cbwValue = m_localODUReflectorObjRef.CurrentChannelBandwidthValue()
                    curFreq = m_localODUReflectorObjRef.CurrentAirFrequency()
                    l_bandPlan = m_localODUReflectorObjRef.AirBandPlan()
                Case GlobalConsts.eSites.DISPLAY_RIGHT_SITE
                    cbwList = m_remoteODUReflectorObjRef.AvailableChannelBandwidths
                    cbwValue = m_remoteODUReflectorObjRef.CurrentChannelBandwidthValue()
                    curFreq = m_remoteODUReflectorObjRef.CurrentAirFrequency()
                    l_bandPlan = m_remoteODUReflectorObjRef.AirBandPlan()
            End Select

            ' Convert Hertz to MHz
            cbwValue = cbwValue / 1000

            ' Set data
            If cbwList IsNot Nothing AndAlso cbwList.Count > 0 Then
                ' The reflector's bandwidth was divided by 1000 just above; for example, 20000
                ' becomes 20, which is the unit of the combo's CBWValue. The CBWValue property
                ' multiplies by 1000 to undo this.
                p_currentCBWValue = cbwValue
                p_currentFreqValue = curFreq
                p_bandPlan = l_bandPlan
                p_CWBValues = cbwList
                LoadODUValues = True
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            LoadODUValues = False
        End Try
    End Function

    ''' <summary>
    ''' Checks bandwidth, then plan, then frequency, and stops at the first failure, putting that
    ''' message on the failing control's error icon, so at most one new error shows per call. An
    ''' unbound combo or a bound combo with empty text fails. The plan check applies only while
    ''' notation is checked.
    ''' </summary>
    Private Function ValidateBRSControl() As Boolean
        Try
            ValidateBRSControl = True

            'Check if enabled
            If Me.Enabled Then

                'Cbw
                If m_cbxBandwidth.DataSource Is Nothing OrElse m_cbxBandwidth.Text = String.Empty Then
                    m_epBRSConfig.SetError(m_cbxBandwidth, INVALID_CBW_VALUE)
                    ValidateBRSControl = False
                    Exit Function
                End If

                'BRS Notation
                If m_chkBRSNotation.Checked AndAlso Not (m_rbtnPreTransition.Checked OrElse m_rbtnPostTransition.Checked) Then
                    m_epBRSConfig.SetError(m_grpBRSNotation, INVALID_TRANSITION_PLAN_VALUE)
                    ValidateBRSControl = False
                    Exit Function
                End If

                'Freq
                If m_cbxFrequency.DataSource Is Nothing OrElse m_cbxFrequency.Text = String.Empty Then
                    m_epBRSConfig.SetError(m_cbxFrequency, INVALID_FREQUENCY_VALUE)
                    ValidateBRSControl = False
                    Exit Function
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ValidateBRSControl = False
        End Try
    End Function

    ''' <summary>
    ''' Clears all three BRS error icons; the selection handlers call it so stale messages disappear
    ''' as soon as the user changes something.
    ''' </summary>
    Private Sub CleanBRSErrors()
        Try
            m_epBRSConfig.SetError(m_cbxBandwidth, "")
            m_epBRSConfig.SetError(m_grpBRSNotation, "")
            m_epBRSConfig.SetError(m_cbxFrequency, "")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecks the notation controls and unbinds both combos before InitBRSData rebuilds them. It
    ''' runs while the handlers are detached, so unchecking the notation box here shows no dialog.
    ''' </summary>
    Private Sub CleanControls()
        Try
            'Clean controls
            m_rbtnPreTransition.Checked = False
            m_rbtnPostTransition.Checked = False
            m_chkBRSNotation.Checked = False
            m_cbxBandwidth.DataSource = Nothing
            m_cbxBandwidth.Text = String.Empty
            m_cbxFrequency.DataSource = Nothing
            m_cbxFrequency.Text = String.Empty
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the controls with the ODU values to decide whether InitBRSData must rebuild them.
    ''' An empty combo's SelectedValue converts to 0, so on first load a current bandwidth of 20
    ''' gives 0 &lt;&gt; 20 and triggers a rebuild. For PLAN_ALL the controls match only with
    ''' notation unchecked; for pre/post they match only with notation and the matching radio
    ''' checked. Any exception counts as changed.
    ''' </summary>
    Private Function IsChanged(ByVal p_currentCBW As Integer, ByVal p_currentFreq As Integer, ByVal p_currentBandPlan As Integer) As Boolean
        Try
            IsChanged = False
            'CBW
            If CInt(m_cbxBandwidth.SelectedValue) <> p_currentCBW Then
                IsChanged = True
            End If
            If IsChanged = True Then
                Exit Function
            End If

            'Radio buttons
            Select Case p_currentBandPlan
                'Pre-transition
                Case GlobalConsts.eScanParameterType.PLAN_PRE_TRANSITION
                    IsChanged = Not (m_chkBRSNotation.Checked AndAlso m_rbtnPreTransition.Checked)
                'Post-transition
                Case GlobalConsts.eScanParameterType.PLAN_POST_TRANSITION
                    IsChanged = Not (m_chkBRSNotation.Checked AndAlso m_rbtnPostTransition.Checked)
                'All
                Case GlobalConsts.eScanParameterType.PLAN_ALL
                    IsChanged = Not m_chkBRSNotation.Checked
            End Select
            ' Any other plan code, such as the legacy plan, leaves IsChanged False at this point,
            ' so only the bandwidth and frequency comparisons decide.
            If IsChanged = True Then
                Exit Function
            End If

            'Frequency list
            If CInt(m_cbxFrequency.SelectedValue) <> p_currentFreq Then
                IsChanged = True
                Exit Function
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            IsChanged = True
        End Try
    End Function

    ''' <summary>
    ''' Loads the frequency combo with the BRSObj's transition list for the given bandwidth text and
    ''' plan code, passing the code as its decimal text. PLAN_ALL is skipped and leaves the combo as
    ''' it is. A Nothing list only blanks the text and keeps the previous data source.
    ''' </summary>
    Private Sub InitFrequencyList(ByVal p_currentCBW As String, ByVal p_currentBandPlan As Integer)
        Try
            'All Plans
            If p_currentBandPlan <> GlobalConsts.eScanParameterType.PLAN_ALL Then
                Dim freqList As CBRSFreqItem()
                freqList = m_BRSObj.GetTransitionList(p_currentCBW, p_currentBandPlan.ToString)
                If Not (freqList Is Nothing) Then
                    m_cbxFrequency.DisplayMember = "BandDisplayValue"
                    m_cbxFrequency.ValueMember = "BandValue"
                    m_cbxFrequency.DataSource = freqList
                Else
                    m_cbxFrequency.Text = String.Empty
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the available bandwidths with CBWBRSName as display text, selects the current value in
    ''' MHz and records the shown text as the combo's initial value. InitCBWList is the plain-mode
    ''' twin and differs only in displaying CBWName.
    ''' </summary>
    Private Sub InitCBWListBRS(ByVal p_cbwValues As List(Of CCBWItemWrapper), ByVal p_currentCBW As Integer)
        Try
            m_cbxBandwidth.DisplayMember = "CBWBRSName"
            m_cbxBandwidth.ValueMember = "CBWValue"
            m_cbxBandwidth.DataSource = p_cbwValues
            m_cbxBandwidth.SelectedValue = p_currentCBW
            m_cbxBandwidth.updateInitialValue(m_cbxBandwidth.Text)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the bandwidth is not available at the master's current external pulse type
    ''' for the given sites, and in that case shows the restriction icon. AddCbwRestrictionIcon
    ''' clears the panel first, so several restricted bandwidths still leave one icon. If an
    ''' exception occurs, the function falls through and returns False.
    ''' </summary>
    Private Function IsCbwRestricted(ByVal p_CBWValue As Integer, ByVal p_checkSite As GlobalConsts.eSites) As Boolean
        Dim l_isRestricted As Boolean
        Try
            l_isRestricted = False

            If Not IsCbwAvilableInCurrentRange(p_CBWValue, WmuxBusinessLogic.Link.MasterSiteReflector.HSSState.ExternalPulseType, p_checkSite) Then
                l_isRestricted = True
                AddCbwRestrictionIcon()
            End If

            Return l_isRestricted
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Maps product support for Enchance5MHzSupported to the sites whose bandwidths get checked:
    ''' both products give DISPLAY_SITES_BOTH, only local gives DISPLAY_LEFT_SITE, only remote gives
    ''' DISPLAY_RIGHT_SITE, and neither or an exception gives DISPLAY_SITES_NONE, which the
    ''' plain-mode loader treats as no filtering.
    ''' </summary>
    Private Function CbwRestrictionSites() As GlobalConsts.eSites
        Dim l_restrcitedSites As GlobalConsts.eSites
        Try
            'Generally if CBW restriciton exists, there is no restriction site
            l_restrcitedSites = GlobalConsts.eSites.DISPLAY_SITES_NONE

            Dim localSupport As Boolean = CType(WmuxBusinessLogic.Link.LocalProductId, WmuxBusinessLogic.CProductID2000).Enchance5MHzSupported
            Dim remoteSupport As Boolean = CType(WmuxBusinessLogic.Link.RemoteProductId, WmuxBusinessLogic.CProductID2000).Enchance5MHzSupported

            If localSupport AndAlso remoteSupport Then

                l_restrcitedSites = GlobalConsts.eSites.DISPLAY_SITES_BOTH
            ElseIf CType(WmuxBusinessLogic.Link.LocalProductId, WmuxBusinessLogic.CProductID2000).Enchance5MHzSupported Then
                l_restrcitedSites = GlobalConsts.eSites.DISPLAY_LEFT_SITE
            ElseIf CType(WmuxBusinessLogic.Link.RemoteProductId, WmuxBusinessLogic.CProductID2000).Enchance5MHzSupported Then
                l_restrcitedSites = GlobalConsts.eSites.DISPLAY_RIGHT_SITE
            End If

            Return l_restrcitedSites
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return GlobalConsts.eSites.DISPLAY_SITES_NONE
        End Try

    End Function

    ''' <summary>
    ''' Asks each checked site's HSS state whether the bandwidth and pulse type combination is
    ''' available. For both sites the answers are combined with And, which evaluates both calls, so
    ''' the result is True only if each site allows it. Any other site value returns the default
    ''' True.
    ''' </summary>
    Private Function IsCbwAvilableInCurrentRange(ByVal p_desiredCbw As Integer, ByVal l_currentRfp As GlobalConsts.eHSSExtPulseTypes, ByVal p_checkSite As GlobalConsts.eSites) As Boolean

        ''Default value: true (if don't have any restriction - the desired CBW should be enabled)
        Dim l_isCbwAvailable As Boolean = True

        Select Case p_checkSite
            Case GlobalConsts.eSites.DISPLAY_LEFT_SITE
                l_isCbwAvailable = WmuxBusinessLogic.Link.LocalSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(p_desiredCbw, l_currentRfp)
            Case GlobalConsts.eSites.DISPLAY_RIGHT_SITE
                l_isCbwAvailable = WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(p_desiredCbw, l_currentRfp)
            Case GlobalConsts.eSites.DISPLAY_SITES_BOTH
                l_isCbwAvailable = WmuxBusinessLogic.Link.LocalSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(p_desiredCbw, l_currentRfp) And WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(p_desiredCbw, l_currentRfp)
        End Select

        Return l_isCbwAvailable
    End Function

    ''' <summary>
    ''' Replaces any existing icon with one recommendation notification. Its tooltip formats the
    ''' master link distance in kilometres rounded to one decimal; for example, 12345 m gives 12.3.
    ''' A distance of zero or less leaves 0 in the text.
    ''' </summary>
    Private Sub AddCbwRestrictionIcon()
        RemoveCbwRestrictionIcon()

        Dim l_rangeRestriction As Decimal = 0

        Dim cbwNotification As New CLabelNotify(True)
        cbwNotification.NotificatinIcon = GlobalConsts.eNotifyIcon.RECOMMENDATION
        Dim linkDistanceInMeter As Integer = WmuxBusinessLogic.Link.MasterSiteReflector.LinkDistance
        If linkDistanceInMeter > 0 Then
            l_rangeRestriction = Decimal.Round(CDec(linkDistanceInMeter / 1000), 1)
        End If


        cbwNotification.TooltipText = String.Format(GlobalResource.cbwRangeRestriction, l_rangeRestriction)
        cbwNotification.Dock = DockStyle.Fill
        pnlCbwRestIcon.Controls.Add(cbwNotification)
    End Sub

    Private Sub RemoveCbwRestrictionIcon()
        ' Disposing a child control removes it from the panel's collection, so the loop runs from
        ' the last index downward to keep the remaining indexes valid.
        For ctrlIndex As Int32 = pnlCbwRestIcon.Controls.Count - 1 To 0 Step -1
            pnlCbwRestIcon.Controls(ctrlIndex).Dispose()
        Next
        ' Clear runs only when something is still left after disposal.
        If pnlCbwRestIcon.Controls.Count > 0 Then
            pnlCbwRestIcon.Controls.Clear()
        End If
    End Sub

#End Region

#Region " Interface "

    ''' <summary>
    ''' Entry point for BRS mode. Detaches the BRS handlers, stores the reflectors and site, takes
    ''' BRSObj from the reflector the site needs, picks the master and loads the ODU values. The
    ''' controls are rebuilt only when IsChanged reports a difference, but the frequency is always
    ''' reselected and its initial value recorded before the handlers are reattached. Returns False
    ''' for a missing required reflector, an empty bandwidth list or an exception.
    ''' </summary>
    Public Function InitBRSData(ByRef p_localODUReflectionObjRef As CODUReflectionObj, ByRef p_remoteODUReflectionObjRef As CODUReflectionObj, ByVal p_displayedSites As GlobalConsts.eSites) As Boolean
        Try
            InitBRSData = True

            'BandWidth
            Dim cbwCurValue As Integer = 0

            Dim freqCurValue As Integer = 0

            'BRS Notation
            Dim l_bandPlan As Integer

            'Frequency list
            Dim brsFrequencyList As CBRSFreqItem()

            'BandWidth list
            Dim cbwValues As New List(Of CCBWItemWrapper)

            RemoveBRSEvents()

            'Save object references
            m_localODUReflectorObjRef = p_localODUReflectionObjRef
            m_remoteODUReflectorObjRef = p_remoteODUReflectionObjRef

            'Save displayed site
            m_displayedSites = CType(p_displayedSites, GlobalConsts.eSites)

            'clean errors
            CleanBRSErrors()

            Select Case m_displayedSites
                Case GlobalConsts.eSites.DISPLAY_SITES_BOTH

                    ' An early Return here skips AddBRSEvents, so the BRS handlers stay detached
                    ' until a later call reaches the end.
                    If (m_localODUReflectorObjRef Is Nothing OrElse m_remoteODUReflectorObjRef Is Nothing) Then
                        Return False
                    End If

                    m_BRSObj = m_localODUReflectorObjRef.BRSObj

                Case GlobalConsts.eSites.DISPLAY_LEFT_SITE

                    If (m_localODUReflectorObjRef Is Nothing) Then
                        Return False
                    End If

                    m_BRSObj = m_localODUReflectorObjRef.BRSObj

                Case GlobalConsts.eSites.DISPLAY_RIGHT_SITE

                    If (m_remoteODUReflectorObjRef Is Nothing) Then
                        Return False
                    End If

                    m_BRSObj = m_remoteODUReflectorObjRef.BRSObj

            End Select

            ' A MasterCommunityType matching neither community type leaves the previous master in
            ' place.
            If m_localODUReflectorObjRef.MasterCommunityType = CType(GlobalConsts.eCommunityType.eLocalSiteCommunityType, Integer) Then
                m_masterODUReflectorObjRef = m_localODUReflectorObjRef
            ElseIf m_localODUReflectorObjRef.MasterCommunityType = CType(GlobalConsts.eCommunityType.eRemoteSiteCommunityType, Integer) Then
                m_masterODUReflectorObjRef = m_remoteODUReflectorObjRef
            End If

            ''Load ODUs data
            InitBRSData = LoadODUValues(cbwCurValue, freqCurValue, l_bandPlan, cbwValues)
            ' When the controls already match the ODU values, the rebuild below is skipped and the
            ' existing bindings stay; only the frequency reselection after End If still runs.
            If InitBRSData AndAlso IsChanged(cbwCurValue, freqCurValue, l_bandPlan) Then

                'Clean controls
                CleanControls()
                'Init band with control
                InitCBWListBRS(cbwValues, cbwCurValue)

                ' Each plan sets both the checked states and the recorded initial values, so the
                ' recorded state matches what is displayed. A legacy plan checks the notation box
                ' but neither radio, so ValidateBRSControl reports a missing plan until one is
                ' chosen, and BandPlan returns 0 in that state.
                Select Case l_bandPlan
                    ' With notation unchecked, the plan group is disabled and the extended
                    ' transition list is bound without regard to bandwidth.
                    Case GlobalConsts.eScanParameterType.PLAN_ALL
                        m_grpBRSNotation.Enabled = False
                        m_rbtnPreTransition.UpdateInitialValue(False)
                        m_rbtnPostTransition.UpdateInitialValue(False)
                        m_chkBRSNotation.UpdateInitialValue(False)

                        'BRS Frequency list
                        m_cbxFrequency.DisplayMember = "BandDisplayValue"
                        m_cbxFrequency.ValueMember = "BandValue"
                        m_cbxFrequency.DataSource = m_BRSObj.ExtTransitionList
                    Case GlobalConsts.eScanParameterType.PLAN_PRE_TRANSITION
                        'Frequency list
                        m_grpBRSNotation.Enabled = True
                        ' Checked is set while the BRS handlers are detached, so no
                        ' confirmation dialog or Changed event fires during init.
                        m_chkBRSNotation.Checked = True
                        m_rbtnPreTransition.Checked = True
                        m_rbtnPreTransition.UpdateInitialValue(True)
                        m_rbtnPostTransition.UpdateInitialValue(False)
                        m_chkBRSNotation.UpdateInitialValue(True)

                        InitFrequencyList(cbwCurValue.ToString, GlobalConsts.eScanParameterType.PLAN_PRE_TRANSITION)
                    Case GlobalConsts.eScanParameterType.PLAN_POST_TRANSITION
                        'Frequency list
                        m_grpBRSNotation.Enabled = True
                        m_chkBRSNotation.Checked = True
                        m_rbtnPostTransition.Checked = True
                        m_rbtnPreTransition.UpdateInitialValue(False)
                        m_rbtnPostTransition.UpdateInitialValue(True)
                        m_chkBRSNotation.UpdateInitialValue(True)

                        InitFrequencyList(cbwCurValue.ToString, GlobalConsts.eScanParameterType.PLAN_POST_TRANSITION)
                    Case Else
                        'Legacy band plan
                        m_grpBRSNotation.Enabled = True
                        m_chkBRSNotation.Checked = True
                        m_rbtnPreTransition.UpdateInitialValue(False)
                        m_rbtnPostTransition.UpdateInitialValue(False)
                        m_chkBRSNotation.UpdateInitialValue(True)

                        'Frequency list
                        InitFrequencyList(cbwCurValue.ToString, GlobalConsts.eScanParameterType.PLAN_LEGACY)

                End Select


            End If

            ' Selects the ODU's current frequency. When that frequency is not among the items,
            ' SelectedValue reads back Nothing, and a placeholder item built from an empty name
            ' and 0 is appended and selected, so the combo shows that entry instead.
            If m_cbxFrequency.DataSource IsNot Nothing Then
                m_cbxFrequency.SelectedValue = freqCurValue
                If m_cbxFrequency.SelectedValue Is Nothing Then
                    'frequency currently not supported
                    'disply additional field which contains current frequency
                    brsFrequencyList = CType(m_cbxFrequency.DataSource, CBRSFreqItem())
                    ' ReDim Preserve with the old Length as the new upper bound adds exactly one
                    ' element: a 5-item array with indexes 0 to 4 becomes 6 items, and index 5
                    ' receives the placeholder. The result is a new array, which is then rebound.
                    ReDim Preserve brsFrequencyList(brsFrequencyList.Length)
                    brsFrequencyList(brsFrequencyList.Length - 1) = New CBRSFreqItem("", 0)
                    m_cbxFrequency.DisplayMember = "BandDisplayValue"
                    m_cbxFrequency.ValueMember = "BandValue"
                    m_cbxFrequency.DataSource = brsFrequencyList
                    m_cbxFrequency.SelectedIndex = brsFrequencyList.Length - 1
                End If
            End If

            ' Records the displayed frequency text as the combo's initial value for later
            ' IsFrequencyDirty checks; a Nothing text is recorded as an empty string.
            If Not (m_cbxFrequency.Text Is Nothing) Then
                'UPDATE INITIAL VALUE
                m_cbxFrequency.updateInitialValue(m_cbxFrequency.Text)
            Else
                m_cbxFrequency.updateInitialValue(String.Empty)
            End If

            'Add events
            AddBRSEvents()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            InitBRSData = False
        End Try
    End Function

    ''' <summary>
    ''' Lets a host re-record the current bandwidth text as its initial value without reloading from
    ''' the ODU; the two methods below do the same for the plan and the frequency.
    ''' </summary>
    Public Sub UpdateCBWInitialValue()
        Try
            m_cbxBandwidth.updateInitialValue(m_cbxBandwidth.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' With notation checked, the checked radio is recorded as True and the other as False, or both
    ''' as False when neither is checked. With notation unchecked, the checkbox and both radios are
    ''' all recorded as False.
    ''' </summary>
    Public Sub UpdateBandPlanInitialValue()
        Try
            If m_chkBRSNotation.Checked Then
                m_chkBRSNotation.UpdateInitialValue(m_chkBRSNotation.Checked)
                If (m_rbtnPreTransition.Checked) Then
                    m_rbtnPreTransition.UpdateInitialValue(m_rbtnPreTransition.Checked)
                    m_rbtnPostTransition.UpdateInitialValue(Not m_rbtnPreTransition.Checked)
                ElseIf (m_rbtnPostTransition.Checked) Then
                    m_rbtnPreTransition.UpdateInitialValue(Not m_rbtnPostTransition.Checked)
                    m_rbtnPostTransition.UpdateInitialValue(m_rbtnPostTransition.Checked)
                Else
                    m_rbtnPreTransition.UpdateInitialValue(False)
                    m_rbtnPostTransition.UpdateInitialValue(False)
                End If
            Else
                m_chkBRSNotation.UpdateInitialValue(m_chkBRSNotation.Checked)
                m_rbtnPreTransition.UpdateInitialValue(m_chkBRSNotation.Checked)
                m_rbtnPostTransition.UpdateInitialValue(m_chkBRSNotation.Checked)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub UpdateAirFrequencyInitialValue()
        Try
            m_cbxFrequency.updateInitialValue(m_cbxFrequency.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Convert.ToInt32 turns a Nothing selection into 0, and an exception exits with the unassigned
    ''' return value, which is also 0.
    ''' </summary>
    Public ReadOnly Property AirFrequency() As Integer
        Get
            Try
                AirFrequency = Convert.ToInt32(m_cbxFrequency.SelectedValue)
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Exit Property
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Scales the selected MHz value back up by 1000, reversing the division applied when the ODU
    ''' value was loaded; for example, 20 gives 20000, and no selection gives 0.
    ''' </summary>
    Public ReadOnly Property CBWValue() As Integer
        Get
            Try
                CBWValue = Convert.ToInt32(m_cbxBandwidth.SelectedValue) * 1000
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Exit Property
            End Try
        End Get
    End Property

    Public ReadOnly Property CBWDisplayValue() As String
        Get
            Try
                CBWDisplayValue = m_cbxBandwidth.Text
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                CBWDisplayValue = String.Empty
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Maps the controls to a plan code: unchecked notation gives PLAN_ALL; otherwise the checked
    ''' radio's plan is returned. With notation checked and no radio checked, no branch assigns a
    ''' value and the property returns 0.
    ''' </summary>
    Public ReadOnly Property BandPlan() As Integer
        Get
            Try
                If Not m_chkBRSNotation.Checked Then
                    ' BRS Notation is not checked
                    BandPlan = GlobalConsts.eScanParameterType.PLAN_ALL
                ElseIf m_rbtnPreTransition.Checked Then
                    ' Pre-transition is checked
                    BandPlan = GlobalConsts.eScanParameterType.PLAN_PRE_TRANSITION
                ElseIf m_rbtnPostTransition.Checked Then
                    ' Post-transition is checked
                    BandPlan = GlobalConsts.eScanParameterType.PLAN_POST_TRANSITION
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' True when any of the three dirty checks is True; the plain-mode IsDirty below leaves the
    ''' plan out.
    ''' </summary>
    Public ReadOnly Property IsBRSDirty() As Boolean
        Get
            IsBRSDirty = False
            If IsBandPlanDirty OrElse IsCBWDirty OrElse IsFrequencyDirty Then
                IsBRSDirty = True
            End If
        End Get
    End Property

    Public ReadOnly Property IsCBWDirty() As Boolean
        Get
            IsCBWDirty = m_cbxBandwidth.IsDirty()
        End Get
    End Property

    ''' <summary>
    ''' Radio dirtiness counts only while notation is checked, so radio states left over under
    ''' unchecked notation never make the plan dirty.
    ''' </summary>
    Public ReadOnly Property IsBandPlanDirty() As Boolean
        Get
            IsBandPlanDirty = m_chkBRSNotation.IsDirty OrElse ((m_chkBRSNotation.Checked) AndAlso (m_rbtnPreTransition.IsDirty OrElse m_rbtnPostTransition.IsDirty))
        End Get
    End Property

    Public ReadOnly Property IsFrequencyDirty() As Boolean
        Get
            IsFrequencyDirty = m_cbxFrequency.IsDirty
        End Get
    End Property

    ''' <summary>
    ''' Values that GlobalMethods.IsStringValueEmpty reports as empty are ignored, and the current
    ''' caption stays.
    ''' </summary>
    Public WriteOnly Property GroupText() As String
        Set(ByVal value As String)

            If GlobalMethods.IsStringValueEmpty(value) = True Then
                Exit Property
            End If

            m_grpBRSSettings.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Validation also shows the error icon for the first failing field, so reading this property
    ''' has a visible effect.
    ''' </summary>
    Public ReadOnly Property IsBRSValid() As Boolean
        Get
            IsBRSValid = ValidateBRSControl()
        End Get
    End Property

    Public WriteOnly Property NotificationLabelText() As String
        Set(ByVal value As String)
            m_lblNotify.Text = value
        End Set
    End Property

    Public Property NotificationLabelVisible() As Boolean
        Get
            NotificationLabelVisible = m_lblNotify.Visible
        End Get
        Set(ByVal value As Boolean)
            m_lblNotify.Visible = value
        End Set
    End Property

    Public WriteOnly Property NotificationIcon() As GlobalConsts.eNotifyIcon

        Set(ByVal Value As GlobalConsts.eNotifyIcon)
            m_lblNotify.NotificatinIcon = Value
        End Set

    End Property

    ''' <summary>
    ''' Shadows Control.Enabled without calling the base setter: it enables or disables each direct
    ''' non-Label child of the settings group and stores the flag the validators read. When
    ''' enabling, the notation group follows the notation checkbox instead of being enabled
    ''' outright.
    ''' </summary>
    Public Overloads Property Enabled() As Boolean
        Get
            Return m_isEnabled
        End Get
        Set(ByVal value As Boolean)
            For Each l_control As Control In m_grpBRSSettings.Controls
                If Not (TypeOf l_control Is System.Windows.Forms.Label) Then
                    l_control.Enabled = value
                End If
            Next
            'no need to call the base class enabled
            If value Then
                'Update frequency group
                Me.m_grpBRSNotation.Enabled = Me.m_chkBRSNotation.Checked
            End If
            m_isEnabled = value

        End Set
    End Property


#End Region

#End Region

#Region " BR Controls "

#Region " Interface "
    ''' <summary>
    ''' Entry point for plain mode, mirroring InitBRSData with the plain handlers. It binds the
    ''' bandwidths from the three-argument LoadODUValues and, when the controls differ from the ODU,
    ''' binds the extended transition list for the frequency. The same placeholder logic runs when
    ''' the current frequency is not in the list, and the result follows the same rules as in
    ''' InitBRSData.
    ''' </summary>
    Public Function InitData(ByRef p_localODUReflectionObjRef As CODUReflectionObj, ByRef p_remoteODUReflectionObjRef As CODUReflectionObj, ByVal p_displayedSites As GlobalConsts.eSites) As Boolean
        Try
            InitData = True

            'BandWidth
            Dim cbwCurValue As Integer = 0

            'Frequency
            Dim freqCurValue As Integer = 0

            'Frequency list
            Dim brsFrequencyList As CBRSFreqItem()

            'BandWidth list
            Dim cbwValues As New List(Of CCBWItemWrapper)

            'Remove events
            RemoveEvents()

            'Save object references
            m_localODUReflectorObjRef = p_localODUReflectionObjRef
            m_remoteODUReflectorObjRef = p_remoteODUReflectionObjRef

            'Save displayed site
            m_displayedSites = CType(p_displayedSites, GlobalConsts.eSites)

            'Clear error providers
            CleanErrors()

            Select Case m_displayedSites
                Case GlobalConsts.eSites.DISPLAY_SITES_BOTH

                    If (m_localODUReflectorObjRef Is Nothing OrElse m_remoteODUReflectorObjRef Is Nothing) Then
                        Return False
                    End If

                    m_BRSObj = m_localODUReflectorObjRef.BRSObj

                Case GlobalConsts.eSites.DISPLAY_LEFT_SITE

                    If (m_localODUReflectorObjRef Is Nothing) Then
                        Return False
                    End If

                    m_BRSObj = m_localODUReflectorObjRef.BRSObj

                Case GlobalConsts.eSites.DISPLAY_RIGHT_SITE

                    If (m_remoteODUReflectorObjRef Is Nothing) Then
                        Return False
                    End If

                    m_BRSObj = m_remoteODUReflectorObjRef.BRSObj

            End Select

            If m_localODUReflectorObjRef.MasterCommunityType = CType(GlobalConsts.eCommunityType.eLocalSiteCommunityType, Integer) Then
                m_masterODUReflectorObjRef = m_localODUReflectorObjRef
            ElseIf m_localODUReflectorObjRef.MasterCommunityType = CType(GlobalConsts.eCommunityType.eRemoteSiteCommunityType, Integer) Then
                m_masterODUReflectorObjRef = m_remoteODUReflectorObjRef
            End If

            'Load ODUs data
            InitData = LoadODUValues(cbwCurValue, freqCurValue, cbwValues)
            If InitData AndAlso IsChanged(cbwCurValue, freqCurValue) Then

                'Clean controls
                m_cbxBandwidth.DataSource = Nothing
                m_cbxBandwidth.Text = String.Empty
                m_cbxFrequency.DataSource = Nothing
                m_cbxFrequency.Text = String.Empty

                'Init BR band with control
                InitCBWList(cbwValues, cbwCurValue)

                'Init frequency list
                m_cbxFrequency.DisplayMember = "BandDisplayValue"
                m_cbxFrequency.ValueMember = "BandValue"
                m_cbxFrequency.DataSource = m_BRSObj.ExtTransitionList
            End If
            If m_cbxFrequency.DataSource IsNot Nothing Then
                m_cbxFrequency.SelectedValue = freqCurValue
                If m_cbxFrequency.SelectedValue Is Nothing Then
                    'frequency currently not supported
                    brsFrequencyList = CType(m_cbxFrequency.DataSource, CBRSFreqItem())
                    ReDim Preserve brsFrequencyList(brsFrequencyList.Length)
                    brsFrequencyList(brsFrequencyList.Length - 1) = New CBRSFreqItem("", 0)
                    m_cbxFrequency.DisplayMember = "BandDisplayValue"
                    m_cbxFrequency.ValueMember = "BandValue"
                    m_cbxFrequency.DataSource = brsFrequencyList
                    m_cbxFrequency.SelectedIndex = brsFrequencyList.Length - 1
                End If
            End If

            If Not (m_cbxFrequency.Text Is Nothing) Then
                'UPDATE INITIAL VALUE
                m_cbxFrequency.updateInitialValue(m_cbxFrequency.Text)
            Else
                m_cbxFrequency.updateInitialValue(String.Empty)
            End If

            'Add events
            AddEvents()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            InitData = False
        End Try
    End Function

    ''' <summary>
    ''' Plain-mode loader that skips the band plan and may filter the bandwidth list. For a TORLALIO
    ''' link with both sites displayed, and when CbwRestrictionSites names any site, the caller's
    ''' list is cleared and refilled with only the bandwidths that IsCbwRestricted accepts.
    ''' Otherwise, the caller's argument is replaced by the reflector's own list.
    ''' </summary>
    Private Function LoadODUValues(ByRef p_currentCBWValue As Integer, ByRef p_currentFreqValue As Integer, ByRef p_CWBValues As List(Of CCBWItemWrapper)) As Boolean
        Try
            LoadODUValues = False
            Dim cbwValue As Integer = 0
            Dim freqValue As Integer = 0

            Dim cbwList As List(Of CCBWItemWrapper) = Nothing

            Select Case m_displayedSites
                Case GlobalConsts.eSites.DISPLAY_SITES_BOTH

                    If Not (m_masterODUReflectorObjRef Is Nothing) Then
                        ''' ONLY MODEM Creation will be here (Displays BOTH ODUs) - So the intersection of the CBW arrays will be used.
                        cbwList = m_masterODUReflectorObjRef.intersectCBWArrays(m_localODUReflectorObjRef.AvailableChannelBandwidths, m_remoteODUReflectorObjRef.AvailableChannelBandwidths)
                        cbwValue = m_masterODUReflectorObjRef.CurrentChannelBandwidthValue()
                        freqValue = m_masterODUReflectorObjRef.CurrentAirFrequency()
                    End If
                Case GlobalConsts.eSites.DISPLAY_LEFT_SITE
                    cbwList = m_localODUReflectorObjRef.AvailableChannelBandwidths
                    cbwValue = m_localODUReflectorObjRef.CurrentChannelBandwidthValue()
                    freqValue = m_localODUReflectorObjRef.CurrentAirFrequency()
                Case GlobalConsts.eSites.DISPLAY_RIGHT_SITE
                    cbwList = m_remoteODUReflectorObjRef.AvailableChannelBandwidths
                    cbwValue = m_remoteODUReflectorObjRef.CurrentChannelBandwidthValue()
                    freqValue = m_remoteODUReflectorObjRef.CurrentAirFrequency()
            End Select

            ' Convert Hertz to MHz
            cbwValue = cbwValue / 1000

            ' Set data
            If cbwList IsNot Nothing AndAlso cbwList.Count > 0 Then
                p_currentCBWValue = cbwValue
                p_currentFreqValue = freqValue

                If Link.LinkType = GlobalConsts.eProjectType.TORLALIO AndAlso Me.m_displayedSites = GlobalConsts.eSites.DISPLAY_SITES_BOTH Then
                    '1. extract all cbw values to the one supported by both sides or the one supported by one side
                    '2. filter the cbs specific value
                    Dim l_restrcitedSites As GlobalConsts.eSites = CbwRestrictionSites()
                    If Not l_restrcitedSites = GlobalConsts.eSites.DISPLAY_SITES_NONE Then
                        p_CWBValues.Clear()
                        ' The icon is cleared before filtering, so afterwards it is present only
                        ' if at least one bandwidth was restricted. If every bandwidth is
                        ' restricted, the list ends up empty, the function still returns True, and
                        ' ValidateControl later flags the empty bandwidth combo.
                        RemoveCbwRestrictionIcon()
                        For Each l_itemWrapper As CCBWItemWrapper In cbwList
                            If Not IsCbwRestricted(l_itemWrapper.CBWValue, l_restrcitedSites) Then
                                p_CWBValues.Add(l_itemWrapper)
                            End If
                        Next
                    Else
                        p_CWBValues = cbwList
                    End If
                Else
                    p_CWBValues = cbwList
                End If
                LoadODUValues = True
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            LoadODUValues = False
        End Try
    End Function

    ''' <summary>
    ''' Plain-mode version of IsChanged that compares only bandwidth and frequency; an empty combo
    ''' converts to 0, and an exception counts as changed.
    ''' </summary>
    Private Function IsChanged(ByVal p_currentCBW As Integer, ByVal p_currentFreq As Integer) As Boolean

        Try
            IsChanged = False
            If CInt(m_cbxBandwidth.SelectedValue) <> p_currentCBW Then
                IsChanged = True
            End If
            If IsChanged = True Then
                Exit Function
            End If

            If CInt(m_cbxFrequency.SelectedValue) <> p_currentFreq Then
                IsChanged = True
                Exit Function
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            IsChanged = True
        End Try
    End Function

    Private Sub InitCBWList(ByVal p_cbwValues As List(Of CCBWItemWrapper), ByVal p_currentCBW As Integer)
        Try
            m_cbxBandwidth.DisplayMember = "CBWName"
            m_cbxBandwidth.ValueMember = "CBWValue"
            m_cbxBandwidth.DataSource = p_cbwValues
            m_cbxBandwidth.SelectedValue = p_currentCBW
            m_cbxBandwidth.updateInitialValue(m_cbxBandwidth.Text)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Plain-mode handlers; InitData detaches them first and attaches them last, as BRS mode does
    ''' with its own set.
    ''' </summary>
    Private Sub AddEvents()
        Try
            AddHandler m_cbxBandwidth.SelectedValueChanged, AddressOf Me.m_cbxBandwidth_SelectedValueChanged
            AddHandler m_cbxFrequency.SelectedValueChanged, AddressOf Me.m_cbxFrequency_SelectedValueChanged
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub RemoveEvents()
        Try
            RemoveHandler m_cbxBandwidth.SelectedValueChanged, AddressOf Me.m_cbxBandwidth_SelectedValueChanged
            RemoveHandler m_cbxFrequency.SelectedValueChanged, AddressOf Me.m_cbxFrequency_SelectedValueChanged
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub CleanErrors()
        Try
            m_epBRSConfig.SetError(m_cbxBandwidth, "")
            m_epBRSConfig.SetError(m_cbxFrequency, "")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same ordered checks as ValidateBRSControl without the plan step: bandwidth first,
    ''' then frequency, with each failure setting one error icon and returning False.
    ''' </summary>
    Private Function ValidateControl() As Boolean
        Try
            ValidateControl = True
            If Me.Enabled = True Then
                'Cbw
                If m_cbxBandwidth.DataSource Is Nothing OrElse m_cbxBandwidth.Text = String.Empty Then
                    m_epBRSConfig.SetError(m_cbxBandwidth, INVALID_CBW_VALUE)
                    ValidateControl = False
                    Exit Function
                End If

                'Freq
                If m_cbxFrequency.DataSource Is Nothing OrElse m_cbxFrequency.Text = String.Empty Then
                    m_epBRSConfig.SetError(m_cbxFrequency, INVALID_FREQUENCY_VALUE)
                    ValidateControl = False
                    Exit Function
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ValidateControl = False
        End Try
    End Function


#End Region

#Region " Frame Controls "
    ''' <summary>
    ''' Hides the notation checkbox and plan group, then moves the bandwidth and frequency panel up
    ''' so its vertical centre sits at half the settings group's height, and 16 pixels to the right.
    ''' For example, a panel of height 60 at Y 80 in a group of height 120 gives 30 + 80 - 60 = 50,
    ''' so the panel moves to Y 30. A second call computes 0 and moves nothing.
    ''' </summary>
    Public Sub HideBrsControls()
        Try
            Dim changeLoc As Integer = 0
            Me.m_chkBRSNotation.Visible = False
            Me.m_grpBRSNotation.Visible = False
            changeLoc = CInt(pnlCBWFreq.Height / 2) + pnlCBWFreq.Location.Y - CInt(m_grpBRSSettings.Height / 2)
            If changeLoc > 0 Then
                pnlCBWFreq.Location = New Point(pnlCBWFreq.Location.X + 16, pnlCBWFreq.Location.Y - changeLoc)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears both error icons and raises Changed when the frequency is dirty; unlike the BRS
    ''' handler, it has no m_isFrequencyUpdating check.
    ''' </summary>
    Private Sub m_cbxFrequency_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            CleanErrors()

            If IsFrequencyDirty Then
                RaiseEvent Changed()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Clears both error icons and raises Changed when the bandwidth is dirty.
    ''' </summary>
    Private Sub m_cbxBandwidth_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            CleanErrors()

            If IsCBWDirty Then
                RaiseEvent Changed()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Runs plain-mode validation, which also shows the error icon for the first failing field.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            IsValid = ValidateControl()
        End Get
    End Property


    ''' <summary>
    ''' Plain-mode dirty check over bandwidth and frequency only; the plan state is not consulted.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            IsDirty = False
            If IsCBWDirty OrElse IsFrequencyDirty Then
                Return True
            End If
        End Get
    End Property


#End Region

End Class
