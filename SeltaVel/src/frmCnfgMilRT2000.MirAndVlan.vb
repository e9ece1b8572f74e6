Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalMethods
Imports WmuxBusinessLogic.Devices
Imports WmuxBusinessLogic.Link
Imports BrireNor.WinForm
Imports WmuxWizard
Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'MIR

    ' BRS


#End Region


#Region "MIR"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	A subroutine for setting the items of the MIR combobox
    '
    '
    'Parameters:
    '
    ' p_MIRCielingValue
    '
    'Return Values
    '
    '	None
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 14/04/2014  Creation of new sub
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub loadMIRValues(ByVal p_MIRCielingValue As Integer)
        Try
            Const c_MIR_MIN_VALUE As Integer = 4096

            Dim MIRValue As Integer
            Dim MIRIndex As Integer
            Dim strComboLst As ArrayList = New ArrayList
            Dim intComboLst As List(Of Integer) = New List(Of Integer)

            'creating list to be added to MIR combo
            strComboLst.Add(MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY)
            ' The list is Central, the ceiling, the powers of two from 4096 that lie below the
            ' ceiling in descending order, then Manual. With a ceiling of 51200 it is Central,
            ' 51200, 32768, 16384, 8192, 4096, Manual. A ceiling of 4096 or less leaves only
            ' Central and Manual.
            If (p_MIRCielingValue > c_MIR_MIN_VALUE) Then

                'adding MIR max known value when it is bigger than the min MIR
                Dim tempHelper As Integer = p_MIRCielingValue
                strComboLst.Add(tempHelper)

                'adding other standard values of MIR
                tempHelper = c_MIR_MIN_VALUE
                While (tempHelper < p_MIRCielingValue)
                    intComboLst.Add(tempHelper)
                    tempHelper = tempHelper * 2
                End While

                If (intComboLst.Count > 0) Then
                    ' The values are collected in ascending order while doubling, so they are
                    ' reversed to follow the ceiling from largest to smallest.
                    intComboLst.Reverse()
                    strComboLst.AddRange(intComboLst)
                End If

            End If
            strComboLst.Add(MANUAL_STR)

            'filling combo with list content
            cbxMIR.Items.Clear()
            cbxMIR.Items.AddRange(strComboLst.ToArray)

            'showing central value in combo as default
            cbxMIR.SelectedIndex = 0

            'getting MIR in device, to show it in the combobox
            udSpecificMIR.Minimum = 256
            udSpecificMIR.Maximum = p_MIRCielingValue
            udSpecificMIR.Increment = 1

            ' Without a device object, MIRValue stays 0 and the form shows Central.
            If Not m_ODUReflectionObjRef Is Nothing Then
                MIRValue = m_ODUReflectionObjRef.MaxEthInfoRate()
            End If

            'choosing MIR data to be shown in GUI
            If (MIRValue = 0) Then
                ' 0 from the device means not limited, so the Central entry is selected.
                MIRIndex = cbxMIR.Items.IndexOf(MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY)
            Else
                ' The items are boxed Integers, so Contains and IndexOf match only when the device
                ' value equals one of them exactly. Any other nonzero rate is shown through Manual
                ' with the spinner holding it.
                If Not cbxMIR.Items.Contains(MIRValue) Then
                    MIRIndex = cbxMIR.Items.IndexOf(MANUAL_STR)
                Else
                    MIRIndex = cbxMIR.Items.IndexOf(MIRValue)
                End If
            End If

            ' IndexOf returns -1 when the entry is absent, so selection falls back to the first
            ' item.
            If MIRIndex < 0 Then
                MIRIndex = 0
            End If

            cbxMIR.SelectedIndex = MIRIndex

            ' This records the displayed text as the combo's baseline, which is what IsDirty
            ' compares against.
            cbxMIR.updateInitialValue(cbxMIR.Text)

            ' A device value of 0 (not limited) is clamped to the spinner minimum of 256. The
            ' spinner therefore shows 256 while Central is selected, and that clamped value
            ' becomes the dirty baseline.
            updateMIRSpecificValue(MIRValue)

            m_MIRValuesLoaded = True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	A subroutine for setting the manual MIR value within its bounds
    '
    '
    'Parameters:
    '
    ' Byval p_MIRValue as Integer
    '
    'Return Values
    '
    '	None
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 17/04/2014  Creation of new sub
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub updateMIRSpecificValue(ByVal p_MIRValue As Integer)
        Try
            If (p_MIRValue < udSpecificMIR.Minimum) Then
                udSpecificMIR.Value = udSpecificMIR.Minimum
            ElseIf (p_MIRValue > udSpecificMIR.Maximum) Then
                udSpecificMIR.Value = udSpecificMIR.Maximum
            Else
                udSpecificMIR.Value = p_MIRValue
            End If

            ' The baseline is taken after clamping so that IsMIRDirty compares against what the
            ' spinner actually shows, not the raw device value.
            m_MIROriginalValue = udSpecificMIR.Value
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	A function that validates MIR data
    '
    '
    'Parameters:
    '
    ' p_selectedControl as Control
    ' p_errMessage as String
    '
    'Return Values
    '
    ' Returns Boolean 
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 15/04/2014  Creation of new function
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function isMIRValid(ByRef p_selectedControl As Control, _
                                ByRef p_errMessage As String) As Boolean

        Try
            Dim retVal As Boolean = False
            Dim numValue As Integer

            Dim setBack As Boolean = False

            Dim errFound As Boolean = False

            p_errMessage = ""

            'check invalid combo value
            If Not cbxMIR.Text Is Nothing AndAlso cbxMIR.Text.Equals(MANUAL_STR) Then
                'check invalid MIR values on NUD 
                If isNumeric(udSpecificMIR.Text) Then
                    Try
                        ' Convert.ToInt32 throws on text it cannot parse as a whole Int32, such as
                        ' a fraction. That case is reported with the same bounds message as an
                        ' out-of-range value.
                        numValue = Convert.ToInt32(udSpecificMIR.Text)
                    Catch ex As Exception
                        errFound = True
                    End Try
                    If Not errFound Then
                        If numValue < udSpecificMIR.Minimum _
                            OrElse numValue > udSpecificMIR.Maximum Then
                            errFound = True
                        Else
                            retVal = True
                        End If
                    End If
                Else
                    retVal = False
                End If
            Else
                ' Predefined combo entries come from the list built in loadMIRValues, so only the
                ' Manual entry needs range checking.
                retVal = True
            End If

            If errFound Then
                p_selectedControl = udSpecificMIR
                p_errMessage = String.Format(MIR_ERR_MESSAGE_BOUNDS, _
                               udSpecificMIR.Minimum.ToString, _
                               udSpecificMIR.Maximum.ToString)
                retVal = False
            End If

            Return retVal

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            p_selectedControl = udSpecificMIR
            p_errMessage = MIR_ERR_MESSAGE_GENERAL
            Return False
        End Try

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	A function that converts the user selection in the combobox to
    '   an integer value according to the selected value.
    '
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    ' Returns Integer for the user MIR choice
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 17/04/2014  Creation of new function
    ' 02/03/2014  MR WMUX10.2 - Manager GUI - MIR not 
    '             configurable when LCT is operational
    '             Fixed to support reading the MIR from the device instead 
    '             of the DB when user choose not limited value(which displayed 
    '             to user in the GUI as "Central" string).
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function getMIRDesiredValue() As Integer
        Try
            Dim numValue As Integer = -1

            If Not m_productID Is Nothing _
                AndAlso m_productID.MIRSupported Then

                If cbxMIR.Text.Equals(MANUAL_STR) _
                    AndAlso isNumeric(udSpecificMIR.Value) Then

                    numValue = CInt(udSpecificMIR.Value)

                ElseIf Not cbxMIR Is Nothing _
                    AndAlso Not cbxMIR.Text Is Nothing _
                    AndAlso Not cbxMIR.Text.Equals("") Then

                    If cbxMIR.Text.Equals(MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY) Then

                        numValue = 0

                    ElseIf cbxMIR.Text.Equals(MANUAL_STR) Then

                        numValue = 0

                    ElseIf isNumeric(cbxMIR.Text) Then

                        numValue = Convert.ToInt32(cbxMIR.Text)

                    Else

                        numValue = -1

                    End If

                Else

                    numValue = -1

                End If
            End If

            ' The result is -1 when MIR is unsupported or no usable selection exists, 0 for not
            ' limited (Central), and otherwise the rate taken from the combo or the spinner.
            Return numValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        End Try
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	A subroutine for setting the error provider icon according to errMessage
    '   param string.
    '
    '
    'Parameters:
    '
    ' p_errMessage as String
    '
    'Return Values
    '
    ' None
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 24/04/2014  Creation of new sub
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub setMIRErrorIcon(ByVal p_errMessage As String)
        Try
            If Not p_errMessage Is Nothing AndAlso Not epCfg Is Nothing Then
                ' An empty message clears the icon on both MIR controls. A Nothing message leaves
                ' both untouched.
                If p_errMessage.Equals("") Then
                    If Not cbxMIR Is Nothing Then
                        epCfg.SetError(cbxMIR, p_errMessage)
                    End If

                    If Not udSpecificMIR Is Nothing Then
                        epCfg.SetError(udSpecificMIR, p_errMessage)
                    End If
                ElseIf Not cbxMIR.Text Is Nothing AndAlso cbxMIR.Text.Equals(MANUAL_STR) Then
                    'showing error icon over manual value text box
                    epCfg.SetError(udSpecificMIR, p_errMessage)
                ElseIf Not cbxMIR Is Nothing AndAlso cbxMIR.Visible Then
                    'showing error icon over predefined MIR values combobox
                    epCfg.SetError(cbxMIR, p_errMessage)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	A subroutine for updateing mir values in the controls, after a successfull
    '   update, which according to the updated value.
    '
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    ' None
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 01/06/2014  Creation of new sub
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub UpdateMIRValues()
        ' This repeats the selection part of loadMIRValues to show the value re-read from the
        ' device. The item list and the spinner bounds are not rebuilt, so they keep the ceiling
        ' used at load.
        Try
            Dim MIRValue As Integer
            Dim MIRIndex As Integer

            If Not m_ODUReflectionObjRef Is Nothing Then
                MIRValue = m_ODUReflectionObjRef.MaxEthInfoRate()
            End If

            'choosing MIR data to be shown in GUI
            If (MIRValue = 0) Then
                MIRIndex = cbxMIR.Items.IndexOf(MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY)
            Else
                If Not cbxMIR.Items.Contains(MIRValue) Then
                    MIRIndex = cbxMIR.Items.IndexOf(MANUAL_STR)
                Else
                    MIRIndex = cbxMIR.Items.IndexOf(MIRValue)
                End If
            End If

            If MIRIndex < 0 Then
                MIRIndex = 0
            End If

            cbxMIR.SelectedIndex = MIRIndex

            cbxMIR.updateInitialValue(cbxMIR.Text)

            updateMIRSpecificValue(MIRValue)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	Returns currently configured MIR
    '
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    ' Returns int for Max Information Rate
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 01/06/2014  Creation of new function
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function getMIRCieling() As Integer
        Try
            ' The ceiling is the device's own MaxMir for ATDD products without bridge
            ' configuration and for diversity products. Every other case, including an exception
            ' such as a missing product ID, falls back to 51200.
            If m_productID.AtddSupported Then
                If (m_ODUReflectionObjRef.BridgeConfigEnabled) Then
                    Return 51200
                Else
                    Return m_ODUReflectionObjRef.MaxMir()
                End If
            ElseIf m_productID.DiversitySupported Then
                Return m_ODUReflectionObjRef.MaxMir()
            Else
                Return 51200
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return 51200
        End Try
    End Function

