/*
 * Shows the About dialog. The constructor takes IRuntimeSettings from the Caliburn.Micro IoC
 * container and copies the manager name, version and build into bound properties. OK and Cancel
 * both just close the screen, and the link command opens a target built from the company name.
 */
using System;
using System.Diagnostics;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using BraveRo;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal class AboutViewModel : Screen
    {
        private string _version;
        private string _build;

        public AboutViewModel()
        {
            // Settings must be resolved first, because every following line and Navigate read from
            // it.
            Settings = IoC.Get<IRuntimeSettings>();

            DisplayName = GlobalResource.frmAboutMsg_About + " " + Settings.ManagerName;
            Version = Settings.Version;
            Build = Settings.Build;
        }

        public string Version
        {
            // Formatting happens on read, so a stored version of 2.1 displays as "Version: 2.1".
            get { return "Version: " + _version; }
            private set
            {
                _version = value;
                NotifyOfPropertyChange(() => Version);
            }
        }

        public string Build
        {
            // A stored build of 123 displays as "(Build 123)".
            get { return "(Build " + _build + ")"; }
            private set
            {
                _build = value;
                NotifyOfPropertyChange(() => Build);
            }
        }

        public IRuntimeSettings Settings { get; private set; }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand<object>
                    .When(a => true)
                    .Do(a => TryClose());
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand<object>
                    .When(a => true)
                    .Do(a => TryClose());
            }
        }

        public ICommand NavigateToLink
        {
            get
            {
                return ActionCommand<object>
                    .Do(a => Navigate());
            }
        }

        private void Navigate()
        {
            // The company name is passed through OemConverter with the "aboutLink" parameter, and
            // the text of the converted value is handed to Process.Start.
            Process.Start(new OemConverter().Convert(Settings.CompanyName, null, "aboutLink", null).ToString());
        }
    }
}
