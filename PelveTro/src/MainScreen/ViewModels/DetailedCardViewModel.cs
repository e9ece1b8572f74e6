using System.Windows;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public class DetailedCardViewModel : MapItemViewModelBase
    {
        public Visibility MobilityLevelVisibility
        {
            get { 
                // Shown only for CPE models that support mobility and implement IMobilityDevice
                // with a mobile or nomadic type; every other case collapses it.
                if (CorrespondChild.Model is ICpe && CorrespondChild.Model.Support.MobilitySupported)
                {
                    var mobilityDevice = CorrespondChild.Model as IMobilityDevice;
                    return (mobilityDevice != null && (mobilityDevice.IsMobilTypeMobile() || mobilityDevice.IsMobilTypeNomadic()))
                    ? Visibility.Visible
                    : Visibility.Collapsed;
                }
                else
                    return Visibility.Collapsed;
            }
        }
    }
}
