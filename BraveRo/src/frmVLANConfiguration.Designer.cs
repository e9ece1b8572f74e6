using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using WmuxCommonCS;
using WmuxMVCInterfaces;

namespace BraveRo
{
  public class frmVLANConfiguration: FormEx, IVLANTaggingViewer
  {
    #region CCTOR

    public frmVLANConfiguration(bool p_IsSiteVlanIDDefined, bool p_isReadOnlyMode)
    {
      InitializeComponent();
      m_IsSiteVlanIDDefined = p_IsSiteVlanIDDefined;
      m_isReadOnlyMode = p_isReadOnlyMode;
      UIMethods.ApplyCultureToForm(this);
    }

    #endregion

    #region Events

    #region Ingress Events

    private void cbIngressLAN1_SelectedIndexChanged(object sender, EventArgs e)
    {
      bool isIngressModeEnabled = (cbIngressLAN1.SelectedIndex == 1);
      m_IngressVLANIdLAN1.Enabled = isIngressModeEnabled;
      m_IngressVLANPriorityLAN1.Enabled = isIngressModeEnabled;
      lblVLANIdLAN1.Enabled = isIngressModeEnabled;
      lblVLANPriorityLAN1.Enabled = isIngressModeEnabled;

      m_dataContext.LAN1.IngressMode.DataValueInt = cbIngressLAN1.SelectedIndex;
      if (isIngressModeEnabled)
      {
        m_IngressVLANIdLAN1.Text = m_dataContext.LAN1.VlanID;
        m_IngressVLANPriorityLAN1.Text = m_dataContext.LAN1.VLANPriority;
      }
      else
      {
        m_IngressVLANIdLAN1.Text = string.Empty;
        m_IngressVLANPriorityLAN1.Text = string.Empty;
      }
    }

    private void cbIngressLAN2_SelectedIndexChanged(object sender, EventArgs e)
    {
      bool isIngressModeEnabled = (cbIngressLAN2.SelectedIndex == 1);
      m_IngressVLANIdLAN2.Enabled = isIngressModeEnabled;
      m_IngressVLANPriorityLAN2.Enabled = isIngressModeEnabled;
      lblVLANIdLAN2.Enabled = isIngressModeEnabled;
      lblVLANPriorityLAN2.Enabled = isIngressModeEnabled;

      m_dataContext.LAN2.IngressMode.DataValueInt = cbIngressLAN2.SelectedIndex;
      if (isIngressModeEnabled)
      {
        m_IngressVLANIdLAN2.Text = m_dataContext.LAN2.VlanID;
        m_IngressVLANPriorityLAN2.Text = m_dataContext.LAN2.VLANPriority;
      }
      else
      {
        m_IngressVLANIdLAN2.Text = string.Empty;
        m_IngressVLANPriorityLAN2.Text = string.Empty;
      }
    }

    private void cbIngressSFP_SelectedIndexChanged(object sender, EventArgs e)
    {
      bool isIngressModeEnabled = (cbIngressSFP.SelectedIndex == 1);
      m_IngressVLANIdSFP.Enabled = isIngressModeEnabled;
      m_IngressVLANPrioritySFP.Enabled = isIngressModeEnabled;
      lblVLANIdSFP.Enabled = isIngressModeEnabled;
      lblVLANPrioritySFP.Enabled = isIngressModeEnabled;

      m_dataContext.SFP.IngressMode.DataValueInt = cbIngressSFP.SelectedIndex;
      if (isIngressModeEnabled)
      {
        m_IngressVLANIdSFP.Text = m_dataContext.SFP.VlanID;
        m_IngressVLANPrioritySFP.Text = m_dataContext.SFP.VLANPriority;
      }
      else
      {
        m_IngressVLANIdSFP.Text = string.Empty;
        m_IngressVLANPrioritySFP.Text = string.Empty;
      }
    }

    #endregion

    #region Egress Events

