using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.AntAlignment.ViewModels
{
    /// <summary>
    /// The alignment page: the aims of the alignment element (one view model each, new ones added
    /// when the element reports them), the unit's data table and the commands that drive the
    /// element: start, restart, antenna locked, next aim, stop and finish. A finished alignment goes
    /// on to the post-alignment page (site survey or commissioning).
    /// </summary>
    public class AlignmentProcessViewModel : ObjectViewModel
    {
        public AlignmentProcessViewModel()
        {
            AlignmentElement = IoC.Get<IDataAccess>().DataLayer.AntAlignmnetElement;
            InfoTable = new InfoTableViewModel();
            Aims = new ObservableCollection<AlignmentAimViewModel>(
                AlignmentElement.AimingElementsCollection.Select(a => new AlignmentAimViewModel(a)));
            AlignmentElement.AddElementRequired += OnAddElementRequired;
        }

        public IAntennaAlignmentElement AlignmentElement { get; private set; }
        public InfoTableViewModel InfoTable { get; private set; }
        public ObservableCollection<AlignmentAimViewModel> Aims { get; private set; }

        public ICommand StartAlignmentCommand
        {
            get { return ActionCommand.Do(() => AlignmentElement.StartAlignmentProcess()); }
        }

        public ICommand RestartAlignmentCommand
        {
            get { return ActionCommand.Do(() => AlignmentElement.ReStartAlignmentProcess()); }
        }

        public ICommand AntennaLockedCommand
        {
            get { return ActionCommand.Do(() => AlignmentElement.ContinueToLastMeasuring()); }
        }

        public ICommand NextAimCommand
        {
            get { return ActionCommand.Do(() => AlignmentElement.ResetNextElement()); }
        }

        public ICommand StopCommand
        {
            get { return ActionCommand.Do(() => AlignmentElement.StopProcess()); }
        }

        public ICommand FinishAlignmentCommand
        {
            get { return ActionCommand.Do(FinishAlignment); }
        }

        public void FinishAlignment()
        {
            AlignmentElement.FinishAlignmentProcess(succeeded =>
            {
                if (!succeeded)
                {
                    return;
                }
                IoC.Get<IDataAccess>().FtaController.FinishTest();
                IoC.Get<IFtaSharedDataService>().ScreenManager.ActivatePostAlignmentView();
            });
        }

        /// <summary>
        /// The element has already put the new aim into its collection; its view model goes to the
        /// same place in Aims.
        /// </summary>
        private void OnAddElementRequired(IAimingElement aim)
        {
            Dispatch.OnUiThread(() =>
            {
                var index = AlignmentElement.AimingElementsCollection.IndexOf(aim);
                var viewModel = new AlignmentAimViewModel(aim);
                if (index < 0 || index > Aims.Count)
                {
                    Aims.Add(viewModel);
                }
                else
                {
                    Aims.Insert(index, viewModel);
                }
            });
        }

        public override void Dispose()
        {
            AlignmentElement.AddElementRequired -= OnAddElementRequired;
            base.Dispose();
        }
    }
}
