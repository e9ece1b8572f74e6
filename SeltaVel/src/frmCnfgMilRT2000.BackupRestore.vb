' Backs up and restores a device's configuration through CSWUHandler, and also drives IDU
' detection, capacity license activation, hot standby and a retrieve-data progress bar on the
' configuration form. A backup or restore starts in BackupData or RestoreData, which check that no
' SWU window is open, ask for a file and store the remaining work in the BackupAction or
' ValidateRestore delegate. Backup work runs on a BackgroundWorker whose DoWork writes
' m_BackupRestoreStatus and m_BackupRestoreIcon while the UI thread waits on a modal progress
' form. RunWorkerCompleted then finishes that form, detaches the worker and deletes the extracted
' SWU folders. Option Compare Text makes the = and <> string comparisons in this class
' case-insensitive; String.Equals, StartsWith and Contains are not affected.
Option Compare Text

Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Timers
Imports Caliburn.Micro
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.CBL
Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS
Imports WmuxCommonCS.BLConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxDALCommon
Imports WmuxDALIntefaces
Imports BrireNor.WinForm
Imports BraveRo

Imports WmuxCommonCS.GlobalConsts


Partial Public Class frmCnfgMilRT2000
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Shows a modal ProgressFrm built from the text and period, then disposes it once the dialog
  ''' closes. Any exception is only logged.
  ''' </summary>
  Private Sub RunProgressBar(ByVal p_text As String, ByVal p_period As Integer)

    Try

      Dim frmProgress As New ProgressFrm(p_text, p_period)
      frmProgress.ShowDialog(Me)
      frmProgress.Dispose()

    Catch ex As Exception

      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

    End Try

  End Sub

  ''' <summary>
  ''' Shared by the master and slave radio buttons. The helper panel is shown or hidden only after
  ''' m_isFccProductInitialized is set, and it follows OpModeIsDirty.
  ''' </summary>
  Private Sub rbtnOperation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnSlave.Click, rbtnMaster.Click

    Try

      If m_isFccProductInitialized Then

        If OpModeIsDirty Then
          pnlOpModeHelper.Visible = True
        Else
          pnlOpModeHelper.Visible = False
        End If

      End If


    Catch ex As Exception

      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

    End Try

  End Sub

  Private Sub btnAvailableChannelsConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvailableChannelsConfig.Click
    Dim frmAvailableChannels As frmAvailableChannels = Nothing
    Try

      Dim channels As ArrayList = Nothing

      ' The channel list depends on both the bandwidth index of the combo text and the current
      ' community. Changing either gives the dialog a different list.
      channels = FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text), m_community)
      frmAvailableChannels = New frmAvailableChannels(channels)

      Dim dlgResult As DialogResult
      dlgResult = frmAvailableChannels.ShowDialog(Me)

      ' The device is written only when the user confirms with OK and the list really changed. The
      ' business-logic interrupt is raised only if setObjData reports success.
      If dlgResult = Windows.Forms.DialogResult.OK AndAlso frmAvailableChannels.AvailableChannelsListIsDirty Then
        m_ODUReflectionObjRef.SetChannelsOperState(frmAvailableChannels.AvailableChannels)

        If m_ODUReflectionObjRef.setObjData() Then
          InterruptBLData(GlobalConsts.eBLInterruptTypes.AvailableChannelsChanged)
        End If

      End If

    Catch ex As Exception

      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

    Finally

      ' Runs even when an exception is logged, so the dialog is always disposed once it has been
      ' created.
      If frmAvailableChannels IsNot Nothing Then
        frmAvailableChannels.Dispose()
        frmAvailableChannels = Nothing
      End If

    End Try

  End Sub

  Private Sub mnuBtnBuzzerAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBtnBuzzerAuto.Click, mnuBtnBuzzerOn.Click, mnuBtnBuzzerOff.Click

    Try

      ' The sender must be a MenuItem; anything else, or a missing Tag, throws and is only logged.
      Dim tagValueStr As String = CType(sender, System.Windows.Forms.MenuItem).Tag.ToString()

      ' Under Option Compare Text these comparisons ignore case, so a tag of "auto" also matches.
      ' A tag matching none of the three strings leaves the buzzer unchanged.
      If tagValueStr = "Auto" Then
        SetBuzzerState(BuzzerMode.BuzzerAuto)
      ElseIf tagValueStr = "On" Then
        SetBuzzerState(BuzzerMode.BuzzerOn)
      ElseIf tagValueStr = "Off" Then
        SetBuzzerState(BuzzerMode.BuzzerOff)
      End If

    Catch ex As Exception

      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

    End Try

  End Sub

