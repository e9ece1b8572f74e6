''' <summary>
''' A wizard page that shows the active link's service settings (services, adaptive rate and link
''' distance) and lets the user choose which of the two sites gets the high capacity, using a
''' two-row radio list. The constructor builds and sizes the list once. InitPageData then fills
''' every label and the list from the link's site reflectors. It detaches the selection handler
''' while it sets the initial radio row and reattaches it afterwards. The m_initialized flag stops
''' that handler from touching the wizard buttons until loading has finished, and the owning wizard
''' reads the Desired and dirty properties to learn what the user chose.
''' </summary>
Public Class CPagePanelServicesACC
    Inherits BraveRo.CPagePanel

    Private m_isSupported As Boolean = False
    Private m_initialized As Boolean = False

    ''' <summary>
    ''' Extra row count added to the item count when sizing the list height; for example two rows of
    ''' 15 pixels give 15 * (2 + 1.7) = 55.5, which CInt turns into 56.
    ''' </summary>
    Private Const LIST_ITEMS_HEIGHT_OFFSET As Single = 1.7
    Private Const FONT_NAME As String = "Tahoma"
    Private Const FONT_ITEM_NORMAL_SIZE As Single = 8
    Private Const FONT_ITEM_SMALL_SIZE As Single = 7
    ''' <summary>
    ''' Row indexes in lstCapacity: row 0 shows the local site as High, and row 1 shows the remote
    ''' site as High.
    ''' </summary>
    Private Const LOCAL_IS_HIGH_INDEX As Integer = 0
    Private Const REMOTE_IS_HIGH_INDEX As Integer = 1

    '----------------------------------------------------- Constructors
    Public Sub New(ByRef hook As Object)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        BraveRo.UIMethods.ApplyCultureToForm(Me)
        m_pSubWizardMgr = CType(hook, CSubWizardMgr)
        m_Disposed = False

        ' Must run after InitializeComponent, because lstCapacity is created there and the sizing
        ' reads its rows.
        InitCapacityList()
    End Sub

    '----------------------------------------------------- Pubic Methods
    Public Overrides Function InitPageData() As Boolean
        Dim servicesType As String

        Try
            MyBase.InitPageData()

            m_initialized = False
            Dim isSuccess As Boolean = False

            Dim serviceInformation As WmuxBusinessLogic.CARAServiceWrapper

            'set service configuration
            If Not (WmuxBusinessLogic.Link.MasterSiteReflector.ActiveService Is Nothing) Then
                serviceInformation = WmuxBusinessLogic.Link.MasterSiteReflector.ActiveService
            Else
                ' Without an active service, the message title names the current operation, and
                ' the page fails before the list or the handlers are touched.
                If (m_pSubWizardMgr.Operation = WmuxCommonCS.GlobalConsts.eOperation.CONFIGURATION) Then
                    servicesType = WmuxCommonCS.GlobalResource.ctlBRSConfigTxt_grpBRSSettings
                Else
                    servicesType = WmuxCommonCS.GlobalResource.CPagePanelServicesMsg_Installation
                End If
                MessageBox.Show(WmuxCommonCS.GlobalResource.CPagePanelServicesMsg_FailedLoadSevicePage, WmuxCommonCS.GlobalResource.frmMDIMsg_Link & " " & servicesType, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' The handler is detached so that setting texts and CurrentState below does not raise
            ' the selection logic; it is reattached only after m_initialized is set.
            RemoveHandlers()

            'set link name
            Me.lstCapacity.Columns(1).Text = WmuxBusinessLogic.Link.LocalSiteReflector.Name
            ' Column 1 belongs to the local site and column 2 to the remote site; the High/Low
            ' texts in the rows below follow that column order.
            Me.lstCapacity.Columns(2).Text = WmuxBusinessLogic.Link.RemoteSiteReflector.Name

            'set items for both radio button options
            Me.lstCapacity.Items(LOCAL_IS_HIGH_INDEX).SubItems(1).Text = WmuxCommonCS.GlobalResource.CPagePanelServicesACCTxt_High
            Me.lstCapacity.Items(LOCAL_IS_HIGH_INDEX).SubItems(2).Text = WmuxCommonCS.GlobalResource.CPagePanelServicesACCTxt_Low
            Me.lstCapacity.Items(REMOTE_IS_HIGH_INDEX).SubItems(1).Text = WmuxCommonCS.GlobalResource.CPagePanelServicesACCTxt_Low
            Me.lstCapacity.Items(REMOTE_IS_HIGH_INDEX).SubItems(2).Text = WmuxCommonCS.GlobalResource.CPagePanelServicesACCTxt_High

            'set ACC values
            If Not (WmuxBusinessLogic.Link.MasterSiteReflector.ARAAvailableServicesValues Is Nothing) AndAlso _
            WmuxBusinessLogic.Link.MasterSiteReflector.ARAAvailableServicesValues.Count > 0 Then
                'set services
                Me.lblServicesValue.Text = WmuxCommonCS.GlobalMethods.getServicesDisplayValue(serviceInformation.ServicesNumber, serviceInformation.ServicesType)
            End If
            ' The rate label always shows the adaptive-rate constant; DesiredRate returns this
            ' text, and IsRatesDirty compares the device's current rate against the same constant.
            Me.lblRateValue.Text = WmuxCommonCS.GlobalConsts.ARA_ADAPTIVE_RATE_STR

            'set distance info
            loadLinkDistance()

            ' The page result comes from InitCapacityDirection, so under equalization the page
            ' reports False even though every field was loaded.
            isSuccess = InitCapacityDirection()

            ' In read-only mode the values are still loaded and shown, but the user cannot change
            ' the selected row.
            If Me.m_pSubWizardMgr.ReadOnlyMode Then Me.lstCapacity.Enabled = False

            m_initialized = True
            AddHandlers()

            Return isSuccess

        Catch ex As Exception
            ' If an exception is raised after RemoveHandlers, the handler stays detached and
            ' m_initialized stays False until InitPageData is called again.
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    Public Overrides Function ValidatePageData() As Boolean
        Try
            Dim bIsValid As Boolean = True

            ' This is the only check, and it fails only when the services label holds the none
            ' marker; if no available service values exist, the label keeps whatever text it
            ' already had.
            If lblServicesValue.Text = WmuxCommonCS.GlobalConsts.WmuxNone Then
                bIsValid = False
            End If

            Return bIsValid

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    '----------------------------------------------------- Protected Methods
    Protected Overrides Sub AddHandlers()
        MyBase.AddHandlers()
        AddHandler lstCapacity.ChangeSelected, AddressOf CascadedList_SelectedChanged
    End Sub

    Protected Overrides Sub RemoveHandlers()
        MyBase.RemoveHandlers()
        RemoveHandler lstCapacity.ChangeSelected, AddressOf CascadedList_SelectedChanged
    End Sub

    '----------------------------------------------------- Private Methods

    'load link distance to text box
    Private Sub loadLinkDistance()
        Try
            'set distance info
            Dim strDistanceValue As String
            Dim iDistance As Integer = 0
            Dim iDistanceInKM As Decimal = 0
            Dim iDistanceInMiles As Decimal = 0

            ' When MasterSiteReflector is Nothing, the distance stays 0 and the label reads 0 km /
            ' 0 miles.
            If Not (WmuxBusinessLogic.Link.MasterSiteReflector Is Nothing) Then
                iDistance = WmuxBusinessLogic.Link.MasterSiteReflector.LinkDistance
                'change distance from meter to Km
                iDistanceInKM = Decimal.Round(CDec(iDistance / 1000), 1)
            End If

            ' 0.625 converts km to miles; for example, LinkDistance 12345 m gives 12.345, rounded
            ' to 12.3 km, and 12.3 * 0.625 = 7.6875, rounded to 7.7 miles.
            iDistanceInMiles = Decimal.Round(CDec(iDistanceInKM * 0.625), 1)
            strDistanceValue = iDistanceInKM & WmuxCommonCS.GlobalConsts.LINK_DISTANCE_UNITS_KM & " / " & iDistanceInMiles & _
            WmuxCommonCS.GlobalConsts.LINK_DISTANCE_UNITS_MILES

            lblDistanceValue.Text = strDistanceValue

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A positive RateValue is returned as text and -1 selects AlternativeRateValue. Zero, any
    ''' other negative value or a missing CurrentRate all give an empty string.
    ''' </summary>
    Private Function getCurrentRateValue() As String
        Try
            Dim strRate As String = ""

            If (m_pSubWizardMgr.MasterODUReflector.CurrentRate IsNot Nothing) Then

                If m_pSubWizardMgr.MasterODUReflector.CurrentRate.RateValue > 0 Then

                    strRate = m_pSubWizardMgr.MasterODUReflector.CurrentRate.RateValue.ToString

                ElseIf m_pSubWizardMgr.MasterODUReflector.CurrentRate.RateValue = -1 Then

                    strRate = m_pSubWizardMgr.MasterODUReflector.CurrentRate.AlternativeRateValue
                End If
            End If

            Return strRate

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Maps the stored direction to a radio row. An SMU master counts as remote aggregation,
    ''' CORRECT keeps that flag and any other direction inverts it, and True selects the local-high
    ''' row. For example, SMU with CORRECT selects row 0, while non-SMU with CORRECT selects row 1.
    ''' An exception is logged and the function falls through, returning False.
    ''' </summary>
    Private Function InitCapacityDirection() As Boolean
        Try
            Dim isHighIndex As Boolean = False
            Dim isRemoteAggregation As Boolean = False

            'If Capacity Equalization is relevant to current link, then not related to initial 
            'Capacity matching test
            If WmuxBusinessLogic.Link.MasterSiteReflector.CapacityDirection = WmuxCommonCS.BLConsts.eCapacityDirection.EQUALIZATION Then

                ' With equalization the list is left with no row selected and the page reports
                ' False.
                SubWizardMgr.UpdateWizardButtons(Me, True, False, True)
                Me.lstCapacity.ClearSelection()
                Return False
            End If

            If WmuxBusinessLogic.Link.MasterSiteReflector.MasterCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.SMU Then

                isRemoteAggregation = True
            End If


            If (WmuxBusinessLogic.Link.MasterSiteReflector.CapacityDirection = WmuxCommonCS.BLConsts.eCapacityDirection.CORRECT) Then

                isHighIndex = isRemoteAggregation

            Else

                isHighIndex = Not isRemoteAggregation
            End If

            If (isHighIndex) Then

                Me.lstCapacity.CurrentState = LOCAL_IS_HIGH_INDEX
            Else
                Me.lstCapacity.CurrentState = REMOTE_IS_HIGH_INDEX
            End If

            Return True

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Sub InitCapacityList()
        Try
            'Must be called before CListViewRadio.AddRadioButtons()
            Me.lstCapacity.HighlightChecked = True

            Me.lstCapacity.AddRadioButtons()

            'Lock Column attributes for resize events
            Me.lstCapacity.LockColumnSize = True

            Me.lstCapacity.ClearRowsForDisabling()

            ' Sizing needs the radio rows to exist, because the height is taken from the first
            ' item's bounds; with no items the height is left unchanged.
            HandleListViewSize(Me.lstCapacity)

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub HandleListViewSize(ByVal p_listview As System.Windows.Forms.ListView)
        Try
            ' When the screen font is small the list uses 8 pt, and otherwise it uses 7 pt.
            If WmuxCommonCS.GlobalMethods.IsScreenFontSmall Then
                p_listview.Font = New System.Drawing.Font(FONT_NAME, FONT_ITEM_NORMAL_SIZE)
            Else
                p_listview.Font = New System.Drawing.Font(FONT_NAME, FONT_ITEM_SMALL_SIZE)
            End If

            If p_listview.Items.Count > 0 Then
                p_listview.Height = CInt(p_listview.Items(0).Bounds.Height * (p_listview.Items.Count + LIST_ITEMS_HEIGHT_OFFSET))
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    '----------------------------------------------------- Handles
    Private Sub CascadedList_SelectedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Ignores selection events raised before InitPageData has finished loading.
        If Not m_initialized Then Exit Sub

        SubWizardMgr.UpdateWizardButtons(Me, True, True, True)
    End Sub

    '----------------------------------------------------- Public Properties
    Friend Property Supported() As Boolean
        Get
            Return m_isSupported
        End Get
        Set(ByVal Value As Boolean)
            m_isSupported = Value
        End Set
    End Property

    Friend ReadOnly Property IsRatesDirty() As Boolean
        Get
            ' An empty rate, from a missing or unusable current rate, also differs from the
            ' adaptive string, so it counts as dirty.
            Dim rate As String = getCurrentRateValue()

            If Not rate.Equals(WmuxCommonCS.GlobalConsts.ARA_ADAPTIVE_RATE_STR) Then
                Return True
            End If

            Return False

        End Get
    End Property

    Friend ReadOnly Property IsCapacityDirectionDirty() As Boolean
        Get
            Return Me.lstCapacity.IsDirty
        End Get
    End Property

    Friend ReadOnly Property DesiredCapacityDirectionLocal() As WmuxCommonCS.BLConsts.eCapacityDirection
        Get
            ' The two direction properties are always opposites: the local-high row gives local
            ' CORRECT and remote REVERSE, and any other state gives the reverse, including no
            ' selection.
            If (Me.lstCapacity.CurrentState = LOCAL_IS_HIGH_INDEX) Then
                Return WmuxCommonCS.BLConsts.eCapacityDirection.CORRECT
            Else
                Return WmuxCommonCS.BLConsts.eCapacityDirection.REVERSE
            End If
        End Get
    End Property

    Friend ReadOnly Property DesiredCapacityDirectionRemote() As WmuxCommonCS.BLConsts.eCapacityDirection
        Get
            If (Me.lstCapacity.CurrentState = REMOTE_IS_HIGH_INDEX) Then
                Return WmuxCommonCS.BLConsts.eCapacityDirection.CORRECT
            Else
                Return WmuxCommonCS.BLConsts.eCapacityDirection.REVERSE
            End If
        End Get
    End Property

    Friend ReadOnly Property DesiredRate() As String
        Get
            Return Me.lblRateValue.Text
        End Get
    End Property

End Class
