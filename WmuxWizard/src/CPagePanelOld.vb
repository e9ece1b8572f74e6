' A base wizard page that fixes its own size, docks its inner panel, and keeps a dirty flag that
' InitPageData clears and IsDirty reports; derived pages override the initialise, validate and
' handler hooks.
Imports System.Resources
Imports WizardControl
Imports XPExplorerBar
Imports System.Windows.Forms


Partial Public Class CPagePanelOld

    ''' <summary>
    ''' InitPageData sets this back to False; nothing else here sets it to True.
    ''' </summary>
    Protected m_isDirty As Boolean = False
    Protected m_disposed As Boolean = False
    Protected m_pSubWizardMgr As CSubWizardMgr   ' the page's wizard manager, as SubWizardMgr returns it
    Const PAGE_WIDTH As Integer = 456
    Const PAGE_HEIGTH As Integer = 230
    Const PAGE_DOCK_PADING As Integer = 8

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Set after InitializeComponent, so this 456 by 230 size replaces whatever size the
        ' designer gave.
        Me.Size = New Size(PAGE_WIDTH, PAGE_HEIGTH)

        Me.pnlBase.Dock = DockStyle.Fill
        ' Controls docked inside pnlBase sit 8 pixels in from each of its edges.
        Me.pnlBase.DockPadding.All = PAGE_DOCK_PADING

    End Sub

    Friend Overridable Function InitPageData() As Boolean
        Try
            m_isDirty = False
        Catch ex As Exception

        End Try
    End Function

    Friend Overridable Function ValidatePageData() As Boolean
        Try
        Catch ex As Exception

        End Try
    End Function

    Protected Overridable Sub AddHandlers()
        Try
        Catch ex As Exception

        End Try
    End Sub


    Protected Overridable Sub RemoveHandlers()
        Try
        Catch ex As Exception

        End Try
    End Sub

    Friend Overridable ReadOnly Property IsDirty() As Boolean
        Get
            Return m_isDirty
        End Get
    End Property


    Friend ReadOnly Property SubWizardMgr() As CSubWizardMgr
        Get
            Return m_pSubWizardMgr
        End Get

    End Property

End Class
