using System;
using System.Windows;
using System.Windows.Controls;
using System.Reflection;
using RennoVex.Core;
using System.Windows.Threading;
using WmuxCommonCS;
using LogoFX.Infra.MarkupExtensions;
using System.Configuration;
using System.Diagnostics;
using LogoFX.Localization;
using System.Resources;
using System.Drawing;

namespace WmuxLogin
{
    public class App : Application
    {
        private bool _contentLoaded;

        public App()
        {
            InitializeComponent();
        }

        public System.Collections.IDictionary Props
        {
            get
            {
                if (Properties["PersistentProps"] == null)
                {
                    Properties["PersistentProps"] = new DynamicObjectTable();
                }
                return (System.Collections.IDictionary)Properties["PersistentProps"];
            }
        }

        protected override void OnStartup(StartupEventArgs e)
        {
            var curAsembName = Assembly.GetExecutingAssembly().GetName().Name;

            var brand = curAsembName.Replace("Manager", "");

            var splashScreen = new SplashScreen(Assembly.Load("BraveRo"), "Resources/Images/" + brand + "_splash.png");
            splashScreen.Show(true);

            if (!GlobalMethods.SetManagerNames(brand))
            {
                BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(GlobalResource.modApplicationMsg_StandAloneApp, curAsembName, MessageBoxButton.OK, MessageBoxImage.Warning);
                Current.Shutdown();
                return;
            }

            ToolTipService.ShowDurationProperty.OverrideMetadata(
                typeof(DependencyObject), new FrameworkPropertyMetadata(Int32.MaxValue));

            FindResource("PelveTroBootstrapper");

            base.OnStartup(e);
        }

        static void ProtectConfiguration()
        {
            // Get the current configuration file.
            Configuration config = ConfigurationManager.
                OpenExeConfiguration(ConfigurationUserLevel.None);

            // Define the RSA provider name.
            String provider = "RsaProtectedConfigurationProvider";

            // Get the section to protect.
            ConfigurationSection appSettings = config.AppSettings;

            if (appSettings != null)
            {
                if (!appSettings.SectionInformation.IsProtected)
                {
                    if (!appSettings.ElementInformation.IsLocked)
                    {
                        // Protect the section.
                        appSettings.SectionInformation.ProtectSection(provider);
                        appSettings.SectionInformation.ForceSave = true;

                        // Save the current configuration.
                        config.Save(ConfigurationSaveMode.Full);
                    }
                    else
                    {
                        Console.WriteLine("Can't protect, section {0} is locked",
                             appSettings.SectionInformation.Name);
                    }
                }
                else
                {
                    Console.WriteLine("Section {0} is already protected by {1}",
                         appSettings.SectionInformation.Name,
                         appSettings.SectionInformation.ProtectionProvider.Name);
                }
            }
            else
            {
                Console.WriteLine("Can't get the section {0}", appSettings.SectionInformation.Name);
            }
        }

        /// <summary>
        /// InitializeComponent
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")]
        public void InitializeComponent()
        {
            if (_contentLoaded)
            {
                return;
            }
            _contentLoaded = true;
            // app.xaml is compiled into this executable, whose name is the brand's (<Brand>Manager, see WmuxLogin.csproj).
            System.Uri resourceLocater = new System.Uri("/" + typeof(App).Assembly.GetName().Name + ";component/app.xaml", System.UriKind.Relative);

            System.Windows.Application.LoadComponent(this, resourceLocater);
        }

        /// <summary>
        /// Application Entry Point.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")]
        [System.STAThreadAttribute()]
        public static void Main()
        {
            var app = new App();
            app.InitializeComponent();
            app.Run();
        }
    }
}