#End Region

#Region "MIR Properties"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	A property that returns if the MIR was changed.
    '
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    ' Returns boolean value
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 27/04/2014  Creation of new function
    ' 06/05/2014  MR WMUX6.0 RT2000 - AC port mirrors 
    '             current Global only value, adding bolean flag for data 
    '             loaded.
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private ReadOnly Property IsMIRDirty() As Boolean
        Get
            Dim bRet As Boolean = False
            Dim udMIRValue As String

            ' Before loadMIRValues finishes, MIR never counts as dirty. This keeps control events
            ' raised during loading from enabling Apply.
            If m_MIRValuesLoaded Then
                bRet = cbxMIR.IsDirty

                udMIRValue = udSpecificMIR.Text

                'checking numeric values in nudSpecificMIR
                If Not udMIRValue Is Nothing AndAlso isNumeric(udMIRValue) Then
                    ' The form is dirty if the combo selection changed or the spinner text differs
                    ' from the loaded baseline. Non-numeric spinner text is ignored here because
                    ' the TextChanged handler replaces it.
                    bRet = bRet Or (m_MIROriginalValue <> Convert.ToDecimal(udMIRValue))
                End If

            End If

            Return bRet

        End Get
    End Property

#End Region

#Region "Events MIR"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	An event handler that handles selected item changed
    '
    '
    'Parameters:
    '
    ' sender, e
    '
    'Return Values
    '
    '	None
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 17/04/2014  Creation of new sub
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub cbxMIR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxMIR.SelectedIndexChanged
        Try
            Dim showMIRValue As Boolean = False

            If Not cbxMIR Is Nothing AndAlso _
                Not cbxMIR.Text Is Nothing AndAlso _
                cbxMIR.Text.Equals(MANUAL_STR) Then

                showMIRValue = True

            Else
                showMIRValue = False
            End If

            ' The manual spinner is visible only while Manual is selected.
            udSpecificMIR.Visible = showMIRValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	an event handler that handles an input in to the nud
    '
    '
    'Parameters:
    '
    ' sender, e
    '
    'Return Values
    '
    ' None
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 14/06/2012  Version: 01.00.03 - Limit the MIR to 50000 value
    '             removed the check that not allows the numeric box to increase
    '             into a forbidden value. only checks if the insert value greater
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub udSpecificMIR_TextChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles udSpecificMIR.TextChanged
        Try
            If Not udSpecificMIR Is Nothing _
                AndAlso Not udSpecificMIR.Text Is Nothing _
                AndAlso isNumeric(udSpecificMIR.Text) Then

                Dim udMIRValue As Decimal = Convert.ToDecimal(udSpecificMIR.Text)

                ' Text above the maximum is reset to the maximum at once. Text below the minimum
                ' is left here and rejected later by isMIRValid. Setting Text raises this event
                ' again, but the new value is in range, so it stops there.
                If udMIRValue > udSpecificMIR.Maximum Then
                    udMIRValue = udSpecificMIR.Maximum
                    udSpecificMIR.Text = udMIRValue.ToString
                End If

            ElseIf Not udSpecificMIR Is Nothing _
                AndAlso Not udSpecificMIR.Text Is Nothing Then

                ' Any non-numeric text, including an emptied box, is replaced by the minimum.
                udSpecificMIR.Text = udSpecificMIR.Minimum.ToString

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region ' MIR

