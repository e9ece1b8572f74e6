/*
 * Builds the diagnostic data for a point-to-point link. It picks up the BTS, CPE, local and remote
 * devices from the data layer, chooses the diagnostic items from the local device's status, and
 * fills the shared DesiredCpesList with the link ends to diagnose. Both results are packed into a
 * DiagnosticData that is handed to the callback before CreateDiagnosticData returns. The device
 * fields must be set before BuildItemsByState runs, since it reads them.
 */
using System.Collections.Generic;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALImpl.Classes.GetDiagnostic.DiagnosticItems;

namespace WmuxDALImpl
{
    class PointToPointDiagnosticManager : DiagnosticManagerBase
    {
        /// <summary>
        /// These device references are refreshed from the IoC data layer on each
        /// CreateDiagnosticData call and read afterwards by BuildItemsByState.
        /// </summary>
        private IBtsPtp _btsDevice;
        private ICpePtp _cpeDevice;
        private ILocalDevice _localDevice;
        private IRemoteDevice _remoteDevice;

        public override void CreateDiagnosticData(ResultCallback<IDiagnosticData> callback)
        {
            base.CreateDiagnosticData(callback);
            _btsDevice = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
            _cpeDevice = IoC.Get<IDataAccess>().PtpDataLayer.Cpe;
            _localDevice = IoC.Get<IDataAccess>().PtpDataLayer.LocalDevice;
            _remoteDevice = IoC.Get<IDataAccess>().PtpDataLayer.RemoteDevice;

            // diagnostic shows 'null' 
            var diagnosticData = new DiagnosticData();

            // This must follow the four assignments above, because the item list depends on
            // _localDevice.Status and the service-config item reads the BTS, remote and CPE
            // devices.
            BuildItemsByState();

            // The transition handler is attached to the local device's state machine here, once
            // per call of this method.
            _localDevice.StateMachine.TransitionCompleted += StateMachineTransitionCompletedHandler;
            
            // DesiredCpesList is static on DiagnosticManagerBase, so this replaces the list that
            // every diagnostic item sees. ServiceCategoriesDiagnosticItem, for one, reads only
            // entry 0 and acts only if it is a BTS.
            DiagnosticManagerBase.DesiredCpesList = new List<IDiagnosticDevice>();
            // When the local device is a BTS it goes first, followed by the remote. Otherwise the
            // remote goes first, so entry 0 is the remote device when it is accessible and the
            // local device when it is not.
            if (_localDevice is IBtsPtp)
            {
                 DiagnosticManagerBase.DesiredCpesList.Add(new DiagnosticDevice(_localDevice) { IsSelected = true });

                if (_remoteDevice.IsAccessible)
                {
                    DiagnosticManagerBase.DesiredCpesList.Add(new DiagnosticDevice(_remoteDevice) { IsSelected = true });
                }
            }
            else
            {
                if (_remoteDevice.IsAccessible)
                {
                    DiagnosticManagerBase.DesiredCpesList.Add(new DiagnosticDevice(_remoteDevice) { IsSelected = true });
                }

                DiagnosticManagerBase.DesiredCpesList.Add(new DiagnosticDevice(_localDevice) { IsSelected = true });
            }

            diagnosticData.DiagnosticCpes = DiagnosticManagerBase.DesiredCpesList;
            diagnosticData.DiagnosticItems = _diagnosticItems;
            callback(new AsyncResponceEventArgs<IDiagnosticData>(diagnosticData));
        }

        private void BuildItemsByState()
        {
            // A status that matches no case leaves _diagnosticItems as it was before the call.
            switch (_localDevice.Status)
            {
                // Installation collects only the system, events and active-alarm items; a lost
                // connection below leaves just system and events.
                case BLConsts.eBtsStates.enDSOper_Installation:
                    _diagnosticItems = new List<IDiagnosticItem>
                                           {
                                               new SystemDiagnosticItem(),
                                               new EventsDiagnosticItem(),
                                               new ActiveAlarmsDiagnosticItem(),
                                           };
                    break;
                case BLConsts.eBtsStates.enDSOper_DeviceConnectionLost:
                    _diagnosticItems = new List<IDiagnosticItem>
                                           {
                                               new SystemDiagnosticItem(),
                                               new EventsDiagnosticItem(),
                                           };
                    break;
                // Configure and Operational get the full item set. The service-config item
                // receives values taken now: whether the remote device is accessible and whether
                // the CPE link state is LINKED.
                case BLConsts.eBtsStates.enDSOper_DeviceConfigure: //"Configure"
                case BLConsts.eBtsStates.enDSOper_DeviceOperational:
                    _diagnosticItems = new List<IDiagnosticItem>
                                           {
                                               new SystemDiagnosticItem(),
                                        new EventsDiagnosticItem(),
                                        new Classes.GetDiagnostic.DiagnosticItems.PtpLinkInfoDiagnosticItem(),  
                                        new SiteDiagnosticItem(),
                                               new MonitorDiagnosticItem(),
                                               new ActiveAlarmsDiagnosticItem(),
                                               new ServiceConfigDiagnosticItem(_btsDevice,
                                                   _remoteDevice.IsAccessible,
                                                   _cpeDevice.LinkState == BLConsts.eCpeStates.enDSOper_WIMACI_LINK_STATUS_LINKED),
                                               new PerforMonDiagnosticItem(),
                                               new SpectrumAnalisysDiagnosticItem()
                                           };
                    break;
                // The starting, loading, synchronizing and maintenance states get the operational
                // list without the monitor and service-config items.
                case BLConsts.eBtsStates.enDSOper_DeviceStarting:
                case BLConsts.eBtsStates.enDSOper_DeviceInitializing:
                case BLConsts.eBtsStates.enDSOper_DeviceLoading:
                case BLConsts.eBtsStates.enDSOper_DeviceSynchronizing:
                case BLConsts.eBtsStates.enDSOper_DeviceMaintenance:
                    _diagnosticItems = new List<IDiagnosticItem>
                                           {
                                               new SystemDiagnosticItem(),
                                        new EventsDiagnosticItem(),
                                        new Classes.GetDiagnostic.DiagnosticItems.PtpLinkInfoDiagnosticItem(),  
                                        new SiteDiagnosticItem(),
                                               new ActiveAlarmsDiagnosticItem(),
                                               new PerforMonDiagnosticItem(),
                                               new SpectrumAnalisysDiagnosticItem()
                                           };
                    break;
            }
        }
    }
}
