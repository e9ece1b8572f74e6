/*
 * Dialog screen that takes its title and message from resources when activated and hands links to
 * Process.Start. OK opens the constructor's link, then closes the screen.
 */
namespace WmuxLogin.Shell.ViewModels
{
    #region Using Directives

    using System.Windows.Input;
    using Caliburn.Micro;
    using LogoFX.Infra;
    using WmuxCommonCS;

    using WmuxLogin.Annotations;

    #endregion

    public class UnsupportedVersionViewModel : Screen
    {
        public UnsupportedVersionViewModel([NotNull] string linkAddress)
        {
            LinkAddress = linkAddress;
        }

        public ICommand NavigateToLinkCommand
        {
            get
            {
                // A new command is built on each read of this property, and the URL comes from the
                // command parameter, not from LinkAddress.
                return ActionCommand<string>.Do(url =>
                {
                    Navigate(url);
                });
            }
        }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand<object>.Do(a =>
                {
                    closeForm();
                });
            }
        }

        /// <summary>
        /// Launch errors are only logged, so TryClose(true) runs either way and the screen always
        /// closes with a true result.
        /// </summary>
        private void closeForm()
        {
            try
            {
                System.Diagnostics.Process.Start(LinkAddress);
            }
            catch (System.Exception ex)
            {
                ErrorLogger.AddToLog(ex.Message);
            }
            TryClose(true);
        }

        public string MessageText { get; private set; }

        public string LinkAddress { get; private set; }

        protected override void OnActivate()
        {
            DisplayName = GlobalResource.UnsupportedVersion;
            MessageText = GlobalResource.UnsupportedVersionMessage;
            // MessageText's auto-property setter raises no change event, so bindings are notified
            // here.
            NotifyOfPropertyChange(() => MessageText);
        }

        private void Navigate(string url)
        {
            System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo(url));
        }
    }
}
