Imports WmuxBusinessLogic
Imports WmuxCommonCS
''' <summary>
''' Ethernet monitoring control. The flag on the clear methods tells whether ARA is supported.
''' </summary>
Public Interface IEthServiceControlOld

#Region " Methods "
    ''' <summary>
    ''' Clears the Eth Counters
    ''' </summary>
    ''' <param name="p_isARASupported"></param>
    ''' <remarks></remarks>
    Sub Clear(ByVal p_isARASupported As Boolean)

    ''' <summary>
    ''' Clears the Eth remote monitor
    ''' </summary>
    ''' <param name="p_isARASupported"></param>
    ''' <remarks></remarks>
    Sub ClearRemoteMonitor(ByVal p_isARASupported As Boolean)

    ''' <summary>
    ''' Adjusts the components on the Eth Control
    ''' </summary>
    ''' <remarks></remarks>
    Sub Adjust()

    ''' <summary>
    ''' Updates Eth data during ARA
    ''' </summary>
    ''' <param name="p_communityType">Community Type to be updated</param>
    ''' <remarks></remarks>
    Sub ARAEthTroughputUpdate(ByVal p_communityType As GlobalConsts.eCommunityType)

    ''' <summary>
    ''' Updates the Eth control
    ''' </summary>
    ''' <param name="p_isLocal">specifies whether to update local or remote metrics</param>
    ''' <remarks></remarks>
    Sub UpdateControl(ByVal p_isLocal As Boolean)

    Property MonitorEnabled() As Boolean
    Property VisibleEth() As Boolean
    Property Name() As String

    ''' <summary>
    ''' The underlying control, for adding to a parent. Dock can be set but never read.
    ''' </summary>
    ReadOnly Property Control() As Control
    WriteOnly Property Dock() As DockStyle
    Sub Dispose()
    Property Visible() As Boolean

#End Region

End Interface

''' <summary>
''' TDM monitoring control. Its layout properties let a caller place it without holding the concrete
''' control.
''' </summary>
Public Interface ITDMServiceControlOld
#Region " Methods "
    Function setTdmCurrentDrops(ByVal p_clearCounters As Boolean, ByVal p_isLocal As Boolean) As Boolean
    Function setLineStatuses(ByVal p_isLocal As Boolean) As Boolean
    Sub araTdmQualityUpdate(ByVal p_clearCounters As Boolean, ByVal p_communityType As GlobalConsts.eCommunityType)
    Sub adjust()
    Sub clear(ByVal p_isARASupported As Boolean)
    Sub updateContextMenu()
    ''' <summary>
    ''' Remote counterpart of clear, and it takes the same ARA flag.
    ''' </summary>
    Sub ClearRemote(ByVal p_isARASupported As Boolean)
    Sub UpdatePorts()

#End Region

#Region " Properties "
    Property Anchor() As System.Windows.Forms.AnchorStyles
    Property Location() As System.Drawing.Point
    Property Name() As String
    Property Size() As System.Drawing.Size
    Property TabIndex() As Integer
    Property Visible() As Boolean
    ReadOnly Property Control() As Control
    Property MonitorEnabled() As Boolean
    Property VisibleTDMViewAra() As Boolean
    Property Height() As Integer
    Property Top() As Integer
    Sub Dispose()
    Property CountersCurrentMode() As Boolean
#End Region

End Interface
