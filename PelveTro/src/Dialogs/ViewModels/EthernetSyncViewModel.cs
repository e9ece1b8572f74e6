/*
 * Presents the Ethernet port list of a sync BTS page and writes back only port admin state
 * changes. The InitialValues setter keeps the IEthernetBts model and rebuilds EthernetPorts from
 * it; IsPageDirty and AddDirtyValuestToSetList match edited ports to stored ones by PortIndex, and
 * UpdateInitialValues copies the edited ports back as the new baseline.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALCommon;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using System.Collections.ObjectModel;
using LogoFX.Async;
using LogoFX.Data;

namespace PelveTro.Dialogs.ViewModels
{
    class EthernetSyncViewModel : EthernetBtsViewModelBase
    {
        #region Overrides
        internal override bool IsPageDirty
        {
            get
            {
                // Before any initial values arrive the page is never dirty.
                if (m_initialValues == null) return false;

                // A port counts as changed only if an initial port with the same PortIndex exists
                // and differs by Equals; ports with no match are ignored, and the whole test is
                // skipped without asymmetric support.
                if (m_device.Support.AsymmetricSupported && EthernetPorts.Any(a => m_initialValues.Ports.Any(b => b.PortIndex.Equals(a.PortIndex) && !b.Equals(a))))
                {
                    return true;
                }

                return false;
            }
        }

        internal override Dictionary<eConfigPages, IModel> InitialValues
        {
            set
            {
                if (!value.ContainsKey(eConfigPages.Ethernet_Link)) return;
                IEthernetBts page = value[eConfigPages.Ethernet_Link] as IEthernetBts;
                if (page == null) return;
                m_initialValues = page;
                InitPageFields();
            }
        }
        #endregion

        public bool EthernetPortsVisibility
        {
            get { return m_device.Support.AsymmetricSupported; }
        }

        public bool IsNotSyncDevice
        {
            get { return false; }
        }
        
        public EthernetSyncViewModel(IDevice device)
            : base(device)
        {
        }

        /// <summary>
        /// Copies init values to the UI fields
        /// </summary>
        protected override void InitPageFields()
        {
            if (EthernetPorts != null)
            {
                EthernetPorts.Clear();
            }
            else
            {
                EthernetPorts = new ObservableCollection<IEthernetPort>();
            }
            // Ports are added as Clone() results rather than the initial objects, so IsPageDirty
            // compares two separate lists.
            EthernetPorts.AddRange(m_initialValues.Ports.Select(port => port.Clone()).ToList());
            if (EthernetPortsData == null)
            {
                EthernetPortsData = new EthernetPortsViewModel(EthernetPorts, m_device);
            }
            else
            {
                EthernetPortsData.UpdateInternalData(EthernetPorts);
            }
        }

        protected override void AddDirtyValuestToSetList()
        {
            foreach (IEthernetPort port in EthernetPorts.Where(a => m_initialValues.Ports.Any(b => b.PortIndex.Equals(a.PortIndex) && !b.Equals(a))))
            {
                // Only DesiredState is written; a port that differs in any other field makes the
                // page dirty but sends no attribute.
                if (m_initialValues.Ports.First(a => a.PortIndex == port.PortIndex).DesiredState != port.DesiredState)
                {
                    m_device.SetAttributeData(MibAttributes.PortAdminStatus, (int)port.DesiredState,port.PortIndex);
                }
            }
        }

        internal override void UpdateInitialValues()
        {
            if (m_device.Support.AsymmetricSupported)
            {
                // Without asymmetric support the baseline stays as it was, matching IsPageDirty,
                // which ignores ports in that case.
                m_initialValues.Ports = EthernetPorts.Select(port => port.Clone()).ToList();
            }
        }
    }
}
