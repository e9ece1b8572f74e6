/*
 * Hosts the list of spectrum elements in the chart panel, together with the display switches that
 * apply to all of them. The constructor loads the layer switches from runtime settings, subscribes
 * to communicator events for adding, removing and moving elements, and registers a lookup by
 * serial. Add rejects duplicate UniqueNames, builds the element with the panel's current switches
 * and inserts it at the top. Add and RemoveAt both recompute the provider's max-elements flag and
 * notify the communicator. Active elements are exported as CSV, either through a save dialog or
 * automatically for site survey. Dispose detaches the handlers.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using Microsoft.Win32;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using WmuxSpectrum.Properties;

namespace WmuxSpectrum.ViewModels
{
    public class SpectrumMasterPanelViewModel:NotifyPropertyChangedBase<SpectrumMasterPanelViewModel>
    {
        #region Const fields
        /// <summary>
        /// Used only to set the provider's IsMaxNumberOfElementsReached; Add itself does not refuse
        /// new elements at this count. For example, 8 items set the flag to true and removing one
        /// sets it back to false.
        /// </summary>
        private const int MAX_NUMBER_OF_ELEMENTS=8;
        #endregion
        #region Fields
        private bool _showChartA = true;
        private bool _showChartB = true;

        /// <summary>
        /// The layer switches are mirrored from settings. Setting one pushes it to every existing
        /// element, and Add applies it to new elements.
        /// </summary>
        private bool _showAverages;
        private bool _showCbw;
        private bool _showMax;
        private bool _showDfsInfo;
        /// <summary>
        /// Starts true. Turning it off forces ShowDfsInfo to false.
        /// </summary>
        private bool _dfsInfoEnabled = true;
        private bool _tooltipEnabled;

        private readonly IRuntimeSettings _settings;
        private SpectrumCommunicationService _communication;
        private readonly ISpectrumDataProvider _dataProvider;
        #endregion

        #region Commands
        public ICommand SaveAsImageCommand { get { return ActionCommand.Do(SaveAsImage); } }
        public ICommand SaveAsTextCommand { get { return ActionCommand.Do(SaveAsText); } }
        public ICommand ClearCommand { get { return ActionCommand.Do(ClearElements); }}
        #endregion
        #region Properties

        public ObservableCollection<SpectrumElementViewModel> Items { get; private set; }
        /// <summary>
        /// Sets each element's ShowChartA, which goes to that element's other chart flag while the
        /// element is swapped.
        /// </summary>
        public bool ShowChartA
        {
            get { return _showChartA; }
            set
            {
                _showChartA = value;
                Items.ForEach(element => element.ShowChartA = value);
                OnPropertyChanged(() => ShowChartA);
            }
        }
        public bool ShowChartB
        {
            get { return _showChartB; }
            set
            {
                _showChartB = value;
                Items.ForEach(element => element.ShowChartB = value);
                OnPropertyChanged(() => ShowChartB);
            }
        }
        public bool ShowAverages
        {
            get { return _showAverages; }
            set
            {
                _showAverages = value;
                Items.ForEach(element => element.ShowLayer(Layers.Averages, _showAverages));
                OnPropertyChanged(()=>ShowAverages);
            }
        }
        public bool ShowCbw
        {
            get { return _showCbw; }
            set
            {
                _showCbw = value;
                Items.ForEach(element => element.ShowLayer(Layers.Cbw, _showCbw));
                OnPropertyChanged(()=>ShowCbw);
            }
        }
        public bool ShowMax
        {
            get { return _showMax; }
            set
            {
                _showMax = value;
                Items.ForEach(element => element.ShowLayer(Layers.Max, _showMax));
                OnPropertyChanged(()=>ShowMax);
            }
        }
        public bool ShowDfsInfo
        {
            get { return _showDfsInfo; }
            set
            {
                _showDfsInfo = value;
                Items.ForEach(element => element.ShowLayer(Layers.DfsInfo, _showDfsInfo));
                OnPropertyChanged(() => ShowDfsInfo);
            }
        }
        public bool DfsInfoEnabled
        {
            get { return _dfsInfoEnabled; }
            set
            {
                _dfsInfoEnabled = value;
                // Writes the field rather than the property, so no element's DfsInfo layer changes
                // here. Only the ShowDfsInfo binding is refreshed.
                if (!_dfsInfoEnabled)
                {
                    _showDfsInfo = false;
                }
                OnPropertyChanged(() => DfsInfoEnabled);
                OnPropertyChanged(() => ShowDfsInfo);
            }
        }
        public bool TooltipEnabled
        {
            get { return _tooltipEnabled; }
            set
            {
                _tooltipEnabled = value;
                Items.ForEach(element => element.ShowLayer(Layers.Tooltips, _tooltipEnabled));
                OnPropertyChanged(()=>TooltipEnabled);
            }
        }

        /// <summary>
        /// Evaluated on each read, so MainDeviceElement must already be set. A point-to-point
        /// device (IBtsPtp or ICpePtp) gets the resource name followed by " signal"; any other
        /// device gets "HBS signal".
        /// </summary>
        public string SignalTitle
        {
            get
            {
                if (_dataProvider.MainDeviceElement.Model is IBtsPtp || _dataProvider.MainDeviceElement.Model is ICpePtp)
                {
                    return GlobalResource.PtPHbsName + " signal";
                }
                return "HBS signal";
            }
        }

        #endregion

        public SpectrumMasterPanelViewModel()
        {
            _settings = IoC.Get<IRuntimeSettings>();
            _communication = SpectrumDataFactory.Communicator;
            _dataProvider = SpectrumDataFactory.GetSpectrumDataProvider();
            // Items must exist before UpdateFromStorage, because the switch setters iterate it.
            // The max flag is reset afterwards because the list starts empty.
            Items = new ObservableCollection<SpectrumElementViewModel>();
            UpdateFromStorage();
            AddEvents();
            _dataProvider.IsMaxNumberOfElementsReached = false;
        }

        #region Events
        private void AddEvents()
        {
            _communication.MoveChartElement += CommunicationOnMoveChartElement;
            _communication.RemoveFromSpectrumChart += CommunicationOnRemoveFromSpectrumChart;
            _communication.SaveConfigurationToStorage += CommunicationOnSaveConfigurationToStorage;
            _communication.ShowSpectrumElementInChart += CommunicationOnShowSpectrumElementInChart;
            // This is a single delegate rather than an event, so assigning it replaces any earlier
            // lookup; RemoveEvents clears it to null.
            _communication.GetChartElementBySerialAction = GetChartElementBySerial;
            var siteSurveyService = SpectrumDataProviderBase.SiteSurveyService;
            // The site survey service is static and may be null, so its handler is attached only
            // when the service is present.
            if (siteSurveyService != null)
                siteSurveyService.SaveSpectrumDataForSiteSurvey += SiteSurveyServiceOnSaveSpectrumDataForSiteSurvey;
        }

        private void CommunicationOnShowSpectrumElementInChart(ISpectrumElement spectrumElement,bool isActive,bool requestRequired)
        {
            Add(spectrumElement, isActive, requestRequired);
        }

        private SpectrumElementViewModel GetChartElementBySerial(string serial)
        {
            // Returns the first element whose model UniqueName equals the serial, or null if there
            // is none.
            return Items.FirstOrDefault(a => a.Model.UniqueName.Equals(serial));
        }

        private void RemoveEvents()
        {
            if (_communication != null)
            {
                _communication.MoveChartElement -= CommunicationOnMoveChartElement;
                _communication.RemoveFromSpectrumChart -= CommunicationOnRemoveFromSpectrumChart;
                _communication.SaveConfigurationToStorage -= CommunicationOnSaveConfigurationToStorage;
                _communication.ShowSpectrumElementInChart -= CommunicationOnShowSpectrumElementInChart;
                _communication.GetChartElementBySerialAction = null;
                var siteSurveyService = SpectrumDataProviderBase.SiteSurveyService;
                if (siteSurveyService != null)
                    siteSurveyService.SaveSpectrumDataForSiteSurvey -= SiteSurveyServiceOnSaveSpectrumDataForSiteSurvey;
            }
        }

        private void CommunicationOnRemoveFromSpectrumChart(SpectrumElementViewModel element)
        {
            RemoveAt(element);
        }

        private void CommunicationOnMoveChartElement(SpectrumElementViewModel element, int index)
        {
            var itemIndex = Items.IndexOf(element);
            // Moves are allowed only when the target stays within the list. For example, with 3
            // items, moving index 2 down gives 3, which is ignored.
            var newIndex = itemIndex+index;
            if (newIndex>=0&&newIndex<Items.Count)
            {
                Items.Move(itemIndex,newIndex);
            }
        }

        private void CommunicationOnSaveConfigurationToStorage()
        {
            UpdateStorage();
        }
        #endregion
        #region Commands methods
        private void SaveAsImage()
        {
        }
        /// <summary>
        /// Writes only when the dialog returns true. The file gets one line per active element,
        /// taken from Model.ToString(), and inactive elements are skipped.
        /// </summary>
        private void SaveAsText()
        {
            var dlg = new SaveFileDialog
            {
                AddExtension = true,
                DefaultExt = "*.csv",
                Filter = "CSV documents (.csv)|*.csv",
                FileName = "SpectrumView",
                InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            };
            // Show save file dialog box
            var result = dlg.ShowDialog();
            // Process save file dialog box results 
            if (result == true)
            {
                var elementsData = new StringBuilder();
                Items.Where(element => element.IsActive).ForEach(element => elementsData.Append(element.Model.ToString()).Append(Environment.NewLine));
                File.WriteAllText(dlg.FileName,elementsData.ToString());
            }
        }


        /// <summary>
        /// Builds a folder under My Documents from three resource names and creates it if it is
        /// missing. It then writes the active elements in the same CSV format as SaveAsText, with a
        /// file name stamped to the second as yyyy.MM.dd_HH.mm.ss.
        /// </summary>
        private void SiteSurveyServiceOnSaveSpectrumDataForSiteSurvey()
        {
            string winTouchDocPath = System.IO.Path.Combine(GlobalMethods.GetMyDocumentsFolderPath(), GlobalResource.WINTouch, GlobalResource.SiteSurveyor, GlobalResource.frmSpectrumViewTitle);

            string winTouchDocPathWithFileName = System.IO.Path.Combine(winTouchDocPath, "Spectrum_" + DateTime.Now.ToString("yyyy.MM.dd_HH.mm.ss"));
            
            if (!System.IO.Directory.Exists(winTouchDocPath))
            {
                System.IO.Directory.CreateDirectory(winTouchDocPath);
            }
            var elementsData = new StringBuilder();
            Items.Where(element => element.IsActive).ForEach(element => elementsData.Append(element.Model.ToString()).Append(Environment.NewLine));
            File.WriteAllText(winTouchDocPathWithFileName + ".csv", elementsData.ToString());
        }
        #endregion
        #region Private methods
        /// <summary>
        /// Goes through the property setters so each switch raises its change notification. Items
        /// is still empty at this point, so no element is touched. ShowDfs is loaded whatever
        /// DfsInfoEnabled is.
        /// </summary>
        private void UpdateFromStorage()
        {
            ShowMax = _settings.SpectrumGlobalData.ShowMax;
            ShowAverages = _settings.SpectrumGlobalData.ShowAverage;
            ShowCbw = _settings.SpectrumGlobalData.ShowCbw;
            TooltipEnabled = _settings.SpectrumGlobalData.ShowPoints;
            ShowDfsInfo = _settings.SpectrumGlobalData.ShowDfs;
        }
        #endregion
        #region Public methods
        /// <summary>
        /// The communicator is told about the element before it is disposed, so listeners still
        /// receive a live element. The communicator is skipped once the panel has been disposed.
        /// </summary>
        private void RemoveAt(SpectrumElementViewModel element)
        {
            Items.Remove(element);
            _dataProvider.IsMaxNumberOfElementsReached = Items.Count >= MAX_NUMBER_OF_ELEMENTS;
            if (_communication!=null)
            {
                _communication.ElementRemovedFromChart(element);
            }
            element.Dispose();
        }
        /// <summary>
        /// A duplicate UniqueName returns without any change. The initializer runs after the
        /// constructor, so the element's charts receive SignalTitle at that point. ShowChartA and
        /// ShowChartB land on their own flags because a new element is not swapped. Insert at 0
        /// puts the newest element at the top.
        /// </summary>
        public void Add(ISpectrumElement spectrumElement,bool isActive=false,bool requestRequired=true)
        {
            if (Items.Any(element => element.Model.UniqueName.Equals(spectrumElement.UniqueName)))
            {
                return;
            }
            var spectrumElelment = new SpectrumElementViewModel(spectrumElement,isActive,requestRequired)
            {
                IsActive = isActive,
                ShowChartA = ShowChartA,
                ShowChartB = ShowChartB,
                SignalTitle = SignalTitle
            };
            // Layers are applied after construction because the charts exist only then.
            spectrumElelment.ShowLayer(Layers.Averages,ShowAverages);
            spectrumElelment.ShowLayer(Layers.Max,ShowMax);
            spectrumElelment.ShowLayer(Layers.Cbw,ShowCbw);
            spectrumElelment.ShowLayer(Layers.Tooltips,TooltipEnabled);
            spectrumElelment.ShowLayer(Layers.DfsInfo, ShowDfsInfo);
            Items.Insert(0, spectrumElelment);
            _dataProvider.IsMaxNumberOfElementsReached = Items.Count >= MAX_NUMBER_OF_ELEMENTS;
            _communication.ElementAddedToChart(spectrumElelment);
        }

        /// <summary>
        /// ShowDfs is saved only while DfsInfoEnabled is true, so the forced false from disabling
        /// does not overwrite the stored preference.
        /// </summary>
        public void UpdateStorage()
        {
            _settings.SpectrumGlobalData.ShowMax = ShowMax;
            _settings.SpectrumGlobalData.ShowAverage = ShowAverages;
            _settings.SpectrumGlobalData.ShowCbw = ShowCbw;
            _settings.SpectrumGlobalData.ShowPoints = TooltipEnabled;
            if (DfsInfoEnabled)
            {
                _settings.SpectrumGlobalData.ShowDfs = ShowDfsInfo;
            }
        }
        /// <summary>
        /// Appends title and serial under the main device's IP address, but only if that key
        /// already exists; it never creates the key.
        /// </summary>
        private void UpdateChartStorage(SpectrumElementViewModel spectrumElelment)
        {
            var id = _dataProvider.MainDeviceElement.Model.IpParams.IPAddress;
            if (_settings.SpectrumCharts.ContainsKey(id))
            {
                _settings.SpectrumCharts[id].Add(new SpectrumChartsStorage()
                {
                    Title = spectrumElelment.Model.Title,
                    Serial = spectrumElelment.Model.UniqueName
                });
            }
        }
        /// <summary>
        /// Removes from the front until the list is empty. Each removal goes through RemoveAt, so
        /// every element is announced and disposed.
        /// </summary>
        public void ClearElements()
        {
            while (Items.Count>0)
            {
                RemoveAt(Items[0]);
            }
        }
        #endregion

        
        /// <summary>
        /// Detaches every handler before dropping the communicator. Elements still in Items are not
        /// disposed here.
        /// </summary>
        public void Dispose()
        {
            RemoveEvents();
            _communication = null;
        }
    }
}
