' Handles part of a unit configuration form: backing up and restoring the unit's settings, editing
' the available channels, the buzzer mode, IDU detection, hot standby, license key activation and
' the progress bar shown while data is retrieved. Backup and restore run in two halves.
' RestoreData or BackupData validates the input, clears m_BackupRestoreStatus, starts a
' BackgroundWorker through RunBackUpWorker and then blocks in a modal ProgressFrm held in
' m_swuProgressBar. BackupWorker_DoWork writes the result text and icon into the shared status
' fields, and BackupWorker_RunWorkerCompleted finishes the dialog, releases the worker and deletes
' the temporary SWU folders. An empty status after the dialog closes is reported as a timeout.
Option Compare Text
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxDALCommon
Imports WmuxDALIntefaces
Imports WmuxDALIntefaces.Interfaces
Imports WmuxBusinessLogic.CFlexInfo
Imports BraveRo
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports BrireNor.WinForm
Imports System.IO
Imports System.ComponentModel
Imports System.Globalization
Imports BraveRo.Interfaces
Imports BraveRo.ResUpdates.Interfaces
Imports WmuxWizard.UIControls
Imports Caliburn.Micro
Imports BraveRo.UIControls
Imports BraveRo.UIControls.Wizards
Imports WmuxMVCControllers.Sites.DefaultModule
Imports WmuxMVCControllers.Link
Imports WmuxMVCInterfaces.ViewModels


Partial Public Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

#Region "Variables"



#End Region

#Region "Controls"

#End Region


#Region "Resources specific commands"

    ''' <summary>
    ''' Run Progress Bar Control for the requested period
    ''' </summary>
    Private Sub RunProgressBar(ByVal p_text As String, ByVal p_period As Integer)
        ' Shows a modal progress form with the given text and period, and disposes of it once
        ' ShowDialog returns. Any failure is only logged.
        Try
            Dim frmProgress As New ProgressFrm(p_text, p_period)
            frmProgress.ShowDialog(Me)
            frmProgress.Dispose()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region " Operation Event Handlers "

    ''' <summary>
    ''' Shared by both operation-mode radio buttons. Before the product is initialized the helper
    ''' panel is left as it is; after that it is visible exactly while OpModeIsDirty is True.
    ''' </summary>
    Private Sub rbtnOperation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnMaster.Click, rbtnSlave.Click

        Try

            If m_isFccProductInitialized = True Then
                If Me.OpModeIsDirty = True Then
                    pnlOpModeHelper.Visible = True
                Else
                    pnlOpModeHelper.Visible = False

                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub

#End Region


#Region "Channels config"

    ''' <summary>
    ''' create listview with available channels for FCC with purpose (stable)
    ''' </summary>
    Private Sub btnAvailableChannelsConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvailableChannelsConfig.Click

        ' Declared outside the Try so the Finally block can dispose of the dialog on every path,
        ' including when the list lookup or ShowDialog throws.
        Dim frmAvailableChannelsCfg As frmAvailableChannels = Nothing
        Try

            ' The channel list depends on the channel bandwidth currently selected in
            ' cmbCBWValues, so a different bandwidth choice gives the dialog a different set of
            ' channels.
            Dim allChannelsList As ArrayList = Nothing
            'the list is taken from data model and not from 10 K file in order to keep configuration that differ from the factory's 10 K file
            allChannelsList = FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text), m_community)
            frmAvailableChannelsCfg = New frmAvailableChannels(allChannelsList)
            ' Nothing is written unless the user confirms with OK and has actually changed the
            ' list; Cancel or an unchanged list leaves the unit untouched.
            If frmAvailableChannelsCfg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                If frmAvailableChannelsCfg.AvailableChannelsListIsDirty = True Then

                    'set data 
                    m_ODUReflectionObjRef.SetChannelsOperState(frmAvailableChannelsCfg.AvailableChannels)
                    ' The business-logic interrupt for a channel state change is raised only when
                    ' setObjData reports that the write succeeded.
                    If m_ODUReflectionObjRef.setObjData() Then
                        InterruptBLData(eBLInterruptTypes.eIntChannelStateChange)
                    End If
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            If frmAvailableChannelsCfg IsNot Nothing Then
                frmAvailableChannelsCfg.Dispose()
                frmAvailableChannelsCfg = Nothing
            End If
        End Try
    End Sub
