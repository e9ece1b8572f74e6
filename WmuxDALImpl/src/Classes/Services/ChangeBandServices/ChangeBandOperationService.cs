/*
 * Changes the band of a sector made of a base station and its CPEs, built on
 * ChangeBandOperationServiceBase. ChangeSectorBand takes the first IBts in the list. If that BTS
 * lacks VLAN support, it is changed alone. Otherwise the CPEs that lack VLAN support are changed
 * one at a time first, and the sector change follows. Per-CPE failures become warnings in one
 * shared response, which is passed to the caller's callback at the end.
 * SendSectorChangeBandCommand and PostChangeBandOperations override the base steps for sending the
 * sector command and the follow-up settings.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALImpl.Holders;
using WmuxDALIntefaces;
using LogoFX.Async;

namespace WmuxDALImpl.Classes.Services.ChangeBandServices
{
    public class ChangeBandOperationService : ChangeBandOperationServiceBase, IChangeBandOperationService, IProgressReporter
    {
        public ChangeBandOperationService()
        {
            // Replaces the wait value kept by the base class.
            _timeToWaitForFinish = 7000;
        }

        /// <summary>
        /// Takes devices from the front of the list, so the caller's list ends up empty. Each
        /// change finishes before the next one starts, and callback runs once the list is empty.
        /// </summary>
        private void ChangeBandForNotSupportedDevices(List<IDevice> devices, IBand selectedBand, AsyncResponceEventArgs<IChangeBandResponse> changeBandResponse, Action callback)
        {
            if (devices.Count == 0)
            {
                callback();
                return;
            }

            var device = devices.First();
            devices.Remove(device);

            // Inaccessible devices, and devices that do support VLAN, are skipped with no change
            // and no warning.
            if (!device.IsAccessible || device.Support.VlanSuppoted)
            {
                ChangeBandForNotSupportedDevices(devices, selectedBand, changeBandResponse, callback);
                return;
            }

            // The band is looked up in the device's own list by FreqId, so the device's band
            // object is used rather than selectedBand.
            if (((IHaveAntenna)device).Bands != null)
            {
                var band = ((IHaveAntenna)device).Bands.Find(b => b.FreqId == selectedBand.FreqId);
                if (band != null)
                {
                    ChangeDeviceBand(device, band, e =>
                    {
                        if (e.Error != null)
                        {
                            // A failure does not stop the sequence; it is kept as a "Name:
                            // description" warning.
                            changeBandResponse.Responce.Warnings.Add(String.Format("{0}: {1}", device.Name, e.Error.Description));
                        }

                        ChangeBandForNotSupportedDevices(devices, selectedBand, changeBandResponse, callback);
                    },false);

                    return;
                }
            }

            // A null band list, or a FreqId that is not found, is only logged, and the next device
            // is tried.
            ErrorLogger.addToLog("Could not find band or bands list was null", String.Empty, LogLevel.Error);
            ChangeBandForNotSupportedDevices(devices, selectedBand, changeBandResponse, callback);
        }

        protected override void SendSectorChangeBandCommand(IBts bts, IBand selectedBand, Action<AsyncResponceEventArgs<bool>> callback)
        {
            // The FreqId is staged as an attribute first, then sent by the TaskChangeBand request.
            bts.SetAttributeData(MibAttributes.SectorChangeBand, selectedBand.FreqId);

            bts.SetDataRequest(BLConsts.eMPBLInterrupts.TaskChangeBand, e =>
            {
                if (e.Error != null)
                {
                    // Any request error becomes false with the set-band-failed message, keeping
                    // the original exception.
                    callback(new AsyncResponceEventArgs<bool>(false)
                    {
                        Error = new Error(GlobalResource.frmComboMsg_E201_SET_BAND_FAILED, e.Error.Exception)
                    });
                }
                else
                {
                    callback(new AsyncResponceEventArgs<bool>(true));
                }
            });
        }

        protected override void PostChangeBandOperations(IBts bts, IBand selectedBand)
        {
            if (selectedBand.SwitchOperation == BLConsts.eComboSwitchOperations.MasterSlaveSwitching)
            {
                // For master-slave switching, the BTS operating mode is written as 1 and sent with
                // no callback.
                bts.SetAttributeData(MibAttributes.BtsOpMode, 1);
                bts.SetDataRequest(BLConsts.eMPBLInterrupts.SetBtsParms, null);
            }
        }

        public void ChangeSectorBand(IList<IDevice> devices, IBand selectedBand, Action<AsyncResponceEventArgs<IChangeBandResponse>> callback)
        {
            IBts currBts;
            // When the list holds no IBts, the method returns without calling callback.
            if (devices.OfType<IBts>().Any())
            {
                currBts = devices.OfType<IBts>().First();
            }
            else
            {
                return;
            }

            var changeBandResponse = new AsyncResponceEventArgs<IChangeBandResponse>(new ChangeBandDataHolder());

            if (!currBts.Support.VlanSuppoted)
            {
                // Without VLAN support the BTS is changed alone, and its error, if any, is copied
                // onto the response.
                ChangeDeviceBand(currBts, selectedBand, result =>
                {
                    changeBandResponse.Error = result.Error;
                    callback(changeBandResponse);
                },true);

                return;
            }

            var cpes = devices.OfType<ICpe>().ToList();

            // CPEs lacking VLAN support are changed one by one first. The sector change then runs
            // with the same response, so their warnings reach the caller.
            if (cpes.Any(cpe => !cpe.Support.VlanSuppoted))
            {
                ChangeBandForNotSupportedDevices(cpes.Where(cpe => !cpe.Support.VlanSuppoted).Cast<IDevice>().ToList(), selectedBand, changeBandResponse, () =>
                    StartChangeSectorBand(devices, selectedBand, changeBandResponse, () => callback(changeBandResponse)));
                return;
            }

            StartChangeSectorBand(devices, selectedBand, changeBandResponse, () => callback(changeBandResponse));
        }
    }
}
