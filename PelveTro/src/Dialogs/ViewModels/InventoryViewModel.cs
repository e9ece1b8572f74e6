/*
 * Shows read-only product inventory for one device. Assigning `InitialValues` takes the
 * ProductData model and fills every text property, replacing nulls with empty strings. The
 * hardware version text is then extended with the radio revision and, for one hardware version
 * with certain active antennas, a "+" suffix. Commands copy the serial or MAC to the clipboard and
 * open the licenses table dialog.
 */
using System;
using Caliburn.Micro;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    internal class InventoryViewModel : PageViewModel
    {
        /// <summary>
        /// `UpdateHwVersionString` compares against this value after the radio revision has been
        /// appended. The OLD_ANT_REV values are antenna first-field values that never receive the
        /// "+" suffix.
        /// </summary>
        private const string HW_VERSION_WITH_NO_GPS_SUPPORT = "3.1";
        private const string ACTIVE_ANTENNA_TITLE = "Active";
        private const string OLD_ANT_REV_1 = "0";
        private const string OLD_ANT_REV_2 = "2";
        private const string OLD_ANT_REV_3 = "32";
        private const string OLD_ANT_REV_4 = "33";

        private IProductDataMp m_initialValues;

        private string m_product;
        private string m_hwVersion;
        private string m_swVersion;
        private string m_ethMacAddress;
        private string m_serialNumber;
        private string m_aggregateCapacity;

        /// <summary>
        /// The dictionary must hold a ProductData entry of type IProductDataMp; the fields are
        /// filled as soon as the value is assigned.
        /// </summary>
        internal override System.Collections.Generic.Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                m_initialValues = (IProductDataMp)value[BLConsts.eConfigPages.ProductData];
                InitPageFields();
            }
        }

        public string Product
        {
            get
            {
                return m_product;
            }
            set
            {
                m_product = value;
                NotifyOfPropertyChange(() => Product);
            }
        }

        public string HwVersion
        {
            get
            {
                return m_hwVersion;
            }
            set
            {
                m_hwVersion = value;
                NotifyOfPropertyChange(() => HwVersion);
            }
        }

        public string SwVersion
        {
            get
            {
                return m_swVersion;
            }
            set
            {
                m_swVersion = value;
                NotifyOfPropertyChange(() => SwVersion);
            }
        }

        public string MacAddress
        {
            get { return m_ethMacAddress; }
            set
            {
                m_ethMacAddress = value;
                NotifyOfPropertyChange(() => MacAddress);
            }
        }

        /// <summary>
        /// The getter never returns blank text: an empty or whitespace serial shows the label hint,
        /// so the copy-serial command is always enabled.
        /// </summary>
        public string SerialNumber
        {
            get
            {
                if (string.IsNullOrWhiteSpace(m_serialNumber))
                    return "See product label";
                return m_serialNumber;
            }
            set
            {
                m_serialNumber = value;
                NotifyOfPropertyChange(() => SerialNumber);
            }
        }

        public string AggregateCapacity
        {
            get
            {
                return m_aggregateCapacity;
            }
            set
            {
                // The unit is appended on every set, so "500" reads back as "500 [Mbps]".
                // Assigning the read value back would add the unit twice.
                m_aggregateCapacity = value + " [Mbps]";
                NotifyOfPropertyChange(() => AggregateCapacity);
            }
        }

        /// <summary>
        /// Raises no change notification; it is read only while the hardware version text is built.
        /// </summary>
        public string RadioRevision { get; set; }

        public bool SfpSupported
        {
            get
            {
                return m_device.Support.SfpSupported && m_device.Product.SfpSupported;
            }
        }

        public bool LicensesTableSupported { get { return m_device.Support.LicensesTableSupported; } }

        /// <summary>
        /// Each of these properties builds a new command object on every read.
        /// </summary>
        public System.Windows.Input.ICommand CopySerialCommand => ActionCommand.When(() => !string.IsNullOrWhiteSpace(SerialNumber)).Do(() => SetClipboardData(SerialNumber));

        public System.Windows.Input.ICommand CopyMacAddressCommand => ActionCommand.When(() => !string.IsNullOrWhiteSpace(MacAddress)).Do(() => SetClipboardData(MacAddress));

        public System.Windows.Input.ICommand ShowLicenses => ActionCommand.Do(() => IoC.Get<IWindowManager>().ShowDialog(new LicensesTableViewModel(m_device), null));

        public InventoryViewModel(IDevice device)
            : base(device)
        {
            Name = "Inventory";
        }

        /// <summary>
        /// `RadioRevision` must be set before `UpdateHwVersionString` runs, because that method
        /// reads it.
        /// </summary>
        protected override void InitPageFields()
        {
            Product = m_initialValues.ProductName ?? string.Empty;
            HwVersion = m_initialValues.HwVersion ?? string.Empty;
            SwVersion = m_initialValues.SwVersion ?? string.Empty;
            MacAddress = m_initialValues.EthMacAddress ?? string.Empty;
            SerialNumber = m_initialValues.SerialNumber ?? string.Empty;
            AggregateCapacity = m_initialValues.AggregateCapacity ?? string.Empty;
            RadioRevision = m_initialValues.RadioRevision ?? string.Empty;
            UpdateHwVersionString();
        }

        /// <summary>
        /// Skipped for ULC products. A numeric version such as "3" with revision "1" becomes "3.1";
        /// non-numeric versions are left as they are. For example, with "3.1" and antenna text
        /// "Active 5.0.1", removing the title and spaces gives "5.0.1". Splitting that gives three
        /// parts whose first part, "5", is not an old revision, so the result is "3.1+".
        /// </summary>
        private void UpdateHwVersionString()
        {
            if (m_device.IsUlcProduct)
                return;

            int convertedValue;
            HwVersion = int.TryParse(HwVersion, out convertedValue)
                ? string.IsNullOrEmpty(RadioRevision) ? HwVersion : HwVersion + "." + RadioRevision
                : HwVersion;

            if (string.IsNullOrEmpty(m_initialValues.AntennaDescription))
                return;

            if (!HwVersion.Equals(HW_VERSION_WITH_NO_GPS_SUPPORT))
                return;

            if (!m_initialValues.AntennaDescription.Contains(ACTIVE_ANTENNA_TITLE))
                return;

            var antenna = m_initialValues.AntennaDescription.Replace(ACTIVE_ANTENNA_TITLE, "").Replace(" ", "").Split('.');

            // Fewer than three dot-separated parts, or an old antenna revision in the first part,
            // keeps the version without the suffix.
            if (antenna.Length < 3 ||
                antenna[0].Equals(OLD_ANT_REV_1) ||
                antenna[0].Equals(OLD_ANT_REV_2) ||
                antenna[0].Equals(OLD_ANT_REV_3) ||
                antenna[0].Equals(OLD_ANT_REV_4))
                return;

            HwVersion = string.Format("{0}+", HwVersion);
        }

        public void SetClipboardData(string dataToWrite)
        {
            // The clipboard is cleared before the new text is set.
            System.Windows.Clipboard.Clear();
            System.Windows.Clipboard.SetText(dataToWrite);
        }
    }
}
