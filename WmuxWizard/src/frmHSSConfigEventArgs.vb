' Carries an HSS configuration change to event handlers. It holds a dirty flag and the desired HSS
' operating states for the local and remote sites, all set once in the constructor and exposed
' read-only.
Option Strict On

Imports WmuxCommonCS

Public Class frmHSSConfigEventArgs
    Inherits EventArgs

#Region "Members"
	Private m_isDirty As Boolean
	Private m_desiredOperStateLocal As GlobalConsts.eHSSOperatingStates
	Private m_desiredOperStateRemote As GlobalConsts.eHSSOperatingStates
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(ByVal p_isDirty As Boolean, ByVal p_desiredOperStateLocal As GlobalConsts.eHSSOperatingStates, ByVal p_desiredOperStateRemote As GlobalConsts.eHSSOperatingStates)
		' Values are stored exactly as given; the constructor does no checking or mapping.
		m_isDirty = p_isDirty
		m_desiredOperStateLocal = p_desiredOperStateLocal
		m_desiredOperStateRemote = p_desiredOperStateRemote
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Reports the flag passed to the constructor; nothing in the class changes it afterwards.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return m_isDirty
        End Get
	End Property
	
	Public ReadOnly Property DesiredOperStateLocal() As GlobalConsts.eHSSOperatingStates
		Get
			Return m_desiredOperStateLocal
		End Get
	End Property

	Public ReadOnly Property DesiredOperStateRemote() As GlobalConsts.eHSSOperatingStates
		Get
			Return m_desiredOperStateRemote
		End Get
	End Property
#End Region
End Class
