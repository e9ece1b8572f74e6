/*
 * Gathers a BTS's service configuration for a diagnostic report through a chain of asynchronous
 * requests. CollectDataFromDevices writes the header and, if the BTS and the remote side are
 * reachable and the run isn't canceled, sends a GETALL request whose answer arrives in
 * ServiceConfigDataReceived. That handler appends analyzed text to m_mainStringBuilder, and on
 * GETALL it also queues VLAN and QoS requests. Every handled branch then calls
 * CollectSiteInformation, which invokes the next queued request or, once the queue is empty,
 * writes the file and sends the finish report. Errors build up in ErrorString through
 * BreakAndEnter and do not stop the chain.
 */
using LogoFX.Async;
using WmuxDALIntefaces;
using LogoFX.Data;
using WmuxCommonCS;
using Caliburn.Micro;
using System.Collections.Generic;
using System;

namespace WmuxDALImpl.Classes.GetDiagnostic.DiagnosticItems
{
    class ServiceConfigDiagnosticItem : DiagnosticItemBase
    {
        #region - private const - 

        private const string WRONG_DATA = "Wrong Data";
        private const string TIMEOUT = "Timeout";
        private const string UNREACHABLE = "Unreachable";

        #endregion - private const - 

        #region - private members - 

        private IBtsPtp _bts;
        /// <summary>
        /// Holds the follow-up requests queued while handling GETALL; CollectSiteInformation
        /// invokes them one at a time, each as the previous answer arrives.
        /// </summary>
        private Queue<Action> _serviceConfigQueryQueue;
        private bool _remoteAccessible;
        private bool _cpeRegistered;

        #endregion - private members - 

        #region - public method - 

        public ServiceConfigDiagnosticItem(IBtsPtp bts, bool remoteAccessible, bool cpeRegistered)
            : base("Service Configuration")
        {
            _bts = bts;
            _remoteAccessible = remoteAccessible;
            _cpeRegistered = cpeRegistered;
            _serviceConfigQueryQueue = new Queue<Action>();
        }

        /// <summary>
        /// Set packet request and request each config.
        /// </summary>
        /// <param name="resultCallback"></param>
        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;

            _isCollectDataFinished = false;

            ErrorString = string.Empty;

            // Stays false if the chain ends in CollectSiteInformation's unreachable branch, since
            // only the other endings call WriteDataToFile.
            OperationStatus = false;

            CreateDiagnosticItemHeader();

            if (_bts.IsAccessible && _remoteAccessible)
            {
                // A cancel before any request writes just the header to the file.
                if (DiagnosticManagerBase.IsCanceled)
                {
                    IsCollectDataFinished = true;
                    OperationStatus = WriteDataToFile();
                    SendFinishReport(_reportCallback);
                }
                else
                    _bts.GetDataRequest(BLConsts.eMPBLInterrupts.GETALL, ServiceConfigDataReceived, 0);
            }
            else
            {
                IsCollectDataFinished = true;
                // IsEmptyData is static on DiagnosticManagerBase, so this marks the whole
                // diagnostic run, not just this item.
                DiagnosticManagerBase.IsEmptyData = true;
                OperationStatus = true;
                SendFinishReport(_reportCallback);
            }
        }

        #endregion - public method - 

        #region - private method - 

