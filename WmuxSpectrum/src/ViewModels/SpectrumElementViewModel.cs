/*
 * Wraps one spectrum element so it can be shown as one or two charts. Chart A is built from
 * antenna A, and chart B is built from antenna B only when the model is in dual mode. The model's
 * "Updated" flag is watched through BindNotifier. When that flag turns true, Update pushes the
 * antenna data into the charts, refreshes the title and notification bindings, clears the busy
 * flag and resets Updated. A swapped state flips which antenna each chart shows. The commands hand
 * remove, move and data requests to the shared SpectrumCommunicationService.
 */
using System;
using System.Diagnostics;
using System.Linq.Expressions;
using System.Windows.Input;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxSpectrum.Properties;
using BraveRo;
using ErrorLogger = WmuxCommonCS.ErrorLogger;

namespace WmuxSpectrum.ViewModels
{
    public class SpectrumElementViewModel:ObjectViewModel<ISpectrumElement>
    {
        #region Fields
        /// <summary>
        /// True while the charts are swapped, so chart A shows antenna B and chart B shows antenna
        /// A. Only SwitchCharts toggles it, and only when chart B exists.
        /// </summary>
        private bool _aToB;
        private bool _showChartA = true;
        private bool _showChartB = true;
        private bool _isActive=true;
        private SpectrumCommunicationService _communicator;
        private bool _isElementBusy;
        private readonly ChartControlViewModel _chartA;
        /// <summary>
        /// Null unless Model.DualMode was set at construction, so every use checks for null first.
        /// </summary>
        private readonly ChartControlViewModel _chartB;
        #endregion
        #region Commands
        /// <summary>
        /// Each read of a command property builds a new command object through ActionCommand.Do.
        /// </summary>
        public ICommand RemoveFromChartCommand { get { return ActionCommand.Do(InvokeRemoveFromChart); } }
        public ICommand SwitchChartsCommand { get { return ActionCommand.Do(SwitchCharts); } }
        /// <summary>
        /// Takes a bool parameter, and false makes it do nothing.
        /// </summary>
        public ICommand RequestDataCommand { get { return ActionCommand<bool>.Do(InvokeRequestData); } }
        /// <summary>
        /// -1 asks to move the element toward index 0 and +1 asks to move it away from index 0. The
        /// panel ignores a move that would leave the list.
        /// </summary>
        public ICommand MoveElementUpCommand { get { return ActionCommand.Do(()=>InvokeMoveElement(-1)); } }
        public ICommand MoveElementDownCommand { get { return ActionCommand.Do(()=>InvokeMoveElement(1)); } }
        #endregion
        #region Properties
        public string Title { get; private set; }
        public bool IsActive
        {
            get { return _isActive; }
            set
            {
                _isActive = value;
                OnPropertyChanged(()=>IsActive);
            }
        }
        public ChartControlViewModel ChartA { get { return _chartA; } }
        public bool ShowChartA
        {
            get { return _showChartA; }
            set
            {
                // While swapped, the value goes to the chart-B flag, because chart B now holds
                // antenna A's data. The getter still returns the A flag.
                if (_aToB)
                {
                    _showChartB = value;
                    OnPropertyChanged(() => ShowChartB);
                }
                else
                {
                    _showChartA = value;
                    OnPropertyChanged(() => ShowChartA);
                }
            }
        }
        public ChartControlViewModel ChartB { get { return _chartB; } }
        public bool ShowChartB
        {
            get { return _showChartB; }
            set
            {
                if (_aToB)
                {
                    _showChartA = value;
                    OnPropertyChanged(() => ShowChartA);
                }
                else
                {
                    _showChartB = value;
                    OnPropertyChanged(() => ShowChartB);
                }
            }
        }
        public string NotificationMessage { get { return Model.NotificationMessage; } }
        /// <summary>
        /// True exactly when the model's message is neither null nor empty.
        /// </summary>
        public bool NotificationMessageVisible { get { return !string.IsNullOrEmpty(Model.NotificationMessage); } }
        public bool IsElementBusy
        {
            get { return _isElementBusy; }
            set
            {
                _isElementBusy = value;
                OnPropertyChanged(()=>IsElementBusy);
            }
        }

        /// <summary>
        /// Concatenates the runtime type's full name with a suffix. UniqueName "0" gives "Hbs",
        /// "MAX" gives "Max" and any other value gives "Hsu", for example
        /// "WmuxSpectrum.ViewModels.SpectrumElementViewModelMax".
        /// </summary>
        public string HelpID
        {
            get
            {
                string typeID = "";

                if (Model.UniqueName.Equals("0"))
                {
                    typeID = "Hbs";
                }
                else if (Model.UniqueName.Equals("MAX"))
                {
                    typeID = "Max";
                }else
                {
                    typeID = "Hsu";
                }

                return this.GetType() + typeID;
            }
        }
        #endregion

