using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.Pages.ViewModels
{
    /// <summary>
    /// The page after the login: work on a server project (its code is entered on ProjectPage, or
    /// the last project is opened again) or in manual mode, without working orders.
    /// </summary>
    public class FtaModeSelectionScreenViewModel : ObjectViewModel
    {
        private readonly IFtaProcessController _controller;

        public FtaModeSelectionScreenViewModel()
        {
            _controller = IoC.Get<IDataAccess>().FtaController;
            SharedData = IoC.Get<IFtaSharedDataService>();
            ProjectPage = new ConfigureConnectionToServerViewModel();
        }

        public IFtaSharedDataService SharedData { get; private set; }

        public ConfigureConnectionToServerViewModel ProjectPage { get; private set; }

        public bool IsLastProjectKnown
        {
            get { return SharedData.ProjectId > 0; }
        }

        public ICommand OpenLastProjectCommand
        {
            get { return ActionCommand.When(() => IsLastProjectKnown).Do(OpenLastProject); }
        }

        public ICommand ManualModeCommand
        {
            get { return ActionCommand.Do(() => _controller.ManualModeSelected()); }
        }

        public void OpenLastProject()
        {
            _controller.OpenProject();
        }
    }
}
