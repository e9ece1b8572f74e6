' Written for the build: the frmCnfgMilRT2000 members that its files call and none declares.
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic.Link
Imports BraveRo

Partial Public Class frmCnfgMilRT2000

    ''' <summary>The tree node the mouse was last over (tvwNavigation_MouseMove's tooltip).</summary>
    Private m_lastHoveredNode As TreeNode

    ''' <summary>
    ''' Runs the restore that restoreOptions chose on the packet already opened and validated
    ''' (ValidateRestore): configuration only, or software and configuration.
    ''' </summary>
    Private Sub RestoreData(ByVal p_full As Boolean, ByVal p_restoreMode As BackupRestoreModes, ByVal p_fileName As String)
        Try
            Dim isFull As Boolean = (p_restoreMode = BackupRestoreModes.RestoreFull)
            m_BackupRestoreStatus = String.Empty
            RunBackUpWorker(New Object() {"restore", m_ODUReflectionObjRef.IPParamsObj.IPAddress, isFull})

            Me.Enabled = False
            m_swuProgressBar = New ProgressFrm(GlobalResource.frmCnfgMilRTMsg_Restoring, If(isFull, 100, 30), True)
            m_swuProgressBar.ShowDialog(Me)
            m_swuProgressBar.Dispose()
            m_swuProgressBar = Nothing
            Me.Enabled = True

            ' An empty status means no result was recorded by the time the progress dialog returned.
            If String.IsNullOrEmpty(m_BackupRestoreStatus) Then
                MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreTimeout, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(m_BackupRestoreStatus, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, m_BackupRestoreIcon)
            End If
        Catch ex As Exception
            Me.Enabled = True
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestoreFailed, GlobalConsts.SeltaVelName)
        End Try
    End Sub

End Class
