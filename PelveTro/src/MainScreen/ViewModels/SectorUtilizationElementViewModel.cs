using System;
using System.ComponentModel;
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// The whole sector's utilization (allocation now, uplink and downlink history) in the sector
    /// utilization view; it follows the element's updates until disposed.
    /// </summary>
    public class SectorUtilizationElementViewModel : ObjectViewModel<IUtilizationElement>, IDisposable
    {
        public SectorUtilizationElementViewModel(IUtilizationElement element)
            : base(element)
        {
            element.PropertyChanged += ElementPropertyChanged;
        }

        public object SectorAllocation
        {
            get { return Model.SectorAllocation; }
        }

        public object SectorHistory
        {
            get { return new[] { Model.SectorHistoryUp, Model.SectorHistoryDown }; }
        }

        private void ElementPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            NotifyOfPropertyChange(() => SectorAllocation);
            NotifyOfPropertyChange(() => SectorHistory);
        }

        public void Dispose()
        {
            Model.PropertyChanged -= ElementPropertyChanged;
        }
    }
}
