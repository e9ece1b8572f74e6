' Runs the form's backup and restore of the connected unit's configuration, and also fills and
' refreshes the inventory panel, drives a timed retrieving-data progress bar, loads and checks the
' VLAN fields and raises HSS timing alerts. BackupData and RestoreData validate input, clear
' m_BackupRestoreStatus, start RunBackUpWorker and then block on a modal ProgressFrm while the
' form is disabled. BackupWorker_DoWork does the transfer on a worker thread and writes the status
' text and icon fields. BackupWorker_RunWorkerCompleted then closes the progress form, disposes
' the worker and deletes the temporary folders. An empty status after the dialog returns is
' reported as a timeout. Option Compare Text makes = and <> on strings in this file compare as
' text, but the .Equals calls below still compare case-sensitively.
Option Compare Text

Imports WmuxBusinessLogic
Imports WmuxDALIntefaces
Imports WmuxCommonCS.GlobalConsts
Imports WmuxDALCommon
Imports BraveRo
Imports BrireNor.WinForm
Imports System.ComponentModel
Imports WmuxCommonCS
Imports WmuxBusinessLogic.Link
Imports System.IO
Imports System.Threading

Partial Public Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

#Region "Member Types"

#End Region

#Region "General"

  ''' <summary>
  ''' Checks for HSS alerts.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub checkForHSSAlerts(ByVal p_desiredHSSOperState As GlobalConsts.eHSSOperatingStates, _
                                ByVal p_desiredHSSRFP As GlobalConsts.eHSSExtPulseTypes)
    Try
      Dim alertsList As List(Of CAlertObj) = Nothing

      ' With no reflection object, alertsList stays Nothing and no alert is raised.
      If m_GSSReflectionObjRef IsNot Nothing Then
        ' A pulse type of None selects the overload that takes only the operating state.
        If p_desiredHSSRFP <> GlobalConsts.eHSSExtPulseTypes.None Then
          alertsList = m_GSSReflectionObjRef.getHSSAlertMessages(p_desiredHSSOperState, p_desiredHSSRFP)
        Else
          alertsList = m_GSSReflectionObjRef.getHSSAlertMessages(p_desiredHSSOperState)
        End If

      End If

      ' The general HSSTimingConstraints alert is added first and the specific messages follow,
      ' all under the config-site-apply sender.
      If alertsList IsNot Nothing AndAlso alertsList.Count > 0 Then
        AlertsManager.AddAlert(AlertsManager.eSenders.eConfigSiteApply, eAlertIds.HSSTimingConstraints)
        AlertsManager.AddAlerts(AlertsManager.eSenders.eConfigSiteApply, alertsList)
      End If
    Catch ex As Exception
      ' Exceptions are logged and swallowed, so the caller cannot tell a failure from having no
      ' alerts.
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Checks if the CBW and the PPS mode complies.
  ''' </summary>
  ''' <param name="p_CBWValue"></param>
  ''' <returns></returns>
  ''' <remarks>The PPS in legacy can't support the ODU CBW that greater than 10MHz.</remarks>
  Private Function IsCBWandRFPComplies(ByVal p_CBWValue As Integer) As Boolean
    Try
      ' Uses the pulse type currently held in HSSState, not a desired one, so the check reflects
      ' the unit's present setting.
      Dim eExternalPulseType As eHSSExtPulseTypes = m_GSSReflectionObjRef.HSSState.ExternalPulseType
      Dim isValid As Boolean = True
      Dim rfpTabledata As RFPTableValue = Nothing

      ' Looks up the RFP table entry for that pulse type and the given CBW; the third argument is
      ' passed as Nothing.
      rfpTabledata = m_GSSReflectionObjRef.HSSState.GetRFPTableValue(eExternalPulseType, p_CBWValue, Nothing)

      ' Only the PPSCanNotBeSupported state rejects the CBW; every other EDOState counts as
      ' compliant.
      If rfpTabledata.EDOState = eRFPState.PPSCanNotBeSupported Then
        isValid = False
      End If
      Return isValid
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
      ' Any exception, such as a Nothing table entry at the line above, makes the combination
      ' count as non-compliant.
      Return False
    End Try
  End Function
  
#End Region