#End Region

#Region "Buzzer"

    Private Sub mnuBtnBuzzerAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBtnBuzzerAuto.Click, mnuBtnBuzzerOn.Click, mnuBtnBuzzerOff.Click

        Try

            ' Under Option Compare Text the = comparisons below ignore case, so a tag of "on" also
            ' selects AlwaysOn. A tag matching none of the three values does nothing, and a
            ' missing Tag throws and is only logged.
            Dim p_tag As String = CType(sender, MenuItem).Tag.ToString()
            If p_tag = "Auto" Then
                SetBuzzerState(BuzzerMode.AutoMode)
            ElseIf p_tag = "On" Then
                SetBuzzerState(BuzzerMode.AlwaysOn)
            ElseIf p_tag = "Off" Then
                SetBuzzerState(BuzzerMode.AlwaysOff)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub

#End Region

#Region "SWU"

#Region "Restore SWU"

    ''' <summary>
    ''' p_full selects a full restore, which accepts a backup from any release and allows 100 for
    ''' the progress period. A configuration restore requires the backup's release to equal the
    ''' unit's software revision and allows 30. Every validation failure shows a message, deletes
    ''' the unpacked files and stops.
    ''' </summary>
    Private Sub RestoreData(ByVal p_full As Boolean)

        Try

            ' A restore cannot start while the SWU window is open.
            If m_isSWUOpen Then
                MessageBox.Show(GlobalResource.frmMDIMsg_CloseSWUwindow, GlobalConsts.SeltaVelName, MessageBoxButtons.OK)
                Exit Sub
            End If

            Dim timerLimit As Integer = 0

            CommonDialog.CheckFileExists = True
            CommonDialog.InitialDirectory = GlobalMethods.GetMyDocumentsFolderPath()
            CommonDialog.Filter = "Backup files|*.backup"

            ' OK and any other result except Cancel proceed. An empty file name is also ignored.
            If CommonDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then


                If (Not (CommonDialog.FileName.Equals(String.Empty))) Then

                    ' The chosen packet is unpacked first, and its settings are then read from
                    ' swu.xml in the unpacked source folder. If the packet does not open, no
                    ' message is shown here.
                    If (CSWUHandler.OpenSWUPacket(CommonDialog.FileName)) Then
                        Dim fileDetails As Dictionary(Of String, String) = CSWUHandler.GetDictOfAllSettings(CSWUHandler.SwuSourcePath & "\\swu.xml")

                        ' Missing or unreadable settings are reported as a corrupted file.
                        If fileDetails Is Nothing Then
                            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreFileCorrupted, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClearSWUFiles()
                            Exit Sub
                        End If

                        ' The dictionary indexer throws when a key such as swu_type is absent, and
                        ' that lands in the outer Catch, which reports a failed restore. The
                        ' Ordinal comparisons here are case-sensitive despite Option Compare Text.
                        If (Not fileDetails("swu_type").Equals("backup", StringComparison.Ordinal)) Then
                            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreFileCorrupted, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClearSWUFiles()
                            Exit Sub
                        End If

                        ' The backup must come from this very unit (same MAC address) and from the
                        ' same link type. Either mismatch is reported as a file that does not
                        ' belong to this unit.
                        If ((Not fileDetails("mac_address").Equals(m_ODUReflectionObjRef.ODUObj.ODUMacAddress, StringComparison.Ordinal)) OrElse _
                        (Not fileDetails("project_type").Equals(Link.LinkType.ToString(), StringComparison.Ordinal))) Then
                            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreFileNotBelong, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClearSWUFiles()
                            Exit Sub
                        End If

                        ' The release check is skipped for a full restore. For example, restoring
                        ' the configuration from a release X backup onto a unit running release Y
                        ' is refused, while a full restore of the same file goes ahead.
                        If (Not p_full) AndAlso (Not fileDetails("release").Equals(m_ODUReflectionObjRef.ODUObj.ODUSWRevision, StringComparison.Ordinal)) Then

                            MessageBox.Show(GlobalConsts.InvalidRestoreRelease, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClearSWUFiles()
                            Exit Sub
                        End If

                        If p_full Then
                            timerLimit = 100
                        Else
                            timerLimit = 30
                        End If

                        If MessageBox.Show(String.Format(GlobalResource.frmCnfgMilRTMsg_IfRestore, fileDetails("release")), GlobalConsts.SeltaVelName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            'Restore Command
                            ' Cleared so that a result left from an earlier backup or restore cannot be shown for
                            ' this run.
                            m_BackupRestoreStatus = String.Empty
                            ' The arguments travel as strings: the IP address and
                            ' p_full.ToString() ("True" or "False"). BackupWorker_DoWork reads the
                            ' flag back with CBool. Passing a String() where Object() is expected
                            ' relies on array covariance, which also lets DoWork cast e.Argument
                            ' to Object().
                            RunBackUpWorker(New String() {"restore", m_ODUReflectionObjRef.IPParamsObj.IPAddress, p_full.ToString()})

                            ' The form stays disabled while the modal progress dialog runs. The
                            ' dialog returns only after it is finished, either by
                            ' BackupWorker_RunWorkerCompleted through FinishProgress or by its own
                            ' period running out.
                            Me.Enabled = False
                            m_swuProgressBar = New ProgressFrm(GlobalResource.frmCnfgMilRTMsg_Restoring, timerLimit, True)

                            m_swuProgressBar.ShowDialog(Me)
                            m_swuProgressBar.Dispose()
                            m_swuProgressBar = Nothing

                            Me.Enabled = True

                            ' An empty status means DoWork never stored a result. That covers the
                            ' dialog period running out and also an exception inside DoWork, which
                            ' is only logged, and both cases are reported as a timeout.
                            If (m_BackupRestoreStatus.Equals(String.Empty, StringComparison.Ordinal)) Then
                                ' Too much time used, stop checking
                                MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreTimeout, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Else
                                MessageBox.Show(m_BackupRestoreStatus, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, m_BackupRestoreIcon)
                            End If
                            ' Closes the FTP log that BackupWorker_DoWork opened on the worker
                            ' thread.
                            IoC.[Get](Of IServiceLocator).ServiceFactory(Of ISingletoneServiceFactory)().Service(Of IFtpLoggerService)().CloseLog()
                        Else             'NO
                            ' When the user declines, the unpacked files are deleted here, because
                            ' no worker runs to clean them up.
                            ClearSWUFiles()
                        End If

                    End If

                    ' Resets the process working directory, which the file dialog can change. This
                    ' runs whenever a file name was chosen, even if the packet failed to open.
                    Directory.SetCurrentDirectory("C:\")
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreFailed, GlobalConsts.SeltaVelName)
        End Try

    End Sub
#End Region

#Region "Backup SWU"

    ''' <summary>
    ''' Backup configuration to File
    ''' </summary>
    Private Sub BackupData()

        ' Like a restore, a backup cannot run while the SWU window is open.
        Try

            If m_isSWUOpen Then
                MessageBox.Show(GlobalResource.frmMDIMsg_CloseSWUwindow, GlobalConsts.SeltaVelName, MessageBoxButtons.OK)
                Exit Sub
            End If

            Dim backupTimeOut As Integer
            ' The default name is the unit's IP address followed by day, month and year without
            ' leading zeros. For example, day 7 of month 3 gives "<ip>_7.3.<year>.backup".
            Dim defaultFileName As String = m_ODUReflectionObjRef.IPParamsObj.IPAddress + "_" + DateTime.Today.Day.ToString() + "."
            defaultFileName += DateTime.Today.Month.ToString() + "." + DateTime.Today.Year.ToString() + ".backup"

            sfdSave.OverwritePrompt = True
            sfdSave.InitialDirectory = GlobalMethods.GetMyDocumentsFolderPath()
            sfdSave.FileName = defaultFileName
            sfdSave.Filter = "Backup File|*.backup"

            If sfdSave.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                If sfdSave.FileName <> "" Then

                    ' Only the path, IP, release, MAC and backup version carry values. The project
                    ' type is fixed to eTMC, and the remaining identity fields are empty strings.
                    Dim backupParams As IBackUpParameters = New BackUpParameters() With {
                                                                                        .FilePath = sfdSave.FileName,
                                                                                        .IpAddress = m_ODUReflectionObjRef.IPParamsObj.IPAddress,
                                                                                        .ProjectType = eProjectType.eTMC,
                                                                                        .ReleaseName = m_ODUReflectionObjRef.ODUObj.ODUSWRevision,
                                                                                        .MacAddress = m_ODUReflectionObjRef.ODUObj.ODUMacAddress,
                                                                                        .ProductId = String.Empty,
                                                                                        .HwVersion = String.Empty,
                                                                                        .DeviceObjectId = String.Empty,
                                                                                        .CurrentBandId = String.Empty,
                                                                                        .DeviceBandIds = String.Empty,
                                                                                        .BackupVersion = RestoreValidationService2K.BACKUP_VERSION.ToString(CultureInfo.InvariantCulture),
                                                                                        .AggregateCapacity = String.Empty
                                                                                        }
                    backupTimeOut = 30


                    ' Cleared so that the check after the dialog closes can tell a finished backup
                    ' from one that never reported a result.
                    m_BackupRestoreStatus = String.Empty
                    ' Unlike a restore, a backup passes a typed parameter object as the second
                    ' argument, which DoWork casts back to IBackUpParameters.
                    RunBackUpWorker(New Object() {"backup", backupParams})

                    Me.Enabled = False
                    m_swuProgressBar = New ProgressFrm(GlobalResource.genMsgBackUpSWU, backupTimeOut, True)

                    m_swuProgressBar.ShowDialog(Me)
                    m_swuProgressBar.Dispose()
                    m_swuProgressBar = Nothing

                    Me.Enabled = True

                    If (m_BackupRestoreStatus.Equals(String.Empty, StringComparison.Ordinal)) Then
                        ' Too much time used, stop checking
                        MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_BackupTimeout, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        ' The icon was chosen by DoWork: Error for a failed backup and Information
                        ' for a completed one.
                        MessageBox.Show(m_BackupRestoreStatus, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, m_BackupRestoreIcon)
                    End If

                    IoC.[Get](Of IServiceLocator).ServiceFactory(Of ISingletoneServiceFactory).Service(Of IFtpLoggerService).CloseLog()

                End If
                ' Runs even when the file name was empty, as long as the dialog was not cancelled.
                Directory.SetCurrentDirectory("C:\")
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

#End Region

#Region "SWU Common Functions"

    ''' <summary>
    ''' Creates a fresh worker for each run and stores it in m_backupWorker so that KillBackupWorker
    ''' can detach its handlers and dispose of it. p_params is handed unchanged to DoWork as
    ''' e.Argument, with the operation name in element 0.
    ''' </summary>
    Private Sub RunBackUpWorker(ByVal p_params As Object())

        Try

            m_backupWorker = New BackgroundWorker()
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
    ''' Runs on a thread-pool thread. It reports its result only through m_BackupRestoreStatus and
    ''' m_BackupRestoreIcon, which RestoreData and BackupData read after the progress dialog closes.
    ''' </summary>
    Private Sub BackupWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)

        Try
            Dim p_params As Object() = DirectCast(e.Argument, Object())
            Dim targetIpAddress As String = String.Empty
            Dim fullRestore As Boolean = False

            ' The security timer is stopped in the Finally block, so it stops even when the
            ' operation throws.
            CSWUHandler.StartSecurityTimer()

            IoC.[Get](Of IServiceLocator).ServiceFactory(Of ISingletoneServiceFactory)().Service(Of IFtpLoggerService)().OpenLog()

            ' Object.Equals on a string compares ordinally, so these operation names must match
            ' exactly in case; Option Compare Text does not apply to them. Any other name leaves
            ' the status empty.
            If p_params(0).Equals("backup") Then
                If (Not CSWUHandler.BackUpSoftware(DirectCast(p_params(1), IBackUpParameters))) Then
                    m_BackupRestoreStatus = GlobalResource.genMsgBackUpFailed
                    m_BackupRestoreIcon = MessageBoxIcon.Error
                Else
                    m_BackupRestoreStatus = GlobalResource.frmCnfgMilRTMsg_BackupCompleted
                    m_BackupRestoreIcon = MessageBoxIcon.Information
                End If
            ElseIf p_params(0).Equals("restore") Then
                targetIpAddress = p_params(1).ToString()
                fullRestore = CBool(p_params(2))

                ' The restore target is described by a site built from the link name, the target
                ' IP passed in by RestoreData, and this unit's name, release, opposite IP,
                ' communities, MAC, agent version and CPU id. fullRestore selects the full or
                ' configuration-only restore.
                If (Not CSWUHandler.RestoreFilesToTarget(New SiteForSWU(Link.BasicDataObj.Details.LinkName, targetIpAddress,
                    m_ODUReflectionObjRef.Name, m_ODUReflectionObjRef.ODUObj.ODUSWRevision, GlobalConsts.eProjectType.eTMC,
                    m_ODUReflectionObjRef.IPParamsObj.OppositeIP, DIRECT_CONNECTION, BLCLAdapter.ReadOnlyCommunity,
                    BLCLAdapter.ReadWriteCommunity, m_ODUReflectionObjRef.ODUObj.ODUMacAddress, m_productID.AgentVersion,
                    m_ODUReflectionObjRef.ODUObj.CPUId, "-1"), fullRestore)) Then

                    m_BackupRestoreStatus = GlobalResource.frmCnfgMilRTMsg_RestoreFailed
                    m_BackupRestoreIcon = MessageBoxIcon.Error
                Else
                    ' A successful restore message also tells the user when the changes take
                    ' effect.
                    m_BackupRestoreStatus = GlobalResource.frmCnfgMilRTMsg_RestoreCompleted & Environment.NewLine & GlobalResource.frmCnfgMilRTMsg_ChangesTakeEffect
                    m_BackupRestoreIcon = MessageBoxIcon.Information
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            CSWUHandler.StopSecurityTimer()
        End Try

    End Sub

    ''' <summary>
    ''' Raised on the UI thread after DoWork returns. It finishes the dialog stored in
    ''' m_swuProgressBar, releases the worker and deletes the temporary SWU folders, so cleanup
    ''' happens after both successful and failed runs.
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
    ''' Does nothing when no worker exists. The handlers are removed before Dispose so the discarded
    ''' worker keeps no references to this form.
    ''' </summary>
    Private Sub KillBackupWorker()

        Try

            If (m_backupWorker IsNot Nothing) Then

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
    ''' Deletes the unpacked source folder and this unit's destination folder, whose path is
    ''' SwuDestinationPath with the unit's IP address appended. Both deletes are recursive. Because
    ''' they share one Try, a failure on the first skips the second.
    ''' </summary>
    Private Sub ClearSWUFiles()

        Try

            If Directory.Exists(CSWUHandler.SwuSourcePath) Then
                Directory.Delete(CSWUHandler.SwuSourcePath, True)
            End If

            If Directory.Exists(CSWUHandler.SwuDestinationPath & m_ODUReflectionObjRef.IPParamsObj.IPAddress) Then
                Directory.Delete(CSWUHandler.SwuDestinationPath & m_ODUReflectionObjRef.IPParamsObj.IPAddress, True)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#End Region

#Region "MenuItem Event Handlers"
    ''' <summary>
    ''' Both the context menu and the main menu run a configuration-only restore, which requires a
    ''' matching release.
    ''' </summary>
    Private Sub cmnuRestoreConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRestoreConfig.Click, mnuRestoreConfiguration.Click
        RestoreData(False)
    End Sub

    ''' <summary>
    ''' A full restore skips the release match and allows a longer progress period.
    ''' </summary>
    Private Sub cmnuRestoreFull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuRestoreFull.Click, mnuRestoreFull.Click
        RestoreData(True)
    End Sub

#End Region

#Region "Unit Operating Mode"

    ''' <summary>
    ''' Leaves the checkbox untouched when there is no unit object. When the product does not
    ''' support IDU detection, the whole panel is hidden instead.
    ''' </summary>
    Private Sub InitIDUDetectionMode()

        Try


            If Me.m_ODUReflectionObjRef Is Nothing Then
                Return
            End If

            If m_productID.IDUDetectionModeSupported = True Then

                ' In the NotEditable modes the checkbox is always disabled. In the Editable modes
                ' it is enabled only outside read-only mode, and it is never disabled there, so it
                ' keeps whatever Enabled state it had before.
                Select Case Me.m_ODUReflectionObjRef.IDUDetectionMode

                    Case eIDUDetectionMode.NotEditable_Disabled
                        chbIDUDetectionEnabled.Enabled = False
                        chbIDUDetectionEnabled.Checked = False

                    Case eIDUDetectionMode.NotEditable_Enabled
                        chbIDUDetectionEnabled.Enabled = False
                        chbIDUDetectionEnabled.Checked = True


                    Case eIDUDetectionMode.Editable_Disabled

                        If Link.BLCLAdapter.ReadOnlyMode = False Then
                            chbIDUDetectionEnabled.Enabled = True
                        End If
                        chbIDUDetectionEnabled.Checked = False

                    Case eIDUDetectionMode.Editable_Enabled

                        If Link.BLCLAdapter.ReadOnlyMode = False Then
                            chbIDUDetectionEnabled.Enabled = True
                        End If
                        chbIDUDetectionEnabled.Checked = True

                End Select

                ' Records the displayed state as the baseline so that IsDirty stays False until
                ' the user changes it, and clears any error indicator left on the checkbox.
                chbIDUDetectionEnabled.UpdateInitialValue(chbIDUDetectionEnabled.Checked)
                epCfg.SetError(chbIDUDetectionEnabled, "")
            Else

                pnlIDUDetectionMode.Visible = False
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Returns True without writing when the checkbox is unchanged, and False when there is no unit
    ''' object. Any user change is written as one of the two Editable modes, so a NotEditable mode
    ''' is never sent from here.
    ''' </summary>
    Private Function SetIDUDetectionMode() As Boolean

        Try
            Dim newIDUDetctionMode As Integer = -1
            If Me.m_ODUReflectionObjRef Is Nothing Then
                Return False
            End If

            If chbIDUDetectionEnabled.IsDirty = False Then
                Return True
            End If

            If chbIDUDetectionEnabled.Checked Then
                newIDUDetctionMode = eIDUDetectionMode.Editable_Enabled
                Me.m_ODUReflectionObjRef.IDUDetectionMode = newIDUDetctionMode
            Else
                newIDUDetctionMode = eIDUDetectionMode.Editable_Disabled
                Me.m_ODUReflectionObjRef.IDUDetectionMode = newIDUDetctionMode
            End If

            ' The baseline is moved only after a successful write, so a failed write leaves the
            ' checkbox dirty and a later apply retries it.
            Dim result As Boolean = m_ODUReflectionObjRef.setObjData()

            If result = True Then
                chbIDUDetectionEnabled.UpdateInitialValue(chbIDUDetectionEnabled.Checked)
            End If

            Return result

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try


    End Function

#End Region

#Region "Hot-Standby"

    Public ReadOnly Property OPOSupported() As Boolean

        Get

            Try
                ' SiteSupportedFeatures fills this feature set for the agent version. OPO is
                ' supported only when that call succeeds, the OPO feature is present, and the unit
                ' has a hot-standby object that reports Supported. AndAlso stops before reading
                ' Supported when the object is Nothing. A missing unit object throws and yields
                ' False.
                Dim debug As New CProductID.Features()
                If (m_productID.SiteSupportedFeatures(m_productID.AgentVersion, debug) AndAlso
                 debug.OPO AndAlso
                 Me.m_ODUReflectionObjRef.HotStandbyObj IsNot Nothing AndAlso
                 Me.m_ODUReflectionObjRef.HotStandbyObj.Supported = True) Then
                    Return True
                Else
                    Return False
                End If


            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get

    End Property

    Private Sub InitHotStandby()

        Try
            If OPOSupported Then
                ' While the unit reports no hot-standby mode, the control is not initialized and
                ' the refresh flag is set instead. Otherwise the control is loaded as the Slave
                ' site when the community is eSLAVE, and as the Master site in every other case.
                If CInt(m_ODUReflectionObjRef.HotStandbyObj.Mode) = CInt(CHotStandby.eHotStandbyModes.none) Then
                    m_needHotStandbyRefresh = True
                Else
                    Dim siteType As eSites = eSites.Master
                    If m_community = eCommunityType.eSLAVE Then
                        siteType = eSites.Slave
                    End If
                    ctlHotStanby.InitData(siteType)
                    m_needHotStandbyRefresh = False
                End If
            Else
                ctlHotStanby.DisplayAsNotSupported()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Function SetHotStandbyMode() As Boolean

        Try

            Dim success As Boolean = False

            ' An unchanged control counts as success with nothing written.
            If ctlHotStanby.IsDirty = False Then
                Return True
            End If

            ' A changed selection of none is not written, and success stays False. The method then
            ' returns False and the baseline is not updated.
            If ctlHotStanby.HotStanbyMode <> CHotStandby.eHotStandbyModes.none Then
                m_ODUReflectionObjRef.HotStandbyMode = ctlHotStanby.HotStanbyMode
                success = m_ODUReflectionObjRef.setObjData()
            End If

            If success = True Then
                ctlHotStanby.UpdateInitialValue()
            End If

            Return success

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try


    End Function

    Private Sub ctlHotStanby_Changed()
        Try

            ' The Apply button follows the form's dirty state only after loading is complete, so
            ' changes made while the control is being filled do not enable it.
            If Me.Loaded = True Then
                Me.cmdApply.Enabled = Me.IsDirty()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Activation license key"

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        Try
            ' An empty key is never written. The button is disabled only after a successful write,
            ' and typing in the text box enables it again.
            If (Not txtLicenseKey.Text.Equals(String.Empty)) Then
                m_ODUReflectionObjRef.LicenseKey = txtLicenseKey.Text
                If m_ODUReflectionObjRef.setObjData() Then
                    btnActivate.Enabled = False
                End If

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub

    Private Sub txtLicenseKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicenseKey.TextChanged
        ' Activation is offered exactly while the text box holds some text.
        If (Not txtLicenseKey.Text.Equals(String.Empty)) Then
            btnActivate.Enabled = True
        Else
            btnActivate.Enabled = False
        End If
    End Sub

    Private Sub CheckLicenseKeyActivation()

        Try

            ' When the unit already holds a license key, it is written to the traps viewer as an
            ' operational line tagged with the unit's IP address.
            If Not m_ODUReflectionObjRef.LicenseKey.Equals(String.Empty) Then
                m_ctlTrapsViewer.AddLine(GlobalResource.frmCnfgMilRTTxt_grpLicenseKey & ": " & m_ODUReflectionObjRef.LicenseKey, m_ODUReflectionObjRef.IPParamsObj.IPAddress, eTrapType.eOperational)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "progress bar for retrieving data"

    ''' <summary>
    ''' start progress bar for the operator to know that we are busy retreiveing data 
    ''' </summary>
    Private Sub StartRetrieveDataProgressBar()
        ' The timer is created once and reused. Its interval is half of ShortInterval, and
        ' Convert.ToInt32 rounds half to even, so a ShortInterval of 1001 gives 500.
        If m_retrieveDataTimer Is Nothing Then
            m_retrieveDataTimer = New Timer()
            m_retrieveDataTimer.Interval = Convert.ToInt32(Link.BLCLAdapter.ShortInterval / 2)
        End If
        ' Removing the handler before adding it keeps exactly one Tick subscription, however many
        ' times this method is called. Removing a handler that is not attached does nothing.
        RemoveHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
        AddHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
        lblpbRetrievingData.Text = GlobalResource.frmCnfgMilRTMsg_RetrievingData
        pbRetrievingData.Value = 0
        pbRetrievingData.Maximum = 30
        pbRetrievingData.Visible = True
        lblpbRetrievingData.Visible = True
        ' The form stays disabled until StopRetrieveDataProgressBar enables it again.
        EnableForm(False)
        m_retrieveDataTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' stop the progress bar after finishing to retrive data
    ''' </summary>
    Private Sub StopRetrieveDataProgressBar()

        ' Does nothing if the progress bar was never started, because only
        ' StartRetrieveDataProgressBar creates the timer.
        If (m_retrieveDataTimer IsNot Nothing) Then
            pbRetrievingData.Visible = False
            lblpbRetrievingData.Visible = False
            m_retrieveDataTimer.Enabled = False
            EnableForm(True)
            ' On the first completed load only, and only while the unit is in service, the second
            ' navigation node is selected and given focus. Later stops run after Loaded is True
            ' and keep the user's selection.
            If (Not Me.Loaded) AndAlso (m_unitOperatingState = eUnitOperationStates.eInService) Then
                tvwNavigation.SelectedNode = tvwNavigation.Nodes(1)
                tvwNavigation.Select()
            End If


            ResolutionTreatment()
            CheckReadonlyMode()

            ' Loaded gates ctlHotStanby_Changed and the first-load navigation above, so it is set
            ' only once the data is in place.
            Me.Loaded = True
            m_needToRefreshData = False

            ' Detaching the handler means a stray Tick no longer drives the bar. The next start
            ' attaches it again.
            RemoveHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
        End If

    End Sub


#End Region

End Class
