/*
 * Backs an Ethernet configuration page. The page keeps an aging time and a list of port copies,
 * and compares them with a snapshot of the device's values. The InitialValues setter stores that
 * snapshot and calls InitPageFields, which fills the editable fields from it. IsPageDirty reports
 * edits, and SetDirtyAttributes queues only the changed attributes, sends one SetEthernetData
 * request and, on success, calls UpdateInitialValues so the snapshot matches what was written. The
 * snapshot must be set before IsPageDirty or AddDirtyValuestToSetList runs, since both dereference
 * it.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Controls;

using WmuxCommonCS;

using WmuxDALIntefaces;

using LogoFX.Async;
using LogoFX.Infra;

namespace PelveTro.Dialogs.ViewModels
{
    public class EthernetBtsViewModelBase : PageViewModel
    {
        #region Constants
        /// <summary>
        /// These bounds are copied into MinAgingTime and MaxAgingTime by the constructor; the
        /// CurrentAgingTime setter does not check values against them.
        /// </summary>
        protected const int MIN_AGING_TIME = 1;
        protected const int MAX_AGINGTIME = 1048575;
        #endregion

        #region Properties

        public int MinAgingTime { get; set; }
        public int MaxAgingTime { get; set; }

        protected int m_currentAgingTime;
        public int CurrentAgingTime
        {
            get
            {
                return m_currentAgingTime;
            }
            set
            {
                m_currentAgingTime = value;
                NotifyOfPropertyChange(() => CurrentAgingTime);
            }
        }

        /// <summary>
        /// Snapshot the edits are compared against; null until the subclass's InitialValues setter
        /// receives an IEthernetBts.
        /// </summary>
        protected IEthernetBts m_initialValues;

        protected EthernetPortsViewModel m_ethernetPortsData;
        public EthernetPortsViewModel EthernetPortsData
        {
            get
            {
                return m_ethernetPortsData;
            }
            set
            {
                // Returning on the same reference avoids a redundant change notification when
                // InitPageFields reassigns the existing instance.
                if (m_ethernetPortsData == value)
                {
                    return;
                }
                    
                m_ethernetPortsData = value;
                NotifyOfPropertyChange(() => EthernetPortsData);
            }
        }

        public ObservableCollection<IEthernetPort> EthernetPorts { get; set; }
        #endregion

        #region Ctor

        public EthernetBtsViewModelBase(IDevice device) : base(device)
        {
            Name = "Ethernet";
            MinAgingTime = MIN_AGING_TIME;
            MaxAgingTime = MAX_AGINGTIME;
        }
        #endregion

        #region Set data request

        /// <summary>
        /// Queues first and sends second, so the SetEthernetData request carries every attribute
        /// AddDirtyValuestToSetList found changed; callback receives the response in every case.
        /// </summary>
        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            AddDirtyValuestToSetList();
            
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.SetEthernetData,
               (AsyncResponceEventArgs<IUIResponse> e) =>
                {
                    // On a null response or an error the snapshot is left as is, so the page stays
                    // dirty and a retry queues the same changes again.
                    if(e != null && e.Error == null)
                    {
                        UpdateInitialValues();
                    }
                    
                    callback(e);
                });
        }
        #endregion
    }

    internal class EthernetPtPViewModel : EthernetBtsViewModelBase
    {
        #region Initial Value Update

        /// <summary>
        /// Only ports whose PortIndex exists in the snapshot are compared, by Equals; an edited
        /// port with no matching index never makes the page dirty.
        /// </summary>
        internal override bool IsPageDirty
        {
            get
            {
                if (m_currentAgingTime != m_initialValues.AgingTime)
                {
                    return true;
                }

                if (EthernetPorts.Any(a => m_initialValues.Ports.Any(b =>
                    b.PortIndex.Equals(a.PortIndex) && !b.Equals(a))))
                {
                    return true;
                }
                return false;
            }
        }


        internal override System.Collections.Generic.Dictionary<BLConsts.eConfigPages, LogoFX.Data.IModel> InitialValues
        {
            set
            {
                // A missing key or a value of another type leaves the previous snapshot and page
                // fields untouched.
                if (!value.ContainsKey(BLConsts.eConfigPages.EthernetPage))
                {
                    return;
                }

                IEthernetBts newValue = value[BLConsts.eConfigPages.EthernetPage] as IEthernetBts;

                if (newValue == null)
                {
                    return;
                }

                m_initialValues = newValue;
                InitPageFields();
            }
        }
        #endregion


        #region Ctor

        public EthernetPtPViewModel(IDevice device) : base(device)
        {
            
        }
        #endregion

        /// <summary>
        /// Clearing and refilling the existing collection keeps the same instance that
        /// EthernetPortsViewModel was built with; the ports view model is created once and only
        /// refreshed after that.
        /// </summary>
        protected override void InitPageFields()
        {
            CurrentAgingTime = m_initialValues.AgingTime;

            if (EthernetPorts != null)
            {
                EthernetPorts.Clear();
            }
            else
            {
                EthernetPorts = new ObservableCollection<IEthernetPort>();
            }
            
            // The page edits Clone() copies, so m_initialValues.Ports keeps the original values
            // for dirtiness checks.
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

        /// <summary>
        /// Differences in a port other than DesiredState mark the page dirty but queue nothing
        /// here.
        /// </summary>
        protected override void AddDirtyValuestToSetList()
        {
            if (m_currentAgingTime != m_initialValues.AgingTime)
            {
                m_device.SetAttributeData(MibAttributes.BtsAgingTime, m_currentAgingTime);               
            }
            var changedPort =
                EthernetPorts.Where(
                    a => m_initialValues.Ports.Any(b => b.PortIndex.Equals(a.PortIndex) && !b.Equals(a)));
            foreach (IEthernetPort port in changedPort)
            {
                // First cannot fail here because changedPort only contains ports with a matching
                // index; e.g. port 2 changed from its initial state queues PortAdminStatus with
                // (int)DesiredState for index 2.
                if (m_initialValues.Ports.First(a => a.PortIndex == port.PortIndex).DesiredState != port.DesiredState)
                {
                    m_device.SetAttributeData(MibAttributes.PortAdminStatus, (int)port.DesiredState, port.PortIndex);
                }
            }
        }

        #region Initial Value Update

        /// <summary>
        /// Cloning again keeps the new snapshot separate from the collection the user goes on
        /// editing.
        /// </summary>
        internal override void UpdateInitialValues()
        {
            m_initialValues.AgingTime = m_currentAgingTime;

            m_initialValues.Ports = EthernetPorts.Select(port => port.Clone()).ToList();
        }
        #endregion
    }
}
