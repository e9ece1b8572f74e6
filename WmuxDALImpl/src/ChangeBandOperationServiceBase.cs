/*
 * Collects the bands that a base station and all of its accessible CPEs have in common, and runs a
 * sector band change whose end is found by timers that poll link counters. GetSectorBands reads
 * the BTS bands and then runs GetIntesectedBands on a BackgroundWorker. That method queries each
 * CPE in turn, blocks on a monitor until every first-pass reply is in, and queries the failed CPEs
 * once more. The reply callbacks share a counter, a retry list and a result object, all guarded by
 * _dataLockObject. StartChangeSectorBand sends the command through a subclass, then a progress
 * timer and a timeout timer race under one lock to finish the operation.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Windows.Threading;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Data;
using Timer = System.Timers.Timer;
namespace WmuxDALImpl
{
    /// <summary>
    /// Subclasses supply the actual band command and the steps after the change. The counter hooks
    /// default to no validation.
    /// </summary>
    public abstract class ChangeBandOperationServiceBase : IProgressReporter
    {
        /// <summary>
        /// Interval of the timeout timer in milliseconds, also used as the progress denominator. It
        /// is set to 30000 only when counters exist, so a subclass must set a positive value
        /// otherwise, because the Timer constructor rejects zero.
        /// </summary>
        protected int _timeToWaitForFinish;
        private int _totalCpesCount;
        /// <summary>
        /// Replies still outstanding in the current pass. It is decremented under the lock and
        /// reset to the retry count before the second pass.
        /// </summary>
        private int _countThroughProgress;
        private bool _errorOccured;
        /// <summary>
        /// Result whose Responce narrows with each good reply. Its Error holds the most recent
        /// failure seen once retries are no longer allowed.
        /// </summary>
        private AsyncResponceEventArgs<IList<IBand>> _intersectResponseData;
        private Action<AsyncResponceEventArgs<IList<IBand>>> _responceCallback;
        private object _dataLockObject = new object();
        /// <summary>
        /// True during the first pass, so failures are queued for retry. False during the retry
        /// pass, so failures become errors.
        /// </summary>
        private bool _retryAllowed;
        private List<ICpe> _accessibleCpes;

        public event Action<double> ProgressValueChanged;

        private List<ICpe> _retryList;

        /// <summary>
        /// Blocks its thread with sleeps and Monitor.Wait, so it must not run on the UI thread. The
        /// callback runs later on a reply thread, not on the caller's thread.
        /// </summary>
        protected void GetIntesectedBands(List<ICpe> cpes, AsyncResponceEventArgs<IList<IBand>> intersectResponse, Action<AsyncResponceEventArgs<IList<IBand>>> callback)
        {
            _errorOccured = false;
            _retryAllowed = true;
            // Callers must pass at least one accessible CPE. With none, no request is sent and the
            // callback is never invoked.
            _accessibleCpes = cpes.Where(a => a.IsAccessible).ToList();
            _totalCpesCount = _accessibleCpes.Count;
            _countThroughProgress = _totalCpesCount;
            _intersectResponseData = intersectResponse;
            _responceCallback = callback;
            _retryList = new List<ICpe>();
            foreach (var cpeLocal in _accessibleCpes)
            {
                RetreiveBands(cpeLocal);

                // Spaces the requests out, so the first pass takes at least two seconds per CPE,
                // for example ten seconds for five CPEs.
                Thread.Sleep(2000);
            }

            // Every first-pass response is counted before the retry list is read.
            lock (_dataLockObject)
            {
                // The loop guards against early wakeups. PulseAll is only sent when the counter
                // reaches zero. Wait reacquires the lock only after the last callback leaves it,
                // so any retry entry that callback adds is already in the list.
                while (_countThroughProgress > 0)
                {
                    Monitor.Wait(_dataLockObject);
                }
            }

            // The retry pass does not wait here. Its last reply delivers the final callback
            // instead.
            if (_retryList.Any())
            {
                _retryAllowed = false;
                // The counter is reset before any retry request is sent, so retry replies count
                // down from the retry total. Progress still divides by _totalCpesCount: with 4
                // CPEs and 2 retries, one retry reply gives 100 - 1*100/4 = 75.
                _countThroughProgress = _retryList.Count;
                foreach (var cpeLocal in _retryList)
                {
                    GlobalMethods.Log("ChangeBand DEBUG: Retry list is started", false);
                    RetreiveBands(cpeLocal);
                    Thread.Sleep(5000);
                }
            }
        }

        /// <summary>
        /// Sends one band request and merges the reply into the shared state under _dataLockObject.
        /// </summary>
        private void RetreiveBands(ICpe cpeLocal)
        {
            GlobalMethods.Log("ChangeBand DEBUG: device CPE ID: " + cpeLocal.CpeId + " entered the queue", false);
            cpeLocal.GetDataRequest(BLConsts.eMPBLInterrupts.MPBL_INTERRUPT_WMUX_COMBO_SWITCH_BAND, cpeResponse =>
            {
                GlobalMethods.Log("ChangeBand DEBUG: device CPE ID: " + cpeLocal.CpeId + " returned", false);
                lock (_dataLockObject)
                {
                    GlobalMethods.Log("ChangeBand DEBUG: device CPE ID: " + cpeLocal.CpeId + " entered the lock", false);
                    // The counter is decremented before the reply is examined, so failed replies
                    // also count toward completion.
                    _countThroughProgress -= 1;
                    GlobalMethods.Log("ChangeBand DEBUG: device CPE ID: " + cpeLocal.CpeId + " . Counter decreased to " + _countThroughProgress, false);
                    if (_countThroughProgress == 0)
                    {
                        Monitor.PulseAll(_dataLockObject);
                    }
                    if (cpeResponse.Error != null && !_errorOccured)
                    {
                        // During the first pass a failing CPE is queued and the callback returns
                        // early. That skips the progress update and the final callback, which the
                        // retry pass then provides.
                        if (_retryAllowed)
                        {
                            GlobalMethods.Log("ChangeBand DEBUG: device CPE ID: " + cpeLocal.CpeId + " returned with error and added to retry list " + cpeResponse.Error, false);
                            _retryList.Add(cpeLocal);
                            return;
                        }
                        GlobalMethods.Log("ChangeBand DEBUG: device CPE ID: " + cpeLocal.CpeId + " returned with error - " + cpeResponse.Error, false);
                         // The error text has the CPE name in parentheses, and a later failure
                         // overwrites an earlier one.
                         string errorResult =  $"{cpeResponse.Error.Description}({cpeLocal.Name})" ;
                        _intersectResponseData.Error = new Error(errorResult, cpeResponse.Error.Exception);
                    }
                    else if (!_errorOccured)
                    {
                        GlobalMethods.Log("ChangeBand DEBUG: device CPE ID: " + cpeLocal.CpeId + " returned good", false);
                        // A missing, empty or non-list payload leaves the intersection unchanged.
                        // For example, BTS {A,B,C} and CPE {B,C,D} give {B,C}. LINQ Intersect
                        // compares bands with their default equality.
                        var data = cpeResponse.Responce.DataObject as List<IBand>;
                        if (data != null && data.Count > 0)
                        {
                            cpeLocal.Bands = data;
                            _intersectResponseData.Responce = _intersectResponseData.Responce.Intersect(data).ToList();
                        }
                    }
                    if (_countThroughProgress == 0)
                    {
                        GlobalMethods.Log("ChangeBand DEBUG: device CPE ID: " + cpeLocal.CpeId + " is last one and it send final callback", false);

                        // When the last first-pass reply arrives and retries are pending, nothing
                        // is reported yet, because the retry pass will finish the job.
                        if (_retryList.Any() && _retryAllowed)
                        {
                            return;
                        }

                        // Progress is posted to the UI thread, but the callback itself runs on the
                        // reply thread.
                        Dispatch.BeginOnUiThread(() => OnProgressValueChanged(100));
                        _responceCallback(_intersectResponseData);

                    }
                    else
                    {
                        GlobalMethods.Log("ChangeBand DEBUG: device CPE ID: " + cpeLocal.CpeId + " Update count progress", false);
                        // Uses integer percentages: with 4 CPEs and 3 still pending, 100 - 300/4 =
                        // 25.
                        Dispatch.BeginOnUiThread(() => OnProgressValueChanged(100 - (_countThroughProgress * 100 / _totalCpesCount)));
                    }
                }
            });
        }

        /// <summary>
        /// Returns without invoking the callback when the devices contain no IBts.
        /// </summary>
        protected void StartChangeSectorBand(IList<IDevice> devices, IBand selectedBand, AsyncResponceEventArgs<IChangeBandResponse> changeBandResponse, Action callback)
        {
            IBts bts;
            if (devices.OfType<IBts>().Any())
            {
                bts = devices.OfType<IBts>().First();
            }
            else
            {
                return;
            }

            // The link count is taken before the change and compared at the end to decide whether
            // to add a warning.
            int numOfOpenLinks = bts.NumberOfLinks;

            var formerCounters = GetCounters(devices);
            bool countersValidationRequired = false;
            // Validation runs only when GetCounters returns entries. The base version returns
            // null, so without an override the change ends only by timeout.
            if (formerCounters != null && formerCounters.Count > 0)
            {
                _timeToWaitForFinish = 30000;
                countersValidationRequired = true;
            }

            SendSectorChangeBandCommand(bts, selectedBand, (result) =>
            {
                // Only a false response that carries an Error counts as failure. A false response
                // without an Error proceeds as success.
                if (result.Responce == false && result.Error != null)
                {
                    changeBandResponse.Error = result.Error;
                    callback();
                }
                else
                {
                    OnProgressValueChanged(0);
                    int secondsProgress = 0;
                    bool? finished = null;
                    // The two timers fire on pool threads. The shared lock, together with
                    // StopTimers nulling the captured timer variables, lets only the first handler
                    // that stops the timers invoke the callback.
                    object timersLock = new object();
                    Timer progressTimer = new Timer(1000);
                    Timer timer = new Timer(_timeToWaitForFinish);
                    progressTimer.Elapsed += (s, e) =>
                    {
                        lock (timersLock)
                        {
                            if (progressTimer == null)
                            {
                                return;
                            }
                            // Advances one second per tick. With a 30000 ms timeout, the third
                            // tick reports 3*1000/30000*100 = 10.
                            OnProgressValueChanged(++secondsProgress * 1000d / _timeToWaitForFinish * 100d);

                            // Counters are polled each second until a check returns true. After
                            // that, ticks only update progress.
                            if (countersValidationRequired && finished != true)
                            {
                                var currentCounters = GetCounters(devices);
                                if (currentCounters != null && currentCounters.Count > 0)
                                {
                                    // A null result means the counters no longer match and ends
                                    // the change with an error and ResetRequired. True ends it
                                    // successfully only if the counter count equals the current
                                    // link count plus one.
                                    finished = CheckCountersForFinish(formerCounters, currentCounters);
                                    if (finished == null)
                                    {
                                        ErrorLogger.addToLog("current counters not match former", "Change Band", LogLevel.Error);
                                        StopTimers(ref progressTimer, ref timer);
                                        changeBandResponse.Error = new Error(GlobalResource.ChangeBandNumberOfLinksChanged);
                                        changeBandResponse.Responce.ResetRequired = true;
                                        PostChangeBandOperations(bts, selectedBand);
                                        callback();
                                    }
                                    else if (finished == true && currentCounters.Count == bts.NumberOfLinks + 1)
                                    {
                                        ErrorLogger.addToLog("all devices finished change band", "Change Band", LogLevel.Info);
                                        StopTimers(ref progressTimer, ref timer);
                                        OnProgressValueChanged(100);
                                        if (numOfOpenLinks != bts.NumberOfLinks)
                                        {
                                            changeBandResponse.Responce.Warnings.Add(GlobalResource.ChangeBandNumberOfLinksChanged);
                                        }
                                        PostChangeBandOperations(bts, selectedBand);
                                        callback();
                                    }
                                    else
                                    {
                                        // For a BTS that is not local, a counter refresh is
                                        // requested so that the next tick reads new values.
                                        if (!bts.IsLocal)
                                        {
                                            bts.GetDataRequest(BLConsts.eMPBLInterrupts.MPBL_INTERRUPT_WMUX_CHANGE_BAND_GET_BACK_LINK_COUNTER);
                                        }
                                        ErrorLogger.addToLog("not all devices finished change band. finished result " + finished, "Change Band", LogLevel.Info);
                                    }
                                }
                                else
                                {
                                    // An empty or missing counter set is handled like a mismatch.
                                    ErrorLogger.addToLog("no current counters received", "Change Band", LogLevel.Error);
                                    StopTimers(ref progressTimer, ref timer);
                                    changeBandResponse.Error = new Error(GlobalResource.ChangeBandNumberOfLinksChanged);
                                    changeBandResponse.Responce.ResetRequired = true;
                                    PostChangeBandOperations(bts, selectedBand);
                                    callback();
                                }
                            }
                        }
                    };
                    // Ends the change when the full wait elapses, unless a progress tick has
                    // already stopped the timers.
                    timer.Elapsed += (s, e) =>
                    {
                        lock (timersLock)
                        {
                            if (timer == null)
                            {
                                return;
                            }
                            ErrorLogger.addToLog(string.Format("time To Wait For Finish elapsed {0} seconds", _timeToWaitForFinish),
                                "Change Band",
                                LogLevel.Info);
                            StopTimers(ref progressTimer, ref timer);
                            if (numOfOpenLinks != bts.NumberOfLinks)
                            {
                                changeBandResponse.Responce.Warnings.Add(GlobalResource.ChangeBandNumberOfLinksChanged);
                            }
                            // Only a last check of false is an error here. Null cannot reach this
                            // point, and true, or no validation at all, passes.
                            if (countersValidationRequired && finished == false)
                            {
                                changeBandResponse.Error = new Error(GlobalResource.ChangeBandNumberOfLinksChanged);
                                changeBandResponse.Responce.ResetRequired = true;
                            }
                            PostChangeBandOperations(bts, selectedBand);
                            callback();
                        }
                    };

                    timer.Start();
                    progressTimer.Start();

                }
            });
        }

        /// <summary>
        /// The ref parameters clear the handlers' captured variables, which is how the other
        /// handler detects that the change has already finished.
        /// </summary>
        private static void StopTimers(ref Timer progressTimer, ref Timer timer)
        {
            progressTimer.Enabled = false;
            progressTimer.Close();
            progressTimer = null;
            timer.Enabled = false;
            timer.Close();
            timer = null;
        }

        protected abstract void SendSectorChangeBandCommand(IBts bts, IBand selectedBand, Action<AsyncResponceEventArgs<bool>> callback);

        protected abstract void PostChangeBandOperations(IBts bts, IBand selectedBand);


        /// <summary>
        /// The default gives no counters, which turns validation off.
        /// </summary>
        protected virtual Dictionary<string, int> GetCounters(IEnumerable<IDevice> devices) { return null; }

        /// <summary>
        /// A result of true means finished, false means not yet, and null means a mismatch that
        /// aborts the change.
        /// </summary>
        protected virtual bool? CheckCountersForFinish(Dictionary<string, int> former, Dictionary<string, int> current) { return false; }


        /// <summary>
        /// The device must be a CMpDeviceBase, because of the cast. A null response yields an empty
        /// list, and a payload that is not a list stores and returns null Bands.
        /// </summary>
        public virtual void GetDeviceBands(IDevice device, Action<AsyncResponceEventArgs<IList<IBand>>> callback)
        {
            device.GetDataRequest(BLConsts.eMPBLInterrupts.MPBL_INTERRUPT_WMUX_COMBO_SWITCH_BAND, result =>
            {
                if (result.Error != null)
                {
                    callback(new AsyncResponceEventArgs<IList<IBand>>(result.Error.Description, result.Error.Exception));
                    return;
                }
                if (result.Responce == null)
                {
                    callback(new AsyncResponceEventArgs<IList<IBand>>(new List<IBand>()));
                }
                else
                {
                    ((CMpDeviceBase)device).Bands = result.Responce.DataObject as List<IBand>;
                    callback(new AsyncResponceEventArgs<IList<IBand>>(((CMpDeviceBase)device).Bands));
                }
            });
        }

        /// <summary>
        /// Returns without invoking the callback when there is no IBts. A BTS error is reported
        /// together with an empty band list.
        /// </summary>
        public virtual void GetSectorBands(IList<IDevice> devices, Action<AsyncResponceEventArgs<IList<IBand>>> callback)
        {
            IBts bts;
            if (devices.OfType<IBts>().Any())
            {
                bts = devices.OfType<IBts>().First();
            }
            else
            {
                return;
            }
            bts.GetDataRequest(BLConsts.eMPBLInterrupts.MPBL_INTERRUPT_WMUX_COMBO_SWITCH_BAND, btsBands =>
            {
                if (btsBands.Error != null)
                {
                    var res = new AsyncResponceEventArgs<IList<IBand>>(btsBands.Error.Description, btsBands.Error.Exception)
                    {
                        Responce = new List<IBand>()
                    };
                    callback(res);
                    return;
                }

                bts.Bands = btsBands.Responce.DataObject as List<IBand>;

                // Reports 2% once the BTS bands are known.
                Dispatch.BeginOnUiThread(() => OnProgressValueChanged(2));

                var cpes = devices.OfType<ICpe>().Where(cpe => cpe.IsAccessible).ToList();
                if (cpes.Count > 0)
                {
                    // GetIntesectedBands blocks, so it runs on a worker thread to keep this reply
                    // handler free.
                    var worker = new BackgroundWorker();
                    worker.DoWork += (o, e) => GetIntesectedBands(cpes, new AsyncResponceEventArgs<IList<IBand>>(bts.Bands), callback);
                    worker.RunWorkerAsync();
                }
                else
                {
                    // With no accessible CPEs, the BTS bands are the result as they are.
                    Dispatch.BeginOnUiThread(() => OnProgressValueChanged(100));
                    callback(new AsyncResponceEventArgs<IList<IBand>>(bts.Bands));
                }
            });
        }

        /// <summary>
        /// The base version does nothing and never invokes the callback.
        /// </summary>
        public virtual void UpdateBandConfiguration(IList<IDevice> bts, IBand band, Action<bool> callback)
        {
            return;
        }

        /// <summary>
        /// The band ID is written to the attribute before the set request is sent. With
        /// attachCounterEvent, success is reported only when GlobalData raises PropertyChanged for
        /// ChangesCounter after the request succeeded. Without it, success is reported at once.
        /// </summary>
        public void ChangeDeviceBand(IDevice device, IBand band, Action<AsyncResponceEventArgs<bool>> callback, bool attachCounterEvent = true)
        {
            // Create handler
            PropertyChangedEventHandler setPropertyChangedHandler = null;
            // The handler detaches itself on the first ChangesCounter change, so it reports
            // success only once.
            setPropertyChangedHandler = (s, e) =>
                                            {
                                                if (e.PropertyName.Equals("ChangesCounter"))
                                                {
                                                    // Remove this handler when executed
                                                    device.GlobalData.PropertyChanged -= setPropertyChangedHandler;
                                                    callback(new AsyncResponceEventArgs<bool>(true));
                                                }
                                            };

            device.SetAttributeData(MibAttributes.ComboSwitchBand, band.BandId);
            device.SetDataRequest(BLConsts.eMPBLInterrupts.MPBL_INTERRUPT_WMUX_SET_COMBO_SWITCH_BAND, e =>
            {
                if (e.Error != null)
                {
                    callback(
                        new AsyncResponceEventArgs<bool>(false)
                        {
                            Error = new Error(GlobalResource.ChangeBandSetError, e.Error.Exception)
                        });
                    return;
                }
                if (attachCounterEvent)
                {
                    device.GlobalData.PropertyChanged += setPropertyChangedHandler;
                }
                else
                {
                    callback(new AsyncResponceEventArgs<bool>(true));
                }
                
            });
        }

        /// <summary>
        /// Called directly from timer threads and through Dispatch elsewhere, so subscribers can be
        /// called on either kind of thread.
        /// </summary>
        protected void OnProgressValueChanged(double value)
        {
            if (ProgressValueChanged != null)
            {
                ProgressValueChanged(value);
            }
        }
    }

}
