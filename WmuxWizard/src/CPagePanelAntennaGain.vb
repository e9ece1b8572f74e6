' The older product line's antenna page (CWizardMgr's eWPAntennaGain page): one BraveRo
' ctlAntennaGain per site, each loaded from its site reflector. CWizardMgr reads the chosen gain and
' feeder loss per site (eLocal / eRemote), writes them to the site and then calls UpdateInitial.
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo

Public Class CPagePanelAntennaGain
    Inherits BraveRo.CPagePanel

    Private m_isSupported As Boolean = False
    Private ReadOnly m_local As ctlAntennaGain
    Private ReadOnly m_remote As ctlAntennaGain

    Public Sub New(ByRef hook As Object)
        MyBase.New()
        m_pSubWizardMgr = hook

        m_local = New ctlAntennaGain()
        m_remote = New ctlAntennaGain()
        m_local.Name = "ctlAntennaGainLocal"
        m_remote.Name = "ctlAntennaGainRemote"
        m_local.Location = New Point(8, 8)
        m_remote.Location = New Point(m_local.Right + 34, 8)
        pnlBase.Controls.Add(m_local)
        pnlBase.Controls.Add(m_remote)
        m_disposed = False
    End Sub

    Public Property AntennaGainSupported() As Boolean
        Get
            Return m_isSupported
        End Get
        Set(ByVal value As Boolean)
            m_isSupported = value
        End Set
    End Property

    Friend Sub SetSiteNames(ByVal p_localName As String, ByVal p_remoteName As String)
        m_local.SiteName = p_localName
        m_remote.SiteName = p_remoteName
    End Sub

    ''' <summary>
    ''' Loads both sites' antenna values from their reflectors; in read-only mode the fields are
    ''' locked. Which sites already accepted their antenna gain comes from the reflectors too.
    ''' </summary>
    Public Overrides Function InitPageData() As Boolean
        Try
            Dim isOk As Boolean = m_local.InitData(GlobalConsts.eCommunityType.LOCAL_SPA, Link.LocalProductId.AntennaGainSupported, Link.LocalProductId.AntennaGainExternal)
            isOk = m_remote.InitData(GlobalConsts.eCommunityType.eRemote, Link.RemoteProductId.AntennaGainSupported, Link.RemoteProductId.AntennaGainExternal) AndAlso isOk
            m_local.IsAntennaGainAccepted = Link.LocalSiteReflector.IsAntennaGainAccepted
            m_remote.IsAntennaGainAccepted = Link.RemoteSiteReflector.IsAntennaGainAccepted
            If Not (m_pSubWizardMgr Is Nothing) Then
                m_local.ReadOnlyMode = m_pSubWizardMgr.ReadOnlyMode
                m_remote.ReadOnlyMode = m_pSubWizardMgr.ReadOnlyMode
            End If
            Return isOk
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The numeric fields keep their values inside the limits InitData set, so the page is valid
    ''' once both sites have their controls.
    ''' </summary>
    Public Overrides Function ValidatePageData() As Boolean
        Return Not (m_local Is Nothing OrElse m_remote Is Nothing)
    End Function

    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            Return m_local.IsDirty OrElse m_remote.IsDirty
        End Get
    End Property

    Private Function SiteControl(ByVal p_community As GlobalConsts.eCommunityType) As ctlAntennaGain
        If p_community = GlobalConsts.eCommunityType.eLocal Then
            Return m_local
        End If
        Return m_remote
    End Function

    Friend Function IsDirtyAntennaGain(ByVal p_community As GlobalConsts.eCommunityType) As Boolean
        Return SiteControl(p_community).IsDirtyAntennaGain
    End Function

    Friend Function IsDirtyFeederLoss(ByVal p_community As GlobalConsts.eCommunityType) As Boolean
        Return SiteControl(p_community).IsDirtyFeederLoss
    End Function

    Friend Function AntennaGainValue(ByVal p_community As GlobalConsts.eCommunityType) As Decimal
        Return SiteControl(p_community).AntennaGainValue
    End Function

    Friend Function FeederLossValue(ByVal p_community As GlobalConsts.eCommunityType) As Decimal
        Return SiteControl(p_community).FeederLossValue
    End Function

    Friend Property IsAntennaGainAccepted(ByVal p_community As GlobalConsts.eCommunityType) As Boolean
        Get
            Return SiteControl(p_community).IsAntennaGainAccepted
        End Get
        Set(ByVal value As Boolean)
            SiteControl(p_community).IsAntennaGainAccepted = value
        End Set
    End Property

    ''' <summary>The site's present values become the ones IsDirty compares with.</summary>
    Friend Sub UpdateInitial(ByVal p_community As GlobalConsts.eCommunityType)
        SiteControl(p_community).updateInitial()
    End Sub
End Class
