/*
 * Asynchronous service that reads the bands available to one device or to a sector of devices and
 * switches them to a chosen band. Results arrive through callbacks, and progress comes through
 * IProgressReporter.
 */
using System;
using System.Collections.Generic;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo;

namespace WmuxDALImpl
{
    public interface IChangeBandOperationService: IProgressReporter
    {
        void GetDeviceBands(IDevice device, Action<AsyncResponceEventArgs<IList<IBand>>> callback);
        void GetSectorBands(IList<IDevice> devices, Action<AsyncResponceEventArgs<IList<IBand>>> callback);
        /// <summary>
        /// Unlike the other members, its callback receives a plain bool rather than
        /// AsyncResponceEventArgs.
        /// </summary>
        void UpdateBandConfiguration(IList<IDevice> device, IBand band, Action<bool> callback);
        void ChangeDeviceBand(IDevice device, IBand band, Action<AsyncResponceEventArgs<bool>> callback, bool attachCounterEvent = true);
        void ChangeSectorBand(IList<IDevice> devices, IBand selectedBand, Action<AsyncResponceEventArgs<IChangeBandResponse>> callback);
    }
}