        /// <summary>
        /// Receive data from BTS.
        /// Analize received data.
        /// Add data to string.
        /// </summary>
        /// <param name="response"></param>
        private void ServiceConfigDataReceived(AsyncResponceEventArgs<IUIResponse> response)
        {
            #region - Error Hendling - 

            // The error is recorded and the chain moves on through CollectSiteInformation.
            if (response == null || response.Error != null)
            {
                BreakAndEnter(GlobalResource.ERROR_3021_ErrorOccured);
                CollectSiteInformation(_bts);
                return;
            }

            #endregion - Error Hendling - 

            // Built for each response; each branch appends its analyzed text to
            // m_mainStringBuilder in the order the answers arrive.
            var dataAnalizer = new DiagnosticDataAnalizer(_bts);

            switch (response.Responce.Interrupt)
            {
                case BLConsts.eMPBLInterrupts.GET_VLAN_CONFIG_DATA:
                    {

                        var vlanConfig = response.Responce.DataObject as IVlanConfig;

                        // A missing VLAN object is recorded and the chain still moves on.
                        if (vlanConfig == null)
                        {
                            BreakAndEnter(WRONG_DATA);
                            CollectSiteInformation(_bts);
                            break;
                        }

                        m_mainStringBuilder.Append(dataAnalizer.AnalizePtpConfigData(vlanConfig));

                        CollectSiteInformation(_bts);
                    }
                    break;

                case BLConsts.eMPBLInterrupts.GET_QOS_CONFIG_DATA:
                    {
                        var qosConfig = response.Responce.DataObject as List<object>;

                        if (qosConfig == null)
                        {
                            ErrorString = ErrorString + _bts.Name + " - " + WRONG_DATA + "; ";

                            CollectSiteInformation(_bts);
                            break;
                        }

                        // Index 1 holds the BTS QoS data and index 0 the CPE data, as the casts
                        // below show; a null in either counts as a timeout.
                        if (qosConfig[0] == null || qosConfig[1] == null)
                        {
                            BreakAndEnter(TIMEOUT);
                            CollectSiteInformation(_bts);
                            break;
                        }

                        // The BTS part is appended before the CPE part.
                        m_mainStringBuilder.Append(dataAnalizer.AnalizePtpConfigData(qosConfig[1] as IQosBtsData));

                        m_mainStringBuilder.Append(dataAnalizer.AnalizePtpConfigData(qosConfig[0] as IQosCpeData));

                        CollectSiteInformation(_bts);
                    }
                    break;

                case BLConsts.eMPBLInterrupts.GETALL:
                    {
                        var responseDataObject = response.Responce.DataObject as Dictionary<BLConsts.eConfigPages, List<IModel>>;

                        if (responseDataObject == null)
                        {
                            BreakAndEnter(WRONG_DATA);
                            CollectSiteInformation(_bts);
                            break;
                        }

                        // Only GETALL writes the site header, so the VLAN and QoS text that
                        // follows sits under it.
                        CreateSiteNameHeader(_bts);

                        // Only the UI_BTS page of the returned dictionary is analyzed here.
                        foreach (IModel config in responseDataObject[BLConsts.eConfigPages.UI_BTS])
                            m_mainStringBuilder.Append(dataAnalizer.AnalizePtpConfigData(config));

                        // Captured by both queued lambdas, so the VLAN and QoS requests both
                        // target CPE id 1.
                        int cpeId = 1;

                        // With a registered CPE the queue becomes VLAN then QoS; otherwise it
                        // holds only QoS. The requests go out strictly one after another.
                        if (_cpeRegistered)
                        {
                            _serviceConfigQueryQueue.Enqueue(new Action(() => { _bts.GetDataRequest( BLConsts.eMPBLInterrupts.GET_VLAN_CONFIG_DATA, ServiceConfigDataReceived, cpeId ); }));
                        }

                        _serviceConfigQueryQueue.Enqueue(new Action(() => { _bts.GetDataRequest(BLConsts.eMPBLInterrupts.GET_QOS_CONFIG_DATA, ServiceConfigDataReceived, cpeId); }));

                        // Starts the chain by invoking the first queued request.
                        CollectSiteInformation(_bts);
                    }
                    break;

                default:
                    {
                        // An unknown interrupt is recorded as wrong data and logged.
                        BreakAndEnter(WRONG_DATA);
                        GlobalMethods.Log("ERROR::ServiceConfigDataReceived - " +
                            "Incorrect Interrupt received.", false);
                    }
                    break;
            }
        }

        #region - Core - 

        /// <summary>
        /// Set last device's analizys status and error message.
        /// </summary>
        /// <param name="stat">Error message.</param>
        private void BreakAndEnter(string stat = null)
        {
            // Example: with ErrorString empty, name B1 and stat Timeout, the result is " B1 -
            // Timeout;", and a second call with Wrong Data makes it " B1 - Timeout; B1 - Wrong
            // Data;". A null or empty stat leaves ErrorString unchanged.
            if (!string.IsNullOrEmpty(stat))
                ErrorString = string.Format("{0} {1} - {2};", ErrorString, _bts.Name, stat);
        }

        #region - Strings Collecting - 

        /// <summary>
        /// Add CPE's SerialNumber to string.
        /// </summary>
        /// <param name="device"></param>
        private void CreateSiteNameHeader(IBtsPtp device)
        {
            m_mainStringBuilder.Append(System.Environment.NewLine);
            m_mainStringBuilder.Append(GlobalResource.PtPHbsName + " - ");
            m_mainStringBuilder.Append(device.Name + ":");
            m_mainStringBuilder.Append(System.Environment.NewLine);
        }

        #endregion - Strings Collecting - 

        /// <summary>
        /// Execute query.
        /// </summary>
        /// <param name="bts">Active BTS PTP.</param>
        private void CollectSiteInformation(IBtsPtp bts)
        {
            // An unreachable BTS ends the chain and the finish report is sent.
            if( !bts.IsAccessible ) 
            {
                BreakAndEnter(UNREACHABLE);
                IsCollectDataFinished = true;
                SendFinishReport(_reportCallback);
                return;
            }

            // Checked after reachability, so a cancel still writes whatever text was collected so
            // far before reporting.
            if (DiagnosticManagerBase.IsCanceled)
            {
                IsCollectDataFinished = true;
                OperationStatus = WriteDataToFile();
                SendFinishReport(_reportCallback);
                return;
            }

            // Each invoked request calls back into ServiceConfigDataReceived, which returns here,
            // so the queue drains one answer at a time.
            if (_serviceConfigQueryQueue.Count > 0)
                _serviceConfigQueryQueue.Dequeue().Invoke();
            else
            {
                // An empty queue means every queued request has been answered; the collected text
                // is written and the write result becomes OperationStatus.
                IsCollectDataFinished = true;
                OperationStatus = WriteDataToFile();
                SendFinishReport(_reportCallback);
            }
        }

        #endregion - Core - 

        #endregion - private method - 
    }
}