#Region "BRS"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	Refreshes the apply button state when the BRS control changes
    '
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    ' None
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 18/06/2013  New BRS changes for MR WMUX09 , treating exceptions
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub m_ctlBRSConfig_Changed()
        Try
            If Loaded Then

                ' Errors are cleared and Apply is re-evaluated on each BRS change, but only once
                ' the form is loaded.
                CleanErrors()
                cmdApply.Enabled = IsDirty()

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	An event that gets the errors from BRS user control and handles 
    '   appropriately.
    '
    '
    'Parameters:
    '
    '   ByRef p_selectedControl As Control, p_errMessage as String
    '
    'Return Values
    '
    ' Returns Boolean 
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 17/06/2013  new function for BRS control errors handle
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function isBRSValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        Try
            ' The ByRef control and message are never set here. On an exception the function
            ' result stays at its default of False.
            isBRSValid = m_ctlBRSConfig.IsBRSValid()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '   Init BRS control if device supports
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    ' None
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 17/06/2013  
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function InitHRData() As Boolean
        Try
            If m_ctlBRSConfig IsNot Nothing Then
                ' BRS-capable products get full BRS initialisation. High-resolution products
                ' without BRS have the BRS controls hidden and get only the basic data.
                If (m_productID.BRSSupported) Then
                    m_ctlBRSConfig.InitBRSData(m_ODUReflectionObjRef, Nothing, GlobalConsts.eSites.MASTER)
                ElseIf (m_productID.IsHighResolution) Then
                    m_ctlBRSConfig.HideBrsControls()
                    m_ctlBRSConfig.InitData(m_ODUReflectionObjRef, Nothing, GlobalConsts.eSites.MASTER)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '   Set new BRS control value 
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    ' Boolean value which determend if success or failter
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 17/06/2013  
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function SetBRSValues() As Boolean
        Try
            Dim retVal As Boolean = True

            If Not m_ctlBRSConfig Is Nothing AndAlso _
               Not m_ODUReflectionObjRef Is Nothing Then
                ' Only the fields the BRS control reports as dirty are copied to the device
                ' object, and one setObjData call writes them together.
                If m_ctlBRSConfig.IsBRSDirty Then
                    If m_ctlBRSConfig.IsCBWDirty Then
                        m_ODUReflectionObjRef.CurrentChannelBandwidthValue = m_ctlBRSConfig.CBWValue
                    End If
                    If m_ctlBRSConfig.IsBandPlanDirty Then
                        m_ODUReflectionObjRef.AirBandPlan = m_ctlBRSConfig.BandPlan
                    End If
                    If m_ctlBRSConfig.IsFrequencyDirty Then
                        m_ODUReflectionObjRef.CurrentAirFrequency = m_ctlBRSConfig.AirFrequency
                    End If
                    retVal = m_ODUReflectionObjRef.setObjData()
                    ' Baselines move only after a successful write, so a failed write leaves the
                    ' fields dirty for the next Apply.
                    If retVal Then
                        m_ctlBRSConfig.UpdateCBWInitialValue()
                        m_ctlBRSConfig.UpdateBandPlanInitialValue()
                        m_ctlBRSConfig.UpdateAirFrequencyInitialValue()
                    End If
                Else
                    ' When nothing is dirty, or the control or device object is missing, no write
                    ' happens and True is returned.
                    Return retVal
                End If
            End If
            SetBRSValues = retVal
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '   The BRS control has two differnt mode 
    '       1 - activation mode - wait for user activation in order to apply new configuraion on the system 
    '           1.1 - Pending on Activation - change the notifition the false if user complete on activate change
    '           1.2 - Pending on Reset - hide the notification and disable the control, wait for sys double reset
    '       2 - none activation mode - the button apply will be used to commit the new change (RT2000)
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    ' Boolean value if valid
    '
    '
    'Revision History
    '
    '   Date      Description
    ' ----------  ------------------------------------------------------------
    ' 18/06/2013  New BRS Change
    '
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function EnableHR() As Boolean
        Try
            'Enable BRS only for the Master site only if product supports HR
            If (m_productID.IsHighResolution) Then
                If ((Not m_ctlBRSConfig Is Nothing)) Then
                    ' In read-only mode the control is disabled and the notification is hidden,
                    ' whatever the link status.
                    If BLCLAdapter.ReadOnlyMode Then
                        m_ctlBRSConfig.Enabled = False
                        m_ctlBRSConfig.NotificationLabelVisible = False
                    Else
                        Select Case Link.BasicDataObj.LinkStatus
                            ' While the link is pending activation, edits are allowed and the
                            ' activate notification is shown.
                            Case eLinkStatus.LS_PENDING_ON_ACTIVATE
                                m_ctlBRSConfig.Enabled = True
                                m_ctlBRSConfig.NotificationLabelVisible = True
                                m_ctlBRSConfig.NotificationLabelText = GlobalResource.ctlBRSConfigMsg_ActivateNotification
                                m_ctlBRSConfig.NotificationIcon = eNotifyIcon.ACTIVATE
                            Case Else
                                ' In any other status, editing is allowed only while no link is
                                ' available.
                                If LinkManager.LinkAvailable Then
                                    m_ctlBRSConfig.Enabled = False
                                    m_ctlBRSConfig.NotificationLabelVisible = False
                                Else
                                    m_ctlBRSConfig.Enabled = True
                                    m_ctlBRSConfig.NotificationLabelVisible = False
                                End If
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

