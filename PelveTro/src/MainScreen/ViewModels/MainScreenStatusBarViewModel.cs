namespace PelveTro.MainScreen.ViewModels
{
    #region Using Directives
    #endregion

    using Caliburn.Micro;
    using LogoFX.ViewModels;
    using WmuxDALIntefaces;

    /// <summary>
    /// Class that is used as a View Model for Master screen status bar
    /// </summary> 
    public class MainScreenStatusBarViewModel : ObjectViewModel<IDevice>
    {
        /// <summary>
        /// Exposes the runtime settings so the status bar view can bind to them.
        /// </summary>
        public IRuntimeSettings Settings { get { return _settings; } }

        private readonly IRuntimeSettings _settings;

        #region Constructors

        public MainScreenStatusBarViewModel(IDevice device) : base(device)
        {            
            // Settings are resolved once, at construction.
            _settings = IoC.Get<IRuntimeSettings>();
        }
        #endregion

        #region Implementation of ICurrentScreen

        /// <summary>
        /// Gets the help ID (fake, to be Win8-like).
        /// </summary>
        /// <value>The help ID.</value>
        public string HelpID { get { return GetType().ToString(); } }

       
        #endregion
    }
}
