' Exposes a UI manager and an MDI main form through the provider interface, building a new
' instance on every property read.
Imports WmuxDALIntefaces

Public Class Ptp2KStandAloneProvider
    Implements IPtp2KStandAloneProvider

    Public ReadOnly Property UIManager() As IUIManager Implements IPtp2KStandAloneProvider.UIManager
        Get
            Return New CUIManager
        End Get
    End Property

    Public ReadOnly Property MainForm() As IfrmMDI Implements IPtp2KStandAloneProvider.MainForm
        Get
            Return New frmMDI
        End Get
    End Property
End Class
