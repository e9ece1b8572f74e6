/*
 * Supplies the text and summary values shown on the finish page of a device wizard. The page name
 * is fixed to "Finish" at construction. Four string properties hold the sector ID, channel,
 * channel bandwidth and antenna type, and each raises change notification so a bound view
 * refreshes. The remaining properties are read-only and are computed again on every read. The
 * labels switch between link and sector wording depending on whether Model is an IBtsPtp, and the
 * channel label picks MHz or GHz units from the device's product.
 */
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    internal class FinishViewModel : PageViewModel
    {
        #region Constructor
        public FinishViewModel(IDevice device)
            : base(device)
        {
            Name = "Finish";
        }
        #endregion Constructor
        #region Backing Fields

        private string m_sectorId;
        private string m_channel;
        private string m_channelBw;
        private string m_antennaType;
        #endregion
        #region Properties
        public string SectorId
        {
            get { return m_sectorId; }
            set
            {
                m_sectorId = value;
                NotifyOfPropertyChange(() => SectorId);
            }
        }
        public string Channel
        {
            get { return m_channel; }
            set
            {
                m_channel = value;
                NotifyOfPropertyChange(() => Channel);
            }
        }
        public string ChannelBw
        {
            get { return m_channelBw; }
            set
            {
                m_channelBw = value;
                NotifyOfPropertyChange(() => ChannelBw);
            }
        }
        public string AntennaType
        {
            get { return m_antennaType; }
            set
            {
                m_antennaType = value;
                NotifyOfPropertyChange(() => AntennaType);
            }
        }
        public string ChannelText
        {
            // Casts the device's Product to IProduct, so a product of another type throws here.
            // IsHighResolution true selects MHz units and false selects GHz, and the chosen unit
            // is inserted into the genFrequencyLbl format.
            get { return string.Format(GlobalResource.genFrequencyLbl, (((IProduct)m_device.Product).IsHighResolution ? GlobalResource.genTxtMHzUnits : GlobalResource.genTxtGHzUnits)); }
        }
        
        public string TitleForId
        {
            get
            {
                // An IBtsPtp model gets the link ID label; any other model, including null, gets
                // the sector ID label.
                return Model is IBtsPtp  ? GlobalResource.genTxt_LinkID : GlobalResource.genTxtSectorId;
            }
        }

        public string HeaderText
        {
            get
            {
                // Header, body and final text all follow one pattern: the same resource format is
                // filled with the PtP name for an IBtsPtp model and with the literal "HBS"
                // otherwise.
                return Model is IBtsPtp  ? string.Format(GlobalResource.ActivationWizardTitle_3,GlobalResource.PtPHbsName) : string.Format( GlobalResource.ActivationWizardTitle_3, "HBS");
            }
        }

        public string BodyText
        {
            get
            {
                return Model is IBtsPtp ? string.Format(GlobalResource.ActivationWizardTitle_4,GlobalResource.PtPHbsName) : string.Format(GlobalResource.ActivationWizardTitle_4, "HBS");
            }
        }

        public string FinalText
        {
            get
            {
                return Model is IBtsPtp ? string.Format(GlobalResource.ActivationWizardTitle_5, GlobalResource.PtPHbsName) : string.Format(GlobalResource.ActivationWizardTitle_5, "HBS");
            }
        }

        #endregion Properties	
    }
}
