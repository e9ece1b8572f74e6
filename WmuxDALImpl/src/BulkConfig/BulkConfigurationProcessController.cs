/*
 * Parses a configuration file into prioritized set orders for a BTS or CPE device, then applies
 * them to the device in a fixed chain of stages. ReadConfigurationFile picks a builder from the
 * device's runtime type, keeps the orders in _ordersToSet and reports through
 * ConfigFileParsingFinished. StartConfigurating then runs the stages First, TrapUserAndPassword,
 * SnmpUsers, Registration, Service and Disconnection in that order. Each stage filters the shared
 * list by SetPriority and starts the next stage from its response callback. Each order's IsValid,
 * OrderStatus and ErrorDescription are updated as responses arrive, and BulkConfigurationFinished
 * reports the outcome, so ReadConfigurationFile must run first.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl.BulkConfig
{
    public class BulkConfigurationProcessController : IBulkConfigurationProcessController
    {
        #region Private Members
    
        /// <summary>
        /// Texts written into orders' ErrorDescription and OrderStatus, and the message reported
        /// when a parsed order is invalid.
        /// </summary>
        private const string SET_FAILED = "Set failed";
        private const string STAUS_DONE = "Done";
        private const string STAUS_ERROR = "Error";
        private const string INVALID_CONFIGURATION_DETECTED = "Invalid configuration file is detected";
        /// <summary>
        /// Orders from the last parsed file; null until a builder returns a list, replaced on every
        /// read, and filtered by SetPriority at each stage.
        /// </summary>
        private List<ConfigSetOrder> _ordersToSet;
        /// <summary>
        /// Its runtime type, IBts or ICpe, chooses the builder, and AddDirtyAttributes casts it to
        /// CMpDeviceBase.
        /// </summary>
        private readonly ILocalDevice _device;

        #endregion

        #region Public Properties

        /// <summary>
        /// Raised with the validity flag and a failure message, empty on success, when parsing
        /// ends.
        /// </summary>
        public event Action<bool, string> ConfigFileParsingFinished;
        /// <summary>
        /// Raised with the overall result of a configuration run, or with false when the device
        /// type has no builder.
        /// </summary>
        public event Action<bool> BulkConfigurationFinished;

        public string PathToConfigFile { get; set; }
        public List<IConfigSetOrder> ConfigOrdersList
        {
            get
            {
                // Builds a new list on every call, empty before any parse; the order objects
                // themselves are shared, so status changes made during a run show through it.
                return _ordersToSet == null 
                    ? new List<IConfigSetOrder>() 
                    : _ordersToSet.Cast<IConfigSetOrder>().ToList();
            }
        }

        #endregion

        #region Initialization

        public BulkConfigurationProcessController(ILocalDevice device)
        {
            _device = device;
        }

        #endregion

        #region Public Methods

        public void ReadConfigurationFile(string filePath)
        {
            bool validConfiguration = true;
            string failMessage = string.Empty;
            try
            {
                ConfigDataBuilderBase builder = null;
                if (_device is IBts)
                {
                    builder = new ConfigDataBuilderBts(_device);
                }
                else if (_device is ICpe)
                {
                    builder = new ConfigDataBuilderCpe(_device);
                }

                // A device that is neither BTS nor CPE is reported through
                // BulkConfigurationFinished, not the parsing event.
                if (builder == null)
                {
                    if (BulkConfigurationFinished != null) BulkConfigurationFinished(false);
                    return;
                }

                if (_ordersToSet != null) _ordersToSet.Clear();
                _ordersToSet = builder.CreateSetData(filePath);
                // A null result means the builder failed; its ParsingError is reported and the
                // early return keeps the event from firing twice.
                if (_ordersToSet == null)
                {
                    if (ConfigFileParsingFinished != null) ConfigFileParsingFinished(false, builder.ParsingError);
                    return;
                }

                // Every order must be valid; an empty list counts as valid because All returns
                // true for it.
                validConfiguration = _ordersToSet.All(a => a.IsValid);
                if (!validConfiguration)
                {
                    failMessage = INVALID_CONFIGURATION_DETECTED;
                }
            }
            catch (Exception exception)
            {
                // Any exception is logged and reported as a failed parse carrying the exception
                // message.
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
                validConfiguration = false;
                failMessage = exception.Message;
            }

            if (ConfigFileParsingFinished != null) ConfigFileParsingFinished(validConfiguration, failMessage);
        }

        public void StartConfigurating()
        {
            // With nothing parsed this returns without raising any event.
            if (_ordersToSet == null || _ordersToSet.Count == 0)
            {
                return;
            }

            SetBasicData();
        }

        private void SetBasicData()
        {
            // Success of the First-priority orders leads into the trap stage, which chains through
            // the remaining stages.
            PrepareDataAndSet(SetPrioritys.First, SetTrapUserAndPassword);
        }

        private void SetRegistrationData()
        {
            // Registration is optional; when present the calling thread pauses 3000 ms before the
            // orders are sent, otherwise the service stage runs at once.
            var setRegistrationRequired = _ordersToSet.Any(a => a.SetPriority == SetPrioritys.Registration);
            if (setRegistrationRequired)
            {
                Thread.Sleep(3000);
                PrepareDataAndSet(SetPrioritys.Registration, SetServiceData);

            }
            else
            {
                SetServiceData();
            }
        }

        private void SetServiceData()
        {
            PrepareDataAndSet(SetPrioritys.Service, SetDisconnectionData);
        }

        /// <summary>
        /// Sends the orders of one priority one at a time in list order, then runs nexStepAction;
        /// with no orders of that priority it moves straight to the next stage. A false result
        /// raises BulkConfigurationFinished(false) when a handler is attached.
        /// </summary>
        private void PrepareDataAndSet(SetPrioritys priority, Action nexStepAction)
        {
            List<ConfigSetOrder> ordersToSet = _ordersToSet
                .Where(a => a.SetPriority == priority).ToList();

            if (!ordersToSet.Any())
            {
                nexStepAction();
                return;
            }

            var dataQueue = new Queue<ConfigSetOrder>();
            ordersToSet.ForEach(dataQueue.Enqueue);
            
            SetDataRecursively(dataQueue, (result) =>
            {
                if (!result && BulkConfigurationFinished != null)
                {
                    BulkConfigurationFinished(false);
                    return;
                }
                nexStepAction();
            });
        }

        /// <summary>
        /// Writes each order's value into the target's attribute data before a request is sent.
        /// Orders flagged IsSetToHbs go to the Bts of the PtpDataLayer, and are skipped when that
        /// layer is null; all others go to the device. Index 0 is written as a plain index, and any
        /// other index is wrapped in a one-element list. For indexed entries a non-empty Clear
        /// value is written before SetValue.
        /// </summary>
        private void AddDirtyAttributes(IEnumerable<ConfigSetOrder> orders)
        {
            foreach (ConfigSetOrder order in orders)
            {
                if (order.Index == 0)
                {
                    if (order.IsSetToHbs)
                    {
                        IPtpDataLayer hbs = IoC.Get<IDataAccess>().PtpDataLayer;
                        if (hbs != null)
                            hbs.Bts.SetAttributeData(order.MibName, order.SetValue, 0);
                    }
                    else
                    {
                        ((CMpDeviceBase)_device).SetAttributeData(order.MibName, order.SetValue, 0);
                    }
                }
                else
                {
                    var ind = new List<int> { order.Index };
                    if (order.IsSetToHbs)
                    {
                        if (IoC.Get<IDataAccess>().PtpDataLayer != null)
                        {
                            if (!string.IsNullOrEmpty(order.Clear))
                                IoC.Get<IDataAccess>().PtpDataLayer.Bts.SetAttributeData(order.MibName, order.Clear, ind);
                            IoC.Get<IDataAccess>().PtpDataLayer.Bts.SetAttributeData(order.MibName, order.SetValue, ind);
                        }
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(order.Clear))
                            ((CMpDeviceBase)_device).SetAttributeData(order.MibName, order.Clear, ind);
                        ((CMpDeviceBase)_device).SetAttributeData(order.MibName, order.SetValue, ind);
                    }
                }
            }
        }

        /// <summary>
        /// Sends one order per SetDataRequest and dequeues the next only inside the response
        /// callback, so requests never overlap. Example: for a queue A, B, C, A is sent, its
        /// success sends B, then C, and after C the empty queue calls continueAction(true). On a
        /// failed response the order is marked, ExitWithError runs and the rest of the queue is
        /// dropped without calling continueAction.
        /// </summary>
        public void SetDataRecursively(Queue<ConfigSetOrder> queue, Action<bool> continueAction)
        {
            if (queue.Count == 0)
            {
                continueAction(true);
                return;
            }

            var order = queue.Dequeue();
            AddDirtyAttributes(new List<ConfigSetOrder>() { order });
            (order.IsSetToHbs && IoC.Get<IDataAccess>().PtpDataLayer != null ? IoC.Get<IDataAccess>().PtpDataLayer.Bts : _device).
            SetDataRequest(BLConsts.eMPBLInterrupts.NONE, ev =>
            {
                // A null response or any status other than NoError counts as failure.
                if (ev.Responce == null || ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NoError)
                {
                    order.IsValid = false;
                    order.ErrorDescription = SET_FAILED;
                    order.OrderStatus = STAUS_ERROR;
                    ExitWithError(ev.Responce);
                    return;
                }
                order.IsValid = true;
                order.OrderStatus = STAUS_DONE;
                SetDataRecursively(queue, continueAction);
                return;
            });
            return;
        }

        /// <summary>
        /// Writes SNMPv3 user row 3 in one request. The name is first reset to empty and the
        /// profile to ReadOnly, then the first user name and password orders found are applied, and
        /// the profile is set to ReadOnly again. The single response marks every SnmpUsers order
        /// together, and success moves on to registration.
        /// </summary>
        private void SetSnmpV3Users()
        {
            List<ConfigSetOrder> ordersToSet = _ordersToSet
                .Where(a => a.SetPriority == SetPrioritys.SnmpUsers).ToList();

            if (!ordersToSet.Any())
            {
                SetRegistrationData();
                return;
            }

            int index = 3;
            var userProfile = SnmpUserProfile.ReadOnly;
            _device.SetAttributeData(MibAttributes.SnmpUserName, string.Empty, index);
            _device.SetAttributeData(MibAttributes.SnmpProfile, (int)SnmpUserProfile.ReadOnly, index);

            if (ordersToSet.Any(a => a.MibName.Equals(MibAttributes.SnmpUserName)))
            {
                var userName = ordersToSet.First(a => a.MibName.Equals(MibAttributes.SnmpUserName)).SetValue;
                _device.SetAttributeData(MibAttributes.SnmpUserName, userName, index);
            }

            if (ordersToSet.Any(a => a.MibName.Equals(MibAttributes.SnmpPassword)))
            {
                var password = ordersToSet.First(a => a.MibName.Equals(MibAttributes.SnmpPassword)).SetValue;
                _device.SetAttributeData(MibAttributes.SnmpPassword, password, index);
            }

            _device.SetAttributeData(MibAttributes.SnmpProfile, (int) userProfile, index);
            
            _device.SetDataRequest(BLConsts.eMPBLInterrupts.NONE, ev =>
            {
                if (ev.Responce == null || ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NoError)
                {
                    ordersToSet.ForEach(order =>
                    {
                        order.IsValid = false;
                        order.ErrorDescription = SET_FAILED;
                        order.OrderStatus = STAUS_ERROR;
                    });

                    ExitWithError(ev.Responce);
                    return;
                }

                ordersToSet.ForEach(order =>
                {
                    order.IsValid = true;
                    order.OrderStatus = STAUS_DONE;
                });

                SetRegistrationData();
                return;
            });
        }

        /// <summary>
        /// Writes trap settings into row 1 and sends them in one request; only the first order for
        /// each attribute is used, and attributes with no order are left unwritten. The response
        /// marks every TrapUserAndPassword order together, and with no such orders it goes straight
        /// to the SNMPv3 user stage.
        /// </summary>
        private void SetTrapUserAndPassword()
        {
            List<ConfigSetOrder> ordersToSet = _ordersToSet
                .Where(a => a.SetPriority == SetPrioritys.TrapUserAndPassword).ToList();

            if (!ordersToSet.Any())
            {
                SetSnmpV3Users();
                return;
            }

            int index = 1;
            if (ordersToSet.Any(a => a.MibName.Equals(MibAttributes.TrapDestination)))
            {
                // Stopping Trap Sender to Apply changes
                var trapDestination = ordersToSet.First(a => a.MibName.Equals(MibAttributes.TrapDestination)).SetValue;
                _device.SetAttributeData(MibAttributes.TrapDestination, "0.0.0.0", index);
                _device.SetAttributeData(MibAttributes.TrapDestination, trapDestination, index);
            }
            
            if (ordersToSet.Any(a => a.MibName.Equals(MibAttributes.TrapPort)))
            {
                var trapPort = ordersToSet.First(a => a.MibName.Equals(MibAttributes.TrapPort)).SetValue;
                _device.SetAttributeData(MibAttributes.TrapPort, trapPort, index);
            }

            if (ordersToSet.Any(a => a.MibName.Equals(MibAttributes.TrapSecurityModel)))
            {
                var trapSecurityModel = ordersToSet.First(a => a.MibName.Equals(MibAttributes.TrapSecurityModel)).SetValue;
                _device.SetAttributeData(MibAttributes.TrapSecurityModel, trapSecurityModel, index);
            }

            if (ordersToSet.Any(a => a.MibName.Equals(MibAttributes.TrapUserName)))
            {
                var trapUserName = ordersToSet.First(a => a.MibName.Equals(MibAttributes.TrapUserName)).SetValue;
                _device.SetAttributeData(MibAttributes.TrapUserName, trapUserName, index);
            }

            if (ordersToSet.Any(a => a.MibName.Equals(MibAttributes.TrapPassword)))
            {
                var trapPassword = ordersToSet.First(a => a.MibName.Equals(MibAttributes.TrapPassword)).SetValue;
                _device.SetAttributeData(MibAttributes.TrapPassword, trapPassword, index);
            }

            _device.SetDataRequest(BLConsts.eMPBLInterrupts.NONE, ev =>
            {
                if (ev.Responce == null || ev.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.NoError)
                {
                    ordersToSet.ForEach(order =>
                    {
                        order.IsValid = false;
                        order.ErrorDescription = SET_FAILED;
                        order.OrderStatus = STAUS_ERROR;
                    });

                    ExitWithError(ev.Responce);
                    return;
                }

                ordersToSet.ForEach(order =>
                {
                    order.IsValid = true;
                    order.OrderStatus = STAUS_DONE;
                });

                // Success continues the chain; failure ends it through ExitWithError.
                SetSnmpV3Users();
                return;
            });
        }

        /// <summary>
        /// Last stage. With no disconnection orders the run is reported successful; otherwise all
        /// of them are written at once and sent in one request.
        /// </summary>
        private void SetDisconnectionData()
        {
            List<ConfigSetOrder> disconnection = _ordersToSet
                .Where(a => a.SetPriority == SetPrioritys.Disconnection).ToList();

            if (!disconnection.Any())
            {
                if (BulkConfigurationFinished != null) BulkConfigurationFinished(true);
                return;
            }

            AddDirtyAttributes(disconnection);

            // The new thread only hands the work to the UI thread through Dispatch.OnUiThread,
            // where the 3000 ms pause and the request run.
            new Thread(() => Dispatch.OnUiThread(() =>
            {
                Thread.Sleep(3000);
                _device.SetDataRequest(BLConsts.eMPBLInterrupts.NONE, ev =>
                {
                    bool configurationFinishedSuccessfully = false;
                    // Unlike the other stages only a null response or Timeout counts as failure;
                    // any other status is treated as success. Failed orders here get no
                    // OrderStatus and are traced instead of going through ExitWithError.
                    if (ev.Responce == null || ev.Responce.ErrorStatus == GlobalConsts.ErrorStatusSNMP.Timeout)
                    {
                        var errorMessage = ev.Responce == null
                            ? "Error: Set failed - Null response received"
                            : string.Format("Error: Set failed ({0})", ev.Responce.ErrorStatus);

                        disconnection.ForEach(order =>
                        {
                            order.IsValid = false;
                            order.ErrorDescription = SET_FAILED;
                        });
                        Trace.WriteLine(errorMessage);
                    }
                    else
                    {
                        configurationFinishedSuccessfully = true;
                        disconnection.ForEach(order =>
                        {
                            order.IsValid = true;
                            order.OrderStatus = STAUS_DONE;
                        });
                    }

                    if(BulkConfigurationFinished != null) BulkConfigurationFinished(configurationFinishedSuccessfully);
                    return;
                });
                return;
            })) {Name = "Set Disconnection order Thread"}.Start();
        }

        
        /// <summary>
        /// Shared failure exit for every stage: logs the response status, or a null-response note,
        /// and reports BulkConfigurationFinished(false); callers mark their own orders first.
        /// </summary>
        private void ExitWithError(IUIResponse response)
        {
            ErrorLogger.AddToLog(response == null
                ? "Error: Set failed - Null response received"
                : string.Format("Error: Set failed ({0})", response.ErrorStatus));

            if (BulkConfigurationFinished != null) BulkConfigurationFinished(false);
        }

        #endregion
        
    }
}
