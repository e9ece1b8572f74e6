/*
 * Collects spectrum readings from the selected entries of DesiredCpesList one device at a time and
 * then calls WriteDataToFile. CollectDataFromDevices resets the run state and starts the walk.
 * CollectSiteInformation then calls itself after each device, either directly when the device is
 * skipped or from the asynchronous SPECTRUM_GET callback, so at most one request is pending.
 * Per-device problems are appended to ErrorString and do not stop the run. The shared
 * _deviceCounter drives the walk until the list ends or the run is canceled.
 */
using System.Linq;
using LogoFX.Async;
using LogoFX.Client.Core;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    class SpectrumAnalisysDiagnosticItem : DiagnosticItemBase
    {
        public SpectrumAnalisysDiagnosticItem()
            : base(GlobalResource.genMsg_SpectrumAnalysis)
        {
        }

        /// <summary>
        /// Only the first list entry's device is checked before starting. If it is unreachable, the
        /// run ends at once with IsEmptyData set, OperationStatus true and no WriteDataToFile call.
        /// </summary>
        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;
            // These are reset before each run, so ErrorString and the flags reflect only this run.
            _isCollectDataFinished = false;
            ErrorString = string.Empty;
            OperationStatus = false;
            CreateDiagnosticItemHeader();
            if(DiagnosticManagerBase.DesiredCpesList[0].Device.IsAccessible)
            {
                _deviceCounter = 0;
                CollectSiteInformation();
            }
            else
            {
                IsCollectDataFinished = true;
                DiagnosticManagerBase.IsEmptyData = true;
                OperationStatus = true;
                SendFinishReport(_reportCallback);
                return;
            }

        }
        private void CollectSiteInformation()
        {
            // This is the stop condition. With 3 entries the counter walks 0, 1, 2, and at 3
            // (greater than 3 - 1) the gathered data is written and the finish report is sent. A
            // cancel is noticed at the next step and still writes what was collected.
            if (DiagnosticManagerBase.IsCanceled || _deviceCounter > DiagnosticManagerBase.DesiredCpesList.Count - 1)
            {
                IsCollectDataFinished = true;
                OperationStatus = WriteDataToFile();
                SendFinishReport(_reportCallback);
                return;
            }
            var currentDevice = DiagnosticManagerBase.DesiredCpesList[_deviceCounter].Device;
            // The counter advances before any request, so every recursive call below moves on to
            // the next entry; index _deviceCounter - 1 is the device handled now.
            _deviceCounter++;
            if (DiagnosticManagerBase.DesiredCpesList[_deviceCounter - 1].IsSelected)
            {
                // Unreachable devices are noted and skipped, and devices without spectrum support
                // are skipped without a note.
                if (!currentDevice.IsAccessible)
                {
                    ErrorString += currentDevice.Name + " - Unreachable; ";
                    CollectSiteInformation();
                    return;
                }
                if (!currentDevice.Support.SpectrumSupported)
                {
                    CollectSiteInformation();
                    return;
                }
                // The method returns right after issuing the request, and the walk resumes only
                // when this callback runs.
                currentDevice.GetDataRequest(BLConsts.eMPBLInterrupts.SPECTRUM_GET, resp =>
                                                                                             {
                                                                                                 // A null response, or one carrying an Error, is
                                                                                                 // recorded as a timeout for this device.
                                                                                                 if (resp == null || resp.Error != null)
                                                                                                 {
                                                                                                     ErrorString +=
                                                                                                         currentDevice.
                                                                                                             Name +
                                                                                                         " - Timeout; ";
                                                                                                     CollectSiteInformation
                                                                                                         ();
                                                                                                 }
                                                                                                 else
                                                                                                 {
                                                                                                     // The payload must be an ISpectrumElement; anything
                                                                                                     // else is noted as wrong data and skipped.
                                                                                                     if (resp.Responce == null || resp.Responce.DataObject == null || !(resp.Responce.DataObject is ISpectrumElement))
                                                                                                     {
                                                                                                         ErrorString += currentDevice.Name + " - Wrong Data; ";
                                                                                                         CollectSiteInformation();
                                                                                                         return;
                                                                                                     }
                                                                                                     // Each device adds one line: its raw spectrum text
                                                                                                     // with fields joined by m_delimeter.
                                                                                                     var temp = (resp.Responce.DataObject as ISpectrumElement).ToRawString(m_delimeter);
                                                                                                     m_mainStringBuilder.Append(temp).Append(
                                                                                                         System.
                                                                                                             Environment
                                                                                                             .NewLine);
                                                                                                     CollectSiteInformation
                                                                                                         ();
                                                                                                 }
                                                                                             });
                return;
            }
            CollectSiteInformation();
        }
    }
}
