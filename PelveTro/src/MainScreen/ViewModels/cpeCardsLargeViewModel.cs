/*
 * Holds a device and runtime settings for the large CPE card view, plus the sector's base station
 * when the data layer is a sector.
 */
using Caliburn.Micro;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public class CpeCardsLargeViewModel
    {
        public CpeCardsLargeViewModel(IDevice model, IRuntimeSettings settings)
        {
            // When the data layer is not a sector, Bts stays null.
            if (IoC.Get<IDataAccess>().DataLayer is ISector)
            {
                Bts = IoC.Get<IDataAccess>().Sector.Bts;
            }
            Model = model;
            RuntimeSettings = settings;
        }

        public IDevice Model { get; private set; }
        public IDevice Bts { get; private set; }
        public IRuntimeSettings RuntimeSettings { get; set; }
    }
}
