namespace PelveTro.MainScreen.ViewModels
{
    #region Using Directives
    #endregion

    using LogoFX.ViewModels;
    using WmuxDALIntefaces;

    /// <summary>
    /// Class that is used as a View Model for Updates screen (E.g. preferences)
    /// </summary>
    public class UpdatesViewModel : ObjectViewModel<IUserDataLayer>
    {
        private IWebUpdatesManager _webManager;

        public UpdatesViewModel(IUserDataLayer dataLayer)
            : base(dataLayer)
        {
            // The updates manager is taken from the data layer once. Dispose clears it and then
            // releases it.
            _webManager = dataLayer.WebUpdatesMngr;
        }

        public IWebUpdatesManager ManagerModel
        {
            get
            {
                return _webManager;
            }
        }

        #region Overrides

        /// <summary>
        /// Releases unmanaged and - optionally - managed resources.
        /// </summary>
        public override void Dispose()
        {
            // The null check makes a second Dispose call harmless.
            if (_webManager != null)
            {
                _webManager.Clear();
                _webManager = null;
            }
            base.Dispose();
        }

        /// <summary>
        /// Gets the help ID (fake, to be Win8-like).
        /// </summary>
        /// <value>The help ID.</value>
        public string HelpID { get { return GetType().ToString(); } } 
        #endregion
    }
}
