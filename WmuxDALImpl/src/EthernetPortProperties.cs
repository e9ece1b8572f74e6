/*
 * Holds a port's measured temperature, consumption and voltage as strings that start null. Only
 * this assembly can set them, and each setter raises a change notification.
 */
using LogoFX.Data;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
	internal class EthernetPortProperties : Model, IEthernetPortProperties
	{
        
		#region Fields

        private string _temperature;
        private string _consumption;
        private string _voltage;

        #endregion
        #region Implementation of IEthernetPortProperties
		/// <summary>
		/// Stored as text exactly as supplied; this class does no unit handling or number parsing.
		/// </summary>
		public string Temperature
        {
            get
            {
                return _temperature;
            }
            internal set
            {
                _temperature = value;
                NotifyOfPropertyChange(() => Temperature);
            }
        }

        public string Consumption
        {
            get
            {
                return _consumption;
            }
            internal set
            {
                _consumption = value;
                NotifyOfPropertyChange(() => Consumption);
            }
        }

        public string Voltage
        {
            get
            {
                return _voltage;
            }
            internal set
            {
                _voltage = value;
                NotifyOfPropertyChange(() => Voltage);
            }
        }

        #endregion
    }
}
