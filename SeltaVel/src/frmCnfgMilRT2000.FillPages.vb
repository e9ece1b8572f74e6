' Fills the pages of the local or remote configuration form from that site's data. SetEntries
' picks m_productID and m_ODUReflectionObjRef for the site in m_community, and every other method
' here reads those fields, so it has to run first. The Fill*Attr methods build combo lists,
' numeric ranges and tooltips. The Init*PageData methods copy current values into controls and
' call updateInitialValue on each, which records a baseline to compare later edits against. Each
' method logs and swallows its own exceptions, so a failure stops only the rest of that method.
' Option Compare Text makes string "=" comparisons here case-insensitive.
Option Compare Text

Imports WmuxCommonCS
Imports WmuxBusinessLogic

Partial Public Class frmCnfgMilRT2000
    Inherits Form

    ''' <summary>
    ''' Gives udSpecific the Window background only when the specific-channel control is visible and
    ''' enabled; otherwise it gets the Control colour, so it looks read-only.
    ''' </summary>
    Private Sub setChannelUpDownBackColor()
        Try
            If isSpecificInstallationChannelVisible() AndAlso udSpecific.Enabled Then
                udSpecific.BackColor = Drawing.SystemColors.Window
            Else
                udSpecific.BackColor = Drawing.SystemColors.Control
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Init Help menu
    ''' </summary>
    Private Sub InitHelpMenu()
        Try

            ' Under Option Compare Text this match ignores case. The "<NoFile>" marker hides only
            ' the application help item and leaves mnuHelp as it was, whereas a path that points
            ' to no existing file hides both menus.
            If HelpUtility.HelpPath = "<NoFile>" Then
                mnuAppHelp.Visible = False
            Else
                If System.IO.File.Exists(HelpUtility.HelpPath) Then
                    mnuAppHelp.Visible = True
                    mnuHelp.Visible = True
                    mnuAppHelp.Text = GlobalConsts.SeltaVelName + " " + GlobalResource.genTxt_mnuHelp + "..."
                Else
                    mnuAppHelp.Visible = False
                    mnuHelp.Visible = False
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each editable field gets its text and then a matching updateInitialValue call, so the
    ''' freshly loaded value counts as unchanged.
    ''' </summary>
    Private Sub InitSystemPageData()
        Try
            lblDescription.Text = m_ODUReflectionObjRef.SiteConfig.SysDescription
            lblObjectID.Text = m_ODUReflectionObjRef.SysObejctId

            txtSysName.Text = m_ODUReflectionObjRef.SiteConfig.SysName
            txtSysName.updateInitialValue(m_ODUReflectionObjRef.SiteConfig.SysName)
            txtSysContact.Text = m_ODUReflectionObjRef.SiteConfig.SysContact
            txtSysContact.updateInitialValue(m_ODUReflectionObjRef.SiteConfig.SysContact)

            ' The location box is filled from the reflector's own Name, not from a SiteConfig
            ' field.
            txtSysLocation.Text = m_ODUReflectionObjRef.Name
            txtSysLocation.updateInitialValue(m_ODUReflectionObjRef.Name)

            If (String.IsNullOrEmpty(m_ODUReflectionObjRef.SiteConfig.SysUptime)) = True Then
                lblUpTime.Text = String.Empty
            Else
                ' Uptime is divided by 100 before AddSeconds, so it is read as hundredths of a
                ' second, and the label shows when the unit started rather than a duration. For
                ' example, "360000" gives 3600 seconds, so the label shows the time one hour
                ' before now. Non-numeric text throws here, and the Catch leaves the label
                ' unchanged.
                lblUpTime.Text = DateTime.Now.AddSeconds(-Convert.ToDouble(m_ODUReflectionObjRef.SiteConfig.SysUptime) / 100.0).ToString
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The SSID is always loaded. High-resolution products return before the channel baseline,
    ''' matching FillFreqAttr, which adds no channels for them.
    ''' </summary>
    Private Sub InitAirPageData()
        Try

            txtSSId.Text = Link.BasicDataObj.Details.SSID
            txtSSId.updateInitialValue(txtSSId.Text)
            If m_productID.IsHighResolution Then Return

            ' The current frequency is looked up as text in the channel list that FillFreqAttr
            ' filled. Only when it is found are the combo text and the udSpecific value recorded
            ' as baselines, as they stand after the lookup.
            If cbxChannel.FoundValue(m_ODUReflectionObjRef.CurrentAirFrequency.ToString) Then
                cbxChannel.updateInitialValue(cbxChannel.Text)
                udSpecific.UpdateInitialValue(udSpecific.Value)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The IP, gateway and mask boxes are filled before UpdateHostIPView and InitProtocolData run.
    ''' An exception in either of those is logged by this method's Catch.
    ''' </summary>
    Private Sub InitManagementPageData()
        Try

            txtFirstIp.Text = m_ODUReflectionObjRef.IPParamsObj.IPAddress
            txtFirstIp.updateInitialValue(txtFirstIp.Text)
            txtFirstGateway.Text = m_ODUReflectionObjRef.IPParamsObj.DefaultGateway
            txtFirstGateway.updateInitialValue(txtFirstGateway.Text)

            txtFirstSubnetMask.Text = m_ODUReflectionObjRef.IPParamsObj.SubnetMask
            txtFirstSubnetMask.updateInitialValue(txtFirstSubnetMask.Text)

            UpdateHostIPView()
            InitProtocolData()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub InitDateTimePageData()
        Try

            ' OffsetDt is assigned as text. The baseline on the next line is then taken from the
            ' control's numeric Value, not from that text.
            udDTOffset.Text = m_ODUReflectionObjRef.SiteConfig.OffsetDt
            udDTOffset.UpdateInitialValue(udDTOffset.Value)

            txtDTNTP.Text = m_ODUReflectionObjRef.SiteConfig.NtpServerDt
            txtDTNTP.updateInitialValue(txtDTNTP.Text)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' UpdateNotifyLabels has no Try of its own. If it throws, this Catch logs the error and
    ''' UpdateLanPorts and the VLAN button update are skipped.
    ''' </summary>
    Private Sub InitEthernetPageData()
        Try
            UpdateBridgeMode()
            UpdateAgingTime()
            UpdateNotifyLabels()


            UpdateLanPorts()

            UpdateOduVlanConfigButtonState()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates four notify labels, one for each CRC panel (ODU, LAN1, LAN2, SFP). Each is docked to
    ''' fill its panel and shows the Notify icon. Existing panel contents are not removed.
    ''' </summary>
    Private Sub UpdateNotifyLabels()
        'for ODU Ethernet & CRC
        Dim oduCrc As New CLabelNotify(True)
        oduCrc.Dock = DockStyle.Fill
        oduCrc.NotificatinIcon = GlobalConsts.eNotifyIcon.Notify
        OduCrcPanel.Controls.Add(oduCrc)

        oduCrc = New CLabelNotify(True)
        oduCrc.Dock = DockStyle.Fill
        oduCrc.NotificatinIcon = GlobalConsts.eNotifyIcon.Notify
        lan1CrcPanel.Controls.Add(oduCrc)

        oduCrc = New CLabelNotify(True)
        oduCrc.Dock = DockStyle.Fill
        oduCrc.NotificatinIcon = GlobalConsts.eNotifyIcon.Notify
        lan2CrcPanel.Controls.Add(oduCrc)

        oduCrc = New CLabelNotify(True)
        oduCrc.Dock = DockStyle.Fill
        oduCrc.NotificatinIcon = GlobalConsts.eNotifyIcon.Notify
        sfpCrcPanel.Controls.Add(oduCrc)
    End Sub

    ''' <summary>
    ''' Shows up to four external alarm inputs. Input n is set up only when NumOfExtAlarms is at
    ''' least n, and ExtAlarmsInStates is indexed by keys 1 to 4. For example, with 2 alarms, inputs
    ''' 1 and 2 are filled and the text boxes of inputs 3 and 4 are disabled. When SiteConfig is
    ''' Nothing, no control is touched.
    ''' </summary>
    Private Sub InitExternalAlarmsPageData()
        Try
            Dim totalEai As Integer
            Dim eaiMap As Dictionary(Of Integer, SExtAlarmsInStates) = Nothing
            Dim adminStateIndex As Integer

            ' The same index variable is reused for all four inputs; each block overwrites it
            ' before it is read.
            adminStateIndex = -1
            If m_ODUReflectionObjRef.SiteConfig IsNot Nothing Then
                totalEai = m_ODUReflectionObjRef.SiteConfig.NumOfExtAlarms
                eaiMap = m_ODUReflectionObjRef.SiteConfig.ExtAlarmsInStates

                If totalEai > 0 Then
                    lblEAIInput1.Visible = True

                    ' Dictionary.Item throws KeyNotFoundException for a missing key. The Catch
                    ' then logs it, and the inputs after that point are left as they were.
                    lblEAI1CurrentStatus.Text = GlobalMethods.getEAIStatusByEnum(eaiMap.Item(1).Status)
                    lblEAI1CurrentStatus.ForeColor = getEAIStatusColorByEnum(eaiMap.Item(1).Status)
                    lblEAI1CurrentStatus.Visible = True
                    ' The mode list is cleared before the two states are added, so repeated calls
                    ' do not duplicate entries.
                    cmbEAIInput1Mode.Items.Clear()

                    cmbEAIInput1Mode.Items.AddRange(New Object() {GlobalConsts.WmuxEAIState_Enabled, _
                                                                  GlobalConsts.WmuxEAIState_Disabled})

                    ' The admin state is written as text, then FindStringExact locates that text
                    ' in the two-item list and selects it. When nothing matches, the index is -1
                    ' and no item is selected.
                    cmbEAIInput1Mode.Text = GlobalMethods.getEAIAdminStateByEnum(eaiMap.Item(1).AdminState)
                    adminStateIndex = cmbEAIInput1Mode.FindStringExact(cmbEAIInput1Mode.Text)
                    cmbEAIInput1Mode.SelectedIndex = adminStateIndex
                    cmbEAIInput1Mode.Visible = True

                    txtEAIInput1Text.Enabled = True

                    txtEAIInput1Text.Text = eaiMap.Item(1).InpuText
                    txtEAIInput1Text.Visible = True

                    ' Baselines are taken only after text and mode are final, so the loaded values
                    ' do not register as edits.
                    cmbEAIInput1Mode.updateInitialValue(cmbEAIInput1Mode.Text)
                    txtEAIInput1Text.updateInitialValue(txtEAIInput1Text.Text)
                Else
                    ' With no alarm inputs, only the text box is disabled; the labels and combo
                    ' keep whatever state they had.
                    txtEAIInput1Text.Enabled = False
                End If

                ' Same steps for input 2, which needs at least two alarms.
                If totalEai > 1 Then
                    lblEAIInput2.Visible = True
                    lblEAI2CurrentStatus.Text = GlobalMethods.getEAIStatusByEnum(eaiMap.Item(2).Status)
                    lblEAI2CurrentStatus.ForeColor = getEAIStatusColorByEnum(eaiMap.Item(2).Status)
                    lblEAI2CurrentStatus.Visible = True

                    cmbEAIInput2Mode.Items.Clear()

                    cmbEAIInput2Mode.Items.AddRange(New Object() {GlobalConsts.WmuxEAIState_Enabled, _
                                                                  GlobalConsts.WmuxEAIState_Disabled})

                    cmbEAIInput2Mode.Text = GlobalMethods.getEAIAdminStateByEnum(eaiMap.Item(2).AdminState)
                    adminStateIndex = cmbEAIInput2Mode.FindStringExact(cmbEAIInput2Mode.Text)
                    cmbEAIInput2Mode.SelectedIndex = adminStateIndex
                    cmbEAIInput2Mode.Visible = True

                    txtEAIInput2Text.Text = eaiMap.Item(2).InpuText
                    txtEAIInput2Text.Visible = True
                    txtEAIInput2Text.Enabled = True
                    cmbEAIInput2Mode.updateInitialValue(cmbEAIInput2Mode.Text)
                    txtEAIInput2Text.updateInitialValue(txtEAIInput2Text.Text)
                Else
                    txtEAIInput2Text.Enabled = False
                End If

                ' Same steps for input 3, which needs at least three alarms.
                If totalEai > 2 Then
                    lblEAIInput3.Visible = True

                    lblEAI3CurrentStatus.Text = GlobalMethods.getEAIStatusByEnum(eaiMap.Item(3).Status)
                    lblEAI3CurrentStatus.ForeColor = getEAIStatusColorByEnum(eaiMap.Item(3).Status)
                    lblEAI3CurrentStatus.Visible = True

                    cmbEAIInput3Mode.Items.Clear()

                    cmbEAIInput3Mode.Items.AddRange(New Object() {GlobalConsts.WmuxEAIState_Enabled, _
                                                                  GlobalConsts.WmuxEAIState_Disabled})

                    cmbEAIInput3Mode.Text = GlobalMethods.getEAIAdminStateByEnum(eaiMap.Item(3).AdminState)
                    adminStateIndex = cmbEAIInput3Mode.FindStringExact(cmbEAIInput3Mode.Text)
                    cmbEAIInput3Mode.SelectedIndex = adminStateIndex
                    cmbEAIInput3Mode.Visible = True

                    txtEAIInput3Text.Text = eaiMap.Item(3).InpuText
                    txtEAIInput3Text.Visible = True
                    txtEAIInput3Text.Enabled = True

                    cmbEAIInput3Mode.updateInitialValue(cmbEAIInput3Mode.Text)
                    txtEAIInput3Text.updateInitialValue(txtEAIInput3Text.Text)
                Else
                    txtEAIInput3Text.Enabled = False
                End If

                ' Same steps for input 4, which needs at least four alarms.
                If totalEai > 3 Then

                    lblEAIInput4.Visible = True
                    lblEAI4CurrentStatus.Text = GlobalMethods.getEAIStatusByEnum(eaiMap.Item(4).Status)
                    lblEAI4CurrentStatus.ForeColor = getEAIStatusColorByEnum(eaiMap.Item(4).Status)
                    lblEAI4CurrentStatus.Visible = True

                    cmbEAIInput4Mode.Items.Clear()

                    cmbEAIInput4Mode.Items.AddRange(New Object() {GlobalConsts.WmuxEAIState_Enabled, _
                                                                  GlobalConsts.WmuxEAIState_Disabled})

                    cmbEAIInput4Mode.Text = GlobalMethods.getEAIAdminStateByEnum(eaiMap.Item(4).AdminState)
                    adminStateIndex = cmbEAIInput4Mode.FindStringExact(cmbEAIInput4Mode.Text)
                    cmbEAIInput4Mode.SelectedIndex = adminStateIndex
                    cmbEAIInput4Mode.Visible = True

                    txtEAIInput4Text.Text = eaiMap.Item(4).InpuText
                    txtEAIInput4Text.Visible = True
                    txtEAIInput4Text.Enabled = True

                    cmbEAIInput4Mode.updateInitialValue(cmbEAIInput4Mode.Text)
                    txtEAIInput4Text.updateInitialValue(txtEAIInput4Text.Text)
                Else
                    txtEAIInput4Text.Enabled = False
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub FillFreqAttr()
        Try

            ' A missing product ID or a high-resolution product leaves the channel list and
            ' udSpecific untouched.
            If m_productID Is Nothing OrElse m_productID.IsHighResolution Then Return

            Dim orderedRange() As String = Nothing
            ' With central frequency support, the list and limits come from the frequency manager
            ' and the site reflector. Otherwise they come from the product ID, with the list
            ' passed through removeDisabledFrequencies.
            If CentralFrequencySupported Then
                orderedRange = Link.FrequencyManager.GetDefaultFrequencies(m_community)
                High = m_ODUReflectionObjRef.AirMaxfreq
                Low = m_ODUReflectionObjRef.AirMinfreq
                Increment = m_ODUReflectionObjRef.AirFrequencyResolution
            Else
                orderedRange = m_productID.Range
                Low = m_productID.MinRange
                High = m_productID.MaxRange
                'Filter channels
                orderedRange = removeDisabledFrequencies(orderedRange)

                Increment = m_productID.Increment
            End If
            ' Items are appended; the list is not cleared first.
            cbxChannel.Items.AddRange(orderedRange)
            ' The Decimal(Int32()) form takes low, mid and high bits plus flags, and 196608 is 3
            ' shifted left 16 bits, a scale of 3. The stored number is therefore divided by 1000:
            ' a High of 5850 becomes 5.850. The same scaling applies to Minimum, Value and
            ' Increment below, so an Increment of 5 becomes 0.005.
            udSpecific.Maximum = New Decimal(New Integer() {High, 0, 0, 196608})
            udSpecific.Minimum = New Decimal(New Integer() {Low, 0, 0, 196608})

            ' VB "/" is floating division, so a Low of 5725 prints as 5.725 and not 5. The tooltip
            ' and the control show the same three-decimal values.
            Information.SetToolTip(udSpecific, GlobalResource.frmCnfgMilRTMsg_FreqRange & " " & _
                                                 String.Format("{0:0.000}", Convert.ToDouble(Low / 1000)) & _
                                                 " - " & String.Format("{0:0.000}", Convert.ToDouble(High / 1000)) & _
                                                 " " & GlobalResource.genTxtGHzUnits)
            ' The start value is set after both limits, so Low is already inside the range.
            udSpecific.Value = New Decimal(New Integer() {Low, 0, 0, 196608})
            udSpecific.Increment = New Decimal(New Integer() {Increment, 0, 0, 196608})

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub FillAgingAttr()
        Try
            lblODUMode.Text = GlobalResource.frmCnfgMilRTTxt_lblOduHubMode
            Information.SetToolTip(txtAging, GlobalResource.frmCnfgMilRTMsg_OduModeRange)
            ' String.Equals compares ordinally and ignores Option Compare Text, so a name of
            ' "unknown" in another case would still enable the box.
            txtAging.Enabled = (m_ODUReflectionObjRef.IDUObj IsNot Nothing AndAlso _
                                Not m_ODUReflectionObjRef.IDUObj.Name.Equals(GlobalConsts.Unknown))
            ' The bridge option is only ever disabled here, never re-enabled, so it otherwise
            ' keeps its designer state.
            If m_productID.AtddSupported = True AndAlso _
               m_ODUReflectionObjRef.BridgeConfigEnabled = False Then
                optODUModeBridge.Enabled = False
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub FillDateTimeAttr()
        Try
            Information.SetToolTip(udDTOffset, GlobalResource.frmCnfgMilRTMsg_DTRange)

            ' Binds the date-time label to the real-date-time variable. The new list replaces any
            ' earlier one and holds that single "name|index" entry.
            lblDateTime.set_VarName(ATTR_AGN_REAL_DATETIME)
            arrDTCList = New List(Of String)

            'Now we add to the DTC List the variable that shows the Real Date Time in seconds
            'This variable is needed to calculate the Date & Time later.
            arrDTCList.Add(lblDateTime.get_VarName() & "|" & _
                           lblDateTime.get_VarIndex())
            updateDTCOffsetDisplayedValue()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' All eight port combos are cleared and rebuilt. Desired ports 1 and 2 get five speed choices
    ''' with Disabled appended sixth. Port 3 gets whatever GetDesiredLanPortStates returns for
    ''' gbeState. The FM combos for ports 1 to 3 share a four-item list. The SFP offers only 100 FD
    ''' and 1G FD speeds, and only No Action in its FM combo.
    ''' </summary>
    Private Sub FillCEMAttr(gbeState As GlobalMethods.CombinedGbeState)
        Try
            Dim arrShortInput() As String = Nothing
            cbxDesiredPort1.Items.Clear()
            cbxDesiredPort2.Items.Clear()
            cbxDesiredPort3.Items.Clear()
            cbxDesiredPortSFP.Items.Clear()
            cbxFMPort1.Items.Clear()
            cbxFMPort2.Items.Clear()
            cbxFMPort3.Items.Clear()
            cbxFMPortSFP.Items.Clear()

            cbxDesiredPort2.Items.AddRange(New Object() {GlobalConsts.WmuxLAN10_HD, _
                                                         GlobalConsts.WmuxLAN100_HD, _
                                                         GlobalConsts.WmuxLAN10_FD, _
                                                         GlobalConsts.WmuxLAN100_FD, _
                                                         GlobalConsts.WmuxLANAutoDetect})
            cbxDesiredPort1.Items.AddRange(New Object() {GlobalConsts.WmuxLAN10_HD, _
                                                         GlobalConsts.WmuxLAN100_HD, _
                                                         GlobalConsts.WmuxLAN10_FD, _
                                                         GlobalConsts.WmuxLAN100_FD, _
                                                         GlobalConsts.WmuxLANAutoDetect})
            cbxDesiredPort1.Items.Add(GlobalConsts.WmuxLANDisabled)
            cbxDesiredPort2.Items.Add(GlobalConsts.WmuxLANDisabled)

            arrShortInput = GlobalMethods.GetDesiredLanPortStates(gbeState)

            cbxDesiredPort3.Items.Clear()

            cbxDesiredPort3.Items.AddRange(arrShortInput)


            cbxFMPort1.Items.AddRange(New Object() {GlobalConsts.WmuxLANNoAction, _
                                                    GlobalConsts.WmuxLAN10_HD, _
                                                    GlobalConsts.WmuxLAN10_FD, _
                                                    GlobalConsts.WmuxLANDisabled})
            cbxFMPort2.Items.AddRange(New Object() {GlobalConsts.WmuxLANNoAction, _
                                                    GlobalConsts.WmuxLAN10_HD, _
                                                    GlobalConsts.WmuxLAN10_FD, _
                                                    GlobalConsts.WmuxLANDisabled})
            cbxFMPort3.Items.AddRange(New Object() {GlobalConsts.WmuxLANNoAction, _
                                                    GlobalConsts.WmuxLAN10_HD, _
                                                    GlobalConsts.WmuxLAN10_FD, _
                                                    GlobalConsts.WmuxLANDisabled})

            cbxDesiredPortSFP.Items.AddRange(New Object() {GlobalConsts.WmuxLAN100_FD, _
                                                           GlobalConsts.WmuxLAN1G_FD})
            cbxFMPortSFP.Items.AddRange(New Object() {GlobalConsts.WmuxLANNoAction})

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub CheckVisibility()
        Try
            ' The license key panel needs both combo-product support and a supervisor user.
            pnlLinkLockSite.Visible = m_productID.LinkLockSupported
            pnlLicenseKey.Visible = m_productID.ComboProductsSupported AndAlso _
                                    m_productID.UserType = GlobalConsts.eUserType.Supervisor
            ' The summary is built from the title, a blank line, and then one line per advanced
            ' tab. Each line starts with Convert.ToChar(9), a tab character, followed by a line
            ' break, "- ", the tab caption and another line break.
            lblAdvanced.Text = GlobalResource.frmCnfgMilRTMsg_AdvanceTitle & Environment.NewLine & Environment.NewLine
            lblAdvanced.Text += Convert.ToChar(9) + Environment.NewLine & "- " & tpAdvEthernet.Text & Environment.NewLine
            lblAdvanced.Text += Convert.ToChar(9) + Environment.NewLine & "- " & tpAdvServices.Text & Environment.NewLine
            lblAdvanced.Text += Convert.ToChar(9) + Environment.NewLine & "- " & tpAdvExtAlarms.Text & Environment.NewLine
            lblAdvanced.Text += Convert.ToChar(9) + Environment.NewLine & "- " & tpAdvOperations.Text & Environment.NewLine

            ' The false radar entry is listed only while that feature reports itself enabled.
            If falseRadarTabItemControl.IsFalseRadarEnabled Then
                lblAdvanced.Text += Convert.ToChar(9) + Environment.NewLine & "- " & GlobalResource.FalseRadarTitle & Environment.NewLine
            End If

            ' DirectCast throws InvalidCastException when the product ID is not a CProductID2000.
            ' The Catch then logs it and LinkStatusUpdated is skipped.
            syncLossThreshold.Visible = DirectCast(m_productID, CProductID2000).OduSyncLossSupported

            If Not Link.BasicDataObj Is Nothing Then
                LinkStatusUpdated()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A fresh INIClass is created on every call. LOC selects the local product ID and site
    ''' reflector; any other community value selects the remote ones. The HSS tab is told which site
    ''' it is on.
    ''' </summary>
    Private Sub SetEntries()
        Try
            m_Ini = New INIClass()

            If (m_community = GlobalConsts.eCommunityType.LOC) Then
                m_productID = Link.LocalProductId
                m_ODUReflectionObjRef = Link.LocalSiteReflector
                hssSiteTabItemControl.CurrentSite = GlobalConsts.eSites.LOC
            Else
                m_productID = Link.RemoteProductId
                m_ODUReflectionObjRef = Link.RemoteSiteReflector
                hssSiteTabItemControl.CurrentSite = GlobalConsts.eSites.RMT
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

End Class
