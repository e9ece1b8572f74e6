' Fills the configuration form's pages (external alarms, Tx power, frequency, aging, date/time,
' CEM ports, buzzer, visibility and read-only state) from the selected site's reflection object
' and product profile. SetEntries chooses m_productID and m_ODUReflectionObjRef for the local or
' remote site, and the fill methods read those fields. If SetEntries has not run, the fields are
' Nothing and the resulting exception is caught and logged. Every method wraps its work in
' Try/Catch, logs the stack trace and message through ErrorLogger, and carries on. After loading a
' value, several methods call updateInitialValue so that the loaded value becomes the control's
' baseline rather than counting as a user edit.
Imports WmuxCommonCS
Imports WmuxBusinessLogic.Link
Imports WmuxBusinessLogic
Imports System.Windows.Forms
Imports System.Resources
Imports WmuxWizard
Imports BraveRo.WinForm
Imports Microsoft.VisualBasic.ControlChars
Imports WmuxCommonCS.GlobalDelegates
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.LogFiles
Imports WmuxSnmpMng.IpAddress
Imports WmuxDALIntefaces


Partial Public Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

#Region "Class Methods"

#Region "Custom Methods"

#Region "Initialize Methods"

    ''' <summary>
    ''' Status initialization for EAI components
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitExternalAlarmsPageData()
        ' Shows up to four EAI slots, one block per slot, driven by SiteConfig.NumOfExtAlarms.
        ' Each shown slot gets its status text and colour, an admin-state combo limited to the
        ' enabled and disabled entries, and its input text. Afterwards the combo and text box get
        ' their baselines.
        Try
            Dim NumOfEAI As Integer
            ' The dictionary is keyed from 1, not 0, so slot n reads key n. If a key up to
            ' NumOfEAI is missing, the lookup throws and the Catch ends the method, so that slot
            ' and all later slots are left as they were.
            Dim arrInStates As Dictionary(Of Integer, SExtAlarmsInStates) = Nothing
            Dim selectIndex As Integer = -1
            ' With no SiteConfig the whole page is left untouched, including the text boxes that
            ' the Else branches would otherwise disable.
            If Not m_ODUReflectionObjRef.SiteConfig Is Nothing Then
                NumOfEAI = m_ODUReflectionObjRef.SiteConfig.NumOfExtAlarms
                arrInStates = m_ODUReflectionObjRef.SiteConfig.ExtAlarmsInStates
                ' The slot checks are cumulative: NumOfEAI = 2 fills slots 1 and 2 and disables
                ' the text boxes of slots 3 and 4. A value of 0 or less disables all four text
                ' boxes. The Else branches only disable the text box; the labels and combos keep
                ' their current visibility.
                If NumOfEAI > 0 Then
                    lblEAIInput1.Visible = True
                    'EAI 1
                    'Update current state of EAI 1
                    lblEAI1CurrentStatus.Text = getEAIStatusByEnum(arrInStates(1).Status)
                    lblEAI1CurrentStatus.ForeColor = getEAIStatusColorByEnum(arrInStates(1).Status)
                    lblEAI1CurrentStatus.Visible = True
                    'Updata EAI 1 Admin state
                    cmbEAIInput1Mode.Items.Clear()
                    ' The Items collection is cleared first, so repeated calls leave exactly two
                    ' entries rather than adding them again.
                    cmbEAIInput1Mode.Items.AddRange(New Object() {GlobalConsts.LanmeraEAIState_Enabled, GlobalConsts.LanmeraEAIState_Disabled})
                    cmbEAIInput1Mode.Text = getEAIAdminStateByEnum(arrInStates(1).AdminState)
                    ' If the text mapped from AdminState matches neither entry, FindStringExact
                    ' returns -1 and the combo ends with no selected item.
                    selectIndex = cmbEAIInput1Mode.FindStringExact(cmbEAIInput1Mode.Text)
                    cmbEAIInput1Mode.SelectedIndex = selectIndex
                    cmbEAIInput1Mode.Visible = True

                    'Label 1 Text data
                    txtEAIInput1Text.Enabled = True
                    txtEAIInput1Text.Text = arrInStates(1).InpuText
                    txtEAIInput1Text.Visible = True
                    'When we set text property the value of control is changed (validation occurs)
                    'We don't want that.
                    'We want to handle this change manually
                    cmbEAIInput1Mode.updateInitialValue(cmbEAIInput1Mode.Text)
                    txtEAIInput1Text.updateInitialValue(txtEAIInput1Text.Text)
                Else
                    txtEAIInput1Text.Enabled = False
                End If
                ' Slot 2 follows the same steps as slot 1, reading key 2 of the dictionary.
                If NumOfEAI > 1 Then
                    lblEAIInput2.Visible = True
                    'Update current state of EAI 2
                    lblEAI2CurrentStatus.Text = getEAIStatusByEnum(arrInStates(2).Status)
                    lblEAI2CurrentStatus.ForeColor = getEAIStatusColorByEnum(arrInStates(2).Status)
                    lblEAI2CurrentStatus.Visible = True
                    'Updata EAI 2 Admin state
                    cmbEAIInput2Mode.Items.Clear()
                    cmbEAIInput2Mode.Items.AddRange(New Object() {GlobalConsts.LanmeraEAIState_Enabled, GlobalConsts.LanmeraEAIState_Disabled})
                    cmbEAIInput2Mode.Text = getEAIAdminStateByEnum(arrInStates(2).AdminState)
                    selectIndex = cmbEAIInput2Mode.FindStringExact(cmbEAIInput2Mode.Text)
                    cmbEAIInput2Mode.SelectedIndex = selectIndex
                    cmbEAIInput2Mode.Visible = True

                    'Lavel 2 Text data
                    txtEAIInput2Text.Text = arrInStates(2).InpuText

                    txtEAIInput2Text.Visible = True
                    txtEAIInput2Text.Enabled = True
                    'When we set text property the value of control is changed (validation occurs)
                    'We don't want that.
                    'We want to handle this change manually
                    cmbEAIInput2Mode.updateInitialValue(cmbEAIInput2Mode.Text)
                    txtEAIInput2Text.updateInitialValue(txtEAIInput2Text.Text)
                Else
                    txtEAIInput2Text.Enabled = False
                End If
                ' Slot 3 follows the same steps, reading key 3.
                If NumOfEAI > 2 Then
                    lblEAIInput3.Visible = True
                    'Update current state of EAI 3
                    lblEAI3CurrentStatus.Text = getEAIStatusByEnum(arrInStates(3).Status)
                    lblEAI3CurrentStatus.ForeColor = getEAIStatusColorByEnum(arrInStates(3).Status)
                    lblEAI3CurrentStatus.Visible = True
                    'Updata EAI 3 Admin state
                    cmbEAIInput3Mode.Items.Clear()
                    cmbEAIInput3Mode.Items.AddRange(New Object() {GlobalConsts.LanmeraEAIState_Enabled, GlobalConsts.LanmeraEAIState_Disabled})
                    cmbEAIInput3Mode.Text = getEAIAdminStateByEnum(arrInStates(3).AdminState)
                    selectIndex = cmbEAIInput3Mode.FindStringExact(cmbEAIInput3Mode.Text)
                    cmbEAIInput3Mode.SelectedIndex = selectIndex
                    cmbEAIInput3Mode.Visible = True
                    'EAI 3 Text
                    txtEAIInput3Text.Text = arrInStates(3).InpuText

                    txtEAIInput3Text.Visible = True
                    txtEAIInput3Text.Enabled = True
                    'When we set text property the value of control is changed (validation occurs)
                    'We don't want that.
                    'We want to handle this change manually
                    cmbEAIInput3Mode.updateInitialValue(cmbEAIInput3Mode.Text)
                    txtEAIInput3Text.updateInitialValue(txtEAIInput3Text.Text)
                Else
                    txtEAIInput3Text.Enabled = False
                End If
                ' Slot 4 follows the same steps, reading key 4.
                If NumOfEAI > 3 Then
                    lblEAIInput4.Visible = True
                    'Update current state of EAI 4
                    lblEAI4CurrentStatus.Text = getEAIStatusByEnum(arrInStates(4).Status)
                    lblEAI4CurrentStatus.ForeColor = getEAIStatusColorByEnum(arrInStates(4).Status)
                    lblEAI4CurrentStatus.Visible = True
                    'Updata EAI 4 Admin state
                    cmbEAIInput4Mode.Items.Clear()
                    cmbEAIInput4Mode.Items.AddRange(New Object() {GlobalConsts.LanmeraEAIState_Enabled, GlobalConsts.LanmeraEAIState_Disabled})
                    cmbEAIInput4Mode.Text = getEAIAdminStateByEnum(arrInStates(4).AdminState)
                    selectIndex = cmbEAIInput4Mode.FindStringExact(cmbEAIInput4Mode.Text)
                    cmbEAIInput4Mode.SelectedIndex = selectIndex
                    cmbEAIInput4Mode.Visible = True

                    'Text 4
                    txtEAIInput4Text.Text = arrInStates(4).InpuText
                    txtEAIInput4Text.Visible = True
                    txtEAIInput4Text.Enabled = True
                    'When we set text property the value of control is changed (validation occurs)
                    'We don't want that.
                    'We want to handle this change manually
                    cmbEAIInput4Mode.updateInitialValue(cmbEAIInput4Mode.Text)
                    txtEAIInput4Text.updateInitialValue(txtEAIInput4Text.Text)
                Else
                    txtEAIInput4Text.Enabled = False
                End If

            End If
        Catch ex As Exception
            ' The exception is logged and swallowed; slots filled before the failure keep their
            ' new values.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the Tx power spinner from the reflection object when Tx power is enabled, and hides
    ''' the section otherwise. m_AntennaManualChange is False during these programmatic updates and
    ''' is set back to True at the end. If an exception is caught before that point, the flag stays
    ''' False, because the Catch does not reset it.
    ''' </summary>
    Private Sub FillTxPowerAttr()
        Try
            m_AntennaManualChange = False
            updateTXCurrentValueDisplay()
            Dim MinTxPower As Double = Nothing
            Dim MaxTxPower As Double = Nothing
            Dim CurTxPower As Double = Nothing
            If m_ODUReflectionObjRef.TxPowerEnabled Then
                MinTxPower = m_ODUReflectionObjRef.MinTxPowerValue
                ' The upper bound is the MaxTxPowerValues entry at LinkManager.MinRateIndex, not a
                ' single fixed maximum.
                MaxTxPower = m_ODUReflectionObjRef.MaxTxPowerValues(Link.LinkManager.MinRateIndex)
                CurTxPower = m_ODUReflectionObjRef.TxPowerValue

                ' Minimum is set before Maximum. NumericUpDown raises Maximum to match when a new
                ' Minimum exceeds it, so the bounds stay ordered.
                udTxPower.Increment = 1
                udTxPower.Minimum = MinTxPower
                udTxPower.Maximum = MaxTxPower

                ' The current value is clamped because NumericUpDown.Value throws when given a
                ' value outside Minimum..Maximum. For example, with Min -5 and Max 20, a current
                ' value of 25 shows 20, and -10 shows -5.
                If CurTxPower > MaxTxPower Then
                    udTxPower.Value = udTxPower.Maximum
                ElseIf CurTxPower < MinTxPower Then
                    udTxPower.Value = udTxPower.Minimum
                Else
                    udTxPower.Value = CurTxPower
                End If
                udTxPower.UpdateInitialValue(udTxPower.Value)
            Else
                ' When Tx power is disabled, no bounds or value are set; the section is hidden and
                ' the frequency group is moved up.
                disableTxPowerSection()
            End If
            ' Runs in both branches, so the disabled case also records the spinner's unchanged
            ' value as its baseline.
            udTxPower.UpdateInitialValue(udTxPower.Value)
            m_AntennaManualChange = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hides every Tx power control and the separator, then shifts grpFrequency up by grpTxPower's
    ''' height to close the gap. Nothing records that the shift has happened, so each call moves the
    ''' group up again.
    ''' </summary>
    Private Sub disableTxPowerSection()
        Try
            udTxPower.Visible = False
            lblTxPower.Visible = False
            lblCurTxPower.Visible = False
            lblCurTxPowerVal.Visible = False
            grpTxPower.Visible = False
            pnlSep1.Visible = False
            grpFrequency.Top -= grpTxPower.Height
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Initialization of all frequency attributes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillFreqAttr()
        Try
            ' Runs only when a product profile exists and it is not high resolution; otherwise the
            ' channel list and udSpecific keep their designer values.
            If Not m_productID Is Nothing AndAlso Not m_productID.IsHighResolution Then
                Dim arrFrequency() As String = Nothing
                'Get list of frequencies, Low and High frequencies
                If CentralFrequencySupported Then 'Use default pattern as list of frequency
                    arrFrequency = Link.FrequencyManager.GetDefaultFrequencies(m_community)
                    High = m_ODUReflectionObjRef.AirMaxfreq
                    Low = m_ODUReflectionObjRef.AirMinfreq
                    Increment = m_ODUReflectionObjRef.AirFrequencyResolution
                Else 'Use product list of frequencies
                    arrFrequency = m_productID.Range
                    Low = m_productID.MinRange
                    High = m_productID.MaxRange
                    arrFrequency = removeDisabledFrequencies(arrFrequency)
                    Increment = m_productID.Increment
                End If

                ' Entries are appended without clearing cbxChannel first, so each call adds the
                ' whole list again.
                cbxChannel.Items.AddRange(arrFrequency)

                ' Low, High and Increment are scaled by 0.001 for the GHz display. For example,
                ' Low 4900 gives Minimum 4.9, and Increment 5 gives a step of 0.005.
                udSpecific.Maximum = High * 0.001D
                udSpecific.Minimum = Low * 0.001D
                ' The tooltip shows the range with three decimals, so Low 4900 and High 5900
                ' appear as "4.900 - 5.900" followed by the units resource.
                Information.SetToolTip(udSpecific, GlobalResource.frmCnfgMilRTMsg_FreqRange & " " & String.Format("{0:0.000}", Convert.ToDouble(Low / 1000)) & " - " & String.Format("{0:0.000}", Convert.ToDouble(High / 1000)) & " " & GlobalResource.genTxtGHzUnits)

                ' Value is set after the bounds so it falls within them; the spinner starts at the
                ' lowest frequency.
                udSpecific.Value = (Low * 0.001D)
                udSpecific.Increment = Increment * 0.001D
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Attribute's initializer related to aging 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillAgingAttr()
        ' Sets the mode label and tooltip, enables txtAging only when an IDU object with a known
        ' name is present, and may block the bridge option.
        Try
            lblODUMode.Text = GlobalResource.frmCnfgMilRTTxt_lblOduHubMode
            Information.SetToolTip(txtAging, GlobalResource.frmCnfgMilRTMsg_OduModeRange)
            ' OrElse short-circuits, so Name is read only when IDUObj is not Nothing. A Nothing
            ' object or a name equal to GlobalConsts.Unknown disables the box.
            txtAging.Enabled = Not (m_ODUReflectionObjRef.IDUObj Is Nothing OrElse m_ODUReflectionObjRef.IDUObj.Name.Equals(GlobalConsts.Unknown))

            ' Products that support Telnet but report BridgeConfigEnabled as False lose the bridge
            ' option. This method never re-enables it.
            If m_productID.TelnetSupported AndAlso Not m_ODUReflectionObjRef.BridgeConfigEnabled Then
                optODUModeBridge.Enabled = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Initialization of Date/time attributes 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillDateTimeAttr()
        ' Binds lblDateTime to ATTR_AGN_REAL_DATETIME and creates a fresh arrDTCList holding a
        ' single entry of the form "name|index". It then refreshes the offset display through
        ' updateDTCOffsetDisplayedValue.
        Try
            Information.SetToolTip(udDTOffset, GlobalResource.frmCnfgMilRTMsg_DTRange)
            lblDateTime.set_VarName(ATTR_AGN_REAL_DATETIME)
            arrDTCList = New List(Of String)
            arrDTCList.Add(lblDateTime.get_VarName() & "|" & lblDateTime.get_VarIndex())
            updateDTCOffsetDisplayedValue()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Initialization of all CEM attributes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillCEMAttr(ByVal gbeState As WmuxCommonCS.GlobalMethods.CombinedGbeState)
        ' Rebuilds the item lists of the eight port combos from scratch; the clears come first so
        ' repeated calls do not pile up entries.
        Try
            'Get allowed desired port states
            Dim arrDesiredLanPortStates() As String = Nothing
            cbxDesiredPort1.Items.Clear()
            cbxDesiredPort2.Items.Clear()
            cbxDesiredPort3.Items.Clear()
            cbxDesiredPortSFP.Items.Clear()
            cbxFMPort1.Items.Clear()
            cbxFMPort2.Items.Clear()
            cbxFMPort3.Items.Clear()
            cbxFMPortSFP.Items.Clear()

            'Added list of available port state.
            'All states have to be present inside Items collection
            'because this is needed if user use ctrl+c and ctrl+b
            cbxDesiredPort2.Items.AddRange(New Object() {GlobalConsts.LanmeraLAN10_HD, GlobalConsts.LanmeraLAN100_HD, GlobalConsts.LanmeraLAN10_FD, GlobalConsts.LanmeraLAN100_FD, GlobalConsts.LanmeraLANAutoDetect})
            ' Ports 1 and 2 get the same five speed/duplex states, and both then get Disabled as a
            ' sixth entry.
            cbxDesiredPort1.Items.AddRange(New Object() {GlobalConsts.LanmeraLAN10_HD, GlobalConsts.LanmeraLAN100_HD, GlobalConsts.LanmeraLAN10_FD, GlobalConsts.LanmeraLAN100_FD, GlobalConsts.LanmeraLANAutoDetect})
            cbxDesiredPort1.Items.Add(GlobalConsts.LanmeraLANDisabled)
            cbxDesiredPort2.Items.Add(GlobalConsts.LanmeraLANDisabled)

            'User only sees list of available port states
            arrDesiredLanPortStates = WmuxCommonCS.GlobalMethods.GetDesiredLanPortStates(gbeState)
            cbxDesiredPort3.Items.Clear()
            cbxDesiredPort3.Items.AddRange(arrDesiredLanPortStates)

            ' Each of the three copper FM combos gets the same four entries, starting with the
            ' no-action state.
            cbxFMPort1.Items.AddRange(New Object() {GlobalConsts.LanmeraLANNoAction, GlobalConsts.LanmeraLAN10_HD, GlobalConsts.LanmeraLAN10_FD, GlobalConsts.LanmeraLANDisabled})
            cbxFMPort2.Items.AddRange(New Object() {GlobalConsts.LanmeraLANNoAction, GlobalConsts.LanmeraLAN10_HD, GlobalConsts.LanmeraLAN10_FD, GlobalConsts.LanmeraLANDisabled})
            cbxFMPort3.Items.AddRange(New Object() {GlobalConsts.LanmeraLANNoAction, GlobalConsts.LanmeraLAN10_HD, GlobalConsts.LanmeraLAN10_FD, GlobalConsts.LanmeraLANDisabled})

            ' The SFP port offers only the 100 full-duplex and 1G full-duplex states, and its FM
            ' combo holds only the no-action entry.
            cbxDesiredPortSFP.Items.AddRange(New Object() {GlobalConsts.LanmeraLAN100_FD, GlobalConsts.LanmeraLAN1G_FD})
            cbxFMPortSFP.Items.AddRange(New Object() {GlobalConsts.LanmeraLANNoAction})
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    '''Method for a control visibility - based on product profile 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckVisibility()
        ' Sets panel and button visibility from product profile flags and builds the summary text
        ' for the advanced tabs.
        Try
            pnlLinkLockSite.Visible = m_productID.LinkLockSupported
            ' The license key panel needs both combo-product support and an Admin user; either one
            ' alone hides it.
            pnlLicenseKey.Visible = (m_productID.ComboProductsSupported AndAlso m_productID.UserType = GlobalConsts.eUserType.Admin)

            ' All three antenna gain flags must be True for the button to show.
            btnAntennaGain.Visible = m_productID.AntennaGainSupported AndAlso m_productID.AntennaGainExternal AndAlso m_productID.AntennaGainActive
            ' Text is built as the title plus two line breaks, then four blocks of the same shape.
            ' Each block is a tab character (Convert.ToChar(9)), a line break, "- " with the tab
            ' page's caption, and a closing line break. As a result, each caption line starts with
            ' "- ".
            lblAdvanced.Text = GlobalResource.frmCnfgMilRTMsg_AdvanceTitle & Environment.NewLine & Environment.NewLine
            lblAdvanced.Text &= Convert.ToChar(9) &
                    Environment.NewLine & "- " & tpAdvEthernet.Text & Environment.NewLine
            lblAdvanced.Text &= Convert.ToChar(9) &
                    Environment.NewLine & "- " & tpAdvServices.Text & Environment.NewLine
            lblAdvanced.Text &= Convert.ToChar(9) &
                    Environment.NewLine & "- " & tpAdvExtAlarms.Text & Environment.NewLine
            lblAdvanced.Text &= Convert.ToChar(9) &
                    Environment.NewLine & "- " & tpAdvOperations.Text & Environment.NewLine
            ' LinkStatusUpdated is called only when link basic data is already present.
            If Not Link.BasicDataObj Is Nothing Then
                LinkStatusUpdated()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub SetEntries()
        Try
            ' A new INIClass is created on every call and replaces the previous m_Ini.
            m_Ini = New INIClass
            ' Only the LocalSite community selects the local product and reflector; any other
            ' community value selects the remote pair.
            If m_community = GlobalConsts.eCommunityType.LocalSite Then
                m_productID = Link.LocalProductId
                m_ODUReflectionObjRef = Link.LocalSiteReflector
            Else
                m_productID = Link.RemoteProductId
                m_ODUReflectionObjRef = Link.RemoteSiteReflector
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Configures the buzzer toolbar button and menus from the reflection object's buzzer admin
    ''' state.
    ''' </summary>
    Private Sub FillBuzzerAttr()
        Try
            ' Without buzzer support, the menu item and toolbar button are removed from their
            ' collections rather than hidden, and the rest of this method is skipped.
            If Not m_productID.BuzzerSupport Then
                mnuActions.MenuItems.Remove(mnuActionsBuzzer)
                tbOperations.Buttons.Remove(tbbtnBuzzer)
            Else

                ' Both menus are unchecked first, so only the entries for the current mode end up
                ' checked. An admin state that matches none of the three cases leaves everything
                ' unchecked and the button's image and text unchanged.
                UncheckAllItems(mnuActionsBuzzer.MenuItems)
                UncheckAllItems(ctxBuzzer.MenuItems)
                Select Case m_ODUReflectionObjRef.BuzzerAdminState
                    Case GlobalConsts.BuzzerMode.AutoMode
                        ' Auto and manual-on share image 3; manual-off uses image 4.
                        tbbtnBuzzer.ImageIndex = 3
                        tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerAuto
                        mnuActionsBuzzerAuto.Checked = True
                        mnuBtnBuzzerAuto.Checked = True
                    Case GlobalConsts.BuzzerMode.ManualOn
                        tbbtnBuzzer.ImageIndex = 3
                        tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerOn
                        mnuActionsBuzzerOn.Checked = True
                        mnuBtnBuzzerOn.Checked = True
                    Case GlobalConsts.BuzzerMode.ManualOff
                        tbbtnBuzzer.ImageIndex = 4
                        tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerOff
                        mnuActionsBuzzerOff.Checked = True
                        mnuBtnBuzzerOff.Checked = True
                End Select

                ' Without central frequency support, only the "on" entry is removed from both
                ' menus; auto and off remain.
                If Not CentralFrequencySupported Then
                    mnuActionsBuzzer.MenuItems.Remove(mnuActionsBuzzerOn)
                    ctxBuzzer.MenuItems.Remove(mnuBtnBuzzerOn)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub updateFormText()
        Try
            ' The title is rebuilt from the current txtSysLocation text, so it shows the site
            ' location only once that box has been filled.
            Me.Text = GlobalResource.frmCnfgMilRTTitle & " - " & txtSysLocation.Text
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' In read-only mode, applies install-mode visibility and then disables every editing control,
    ''' menu entry and toolbar button that could change the site. This method only disables
    ''' controls; it re-enables nothing when ReadOnlyMode is False.
    ''' </summary>
    Private Sub CheckReadonlyMode()
        Try
            If Link.BLCLAdapter.ReadOnlyMode Then
                handleInstallModeVisibility()
                cmdApply.Enabled = False
                tbbtnRestore.Enabled = False
                mnuFileRestore.Enabled = False
                tbbtnBuzzer.Enabled = False
                mnuActionsBuzzer.Enabled = False
                mnuActionsInstallationMode.Enabled = False


                'site attributes
                txtSysContact.Enabled = False
                txtSysName.Enabled = False
                txtSysLocation.Enabled = False

                'RF attributes
                cbxChannel.Enabled = False
                udSpecific.Enabled = False
                cmbCBWValues.Enabled = False
                udTxPower.Enabled = False
                txtSSId.Enabled = False
                ' The RF table object is checked for Nothing before its table is disabled.
                If Not HSSRFPStatus Is Nothing Then
                    HSSRFPStatus.EnableRFPTable = False
                End If

                'security attributes
                btnChangeCommunity.Enabled = False
                btnChangeLinkPassword.Enabled = False
                chkLinkLock.Enabled = False

                'ip attributes
                txtFirstIp.Enabled = False
                txtFirstSubnetMask.Enabled = False
                txtFirstGateway.Enabled = False
                grpTrapDestination.Enabled = False

                'VLAN Attributes
                m_VLANEnabled.Enabled = False
                m_VLANId.Enabled = False
                m_VLANPriority.Enabled = False

                'services attributes
                chkTelnetProtocol.Enabled = False

                btnClearNTP.Enabled = False
                btnChangeDateTimeClock.Enabled = False
                txtDTNTP.Enabled = False
                udDTOffset.Enabled = False


                'aging attributes
                optODUModeBridge.Enabled = False
                optODUModeHub.Enabled = False
                txtAging.Enabled = False

                'FED attributes
                cbxDesiredPort1.Enabled = False
                cbxDesiredPort2.Enabled = False
                cbxDesiredPort3.Enabled = False
                cbxDesiredPortSFP.Enabled = False
                cbxFMPort1.Enabled = False
                cbxFMPort2.Enabled = False
                cbxFMPort3.Enabled = False
                cbxFMPortSFP.Enabled = False
                'MIR Attributes
                cbxMIR.Enabled = False
                udSpecificMIR.Enabled = False

                'EAI Attributes
                cmbEAIInput1Mode.Enabled = False
                cmbEAIInput2Mode.Enabled = False
                cmbEAIInput3Mode.Enabled = False
                cmbEAIInput4Mode.Enabled = False
                txtEAIInput1Text.Enabled = False
                txtEAIInput2Text.Enabled = False
                txtEAIInput3Text.Enabled = False
                txtEAIInput4Text.Enabled = False

                'operations attributes
                btnBackToFactory.Enabled = False
                chbIDUDetectionEnabled.Enabled = False

                'License Key
                txtLicenseKey.Enabled = False
                btnActivate.Enabled = False
                'Wizards 
                ctlHotStanby.Enabled = False
            End If
        Catch ex As Exception
            ' If a line throws, the controls after it keep their current enabled state.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region
#End Region
#End Region

End Class
