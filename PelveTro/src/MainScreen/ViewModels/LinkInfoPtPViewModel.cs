/*
 * Link information view model for a point-to-point device. It supplies the link title labels and
 * exposes the BTS and CPE of the data access's PTP layer. Those two are looked up again on every
 * read. The constructor hands them to a clock-sync view model, which is kept in ClockSyncService.
 */
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;


namespace PelveTro.MainScreen.ViewModels
{
    public class LinkInfoPtPViewModel : ObjectViewModel<ILocalDevice>
    {
        #region Public Properties

        /// <summary>
        /// IdentificationTitle
        /// </summary>
        public string IdentificationTitle
        {
            get
            {
                return GlobalResource.genTxt_LinkID;
            }
        }
        public string IdentificationTitleName
        {
            get
            {
                // The link label followed by a colon.
                return GlobalResource.frmMDIMsg_Link + ":";
            }
        }

        /// <summary>
        /// Gets the model.
        /// </summary>
        /// <value>The bts.</value>
        public IBtsPtp Bts
        {
            get
            {
                // Returns null rather than failing when the data access or its PTP layer is
                // missing; the container is queried again at each step.
                if (IoC.Get<IDataAccess>() == null ||
                    IoC.Get<IDataAccess>().PtpDataLayer == null)
                    return null;
                return IoC.Get<IDataAccess>().PtpDataLayer.Bts; 
            }
        }
        public ICpePtp Cpe
        {
            get
            {
                if (IoC.Get<IDataAccess>() == null ||
                    IoC.Get<IDataAccess>().PtpDataLayer == null)
                    return null;
                return IoC.Get<IDataAccess>().PtpDataLayer.Cpe;
            }
        }

        #endregion

        #region Constructor
        public LinkInfoPtPViewModel(ILocalDevice device)
            : base(device)
        {
            // Bts and Cpe are read once here, so the clock-sync view model gets whatever they are
            // at construction, which may be null.
            ClockSyncService = new ClockSyncSrvPtPViewModel(Bts, Cpe);
        }

        #endregion

        /// <summary>
        ///   ClockSyncService should be of type object because of UI purposes
        /// </summary>
        public object ClockSyncService { get; protected set; }

        #region IHaveHelpId

        /// <summary>
        /// Gets the help ID.
        /// </summary>
        /// <value>
        /// The help ID.
        /// </value>
        public string HelpID
        {
            get
            {
                return GetType().ToString();
            }
        }

        #endregion

        }
}
