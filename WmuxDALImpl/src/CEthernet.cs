/*
 * A bindable Ethernet configuration made of a port list and a WiFi power mode. Ports are created
 * on demand by index through GetOrCreatePort, which names each new port from a table whose LAN
 * entries UpdateLanPortsNames switches. Clone copies the configuration with each port cloned, and
 * Clear empties the ports and restores the default power mode.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name="CEthernet", Namespace="")]
    [KnownType(typeof(EthernetPort))]
    [KnownType(typeof(BLConsts.PpoeFiltering))]
    [KnownType(typeof(BLConsts.DhcpPpoeFiltering))]
    public class CEthernet : LogoFX.Data.Model, IEthernet
    {
        #region Properties

        /// <summary>
        /// These capability values can be set only inside this assembly, and they are not
        /// serialized.
        /// </summary>
        public bool GbeOduSupported { get; internal set; }
        public bool PoeSupported { get; internal set; }
        public int NumberOfPorts { get; internal set; }
        [DataMember]
        public IList<IEthernetPort> Ports { get; set; }
        public WiFiPowerModes WiFiPowerMode 
        { get { return _wiFiPowerMode; }
            set
            {
                _wiFiPowerMode = value;
                OnPropertyChanged(() => WiFiPowerMode);
            }
        }
        
        #endregion

        /// <summary>
        /// A name table indexed by port index, where index 0 has no name. Only indexes 0 to 3 can
        /// create new ports, since any other index is outside the table.
        /// </summary>
        protected string[] _hsuEthPortsNames = { "", "ODU", "LAN", "POE" };

        public CEthernet() 
        { 
            Ports = new List<IEthernetPort>();
            _wiFiPowerMode = WiFiPowerModes.Desired;
        }

        #region Interface implementations

        /// <summary>
        /// Each port is cloned into a new list. WiFiPowerMode goes through its setter, which
        /// notifies on the new instance.
        /// </summary>
        public virtual IEthernet Clone()
        {
            var clone = new CEthernet
            {
                GbeOduSupported = this.GbeOduSupported,
                PoeSupported = this.PoeSupported,
                NumberOfPorts = this.NumberOfPorts,
                Ports = Ports.Select(port => port.Clone()).ToList(),
                WiFiPowerMode = this.WiFiPowerMode,
            };

            return clone;
        }

        /// <summary>
        /// Returns the existing port with this index, or creates, names and adds one. For example,
        /// index 2 on an empty list after UpdateLanPortsNames(true) creates "LAN2". An existing
        /// port that is not an EthernetPort comes back as null.
        /// </summary>
        internal EthernetPort GetOrCreatePort(int index)
        {
            EthernetPort ethPort;
            if (Ports.Any(a=>a.PortIndex == index))
            {
                ethPort = Ports.First(a => a.PortIndex == index) as EthernetPort;       
            }
            else
            {
                ethPort = new EthernetPort(_hsuEthPortsNames[index], index);
                Ports.Add(ethPort);
            }
            return ethPort;
        }

        /// <summary>
        /// Ports created before this call keep their old names, so it must run before
        /// GetOrCreatePort for the new names to apply.
        /// </summary>
        internal void UpdateLanPortsNames(bool isLan2Supported)
        {
            _hsuEthPortsNames = isLan2Supported ? new[] { "", "LAN1", "LAN2", "POE" } : new[] { "", "ODU", "LAN", "POE" };
        }

        #endregion

        /// <summary>
        /// Raises the WiFiPowerMode notification without changing the value. This is useful after
        /// Clear, which writes the field directly.
        /// </summary>
        internal void NotifyWiFiPowerMode()
        {
            OnPropertyChanged(() => WiFiPowerMode);
        }

        /// <summary>
        /// Clears the port list and resets the power mode by writing the field directly, so no
        /// notification fires. The port name table is not reset.
        /// </summary>
        internal virtual void Clear()
        {
            if (Ports != null) Ports.Clear();

            _wiFiPowerMode = WiFiPowerModes.Desired;
        }

        private WiFiPowerModes _wiFiPowerMode;
    }
}