#End Region

#Region "VLAN"

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Name: InitVLANParams 
    '
    'Desription : This function check the VLAN support and init the VLAN panel 
    '       
    'Return - NONE
    '
    'Param: 
    '     NONE 
    '
    'Revision History:
    '
    'Date       Version    CR no.         Description
    '__________________________________________________________________ 
    '
    '01/02/2015 WMUX11.0   Removal VLAN validation
    '29/10/2014 WMUX11.0   Adapt manager VLAN set with licencing
    '10/04/2013 WMUX09.0   Tooltip information proper texts
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub InitVLANParams()
        Try
            ' Check support 
            If m_productID.VLANSupported AndAlso Not m_ODUReflectionObjRef Is Nothing Then

                If Not m_VLANInitiated Then
                    Information.SetToolTip(m_VLANId, GlobalResource.frmCnfgMilRTMsg_VlanIdRange & " " & 1 & "-" & 4094)
                    Information.SetToolTip(m_VLANPriority, GlobalResource.frmCnfgMilRTMsg_VlanPriorityRange & " " & 0 & "-" & 7)
                End If

                ' The flag is cleared while the checkbox is set from the device so that
                ' m_VLANEnabled_CheckedChanged ignores this change. It is raised again only after
                ' all VLAN fields and their baselines are loaded.
                m_VLANInitiated = False

                ' Assign values 
                m_VLANEnabled.Checked = Convert.ToBoolean(m_ODUReflectionObjRef.VLANIdValue)
                m_VLANEnabled.UpdateInitialValue(m_VLANEnabled.Checked)
            
                'Enable the fields in case of LCT 
                If Not BLCLAdapter.ReadOnlyMode Then
                    m_VLANId.Enabled = m_VLANEnabled.Checked
                    m_VLANPriority.Enabled = m_VLANEnabled.Checked
                End If

                If m_VLANEnabled.Checked Then
                    m_VLANId.Text = m_ODUReflectionObjRef.VLANIdValue.ToString
                    m_VLANPriority.Text = m_ODUReflectionObjRef.VLANPriorityValue.ToString
                    m_vlanIdCurrent = m_ODUReflectionObjRef.VLANIdValue
                Else
                    ' When VLAN is off, the fields are blanked and the current ID is 0, so the
                    ' stored baselines are empty strings.
                    m_VLANId.Text = String.Empty
                    m_VLANPriority.Text = String.Empty
                    m_vlanIdCurrent = 0
                End If

                m_VLANId.UpdateInitialValue(m_VLANId.Text)
                m_VLANPriority.UpdateInitialValue(m_VLANPriority.Text)

                ' Error icons left over from an earlier validation are cleared on each reload.
                epCfg.SetError(m_VLANId, "")
                epCfg.SetError(m_VLANPriority, "")

                m_VLANInitiated = True

            Else
                ' Hide VLAN UI 
                TabControlManagement.Controls.Remove(tpVLAN)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Name: isVLANValid 
    '
    'Desription : This function check the VLAN params validity 
    '
    '
    'Return - Boolean 
    '
    'Param: p_selectedControl - error control, p_errMessage  - error message 
    '
    'Revision History:
    '
    'Date       Version    CR no.         Description
    '__________________________________________________________________ 
    '
    '01/02/2015 WMUX11.0   Removal VLAN validation
    '14/05/2013 WMUX09.0
    '20/03/2013 WMUX9.0    VLAN usage
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function isVLANValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        Try
            p_errMessage = ""

            ' Values are checked only while VLAN is enabled. The ID must be 1–4094, which excludes
            ' the 802.1Q reserved IDs 0 and 4095. The priority must be 0–7, the range of the 3-bit
            ' priority field.
            If m_VLANEnabled.Checked Then
                ' Non-numeric text makes Convert.ToInt32 throw. The catch then returns False with
                ' an empty message and the control left unset.
                If m_VLANId.Text.Equals(String.Empty) OrElse Convert.ToInt32(m_VLANId.Text) < 1 OrElse Convert.ToInt32(m_VLANId.Text) > 4094 Then
                    p_selectedControl = m_VLANId
                    p_errMessage = VlanIdIsInvalid
                    Return False
                End If

                If m_VLANPriority.Text.Equals(String.Empty) OrElse Convert.ToInt32(m_VLANPriority.Text) < 0 OrElse Convert.ToInt32(m_VLANPriority.Text) > 7 Then
                    p_selectedControl = m_VLANPriority
                    p_errMessage = VlanPriorityIsInvalid
                    Return False
                End If
            End If
             
            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Name: SetVLANValues
    '
    'Desription : This function set the vlan values after user approve the changes 
    '             by press the apply button
    '
    'Return - boolean  
    '
    'Param: NONE 
    '
    'Revision History:
    '
    'Date       Version    CR no.         Description
    '__________________________________________________________________ 
    '
    '01/02/2015 WMUX11.0   Removal VLAN validation
    '28/10/2014 WMUX11.0   Removing VLAN Checkbox
    '25/02/2013 WMUX9.0
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function SetVLANValues() As Boolean
        Try
            Dim retVal As Boolean = True

            ' Nothing 
            If m_ODUReflectionObjRef Is Nothing Then
                Return False
            End If

            If m_VLANEnabled.IsDirty Then
                ' Turning VLAN on writes ID and priority together, and turning it off clears both.
                ' Either way one setObjData call carries the change, and the baselines move only
                ' if it succeeds.
                If m_VLANEnabled.Checked Then
                    m_ODUReflectionObjRef.VLANIdValue = Convert.ToInt32(m_VLANId.Text)
                    m_ODUReflectionObjRef.VLANPriorityValue = Convert.ToInt32(m_VLANPriority.Text)
                Else
                    ' Nothing assigns the property type's default value. For a numeric ID that is
                    ' 0, which InitVLANParams reads back as disabled.
                    m_ODUReflectionObjRef.VLANIdValue = Nothing
                    m_ODUReflectionObjRef.VLANPriorityValue = Nothing
                    m_VLANId.Text = String.Empty
                    m_VLANPriority.Text = String.Empty

                End If

                retVal = m_ODUReflectionObjRef.setObjData()

                If retVal Then
                    m_VLANId.UpdateInitialValue(m_VLANId.Text)
                    m_VLANPriority.UpdateInitialValue(m_VLANPriority.Text)
                    m_VLANEnabled.UpdateInitialValue(m_VLANEnabled.Checked)

                    UpdateVLANIdCurrentMember()
                End If
            Else
                ' When only the ID or only the priority changed, each one is written with its own
                ' setObjData call, ID first. Each baseline is updated only after its own write
                ' succeeds. Nothing is written while the checkbox is unchecked.
                If m_VLANId.IsDirty AndAlso m_VLANEnabled.Checked Then
                    m_ODUReflectionObjRef.VLANIdValue = Convert.ToInt32(m_VLANId.Text)
                    retVal = m_ODUReflectionObjRef.setObjData()

                    If retVal Then
                        m_VLANId.UpdateInitialValue(m_VLANId.Text)

                        UpdateVLANIdCurrentMember()
                    End If
                End If

                If m_VLANPriority.IsDirty AndAlso m_VLANEnabled.Checked Then
                    m_ODUReflectionObjRef.VLANPriorityValue = Convert.ToInt32(m_VLANPriority.Text)

                    If m_ODUReflectionObjRef.setObjData() Then
                        m_VLANPriority.UpdateInitialValue(m_VLANPriority.Text)
                    Else
                        retVal = False
                    End If
                End If
            End If

            Return retVal

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Name: m_VLANEnabled_CheckedChanged 
    '
    'Desription : This function change the status of vlan parameter fields when
    '             The vlan enabled box change state(checked,notchecked)  
    '
    'Return - NONE
    '
    'Param: sender, e
    '
    'Revision History:
    '
    'Date       Version    CR no.         Description
    '__________________________________________________________________ 
    '
    '01/02/2015 WMUX11.0   Removal VLAN validation
    '09/06/2013 WMUX9.0
    '26/02/2013 WMUX9.0
    '03/05/2012 WMUX8.0    Error flood
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub m_VLANEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_VLANEnabled.CheckedChanged
        Try
            'When is InitVLANParams - don't do anything
            If Not m_VLANInitiated Then
                Exit Sub
            End If

            ' Unchecking only disables the fields. Their text is kept until Apply writes the
            ' change.
            m_VLANId.Enabled = m_VLANEnabled.Checked
            m_VLANPriority.Enabled = m_VLANEnabled.Checked

            epCfg.SetError(m_VLANId, "")
            epCfg.SetError(m_VLANPriority, "")

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Name: UpdateVLANIdCurrentMember
    '
    'Desription : This function update the member for the current valid vlan id
    '             in the UI
    '
    'Return - NONE
    '
    'Param: NONE
    '
    'Revision History:
    '
    'Date       Version    CR no.         Description
    '__________________________________________________________________ 
    '
    '01/02/2015 WMUX11.0   Removal VLAN validation
    '30/10/2014 WMUX11.0   LR should support vlan
    '23/12/2013            RT2000 LCT load HR params to AC
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub UpdateVLANIdCurrentMember()
        ' An empty ID means VLAN is off and is stored as 0. Callers reach this only after a
        ' successful write of validated text, so Convert.ToInt32 gets a number.
        If String.IsNullOrEmpty(m_VLANId.Text) Then
            m_vlanIdCurrent = 0
        Else
            m_vlanIdCurrent = Convert.ToInt32(m_VLANId.Text)
        End If
    End Sub

