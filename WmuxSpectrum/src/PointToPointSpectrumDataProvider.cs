/*
 * Runs a spectrum scan over a point-to-point link, with the local unit as the main device and the
 * remote unit as a second chart element when it can be reached. Starting a scan clears the data of
 * both devices and raises the warning for the device role or range. It then writes a SCAN_FREQ
 * command to a service-command attribute. The attribute is on the local device when that device is
 * a BTS, and on the remote one when the local device is a CPE and the remote is accessible.
 * Site-survey mode leaves the remote out and widens the band limits to the requested range.
 */
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using WmuxSpectrum.ViewModels;

namespace WmuxSpectrum
{
    internal class PointToPointSpectrumDataProvider : SpectrumDataProviderBase
    {
        /// <summary>
        /// Initialised before the constructor body runs, so the title checks at the end of the
        /// constructor can use it.
        /// </summary>
        private readonly IPtpDataLayer _dataLayer = IoC.Get<IDataAccess>().PtpDataLayer;

        public PointToPointSpectrumDataProvider()
        {
            _mainDevice = IoC.Get<IDataAccess>().PtpDataLayer.LocalDevice;
            var remote = IoC.Get<IDataAccess>().PtpDataLayer.RemoteDevice;

            MainDeviceElement = new DeviceElementViewModel(_mainDevice, this) { IsMainDevice = true };
            _deviceElementsList.Add(MainDeviceElement);

            // The remote is skipped when unreachable at construction time or in site-survey mode;
            // it then stays out of both lists for this provider.
            if (remote.IsAccessible && !IsSiteSurvayModeActive)
            {
                var remoteElement = new DeviceElementViewModel(remote, this);
                RemoteDeviceList.Add(remoteElement);
                _deviceElementsList.Add(remoteElement);
            }

            // Example: a BTS local device gives an HBS main title; the remote gets the HBS title
            // only when the local device is a CPE.
            _mainDeviceTitle = _dataLayer.LocalDevice is IBts ? GlobalResource.PtPHbsName : GlobalResource.PtPHsuName;
            _remoteDeviceTitle = _dataLayer.LocalDevice is ICpe ? GlobalResource.PtPHbsName : GlobalResource.PtPHsuName;
        }

        protected override void AddMainDeviceElement()
        {
            AddElementToChart(MainDeviceElement.Model.Product.SerialNumber);

            // Accessibility is checked again here, so a remote that dropped after construction is
            // not added to the chart.
            if (RemoteDeviceList.Count > 0 && RemoteDeviceList[0].Model.IsAccessible && !IsSiteSurvayModeActive)
            {
                AddElementToChart(RemoteDeviceList[0].Model.Product.SerialNumber);
            }
        }

        public override void StartSpectrumProcess()
        {
            StopPressed = false;
            IsUserCanceled = false;

            Communication.UserInvutValidationRequested();

            if (IsSiteSurvayModeActive)
            {
                // Matching the band to the requested range keeps the out-of-range warning in
                // StartLocalSpectrum from firing in site-survey mode.
                MinBandFrequency = MinFrequency;
                MaxBandFrequency = MaxFrequency;
            }

            if (!IsSpectrumConfigValid && !IsSiteSurvayModeActive)
            {
                return;
            }
            StartLocalSpectrum(SetStartCommandCallBack);
        }

        protected override void StartLocalSpectrum(ResultCallback<IUIResponse> callback)
        {
            var mainDevice = MainDeviceElement;

            if (MainDeviceElement.Model == null || mainDevice == null || mainDevice.Model == null)
            {
                return;
            }

            //warning signal
            if (MinFrequency < MinBandFrequency || MaxFrequency > MaxBandFrequency)
            {
                Communication.ErrorNotoficationRequest(
                    SpectrumMessageTypes.SectorOutOfRange);
            }
            else if (!IsSiteSurvayModeActive)
            {
                if (MainDeviceElement.Model is IBts)
                {
                    Communication.ErrorNotoficationRequest(
                        SpectrumMessageTypes.SectorSpectrumWarning);
                }
                else
                {
                    Communication.ErrorNotoficationRequest(
                        SpectrumMessageTypes.CpePointToPointSpectrumWarning);
                }
            }

            if (IsUserCanceled)
                return;

            SpectrumElementViewModel element;

            if (Communication.GetChartElementBySerial(mainDevice.SerialNumber, out element)
                && (element != null))
            {
                mainDevice.ModelWitAntenna.SpectrumData.Clear();
                Communication.ShowSpectrumElementInChartRequest(mainDevice.ModelWitAntenna.SpectrumData, true, false);
            }

            // Each remote chart element gets its cleared data and is marked busy until the scan
            // results arrive.
            RemoteDeviceList.ForEach(remoteDevice =>
            {
                remoteDevice.ModelWitAntenna.SpectrumData.Clear();

                SpectrumElementViewModel elementView;

                if (Communication.GetChartElementBySerial(remoteDevice.Model.Product.SerialNumber, out elementView)
                    && (elementView != null))
                {
                    elementView.Update(remoteDevice.ModelWitAntenna.SpectrumData);
                    elementView.IsElementBusy = true;
                }
            });

            SetOperation(mainDevice.Model, callback,
                new CpeOperationCmd
                {
                    Operation = GlobalConsts.CpeOperation.SCAN_FREQ,
                    FromFreq = MinFrequency,
                    ToFreq = MaxFrequency,
                    Time = SpectrumTimeOut
                });

            SpectrumInProcess();
        }

        protected override void SetOperation(IDevice device, ResultCallback<IUIResponse> callback, CpeOperationCmd cpeOperationCmd)
        {
            string attributeName;

            // A BTS always runs the scan itself with the service-command attribute.
            if (MainDeviceElement.Model is IBts)
            {
                attributeName = MibAttributes.ServiceCommandStr;
            }
            else
            {
                if ((RemoteDeviceList.Count > 0) && RemoteDeviceList[0].Model.IsAccessible)
                {
                    attributeName = MibAttributes.ServiceCommandStr;
                    // A CPE with a reachable remote sends the command to the remote device instead
                    // of the one passed in.
                    device = RemoteDeviceList[0].Model;
                }
                else
                    attributeName = MibAttributes.HsuServiceCommandStr;
            }

            device.SetAttributeData(attributeName, cpeOperationCmd.ToString());
            device.SetDataRequest(BLConsts.eMPBLInterrupts.intSET_OPERATION, callback);
        }

        public override void RefreshData()
        {
            // Fetches the current spectrum results from the main device only.
            MainDeviceElement.Model.GetDataRequest(BLConsts.eMPBLInterrupts.intCMD_SPECTRUM_CMD_ACTION);
        }
    }
}
