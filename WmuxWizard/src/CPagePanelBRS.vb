' A wizard page that edits the link's BRS settings through m_ctlBRSConfigWizard and shows progress
' while a resync runs. InitPageData loads settings for both sites, and ValidatePageData records
' whether anything changed and reports whether the input is valid. The owner drives a resync in
' order: PrepareToResync, then ResyncTimerTick once per timer tick, then FinishResync. The
' read-only properties pass the control's values and dirty flags to the owner. Every method
' catches exceptions and logs them, and the functions then return False.
Imports BraveRo
Imports BraveRo.CPagePanel
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.CDataMgr
Imports WmuxWizard.CSubWizardMgr

Public Class CPagePanelBRS

    ''' <summary>
    ''' Only read or written through BRSSupported. InitPageData checks the product id instead of
    ''' this flag.
    ''' </summary>
    Private m_isSupported As Boolean = False
    Private m_resyncOn As Boolean = False

    'The number of secs that passed since the current resync operation is staed
    'It is set to 0 at the beginning of a resync operaion
    Private m_installCounter As Int32 = 0
    ''' <summary>
    ''' Reset to 0 by PrepareToResync and FinishResync. Nothing in this class increments it; the
    ''' owner changes it through ConfigCounter.
    ''' </summary>
    Private m_configCounter As Int32 = 0

    ''' <summary>
    ''' Amount each ResyncTimerTick adds to the progress bar. PrepareToResync sets it to 10 for a
    ''' configure operation and to 1 otherwise.
    ''' </summary>
    Private m_progressBarUnit As Int32 = 1

    'the link wizard progress bar maximum for the resync in seconds
    Private Const BRS_RESYNC_PROGRESS_BAR_MAX_CONFIG As Int32 = 200
    ''' <summary>
    ''' With the unit constants below, a configure resync fills the bar in 200/10 = 20 ticks and an
    ''' install resync in 15/1 = 15 ticks.
    ''' </summary>
    Private Const BRS_RESYNC_PROGRESS_BAR_MAX_INSTALL As Int32 = 15

    'value of each progress bar unit
    Private Const BRS_PB_UNIT_CONFIG As Int32 = 10
    Private Const BRS_PB_UNIT_INSTALL As Int32 = 1

    Public Sub New(ByRef hook As Object)
        MyBase.New()

        Me.InitializeComponent()

        ' The hook is only read, so ByRef changes nothing for the caller.
        Me.m_pSubWizardMgr = hook

        Me.m_disposed = False

    End Sub

    ''' <summary>
    ''' Three cases: BRS-capable products load the full BRS data, high-resolution products load only
    ''' the basic data, and any other product returns False without loading anything.
    ''' </summary>
    Public Overrides Function InitPageData() As Boolean
        Try
            MyBase.InitPageData()

            Dim gotData As Boolean = False

            'HR BRS GUI should not allowed to configure BRS feature
            If Link.LocalProductId.BRSSupported Then
                gotData = m_ctlBRSConfigWizard.InitBRSData(Link.LocalSiteReflector, Link.RemoteSiteReflector, eSites.eBothSites)
            ElseIf Link.LocalProductId.IsHighResolution Then
                ' Controls are hidden before InitData, so the page never offers BRS fields for
                ' this product.
                m_ctlBRSConfigWizard.HideBrsControls()
                gotData = m_ctlBRSConfigWizard.InitData(Link.LocalSiteReflector, Link.RemoteSiteReflector, eSites.eBothSites)
		End If
            Return gotData
		
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Public Overrides Function ValidatePageData() As Boolean
        Try
            ' The dirty flag is stored before validity is checked. If an exception is thrown here,
            ' m_isDirty keeps its earlier value.
            m_isDirty = m_ctlBRSConfigWizard.IsBRSDirty
            Return m_ctlBRSConfigWizard.IsBRSValid

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Friend Sub PrepareToResync()
        Try
            ' Disabling the page blocks edits during the resync. The progress bar and status label
            ' are then re-enabled one by one so they still show progress.
            Me.Enabled = False

            m_lblLinkStatus.Visible = True
            m_pbReselectChannel.Enabled = True
            m_lblLinkStatus.Enabled = True
            m_lblLinkStatus.Text = WmuxCommonCS.GlobalResource.LinkWzdMsg_Resynchronizing

            If SubWizardMgr.Operation = eOperation.eConfig Then
                m_pbReselectChannel.Maximum = BRS_RESYNC_PROGRESS_BAR_MAX_CONFIG
                m_progressBarUnit = BRS_PB_UNIT_CONFIG
            Else
                m_pbReselectChannel.Maximum = BRS_RESYNC_PROGRESS_BAR_MAX_INSTALL
                m_progressBarUnit = BRS_PB_UNIT_INSTALL
            End If
            ' Value and counters are zeroed so that a repeated resync starts from empty.
            m_pbReselectChannel.Value = 0
            m_installCounter = 0
            m_configCounter = 0
            m_pbReselectChannel.Show()

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes PrepareToResync and also clears m_resyncOn. PrepareToResync never sets m_resyncOn;
    ''' the owner sets it through ResyncOn.
    ''' </summary>
    Friend Sub FinishResync()
        Try
            Me.Enabled = True

            m_pbReselectChannel.Enabled = False
            m_lblLinkStatus.Enabled = False
            m_lblLinkStatus.Visible = False
            m_lblLinkStatus.Text = ""

            m_pbReselectChannel.Hide()

            m_installCounter = 0
            m_configCounter = 0

            m_resyncOn = False

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Friend Sub ResyncTimerTick(ByVal p_message As String)
        Try
            ' The label is rewritten only when the message changes, which avoids a redraw on every
            ' tick.
            If Not m_lblLinkStatus.Text.Equals(p_message) Then
                m_lblLinkStatus.Text = p_message
            End If

            ' The bar wraps instead of stopping. In configure mode it goes 190 → 200, and the next
            ' tick sets it back to 0. Each maximum is an exact multiple of its unit, so a step
            ' lands exactly on the maximum.
            If m_pbReselectChannel.Value >= m_pbReselectChannel.Maximum Then
                m_pbReselectChannel.Value = 0
            Else
                m_pbReselectChannel.Value += m_progressBarUnit
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This method and the next two forward to the control so the owner can reset its initial
    ''' values, for example after applying settings.
    ''' </summary>
    Friend Sub UpdateCBWInitialValue()
        Try
            m_ctlBRSConfigWizard.UpdateCBWInitialValue()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Friend Sub UpdateBandPlanInitialValue()
        Try
            m_ctlBRSConfigWizard.UpdateBandPlanInitialValue()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Friend Sub UpdateAirFrequencyInitialValue()
        Try
            m_ctlBRSConfigWizard.UpdateAirFrequencyInitialValue()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A plain flag store for the owner; it has no effect on what this page shows.
    ''' </summary>
    Friend Property BRSSupported() As Boolean
        Get
            Return m_isSupported
        End Get
        Set(ByVal val As Boolean)
            m_isSupported = val
        End Set
    End Property

    ''' <summary>
    ''' These dirty flags let the owner send only the settings that changed.
    ''' </summary>
    Friend ReadOnly Property IsCBWDirty() As Boolean
        Get
            Return m_ctlBRSConfigWizard.IsCBWDirty
        End Get
    End Property
    Friend ReadOnly Property IsBandPlanDirty() As Boolean
        Get
            Return m_ctlBRSConfigWizard.IsBandPlanDirty
        End Get
    End Property
    Friend ReadOnly Property IsFrequencyDirty() As Boolean
        Get
            Return m_ctlBRSConfigWizard.IsFrequencyDirty
        End Get
    End Property

    Friend ReadOnly Property BandPlan() As Int32
        Get
            Return m_ctlBRSConfigWizard.BandPlan
        End Get
    End Property

    Friend ReadOnly Property AirFrequency() As Int32
        Get
            Return m_ctlBRSConfigWizard.AirFrequency
        End Get
    End Property

    Friend ReadOnly Property CBWValue() As Int32
        Get
            Return m_ctlBRSConfigWizard.CBWValue
        End Get
    End Property

    Friend ReadOnly Property CBWDisplayValue() As String
        Get
            Return m_ctlBRSConfigWizard.CBWDisplayValue
        End Get
    End Property

    ''' <summary>
    ''' Exposed so the owner can count the resync time; this class only resets the value.
    ''' </summary>
    Friend Property InstallCounter() As Int32
        Get
            Return m_installCounter
        End Get
        Set(ByVal value As Int32)
            m_installCounter = value
        End Set
    End Property

    Friend Property ConfigCounter() As Int32
        Get
            Return m_configCounter
        End Get
        Set(ByVal value As Int32)
            m_configCounter = value
        End Set
    End Property

    ''' <summary>
    ''' Only FinishResync clears this inside this class.
    ''' </summary>
    Friend Property ResyncOn() As Boolean
        Get
            Return m_resyncOn
        End Get
        Set(ByVal val As Boolean)
            m_resyncOn = val
        End Set
    End Property

End Class
