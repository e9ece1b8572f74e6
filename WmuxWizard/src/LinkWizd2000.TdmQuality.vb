' Manages the link wizard's TDM quality display and decides which ARA and HSS features the wizard
' shows. BarConditions uses the current page, ARA support on both ends and the link mode to set
' the radio view type and whether the TDM view is shown and monitoring. Each site's monitor raises
' TDMQualityUpdated, which compares the new quality with the displayed cell and a cached string
' per site, and pushes only changed values into the TDM view. The HSS helpers read each site's
' reflected HSS state, and IsHSSServicesMismatch checks it against the chosen bandwidth and ARA
' services selection. Handlers are attached through addARAHandlers and must be detached through
' removeARAHandlers on the same monitor instances.
Option Strict Off
Option Explicit On 

Imports System.Windows.Forms
Imports WmuxCommonCS
Imports WmuxCommonCS.ErrorLogger
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link

Partial Public Class LinkWizd2000

   Inherits System.Windows.Forms.Form

   'Ver 9.4.3

   'Last TDM quality values of the local and remote sites
   Private m_localTDMQuality As String
   Private m_remoteTDMQuality As String

   ''' <summary>
   ''' Sets the RadioView type and the visibility and monitoring of TDMViewAMA for the current page
   ''' and link mode; bEvaluated lets the caller treat TDM as evaluated before LocalMonitor reports
   ''' it, and bForced keeps the TDM view hidden even on the services page.
   ''' </summary>
   Friend Sub BarConditions(Optional ByVal bEvaluated As Boolean = False, Optional ByVal bForced As Boolean = False)
      Dim CurrentPageName As String = ""

      Try
         'Get from the wizard Control what page its on for decisions to be made later based
         'on where it is in the wizard.
         Try
            If Not WizardControl.CurrentPage Is Nothing Then
               CurrentPageName = WizardControl.CurrentPage.Name
            End If
         Catch ex As Exception
            CurrentPageName = ""
         End Try

         ' ARA needs support on both ends, so one missing product ID is enough to take the non-ARA
         ' branch below.
         If ARASupported Then    '(version 9.4.2)
            'See if there is a configuration to go forward or backward ability for this ARA Wizard.

            If ConfigurationAvailable Then
               ' case: Link is in Steady-State
               RadioView.Type = RadioViewCtrl.eType.Minimal
               TDMViewAMA.Visible = False
               TDMViewAMA.MonitorEnabled = False
               Select Case CurrentPageName
                  Case "wpARAServices"
                     'will show control label for TDM Q
                     If bEvaluated OrElse LocalMonitor.IsTDMEvaluated Then
                        ' Inside this case the page test always holds, so bForced alone decides:
                        ' bEvaluated True with bForced True hides the view.
                        If CurrentPageName = "wpARAServices" AndAlso bForced = False Then
                           TDMViewAMA.Visible = True
                           TDMViewAMA.MonitorEnabled = True
                        Else
                           TDMViewAMA.Visible = False
                           TDMViewAMA.MonitorEnabled = False
                        End If
                     Else
                        TDMViewAMA.Visible = False
                        TDMViewAMA.MonitorEnabled = False
                     End If

                     'TDM updates are now picked up on Events
                  Case Else
                     TDMViewAMA.Visible = False
                     TDMViewAMA.MonitorEnabled = False
               End Select
            ElseIf InstallationAvailable Then
               Select Case CurrentPageName
                  ' The empty name covers both no current page and a page name that could not be
                  ' read.
                  Case "wpSystem", "wpDFSChannels", "wpAntennaGain", ""
                     'Setup pages and no page or unknown page cases,
                     RadioView.Type = RadioViewCtrl.eType.Normal
                     TDMViewAMA.Visible = False
                     TDMViewAMA.MonitorEnabled = False
                  Case "wpARAServices"
                     ' User Desires to Configure the link.
                     RadioView.Type = RadioViewCtrl.eType.Minimal

                     If bEvaluated OrElse LocalMonitor.IsTDMEvaluated Then
                        If CurrentPageName = "wpARAServices" AndAlso bForced = False Then
                           TDMViewAMA.Visible = True
                           TDMViewAMA.MonitorEnabled = True
                        Else
                           TDMViewAMA.Visible = False
                           TDMViewAMA.MonitorEnabled = False
                        End If
                     Else
                        TDMViewAMA.Visible = False
                        TDMViewAMA.MonitorEnabled = False
                     End If

                  Case Else
                     RadioView.Type = RadioViewCtrl.eType.Minimal
                     TDMViewAMA.Visible = False
                     TDMViewAMA.MonitorEnabled = False
               End Select
            Else
               'NotSupporting ARA wizard,this link in not Proper state as Wizard required
            End If
         Else
            ' case: Not Support AMA Services in the Wizard
            RadioView.Type = RadioViewCtrl.eType.Normal
            RadioView.Visible = True
            TDMViewAMA.Visible = False
         End If
         ' Re-runs the expander handler so the panel layout follows the visibility changes made
         ' above.
         XPander1_XPanderExpanded(Nothing)
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Sub

#Region "ARA Code"

   ''' <summary>
   ''' True only when both product IDs are present and both support ARA; And evaluates both sides,
   ''' and an exception is logged and falls through to the default False.
   ''' </summary>
   Friend ReadOnly Property ARASupported As Boolean
      Get
         Try
            If LocalProductId Is Nothing OrElse RemoteProductId Is Nothing Then
               'Cannot get Product ID From Monitor
               Return False
            Else
               Return LocalProductId.ARASupported And RemoteProductId.ARASupported
            End If
         Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
         End Try
      End Get
   End Property
   ''***********************************************************************************************
   '' Name: TDMQualityUpdated
   '' Inputs: Community type of the site
   '' Returns: N/A
   '' Description: This is Used To Notify the Wizard To Update The TDM Quality
   '' 				   List Box Values in the Control
   ''***********************************************************************************************
   Friend Sub TDMQualityUpdated(ByVal p_communityType As eCommunityType)
      ' Event handler for both monitors; the community type picks the site, the monitor and the
      ' list view column, and only that one site is compared per call.
      Try

         Dim bValueHasChanged As Boolean = False
         Dim TDMQualityText As String = String.Empty

         ' Row 0 of the TDM view must exist, because both sites' current text is read from its
         ' subitems.
         If TDMViewAMA.Items.Count > 0 Then

            Select Case p_communityType
               Case eCommunityType.eLocalSiteCommunityType
                  If Not LocalMonitor Is Nothing Then
                     If LocalMonitor.IsTDMEvaluated Then
                        ' m_localTDMQuality is passed ByRef, so CompareTDMValues keeps it in step with the last
                        ' local quality. Column 1 of row 0 holds the local site and column 2 the
                        ' remote site.
                        bValueHasChanged = CompareTDMValues(m_localTDMQuality, TDMViewAMA.Items.Item(0).SubItems(1).Text, LocalMonitor.TDMQualityDisplayEval)
                        TDMQualityText = LocalMonitor.TDMQualityDisplayEval
                     End If
                  End If
               Case eCommunityType.eRemoteSiteCommunityType
                  If Not RemoteMonitor Is Nothing Then
                     If RemoteMonitor.IsTDMEvaluated Then
                        ' Same check as the local branch, using the cached remote value and column
                        ' 2 of row 0.
                        bValueHasChanged = CompareTDMValues(m_remoteTDMQuality, TDMViewAMA.Items.Item(0).SubItems(2).Text, RemoteMonitor.TDMQualityDisplayEval)
                        TDMQualityText = RemoteMonitor.TDMQualityDisplayEval
                     End If
                  End If
            End Select
            ' When the monitor is missing or not evaluated the flag stays False, so nothing is
            ' pushed; the community type tells the control which column to update.
            If bValueHasChanged Then
               TDMViewAMA.TDMUpdatedData(p_communityType, TDMQualityText)
            End If
         End If
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Sub

   ''***********************************************************************************************
   '' Name: CompareTDMValues
   '' Inputs: 3 Strings
   '' Returns: Boolean: True if values are different 
   '' Description: this function will compare it's inputs. The current value will be compared to the
   '' 			    displayed value. 
   ''***********************************************************************************************
   Private Function CompareTDMValues(ByRef CurrentValue As String, ByVal CurrentDisplayedString As String, ByVal TDMQuality As String) As Boolean
      Try
         Dim bHasChanged As Boolean = False

         ' The cache is cleared as well, so a later non-empty quality compares as changed even
         ' when the cell still shows the same text.
         If String.IsNullOrEmpty(TDMQuality) Then
            'TDMQuality value is null or empty. This is done for GEMStone systems
            CurrentValue = TDMQuality
            Return bHasChanged
         End If

         'Test below added to handle initial value of Quality  "-" at the start for the system which are in Steady State
         If CurrentDisplayedString <> String.Empty Then
            If TDMQuality <> CurrentDisplayedString Then
               bHasChanged = True
            End If
         Else  'Nothing displayed yet
            ' Empty qualities returned earlier, so this always holds here: an empty cell with any
            ' quality counts as a change.
            If TDMQuality <> String.Empty Then
               bHasChanged = True
            End If
         End If

         ' Catches a stale cache even when the cell already matches, for example after the cache
         ' was cleared by an empty quality.
         If CurrentValue <> TDMQuality Then
            bHasChanged = True
         End If
         If bHasChanged = True Then
            CurrentValue = TDMQuality
         End If

         Return bHasChanged

      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Function

   ''' <summary>
   ''' Both monitors feed the same handler, which tells the sites apart by its community type
   ''' argument; each call adds another subscription, so calls must be paired with
   ''' removeARAHandlers.
   ''' </summary>
   Private Sub addARAHandlers()
      Try
         If Not LocalMonitor Is Nothing Then
            AddHandler LocalMonitor.TDMQualityUpdated, AddressOf TDMQualityUpdated
         End If
         If Not RemoteMonitor Is Nothing Then
            AddHandler RemoteMonitor.TDMQualityUpdated, AddressOf TDMQualityUpdated
         End If
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' AddressOf builds a delegate equal to the one added, so RemoveHandler detaches it; this must
   ''' run while LocalMonitor and RemoteMonitor still point at the instances that were subscribed.
   ''' </summary>
   Friend Sub removeARAHandlers()
      Try
         If Not LocalMonitor Is Nothing Then
            RemoveHandler LocalMonitor.TDMQualityUpdated, AddressOf TDMQualityUpdated
         End If
         If Not RemoteMonitor Is Nothing Then
            RemoveHandler RemoteMonitor.TDMQualityUpdated, AddressOf TDMQualityUpdated
         End If
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Sub