    private void cbEgressLAN1_SelectedIndexChanged(object sender, EventArgs e)
    {
      m_dataContext.LAN1.EgressMode.DataValueInt = cbEgressLAN1.SelectedIndex;
      bool isUnTaggedVIDsEnabled = false;
      if (cbEgressLAN1.SelectedIndex == 2)
      {
        isUnTaggedVIDsEnabled = true;
        m_EgressVID1LAN1.DataBindings.Clear();
        m_EgressVID2LAN1.DataBindings.Clear();
        m_EgressVID3LAN1.DataBindings.Clear();
        m_EgressVID4LAN1.DataBindings.Clear();
        m_EgressVID5LAN1.DataBindings.Clear();
        m_EgressVID6LAN1.DataBindings.Clear();
        m_EgressVID7LAN1.DataBindings.Clear();
        m_EgressVID8LAN1.DataBindings.Clear();
        m_EgressVID1LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID1");
        m_EgressVID2LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID2");
        m_EgressVID3LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID3");
        m_EgressVID4LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID4");
        m_EgressVID5LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID5");
        m_EgressVID6LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID6");
        m_EgressVID7LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID7");
        m_EgressVID8LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID8");

        m_EgressVID1LAN1.Text = m_dataContext.LAN1.UntaggedVID1;
        m_EgressVID2LAN1.Text = m_dataContext.LAN1.UntaggedVID2;
        m_EgressVID3LAN1.Text = m_dataContext.LAN1.UntaggedVID3;
        m_EgressVID4LAN1.Text = m_dataContext.LAN1.UntaggedVID4;
        m_EgressVID5LAN1.Text = m_dataContext.LAN1.UntaggedVID5;
        m_EgressVID6LAN1.Text = m_dataContext.LAN1.UntaggedVID6;
        m_EgressVID7LAN1.Text = m_dataContext.LAN1.UntaggedVID7;
        m_EgressVID8LAN1.Text = m_dataContext.LAN1.UntaggedVID8;
      }

      if (cbEgressLAN1.SelectedIndex == 5)
      {
        isUnTaggedVIDsEnabled = true;
        m_EgressVID1LAN1.DataBindings.Clear();
        m_EgressVID2LAN1.DataBindings.Clear();
        m_EgressVID3LAN1.DataBindings.Clear();
        m_EgressVID4LAN1.DataBindings.Clear();
        m_EgressVID5LAN1.DataBindings.Clear();
        m_EgressVID6LAN1.DataBindings.Clear();
        m_EgressVID7LAN1.DataBindings.Clear();
        m_EgressVID8LAN1.DataBindings.Clear();
        m_EgressVID1LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "FilteredVID1");
        m_EgressVID2LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "FilteredVID2");
        m_EgressVID3LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "FilteredVID3");
        m_EgressVID4LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "FilteredVID4");
        m_EgressVID5LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "FilteredVID5");
        m_EgressVID6LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "FilteredVID6");
        m_EgressVID7LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "FilteredVID7");
        m_EgressVID8LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "FilteredVID8");

        m_EgressVID1LAN1.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN1).FilteredVID1;
        m_EgressVID2LAN1.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN1).FilteredVID2;
        m_EgressVID3LAN1.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN1).FilteredVID3;
        m_EgressVID4LAN1.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN1).FilteredVID4;
        m_EgressVID5LAN1.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN1).FilteredVID5;
        m_EgressVID6LAN1.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN1).FilteredVID6;
        m_EgressVID7LAN1.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN1).FilteredVID7;
        m_EgressVID8LAN1.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN1).FilteredVID8;
      }

      m_EgressVID1LAN1.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID2LAN1.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID3LAN1.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID4LAN1.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID5LAN1.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID6LAN1.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID7LAN1.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID8LAN1.Enabled = isUnTaggedVIDsEnabled;
      lblVIDsEgressLAN1.Enabled = isUnTaggedVIDsEnabled;
      if (!isUnTaggedVIDsEnabled)
      {
        m_EgressVID1LAN1.Text = string.Empty;
        m_EgressVID2LAN1.Text = string.Empty;
        m_EgressVID3LAN1.Text = string.Empty;
        m_EgressVID4LAN1.Text = string.Empty;
        m_EgressVID5LAN1.Text = string.Empty;
        m_EgressVID6LAN1.Text = string.Empty;
        m_EgressVID7LAN1.Text = string.Empty;
        m_EgressVID8LAN1.Text = string.Empty;
      }
      HandleProviderDataEnabled();
    }

    private void cbEgressLAN2_SelectedIndexChanged(object sender, EventArgs e)
    {
      m_dataContext.LAN2.EgressMode.DataValueInt = cbEgressLAN2.SelectedIndex;
      bool isUnTaggedVIDsEnabled = false;
      if (cbEgressLAN2.SelectedIndex == 2)
      {
        isUnTaggedVIDsEnabled = true;
        m_EgressVID1LAN2.DataBindings.Clear();
        m_EgressVID2LAN2.DataBindings.Clear();
        m_EgressVID3LAN2.DataBindings.Clear();
        m_EgressVID4LAN2.DataBindings.Clear();
        m_EgressVID5LAN2.DataBindings.Clear();
        m_EgressVID6LAN2.DataBindings.Clear();
        m_EgressVID7LAN2.DataBindings.Clear();
        m_EgressVID8LAN2.DataBindings.Clear();
        m_EgressVID1LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID1");
        m_EgressVID2LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID2");
        m_EgressVID3LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID3");
        m_EgressVID4LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID4");
        m_EgressVID5LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID5");
        m_EgressVID6LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID6");
        m_EgressVID7LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID7");
        m_EgressVID8LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID8");

        m_EgressVID1LAN2.Text = m_dataContext.LAN2.UntaggedVID1;
        m_EgressVID2LAN2.Text = m_dataContext.LAN2.UntaggedVID2;
        m_EgressVID3LAN2.Text = m_dataContext.LAN2.UntaggedVID3;
        m_EgressVID4LAN2.Text = m_dataContext.LAN2.UntaggedVID4;
        m_EgressVID5LAN2.Text = m_dataContext.LAN2.UntaggedVID5;
        m_EgressVID6LAN2.Text = m_dataContext.LAN2.UntaggedVID6;
        m_EgressVID7LAN2.Text = m_dataContext.LAN2.UntaggedVID7;
        m_EgressVID8LAN2.Text = m_dataContext.LAN2.UntaggedVID8;
      }

      if (cbEgressLAN2.SelectedIndex == 5)
      {
        isUnTaggedVIDsEnabled = true;
        m_EgressVID1LAN2.DataBindings.Clear();
        m_EgressVID2LAN2.DataBindings.Clear();
        m_EgressVID3LAN2.DataBindings.Clear();
        m_EgressVID4LAN2.DataBindings.Clear();
        m_EgressVID5LAN2.DataBindings.Clear();
        m_EgressVID6LAN2.DataBindings.Clear();
        m_EgressVID7LAN2.DataBindings.Clear();
        m_EgressVID8LAN2.DataBindings.Clear();
        m_EgressVID1LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "FilteredVID1");
        m_EgressVID2LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "FilteredVID2");
        m_EgressVID3LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "FilteredVID3");
        m_EgressVID4LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "FilteredVID4");
        m_EgressVID5LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "FilteredVID5");
        m_EgressVID6LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "FilteredVID6");
        m_EgressVID7LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "FilteredVID7");
        m_EgressVID8LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "FilteredVID8");

        m_EgressVID1LAN2.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN2).FilteredVID1;
        m_EgressVID2LAN2.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN2).FilteredVID2;
        m_EgressVID3LAN2.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN2).FilteredVID3;
        m_EgressVID4LAN2.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN2).FilteredVID4;
        m_EgressVID5LAN2.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN2).FilteredVID5;
        m_EgressVID6LAN2.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN2).FilteredVID6;
        m_EgressVID7LAN2.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN2).FilteredVID7;
        m_EgressVID8LAN2.Text = ((IInterfacePortWithFiltering)m_dataContext.LAN2).FilteredVID8;
      }

      m_EgressVID1LAN2.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID2LAN2.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID3LAN2.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID4LAN2.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID5LAN2.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID6LAN2.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID7LAN2.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID8LAN2.Enabled = isUnTaggedVIDsEnabled;
      lblVIDsEgressLAN2.Enabled = isUnTaggedVIDsEnabled;
      if (!isUnTaggedVIDsEnabled)
      {
        m_EgressVID1LAN2.Text = string.Empty;
        m_EgressVID2LAN2.Text = string.Empty;
        m_EgressVID3LAN2.Text = string.Empty;
        m_EgressVID4LAN2.Text = string.Empty;
        m_EgressVID5LAN2.Text = string.Empty;
        m_EgressVID6LAN2.Text = string.Empty;
        m_EgressVID7LAN2.Text = string.Empty;
        m_EgressVID8LAN2.Text = string.Empty;
      }
      HandleProviderDataEnabled();
    }

    private void cbEgressSFP_SelectedIndexChanged(object sender, EventArgs e)
    {
      m_dataContext.SFP.EgressMode.DataValueInt = cbEgressSFP.SelectedIndex;
      bool isUnTaggedVIDsEnabled = false;
      if (cbEgressSFP.SelectedIndex == 2)
      {
        isUnTaggedVIDsEnabled = true;
        m_EgressVID1SFP.DataBindings.Clear();
        m_EgressVID2SFP.DataBindings.Clear();
        m_EgressVID3SFP.DataBindings.Clear();
        m_EgressVID4SFP.DataBindings.Clear();
        m_EgressVID5SFP.DataBindings.Clear();
        m_EgressVID6SFP.DataBindings.Clear();
        m_EgressVID7SFP.DataBindings.Clear();
        m_EgressVID8SFP.DataBindings.Clear();
        m_EgressVID1SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID1");
        m_EgressVID2SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID2");
        m_EgressVID3SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID3");
        m_EgressVID4SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID4");
        m_EgressVID5SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID5");
        m_EgressVID6SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID6");
        m_EgressVID7SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID7");
        m_EgressVID8SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID8");

        m_EgressVID1SFP.Text = m_dataContext.SFP.UntaggedVID1;
        m_EgressVID2SFP.Text = m_dataContext.SFP.UntaggedVID2;
        m_EgressVID3SFP.Text = m_dataContext.SFP.UntaggedVID3;
        m_EgressVID4SFP.Text = m_dataContext.SFP.UntaggedVID4;
        m_EgressVID5SFP.Text = m_dataContext.SFP.UntaggedVID5;
        m_EgressVID6SFP.Text = m_dataContext.SFP.UntaggedVID6;
        m_EgressVID7SFP.Text = m_dataContext.SFP.UntaggedVID7;
        m_EgressVID8SFP.Text = m_dataContext.SFP.UntaggedVID8;
      }

      if (cbEgressSFP.SelectedIndex == 5)
      {
        isUnTaggedVIDsEnabled = true;
        m_EgressVID1SFP.DataBindings.Clear();
        m_EgressVID2SFP.DataBindings.Clear();
        m_EgressVID3SFP.DataBindings.Clear();
        m_EgressVID4SFP.DataBindings.Clear();
        m_EgressVID5SFP.DataBindings.Clear();
        m_EgressVID6SFP.DataBindings.Clear();
        m_EgressVID7SFP.DataBindings.Clear();
        m_EgressVID8SFP.DataBindings.Clear();
        m_EgressVID1SFP.DataBindings.Add("Text", m_dataContext.SFP, "FilteredVID1");
        m_EgressVID2SFP.DataBindings.Add("Text", m_dataContext.SFP, "FilteredVID2");
        m_EgressVID3SFP.DataBindings.Add("Text", m_dataContext.SFP, "FilteredVID3");
        m_EgressVID4SFP.DataBindings.Add("Text", m_dataContext.SFP, "FilteredVID4");
        m_EgressVID5SFP.DataBindings.Add("Text", m_dataContext.SFP, "FilteredVID5");
        m_EgressVID6SFP.DataBindings.Add("Text", m_dataContext.SFP, "FilteredVID6");
        m_EgressVID7SFP.DataBindings.Add("Text", m_dataContext.SFP, "FilteredVID7");
        m_EgressVID8SFP.DataBindings.Add("Text", m_dataContext.SFP, "FilteredVID8");

        m_EgressVID1SFP.Text = ((IInterfacePortWithFiltering)m_dataContext.SFP).FilteredVID1;
        m_EgressVID2SFP.Text = ((IInterfacePortWithFiltering)m_dataContext.SFP).FilteredVID2;
        m_EgressVID3SFP.Text = ((IInterfacePortWithFiltering)m_dataContext.SFP).FilteredVID3;
        m_EgressVID4SFP.Text = ((IInterfacePortWithFiltering)m_dataContext.SFP).FilteredVID4;
        m_EgressVID5SFP.Text = ((IInterfacePortWithFiltering)m_dataContext.SFP).FilteredVID5;
        m_EgressVID6SFP.Text = ((IInterfacePortWithFiltering)m_dataContext.SFP).FilteredVID6;
        m_EgressVID7SFP.Text = ((IInterfacePortWithFiltering)m_dataContext.SFP).FilteredVID7;
        m_EgressVID8SFP.Text = ((IInterfacePortWithFiltering)m_dataContext.SFP).FilteredVID8;
      }
      
      m_EgressVID1SFP.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID2SFP.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID3SFP.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID4SFP.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID5SFP.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID6SFP.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID7SFP.Enabled = isUnTaggedVIDsEnabled;
      m_EgressVID8SFP.Enabled = isUnTaggedVIDsEnabled;
      lblVIDsEgressSFP.Enabled = isUnTaggedVIDsEnabled;
      if (!isUnTaggedVIDsEnabled)
      {
        m_EgressVID1SFP.Text = string.Empty;
        m_EgressVID2SFP.Text = string.Empty;
        m_EgressVID3SFP.Text = string.Empty;
        m_EgressVID4SFP.Text = string.Empty;
        m_EgressVID5SFP.Text = string.Empty;
        m_EgressVID6SFP.Text = string.Empty;
        m_EgressVID7SFP.Text = string.Empty;
        m_EgressVID8SFP.Text = string.Empty;
      }
      HandleProviderDataEnabled();
    }

    #endregion
    
    #region Common

    private void VLANId_ValueChanged(object sender, EventArgs e)
    {
      NumericalTextBox textBox = sender as NumericalTextBox;
      if (!textBox.Text.Equals(string.Empty) && Convert.ToInt32(textBox.Text) > 4094)
      {
        textBox.Text = 4094.ToString();
      }

      if (!textBox.Text.Equals(string.Empty) && Convert.ToInt32(textBox.Text) < 1)
      {
        textBox.Text = 1.ToString();
      }
    }

    private void VLANPriority_ValueChanged(object sender, EventArgs e)
    {
      NumericalTextBox textBox = sender as NumericalTextBox;
      if (!textBox.Text.Equals(string.Empty) && Convert.ToInt32(textBox.Text) > 6)
      {
        textBox.Text = 6.ToString();
      }
    }
    
    #endregion

    #region Save/Cancel

    private void btSave_Click(object sender, EventArgs e)
    {
      if (!m_controller.IsDirtyData)
      {
        Close();
        return;
      }
      ClearAllErrors();

      if (!CheckProviderAndNotTransparentVialation())
      {
        return;
      }

      if (!IsPortParamsValid(m_LAN1Supported, cbIngressLAN1, cbEgressLAN1, pnLAN1Egress, this.m_IngressVLANIdLAN1, this.m_IngressVLANPriorityLAN1))
      {
        return;
      }

      if (!IsPortParamsValid(m_LAN2Supported, cbIngressLAN2, cbEgressLAN2, pnLAN2Egress, this.m_IngressVLANIdLAN2, this.m_IngressVLANPriorityLAN2))
      {
        return;
      }

      if (!IsPortParamsValid(m_SFPSupported, cbIngressSFP, cbEgressSFP, pnSFPEgress, this.m_IngressVLANIdSFP, this.m_IngressVLANPrioritySFP))
      {
        return;
      }

      if (IsProviderModeSelected)
      {
        if (this.m_providerId.Text.Equals(string.Empty))
        {
          errorProvider1.SetError(m_providerId, GlobalResource.VLANProviderIdMandatory + " " + GlobalResource.VLANWhenSelected + " " + GlobalResource.VLANProviderTagging);
          return;
        }

        if (this.m_providerPriority.Text.Equals(string.Empty))
        {
          errorProvider1.SetError(m_providerPriority, GlobalResource.VLANProviderPriorityMandatory + " " + GlobalResource.VLANWhenSelected + " " + GlobalResource.VLANProviderTagging);
          return;
        }
      }

      if (!IsGbeLimitCorrect)
      {
        MessageBox.Show("Modes Filter and Untag cannot be set with Provider mode", this.Text, MessageBoxButtons.OK);
        return;
      }

      if (m_IsSiteVlanIDDefined)
      {
        DialogResult msgBoxResult = MessageBox.Show(GlobalResource.VLANManagementConfigured, this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question);

        if (msgBoxResult == DialogResult.No)
        {
          return;
        }
      }
      else if (IsFilteredANDProviderSelectedAndChanged())
      {
        DialogResult msgBoxResult = MessageBox.Show(GlobalResource.VLANFilteredIsDirty, this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question);

        if (msgBoxResult == DialogResult.No)
        {
          return;
        }
      }
      else
      {
        DialogResult msgBoxResult = MessageBox.Show(GlobalResource.VLANConfigurationIsDirty, this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question);

        if (msgBoxResult == DialogResult.No)
        {
          return;
        }
      }

      m_controller.SetVLANTaggingData();
    }

    private bool CheckProviderAndNotTransparentVialation()
    {
      int setValuesCount = 0;
      if (!(m_dataContext.LAN1 is IInterfacePortWithFiltering))
      {
        return true;
      }


      if (m_dataContext.LAN1 is IInterfacePortWithFiltering && IsProviderModeSelected)
      {
        setValuesCount = 1;
        if (((m_LAN1Supported && cbIngressLAN1.SelectedIndex == 1) || (m_LAN2Supported && cbIngressLAN2.SelectedIndex == 1) || (m_SFPSupported && cbIngressSFP.SelectedIndex == 1)))
        {
          ++setValuesCount;
        }

        if (((m_LAN1Supported && cbEgressLAN1.SelectedIndex == 1) || (cbEgressLAN1.SelectedIndex == 2)))
        {
          ++setValuesCount;
        }

        if (((m_LAN2Supported && cbEgressLAN2.SelectedIndex == 1) || (cbEgressLAN2.SelectedIndex == 2)))
        {
          ++setValuesCount;
        }

        if (((m_SFPSupported && cbEgressSFP.SelectedIndex == 1) || (cbEgressSFP.SelectedIndex == 2)))
        {
          ++setValuesCount;
        }

        if (setValuesCount > 1)
        {
          MessageBox.Show(GlobalResource.VLANProviderAndNotTransparent, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
          return false;
        }
      }

      return true;
    }

    private void btCancel_Click(object sender, EventArgs e)
    {
      Close();
    }

    #endregion

    #endregion

    #region Methods

    private void InitView()
    {
      try
      {
        int numOfPanelsToRemove = 0;

        if (m_LAN1Supported)
        {
          m_EgressVID1LAN1.Text = string.Empty;
          m_EgressVID2LAN1.Text = string.Empty;
          m_EgressVID3LAN1.Text = string.Empty;
          m_EgressVID4LAN1.Text = string.Empty;
          m_EgressVID5LAN1.Text = string.Empty;
          m_EgressVID6LAN1.Text = string.Empty;
          m_EgressVID7LAN1.Text = string.Empty;
          m_EgressVID8LAN1.Text = string.Empty;
          m_IngressVLANIdLAN1.Text = string.Empty;
          m_IngressVLANPriorityLAN1.Text = string.Empty;
        }
        else
        {
          ++numOfPanelsToRemove;
          m_tablePanel.Controls.Remove(this.pnLAN1Ingress);
          m_tablePanel.Controls.Remove(this.pnLAN1Egress);
          m_tablePanel.Controls.Remove(this.pnLAN1);
        }

        if (m_LAN2Supported)
        {
          m_EgressVID1LAN2.Text = string.Empty;
          m_EgressVID2LAN2.Text = string.Empty;
          m_EgressVID3LAN2.Text = string.Empty;
          m_EgressVID4LAN2.Text = string.Empty;
          m_EgressVID5LAN2.Text = string.Empty;
          m_EgressVID6LAN2.Text = string.Empty;
          m_EgressVID7LAN2.Text = string.Empty;
          m_EgressVID8LAN2.Text = string.Empty;
          m_IngressVLANIdLAN2.Text = string.Empty;
          m_IngressVLANPriorityLAN2.Text = string.Empty;
        }
        else
        {
          ++numOfPanelsToRemove;
          m_tablePanel.Controls.Remove(this.pnLAN2Egress);
          m_tablePanel.Controls.Remove(this.pnLAN2);
          m_tablePanel.Controls.Remove(this.pnLAN2Ingress);
        }

        if (m_SFPSupported)
        {
          m_EgressVID1SFP.Text = string.Empty;
          m_EgressVID2SFP.Text = string.Empty;
          m_EgressVID3SFP.Text = string.Empty;
          m_EgressVID4SFP.Text = string.Empty;
          m_EgressVID5SFP.Text = string.Empty;
          m_EgressVID6SFP.Text = string.Empty;
          m_EgressVID7SFP.Text = string.Empty;
          m_EgressVID8SFP.Text = string.Empty;
          m_IngressVLANIdSFP.Text = string.Empty;
          m_IngressVLANPrioritySFP.Text = string.Empty;
        }
        else
        {
          ++numOfPanelsToRemove;
          m_tablePanel.Controls.Remove(this.pnSFP);
          m_tablePanel.Controls.Remove(this.pnSFPEgress);
          m_tablePanel.Controls.Remove(this.pnSFPIngress);
        }

        m_providerId.Text = string.Empty;
        m_providerPriority.Text = string.Empty;

        m_tablePanel.RowCount -= numOfPanelsToRemove;
        m_tablePanel.Height -= (numOfPanelsToRemove * ROW_SIZE);
        this.Height -= (numOfPanelsToRemove * ROW_SIZE);
        clNotify.Text = GlobalResource.VLANProviderParamsInfo;
      }
      catch (Exception ex)
      {
        ErrorLogger.addToLog(ex.StackTrace, ex.Message);
      }
    }

    private void HandleProviderDataEnabled()
    {
      bool isProviderModeActive = IsProviderModeSelected;
      m_providerId.Enabled = isProviderModeActive;
      m_providerPriority.Enabled = isProviderModeActive;
      lblProviderId.Enabled = isProviderModeActive;
      lblProviderPriority.Enabled = isProviderModeActive;
      if (isProviderModeActive)
      {
        m_providerId.Text = m_dataContext.WAN.VlanID;
        m_providerPriority.Text = m_dataContext.WAN.VLANPriority;
      }
      else
      {
        m_providerId.Text = string.Empty;
        m_providerPriority.Text = string.Empty;
      }
    }
    
    private bool IsProviderModeSelected
    {
      get
      {
        if ((cbEgressLAN1.SelectedIndex == 3 || cbEgressLAN1.SelectedIndex == 4) ||
            (cbEgressLAN2.SelectedIndex == 3 || cbEgressLAN2.SelectedIndex == 4) ||
            (cbEgressSFP.SelectedIndex == 3 || cbEgressSFP.SelectedIndex == 4))
        {
          return true;
        }
        return false;
      }
    }

    private bool IsGbeLimitCorrect
    {
      get
      {
        if (IsProviderModeSelected && m_dataContext.IsGbeLimited)
        {
          if (cbEgressLAN1.SelectedIndex == 5 || cbEgressLAN2.SelectedIndex == 5 || cbEgressSFP.SelectedIndex == 5)
            return false;
          if (cbEgressLAN1.SelectedIndex == 1 || cbEgressLAN2.SelectedIndex == 1 || cbEgressSFP.SelectedIndex == 1)
            return false;
          if (cbEgressLAN1.SelectedIndex == 2 || cbEgressLAN2.SelectedIndex == 2 || cbEgressSFP.SelectedIndex == 2)
            return false;
        }
        return true;
      }
    }

    private bool IsFilteredANDProviderSelectedAndChanged()
    {
      bool isFiltered = false;
      bool isProvider = false;
      if (!m_controller.IsDirtyEgressMode)
      {
        return false;
      }

      if (cbEgressLAN1.SelectedIndex == 5 || cbEgressLAN2.SelectedIndex == 5 || cbEgressSFP.SelectedIndex == 5)
      {
        isFiltered = true;
      }
      if (cbEgressLAN1.SelectedIndex == 3 || cbEgressLAN2.SelectedIndex == 3 || cbEgressSFP.SelectedIndex == 3)
      {
        isProvider = true;
      }
      
      if (isFiltered)
      {
        return isProvider;
      }
      else
      {
        return false;
      }
    }

    private bool IsPortParamsValid(bool p_isSupported, ComboBox p_ingressMode, ComboBox p_egressMode, Panel p_panelVIDs, NumericalTextBox p_inVLANId, NumericalTextBox p_inVLANPriority)
    {
      try
      {
        if (p_isSupported)
        {
          if (p_ingressMode.SelectedIndex == 1)
          {
            if (p_inVLANId.Text.Equals(string.Empty))
            {
              this.errorProvider1.SetError(p_inVLANId, GlobalResource.VLANIdMandatory + " " + GlobalResource.VLANWhenSelected + " " + GlobalResource.VLANTagIngress);
              return false;
            }
          
            if (p_inVLANPriority.Text.Equals(string.Empty))
            {
              this.errorProvider1.SetError(p_inVLANPriority, GlobalResource.VLANPriorityMandatory + " " + GlobalResource.VLANWhenSelected + " " + GlobalResource.VLANTagIngress);
              return false;
            }

            if (!(m_dataContext.LAN1 is IInterfacePortWithFiltering))
            {
              if (p_egressMode.SelectedIndex == 3 || p_egressMode.SelectedIndex == 4)
              {
                this.errorProvider1.SetError(p_egressMode, GlobalResource.VLANIngressProviderInvalid);
                this.errorProvider1.SetError(p_ingressMode, GlobalResource.VLANIngressProviderInvalid);
                System.Windows.Forms.MessageBox.Show(GlobalResource.VLANIngressProviderInvalid, this.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                return false;
              }
            }
          }

          bool isUnTaggedVIDFilled = false;
          if (p_egressMode.SelectedIndex == 2 || p_egressMode.SelectedIndex == 5)
          {
            for (int numControl = p_panelVIDs.Controls.Count - 1; numControl >= 0; --numControl)
            {
              if (p_panelVIDs.Controls[numControl] is NumericalTextBox && !(p_panelVIDs.Controls[numControl] as NumericalTextBox).Text.Equals(string.Empty))
              {
                isUnTaggedVIDFilled = true;
                break;
              }
            }

            if (!isUnTaggedVIDFilled)
            {
              if (p_egressMode.SelectedIndex == 2)
              {
                this.errorProvider1.SetError(p_panelVIDs.Controls[0], GlobalResource.VLANIdOneIsMandatory + " " + GlobalResource.VLANWhenSelected + " " + GlobalResource.VLANUnTagSelectedVIDs);
              }
              else
              {
                this.errorProvider1.SetError(p_panelVIDs.Controls[0], GlobalResource.VLANIdOneIsMandatory + " " + GlobalResource.VLANWhenSelected + " " + GlobalResource.VLANUnTagFilteredVIDs);
              }
              return false;
            }
          }
        }

        return true;
      }
      catch (Exception ex)
      {
        ErrorLogger.addToLog(ex.StackTrace, ex.Message);
        return false;
      }
    }

    private void UpdatePortParams(bool p_isSupported, ComboBox p_ingressMode, ComboBox p_egressMode, Panel p_panelVIDs, NumericalTextBox p_inVLANId, NumericalTextBox p_inVLANPriority, IInterfacePort p_portData)
    {
      if (p_isSupported)
      {
        p_inVLANId.DataBindings.Add("Text", p_portData, "VlanID");
        p_inVLANPriority.DataBindings.Add("Text", p_portData, "VLANPriority");
        p_ingressMode.DataSource = p_portData.AvailableIngressModes;
        p_ingressMode.DisplayMember = "DisplayValue";
        p_ingressMode.DataBindings.Add("SelectedIndex", p_portData.IngressMode, "DataValueInt");

        toolTip1.SetToolTip(p_inVLANId, GlobalResource.frmCnfgMilRTMsg_VlanIdRange + " " + 1 + "-" + 4094);
        toolTip1.SetToolTip(p_inVLANPriority, GlobalResource.frmCnfgMilRTMsg_VlanPriorityRange + " " + 0 + "-" + 6);

        for (int i = 2; i < 10; ++i)
        {
          toolTip1.SetToolTip(p_panelVIDs.Controls[i], GlobalResource.frmCnfgMilRTMsg_VlanIdRange + " " + 1 + "-" + 4094);
        }

        p_egressMode.DataSource = p_portData.AvailableEgressModes;
        p_egressMode.DisplayMember = "DisplayValue";
        p_egressMode.DataBindings.Add("SelectedIndex", p_portData.EgressMode, "DataValueInt");
      }
    }
    
    private void ClearAllErrors()
    {
      if (m_LAN1Supported)
      {
        this.errorProvider1.SetError(this.m_IngressVLANIdLAN1, string.Empty);
        this.errorProvider1.SetError(this.m_IngressVLANPriorityLAN1, string.Empty);
        this.errorProvider1.SetError(this.lblVIDsEgressLAN1, string.Empty);
        this.errorProvider1.SetError(this.cbIngressLAN1, string.Empty);
        this.errorProvider1.SetError(this.cbEgressLAN1, string.Empty);
      }

      if (m_LAN2Supported)
      {
        this.errorProvider1.SetError(this.m_IngressVLANIdLAN2, string.Empty);
        this.errorProvider1.SetError(this.m_IngressVLANPriorityLAN2, string.Empty);
        this.errorProvider1.SetError(this.lblVIDsEgressLAN2, string.Empty);
        this.errorProvider1.SetError(this.cbIngressLAN2, string.Empty);
        this.errorProvider1.SetError(this.cbEgressLAN2, string.Empty);
      }

      if (m_SFPSupported)
      {
        this.errorProvider1.SetError(this.m_IngressVLANIdSFP, string.Empty);
        this.errorProvider1.SetError(this.m_IngressVLANPrioritySFP, string.Empty);
        this.errorProvider1.SetError(this.lblVIDsEgressSFP, string.Empty);
        this.errorProvider1.SetError(this.cbIngressSFP, string.Empty);
        this.errorProvider1.SetError(this.cbEgressSFP, string.Empty);
      }

      this.errorProvider1.SetError(this.m_providerId, string.Empty);
      this.errorProvider1.SetError(this.m_providerPriority, string.Empty);
    }

    private void AddEvents()
    {
      RemoveEvents();
      if (m_LAN1Supported)
      {
        this.cbIngressLAN1.SelectedIndexChanged += new EventHandler(this.cbIngressLAN1_SelectedIndexChanged);
        this.cbEgressLAN1.SelectedIndexChanged += new EventHandler(this.cbEgressLAN1_SelectedIndexChanged);
      }
      if (m_LAN2Supported)
      {
        this.cbIngressLAN2.SelectedIndexChanged += new EventHandler(this.cbIngressLAN2_SelectedIndexChanged);
        this.cbEgressLAN2.SelectedIndexChanged += new EventHandler(this.cbEgressLAN2_SelectedIndexChanged);
      }
      if (m_SFPSupported)
      {
        this.cbIngressSFP.SelectedIndexChanged += new EventHandler(this.cbIngressSFP_SelectedIndexChanged);
        this.cbEgressSFP.SelectedIndexChanged += new EventHandler(this.cbEgressSFP_SelectedIndexChanged);
      }
    }

    private void RemoveEvents()
    {
      if (m_LAN1Supported)
      {
        this.cbIngressLAN1.SelectedIndexChanged -= cbIngressLAN1_SelectedIndexChanged;
        this.cbEgressLAN1.SelectedIndexChanged -= this.cbEgressLAN1_SelectedIndexChanged;
      }
      if (m_LAN2Supported)
      {
        this.cbIngressLAN2.SelectedIndexChanged -= cbIngressLAN2_SelectedIndexChanged;
        this.cbEgressLAN2.SelectedIndexChanged -= this.cbEgressLAN2_SelectedIndexChanged;
      }
      if (m_SFPSupported)
      {
        this.cbIngressSFP.SelectedIndexChanged -= cbIngressSFP_SelectedIndexChanged;
        this.cbEgressSFP.SelectedIndexChanged -= this.cbEgressSFP_SelectedIndexChanged;
      }
    }

    private void ApplyReadOnlyMode()
    {
      try
      {
        foreach (Control panel in m_tablePanel.Controls)
        {
          if (panel is Panel)
          {
            foreach (Control comp in panel.Controls)
            {
              if (comp is ComboBox)
                comp.Enabled = false;
              else if (comp is NumericalTextBox)
              {
                (comp as NumericalTextBox).ReadOnly = true;
                (comp as NumericalTextBox).UpdateInitialValue((comp as NumericalTextBox).Text);
              }
            }
          }
        }
        
        m_providerId.ReadOnly = true;
        m_providerPriority.ReadOnly = true;
      }
      catch (Exception ex)
      {
        ErrorLogger.addToLog(ex.StackTrace, ex.Message);
      }
    }

    #endregion

    #region IVLANTaggingViewer Members

   
    public void View()
    {
        m_controller.GetVLANTaggingData();
        m_LAN1Supported = m_controller.LAN1Supported;
        m_LAN2Supported = m_controller.LAN2Supported;
        m_SFPSupported = m_controller.SFPSupported;
        InitView();
            ShowDialog();
      
    }

    #region Dispose - indirect dispose from IViewer

    public void DisposeView()
    {
        this.Dispose();
        RemoveEvents();
    }

    #endregion

    #region SetController

    public void SetController(IVLANTaggingViewAdapter p_controller)
    {
      m_controller = p_controller;
    }

    #endregion

    #region UpdateVLANTaggingParams

      public void UpdateVLANTaggingParams(IVLANTaggingData p_VLANTaggingObj)
      {
          try
          {
              if (this.InvokeRequired)
              {
                  this.BeginInvoke(new UpdateVLANTaggingParamsHandler(UpdateVLANTaggingParams), new object[] { p_VLANTaggingObj });
                  return;
              }
              else
              {
                  if (p_VLANTaggingObj == null)
                  {
                      MessageBox.Show(GlobalResource.VLANGetOperationFailed, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                      Close();
                      return;
                  }

                  m_dataContext = p_VLANTaggingObj;

                  //Bind GUI to DataContext -> Init View
                  UpdatePortParams(m_LAN1Supported, cbIngressLAN1, cbEgressLAN1, pnLAN1Egress, this.m_IngressVLANIdLAN1, this.m_IngressVLANPriorityLAN1, m_dataContext.LAN1);
                  UpdatePortParams(m_LAN2Supported, cbIngressLAN2, cbEgressLAN2, pnLAN2Egress, this.m_IngressVLANIdLAN2, this.m_IngressVLANPriorityLAN2, m_dataContext.LAN2);
                  UpdatePortParams(m_SFPSupported, cbIngressSFP, cbEgressSFP, pnSFPEgress, this.m_IngressVLANIdSFP, this.m_IngressVLANPrioritySFP, m_dataContext.SFP);

                  m_providerId.DataBindings.Add("Text", m_dataContext.WAN, "VlanID");
                  m_providerPriority.DataBindings.Add("Text", m_dataContext.WAN, "VLANPriority");
                  
                  HandleProviderDataEnabled();

                  toolTip1.SetToolTip(m_providerId, GlobalResource.frmCnfgMilRTMsg_VlanIdRange + " " + 1 + "-" + 4094);
                  toolTip1.SetToolTip(m_providerPriority, GlobalResource.frmCnfgMilRTMsg_VlanPriorityRange + " " + 0 + "-" + 6);

                  Enabled = true;
                  Cursor = Cursors.Default;
                  AddEvents();

                  //To enable/disable VLAN ids when combobox changed
                  if (m_LAN1Supported)
                  {
                    cbIngressLAN1_SelectedIndexChanged(cbIngressLAN1, null);
                    cbEgressLAN1_SelectedIndexChanged(cbEgressLAN1, null);
                  }
                  if (m_LAN2Supported)
                  {
                    cbIngressLAN2_SelectedIndexChanged(cbIngressLAN2, null);
                    cbEgressLAN2_SelectedIndexChanged(cbEgressLAN2, null);
                  }
                  if (m_SFPSupported)
                  {
                    cbIngressSFP_SelectedIndexChanged(cbIngressSFP, null);
                    cbEgressSFP_SelectedIndexChanged(cbEgressSFP, null);
                  }
                  if (m_isReadOnlyMode)
                  {
                    ApplyReadOnlyMode();
                  }
              }
          }
          catch (Exception ex)
          {
              ErrorLogger.addToLog(ex.StackTrace, ex.Message);
          }
      }

      private delegate void UpdateVLANTaggingParamsHandler(IVLANTaggingData p_VLANTaggingObj);

    #endregion

    #region UpdateSetStatus

      public void UpdateSetStatus(eSetStatus p_status)
      {
          if (this.InvokeRequired)
          {
              this.BeginInvoke(new UpdateSetStatusHandler(UpdateSetStatus), new object[] { p_status });
              return;
          }
          else
          {
              switch (p_status)
              {
                  case eSetStatus.Succeed:
                      MessageBox.Show(GlobalResource.VLANSetOperationSucceed, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                      Close();
                      break;

                  case eSetStatus.FailedWithNoRetry:
                      Close();
                      break;

                  case eSetStatus.Failed:
                      DialogResult msgBoxResult = MessageBox.Show(GlobalResource.VLANSetOperationFailed, this.Text, MessageBoxButtons.RetryCancel, MessageBoxIcon.Error);
                      switch (msgBoxResult)
                      {
                          case DialogResult.Retry:
                              btSave_Click(null, null);
                              break;

                          case DialogResult.Cancel:
                              Close();
                              break;
                      }
                      break;
              }
          }
      }

      private delegate void UpdateSetStatusHandler(eSetStatus p_status);

    #endregion

    #endregion

    #region Dispose

      protected override void Dispose(bool disposing)
      {
          if (disposing && (components != null))
          {
              components.Dispose();
          }
          base.Dispose(disposing);
      }

    #endregion

    #region Hold data

      private const int ROW_SIZE = 120;

      private IVLANTaggingViewAdapter m_controller;
      private IVLANTaggingData m_dataContext;

      private bool m_LAN1Supported;
      
      private bool m_LAN2Supported;
      
      private bool m_SFPSupported;
      
      private bool m_IsSiteVlanIDDefined;

      private bool m_isReadOnlyMode;

    #endregion
    
    #region InitializeComponent

      private void InitializeComponent()
      {
          this.components = new System.ComponentModel.Container();
          System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmVLANConfiguration));
          this.lblVLANPriorityLAN2 = new System.Windows.Forms.Label();
          this.lblVLANIdLAN2 = new System.Windows.Forms.Label();
          this.cbIngressLAN2 = new System.Windows.Forms.ComboBox();
          this.cbEgressLAN2 = new System.Windows.Forms.ComboBox();
          this.lblProviderPriority = new System.Windows.Forms.Label();
          this.lblProviderId = new System.Windows.Forms.Label();
          this.btSave = new System.Windows.Forms.Button();
          this.btCancel = new System.Windows.Forms.Button();
          this.lblVLANIdLAN1 = new System.Windows.Forms.Label();
          this.lblVLANPriorityLAN1 = new System.Windows.Forms.Label();
          this.cbIngressLAN1 = new System.Windows.Forms.ComboBox();
          this.cbEgressLAN1 = new System.Windows.Forms.ComboBox();
          this.cbEgressSFP = new System.Windows.Forms.ComboBox();
          this.lblVLANPrioritySFP = new System.Windows.Forms.Label();
          this.lblVLANIdSFP = new System.Windows.Forms.Label();
          this.cbIngressSFP = new System.Windows.Forms.ComboBox();
          this.grProvider = new System.Windows.Forms.GroupBox();
          this.m_providerId = new WmuxCommonCS.NumericalTextBox();
          this.m_providerPriority = new WmuxCommonCS.NumericalTextBox();
          this.m_tablePanel = new System.Windows.Forms.TableLayoutPanel();
          this.pnLAN1Egress = new System.Windows.Forms.Panel();
          this.lblVIDsEgressLAN1 = new System.Windows.Forms.Label();
          this.m_EgressVID1LAN1 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID2LAN1 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID3LAN1 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID4LAN1 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID5LAN1 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID6LAN1 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID7LAN1 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID8LAN1 = new WmuxCommonCS.NumericalTextBox();
          this.pnLAN2Egress = new System.Windows.Forms.Panel();
          this.lblVIDsEgressLAN2 = new System.Windows.Forms.Label();
          this.m_EgressVID1LAN2 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID2LAN2 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID3LAN2 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID4LAN2 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID5LAN2 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID6LAN2 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID7LAN2 = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID8LAN2 = new WmuxCommonCS.NumericalTextBox();
          this.pnSFPEgress = new System.Windows.Forms.Panel();
          this.lblVIDsEgressSFP = new System.Windows.Forms.Label();
          this.m_EgressVID1SFP = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID2SFP = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID3SFP = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID4SFP = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID5SFP = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID6SFP = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID7SFP = new WmuxCommonCS.NumericalTextBox();
          this.m_EgressVID8SFP = new WmuxCommonCS.NumericalTextBox();
          this.pnSFPIngress = new System.Windows.Forms.Panel();
          this.m_IngressVLANPrioritySFP = new WmuxCommonCS.NumericalTextBox();
          this.m_IngressVLANIdSFP = new WmuxCommonCS.NumericalTextBox();
          this.pnSFP = new System.Windows.Forms.Panel();
          this.lblSFP = new System.Windows.Forms.Label();
          this.panel3 = new System.Windows.Forms.Panel();
          this.lblEgressMode = new System.Windows.Forms.Label();
          this.pnLAN2 = new System.Windows.Forms.Panel();
          this.lblLAN2 = new System.Windows.Forms.Label();
          this.pnLAN1 = new System.Windows.Forms.Panel();
          this.lblLAN1 = new System.Windows.Forms.Label();
          this.pnLAN1Ingress = new System.Windows.Forms.Panel();
          this.m_IngressVLANPriorityLAN1 = new WmuxCommonCS.NumericalTextBox();
          this.m_IngressVLANIdLAN1 = new WmuxCommonCS.NumericalTextBox();
          this.panel2 = new System.Windows.Forms.Panel();
          this.lblIngressMode = new System.Windows.Forms.Label();
          this.pnLAN2Ingress = new System.Windows.Forms.Panel();
          this.m_IngressVLANPriorityLAN2 = new WmuxCommonCS.NumericalTextBox();
          this.m_IngressVLANIdLAN2 = new WmuxCommonCS.NumericalTextBox();
          this.panelBottom = new System.Windows.Forms.Panel();
          this.clNotify = new WmuxCommonCS.CLabelNotify(this.components);
          this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
          this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
          this.grProvider.SuspendLayout();
          this.m_tablePanel.SuspendLayout();
          this.pnLAN1Egress.SuspendLayout();
          this.pnLAN2Egress.SuspendLayout();
          this.pnSFPEgress.SuspendLayout();
          this.pnSFPIngress.SuspendLayout();
          this.pnSFP.SuspendLayout();
          this.panel3.SuspendLayout();
          this.pnLAN2.SuspendLayout();
          this.pnLAN1.SuspendLayout();
          this.pnLAN1Ingress.SuspendLayout();
          this.panel2.SuspendLayout();
          this.pnLAN2Ingress.SuspendLayout();
          this.panelBottom.SuspendLayout();
          ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
          this.SuspendLayout();
          // 
          // lblVLANPriorityLAN2
          // 
          this.lblVLANPriorityLAN2.AutoSize = true;
          this.lblVLANPriorityLAN2.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblVLANPriorityLAN2.Location = new System.Drawing.Point(26, 93);
          this.lblVLANPriorityLAN2.Name = "lblVLANPriorityLAN2";
          this.lblVLANPriorityLAN2.Size = new System.Drawing.Size(72, 13);
          this.lblVLANPriorityLAN2.TabIndex = 11;
          this.lblVLANPriorityLAN2.Tag = "frmCnfgMilRTTxt_lblVLANPriority";
          this.lblVLANPriorityLAN2.Text = "VLAN Priority:";
          // 
          // lblVLANIdLAN2
          // 
          this.lblVLANIdLAN2.AutoSize = true;
          this.lblVLANIdLAN2.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblVLANIdLAN2.Location = new System.Drawing.Point(26, 67);
          this.lblVLANIdLAN2.Name = "lblVLANIdLAN2";
          this.lblVLANIdLAN2.Size = new System.Drawing.Size(52, 13);
          this.lblVLANIdLAN2.TabIndex = 9;
          this.lblVLANIdLAN2.Tag = "frmCnfgMilRTTxt_lblVLANId";
          this.lblVLANIdLAN2.Text = "VLAN ID:";
          // 
          // cbIngressLAN2
          // 
          this.cbIngressLAN2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
          this.cbIngressLAN2.FormattingEnabled = true;
          this.cbIngressLAN2.Location = new System.Drawing.Point(29, 13);
          this.cbIngressLAN2.Name = "cbIngressLAN2";
          this.cbIngressLAN2.Size = new System.Drawing.Size(189, 21);
          this.cbIngressLAN2.TabIndex = 13;
          // 
          // cbEgressLAN2
          // 
          this.cbEgressLAN2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
          this.cbEgressLAN2.FormattingEnabled = true;
          this.cbEgressLAN2.Location = new System.Drawing.Point(20, 13);
          this.cbEgressLAN2.Name = "cbEgressLAN2";
          this.cbEgressLAN2.Size = new System.Drawing.Size(274, 21);
          this.cbEgressLAN2.TabIndex = 16;
          // 
          // lblProviderPriority
          // 
          this.lblProviderPriority.AutoSize = true;
          this.lblProviderPriority.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.lblProviderPriority.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblProviderPriority.Location = new System.Drawing.Point(149, 33);
          this.lblProviderPriority.Name = "lblProviderPriority";
          this.lblProviderPriority.Size = new System.Drawing.Size(72, 13);
          this.lblProviderPriority.TabIndex = 11;
          this.lblProviderPriority.Tag = "frmCnfgMilRTTxt_lblVLANPriority";
          this.lblProviderPriority.Text = "VLAN Priority:";
          // 
          // lblProviderId
          // 
          this.lblProviderId.AutoSize = true;
          this.lblProviderId.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.lblProviderId.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblProviderId.Location = new System.Drawing.Point(9, 33);
          this.lblProviderId.Name = "lblProviderId";
          this.lblProviderId.Size = new System.Drawing.Size(52, 13);
          this.lblProviderId.TabIndex = 9;
          this.lblProviderId.Tag = "frmCnfgMilRTTxt_lblVLANId";
          this.lblProviderId.Text = "VLAN ID:";
          // 
          // btSave
          // 
          this.btSave.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
          this.btSave.Location = new System.Drawing.Point(450, 112);
          this.btSave.Name = "btSave";
          this.btSave.Size = new System.Drawing.Size(75, 23);
          this.btSave.TabIndex = 39;
          this.btSave.Text = "&OK";
          this.btSave.UseVisualStyleBackColor = true;
          this.btSave.Click += new System.EventHandler(this.btSave_Click);
          // 
          // btCancel
          // 
          this.btCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
          this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
          this.btCancel.Location = new System.Drawing.Point(542, 112);
          this.btCancel.Name = "btCancel";
          this.btCancel.Size = new System.Drawing.Size(75, 23);
          this.btCancel.TabIndex = 40;
          this.btCancel.Text = "&Cancel";
          this.btCancel.UseVisualStyleBackColor = true;
          this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
          // 
          // lblVLANIdLAN1
          // 
          this.lblVLANIdLAN1.AutoSize = true;
          this.lblVLANIdLAN1.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblVLANIdLAN1.Location = new System.Drawing.Point(26, 63);
          this.lblVLANIdLAN1.Name = "lblVLANIdLAN1";
          this.lblVLANIdLAN1.Size = new System.Drawing.Size(52, 13);
          this.lblVLANIdLAN1.TabIndex = 9;
          this.lblVLANIdLAN1.Tag = "frmCnfgMilRTTxt_lblVLANId";
          this.lblVLANIdLAN1.Text = "VLAN ID:";
          // 
          // lblVLANPriorityLAN1
          // 
          this.lblVLANPriorityLAN1.AutoSize = true;
          this.lblVLANPriorityLAN1.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblVLANPriorityLAN1.Location = new System.Drawing.Point(26, 86);
          this.lblVLANPriorityLAN1.Name = "lblVLANPriorityLAN1";
          this.lblVLANPriorityLAN1.Size = new System.Drawing.Size(72, 13);
          this.lblVLANPriorityLAN1.TabIndex = 11;
          this.lblVLANPriorityLAN1.Tag = "frmCnfgMilRTTxt_lblVLANPriority";
          this.lblVLANPriorityLAN1.Text = "VLAN Priority:";
          // 
          // cbIngressLAN1
          // 
          this.cbIngressLAN1.DisplayMember = "IngressLAN1";
          this.cbIngressLAN1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
          this.cbIngressLAN1.FormattingEnabled = true;
          this.cbIngressLAN1.Location = new System.Drawing.Point(29, 13);
          this.cbIngressLAN1.Name = "cbIngressLAN1";
          this.cbIngressLAN1.Size = new System.Drawing.Size(189, 21);
          this.cbIngressLAN1.TabIndex = 1;
          // 
          // cbEgressLAN1
          // 
          this.cbEgressLAN1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
          this.cbEgressLAN1.FormattingEnabled = true;
          this.cbEgressLAN1.Location = new System.Drawing.Point(20, 13);
          this.cbEgressLAN1.Name = "cbEgressLAN1";
          this.cbEgressLAN1.Size = new System.Drawing.Size(274, 21);
          this.cbEgressLAN1.TabIndex = 4;
          // 
          // cbEgressSFP
          // 
          this.cbEgressSFP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
          this.cbEgressSFP.FormattingEnabled = true;
          this.cbEgressSFP.Location = new System.Drawing.Point(20, 12);
          this.cbEgressSFP.Name = "cbEgressSFP";
          this.cbEgressSFP.Size = new System.Drawing.Size(274, 21);
          this.cbEgressSFP.TabIndex = 28;
          // 
          // lblVLANPrioritySFP
          // 
          this.lblVLANPrioritySFP.AutoSize = true;
          this.lblVLANPrioritySFP.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblVLANPrioritySFP.Location = new System.Drawing.Point(26, 92);
          this.lblVLANPrioritySFP.Name = "lblVLANPrioritySFP";
          this.lblVLANPrioritySFP.Size = new System.Drawing.Size(72, 13);
          this.lblVLANPrioritySFP.TabIndex = 11;
          this.lblVLANPrioritySFP.Tag = "frmCnfgMilRTTxt_lblVLANPriority";
          this.lblVLANPrioritySFP.Text = "VLAN Priority:";
          // 
          // lblVLANIdSFP
          // 
          this.lblVLANIdSFP.AutoSize = true;
          this.lblVLANIdSFP.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblVLANIdSFP.Location = new System.Drawing.Point(26, 63);
          this.lblVLANIdSFP.Name = "lblVLANIdSFP";
          this.lblVLANIdSFP.Size = new System.Drawing.Size(52, 13);
          this.lblVLANIdSFP.TabIndex = 9;
          this.lblVLANIdSFP.Tag = "frmCnfgMilRTTxt_lblVLANId";
          this.lblVLANIdSFP.Text = "VLAN ID:";
          // 
          // cbIngressSFP
          // 
          this.cbIngressSFP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
          this.cbIngressSFP.FormattingEnabled = true;
          this.cbIngressSFP.Location = new System.Drawing.Point(29, 12);
          this.cbIngressSFP.Name = "cbIngressSFP";
          this.cbIngressSFP.Size = new System.Drawing.Size(189, 21);
          this.cbIngressSFP.TabIndex = 25;
          // 
          // grProvider
          // 
          this.grProvider.Controls.Add(this.lblProviderPriority);
          this.grProvider.Controls.Add(this.lblProviderId);
          this.grProvider.Controls.Add(this.m_providerId);
          this.grProvider.Controls.Add(this.m_providerPriority);
          this.grProvider.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.grProvider.Location = new System.Drawing.Point(308, 40);
          this.grProvider.Name = "grProvider";
          this.grProvider.Size = new System.Drawing.Size(309, 66);
          this.grProvider.TabIndex = 19;
          this.grProvider.TabStop = false;
          this.grProvider.Tag = "VLANProviderparameters";
          this.grProvider.Text = "Provider parameters";
          // 
          // m_providerId
          // 
          this.m_providerId.FloatingDigits = 1;
          this.m_providerId.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.m_providerId.Location = new System.Drawing.Point(65, 29);
          this.m_providerId.MaxLength = 4;
          this.m_providerId.Name = "m_providerId";
          this.m_providerId.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_providerId.Size = new System.Drawing.Size(64, 20);
          this.m_providerId.TabIndex = 37;
          this.m_providerId.Text = "0";
          this.m_providerId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_providerId.Value = 0;
          this.m_providerId.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_providerPriority
          // 
          this.m_providerPriority.FloatingDigits = 1;
          this.m_providerPriority.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.m_providerPriority.Location = new System.Drawing.Point(224, 29);
          this.m_providerPriority.MaxLength = 1;
          this.m_providerPriority.Name = "m_providerPriority";
          this.m_providerPriority.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_providerPriority.Size = new System.Drawing.Size(64, 20);
          this.m_providerPriority.TabIndex = 38;
          this.m_providerPriority.Text = "0";
          this.m_providerPriority.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_providerPriority.Value = 0;
          this.m_providerPriority.ValueChanged += new System.EventHandler(this.VLANPriority_ValueChanged);
          // 
          // m_tablePanel
          // 
          this.m_tablePanel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.OutsetDouble;
          this.m_tablePanel.ColumnCount = 3;
          this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40F));
          this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
          this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
          this.m_tablePanel.Controls.Add(this.pnLAN1Egress, 2, 1);
          this.m_tablePanel.Controls.Add(this.pnLAN2Egress, 2, 2);
          this.m_tablePanel.Controls.Add(this.pnSFPEgress, 2, 3);
          this.m_tablePanel.Controls.Add(this.pnSFPIngress, 1, 3);
          this.m_tablePanel.Controls.Add(this.pnSFP, 0, 3);
          this.m_tablePanel.Controls.Add(this.panel3, 2, 0);
          this.m_tablePanel.Controls.Add(this.pnLAN2, 0, 2);
          this.m_tablePanel.Controls.Add(this.pnLAN1, 0, 1);
          this.m_tablePanel.Controls.Add(this.pnLAN1Ingress, 1, 1);
          this.m_tablePanel.Controls.Add(this.panel2, 1, 0);
          this.m_tablePanel.Controls.Add(this.pnLAN2Ingress, 1, 2);
          this.m_tablePanel.Location = new System.Drawing.Point(3, 12);
          this.m_tablePanel.Name = "m_tablePanel";
          this.m_tablePanel.RowCount = 4;
          this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
          this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
          this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
          this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
          this.m_tablePanel.Size = new System.Drawing.Size(632, 415);
          this.m_tablePanel.TabIndex = 41;
          // 
          // pnLAN1Egress
          // 
          this.pnLAN1Egress.Controls.Add(this.lblVIDsEgressLAN1);
          this.pnLAN1Egress.Controls.Add(this.cbEgressLAN1);
          this.pnLAN1Egress.Controls.Add(this.m_EgressVID1LAN1);
          this.pnLAN1Egress.Controls.Add(this.m_EgressVID2LAN1);
          this.pnLAN1Egress.Controls.Add(this.m_EgressVID3LAN1);
          this.pnLAN1Egress.Controls.Add(this.m_EgressVID4LAN1);
          this.pnLAN1Egress.Controls.Add(this.m_EgressVID5LAN1);
          this.pnLAN1Egress.Controls.Add(this.m_EgressVID6LAN1);
          this.pnLAN1Egress.Controls.Add(this.m_EgressVID7LAN1);
          this.pnLAN1Egress.Controls.Add(this.m_EgressVID8LAN1);
          this.pnLAN1Egress.Dock = System.Windows.Forms.DockStyle.Fill;
          this.pnLAN1Egress.Location = new System.Drawing.Point(302, 34);
          this.pnLAN1Egress.Name = "pnLAN1Egress";
          this.pnLAN1Egress.Size = new System.Drawing.Size(324, 119);
          this.pnLAN1Egress.TabIndex = 13;
          // 
          // lblVIDsEgressLAN1
          // 
          this.lblVIDsEgressLAN1.AutoSize = true;
          this.lblVIDsEgressLAN1.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblVIDsEgressLAN1.Location = new System.Drawing.Point(21, 42);
          this.lblVIDsEgressLAN1.Name = "lblVIDsEgressLAN1";
          this.lblVIDsEgressLAN1.Size = new System.Drawing.Size(57, 13);
          this.lblVIDsEgressLAN1.TabIndex = 12;
          this.lblVIDsEgressLAN1.Tag = "frmCnfgMilRTTxt_lblVLANId";
          this.lblVIDsEgressLAN1.Text = "VLAN IDs:";
          // 
          // m_EgressVID1LAN1
          // 
          this.m_EgressVID1LAN1.AcceptsReturn = true;
          this.m_EgressVID1LAN1.FloatingDigits = 1;
          this.m_EgressVID1LAN1.Location = new System.Drawing.Point(20, 60);
          this.m_EgressVID1LAN1.MaxLength = 4;
          this.m_EgressVID1LAN1.Name = "m_EgressVID1LAN1";
          this.m_EgressVID1LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID1LAN1.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID1LAN1.TabIndex = 5;
          this.m_EgressVID1LAN1.Text = "0";
          this.m_EgressVID1LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID1LAN1.Value = 0;
          this.m_EgressVID1LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID2LAN1
          // 
          this.m_EgressVID2LAN1.AcceptsReturn = true;
          this.m_EgressVID2LAN1.FloatingDigits = 1;
          this.m_EgressVID2LAN1.Location = new System.Drawing.Point(90, 60);
          this.m_EgressVID2LAN1.MaxLength = 4;
          this.m_EgressVID2LAN1.Name = "m_EgressVID2LAN1";
          this.m_EgressVID2LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID2LAN1.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID2LAN1.TabIndex = 6;
          this.m_EgressVID2LAN1.Text = "0";
          this.m_EgressVID2LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID2LAN1.Value = 0;
          this.m_EgressVID2LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID3LAN1
          // 
          this.m_EgressVID3LAN1.AcceptsReturn = true;
          this.m_EgressVID3LAN1.FloatingDigits = 1;
          this.m_EgressVID3LAN1.Location = new System.Drawing.Point(160, 60);
          this.m_EgressVID3LAN1.MaxLength = 4;
          this.m_EgressVID3LAN1.Name = "m_EgressVID3LAN1";
          this.m_EgressVID3LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID3LAN1.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID3LAN1.TabIndex = 7;
          this.m_EgressVID3LAN1.Text = "0";
          this.m_EgressVID3LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID3LAN1.Value = 0;
          this.m_EgressVID3LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID4LAN1
          // 
          this.m_EgressVID4LAN1.AcceptsReturn = true;
          this.m_EgressVID4LAN1.FloatingDigits = 1;
          this.m_EgressVID4LAN1.Location = new System.Drawing.Point(230, 60);
          this.m_EgressVID4LAN1.MaxLength = 4;
          this.m_EgressVID4LAN1.Name = "m_EgressVID4LAN1";
          this.m_EgressVID4LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID4LAN1.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID4LAN1.TabIndex = 8;
          this.m_EgressVID4LAN1.Text = "0";
          this.m_EgressVID4LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID4LAN1.Value = 0;
          this.m_EgressVID4LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID5LAN1
          // 
          this.m_EgressVID5LAN1.AcceptsReturn = true;
          this.m_EgressVID5LAN1.FloatingDigits = 1;
          this.m_EgressVID5LAN1.Location = new System.Drawing.Point(20, 86);
          this.m_EgressVID5LAN1.MaxLength = 4;
          this.m_EgressVID5LAN1.Name = "m_EgressVID5LAN1";
          this.m_EgressVID5LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID5LAN1.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID5LAN1.TabIndex = 9;
          this.m_EgressVID5LAN1.Text = "0";
          this.m_EgressVID5LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID5LAN1.Value = 0;
          this.m_EgressVID5LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID6LAN1
          // 
          this.m_EgressVID6LAN1.AcceptsReturn = true;
          this.m_EgressVID6LAN1.FloatingDigits = 1;
          this.m_EgressVID6LAN1.Location = new System.Drawing.Point(90, 86);
          this.m_EgressVID6LAN1.MaxLength = 4;
          this.m_EgressVID6LAN1.Name = "m_EgressVID6LAN1";
          this.m_EgressVID6LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID6LAN1.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID6LAN1.TabIndex = 10;
          this.m_EgressVID6LAN1.Text = "0";
          this.m_EgressVID6LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID6LAN1.Value = 0;
          this.m_EgressVID6LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID7LAN1
          // 
          this.m_EgressVID7LAN1.AcceptsReturn = true;
          this.m_EgressVID7LAN1.FloatingDigits = 1;
          this.m_EgressVID7LAN1.Location = new System.Drawing.Point(160, 86);
          this.m_EgressVID7LAN1.MaxLength = 4;
          this.m_EgressVID7LAN1.Name = "m_EgressVID7LAN1";
          this.m_EgressVID7LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID7LAN1.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID7LAN1.TabIndex = 11;
          this.m_EgressVID7LAN1.Text = "0";
          this.m_EgressVID7LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID7LAN1.Value = 0;
          this.m_EgressVID7LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID8LAN1
          // 
          this.m_EgressVID8LAN1.AcceptsReturn = true;
          this.m_EgressVID8LAN1.FloatingDigits = 1;
          this.m_EgressVID8LAN1.Location = new System.Drawing.Point(230, 86);
          this.m_EgressVID8LAN1.MaxLength = 4;
          this.m_EgressVID8LAN1.Name = "m_EgressVID8LAN1";
          this.m_EgressVID8LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID8LAN1.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID8LAN1.TabIndex = 12;
          this.m_EgressVID8LAN1.Text = "0";
          this.m_EgressVID8LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID8LAN1.Value = 0;
          this.m_EgressVID8LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // pnLAN2Egress
          // 
          this.pnLAN2Egress.Controls.Add(this.lblVIDsEgressLAN2);
          this.pnLAN2Egress.Controls.Add(this.cbEgressLAN2);
          this.pnLAN2Egress.Controls.Add(this.m_EgressVID1LAN2);
          this.pnLAN2Egress.Controls.Add(this.m_EgressVID2LAN2);
          this.pnLAN2Egress.Controls.Add(this.m_EgressVID3LAN2);
          this.pnLAN2Egress.Controls.Add(this.m_EgressVID4LAN2);
          this.pnLAN2Egress.Controls.Add(this.m_EgressVID5LAN2);
          this.pnLAN2Egress.Controls.Add(this.m_EgressVID6LAN2);
          this.pnLAN2Egress.Controls.Add(this.m_EgressVID7LAN2);
          this.pnLAN2Egress.Controls.Add(this.m_EgressVID8LAN2);
          this.pnLAN2Egress.Dock = System.Windows.Forms.DockStyle.Fill;
          this.pnLAN2Egress.Location = new System.Drawing.Point(302, 162);
          this.pnLAN2Egress.Name = "pnLAN2Egress";
          this.pnLAN2Egress.Size = new System.Drawing.Size(324, 119);
          this.pnLAN2Egress.TabIndex = 13;
          // 
          // lblVIDsEgressLAN2
          // 
          this.lblVIDsEgressLAN2.AutoSize = true;
          this.lblVIDsEgressLAN2.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblVIDsEgressLAN2.Location = new System.Drawing.Point(21, 45);
          this.lblVIDsEgressLAN2.Name = "lblVIDsEgressLAN2";
          this.lblVIDsEgressLAN2.Size = new System.Drawing.Size(57, 13);
          this.lblVIDsEgressLAN2.TabIndex = 13;
          this.lblVIDsEgressLAN2.Tag = "frmCnfgMilRTTxt_lblVLANId";
          this.lblVIDsEgressLAN2.Text = "VLAN IDs:";
          // 
          // m_EgressVID1LAN2
          // 
          this.m_EgressVID1LAN2.FloatingDigits = 1;
          this.m_EgressVID1LAN2.Location = new System.Drawing.Point(20, 64);
          this.m_EgressVID1LAN2.MaxLength = 4;
          this.m_EgressVID1LAN2.Name = "m_EgressVID1LAN2";
          this.m_EgressVID1LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID1LAN2.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID1LAN2.TabIndex = 17;
          this.m_EgressVID1LAN2.Text = "0";
          this.m_EgressVID1LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID1LAN2.Value = 0;
          this.m_EgressVID1LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID2LAN2
          // 
          this.m_EgressVID2LAN2.AcceptsReturn = true;
          this.m_EgressVID2LAN2.FloatingDigits = 1;
          this.m_EgressVID2LAN2.Location = new System.Drawing.Point(90, 64);
          this.m_EgressVID2LAN2.MaxLength = 4;
          this.m_EgressVID2LAN2.Name = "m_EgressVID2LAN2";
          this.m_EgressVID2LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID2LAN2.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID2LAN2.TabIndex = 18;
          this.m_EgressVID2LAN2.Text = "0";
          this.m_EgressVID2LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID2LAN2.Value = 0;
          this.m_EgressVID2LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID3LAN2
          // 
          this.m_EgressVID3LAN2.FloatingDigits = 1;
          this.m_EgressVID3LAN2.Location = new System.Drawing.Point(160, 64);
          this.m_EgressVID3LAN2.MaxLength = 4;
          this.m_EgressVID3LAN2.Name = "m_EgressVID3LAN2";
          this.m_EgressVID3LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID3LAN2.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID3LAN2.TabIndex = 19;
          this.m_EgressVID3LAN2.Text = "0";
          this.m_EgressVID3LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID3LAN2.Value = 0;
          this.m_EgressVID3LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID4LAN2
          // 
          this.m_EgressVID4LAN2.AcceptsReturn = true;
          this.m_EgressVID4LAN2.FloatingDigits = 1;
          this.m_EgressVID4LAN2.Location = new System.Drawing.Point(230, 64);
          this.m_EgressVID4LAN2.MaxLength = 4;
          this.m_EgressVID4LAN2.Name = "m_EgressVID4LAN2";
          this.m_EgressVID4LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID4LAN2.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID4LAN2.TabIndex = 20;
          this.m_EgressVID4LAN2.Text = "0";
          this.m_EgressVID4LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID4LAN2.Value = 0;
          this.m_EgressVID4LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID5LAN2
          // 
          this.m_EgressVID5LAN2.AcceptsReturn = true;
          this.m_EgressVID5LAN2.FloatingDigits = 1;
          this.m_EgressVID5LAN2.Location = new System.Drawing.Point(20, 90);
          this.m_EgressVID5LAN2.MaxLength = 4;
          this.m_EgressVID5LAN2.Name = "m_EgressVID5LAN2";
          this.m_EgressVID5LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID5LAN2.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID5LAN2.TabIndex = 21;
          this.m_EgressVID5LAN2.Text = "0";
          this.m_EgressVID5LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID5LAN2.Value = 0;
          this.m_EgressVID5LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID6LAN2
          // 
          this.m_EgressVID6LAN2.AcceptsReturn = true;
          this.m_EgressVID6LAN2.FloatingDigits = 1;
          this.m_EgressVID6LAN2.Location = new System.Drawing.Point(90, 90);
          this.m_EgressVID6LAN2.MaxLength = 4;
          this.m_EgressVID6LAN2.Name = "m_EgressVID6LAN2";
          this.m_EgressVID6LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID6LAN2.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID6LAN2.TabIndex = 22;
          this.m_EgressVID6LAN2.Text = "0";
          this.m_EgressVID6LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID6LAN2.Value = 0;
          this.m_EgressVID6LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID7LAN2
          // 
          this.m_EgressVID7LAN2.AcceptsReturn = true;
          this.m_EgressVID7LAN2.FloatingDigits = 1;
          this.m_EgressVID7LAN2.Location = new System.Drawing.Point(160, 90);
          this.m_EgressVID7LAN2.MaxLength = 4;
          this.m_EgressVID7LAN2.Name = "m_EgressVID7LAN2";
          this.m_EgressVID7LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID7LAN2.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID7LAN2.TabIndex = 23;
          this.m_EgressVID7LAN2.Text = "0";
          this.m_EgressVID7LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID7LAN2.Value = 0;
          this.m_EgressVID7LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID8LAN2
          // 
          this.m_EgressVID8LAN2.AcceptsReturn = true;
          this.m_EgressVID8LAN2.FloatingDigits = 1;
          this.m_EgressVID8LAN2.Location = new System.Drawing.Point(230, 90);
          this.m_EgressVID8LAN2.MaxLength = 4;
          this.m_EgressVID8LAN2.Name = "m_EgressVID8LAN2";
          this.m_EgressVID8LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID8LAN2.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID8LAN2.TabIndex = 24;
          this.m_EgressVID8LAN2.Text = "0";
          this.m_EgressVID8LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID8LAN2.Value = 0;
          this.m_EgressVID8LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // pnSFPEgress
          // 
          this.pnSFPEgress.Controls.Add(this.lblVIDsEgressSFP);
          this.pnSFPEgress.Controls.Add(this.cbEgressSFP);
          this.pnSFPEgress.Controls.Add(this.m_EgressVID1SFP);
          this.pnSFPEgress.Controls.Add(this.m_EgressVID2SFP);
          this.pnSFPEgress.Controls.Add(this.m_EgressVID3SFP);
          this.pnSFPEgress.Controls.Add(this.m_EgressVID4SFP);
          this.pnSFPEgress.Controls.Add(this.m_EgressVID5SFP);
          this.pnSFPEgress.Controls.Add(this.m_EgressVID6SFP);
          this.pnSFPEgress.Controls.Add(this.m_EgressVID7SFP);
          this.pnSFPEgress.Controls.Add(this.m_EgressVID8SFP);
          this.pnSFPEgress.Dock = System.Windows.Forms.DockStyle.Fill;
          this.pnSFPEgress.Location = new System.Drawing.Point(302, 290);
          this.pnSFPEgress.Name = "pnSFPEgress";
          this.pnSFPEgress.Size = new System.Drawing.Size(324, 119);
          this.pnSFPEgress.TabIndex = 13;
          // 
          // lblVIDsEgressSFP
          // 
          this.lblVIDsEgressSFP.AutoSize = true;
          this.lblVIDsEgressSFP.ForeColor = System.Drawing.SystemColors.ControlText;
          this.lblVIDsEgressSFP.Location = new System.Drawing.Point(21, 45);
          this.lblVIDsEgressSFP.Name = "lblVIDsEgressSFP";
          this.lblVIDsEgressSFP.Size = new System.Drawing.Size(57, 13);
          this.lblVIDsEgressSFP.TabIndex = 25;
          this.lblVIDsEgressSFP.Tag = "frmCnfgMilRTTxt_lblVLANId";
          this.lblVIDsEgressSFP.Text = "VLAN IDs:";
          // 
          // m_EgressVID1SFP
          // 
          this.m_EgressVID1SFP.AcceptsReturn = true;
          this.m_EgressVID1SFP.FloatingDigits = 1;
          this.m_EgressVID1SFP.Location = new System.Drawing.Point(20, 64);
          this.m_EgressVID1SFP.MaxLength = 4;
          this.m_EgressVID1SFP.Name = "m_EgressVID1SFP";
          this.m_EgressVID1SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID1SFP.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID1SFP.TabIndex = 29;
          this.m_EgressVID1SFP.Text = "0";
          this.m_EgressVID1SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID1SFP.Value = 0;
          this.m_EgressVID1SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID2SFP
          // 
          this.m_EgressVID2SFP.FloatingDigits = 1;
          this.m_EgressVID2SFP.Location = new System.Drawing.Point(90, 64);
          this.m_EgressVID2SFP.MaxLength = 4;
          this.m_EgressVID2SFP.Name = "m_EgressVID2SFP";
          this.m_EgressVID2SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID2SFP.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID2SFP.TabIndex = 30;
          this.m_EgressVID2SFP.Text = "0";
          this.m_EgressVID2SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID2SFP.Value = 0;
          this.m_EgressVID2SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID3SFP
          // 
          this.m_EgressVID3SFP.AcceptsReturn = true;
          this.m_EgressVID3SFP.FloatingDigits = 1;
          this.m_EgressVID3SFP.Location = new System.Drawing.Point(160, 64);
          this.m_EgressVID3SFP.MaxLength = 4;
          this.m_EgressVID3SFP.Name = "m_EgressVID3SFP";
          this.m_EgressVID3SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID3SFP.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID3SFP.TabIndex = 31;
          this.m_EgressVID3SFP.Text = "0";
          this.m_EgressVID3SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID3SFP.Value = 0;
          this.m_EgressVID3SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID4SFP
          // 
          this.m_EgressVID4SFP.AcceptsReturn = true;
          this.m_EgressVID4SFP.FloatingDigits = 1;
          this.m_EgressVID4SFP.Location = new System.Drawing.Point(230, 64);
          this.m_EgressVID4SFP.MaxLength = 4;
          this.m_EgressVID4SFP.Name = "m_EgressVID4SFP";
          this.m_EgressVID4SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID4SFP.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID4SFP.TabIndex = 32;
          this.m_EgressVID4SFP.Text = "0";
          this.m_EgressVID4SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID4SFP.Value = 0;
          this.m_EgressVID4SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID5SFP
          // 
          this.m_EgressVID5SFP.AcceptsReturn = true;
          this.m_EgressVID5SFP.FloatingDigits = 1;
          this.m_EgressVID5SFP.Location = new System.Drawing.Point(20, 90);
          this.m_EgressVID5SFP.MaxLength = 4;
          this.m_EgressVID5SFP.Name = "m_EgressVID5SFP";
          this.m_EgressVID5SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID5SFP.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID5SFP.TabIndex = 33;
          this.m_EgressVID5SFP.Text = "0";
          this.m_EgressVID5SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID5SFP.Value = 0;
          this.m_EgressVID5SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID6SFP
          // 
          this.m_EgressVID6SFP.AcceptsReturn = true;
          this.m_EgressVID6SFP.FloatingDigits = 1;
          this.m_EgressVID6SFP.Location = new System.Drawing.Point(90, 90);
          this.m_EgressVID6SFP.MaxLength = 4;
          this.m_EgressVID6SFP.Name = "m_EgressVID6SFP";
          this.m_EgressVID6SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID6SFP.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID6SFP.TabIndex = 34;
          this.m_EgressVID6SFP.Text = "0";
          this.m_EgressVID6SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID6SFP.Value = 0;
          this.m_EgressVID6SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID7SFP
          // 
          this.m_EgressVID7SFP.AcceptsReturn = true;
          this.m_EgressVID7SFP.FloatingDigits = 1;
          this.m_EgressVID7SFP.Location = new System.Drawing.Point(160, 90);
          this.m_EgressVID7SFP.MaxLength = 4;
          this.m_EgressVID7SFP.Name = "m_EgressVID7SFP";
          this.m_EgressVID7SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID7SFP.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID7SFP.TabIndex = 35;
          this.m_EgressVID7SFP.Text = "0";
          this.m_EgressVID7SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID7SFP.Value = 0;
          this.m_EgressVID7SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // m_EgressVID8SFP
          // 
          this.m_EgressVID8SFP.AcceptsReturn = true;
          this.m_EgressVID8SFP.FloatingDigits = 1;
          this.m_EgressVID8SFP.Location = new System.Drawing.Point(230, 90);
          this.m_EgressVID8SFP.MaxLength = 4;
          this.m_EgressVID8SFP.Name = "m_EgressVID8SFP";
          this.m_EgressVID8SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_EgressVID8SFP.Size = new System.Drawing.Size(64, 20);
          this.m_EgressVID8SFP.TabIndex = 36;
          this.m_EgressVID8SFP.Text = "0";
          this.m_EgressVID8SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_EgressVID8SFP.Value = 0;
          this.m_EgressVID8SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // pnSFPIngress
          // 
          this.pnSFPIngress.Controls.Add(this.m_IngressVLANPrioritySFP);
          this.pnSFPIngress.Controls.Add(this.cbIngressSFP);
          this.pnSFPIngress.Controls.Add(this.lblVLANPrioritySFP);
          this.pnSFPIngress.Controls.Add(this.lblVLANIdSFP);
          this.pnSFPIngress.Controls.Add(this.m_IngressVLANIdSFP);
          this.pnSFPIngress.Dock = System.Windows.Forms.DockStyle.Fill;
          this.pnSFPIngress.Location = new System.Drawing.Point(49, 290);
          this.pnSFPIngress.Name = "pnSFPIngress";
          this.pnSFPIngress.Size = new System.Drawing.Size(244, 119);
          this.pnSFPIngress.TabIndex = 13;
          // 
          // m_IngressVLANPrioritySFP
          // 
          this.m_IngressVLANPrioritySFP.FloatingDigits = 1;
          this.m_IngressVLANPrioritySFP.Location = new System.Drawing.Point(154, 89);
          this.m_IngressVLANPrioritySFP.MaxLength = 1;
          this.m_IngressVLANPrioritySFP.Name = "m_IngressVLANPrioritySFP";
          this.m_IngressVLANPrioritySFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_IngressVLANPrioritySFP.Size = new System.Drawing.Size(64, 20);
          this.m_IngressVLANPrioritySFP.TabIndex = 27;
          this.m_IngressVLANPrioritySFP.Text = "0";
          this.m_IngressVLANPrioritySFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_IngressVLANPrioritySFP.Value = 0;
          this.m_IngressVLANPrioritySFP.ValueChanged += new System.EventHandler(this.VLANPriority_ValueChanged);
          // 
          // m_IngressVLANIdSFP
          // 
          this.m_IngressVLANIdSFP.FloatingDigits = 1;
          this.m_IngressVLANIdSFP.Location = new System.Drawing.Point(154, 63);
          this.m_IngressVLANIdSFP.MaxLength = 4;
          this.m_IngressVLANIdSFP.Name = "m_IngressVLANIdSFP";
          this.m_IngressVLANIdSFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_IngressVLANIdSFP.Size = new System.Drawing.Size(64, 20);
          this.m_IngressVLANIdSFP.TabIndex = 26;
          this.m_IngressVLANIdSFP.Text = "0";
          this.m_IngressVLANIdSFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_IngressVLANIdSFP.Value = 0;
          this.m_IngressVLANIdSFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // pnSFP
          // 
          this.pnSFP.Controls.Add(this.lblSFP);
          this.pnSFP.Dock = System.Windows.Forms.DockStyle.Fill;
          this.pnSFP.Location = new System.Drawing.Point(6, 290);
          this.pnSFP.Name = "pnSFP";
          this.pnSFP.Size = new System.Drawing.Size(34, 119);
          this.pnSFP.TabIndex = 6;
          // 
          // lblSFP
          // 
          this.lblSFP.Dock = System.Windows.Forms.DockStyle.Fill;
          this.lblSFP.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.lblSFP.ForeColor = System.Drawing.Color.Blue;
          this.lblSFP.Location = new System.Drawing.Point(0, 0);
          this.lblSFP.Name = "lblSFP";
          this.lblSFP.Size = new System.Drawing.Size(34, 119);
          this.lblSFP.TabIndex = 1;
          this.lblSFP.Tag = "VLANSFPLabel";
          this.lblSFP.Text = "SFP";
          this.lblSFP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
          // 
          // panel3
          // 
          this.panel3.Controls.Add(this.lblEgressMode);
          this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
          this.panel3.Location = new System.Drawing.Point(302, 6);
          this.panel3.Name = "panel3";
          this.panel3.Size = new System.Drawing.Size(324, 19);
          this.panel3.TabIndex = 3;
          // 
          // lblEgressMode
          // 
          this.lblEgressMode.Dock = System.Windows.Forms.DockStyle.Fill;
          this.lblEgressMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.lblEgressMode.ForeColor = System.Drawing.Color.Blue;
          this.lblEgressMode.Location = new System.Drawing.Point(0, 0);
          this.lblEgressMode.Name = "lblEgressMode";
          this.lblEgressMode.Size = new System.Drawing.Size(324, 19);
          this.lblEgressMode.TabIndex = 1;
          this.lblEgressMode.Tag = "VLANEgressMode";
          this.lblEgressMode.Text = "Egress Mode";
          this.lblEgressMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
          // 
          // pnLAN2
          // 
          this.pnLAN2.Controls.Add(this.lblLAN2);
          this.pnLAN2.Dock = System.Windows.Forms.DockStyle.Fill;
          this.pnLAN2.Location = new System.Drawing.Point(6, 162);
          this.pnLAN2.Name = "pnLAN2";
          this.pnLAN2.Size = new System.Drawing.Size(34, 119);
          this.pnLAN2.TabIndex = 6;
          // 
          // lblLAN2
          // 
          this.lblLAN2.Dock = System.Windows.Forms.DockStyle.Fill;
          this.lblLAN2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.lblLAN2.ForeColor = System.Drawing.Color.Blue;
          this.lblLAN2.Location = new System.Drawing.Point(0, 0);
          this.lblLAN2.Name = "lblLAN2";
          this.lblLAN2.Size = new System.Drawing.Size(34, 119);
          this.lblLAN2.TabIndex = 1;
          this.lblLAN2.Tag = "VLANLAN2Label";
          this.lblLAN2.Text = "LAN2";
          this.lblLAN2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
          // 
          // pnLAN1
          // 
          this.pnLAN1.Controls.Add(this.lblLAN1);
          this.pnLAN1.Dock = System.Windows.Forms.DockStyle.Fill;
          this.pnLAN1.Location = new System.Drawing.Point(6, 34);
          this.pnLAN1.Name = "pnLAN1";
          this.pnLAN1.Size = new System.Drawing.Size(34, 119);
          this.pnLAN1.TabIndex = 5;
          // 
          // lblLAN1
          // 
          this.lblLAN1.Dock = System.Windows.Forms.DockStyle.Fill;
          this.lblLAN1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.lblLAN1.ForeColor = System.Drawing.Color.Blue;
          this.lblLAN1.Location = new System.Drawing.Point(0, 0);
          this.lblLAN1.Name = "lblLAN1";
          this.lblLAN1.Size = new System.Drawing.Size(34, 119);
          this.lblLAN1.TabIndex = 1;
          this.lblLAN1.Tag = "VLANLAN1Label";
          this.lblLAN1.Text = "LAN1";
          this.lblLAN1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
          // 
          // pnLAN1Ingress
          // 
          this.pnLAN1Ingress.Controls.Add(this.lblVLANPriorityLAN1);
          this.pnLAN1Ingress.Controls.Add(this.lblVLANIdLAN1);
          this.pnLAN1Ingress.Controls.Add(this.m_IngressVLANPriorityLAN1);
          this.pnLAN1Ingress.Controls.Add(this.cbIngressLAN1);
          this.pnLAN1Ingress.Controls.Add(this.m_IngressVLANIdLAN1);
          this.pnLAN1Ingress.Dock = System.Windows.Forms.DockStyle.Fill;
          this.pnLAN1Ingress.Location = new System.Drawing.Point(49, 34);
          this.pnLAN1Ingress.Name = "pnLAN1Ingress";
          this.pnLAN1Ingress.Size = new System.Drawing.Size(244, 119);
          this.pnLAN1Ingress.TabIndex = 0;
          // 
          // m_IngressVLANPriorityLAN1
          // 
          this.m_IngressVLANPriorityLAN1.FloatingDigits = 1;
          this.m_IngressVLANPriorityLAN1.Location = new System.Drawing.Point(154, 86);
          this.m_IngressVLANPriorityLAN1.MaxLength = 1;
          this.m_IngressVLANPriorityLAN1.Name = "m_IngressVLANPriorityLAN1";
          this.m_IngressVLANPriorityLAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_IngressVLANPriorityLAN1.Size = new System.Drawing.Size(64, 20);
          this.m_IngressVLANPriorityLAN1.TabIndex = 3;
          this.m_IngressVLANPriorityLAN1.Text = "0";
          this.m_IngressVLANPriorityLAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_IngressVLANPriorityLAN1.Value = 0;
          this.m_IngressVLANPriorityLAN1.ValueChanged += new System.EventHandler(this.VLANPriority_ValueChanged);
          // 
          // m_IngressVLANIdLAN1
          // 
          this.m_IngressVLANIdLAN1.FloatingDigits = 1;
          this.m_IngressVLANIdLAN1.Location = new System.Drawing.Point(154, 60);
          this.m_IngressVLANIdLAN1.MaxLength = 4;
          this.m_IngressVLANIdLAN1.Name = "m_IngressVLANIdLAN1";
          this.m_IngressVLANIdLAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_IngressVLANIdLAN1.Size = new System.Drawing.Size(64, 20);
          this.m_IngressVLANIdLAN1.TabIndex = 2;
          this.m_IngressVLANIdLAN1.Text = "0";
          this.m_IngressVLANIdLAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_IngressVLANIdLAN1.Value = 0;
          this.m_IngressVLANIdLAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // panel2
          // 
          this.panel2.Controls.Add(this.lblIngressMode);
          this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
          this.panel2.Location = new System.Drawing.Point(49, 6);
          this.panel2.Name = "panel2";
          this.panel2.Size = new System.Drawing.Size(244, 19);
          this.panel2.TabIndex = 2;
          // 
          // lblIngressMode
          // 
          this.lblIngressMode.Dock = System.Windows.Forms.DockStyle.Fill;
          this.lblIngressMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
          this.lblIngressMode.ForeColor = System.Drawing.Color.Blue;
          this.lblIngressMode.Location = new System.Drawing.Point(0, 0);
          this.lblIngressMode.Name = "lblIngressMode";
          this.lblIngressMode.Size = new System.Drawing.Size(244, 19);
          this.lblIngressMode.TabIndex = 1;
          this.lblIngressMode.Tag = "VLANIngressMode";
          this.lblIngressMode.Text = "Ingress Mode";
          this.lblIngressMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
          // 
          // pnLAN2Ingress
          // 
          this.pnLAN2Ingress.Controls.Add(this.m_IngressVLANPriorityLAN2);
          this.pnLAN2Ingress.Controls.Add(this.lblVLANIdLAN2);
          this.pnLAN2Ingress.Controls.Add(this.m_IngressVLANIdLAN2);
          this.pnLAN2Ingress.Controls.Add(this.lblVLANPriorityLAN2);
          this.pnLAN2Ingress.Controls.Add(this.cbIngressLAN2);
          this.pnLAN2Ingress.Dock = System.Windows.Forms.DockStyle.Fill;
          this.pnLAN2Ingress.Location = new System.Drawing.Point(49, 162);
          this.pnLAN2Ingress.Name = "pnLAN2Ingress";
          this.pnLAN2Ingress.Size = new System.Drawing.Size(244, 119);
          this.pnLAN2Ingress.TabIndex = 12;
          // 
          // m_IngressVLANPriorityLAN2
          // 
          this.m_IngressVLANPriorityLAN2.FloatingDigits = 1;
          this.m_IngressVLANPriorityLAN2.Location = new System.Drawing.Point(154, 90);
          this.m_IngressVLANPriorityLAN2.MaxLength = 1;
          this.m_IngressVLANPriorityLAN2.Name = "m_IngressVLANPriorityLAN2";
          this.m_IngressVLANPriorityLAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_IngressVLANPriorityLAN2.Size = new System.Drawing.Size(64, 20);
          this.m_IngressVLANPriorityLAN2.TabIndex = 15;
          this.m_IngressVLANPriorityLAN2.Text = "0";
          this.m_IngressVLANPriorityLAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_IngressVLANPriorityLAN2.Value = 0;
          this.m_IngressVLANPriorityLAN2.ValueChanged += new System.EventHandler(this.VLANPriority_ValueChanged);
          // 
          // m_IngressVLANIdLAN2
          // 
          this.m_IngressVLANIdLAN2.FloatingDigits = 1;
          this.m_IngressVLANIdLAN2.Location = new System.Drawing.Point(154, 64);
          this.m_IngressVLANIdLAN2.MaxLength = 4;
          this.m_IngressVLANIdLAN2.Name = "m_IngressVLANIdLAN2";
          this.m_IngressVLANIdLAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInt;
          this.m_IngressVLANIdLAN2.Size = new System.Drawing.Size(64, 20);
          this.m_IngressVLANIdLAN2.TabIndex = 14;
          this.m_IngressVLANIdLAN2.Text = "0";
          this.m_IngressVLANIdLAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
          this.m_IngressVLANIdLAN2.Value = 0;
          this.m_IngressVLANIdLAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
          // 
          // panelBottom
          // 
          this.panelBottom.Controls.Add(this.clNotify);
          this.panelBottom.Controls.Add(this.grProvider);
          this.panelBottom.Controls.Add(this.btSave);
          this.panelBottom.Controls.Add(this.btCancel);
          this.panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
          this.panelBottom.Location = new System.Drawing.Point(0, 433);
          this.panelBottom.Name = "panelBottom";
          this.panelBottom.Size = new System.Drawing.Size(635, 148);
          this.panelBottom.TabIndex = 42;
          // 
          // clNotify
          // 
          this.clNotify.AutoSize = true;
          this.clNotify.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
          this.clNotify.Image = ((System.Drawing.Image)(resources.GetObject("clNotify.Image")));
          this.clNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
          this.clNotify.Location = new System.Drawing.Point(322, 15);
          this.clNotify.Name = "clNotify";
          this.clNotify.Size = new System.Drawing.Size(121, 13);
          this.clNotify.TabIndex = 41;
          this.clNotify.Text = "                                      ";
          this.clNotify.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
          this.clNotify.TooltipText = "";
          // 
          // errorProvider1
          // 
          this.errorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
          this.errorProvider1.ContainerControl = this;
          // 
          // frmVLANConfiguration
          // 
          this.AcceptButton = this.btSave;
          this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
          this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
          this.CancelButton = this.btCancel;
          this.ClientSize = new System.Drawing.Size(635, 581);
          this.Controls.Add(this.panelBottom);
          this.Controls.Add(this.m_tablePanel);
          this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
          this.HelpButton = false;
          this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
          this.Name = "frmVLANConfiguration";
          this.ShowInTaskbar = false;
          this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
          this.Text = "VLAN Configuration";
          this.grProvider.ResumeLayout(false);
          this.grProvider.PerformLayout();
          this.m_tablePanel.ResumeLayout(false);
          this.pnLAN1Egress.ResumeLayout(false);
          this.pnLAN1Egress.PerformLayout();
          this.pnLAN2Egress.ResumeLayout(false);
          this.pnLAN2Egress.PerformLayout();
          this.pnSFPEgress.ResumeLayout(false);
          this.pnSFPEgress.PerformLayout();
          this.pnSFPIngress.ResumeLayout(false);
          this.pnSFPIngress.PerformLayout();
          this.pnSFP.ResumeLayout(false);
          this.panel3.ResumeLayout(false);
          this.pnLAN2.ResumeLayout(false);
          this.pnLAN1.ResumeLayout(false);
          this.pnLAN1Ingress.ResumeLayout(false);
          this.pnLAN1Ingress.PerformLayout();
          this.panel2.ResumeLayout(false);
          this.pnLAN2Ingress.ResumeLayout(false);
          this.pnLAN2Ingress.PerformLayout();
          this.panelBottom.ResumeLayout(false);
          this.panelBottom.PerformLayout();
          ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
          this.ResumeLayout(false);

      }


      #endregion


    #region Controls

    private System.ComponentModel.IContainer components = null;

    private WmuxCommonCS.NumericalTextBox m_IngressVLANPriorityLAN2;
    internal System.Windows.Forms.Label lblVLANPriorityLAN2;
    private WmuxCommonCS.NumericalTextBox m_IngressVLANIdLAN2;
    internal System.Windows.Forms.Label lblVLANIdLAN2;
    private WmuxCommonCS.NumericalTextBox m_EgressVID1LAN2;
    private WmuxCommonCS.NumericalTextBox m_EgressVID2LAN2;
    private WmuxCommonCS.NumericalTextBox m_EgressVID5LAN2;
    private WmuxCommonCS.NumericalTextBox m_EgressVID6LAN2;
    private WmuxCommonCS.NumericalTextBox m_EgressVID3LAN2;
    private WmuxCommonCS.NumericalTextBox m_EgressVID4LAN2;
    private WmuxCommonCS.NumericalTextBox m_EgressVID7LAN2;
    private WmuxCommonCS.NumericalTextBox m_EgressVID8LAN2;
    private WmuxCommonCS.NumericalTextBox m_providerPriority;
    internal System.Windows.Forms.Label lblProviderPriority;
    private WmuxCommonCS.NumericalTextBox m_providerId;
    internal System.Windows.Forms.Label lblProviderId;
    private System.Windows.Forms.Button btSave;
    private System.Windows.Forms.Button btCancel;
    private WmuxCommonCS.NumericalTextBox m_IngressVLANPriorityLAN1;
    internal System.Windows.Forms.Label lblVLANPriorityLAN1;
    internal System.Windows.Forms.Label lblVLANIdLAN1;
    private WmuxCommonCS.NumericalTextBox m_IngressVLANIdLAN1;
    private WmuxCommonCS.NumericalTextBox m_EgressVID1LAN1;
    private WmuxCommonCS.NumericalTextBox m_EgressVID2LAN1;
    private WmuxCommonCS.NumericalTextBox m_EgressVID8LAN1;
    private WmuxCommonCS.NumericalTextBox m_EgressVID5LAN1;
    private WmuxCommonCS.NumericalTextBox m_EgressVID7LAN1;
    private WmuxCommonCS.NumericalTextBox m_EgressVID4LAN1;
    private WmuxCommonCS.NumericalTextBox m_EgressVID6LAN1;
    private WmuxCommonCS.NumericalTextBox m_EgressVID3LAN1;
    private WmuxCommonCS.NumericalTextBox m_EgressVID1SFP;
    private WmuxCommonCS.NumericalTextBox m_EgressVID2SFP;
    private WmuxCommonCS.NumericalTextBox m_EgressVID8SFP;
    private WmuxCommonCS.NumericalTextBox m_EgressVID5SFP;
    private WmuxCommonCS.NumericalTextBox m_EgressVID7SFP;
    private WmuxCommonCS.NumericalTextBox m_EgressVID4SFP;
    private WmuxCommonCS.NumericalTextBox m_EgressVID6SFP;
    private WmuxCommonCS.NumericalTextBox m_EgressVID3SFP;
    private WmuxCommonCS.NumericalTextBox m_IngressVLANPrioritySFP;
    internal System.Windows.Forms.Label lblVLANPrioritySFP;
    internal System.Windows.Forms.Label lblVLANIdSFP;
    private WmuxCommonCS.NumericalTextBox m_IngressVLANIdSFP;
    private System.Windows.Forms.GroupBox grProvider;
    private System.Windows.Forms.ComboBox cbIngressLAN2;
    private System.Windows.Forms.ComboBox cbEgressLAN2;
    private System.Windows.Forms.ComboBox cbIngressLAN1;
    private System.Windows.Forms.ComboBox cbEgressLAN1;
    private System.Windows.Forms.ComboBox cbEgressSFP;
    private System.Windows.Forms.ComboBox cbIngressSFP;
    private System.Windows.Forms.TableLayoutPanel m_tablePanel;
    private System.Windows.Forms.Panel pnLAN1Ingress;
    private System.Windows.Forms.Panel panel2;
    private System.Windows.Forms.Label lblIngressMode;
    private System.Windows.Forms.Panel pnSFP;
    private System.Windows.Forms.Label lblSFP;
    private System.Windows.Forms.Panel pnLAN2;
    private System.Windows.Forms.Label lblLAN2;
    private System.Windows.Forms.Panel pnLAN1;
    private System.Windows.Forms.Label lblLAN1;
    private System.Windows.Forms.Panel panel3;
    private System.Windows.Forms.Label lblEgressMode;
    private System.Windows.Forms.Panel pnLAN1Egress;
    private System.Windows.Forms.Panel pnLAN2Egress;
    private System.Windows.Forms.Panel pnSFPEgress;
    private System.Windows.Forms.Panel pnSFPIngress;
    private System.Windows.Forms.Panel pnLAN2Ingress;
    internal System.Windows.Forms.Label lblVIDsEgressLAN1;
    internal System.Windows.Forms.Label lblVIDsEgressLAN2;
    internal System.Windows.Forms.Label lblVIDsEgressSFP;
    private System.Windows.Forms.Panel panelBottom;
    private WmuxCommonCS.CLabelNotify clNotify;
    private System.Windows.Forms.ErrorProvider errorProvider1;
    private System.Windows.Forms.ToolTip toolTip1;


    #endregion
   }
}
