/*
 * Exposes the live state of a running test for binding: current frequency, a preparing flag, the
 * current downlink, uplink and aggregate values, and an optimal aggregate value with start and
 * stop bounds. Each setter stores the new value and then raises a change notification through the
 * base view model, so a bound view refreshes as soon as the test logic writes a reading. The
 * maximum aggregate value is read once from a shared data service when the view model is built.
 */
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxDALIntefaces.Fta;
 

namespace VelmeVan.Commission.ViewModels
{
    public class TestProcessControlViewModel : ObjectViewModel
    {
        private string _currentFreq;
 
        private bool _isPreparingForTest;
        private int _maxAggValue;
        private int _optimalAggStartValue;
        private int _optimalAggStopValue;
        private int _optimalAggValue;
        private double _currentDownlinkValue;
        private double _currentUplinkValue;
        private double _currentAggValue;
        public string CurrentFreq
        {
            get { return _currentFreq; }
            set
            {
                // The value is stored before the notification, so listeners read the new value;
                // the notification is raised even when the value is unchanged.
                _currentFreq = value; NotifyOfPropertyChange(() => CurrentFreq);
            }
        }
      
        public bool IsPreparingForTest
        {
            get { return _isPreparingForTest; }
            set
            {
                _isPreparingForTest = value; NotifyOfPropertyChange(() => IsPreparingForTest);
            }
        }

     
        public double CurrentDownlinkValue
        {
            get { return _currentDownlinkValue; }
            set
            {
                _currentDownlinkValue = value;
                NotifyOfPropertyChange(() => CurrentDownlinkValue);
            }
        }
        public double CurrentUplinkValue
        {
            get { return _currentUplinkValue; }
            set
            {
                _currentUplinkValue = value;
                NotifyOfPropertyChange(() => CurrentUplinkValue);
            }
        }
        public int OptimalAggValue
        {
            get { return _optimalAggValue; }
            set
            {
                _optimalAggValue = value;
                NotifyOfPropertyChange(() => OptimalAggValue);
            }
        }

     


        /// <summary>
        /// Set on its own, not derived from the downlink and uplink values as in the finished view.
        /// </summary>
        public double CurrentAggValue
        {
            get { return _currentAggValue; }
            set
            {
                _currentAggValue = value;
                NotifyOfPropertyChange(() => CurrentAggValue);
            }
        }

        public int MaxAggValue
        {
            get { return _maxAggValue; }
            set
            {
                _maxAggValue = value; NotifyOfPropertyChange(() => MaxAggValue);
            }
        }
        /// <summary>
        /// Nothing here checks that start is below stop or that the bounds contain OptimalAggValue.
        /// </summary>
        public int OptimalAggStartValue
        {
            get { return _optimalAggStartValue; }
            set { _optimalAggStartValue = value; NotifyOfPropertyChange(() => OptimalAggStartValue); }
        }
        public int OptimalAggStopValue
        {
            get { return _optimalAggStopValue; }
            set { _optimalAggStopValue = value; NotifyOfPropertyChange(() => OptimalAggStopValue); }
        }




        public TestProcessControlViewModel()
        {

            // The service must be registered with the IoC container before construction, and later
            // changes to its maximum are not picked up.
            MaxAggValue = IoC.Get<IFtaSharedDataService>().MaximalAggTput;
        }
    }
}
