Imports WmuxBusinessLogicNS
Imports WmuxCommonCS
Imports SWUtilsNS
Imports BraveRo.WinForm
Imports WmuxDALCommon.CProduct.eProductType
Imports System.ComponentModel.Composition
Imports WmuxMVCInterfaces
Imports WmuxMVCInterfaces.Providers
Imports WmuxDALCommon.CDevice
Imports WmuxDALCommon
Imports BraveRo.WinForm.CUIUtility
Imports Caliburn.Micro
Imports Common = BraveRo.WinForm.Common
Imports WmuxDALCommon.CDevice.CDevice80211
Imports WmuxBusinessLogic

Partial Public Class frmCnfgMilRT
    Inherits Form

    Friend WithEvents lblSysLocation As System.Windows.Forms.Label
    Friend WithEvents txtSysLocation As WmuxCommonCS.CTextBox
    Friend WithEvents lblSubnetMask As System.Windows.Forms.Label
    Friend WithEvents lblIPAddress As System.Windows.Forms.Label
    Friend WithEvents txtFirstIp As WmuxCommonCS.ctlIPAddress
    Friend WithEvents txtFirstGateway As WmuxCommonCS.ctlIPAddress
    Friend WithEvents txtFirstSubnetMask As WmuxCommonCS.ctlIPAddress
    Friend WithEvents lblDefaultGateway As System.Windows.Forms.Label
    Friend WithEvents pnlVlanSite As WmuxCommonCS.PanelEx
    Friend WithEvents grpVLAN As System.Windows.Forms.GroupBox
    Private WithEvents m_VLANEnabled As WmuxCommonCS.CCheckBox
    Private WithEvents m_VLANPriority As WmuxCommonCS.NumericalTextBox
End Class