#End Region

   '************************************************************************************************
   '* Mode Supported
   '************************************************************************************************

#Region "Mode Supported"

   ''' <summary>
   ''' True in administrative hold, or in passive hold when the remote end supports installation and
   ''' configuration; every other status falls through to the default False, as does a missing
   ''' BasicDataObj or LocalProductId.
   ''' </summary>
   Friend Function InstallationAvailable() As Boolean
      Try
         If Not BasicDataObj Is Nothing AndAlso Not LocalProductId Is Nothing Then
            If (BasicDataObj.LinkStatus = eLinkStatus.eADMIN_LINK_HOLD) OrElse _
               (BasicDataObj.LinkStatus = eLinkStatus.ePASSIVEHOLD And _
               RemoteProductId.LinkInstallAndConfigurationAvailable) Then
               Return True
            End If
         Else
            'Cannot get Link status and Performance Data properties
            Return False
         End If
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Function
   ''' <summary>
   ''' True in steady state, or in TT hold when the remote end supports installation and
   ''' configuration. Example: administrative hold is neither, so this returns False and
   ''' BarConditions moves on to InstallationAvailable.
   ''' </summary>
   Friend Function ConfigurationAvailable() As Boolean
      Try
         If Not BasicDataObj Is Nothing AndAlso Not LocalProductId Is Nothing Then
            If BasicDataObj.LinkStatus <> eLinkStatus.eSTEADYSTATE AndAlso _
               Not (BasicDataObj.LinkStatus = eLinkStatus.eTTHOLD And _
                    RemoteProductId.LinkInstallAndConfigurationAvailable) Then
               Return False
            End If
         Else
            'Cannot get Link status and Performance Data properties
            Return False
         End If

         Return True

      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Function

