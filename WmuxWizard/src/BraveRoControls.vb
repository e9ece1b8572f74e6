' A BraveRo designer control that no part declares, written from its callers (026
' CPagePanelAntennaGain2000; 011 names it too): ListViewFixedHeaders. It keeps the namespace the
' designers give it. ctlTxRatioConfig is 025's (BraveRo/src/ctlTxRatioConfig.cs).
Imports WmuxCommonCS
Imports WmuxDALCommon

Namespace Global.BraveRo

    ''' <summary>
    ''' A details list view whose column widths can be locked (LockColumnSize) and which paints
    ''' double buffered once killFlicking has been called.
    ''' </summary>
    Public Class ListViewFixedHeaders
        Inherits ListView

        Private m_lockColumnSize As Boolean

        Public Property LockColumnSize() As Boolean
            Get
                Return m_lockColumnSize
            End Get
            Set(ByVal value As Boolean)
                m_lockColumnSize = value
            End Set
        End Property

        Public Sub killFlicking()
            Me.DoubleBuffered = True
        End Sub

        Protected Overrides Sub OnColumnWidthChanging(ByVal e As ColumnWidthChangingEventArgs)
            If m_lockColumnSize Then
                e.Cancel = True
                e.NewWidth = Me.Columns(e.ColumnIndex).Width
            End If
            MyBase.OnColumnWidthChanging(e)
        End Sub
    End Class

End Namespace