#Region "Backup & Restore"

  ''' <summary>
  ''' p_full True asks for a full restore and False for a configuration-only restore. The packet is
  ''' opened, its swu.xml settings are read and validated, and the actual restore runs through the
  ''' ValidateRestore delegate, either at once or later.
  ''' </summary>
  Private Sub RestoreData(ByVal p_full As Boolean)

    Try

      If m_isSWUOpen Then
        MessageBox.Show(frmMDIMsg_CloseSWUwindow, GlobalConsts.SeltaVelName, MessageBoxButtons.OK)
        Exit Sub
      End If

      CommonDialog.CheckFileExists = True
      CommonDialog.InitialDirectory = GlobalMethods.GetMyDocumentsFolderPath()
      CommonDialog.Filter = "Backup files|*.backup"

      Dim productType As Integer = 0

      ' Any result other than Cancel is treated as a chosen file.
      If CommonDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
        Exit Sub
      Else

        If CommonDialog.FileName.Equals(String.Empty) Then
        Else
          ' If the packet cannot be opened, no message is shown. Control falls through to
          ' resetting the working directory.
          If Not CSWUHandler.OpenSWUPacket(CommonDialog.FileName) Then
          Else

            Dim diSettings As Dictionary(Of String, String) = Nothing
            diSettings = CSWUHandler.GetDictOfAllSettings(CSWUHandler.SwuSourcePath & "\\swu.xml")

            ' Missing settings are reported as a corrupted file, and the extracted SWU folders are
            ' deleted before leaving.
            If diSettings Is Nothing Then
              MessageBox.Show(frmCnfgMilRTMsg_RestoreFileCorrupted, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
              ClearSWUFiles()
              Exit Sub
            End If

            Dim RestoreValidationService As New RestoreValidationService2K

            RestoreValidationService.Init(diSettings)

            ' Only a configuration restore needs the backup's software release to equal the
            ' device's current release. A full restore skips this check here.
            If Not p_full AndAlso Not RestoreValidationService.IsSameSwRelease(m_ODUReflectionObjRef.ODUObj.ODUSWRevision) Then
              MessageBox.Show(GlobalConsts.InvalidRestoreRelease, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
              ClearSWUFiles()
              Exit Sub
            End If

            ' After ValidateRestoreBasic returns, these two variables are read as the error text
            ' to show and as the flag that selects the deferred hot standby path.
            Dim backupErrorsStr = String.Empty
            Dim hotstandbyRestoreMode As Boolean

            'validating the restore
            Dim isValid As Boolean = RestoreValidationService.ValidateRestoreBasic(m_ODUReflectionObjRef.ODUObj.ODUMacAddress, _
                                                             m_ODUReflectionObjRef.ODUObj.ODUSWRevision, GlobalConsts.eProjectType.TS12xx, backupErrorsStr, hotstandbyRestoreMode, p_full, _
                                                             ExtendedImageSupportModes.Valid)

            If Not isValid Then
              MessageBox.Show(backupErrorsStr, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
              ClearSWUFiles()
              Exit Sub
            End If

            ' The dialog is wrapped in a stored delegate so the same steps can run now or later.
            ' The SWU window check is repeated for that reason. Cancel deletes the extracted
            ' files, while any other answer calls the three-argument RestoreData with 1, the
            ' chosen restore mode and the selected file.
            ValidateRestore = Sub()
                                Using dialog As New restoreOptions(RestoreValidationService, hotstandbyRestoreMode, diSettings)

                                If m_isSWUOpen Then
                                  MessageBox.Show(frmMDIMsg_CloseSWUwindow, GlobalConsts.SeltaVelName, MessageBoxButtons.OK)
                                  Exit Sub
                                End If

                                If dialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                                  ClearSWUFiles()
                                  Exit Sub
                                End If

                                RestoreData(1, dialog.eRestoreMode, CommonDialog.FileName)

                                End Using

                              End Sub

            ' In hot standby mode the delegate is not invoked here. _restoreOn is set and the
            ' WaitTimerError interrupt is raised, and ValidateRestore stays stored in its field.
            If hotstandbyRestoreMode Then
              _restoreOn = True
              InterruptBLData(eBLInterruptTypes.WaitTimerError)
            Else
              ValidateRestore.Invoke()
            End If


          End If 'Valid file

          ' Restores the process working directory, which the file dialog can change while the
          ' user browses.
          Directory.SetCurrentDirectory("C:\")
        End If 'File selected

      End If

    Catch ex As Exception

      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
      ' Any exception during restore is logged and also reported to the user with the generic
      ' restore-failed message.
      MessageBox.Show(frmCnfgMilRTMsg_RestoreFailed, GlobalConsts.SeltaVelName)

    End Try

  End Sub


  ''' <summary>
  ''' Builds a default file name from the device IP and today's date, then stores the backup steps
  ''' in BackupAction instead of running them. BackupAction is not invoked anywhere in this class.
  ''' </summary>
  Private Sub BackupData()

    Try

      If m_isSWUOpen Then
        MessageBox.Show(frmMDIMsg_CloseSWUwindow, GlobalConsts.SeltaVelName, MessageBoxButtons.OK)
        Exit Sub
      End If

      Dim backupFileName As String

      ' Day and month are not zero-padded, so the name takes the form IP_d.m.yyyy.backup; for
      ' example, day 7 of month 3 gives IP_7.3.yyyy.backup.
      backupFileName = m_ODUReflectionObjRef.IPParamsObj.IPAddress & "_" & DateTime.Today.Day.ToString() & "."
      backupFileName += DateTime.Today.Month.ToString() & "." & DateTime.Today.Year.ToString() & ".backup"

      sfdSave.OverwritePrompt = True
      sfdSave.InitialDirectory = GlobalMethods.GetMyDocumentsFolderPath()
      sfdSave.FileName = backupFileName
      sfdSave.Filter = "Backup File|*.backup"


      If sfdSave.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
        Return
      Else

        If Not sfdSave.FileName = "" Then
          ' With a non-empty name, _backupOn is set and the WaitTimerError interrupt is raised,
          ' the same pattern the restore path uses for hot standby.
          _backupOn = True
          InterruptBLData(eBLInterruptTypes.WaitTimerError)

          BackupAction = Sub()

                           ' Clears the flag first, so the pending backup is marked as consumed as
                           ' soon as the delegate runs.
                           _backupOn = False
                           Dim DeviceBandIds = New StringBuilder()
                           ' Concatenates the Id of every band whose AdminState is True, with no
                           ' separator between them.
                           m_ODUReflectionObjRef.ComboInfoList.Values.Where(Function(band) band.AdminState = True).ForEach(Sub(band) DeviceBandIds.Append(band.Id))
                           Dim params = New BackUpParameters() With _
                           {.FilePath = sfdSave.FileName, _
                           .IpAddress = m_ODUReflectionObjRef.IPParamsObj.IPAddress, _
                           .ProjectType = eProjectType.TS12xx, _
                           .ReleaseName = m_ODUReflectionObjRef.ODUObj.ODUSWRevision, _
                           .MacAddress = m_ODUReflectionObjRef.ODUObj.ODUMacAddress, _
                           .ProductId = m_ODUReflectionObjRef.ProductID, _
                           .HwVersion = m_ODUReflectionObjRef.ODUObj.ODUHWRevision, _
                           .DeviceObjectId = m_ODUReflectionObjRef.SysObejctId, _
                           .CurrentBandId = m_ODUReflectionObjRef.ComboInfoList(m_ODUReflectionObjRef.SwitchSubBand).Id, _
                           .DeviceBandIds = DeviceBandIds.ToString()}

                           Dim parameters As IBackUpParameters
                           ' Uses the invariant culture so the stored version text does not depend
                           ' on the PC's regional settings.
                           params.BackupVersion = RestoreValidationService2K.BACKUP_VERSION.ToString(Globalization.CultureInfo.InvariantCulture)
                           params.AggregateCapacity = m_ODUReflectionObjRef.ODUObj.ODUAggregatedCapacity
                           parameters = params


                           ' Cleared before the worker starts. If DoWork never sets a status, the
                           ' empty string afterwards is reported as a backup timeout.
                           m_BackupRestoreStatus = String.Empty
                           RunBackUpWorker(New Object() {"backup", parameters})

                           ' The form stays disabled while the modal progress dialog runs.
                           ' ShowDialog returns only when the dialog closes, which
                           ' BackupWorker_RunWorkerCompleted triggers through FinishProgress.
                           Me.Enabled = False

                           m_swuProgressBar = New ProgressFrm(genMsgBackUpSWU, 30, True)

                           m_swuProgressBar.ShowDialog(Me)

                           m_swuProgressBar.Dispose()
                           m_swuProgressBar = Nothing

                           Me.Enabled = True

                           If m_BackupRestoreStatus.Equals(String.Empty) Then
                             MessageBox.Show(frmCnfgMilRTMsg_BackupTimeout, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                           Else
                             MessageBox.Show(m_BackupRestoreStatus, SeltaVelName, MessageBoxButtons.OK, m_BackupRestoreIcon)
                           End If

                           ' Closes the FTP log that BackupWorker_DoWork opened at the start of
                           ' the work.
                           Dim ftpLoggerService As IFtpLoggerService
                           ftpLoggerService = IoC.Get(Of IServiceLocator).ServiceFactory(Of ISingletoneServiceFactory).Service(Of IFtpLoggerService)()
                           ftpLoggerService.CloseLog()
                         End Sub

        End If
        ' Resets the working directory that the save dialog may have changed, even if the name was
        ' empty.
        Directory.SetCurrentDirectory("C:\")

      End If

    Catch ex As Exception

      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

    End Try

  End Sub

  ''' <summary>
  ''' Creates a fresh BackgroundWorker for each run and stores it in m_backupWorker so
  ''' KillBackupWorker can detach and dispose it. p_params reaches DoWork as e.Argument: element 0
  ''' is "backup" or "restore", followed by the parameters for that operation.
  ''' </summary>
  Private Sub RunBackUpWorker(ByVal p_params() As Object)

    Try

      m_backupWorker = New BackgroundWorker
      m_backupWorker.WorkerReportsProgress = True
      m_backupWorker.WorkerSupportsCancellation = True

      AddHandler m_backupWorker.DoWork, AddressOf BackupWorker_DoWork
      AddHandler m_backupWorker.RunWorkerCompleted, AddressOf BackupWorker_RunWorkerCompleted

      m_backupWorker.RunWorkerAsync(p_params)

    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Runs on a thread-pool thread. Its only results are m_BackupRestoreStatus and
  ''' m_BackupRestoreIcon, which the UI reads after the progress dialog closes.
  ''' </summary>
  Private Sub BackupWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)

    Try

      Dim params() As Object = e.Argument

      Dim pathStr As String = String.Empty

      Dim isStandbyBackup As Boolean = False


      ' The security timer is started before any transfer and stopped in Finally, so it stops
      ' whether the work succeeds, fails or throws.
      CSWUHandler.StartSecurityTimer()

      Dim ftpLoggerService As IFtpLoggerService
      ftpLoggerService = IoC.Get(Of IServiceLocator).ServiceFactory(Of ISingletoneServiceFactory).Service(Of IFtpLoggerService)()
      ftpLoggerService.OpenLog()

      ' Object.Equals compares the strings exactly, so Option Compare Text does not apply here and
      ' "Backup" would match neither branch.
      If params(0).Equals("backup") Then

        If Not CSWUHandler.BackUpSoftware(CType(params(1), IBackUpParameters)) Then
          m_BackupRestoreStatus = genMsgBackUpFailed
          m_BackupRestoreIcon = MessageBoxIcon.Error
        Else
          m_BackupRestoreStatus = frmCnfgMilRTMsg_BackupCompleted
          m_BackupRestoreIcon = MessageBoxIcon.Information
        End If

      ElseIf params(0).Equals("restore") Then
        pathStr = params(1).ToString
        ' params(2) is converted implicitly to Boolean and selects a standby restore.
        isStandbyBackup = params(2)

        If Not CSWUHandler.RestoreFilesToTarget(New SiteForSWU(BasicDataObj.Details.LinkName, _
                                             pathStr, m_ODUReflectionObjRef.Name, _
                                             m_ODUReflectionObjRef.ODUObj.ODUSWRevision, _
                                             eProjectType.TS12xx, _
                                             m_ODUReflectionObjRef.IPParamsObj.OppositeIP, _
                                             DIRECT_CONNECTION, _
                                             BLCLAdapter.ReadOnlyCommunity, _
                                             BLCLAdapter.ReadWriteCommunity, _
                                             m_ODUReflectionObjRef.ODUObj.ODUMacAddress, _
                                             m_productID.AgentVersion, _
                                             m_ODUReflectionObjRef.ODUObj.CPUId, _
                                              "-1"), _
                                             isStandbyBackup) Then
          m_BackupRestoreStatus = frmCnfgMilRTMsg_RestoreFailed
          m_BackupRestoreIcon = MessageBoxIcon.Error
        Else
          ' A successful restore still needs a reset of the site before it takes effect, and the
          ' message tells the user so.
          m_BackupRestoreStatus = frmCnfgMilRTMsg_RestoreCompleted & Environment.NewLine & _
                                    "In order the changes to take effect - perform the reset on this site."
          m_BackupRestoreIcon = MessageBoxIcon.Information

        End If

      End If

    Catch ex As Exception

      ' After an exception the status keeps its earlier value. For a backup that is the empty
      ' string, which BackupAction reports as a timeout.
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

    Finally

      CSWUHandler.StopSecurityTimer()

    End Try

  End Sub

  ''' <summary>
  ''' Raised on the UI thread once DoWork ends. The steps run in order: close the progress dialog,
  ''' detach and dispose the worker, then delete the temporary SWU folders.
  ''' </summary>
  Private Sub BackupWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)

    Try

      m_swuProgressBar.FinishProgress()

      KillBackupWorker()

      ClearSWUFiles()

    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try

  End Sub

  ''' <summary>
  ''' Removes both handlers before disposing, so a later RunBackUpWorker starts with a clean worker.
  ''' It does nothing when no worker exists.
  ''' </summary>
  Private Sub KillBackupWorker()

    Try

      If m_backupWorker IsNot Nothing Then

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
  ''' Deletes the extracted packet folder and the per-device destination folder, both recursively.
  ''' </summary>
  Private Sub ClearSWUFiles()

    Try

      If Directory.Exists(CSWUHandler.SwuSourcePath) Then
        Directory.Delete(CSWUHandler.SwuSourcePath, True)
      End If

      ' The folder name is SwuDestinationPath concatenated directly with the device IP, so that
      ' path must already end with a separator.
      If Directory.Exists(CSWUHandler.SwuDestinationPath & m_ODUReflectionObjRef.IPParamsObj.IPAddress) Then
        Directory.Delete(CSWUHandler.SwuDestinationPath & m_ODUReflectionObjRef.IPParamsObj.IPAddress, True)
      End If


    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try

  End Sub

