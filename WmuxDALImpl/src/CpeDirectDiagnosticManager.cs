/*
 * Prepares diagnostic data for a directly connected CPE: one selected device entry for that CPE,
 * plus diagnostic items chosen from the CPE's current status. CreateDiagnosticData runs the base
 * setup and takes the CPE from the IoC container. It then builds the items and subscribes the base
 * transition handler to the CPE's state machine. It passes the result to the callback before
 * returning. The items later read the same device list through DiagnosticManagerBase while they
 * collect.
 */
namespace WmuxDALImpl
{
    using Caliburn.Micro;
    using LogoFX.Async;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    internal class CpeDirectDiagnosticManager : DiagnosticManagerBase
    {
        /// <summary>
        /// This field is reassigned on every CreateDiagnosticData call. BuildItemsByState reads it,
        /// so it must be set before that method runs.
        /// </summary>
        private ICpeDirect _cpe;

        public override void CreateDiagnosticData(ResultCallback<IDiagnosticData> callback)
        {
            base.CreateDiagnosticData(callback);

            _cpe = IoC.Get<IDataAccess>().CpeDataLayer.CpeDirect;

            var dd = new DiagnosticData();

            // This call depends on _cpe having just been assigned, because the item set follows
            // _cpe.Status.
            BuildItemsByState();
            // Every call to CreateDiagnosticData adds one more subscription of the handler to this
            // event.
            _cpe.StateMachine.TransitionCompleted += new TransitionCompletedEventHandler(StateMachineTransitionCompletedHandler);

            // The list is recreated so that the direct CPE is its only entry.
            _desiredCpesList = new System.Collections.Generic.List<IDiagnosticDevice>();
            
            // The entry is marked selected so that items which skip unselected entries still query
            // this CPE.
            DesiredCpesList.Add(new DiagnosticDevice(_cpe)
                                    {
                                        IsSelected = true,                                         
                                    });
                                        
            dd.DiagnosticCpes = DesiredCpesList;
            dd.DiagnosticItems = _diagnosticItems;

            callback(new AsyncResponceEventArgs<IDiagnosticData>(dd));
        }

        private void BuildItemsByState()
        {
            // STATE_SERVICE gives system, events and alarms. STATE_BOOT_STANDALONE gives system
            // and events only. Disabled, noncertified and operational states add link info, site
            // and monitor. Boot master, boot slave, spectrum and alignment states get the same set
            // without monitor. Any other status assigns nothing, so _diagnosticItems keeps its
            // earlier value.
            switch (_cpe.Status)
            {
                case BLConsts.eBtsStates.STATE_SERVICE:
                    _diagnosticItems = new System.Collections.Generic.List<IDiagnosticItem>
                    {
                        new SystemDiagnosticItem(),
                        new EventsDiagnosticItem(),
                        new ActiveAlarmsDiagnosticItem()
                    };
                    break;
                case BLConsts.eBtsStates.STATE_BOOT_STANDALONE:
                    _diagnosticItems = new System.Collections.Generic.List<IDiagnosticItem>
                    {
                        new SystemDiagnosticItem(),
                        new EventsDiagnosticItem()
                    };
                    break;
                case BLConsts.eBtsStates.STATE_DISABLED:
                case BLConsts.eBtsStates.STATE_NONCERTIFIED:
                case BLConsts.eBtsStates.STATE_OPERATIONAL:
                    _diagnosticItems = new System.Collections.Generic.List<IDiagnosticItem>
                    {
                        new SystemDiagnosticItem(),
                        new EventsDiagnosticItem(),
                        new LinkInfoDiagnosticItem(),
                        new SiteDiagnosticItem(),
                        new MonitorDiagnosticItem(),                            
                        new ActiveAlarmsDiagnosticItem()
                    };

                    // Optional items are appended after the fixed ones, so they always come last
                    // in the report order.
                    if (_cpe.Support.PmSupported)
                    {
                        _diagnosticItems.Add(new PerforMonDiagnosticItem());
                    }

                    if (_cpe.Support.SpectrumSupported)
                    {
                        _diagnosticItems.Add(new SpectrumAnalisysDiagnosticItem());
                    }
                    break;
                case BLConsts.eBtsStates.STATE_BOOT_MASTER:
                case BLConsts.eBtsStates.STATE_BOOT_SLAVE:
                case BLConsts.eBtsStates.STATE_SPECTRUM:
                case BLConsts.eBtsStates.STATE_ALIGNMENT:
                    _diagnosticItems = new System.Collections.Generic.List<IDiagnosticItem>
                    {
                        new SystemDiagnosticItem(),
                        new EventsDiagnosticItem(),
                        new LinkInfoDiagnosticItem(),
                        new SiteDiagnosticItem(),                                         
                        new ActiveAlarmsDiagnosticItem()
                    };

                    // This case uses the same feature checks as the operational group.
                    if (_cpe.Support.PmSupported)
                    {
                        _diagnosticItems.Add(new PerforMonDiagnosticItem());
                    }
                    if (_cpe.Support.SpectrumSupported)
                    {
                        _diagnosticItems.Add(new SpectrumAnalisysDiagnosticItem());
                    }
                    break;
            }
        }
    }
}