#End Region 'Mode Supported

   '=================================================================================================================================================
   ''' <summary>
   ''' Disable HSS (Advanced mode) if not supported on either ends
   ''' </summary>
   ''' <remarks>Created on Aug 2010
   ''' </remarks>
   '''<RevHist> 
   '''Updated 3/30/2011 Attempting fix of HSS not supported on one of the sides
   '''</RevHist>
   Friend ReadOnly Property HSSSupported() As Boolean
      Get
         Dim p_bHSSSupported As Boolean = False
         If Not LocalProductId Is Nothing AndAlso Not RemoteProductId Is Nothing Then
            If LocalProductId.HSSSupported AndAlso RemoteProductId.HSSSupported Then
               If ((Not LocalSiteReflector Is Nothing AndAlso Not CType(LocalSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState Is Nothing _
               AndAlso CType(LocalSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState.CurrentOperatingState <> eHSSOperatingStates.eNotApplicable) OrElse _
               ((Not RemoteSiteReflector Is Nothing AndAlso Not CType(RemoteSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState Is Nothing _
               AndAlso (CType(RemoteSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState.CurrentOperatingState <> eHSSOperatingStates.eNotApplicable)))) Then
                  p_bHSSSupported = True
               End If
            End If
         End If
         Return p_bHSSSupported
      End Get
   End Property

   ''' <summary>
   ''' Enables or disables the whole WizardControl, not only its page, and does so only while a
   ''' current page exists.
   ''' </summary>
   Friend Sub disableCurrentWizardPage(ByVal p_disablePage As Boolean)
      Try
         If Not Me.WizardControl Is Nothing AndAlso Not Me.WizardControl.CurrentPage Is Nothing Then
            Me.WizardControl.Enabled = Not p_disablePage
         End If
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Sub
   '************************************************************************************************
   '* Commit
   '************************************************************************************************

#Region "Commit"
   ''' <summary>
   ''' Get the Master Refelection Obj for this InstallationLink
   ''' and Save the it's Monitor Ref in a private member variable.
   ''' </summary>
   ''' <remarks>
   ''' </remarks>
   Friend Sub setMasterReflectionObjRef()
      Try
         If LocalSiteReflector IsNot Nothing AndAlso RemoteSiteReflector IsNot Nothing Then
            If LocalSiteReflector.MasterCommunityType = eCommunityType.eLocalSiteCommunityType Then
               m_pMasterEthTDM = LocalMonitor
               m_pProductID = LocalProductId
               Community = eCommunityType.eLocalSiteCommunityType
            ElseIf LocalSiteReflector.MasterCommunityType = eCommunityType.eRemoteSiteCommunityType Then
               m_pMasterEthTDM = RemoteMonitor
               m_pProductID = RemoteProductId
               Community = eCommunityType.eRemoteSiteCommunityType
            End If
         End If
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
      End Try
   End Sub

#End Region 'Commit

   '************************************************************************************************
   '* Antenna
   '************************************************************************************************

#Region "Antenna"

   ''' <summary>
   '''  This method checks user selects for HSS supported services start,
   '''  reset, and dual (on full duplex) fails with HSS not supporting the services.
   ''' </summary>
   ''' <returns>True if user selects an HSS service not supported by HSS, False otherwise</returns>
   ''' <remarks></remarks>
   ''' <RevHist>
   '''  Created on Aug 2010
   ''' </RevHist>
   Private Function IsHSSServicesMismatch() As Boolean
      Try
         Dim p_bHSSServicesMismatch As Boolean = False
         Dim localStateExtPulseType As eHSSExtPulseTypes
         Dim remoteStateExtPulseType As eHSSExtPulseTypes
         Dim localOS As eHSSOperatingStates
         Dim remoteOS As eHSSOperatingStates
         Dim userSrvcSelection As Integer

         If Me.HSSSupported Then
            ' getHSSSite returns eNone when neither site runs HSS, and in that case this early
            ' exit never applies.
            If ((getHSSSite = eCommunityType.eLocalSiteCommunityType) AndAlso (LocalProductId.HSSP2Supported)) OrElse _
               ((getHSSSite = eCommunityType.eRemoteSiteCommunityType) AndAlso (RemoteProductId.HSSP2Supported)) Then
               Return p_bHSSServicesMismatch
            End If

            ' Any other bandwidth leaves the flag False.
            Select Case CInt(getDesiredCBWValue())
               Case CBWValues.eFivePlusFiveMHz, CBWValues.eTenMHz

                  ' Check mismatch of User selected to the HSS end operating states and the
                  ' the HSS pulse type

                  ' Get the ARA services selection
                  userSrvcSelection = getARAServicesSelectedValue()

                  localOS = Me.getCurrentHSSOperatingState(eCommunityType.eLocalSiteCommunityType)
                  localStateExtPulseType = Me.getHSSExtPulseType(eCommunityType.eLocalSiteCommunityType)

                  ' Active, CII and CII fault are the states treated as HSS running on the site.
                  If (localOS = eHSSOperatingStates.eActive OrElse localOS = eHSSOperatingStates.eCII OrElse _
                      localOS = eHSSOperatingStates.eHSSCIIFault) Then
                     ' Services require the scramble pulse type. Example: selection 2 with local
                     ' eActive and pulse ePassClear gives a mismatch, and selection 0 with pulse
                     ' eScramble gives one too.
                     If userSrvcSelection > 0 AndAlso localStateExtPulseType <> eHSSExtPulseTypes.eScramble Then
                        p_bHSSServicesMismatch = True
                     End If
                     If (userSrvcSelection = 0 OrElse userSrvcSelection = -1) AndAlso _
                            localStateExtPulseType = eHSSExtPulseTypes.eScramble Then ' User services selected None
                        p_bHSSServicesMismatch = True
                     End If
                  End If

                  'Get the Remote(End) operating state
                  remoteOS = Me.getCurrentHSSOperatingState(eCommunityType.eRemoteSiteCommunityType)
                  remoteStateExtPulseType = Me.getHSSExtPulseType(eCommunityType.eRemoteSiteCommunityType)
                  ' The remote end is checked by the same rules; either end can set the flag, and
                  ' nothing clears it once set.
                  If (remoteOS = eHSSOperatingStates.eActive OrElse remoteOS = eHSSOperatingStates.eCII OrElse _
                       remoteOS = eHSSOperatingStates.eHSSCIIFault) Then
                     If userSrvcSelection > 0 AndAlso remoteStateExtPulseType <> eHSSExtPulseTypes.eScramble Then
                        p_bHSSServicesMismatch = True
                     End If
                     If (userSrvcSelection = 0 OrElse userSrvcSelection = -1) AndAlso _
                            remoteStateExtPulseType = eHSSExtPulseTypes.eScramble Then
                        p_bHSSServicesMismatch = True
                     End If
                  End If
            End Select
         Else
            'do nothing
            Return False
         End If
         Return p_bHSSServicesMismatch

      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
         Return False
      End Try
   End Function ' IsHSSServicesMismatch() As Boolean

   ''' <summary>
   ''' The reflector is cast to CDeviceReflection; a missing reflector, a missing HSS state or any
   ''' other community gives eNotApplicable, which callers treat as no HSS on that site. A failed
   ''' cast is logged and also gives eNotApplicable.
   ''' </summary>
   Private Function getCurrentHSSOperatingState(ByVal p_communityType As eCommunityType) As eHSSOperatingStates
      Try
         Dim p_enCurrentHSSOS As eHSSOperatingStates = eHSSOperatingStates.eNotApplicable
         If p_communityType = eCommunityType.eLocalSiteCommunityType Then
            If Not LocalSiteReflector Is Nothing AndAlso Not CType(LocalSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState Is Nothing Then
               p_enCurrentHSSOS = CType(LocalSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState.CurrentOperatingState
            End If
         ElseIf p_communityType = eCommunityType.eRemoteSiteCommunityType Then
            If Not RemoteSiteReflector Is Nothing AndAlso Not CType(RemoteSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState Is Nothing Then
               p_enCurrentHSSOS = CType(RemoteSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState.CurrentOperatingState
            End If
         End If
         Return p_enCurrentHSSOS
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
         Return eHSSOperatingStates.eNotApplicable
      End Try
   End Function ' getCurrentHSSOperatingState () As eHSSOperatingStates


   ''' <summary>
   ''' Falls back to ePassClear when the state cannot be read, so an unreadable site counts as not
   ''' scrambling.
   ''' </summary>
   Private Function getHSSExtPulseType(ByVal p_communityType As eCommunityType) As eHSSExtPulseTypes ' ePassClear
      Try
         Dim p_eExtHSSPulseType As eHSSExtPulseTypes = eHSSExtPulseTypes.ePassClear

         If p_communityType = eCommunityType.eLocalSiteCommunityType Then
            If Not LocalSiteReflector Is Nothing AndAlso Not CType(LocalSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState Is Nothing Then
               p_eExtHSSPulseType = CType(LocalSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState.ExternalPulseType
            End If
         ElseIf p_communityType = eCommunityType.eRemoteSiteCommunityType Then
            If Not RemoteSiteReflector Is Nothing AndAlso Not CType(RemoteSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState Is Nothing Then
               p_eExtHSSPulseType = CType(RemoteSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState.ExternalPulseType
            End If
         End If
         Return p_eExtHSSPulseType
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
         Return eHSSExtPulseTypes.ePassClear
      End Try
   End Function ' getHSSExtPulseType () As HSSExtPulseTypes


   ''' <summary>
   ''' Returns True only when the user answers No to the mismatch alert; Yes, an empty alert text or
   ''' an exception returns False.
   ''' </summary>
   Private Function promptHSSServicesMismatchMessage() As Boolean
      Try
         Dim p_hssMisMatchMsg As String = ""
         Dim p_bHSSServicesQuestion As Boolean = False
         Dim pHSSServicesMisMatchAlert As CAlertObj
         pHSSServicesMisMatchAlert = New CAlertObj(eAlertIds.HSSServicesMisMatchAlert,
                                 eNodeNames.LINK_CLASS_NAME,
                                 eSeverities.ERROR)
         p_hssMisMatchMsg = pHSSServicesMisMatchAlert.AlertStr
         ' Without alert text no dialog is shown and the result stays False.
         If Not (p_hssMisMatchMsg Is Nothing OrElse p_hssMisMatchMsg.Equals("")) Then
            If MessageBox.Show(p_hssMisMatchMsg, Me.Text, _
               MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
               ' do nothing
               p_bHSSServicesQuestion = False
            Else
               p_bHSSServicesQuestion = True
            End If
         Else
            'do nothing
         End If
         Return p_bHSSServicesQuestion
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
         Return False
      End Try
   End Function ' PromptHSSMisMatchMessage() As Boolean

   ''' <summary>
   ''' Follows the same lookup as the other HSS readers, falling back to eNotApplicable.
   ''' </summary>
   Private Function getHSSExtPulseStatus(ByVal p_communityType As eCommunityType) As eHSSExtPulsesDetectionStatus
      Try
         Dim p_hssExtPulseDetectionStatus As eHSSExtPulsesDetectionStatus = eHSSExtPulsesDetectionStatus.eNotApplicable

         If p_communityType = eCommunityType.eLocalSiteCommunityType Then
            If Not LocalSiteReflector Is Nothing AndAlso Not CType(LocalSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState Is Nothing Then
               p_hssExtPulseDetectionStatus = CType(LocalSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState.ExternalPulsesDetectionStatus
            End If
         ElseIf p_communityType = eCommunityType.eRemoteSiteCommunityType Then
            If Not RemoteSiteReflector Is Nothing AndAlso Not CType(RemoteSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState Is Nothing Then
               p_hssExtPulseDetectionStatus = CType(RemoteSiteReflector, WmuxBusinessLogic.CDeviceReflection).HSSState.ExternalPulsesDetectionStatus
            End If
         End If
         Return p_hssExtPulseDetectionStatus
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
         Return eHSSExtPulsesDetectionStatus.eNotApplicable
      End Try
   End Function ' getHSSExtPulseStatus () As eHSSExtPulsesDetectionStatus

   ''' <summary>
   ''' Added to check if mismatch services are being selected on HSS enabled link
   ''' </summary>
   ''' <returns></returns>
   ''' <remarks></remarks>
   ''' <RevHist>
   '''  Created on Nov 2011
   ''' </RevHist>
   Private Function getHSSSite() As eCommunityType
      Try
         Dim p_enCommType As eCommunityType = eCommunityType.eNone
         Dim localHSSOS As eHSSOperatingStates = getCurrentHSSOperatingState(eCommunityType.eLocalSiteCommunityType)
         Dim remoteHSSOS As eHSSOperatingStates = getCurrentHSSOperatingState(eCommunityType.eRemoteSiteCommunityType)
         If (localHSSOS = eHSSOperatingStates.eActive OrElse localHSSOS = eHSSOperatingStates.eHSSCIIFault OrElse _
            localHSSOS = eHSSOperatingStates.eCII) Then
            p_enCommType = eCommunityType.eLocalSiteCommunityType
         ElseIf (remoteHSSOS = eHSSOperatingStates.eActive OrElse remoteHSSOS = eHSSOperatingStates.eHSSCIIFault OrElse _
            remoteHSSOS = eHSSOperatingStates.eCII) Then
            p_enCommType = eCommunityType.eRemoteSiteCommunityType
         End If
         Return p_enCommType
      Catch ex As Exception
         addToLog(ex.StackTrace, ex.Message)
         Return eCommunityType.eNone
      End Try
   End Function

#End Region 'Antenna

End Class