#End Region

  Private Sub cmnuRestoreConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRestoreConfig.Click, mnuRestoreConfig.Click

    ' The configuration-only restore, which also requires a matching software release.
    RestoreData(False)

  End Sub

  Private Sub cmnuRestoreFull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRestoreFull.Click, mnuRestoreFull.Click

    ' The full restore, which skips the release match.
    RestoreData(True)

  End Sub


#Region "IDU Detection"

  Private Sub InitIDUDetectionMode()

    Try

      If m_ODUReflectionObjRef Is Nothing Then
        Exit Sub
      End If

      If Not m_productID.IDUDetectionModeSupported Then
        pnlIDUDetectionMode.Visible = False
        Exit Sub
      End If

      ' Mode values 1 and 2 lock the checkbox, unchecked and checked. Values 3 and 4 make it
      ' editable unless the adapter is read-only, again unchecked and checked. Any other value
      ' leaves the checkbox as it was.
      Select Case m_ODUReflectionObjRef.IDUDetectionMode
        Case 1
          chbIDUDetectionEnabled.Enabled = False
          chbIDUDetectionEnabled.Checked = False

        Case 2
          chbIDUDetectionEnabled.Enabled = False
          chbIDUDetectionEnabled.Checked = True

        Case 3
          If Not BLCLAdapter.ReadOnlyMode Then
            chbIDUDetectionEnabled.Enabled = True
          End If
          chbIDUDetectionEnabled.Checked = False

        Case 4
          If Not BLCLAdapter.ReadOnlyMode Then
            chbIDUDetectionEnabled.Enabled = True
          End If
          chbIDUDetectionEnabled.Checked = True
      End Select

      ' Records the shown state as the baseline for IsDirty and clears any earlier validation
      ' error.
      chbIDUDetectionEnabled.UpdateInitialValue(chbIDUDetectionEnabled.Checked)
      epCfg.SetError(chbIDUDetectionEnabled, "")

    Catch ex As Exception

      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

    End Try

  End Sub


  ''' <summary>
  ''' Writes the IDU detection mode only when the checkbox differs from its recorded baseline.
  ''' Checked maps to 4 and unchecked to 3, the two editable modes that InitIDUDetectionMode
  ''' recognises.
  ''' </summary>
  Private Function SetIDUDetectionMode() As Boolean

    Try

      Dim modeValue As Integer = -1

      If m_ODUReflectionObjRef Is Nothing Then
        Return False
      End If

      ' An unchanged checkbox counts as success without contacting the device.
      If Not chbIDUDetectionEnabled.IsDirty Then
        Return True
      End If

      If chbIDUDetectionEnabled.Checked Then
        modeValue = 4
        m_ODUReflectionObjRef.IDUDetectionMode = modeValue
      Else
        modeValue = 3
        m_ODUReflectionObjRef.IDUDetectionMode = modeValue
      End If

      Dim setDataResult As Boolean = m_ODUReflectionObjRef.setObjData()

      ' The baseline moves only after a successful write, so a failed write leaves the checkbox
      ' dirty and the change can be applied again.
      If setDataResult Then
        chbIDUDetectionEnabled.UpdateInitialValue(chbIDUDetectionEnabled.Checked)
      End If

      Return setDataResult

    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

      Return False

    End Try

  End Function

#End Region

#Region "License Key"

  Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click

    Try

      If Not txtLicenseKey.Text.Equals(String.Empty) Then
        ' The key is written as typed. The button is disabled only if the device accepts the
        ' write.
        m_ODUReflectionObjRef.LicenseKey = txtLicenseKey.Text
        If m_ODUReflectionObjRef.setObjData Then
          btnActivate.Enabled = False
        End If
      End If

    Catch ex As Exception

      ErrorLogger.addToLog(ex.StackTrace, ex.Message)

    End Try

  End Sub

  Private Sub txtLicenseKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicenseKey.TextChanged

    ' Keeps Activate enabled exactly when the key box is non-empty.
    If Not txtLicenseKey.Text.Equals(String.Empty) Then
      btnActivate.Enabled = True
    Else
      btnActivate.Enabled = False
    End If

  End Sub

  ''' <summary>
  ''' After activation, LicenseKey is read back from the device object, logged in the traps viewer,
  ''' and checked for the text "succeeded".
  ''' </summary>
  Private Sub CheckLicenseKeyActivation()

    Dim msgText As String
    Dim msgTitle As String

    msgText = "You are about to update Capacity. The link must be re-synchronized for the update to take effect. " & _
    "To re-synchronize immediately after update, press Yes. Press No to effect the update after next Reset."
    msgTitle = "Capacity license key activation - " & m_ODUReflectionObjRef.Name

    Try

      If Not m_ODUReflectionObjRef.LicenseKey.Equals(String.Empty) Then

        m_ctlTrapsViewer.AddLine(frmCnfgMilRTTxt_grpLicenseKey & ": " & m_ODUReflectionObjRef.LicenseKey, m_ODUReflectionObjRef.IPParamsObj.IPAddress, GlobalConsts.eTrapType.Information)

        ' Both checks are case-sensitive method calls. Resynchronization is offered only when the
        ' typed key starts with "3-" and the read-back result contains "succeeded"; Yes
        ' resynchronizes now, while No leaves the update for the next reset.
        Dim constrLen As Boolean = txtLicenseKey.Text.StartsWith("3-")
        Dim activateOk As Boolean = m_ODUReflectionObjRef.LicenseKey.Contains("succeeded")

        If constrLen And activateOk Then
          If MessageBox.Show(msgText, msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
            m_ODUReflectionObjRef.Resynchronize()
          End If
        End If
      End If

    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try

  End Sub

#End Region
#Region "Hot Standby"

  Public ReadOnly Property OPOSupported() As Boolean
    Get
      Try
        Dim productFeatures As New CProductID.Features

        ' SiteSupportedFeatures must succeed for the agent version and fill in OPO. AndAlso
        ' short-circuits, so HotStandbyObj.Supported is read only when HotStandbyObj exists.
        If m_productID.SiteSupportedFeatures(m_productID.AgentVersion, productFeatures) AndAlso productFeatures.OPO _
        AndAlso m_ODUReflectionObjRef.HotStandbyObj IsNot Nothing AndAlso m_ODUReflectionObjRef.HotStandbyObj.Supported Then
          Return True
        Else
          Return False
        End If
      Catch ex As Exception
        ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Return False   'any way in case of exception
      End Try

    End Get
  End Property

  Private Sub InitHotStandby()

    Try
      If OPOSupported Then

        ' A mode of -1 leaves the control uninitialised and sets m_needHotStandbyRefresh.
        ' Otherwise the control is initialised for the ODU or IDU site, depending on the current
        ' community.
        If m_ODUReflectionObjRef.HotStandbyObj.Mode = -1 Then
          m_needHotStandbyRefresh = True
        Else

          If m_community = eCommunityType.ODU Then
            ctlHotStanby.InitData(eSites.ODU)
          Else
            ctlHotStanby.InitData(eSites.IDU)
          End If

          m_needHotStandbyRefresh = False
        End If

      Else
        ctlHotStanby.DisplayAsNotSupported()
      End If
    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try


  End Sub

  ''' <summary>
  ''' Returns True without writing when the control is unchanged. A changed control whose mode is
  ''' none is not written and returns False, because setStatus keeps its initial value.
  ''' </summary>
  Private Function SetHotStandbyMode() As Boolean

    Try
      Dim setStatus As Boolean = False

      If Not ctlHotStanby.IsDirty Then
        Return True
      End If

      If ctlHotStanby.HotStanbyMode <> CHotStandby.eHotStandbyModes.none Then
        m_ODUReflectionObjRef.HotStandbyMode = ctlHotStanby.HotStanbyMode
        setStatus = m_ODUReflectionObjRef.setObjData()
      End If

      If setStatus Then
        ' The control's baseline is reset only after a successful write.
        ctlHotStanby.UpdateInitialValue()
      End If

      Return setStatus

    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
      Return False  'any way in case of exception
    End Try
  End Function

  Private Sub ctlHotStanby_Changed()
    Try

      ' Before the form is Loaded, control changes do not touch the Apply button.
      If Loaded Then
        cmdApply.Enabled = IsDirty()
      End If

    Catch ex As Exception
      ErrorLogger.addToLog(ex.StackTrace, ex.Message)
    End Try
  End Sub

#End Region

#Region "Progress Bar"

  Private Sub StartRetrieveDataProgressBar()

    ' The timer is created once. Its interval is half of ShortInterval, and Convert.ToInt32 rounds
    ' half to even, so 1001 gives 500.5 and then 500 ms.
    If m_retrieveDataTimer Is Nothing Then
      m_retrieveDataTimer = New System.Windows.Forms.Timer
      m_retrieveDataTimer.Interval = Convert.ToInt32(BLCLAdapter.ShortInterval / 2)
    End If

    ' Removing the handler before adding it keeps exactly one Tick handler, however many times
    ' this method is called.
    RemoveHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
    AddHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick


    lblpbRetrievingData.Text = frmCnfgMilRTMsg_RetrievingData
    pbRetrievingData.Value = 0

    ' The bar starts at 0 with a maximum of 30, and the form is disabled before the timer starts
    ' ticking.
    pbRetrievingData.Maximum = 30

    pbRetrievingData.Visible = True
    lblpbRetrievingData.Visible = True

    EnableForm(False)

    m_retrieveDataTimer.Enabled = True

  End Sub

#End Region

End Class
