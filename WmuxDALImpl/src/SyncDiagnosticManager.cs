/*
 * Builds diagnostic data for a single sync device. The item list comes from the device's status,
 * and the shared DesiredCpesList is replaced by a list holding only that device, so entry 0 is the
 * sync device. The result goes to the callback before the method returns.
 */
using System.Collections.Generic;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    class SyncDiagnosticManager : DiagnosticManagerBase
    {

        private ISyncDevice _syncDevice;

        public override void CreateDiagnosticData(ResultCallback<IDiagnosticData> callback)
        {
            base.CreateDiagnosticData(callback);
            _syncDevice = IoC.Get<IDataAccess>().SyncDataLayer.SyncDevice;

            var diagnosticData = new DiagnosticData();

            BuildItemsByState();

            // The shared list is replaced through the _desiredCpesList field and then filled
            // through the DesiredCpesList property.
            DiagnosticManagerBase._desiredCpesList = new List<IDiagnosticDevice>();

            DiagnosticManagerBase.DesiredCpesList.Add(new DiagnosticDevice(_syncDevice) { IsSelected = true });
            
            diagnosticData.DiagnosticCpes = DiagnosticManagerBase.DesiredCpesList;
            
            diagnosticData.DiagnosticItems = _diagnosticItems;

            callback(new AsyncResponceEventArgs<IDiagnosticData>(diagnosticData));
        }

        private void BuildItemsByState()
        {
            // Only Configure, Operational and ConnectionLost are handled; any other status keeps
            // the previous _diagnosticItems.
            switch ( _syncDevice.Status )
            {
                
                case BLConsts.eBtsStates.enDSOper_DeviceConfigure: //"Configure"
                case BLConsts.eBtsStates.enDSOper_DeviceOperational:
                    _diagnosticItems = new List<IDiagnosticItem>
                                           {
                                               new SystemDiagnosticItem(),
                                               new EventsDiagnosticItem(),
                                               new SiteDiagnosticItem(),
                                               new MonitorDiagnosticItem(),
                                               new ActiveAlarmsDiagnosticItem(),
                                           };
                    break;
                // A lost connection leaves only the system and event items.
                case BLConsts.eBtsStates.enDSOper_DeviceConnectionLost:
                    _diagnosticItems = new List<IDiagnosticItem>
                                           {
                                               new SystemDiagnosticItem(),
                                               new EventsDiagnosticItem(),
                                           };
                    break;
            }
        }
    }
}
