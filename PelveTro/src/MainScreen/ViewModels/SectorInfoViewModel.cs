/*
 * Presents a base station sector's details. The constructor builds a clock sync service view model
 * and marks time slot allocation as required only for TDD sectors. The allocation view model
 * itself is created later, when CreateSectorAllocation is called.
 */
using WmuxDALIntefaces;
using LogoFX.ViewModels;
using System.Windows;

using System.Linq.Expressions;
using WmuxCommonCS;

namespace PelveTro.MainScreen.ViewModels
{
    public class SectorInfoViewModel : ObjectViewModel<IBtsSector>
    {
        private readonly IBtsSector _btsSector;


        public SectorInfoViewModel(IBtsSector device)
            : base(device)
        {
            _btsSector = device;
            ClockSyncService = new ClockSyncSrvViewModel(device);
            IsTimeSlotAllocationRequired = _btsSector.HbsType == HbsOperationType.TDD;
        }

        public SectorAllocationViewModel TimeSlotAllocation { get; protected set; }
        /// <summary>
        /// Typed as object, so derived classes can assign a different service view model through
        /// the protected setter.
        /// </summary>
        public object ClockSyncService { get; protected set; }

        public bool IsTimeSlotAllocationRequired { get; set; }

        public string IdentificationTitle
        {
            get { return GlobalResource.genTxtSectorId; }
        }

        public string IdentificationTitleName
        {
            get { return GlobalResource.SectorTxt + ":"; }
        }

        public string HelpID
        {
            get { return GetType().ToString(); }
        }

        /// <summary>
        /// TimeSlotAllocation stays null until this runs; each call replaces it, picking the
        /// resources view model for Gen4 sectors and the time slots one otherwise, then notifies
        /// bound views.
        /// </summary>
        public void CreateSectorAllocation()
        {
            if (_btsSector.Support.Gen4Supported)
            {
                TimeSlotAllocation = new SectorAllocationResourcesViewModel(_btsSector);
            }
            else
            {
                TimeSlotAllocation = new SectorAllocationtimeSlotsViewModel(_btsSector);
            }
            NotifyOfPropertyChange(() => TimeSlotAllocation);
        }
    }
}
