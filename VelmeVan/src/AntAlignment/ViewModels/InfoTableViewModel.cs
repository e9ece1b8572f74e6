/*
 * Exposes the shared alignment element and its CPE device for binding. Both are read once in the
 * constructor, and Device changes only when it is set again.
 */
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using Caliburn.Micro;
using WmuxDALIntefaces.AntennaAlignment;

namespace VelmeVan.AntAlignment.ViewModels
{
    public class InfoTableViewModel : ObjectViewModel
    {
        public IAntennaAlignmentElement AlignmentElement { get; private set; }
        public ICpeDirect Device { get; set; }
        public InfoTableViewModel()
        {  
            AlignmentElement = IoC.Get<IDataAccess>().DataLayer.AntAlignmnetElement;
            Device = AlignmentElement.CpeDevice;
        }
    }
}