#Region "Inventory Initiation"

  ''' <summary>
  ''' Inits the inventory list. 
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub InitInventoryList()
    Try
      ' A fresh control is built on each call and replaces the old one only if its list loads.
      Dim inventoryCtrl As New ctlInventory(m_Info, m_GSSReflectionObjRef, m_productID)
      ' On failure the new control is disposed below and the panel keeps its previous content.
      If inventoryCtrl.InitSiteInventoryList(eCommunityType.[Private]) Then
        ' Copying to an array first lets the old controls be disposed after Clear without changing
        ' the live collection mid-loop; with no controls the bound is -1 and the array is empty.
        Dim oldCtrls(pnlInventory.Controls.Count - 1) As Control
        pnlInventory.Controls.CopyTo(oldCtrls, 0)
        pnlInventory.Controls.Clear()
        For Each oldCtrl As Control In oldCtrls
          oldCtrl.Dispose()
        Next
        ' Only the height follows the new control; the panel width is kept.
        pnlInventory.Size = New System.Drawing.Size(pnlInventory.Width, inventoryCtrl.Height)
        inventoryCtrl.AutoScaleMode = AutoScaleMode.Font
        inventoryCtrl.Dock = DockStyle.Top
        pnlInventory.Controls.Add(inventoryCtrl)
        ' The Serial ID
        Dim mac As String = m_GSSReflectionObjRef.ODUObj.ODUMacAddress
        ' The ODU MAC address is passed on only after the new inventory is in place.
        setEncryptedMACAddress(mac)
      Else
        inventoryCtrl.Dispose()
      End If
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub

#End Region

#Region "Inventory Refreshing"
  
  ''' <summary>
  ''' Refresh the inventory list.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub RefreshInventoryList()
    Try
      Dim inventoryCtrl As ctlInventory = Nothing
      ' Assumes the first panel control is the ctlInventory added by InitInventoryList; any other
      ' type makes DirectCast throw, which is logged.
      If pnlInventory.Controls.Count > 0 Then
        inventoryCtrl = DirectCast(pnlInventory.Controls(0), ctlInventory)
        inventoryCtrl.Refresh(eCommunityType.[Private])
        ' Refresh can change the control's height, so the panel is resized to match.
        pnlInventory.Height = inventoryCtrl.Height
      End If
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub

#End Region

