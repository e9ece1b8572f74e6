using System.ComponentModel;

namespace WmuxSpectrum
{
    /// <summary>
    /// The handlers of the direct terminal that the other half of this class subscribes.
    /// </summary>
    internal partial class CpeDirectSpectrumDataProvider
    {
        /// <summary>Like the sector's base station: the terminal's reachability decides what can be started.</summary>
        private void CpeDirectPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            BtsPropertyChanged(sender, e);
        }
    }
}