        private string _signalTitle;
        /// <summary>
        /// The setter raises no change notification of its own. Chart B receives the value only
        /// when it exists.
        /// </summary>
        public string SignalTitle
        {
            get { return _signalTitle; }
            set
            {
                _signalTitle = value;
                _chartA.SignalTitle = value;
                if (_chartB != null)
                {
                    _chartB.SignalTitle = value;
                }
            }
        }

        /// <summary>
        /// A data request is sent here only when both isActive and isDataRequestRequired are true.
        /// </summary>
        public SpectrumElementViewModel(ISpectrumElement spectrumElement,bool isActive=false,bool isDataRequestRequired=false) : base(spectrumElement)
        {
            _isActive = isActive;
            _communicator = SpectrumDataFactory.Communicator;
            // Acts only when the flag is true, so resetting Updated to false in Update's finally
            // does not run Update again. This handler is attached before the charts exist, and
            // Update's guard on _chartA covers an early notification.
            BindNotifier.NotifyOn(Model, "Updated", (a, b) =>
            {
                if (Model.Updated)
                {
                    Update(Model);
                }
            });
            Title = Model.Title;
            // SignalTitle is still null here, because the object initializer in the panel sets it
            // only after the constructor returns; its setter then passes it on to the charts.
            _chartA = new ChartControlViewModel(Model.AntenaA) { SignalTitle = SignalTitle };
            if (Model.DualMode)
            {
                _chartB = new ChartControlViewModel(Model.AntenaB) { SignalTitle = SignalTitle };
            }
            if (_isActive & isDataRequestRequired)
            {
                PerformDataRequest();
            }  
        }
        #region  Commands methods
        private void InvokeRemoveFromChart()
        {
            _communicator.RemoveFromSpectrumChartRequest(this);
        }
        private void InvokeRequestData(bool requestRequired)
        {
            if (!requestRequired)
            {
                return;
            }
            PerformDataRequest();
        }
        private void InvokeMoveElement(int index)
        {
            _communicator.MoveChartElementRequest(this,index);
        }
        #endregion
       
        /// <summary>
        /// Marks the element busy until data arrives. Update's finally clears the busy flag once
        /// the model reports Updated.
        /// </summary>
        private void PerformDataRequest()
        {
            IsElementBusy = true;
            _communicator.ElementDataRequested(Model.UniqueName);
        }
        /// <summary>
        /// Does nothing when there is a single chart. Otherwise it toggles the swap and reloads
        /// both charts with the new mapping, so the first call puts antenna B into chart A.
        /// </summary>
        public void SwitchCharts()
        {
            if (_chartB != null)
            {
                _aToB = !_aToB;
                if (_aToB)
                {
                    _chartA.Update(Model.AntenaB);
                    _chartB.Update(Model.AntenaA);
                }
                else
                {
                    _chartA.Update(Model.AntenaA);
                    _chartB.Update(Model.AntenaB);
                }
            }
        }
        /// <summary>
        /// The guard returns early, but the finally block still runs, so the busy flag and Updated
        /// are reset even then.
        /// </summary>
        public void Update(ISpectrumElement spectrumElement)
        {
            try
            {
                if (_chartA == null)
                {
                    return;
                }
                // When a different element is passed, the subscription moves to it. The old model
                // is unsubscribed first so it no longer drives this view model.
                if (!Model.Equals(spectrumElement))
                {
                    BindNotifier.UnNotifyOn(Model, "Updated");
                    Model = spectrumElement;
                    BindNotifier.NotifyOn(Model, "Updated", OnModelUpdated);
                }
                if (_aToB)
                {
                    _chartA.Update(Model.AntenaB);
                    if (_chartB != null)
                    {
                        _chartB.Update(Model.AntenaA);
                    }
                }
                else
                {
                    _chartA.Update(Model.AntenaA);
                    if (_chartB != null)
                    {
                        _chartB.Update(Model.AntenaB);
                    }
                }
                // Title has a private setter without notification, so the change is raised here
                // explicitly.
                Title = Model.Title;
                OnPropertyChanged(() => Title);
                OnPropertyChanged(() => NotificationMessage);
                OnPropertyChanged(()=>NotificationMessageVisible);
            }catch(Exception e)
            { ErrorLogger.addToLog(e.StackTrace, e.Message); }
            finally
            {
                IsElementBusy = false;
                Model.Updated = false;
            }
        }

        private void OnModelUpdated(object oldValue, object newValue)
        {
            if (Model.Updated)
            {
                Update(Model);
            }
        }

        /// <summary>
        /// Forwards the layer switch to each chart that exists.
        /// </summary>
        public void ShowLayer(Layers layer, bool show)
        {
            _chartA.ShowLayer(layer, show);
            if (_chartB != null)
            {
                _chartB.ShowLayer(layer, show);
            }
        }

        /// <summary>
        /// Unsubscribes and clears Updated before the base disposal. The communicator is dropped
        /// last.
        /// </summary>
        public override void Dispose()
        {
            if (Model != null)
            {
                BindNotifier.UnNotifyOn(Model, "Updated");
                Model.Updated = false;
            }
            base.Dispose();
            _communicator = null;
        }
    }
}
