/*
 * Dialog that replaces a source ICpeRemote with another sector CPE through the IBts. The
 * candidates are CPEs in the Cnaf link state whose antenna alignment is not in progress; for a
 * source using extended or multiple resources, residential HSUs are also excluded. The user
 * selects a candidate and confirms, and a CpeReplacement operation carrying the source `CpeId` and
 * the target MAC is sent. The outcome is reported in a message box, and the dialog closes only on
 * success.
 */
using AntennaAlignment = WmuxDALIntefaces.AntennaAlignment;
using System.Collections.ObjectModel;
using System.Linq;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    internal class ReplaceCpeViewModel : Screen
    {
        private const string WINDOW_NAME = "HSU Replacement";
        private const string CONFIRM_MESSAGE = "Do you want to unregister source HSU and perform registration on chosen one.";
        private const string OPERATION_SUCCESS = "Device was replaced successfully.";
        private const string OPERATION_FAILED = "HSU Replacement is failed.";
        private const string CPE_REPLACE_TEXT = "Chose device to replace with.";
        private const string CPE_NO_ITEMS_TEXT = "There are no devices to replace with.";

        /// <summary>
        /// Used as a bit mask against the IBts read-only mode state; if any bit is shared,
        /// replacement is disabled.
        /// </summary>
        private const int AllReadOnlyStates = 121;

        private ICpeRemote m_sourceCpe;
        private ICpeRemote m_targetCpe;
        private readonly IBts m_bts;

        public ReplaceCpeViewModel(ICpeRemote cpe)
        {
            m_sourceCpe = cpe;
            m_bts = IoC.Get<IDataAccess>().Sector.Bts;
            AvailableCpesList = new ObservableCollection<ReplacementItem>();
            CreateUnregCpeList();
        }

        /// <summary>
        /// True only when a device is selected, it has an antenna of a valid type, and the IBts is
        /// in none of the masked read-only states.
        /// </summary>
        public bool IsApplyEnabled
        {
            get
            {
                if (SelectedDevice == null)
                {
                    return false;
                }

                if (SelectedDevice.Cpe is IHaveAntenna)
                {
                    if (((IHaveAntenna)SelectedDevice.Cpe).Antenna.AntennaType !=
                        GlobalConsts.eAntennaType.NotValid
                        && ((int)m_bts.ReadOnlyModeState & AllReadOnlyStates) == 0)
                    {
                        return true;
                    }
                    return false;
                }
                return false;
            }
        }
        public ObservableCollection<ReplacementItem> AvailableCpesList { get; set; }
        public ReplacementItem SelectedDevice { get; set; }

        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);
            // Also serves as the caption of every message box this dialog shows.
            DisplayName = WINDOW_NAME + " - " + m_sourceCpe.Name;
        }

        public System.Windows.Input.ICommand ReplaceCommand => 
            ActionCommand.When(() => IsApplyEnabled).Do(Apply);

        /// <summary>
        /// The candidate list can be rebuilt only while the IBts is accessible.
        /// </summary>
        public System.Windows.Input.ICommand RefreshCommand => 
            ActionCommand.When(() => m_bts.IsAccessible).Do(CreateUnregCpeList);

        public System.Windows.Input.ICommand CancelCommand =>
            ActionCommand.Do(() => TryClose());

        private bool ConfirmOperation
        {
            get
            {
                return MessageBoxViewModel.Show(
                    CONFIRM_MESSAGE,
                    DisplayName,
                    System.Windows.MessageBoxButton.OKCancel,
                    System.Windows.MessageBoxImage.Asterisk) == System.Windows.MessageBoxResult.OK;
            }
        }

        public string CpeReplaceText
        {
            get
            {
                return AvailableCpesList.Count > 0 ? CPE_REPLACE_TEXT : CPE_NO_ITEMS_TEXT;
            }
        }

        public string HelpID
        {
            get { return GetType().ToString(); }
        }

        /// <summary>
        /// The target is captured before the confirmation prompt. Success requires a non-null
        /// response with no error; a failure leaves the dialog open so another target can be tried.
        /// </summary>
        public void Apply()
        {
            m_targetCpe = SelectedDevice.Cpe;

            if (!ConfirmOperation)
                return;

            MainScreen.ViewModels.DeviceMonitorViewModelBase.SetOperation(m_bts, response =>
            {
                if (response != null && response.Error == null)
                {
                    MessageBoxViewModel.Show(
                    OPERATION_SUCCESS,
                    DisplayName,
                    System.Windows.MessageBoxButton.OK,
                    System.Windows.MessageBoxImage.None);
                    
                    TryClose();
                }
                else
                {
                    MessageBoxViewModel.Show(
                    OPERATION_FAILED,
                    DisplayName,
                    System.Windows.MessageBoxButton.OK,
                    System.Windows.MessageBoxImage.None);
                }

            },
            new BLConsts.CpeOperationCmd
            {
                Operation = GlobalConsts.CpeOperation.CpeReplacement,
                CpeId = m_sourceCpe.CpeId.ToString(),
                MacAddress = m_targetCpe.Product.MacAddress ?? string.Empty
            });
        }

        private void CreateUnregCpeList()
        {
            // Creates all the unregistered cpe list;
            var cpesList = IoC.Get<IDataAccess>().Sector.Cpes;
            System.Collections.Generic.List<ICpeRemote> unregCpesList;
            // A source with the Extended resource type, or with more than one downlink or uplink
            // resource (for example, DownLink 2), may be replaced only by non-residential HSUs.
            if (m_sourceCpe.HsuResourceType == BLConsts.HsuResourceTypes.Extended ||
                m_sourceCpe.NumOfResources.DownLink > 1 ||
                m_sourceCpe.NumOfResources.UpLink > 1)
            {
                unregCpesList =
                    cpesList.Where(item => item.LinkState == BLConsts.eCpeStates.Cnaf && IsAlignmentDone(item) && !GlobalMethods.IsResidentialHsu(item.MobilityTypeInCpe)).ToList();
            }
            else
            {
                unregCpesList =
                    cpesList.Where(item => item.LinkState == BLConsts.eCpeStates.Cnaf && IsAlignmentDone(item)).ToList();
            }

            // The bound collection is cleared and refilled in place, and the prompt text is
            // re-raised because it depends on the item count.
            AvailableCpesList.Clear();
            if (unregCpesList.Count > 0)
                unregCpesList.ForEach(a => AvailableCpesList.Add(new ReplacementItem(a)));
            NotifyOfPropertyChange(() => CpeReplaceText);
        }

        /// <summary>
        /// Accepts a raw value of -1 as well as None, Completed, Aborted and Skipped; every other
        /// alignment state excludes the CPE.
        /// </summary>
        private bool IsAlignmentDone(ICpeRemote cpe)
        {
            var alignmentState = cpe.Antenna.AntennaAlignmentState;
            return (int)alignmentState == -1 ||
                   alignmentState == WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.None ||
                   alignmentState == WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.Completed ||
                   alignmentState == WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.Aborted ||
                   alignmentState == WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses.Skipped;
        }
    }
}
