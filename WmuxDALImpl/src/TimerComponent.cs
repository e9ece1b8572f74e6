/*
 * Runs one periodic System.Timers.Timer that checks a table of keyed reservations and calls each
 * reservation's handler once its own interval has passed. Register adds or replaces an entry and
 * starts the timer; Unregister and Stop remove entries. On each tick, under a lock on the table,
 * due entries are picked, one-shot ones are dropped, and the timer turns off when the table
 * empties. Handlers are then queued to the thread pool outside the lock, optionally sent to the
 * registering caller's synchronization context. Blocking entries are not signalled again until
 * their previous handler returns.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading;
using System.Timers;

namespace WmuxDALImpl
{
    public class TimerComponent
    {
        /// <summary>
        /// Tick period in milliseconds; zero makes Register do nothing.
        /// </summary>
        private readonly double _sigInterval;
        /// <summary>
        /// Default reservation interval used by the shortest Register overload.
        /// </summary>
        private readonly int _regInterval;
        private readonly Dictionary<object, TimerReservationInfo> _reservations =
            new Dictionary<object, TimerReservationInfo>();
        private readonly System.Timers.Timer _timer;

        /// <summary>
        /// The default reservation interval is the signal interval truncated, for example 250.7
        /// becomes 250.
        /// </summary>
        public TimerComponent(double signalInterval)
            : this(signalInterval, (int)signalInterval)
        {
        }

        public TimerComponent(double signalInterval, int timeoutInterval)
        {
            _sigInterval = signalInterval;
            _regInterval = timeoutInterval;

            // A zero signal interval still builds a timer, with its default period, but it is
            // never started because Register returns early. In all cases the timer stays off until
            // the first Register.
            _timer = _sigInterval != 0 ? new System.Timers.Timer(_sigInterval) : new System.Timers.Timer();
            _timer.AutoReset = true;
            _timer.Elapsed += CheckRegistrationTimeout;
        }

        public int Interval
        {
            get
            {
                return _regInterval;
            }
        }

        public void Register(object id, object data, Action<object> handler)
        {
            Register(id, data, _regInterval, handler);
        }

        public void Register(object id, object data, int interval, Action<object> handler)
        {
            Register(id, data, interval, TimerModes.None, handler);
        }

        public void Register(object id, object data, int interval, TimerModes flags, Action<object> handler)
        {
            lock (_reservations)
            {
                if (_sigInterval == 0) return;

                // An existing ID is replaced, which also restarts its interval from now because
                // the new entry takes the current time.
                _reservations[id] = new TimerReservationInfo(id, data, interval, flags, handler);
                _timer.Enabled = true;
            }
        }

        public bool Unregister(object id)
        {
            lock (_reservations)
            {
                if (!_reservations.Remove(id)) return false;
                _timer.Enabled = _reservations.Count > 0;
                return true;
            }
        }

        public void Stop()
        {
            lock (_reservations)
            {
                _timer.Stop();
                _reservations.Clear();
            }
        }

        /// <summary>
        /// Due checks happen only on ticks. With a 300 ms tick, a 1000 ms reservation fires on the
        /// tick at about 1200 ms, the first at or past 1000.
        /// </summary>
        private void CheckRegistrationTimeout(object sender, ElapsedEventArgs e)
        {
            List<TimerReservationInfo> needToSignal;

            lock (_reservations)
            {
                needToSignal = _reservations.Values
                    .Where(r => r.NeedToSignal(e.SignalTime))
                    .ToList();

                needToSignal.ForEach(r =>
                {
                    if (r.Blocking)
                    {
                        // Resetting here keeps NeedToSignal false for this entry until its Signal
                        // sets the event again after the handler returns.
                        r.PendingNotify.Reset();
                    }

                    // Entries without the Continuous flag fire once and are removed here.
                    if (!r.Continuous)
                    {
                        _reservations.Remove(r.ID);
                    }
                });

                _timer.Enabled = _reservations.Count > 0;
            }

            if (needToSignal.Count > 0)
            {
                // Queued only after the lock is released, so handlers can call Register or
                // Unregister without waiting on this tick.
                needToSignal.ForEach(reservation =>
                                     ThreadPool.QueueUserWorkItem(reservation.Signal));
            }
        }

        private class TimerReservationInfo
        {
            private readonly Action<object> _handler;
            private readonly object _data;
            private readonly object _id;
            private readonly int _interval;
            private readonly bool _continuous;
            private readonly bool _blocking;
            private readonly bool _sameThread;
            /// <summary>
            /// Starts in the set state so a blocking entry's first signal is allowed.
            /// </summary>
            private readonly ManualResetEvent _pendingNotify = new ManualResetEvent(true);
            private SynchronizationContext _syncContext;
            private DateTime _timeStamp = DateTime.Now;

            public TimerReservationInfo(object id, object data, int interval, TimerModes flags, Action<object> handler)
            {
                _handler = handler;
                _id = id;
                _data = data;
                _interval = interval;

                _continuous = (flags & TimerModes.Continuous) != 0;
                _blocking = (flags & TimerModes.Blocking) != 0;
                _sameThread = (flags & TimerModes.OnCallerThread) != 0;

                // Captured on the registering thread; AsyncOperationManager supplies a default
                // context when that thread has none.
                if (_sameThread)
                    _syncContext = AsyncOperationManager.SynchronizationContext;
            }

            /// <summary>
            /// WaitOne(0) only tests the event without waiting; while the event is reset, a
            /// blocking entry is skipped even when overdue.
            /// </summary>
            public bool NeedToSignal(DateTime timer)
            {
                return timer.Subtract(_timeStamp).TotalMilliseconds >= _interval &&
                       (!_blocking || _pendingNotify.WaitOne(0));
            }

            /// <summary>
            /// Matches the thread pool's WaitCallback shape; the state argument is unused.
            /// </summary>
            public void Signal(object o)
            {
                Signal();
            }

            private void Signal()
            {
                // The next interval is counted from when this handler starts, not from when it
                // finishes.
                _timeStamp = DateTime.Now;
                if (_sameThread)
                {
                    // Send returns only after the handler has finished on the captured context, so
                    // a blocking entry's event is set after it completes.
                    _syncContext.Send(a => _handler(_data), null);
                }
                else
                {
                    _handler(_data);
                }
                
                if (_blocking)
                {
                    _pendingNotify.Set();
                }
            }

            public object ID
            {
                get
                {
                    return _id;
                }
            }

            public bool Continuous
            {
                get
                {
                    return _continuous;
                }
            }

            public ManualResetEvent PendingNotify
            {
                get
                {
                    return _pendingNotify;
                }
            }

            public bool Blocking
            {
                get
                {
                    return _blocking;
                }
            }

            public bool SameThread
            {
                get
                {
                    return _sameThread;
                }
            }
        }
    }
}
