/*
 * Backs the site survey configuration page with a snapshot-and-revert scheme on the config helper.
 * The constructor loads the settings and takes a snapshot. Saving takes a new snapshot before
 * closing, while plain closing reverts to the last snapshot, so an unsaved reset to defaults is
 * undone on close.
 */
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.Surveyor.ViewModels
{
    public class SiteSurveyConfigPageViewModel : ObjectViewModel
    {
        private readonly SiteSurveyPageViewModel _parent;


        /// <summary>
        /// Computed once at construction, so later changes to the resolution or multipoint flags do
        /// not update it.
        /// </summary>
        public bool IsFreqRangeAllowed { get; private set; }

        public IFtaConfigHelper ConfigHelper { get; private set; }
        public IFtaProcessController FtaProcessController { get; private set; }

        public IFtaSharedDataService SharedData { get; private set; }

        /// <summary>
        /// Each read creates a new command that wraps the private handler.
        /// </summary>
        public ICommand ResetToRplannerCommand
        {
            get { return ActionCommand.Do(ResetToRplanner); }
        }

        public ICommand SaveAndCloseCommand
        {
            get { return ActionCommand.Do(SaveAndClose); }
        }

        public ICommand CloseCommand
        {
            get { return ActionCommand.Do(CloseConfigScreen); }
        }

        public SiteSurveyConfigPageViewModel(SiteSurveyPageViewModel parent)
        {
            _parent = parent;

            ConfigHelper = IoC.Get<IDataAccess>().FtaController.ConfigHelper;
            FtaProcessController = IoC.Get<IDataAccess>().FtaController;
            SharedData = IoC.Get<IFtaSharedDataService>();

            ConfigHelper.InitInternalData();
            ConfigHelper.CreateRevertableData();
            
            IsFreqRangeAllowed = ConfigHelper.IsHighResolution || ConfigHelper.IsMultipointTest;
        }

        private void ResetToRplanner()
        {
            // Neither closes the page nor takes a snapshot; the defaults stay pending until saved.
            ConfigHelper.ResetDefaults();
            ConfigHelper.InitInternalData();
        }

        private void CloseConfigScreen()
        {
            ConfigHelper.RevertLastChanges();
             _parent.CloseConfiguration();
        }

        private void SaveAndClose()
        {
            ConfigHelper.CreateRevertableData();
            _parent.CloseConfiguration();
        }
    }
}