#End Region

#Region "Link Lock"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	Init LinkLock data to the device 
    '
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    '	None
    '
    '
    'Revision History
    '
    '   Date        Description
    ' ----------    ----------------------------------------------------------------
    ' 13/01/2013    MR WMUX 7.1 RT2000 LinKLock
    '               Don't allow to dissable in case of LasersInTxRXMode
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub InitLinkLock()
        Try
            If m_productID.LinkLockSupported AndAlso Not m_ODUReflectionObjRef Is Nothing Then
                ' Only SYNC_EMABLE checks the box. Any other device value shows link lock as off.
                If m_ODUReflectionObjRef.LinkLock = eLinkLock.SYNC_EMABLE Then
                    'init
                    chkLinkLock.Checked = True
                Else
                    chkLinkLock.Checked = False
                End If
                chkLinkLock.UpdateInitialValue(chkLinkLock.Checked)
            Else
                ' The link lock panel is hidden when the product lacks support or there is no
                ' device object.
                pnlLinkLockSite.Visible = False
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '
    'Description of Function/Sub:
    '
    '	Set new LinkLock value to the device
    '
    '
    'Parameters:
    '
    ' None
    '
    'Return Values
    '
    '	None
    '
    '
    'Revision History
    '
    '   Date        Description
    ' ----------    ----------------------------------------------------------------
    ' 13/01/2013    MR WMUX 7.1 RT2000 LinKLock
    '               Don't allow to dissable in case of LasersInTxRXMode
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function SetLinkLockValue() As Boolean
        Try
            ' True is returned when link lock did not change or there is no device object.
            Dim retVal As Boolean = True
            If Not m_ODUReflectionObjRef Is Nothing Then
                If chkLinkLock.IsDirty Then
                    If chkLinkLock.Checked Then
                        m_ODUReflectionObjRef.LinkLock = eLinkLock.SYNC_EMABLE
                    Else
                        m_ODUReflectionObjRef.LinkLock = eLinkLock.SYNC_DISABLE
                    End If

                    retVal = m_ODUReflectionObjRef.setObjData()

                    If retVal Then
                        chkLinkLock.UpdateInitialValue(chkLinkLock.Checked)
                        ' After a successful write the checkbox is disabled, so link lock cannot
                        ' be toggled again from it.
                        chkLinkLock.Enabled = False
                    Else
                        MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_SetLinkLockFailed, _
                            SeltaVelName, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
                    End If
                End If
            End If
            SetLinkLockValue = retVal
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#End Region

End Class
