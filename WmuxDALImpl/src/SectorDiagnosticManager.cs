/*
 * Prepares diagnostic data for a sector. The BTS is the first, selected entry of DesiredCpesList,
 * followed by every sector CPE whose state is not CPE_DEREGISTERED, each left unselected. The item
 * list is chosen from the BTS status and the features it supports. CreateDiagnosticData runs the
 * base setup, takes the BTS from the IoC container and builds the items. It then subscribes the
 * base transition handler to the BTS state machine, builds the device list, and passes the result
 * to the callback before returning.
 */
namespace WmuxDALImpl
{
    using System.Linq;
    using Caliburn.Micro;
    using LogoFX.Async;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    internal class SectorDiagnosticManager : DiagnosticManagerBase
    {
        /// <summary>
        /// This field is reassigned on each CreateDiagnosticData call. BuildItemsByState reads its
        /// status and support flags, so it must be set first.
        /// </summary>
        private IBts _bts = null;

        public override void CreateDiagnosticData(ResultCallback<IDiagnosticData> callback)
        {
            base.CreateDiagnosticData(callback);

            _bts = IoC.Get<IDataAccess>().Sector.Bts;

            var dd = new DiagnosticData();
            // This call depends on _bts having just been assigned.
            BuildItemsByState();
            // Every call to CreateDiagnosticData adds one more subscription of the handler to this
            // event.
            _bts.StateMachine.TransitionCompleted += new TransitionCompletedEventHandler(StateMachineTransitionCompletedHandler);

            // The BTS must stay at index 0. ActiveAlarms and PerforMon decide from the first
            // entry's device whether to collect anything at all.
            DesiredCpesList = new System.Collections.Generic.List<IDiagnosticDevice>
                    {
                        new DiagnosticDevice(_bts)
                        {
                            IsSelected = true
                        }
                    };

            // Deregistered CPEs are left out. For example, a sector with 4 CPEs, 1 of them
            // deregistered, gives 4 entries: the BTS plus 3 CPEs.
            UpdateCpesList(IoC.Get<IDataAccess>().Sector.Cpes.Where(syncCpes => syncCpes.LinkState != BLConsts.eCpeStates.CPE_DEREGISTERED));

            dd.DiagnosticCpes = DesiredCpesList;
            dd.DiagnosticItems = _diagnosticItems;

            callback(new AsyncResponceEventArgs<IDiagnosticData>(dd));
        }

        private void UpdateCpesList(System.Collections.Generic.IEnumerable<IDevice> cpes)
        {
            foreach (var sc in cpes)
            {
                // CPEs start unselected, so items that skip unselected entries query only the BTS
                // unless IsSelected is later set on a CPE.
                DesiredCpesList.Add(new DiagnosticDevice(sc)
                                    {
                                        IsSelected = false, 
                                        Name = sc.Name
                                    });
            }
        }

        private void BuildItemsByState()
        {
                // STATE_SERVICE gives system, events and alarms, and STATE_BOOT_STANDALONE gives
                // system and events only. Disabled, noncertified and operational states add sector
                // info, site, monitor and restriction table. Install, boot master, boot slave,
                // spectrum and alignment states add only sector info and site. Any other status
                // assigns nothing, so _diagnosticItems keeps its earlier value.
                switch (_bts.Status)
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
                            new SectorInfoDiagnosticItem(),
                            new SiteDiagnosticItem(),
                            new MonitorDiagnosticItem(),
                            new RestrictionTableDiagnosticItem(),
                            new ActiveAlarmsDiagnosticItem()
                        };

                        // Items for supported features are appended after the fixed set, in the
                        // order PM, spectrum, utilization, then service categories.
                        if (_bts.Support.PmSupported)
                        {
                            _diagnosticItems.Add(new PerforMonDiagnosticItem());
                        }

                        if (_bts.Support.SpectrumSupported)
                        {
                            _diagnosticItems.Add(new SpectrumAnalisysDiagnosticItem());
                        }

                        // Utilization is added only when dynamic bandwidth allocation is supported
                        // and Gen4 is not. A BTS supporting both gets no utilization item.
                        if (_bts.Support.DynamicBandwidthAllocation &&!_bts.Support.Gen4Supported)
                        {
                            _diagnosticItems.Add(new UtilizationDiagnosticItem());
                        }


                        // A RADIUS-capable BTS also gets service categories.
                        if (_bts.Support.RadiusSupported)
                        {
                            _diagnosticItems.Add(new ServiceCategoriesDiagnosticItem());
                        }
                        break;
                    case BLConsts.eBtsStates.STATE_INSTALL:
                    case BLConsts.eBtsStates.STATE_BOOT_MASTER:
                    case BLConsts.eBtsStates.STATE_BOOT_SLAVE:
                    case BLConsts.eBtsStates.STATE_SPECTRUM:
                    case BLConsts.eBtsStates.STATE_ALIGNMENT:
                        _diagnosticItems = new System.Collections.Generic.List<IDiagnosticItem>
                        {
                            new SystemDiagnosticItem(),
                            new EventsDiagnosticItem(),
                            new SectorInfoDiagnosticItem(),
                            new SiteDiagnosticItem(),                            
                            new ActiveAlarmsDiagnosticItem()
                        };

                        // This group has no monitor, restriction table or utilization item. It
                        // keeps the PM, spectrum and RADIUS checks.
                        if (_bts.Support.PmSupported)
                        {
                            _diagnosticItems.Add(new PerforMonDiagnosticItem());
                        }

                        if (_bts.Support.SpectrumSupported)
                        {
                            _diagnosticItems.Add(new SpectrumAnalisysDiagnosticItem());
                        }

                        if (_bts.Support.RadiusSupported)
                        {
                            _diagnosticItems.Add(new ServiceCategoriesDiagnosticItem());
                        }
                        break;
                }
        }
    }
}
