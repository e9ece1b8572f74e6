/*
 * Supplies spectrum-scan data for a sector that holds one base station and its CPEs. The
 * constructor builds device view models from the sector. Scans then run either locally on the base
 * station or remotely, routed through the base station to the checked CPEs. Per-CPE results are
 * also combined into a single maximum-interference chart. AddEvents and RemoveEvents attach and
 * detach handlers that keep RemoteDeviceList in step with the sector's CPE collection and force a
 * close when the base station reports a state status change. Chart and list updates from those
 * handlers are posted to the UI thread.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using WmuxCommonCS;
using LogoFX.Async;
using Caliburn.Micro;
using System.Runtime.CompilerServices;
using WmuxDALIntefaces;
using WmuxSpectrum.ViewModels;
using System.Windows.Threading;
using WmuxSpectrum.Properties;

namespace WmuxSpectrum
{
    class SectorSpectrumDataProvider : SpectrumDataProviderBase
    {
        private const double DEVICE_INIT_TIME_OUT = 2000;

        private readonly ISector _sector;

        /// <summary>
        /// Always true, so the sector view always offers the switch between a whole-sector scan and
        /// scans of single devices.
        /// </summary>
        public override bool IsSpectrumSwitchVisible
        {
            get { return true; }
        }

        public SectorSpectrumDataProvider()
        {
            // The sector comes from the IoC container's IDataAccess, so the container must be
            // configured before this provider is created.
            _sector = IoC.Get<IDataAccess>().Sector;

            // The base station goes in first, so the list is never empty and First can find the
            // IBts entry.
            var devicesList = new List<IDevice>() { _sector.Bts };
            devicesList.AddRange(_sector.Cpes);
            if (devicesList.Count > 0)
            {
                _mainDevice = devicesList.First(a => a is IBts);

                _deviceElementsList.Add(new DeviceElementViewModel(_mainDevice, this) { IsMainDevice = true });
                // CPEs get an element only if they support spectrum and are accessible at
                // construction time. CPEs added later reach the list only through CpeDeviceAdded.
                _deviceElementsList.AddRange(devicesList.Where(a => a is ICpe && a.Support.SpectrumSupported && a.IsAccessible)
                                                   .Select(a => new DeviceElementViewModel(a, this)));
            }

            MainDeviceElement = _deviceElementsList.FirstOrDefault(a => a.Model is IBts);
            // Only ICpe elements whose model is also ICpeRemote become remote devices. Every later
            // scan, collection and re-bind works on this list.
            RemoteDeviceList.AddRange(_deviceElementsList.Where(a => a.Model is ICpeRemote));
        }
      
        protected override void AddMainDeviceElement()
        {
            try
            {
                // A missing serial number falls back to "0" as the chart key. Any exception here
                // is logged, not rethrown.
                AddElementToChart(_mainDevice.Product.SerialNumber != null ? _mainDevice.Product.SerialNumber : "0");
            }
            catch(Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// These three subscriptions must be mirrored in RemoveEvents, or this provider keeps
        /// receiving device events after it closes.
        /// </summary>
        protected override void AddEvents()
        {
            base.AddEvents();
            _mainDevice.PropertyChanged += BtsPropertyChanged;
            _mainDevice.StateMachine.TransitionCompleted += BtsStateMachineTransitionCompletedHandler;
            _sector.Cpes.CollectionChanged += CpesOnCollectionChanged;
        }

        /// <summary>
        /// Each detach is guarded so that removal is harmless when the main device or sector is
        /// null. The CPE collection and PropertyChanged handlers are detached only when the main
        /// device is an IBts.
        /// </summary>
        protected override void RemoveEvents()
        {
            base.RemoveEvents();
            if (_mainDevice != null && _mainDevice.StateMachine != null)
                _mainDevice.StateMachine.TransitionCompleted -= BtsStateMachineTransitionCompletedHandler;

            if (_mainDevice is IBts && _sector != null)
                _sector.Cpes.CollectionChanged -= CpesOnCollectionChanged;

            if (_mainDevice != null && _mainDevice is IBts)
                _mainDevice.PropertyChanged -= BtsPropertyChanged;
        }

        /// <summary>
        /// Builds the max-interference chart from the non-busy remote CPEs, reading them one at a
        /// time. With 3 CPEs, CollectAllSpectrumData starts at index 3, reads list[0], list[1] and
        /// list[2], then reaches index 0 and calls CreateMaxChart.
        /// </summary>
        public override void CalculateMaxInterference()
        {
            if (!(MainDeviceElement.Model is IBts))
                return;

            // Validation is requested first so that IsSpectrumConfigValid reflects the user's
            // current input before it is checked.
            Communication.UserInvutValidationRequested();
            if (!IsSpectrumConfigValid)
                return;

            var cpeList = new List<IDevice>();
            if (RemoteDeviceList.Any(a => !a.IsDeviceBusy && a.Model is ICpeRemote))
            {
            RemoteDeviceList.Where(a => !a.IsDeviceBusy && a.Model is ICpeRemote)
                            .ForEach(el => cpeList.Add(el.Model));
            }

            if (cpeList.Count == 0)
                return;

            // The empty list is filled by the response callbacks as each CPE answers.
            CollectAllSpectrumData(cpeList, cpeList.Count, new List<ISpectrumElement>());
        }

        protected override void ForceClose(bool withMessage = true)
        {
            base.ForceClose(withMessage);
        }

        /// <summary>
        /// The stop and cancel flags are reset so that a previous run's cancellation does not block
        /// this one. EntireSectorChecked chooses a single local scan on the base station over
        /// per-CPE remote scans.
        /// </summary>
        public override void StartSpectrumProcess()
        {
            StopPressed = false;
            IsUserCanceled = false;

            Communication.UserInvutValidationRequested();
            if (!IsSpectrumConfigValid)
                return;

            if (EntireSectorChecked)
                StartLocalSpectrum(SetStartCommandCallBack);
            else
                StartRemoteSpectrum(SetStartCommandCallBack);
        }

        /// <summary>
        /// The MIB attribute depends on whether the main device is a base station. The command is
        /// stored as its string form at index 0, then sent with a SERVICE_CMD set request whose
        /// result goes to the callback.
        /// </summary>
        protected override void SetOperation(IDevice device, ResultCallback<IUIResponse> callback, BLConsts.CpeOperationCmd cpeOperationCmd)
        {
            var attribute = MainDeviceElement.Model is IBts ? MibAttributes.ServiceCommandStr : MibAttributes.HsuServiceCommandStr;
            device.SetAttributeData(attribute, cpeOperationCmd.ToString(), 0);
            device.SetDataRequest(BLConsts.eMPBLInterrupts.SERVICE_CMD, callback);
        }

        protected override void StartLocalSpectrum(ResultCallback<IUIResponse> callback)
        {
            var mainDevice = MainDeviceElement;
            if (MainDeviceElement.Model == null || mainDevice == null || mainDevice.Model == null)
                return;

            // Out-of-range frequencies take precedence. For example, a MinFrequency below
            // MinBandFrequency gives SectorOutOfRange and skips the sector warning, which
            // otherwise appears only when site survey mode is off.
            if ((MinFrequency < MinBandFrequency) || (MaxFrequency > MaxBandFrequency))
                Communication.ErrorNotoficationRequest(SpectrumMessageTypes.SectorOutOfRange);
            else if (!IsSiteSurvayModeActive)
                Communication.ErrorNotoficationRequest(SpectrumMessageTypes.SectorSpectrumWarning);

            // Checked right after the warning, so a cancellation recorded while the warning is
            // handled stops the scan before any chart is touched.
            if (IsUserCanceled)
                return;

            SpectrumElementViewModel element;
            // The base station's stored spectrum is cleared and re-shown only when the chart
            // already holds an element for its serial.
            if (Communication.GetChartElementBySerial(mainDevice.SerialNumber, out element) && element != null)
            {
                mainDevice.ModelWitAntenna.SpectrumData.Clear();
                Communication.ShowSpectrumElementInChartRequest(mainDevice.ModelWitAntenna.SpectrumData, true, false);
            }

            // Every remote element is cleared and marked busy, checked or not, because the local
            // scan covers the whole sector.
            RemoteDeviceList.ForEach(a =>
            {
                a.ModelWitAntenna.SpectrumData.Clear();
                SpectrumElementViewModel el;
                if (Communication.GetChartElementBySerial(a.Model.Product.SerialNumber, out el) && el != null)
                {
                    el.Update(a.ModelWitAntenna.SpectrumData);
                    el.IsElementBusy = true;
                }
            });
            SetOperation(mainDevice.Model, callback, new BLConsts.CpeOperationCmd
                {
                    Operation = GlobalConsts.CpeOperation.LOCAL_SPECTRUM,
                    FromFreq = MinFrequency,
                    ToFreq = MaxFrequency,
                    Time = SpectrumTimeOut
                });
        }

        /// <summary>
        /// Sends one REMOTE_SPECTRUM command through the main device for each checked, accessible
        /// CPE. Any exception is logged and ends the run.
        /// </summary>
        internal void StartRemoteSpectrum(ResultCallback<IUIResponse> callback)
        {
            try
            {
                var deviceList = RemoteDeviceList;
                if (!deviceList.Any(a => a.IsChecked))
                {
                    Communication.ErrorNotoficationRequest(SpectrumMessageTypes.NoDeviceSelectedWarning);
                    return;
                }

                // This warning is always raised before a remote scan, and the cancel check below
                // lets it abort the run.
                Communication.ErrorNotoficationRequest(SpectrumMessageTypes.SingleSpectrumWarning);
                if (IsUserCanceled)
                    return;

                AddChosenDevicesToChart();

                if (deviceList.Any(a => a.IsChecked && a.Model.IsAccessible))
                {
                    // MAC addresses are gathered first, then one command per address is sent.
                    // Checked CPEs that are not accessible are charted by AddChosenDevicesToChart
                    // but get no command.
                    var macAddresses = new List<string>();
                    deviceList.Where(a => a.IsChecked && a.Model.IsAccessible)
                              .ForEach(a => macAddresses.Add(a.Model.Product.MacAddress));
                    foreach (var macAddress in macAddresses)
                    {
                        SetOperation(MainDeviceElement.Model, callback, new BLConsts.CpeOperationCmd
                        {
                            Operation = GlobalConsts.CpeOperation.REMOTE_SPECTRUM,
                            MacAddress = macAddress,
                            FromFreq = MinFrequency,
                            ToFreq = MaxFrequency,
                            Time = SpectrumTimeOut
                        });
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Refreshes the base station with an HSU_CMD get request, then computes the maximum
        /// interference over the collected CPE data for the current frequency range. If the request
        /// fails, the user is told there is no communication and no chart is drawn.
        /// </summary>
        private void CreateMaxChart(List<ISpectrumElement> collectedDataList)
        {
            _mainDevice.GetDataRequest(BLConsts.eMPBLInterrupts.HSU_CMD, asyncResponce =>
            {
                if (asyncResponce == null || asyncResponce.Error != null || asyncResponce.Responce == null)
                {
                    Communication.ErrorNotoficationRequest(SpectrumMessageTypes.NoCommunicationtoBts);
                    return;
                }

                var maxInterferenceObj = ((IBtsSector)_mainDevice).CalculateMaxInterference(MinFrequency, MaxFrequency, collectedDataList);

                SpectrumElementViewModel element;
                // The combined result is keyed by the serial "MAX". An existing element is updated
                // in place; otherwise a new one is shown and flagged Updated.
                if (Communication.GetChartElementBySerial("MAX", out element) && element != null)
                    element.Update(maxInterferenceObj);
                else
                {
                    Communication.ShowSpectrumElementInChartRequest(maxInterferenceObj, true, false);
                    maxInterferenceObj.Updated = true;
                }
            }, 0);
        }

        /// <summary>
        /// Readies the chart for each checked, non-busy remote device. The try/catch is per device,
        /// so one failure is logged without stopping the others.
        /// </summary>
        private void AddChosenDevicesToChart()
        {
            var deviceList = RemoteDeviceList;
            if(deviceList.Count == 0)
                return;

            deviceList.ForEach(deviceElement =>
            {
                if (deviceElement.IsChecked && !deviceElement.IsDeviceBusy)
                {
                    try
                    {
                        deviceElement.ModelWitAntenna.SpectrumData.Clear();
                        SpectrumElementViewModel el;
                        // The first lookup re-shows the cleared data for a device already on the
                        // chart. The second lookup then pushes that data into the element and
                        // marks it busy until results arrive.
                        if (Communication.GetChartElementBySerial(deviceElement.SerialNumber, out el) && el != null)
                        {
                            deviceElement.ModelWitAntenna.SpectrumData.Clear();
                            Communication.ShowSpectrumElementInChartRequest(deviceElement.ModelWitAntenna.SpectrumData, true, false);
                        }
                        SpectrumElementViewModel element;
                        if (Communication.GetChartElementBySerial(deviceElement.SerialNumber, out element) && element != null)
                        {
                            element.Update(deviceElement.ModelWitAntenna.SpectrumData);
                            element.IsElementBusy = true;
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    }
                }
            });
        }

        /// <summary>
        /// Requests data from one device at a time, recursing from each response callback; index
        /// counts the devices still to read. A failed or empty response is skipped but still counts
        /// down, so the max chart is built only from successful responses, possibly from none.
        /// </summary>
        private void CollectAllSpectrumData(List<IDevice> list, int index, List<ISpectrumElement> collectedDataList)
        {
            if (index == 0)
            {
                CreateMaxChart(collectedDataList);
                return;
            }

            list[list.Count - index].GetDataRequest(BLConsts.eMPBLInterrupts.HSU_CMD, asyncResponce =>
            {
                if (asyncResponce == null || asyncResponce.Error != null || asyncResponce.Responce == null)
                {
                    CollectAllSpectrumData(list, --index, collectedDataList);
                }
                else
                {
                    var spectrumDataObj = (ISpectrumElement)asyncResponce.Responce.DataObject;
                    collectedDataList.Add(spectrumDataObj);
                    CollectAllSpectrumData(list, --index, collectedDataList);
                }
            }, 0);
        }

        private void BtsStateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            // Only STATE_STATUS_CHANGE_EVENT closes the view. The close is posted to the UI thread
            // because the state machine may raise this event on another thread.
            var eventID = (BtsEventID)e.EventID;
            if (eventID == BtsEventID.STATE_STATUS_CHANGE_EVENT)
            {
                Dispatch.BeginOnUiThread(() =>
                {
                    ForceClose(true);
                });
            }
        }

        /// <summary>
        /// Only Add and Remove actions are handled; the buttons are refreshed for every action. All
        /// work is posted to the UI thread and any exception is logged.
        /// </summary>
        private void CpesOnCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            try
            {
                if (RemoteDeviceList == null) 
                    return;

                switch (e.Action)
                {
                    case NotifyCollectionChangedAction.Add:
                        Dispatch.BeginOnUiThread(() => e.NewItems.OfType<ICpeRemote>().ForEach(CpeDeviceAdded));
                        break;
                    case NotifyCollectionChangedAction.Remove:
                        Dispatch.BeginOnUiThread(() => e.OldItems.OfType<ICpeRemote>().ForEach(CpeDeviceRemoved));
                        break;
                }

                Dispatch.BeginOnUiThread(UpdateButtonsState);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// A removed CPE keeps its element, which is marked busy. Busy elements are skipped by
        /// CalculateMaxInterference and AddChosenDevicesToChart. Matching is by serial number, and
        /// a null serial on either side never matches.
        /// </summary>
        private void CpeDeviceRemoved(ICpeRemote oldCpe)
        {
            Predicate<ICpeRemote> chosenOne = cpe => oldCpe.Product.SerialNumber != null && cpe.Product.SerialNumber != null && cpe.Product.SerialNumber.Equals(oldCpe.Product.SerialNumber);

            if (RemoteDeviceList.Any(a => chosenOne(a.Model as ICpeRemote)))
            {
                var removedDevice = RemoteDeviceList.First(a => chosenOne(a.Model as ICpeRemote));
                if (!removedDevice.IsDeviceBusy)
                    removedDevice.IsDeviceBusy = true;
            }
            UpdateButtonsState();
        }

        /// <summary>
        /// When an accessible CPE reappears with the serial of a busy element, the element is
        /// re-bound to the new instance. If the chart holds that serial, its data is pushed to the
        /// chart when the element exists, and an HSU_CMD get request is sent with no callback. The
        /// element is then made usable again. A CPE with no matching element is not added to the
        /// list.
        /// </summary>
        private void CpeDeviceAdded(ICpeRemote newCpe)
        {
            Predicate<ICpeRemote> chosenOne = cpe => newCpe.Product.SerialNumber != null && cpe.Product.SerialNumber != null && cpe.Product.SerialNumber.Equals(newCpe.Product.SerialNumber);

            if (RemoteDeviceList.Any(a => chosenOne(a.Model as ICpeRemote)) && newCpe.IsAccessible)
            {
                var deviceViewModel = RemoteDeviceList.First(a => chosenOne(a.Model as ICpeRemote));
                if (deviceViewModel.IsDeviceBusy)
                {
                    deviceViewModel.Model = newCpe;
                    SpectrumElementViewModel element;
                    if (Communication.GetChartElementBySerial(deviceViewModel.SerialNumber, out element))
                    {
                        if (element != null)
                            element.Update(deviceViewModel.ModelWitAntenna.SpectrumData);
                        deviceViewModel.Model.GetDataRequest(BLConsts.eMPBLInterrupts.HSU_CMD, null, 0);
                    }
                    deviceViewModel.IsDeviceBusy = false;
                }
            }
            UpdateButtonsState();
        }
    }
}