#Region "Configuration File"

  ''' <summary>
  ''' Restores the data that is located in the config file.
  ''' </summary>
  ''' <param name="p_full">when True - do full backup</param>
  Private Sub RestoreData(ByVal p_full As Boolean)
    ' Handed to ProgressFrm as its keep-alive timeout once the restore type is known.
    Dim swuKeepAliveTimeout As Integer = 0

    Try
      ' No restore runs while the SWU window is open; the user is told to close it.
      If m_isSWUOpen Then
        MessageBox.Show(GlobalResource.frmMDIMsg_CloseSWUwindow, GlobalConsts.SeltaVelName, MessageBoxButtons.OK)
        Return
      End If

      CommonDialog.CheckFileExists = True
      CommonDialog.InitialDirectory = GlobalMethods.GetMyDocumentsFolderPath
      CommonDialog.Filter = GlobalResource.frmCnfgMilRTMsg_FiltersForBackupFiles

      ' Continues only if the dialog was not cancelled and a file name was returned.
      If CommonDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel AndAlso Not String.Equals(CommonDialog.FileName, String.Empty) Then
        ' If the packet cannot be opened nothing is reported; only the working directory is reset
        ' below.
        If CSWUHandler.OpenSWUPacket(CommonDialog.FileName) Then
          ' The packet's settings are read from swu.xml under SwuSourcePath into a key/value
          ' dictionary.
          Dim dictSettings As Dictionary(Of String, String) = CSWUHandler.GetDictOfAllSettings(CSWUHandler.SwuSourcePath + "\\swu.xml")

          'validate file
          If dictSettings Is Nothing Then
            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreFileCorrupted, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ClearSWUFiles()
            Return
          ElseIf Not dictSettings("swu_type").Equals("backup") Then
            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreFileCorrupted, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ClearSWUFiles()
            Return
          ElseIf (Not dictSettings("mac_address").Equals(m_GSSReflectionObjRef.ODUObj.ODUMacAddress)) OrElse (Not dictSettings("project_type").Equals(Link.LinkType.ToString)) Then
            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ClearSWUFiles()
            Return
          ElseIf Not p_full AndAlso Not dictSettings("release").Equals(m_GSSReflectionObjRef.ODUObj.ODUSWRevision) Then
            MessageBox.Show(GlobalConsts.InvalidRestoreRelease, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ClearSWUFiles()
            Return
          End If
          ' A full restore gets 100 and a config-only restore 30 as the progress form's timeout.
          If p_full Then
            swuKeepAliveTimeout = 100
          Else
            swuKeepAliveTimeout = 30
          End If

          'verify from user
          If MessageBox.Show(String.Format(GlobalResource.frmCnfgMilRTMsg_IfRestore, dictSettings("release")), GlobalConsts.SeltaVelName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            ' Cleared before the worker starts, so it stays empty only if the worker never reports
            ' a result.
            m_BackupRestoreStatus = String.Empty
            ' The worker reads index 1 as a string and converts index 2 back with CBool, which
            ' accepts the "True"/"False" text from p_full.ToString.
            RunBackUpWorker(New String() {"restore", m_GSSReflectionObjRef.IPParamsObj.IPAddress, p_full.ToString})
            Me.Enabled = False
            m_swuProgressBar = New ProgressFrm(GlobalResource.frmCnfgMilRTMsg_Restoring, swuKeepAliveTimeout)
            ' ShowDialog blocks until the completed handler calls FinishProgress or the form's own
            ' timeout ends it.
            m_swuProgressBar.ShowDialog(Me)
            m_swuProgressBar.Dispose()
            m_swuProgressBar = Nothing
            Me.Enabled = True

            ' An empty status means the worker finished nothing before the dialog closed, so a
            ' timeout is shown.
            If m_BackupRestoreStatus.Equals(String.Empty) Then
              MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreTimeout, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
              MessageBox.Show(m_BackupRestoreStatus, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, m_BackupRestoreIcon)
            End If
          Else
            ' When the user declines, no worker runs, so the temp files are deleted here.
            ClearSWUFiles()
          End If
        End If

        ' Runs after any non-cancelled file dialog, whether or not the packet opened.
        System.IO.Directory.SetCurrentDirectory("C:\")
      End If
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
      ' Unlike backup, a restore failure is also shown to the user; the temp files are not deleted
      ' on this path.
      MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreFailed, GlobalConsts.SeltaVelName)
    End Try
  End Sub


  ''' <summary>
  ''' Backup the current configuration file.
  ''' </summary>
  Private Sub BackupData()
    Try
      If m_isSWUOpen Then
        MessageBox.Show(GlobalResource.frmMDIMsg_CloseSWUwindow, SeltaVelName, MessageBoxButtons.OK)
        Return
      End If

      'set default file name to be "ip_day.month.year.backup"
      Dim defaultFileName As String = m_GSSReflectionObjRef.IPParamsObj.IPAddress + "_" + _
                                      System.DateTime.Today.Day.ToString + "."
      defaultFileName = defaultFileName + System.DateTime.Today.Month.ToString + "." + System.DateTime.Today.Year.ToString + ".backup"

      sfdSave.OverwritePrompt = True
      sfdSave.InitialDirectory = GlobalMethods.GetMyDocumentsFolderPath
      sfdSave.FileName = defaultFileName
      sfdSave.Filter = "Backup File|*.backup"

      If sfdSave.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
        ' Under Option Compare Text this = is a text comparison against the empty string.
        If Not sfdSave.FileName = "" Then
          ' Project type is fixed to GSS and the backup version is written with the invariant
          ' culture; the other fields are left as empty strings.
          Dim backupParams As IBackUpParameters = New BackUpParameters() With {.FilePath = sfdSave.FileName, _
                                                                               .IpAddress = m_GSSReflectionObjRef.IPParamsObj.IPAddress, _
                                                                               .ProjectType = eProjectType.GSS, _
                                                                               .ReleaseName = m_GSSReflectionObjRef.ODUObj.ODUSWRevision, _
                                                                               .MacAddress = m_GSSReflectionObjRef.ODUObj.ODUMacAddress, _
                                                                               .ProductId = String.Empty, _
                                                                               .HwVersion = String.Empty, _
                                                                               .DeviceObjectId = String.Empty, _
                                                                               .CurrentBandId = String.Empty, _
                                                                               .DeviceBandIds = String.Empty, _
                                                                               .BackupVersion = RestoreValidationService2K.BACKUP_VERSION.ToString(Globalization.CultureInfo.InvariantCulture), _
                                                                               .AggregateCapacity = String.Empty}
          m_BackupRestoreStatus = String.Empty
          ' DoWork passes index 1, the parameters object, straight to BackUpSoftware.
          RunBackUpWorker(New Object() {"backup", backupParams})
          Me.Enabled = False
          ' Same blocking pattern as restore, with a timeout of 30.
          m_swuProgressBar = New ProgressFrm(GlobalResource.genMsgBackUpSWU, 30, True)
          m_swuProgressBar.ShowDialog(Me)
          m_swuProgressBar.Dispose()
          m_swuProgressBar = Nothing
          Me.Enabled = True

          ' As in restore, an empty status after the dialog is reported as a timeout.
          If m_BackupRestoreStatus.Equals(String.Empty) Then
            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_BackupTimeout, SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
          Else
            MessageBox.Show(m_BackupRestoreStatus, SeltaVelName, MessageBoxButtons.OK, m_BackupRestoreIcon)
          End If
        End If

        System.IO.Directory.SetCurrentDirectory("C:\")
      End If
    Catch ex As Exception
      ' Exceptions here are only logged; no message is shown to the user.
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

    End Try

  End Sub

  ''' <summary>
  ''' runs backup worker process
  ''' </summary>
  ''' <param name="p_params"></param>
  Private Sub RunBackUpWorker(ByVal p_params() As Object)
    Try
      ' A new worker is made for each run; the one from the previous run was disposed by
      ' KillBackupWorker in the completed handler.
      m_backupWorker = New BackgroundWorker
      With m_backupWorker
        .WorkerReportsProgress = True
        .WorkerSupportsCancellation = True
      End With

      ' These handlers are detached again in KillBackupWorker so the disposed worker keeps no
      ' references to the form.
      AddHandler m_backupWorker.DoWork, AddressOf BackupWorker_DoWork
      AddHandler m_backupWorker.RunWorkerCompleted, AddressOf BackupWorker_RunWorkerCompleted
      ' Started from the UI thread, so RunWorkerCompleted is raised back on the UI thread and may
      ' touch the progress form.
      m_backupWorker.RunWorkerAsync(p_params)
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub


  ''' <summary>
  ''' replaces current config file content with the other file provided (by backup file)
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Private Sub BackupWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
    Try
      ' Index 0 selects the operation; the shape of the rest depends on it, as built by BackupData
      ' and RestoreData.
      Dim p_params() As Object = e.Argument
      Dim strBackupDate As String = String.Empty
      Dim isFull As Boolean = False

      ' The security timer runs only for the duration of the transfer and is stopped in Finally on
      ' every path.
      CSWUHandler.StartSecurityTimer()
      ' Object.Equals against a string compares case-sensitively, whatever Option Compare Text
      ' says.
      If p_params(0).Equals("backup") Then  'do backup
        If CSWUHandler.BackUpSoftware(p_params(1)) = False Then
          m_BackupRestoreStatus = GlobalResource.genMsgBackUpFailed
          m_BackupRestoreIcon = MessageBoxIcon.Error
        Else
          m_BackupRestoreStatus = GlobalResource.frmCnfgMilRTMsg_BackupCompleted
          m_BackupRestoreIcon = MessageBoxIcon.Information
        End If
      ElseIf p_params(0).Equals("restore") Then  'do restore
        ' Index 1 holds the IP address that RestoreData passed, and it is used in this position of
        ' SiteForSWU.
        strBackupDate = p_params(1).ToString
        isFull = CBool(p_params(2))
        ' The target is described from link, unit, community and ODU values; isFull is passed
        ' through so the handler knows the restore type.
        If CSWUHandler.RestoreFilesToTarget(New SiteForSWU(Link.BasicDataObj.Details.LinkName, strBackupDate, m_GSSReflectionObjRef.Name, m_GSSReflectionObjRef.ODUObj.ODUSWRevision, eProjectType.GSS, m_GSSReflectionObjRef.IPParamsObj.OppositeIP, DIRECT_CONNECTION, Link.BLCLAdapter.ReadOnlyCommunity, Link.BLCLAdapter.ReadWriteCommunity, m_GSSReflectionObjRef.ODUObj.ODUMacAddress, m_productID.AgentVersion, m_GSSReflectionObjRef.ODUObj.CPUId, "-1"), isFull) = False Then
          m_BackupRestoreStatus = GlobalResource.frmCnfgMilRTMsg_RestoreFailed
          m_BackupRestoreIcon = MessageBoxIcon.Error
        Else
          ' On success the message also tells the user to reset the site for the changes to take
          ' effect.
          m_BackupRestoreStatus = GlobalResource.frmCnfgMilRTMsg_RestoreCompleted & Environment.NewLine & _
                                  "In order the changes to take effect - perform the reset on this site."
          m_BackupRestoreIcon = MessageBoxIcon.Information
        End If
      End If
    Catch ex As Exception
      ' An exception leaves the status empty, so the waiting caller reports it as a timeout.
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    Finally
      CSWUHandler.StopSecurityTimer()
    End Try
  End Sub

  ''' <summary>
  ''' handles an event of work completion
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Private Sub BackupWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
    Try
      ' This closes the modal progress form that RestoreData or BackupData is waiting on. The
      ' field is cleared once ShowDialog returns, also when the restore's form timed out first.
      If m_swuProgressBar IsNot Nothing Then m_swuProgressBar.FinishProgress()
      ' Runs after every operation, successful or not, so the worker is disposed and temp files
      ' are deleted each time.
      KillBackupWorker() 'kill background worker
      ClearSWUFiles()
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' kill background worker and handlers
  ''' </summary>
  Private Sub KillBackupWorker()
    Try
      ' The Nothing check makes repeated calls harmless.
      If Not m_backupWorker Is Nothing Then
        RemoveHandler m_backupWorker.DoWork, AddressOf BackupWorker_DoWork
        RemoveHandler m_backupWorker.RunWorkerCompleted, AddressOf BackupWorker_RunWorkerCompleted
        m_backupWorker.Dispose()
        m_backupWorker = Nothing
      End If
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' clear swu temp files
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub ClearSWUFiles()
    Try
      ' Deletes the unpacked source folder recursively.
      If System.IO.Directory.Exists(CSWUHandler.SwuSourcePath) Then
        System.IO.Directory.Delete(CSWUHandler.SwuSourcePath, True)
      End If

      ' The destination folder path is formed by appending the IP address directly to
      ' SwuDestinationPath.
      If System.IO.Directory.Exists(CSWUHandler.SwuDestinationPath + m_GSSReflectionObjRef.IPParamsObj.IPAddress) Then
        System.IO.Directory.Delete(CSWUHandler.SwuDestinationPath + m_GSSReflectionObjRef.IPParamsObj.IPAddress, True)
      End If
    Catch ex As Exception
      ' Delete errors, such as locked files, are only logged, so folders may remain.
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub


  ''' <summary>
  ''' handle event when config file is selected to be restored
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Private Sub cmnuRestoreConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRestoreConfig.Click, mnuRestoreConfig.Click

    ' Config-only restore, which requires the file's release to match the unit's.
    RestoreData(False)

  End Sub


  ''' <summary>
  ''' handle event when full software file is selected to be restored
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  Private Sub cmnuRestoreFull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRestoreFull.Click, mnuRestoreFull.Click

    ' Full restore, which skips the release check and uses the longer timeout.
    RestoreData(True)

  End Sub

#End Region

#Region "Progress Bar (Refresh Data)"

  ''' <summary>
  ''' Starts the retrieve data progress bar.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub StartRetrieveDataProgressBar()
    ' The timer is created once and reused on later starts.
    If m_retrieveDataTimer Is Nothing Then
      m_retrieveDataTimer = New System.Windows.Forms.Timer
      ' WinForms timer intervals are in milliseconds; if ShortInterval were 1000, each tick would
      ' be 500 ms and the bar would stop on the 31st tick, about 15.5 s.
      m_retrieveDataTimer.Interval = CInt(BLCLAdapter.ShortInterval / 2)
    End If
    ' Removing before adding keeps a single Tick handler however often this is called.
    RemoveHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
    AddHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
    lblpbRetrievingData.Text = GlobalResource.frmCnfgMilRTMsg_RetrievingData

    pbRetrievingData.Value = 0
    pbRetrievingData.Maximum = 30
    pbRetrievingData.Visible = True
    lblpbRetrievingData.Visible = True
    ' The form stays disabled until StopRetrieveDataProgressBar re-enables it.
    EnableForm(False)
    m_retrieveDataTimer.Enabled = True
  End Sub

  ''' <summary>
  ''' Stops the retrieve data progress bar.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub StopRetrieveDataProgressBar()
    ' Does nothing if the progress bar was never started.
    If Not m_retrieveDataTimer Is Nothing Then
      pbRetrievingData.Visible = False
      lblpbRetrievingData.Visible = False
      m_retrieveDataTimer.Enabled = False

      'update form components
      EnableForm(True)
      ResolutionTreatment()
      CheckReadonlyMode()
      ' Marks the form loaded and ends first-time refresh only after the bar finishes.
      Loaded = True
      m_firstTimRefreshedData = False
      RemoveHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
    End If
  End Sub

  ''' <summary>
  ''' Handles the Tick event of the m_retrieveDataTimer control (Progress Bar).
  ''' </summary>
  ''' <param name="sender">The source of the event.</param>
  ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
  ''' <remarks></remarks>
  Private Sub m_retrieveDataTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
    Try
      ' Value climbs by 1 per tick from 0 to 30; the tick after reaching 30 stops the bar.
      If pbRetrievingData.Value >= pbRetrievingData.Maximum Then
        StopRetrieveDataProgressBar()
      Else
        pbRetrievingData.Value += 1
      End If
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub

#End Region

#Region "VLAN"

  ''' <summary>
  ''' Inits the VLAN parameters.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub InitVLANParams()
    Try
      If m_GSSReflectionObjRef IsNot Nothing Then
        ' Range tooltips are set only while the VLAN fields have not been initiated yet.
        If Not m_VLANInitiated Then
          Information.SetToolTip(m_VLANId, GlobalResource.frmCnfgMilRTMsg_VlanIdRange & " " & CStr(1) & "-" & CStr(4094))
          Information.SetToolTip(m_VLANPriority, GlobalResource.frmCnfgMilRTMsg_VlanPriorityRange & " " & CStr(0) & "-" & CStr(7))
        End If
        ' Held False while values are loaded and set True at the end.
        m_VLANInitiated = False
        ' A VLAN id of 0 means disabled and any non-zero id enables it; for id 100 the box is
        ' checked and the id text becomes "100".
        m_VLANEnabled.Checked = Convert.ToBoolean(m_GSSReflectionObjRef.VLANIdValue)
        m_VLANEnabled.UpdateInitialValue(m_VLANEnabled.Checked)
        ' In read-only mode the fields' enabled state is left unchanged.
        If Not Link.BLCLAdapter.ReadOnlyMode Then
          m_VLANId.Enabled = m_VLANEnabled.Checked
          m_VLANPriority.Enabled = m_VLANEnabled.Checked
        End If
        If m_VLANEnabled.Checked Then
          m_VLANId.Text = m_GSSReflectionObjRef.VLANIdValue.ToString
          m_VLANPriority.Text = m_GSSReflectionObjRef.VLANPriorityValue.ToString
          m_vlanIdCurrent = m_GSSReflectionObjRef.VLANIdValue
        Else
          m_VLANId.Text = String.Empty
          m_VLANPriority.Text = String.Empty
          m_vlanIdCurrent = 0
        End If
        ' Stores the loaded values as the baseline for later change detection.
        m_VLANId.UpdateInitialValue(m_VLANId.Text)
        m_VLANPriority.UpdateInitialValue(m_VLANPriority.Text)
        epCfg.SetError(m_VLANId, "")
        epCfg.SetError(m_VLANPriority, "")
        m_VLANInitiated = True
      Else
        ' With no reflection object the VLAN tab is removed rather than filled.
        TabControlManagement.Controls.Remove(tpVLAN)
      End If
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Checks if the VLAN values are valid.
  ''' </summary>
  ''' <param name="p_selectedControl">The control with the invalid value.</param>
  ''' <param name="p_errMessage">The error message.</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function isVLANValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
    Try
      ' Cleared on entry, so an empty message on False means an exception, not a range error.
      p_errMessage = ""
      If m_VLANEnabled.Checked Then
        ' The empty check short-circuits before conversion; "4095" or "0" fail, and non-numeric
        ' text throws, so False is returned with p_selectedControl unchanged.
        If m_VLANId.Text.Equals(String.Empty) OrElse Convert.ToInt32(m_VLANId.Text) < 1 OrElse Convert.ToInt32(m_VLANId.Text) > 4094 Then
          p_selectedControl = m_VLANId
          p_errMessage = GlobalConsts.VlanIdIsInvalid
          Return False
        End If
        ' Priority must be 0 to 7 inclusive.
        If m_VLANPriority.Text.Equals(String.Empty) OrElse Convert.ToInt32(m_VLANPriority.Text) < 0 OrElse Convert.ToInt32(m_VLANPriority.Text) > 7 Then
          p_selectedControl = m_VLANPriority
          p_errMessage = GlobalConsts.VlanPriorityIsInvalid
          Return False
        End If
      End If
      ' A disabled VLAN is always valid, whatever the fields contain.
      Return True
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
      Return False
    End Try
  End Function

#End Region

End Class
