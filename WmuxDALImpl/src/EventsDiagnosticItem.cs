/*
 * Builds the events section. It first writes the trap-catcher event log rows, then the
 * recent-event history table of each selected device, fetched one device at a time.
 * CollectDataFromDevices resets the shared counters and starts the walk. CollectSiteInformation
 * handles one device per call and calls itself again, directly or from the asynchronous request
 * callbacks, until the list runs out or the run is cancelled. Per-device problems collect in
 * ErrorString, and the buffer is written once at the end.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    internal class EventsDiagnosticItem : DiagnosticItemBase
    {
        public EventsDiagnosticItem()
            : base("Events Log")
        {
        }

        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;
            _deviceCounter = 0;
            _isCollectDataFinished = false;
            ErrorString = string.Empty;
            OperationStatus = false;

            CreateDiagnosticItemHeader();

            // Header columns come from the trap-catcher manager, so they match the rows that
            // ProcessEventLogs appends.
            m_mainStringBuilder.Append(CMpTrapCatcherManager.GetHeader(m_delimeter));
            ProcessEventLogs(IoC.Get<IDataAccess>().MpTrapCatcherManager.EventLogs);
            // Only the first entry of DesiredCpesList is checked, so the list must be non-empty;
            // if that device is unreachable, no device data is collected and only the event log is
            // written.
            if (DiagnosticManagerBase.DesiredCpesList[0].Device.IsAccessible)
                CollectSiteInformation();
            else
            {
                IsCollectDataFinished = true;
                OperationStatus = WriteDataToFile();
                SendFinishReport(_reportCallback);
            }
        }

        private void CollectSiteInformation()
        {
            // Exit condition for the walk: cancellation, or the counter running past the last
            // index. With two devices, the call made when _deviceCounter is 2 writes the file and
            // sends the single finish report.
            if (DiagnosticManagerBase.IsCanceled || _deviceCounter > DiagnosticManagerBase.DesiredCpesList.Count - 1)
            {
                IsCollectDataFinished = true;
                OperationStatus = WriteDataToFile();
                SendFinishReport(_reportCallback);
                return;
            }

            var currentDevice = DiagnosticManagerBase.DesiredCpesList[_deviceCounter].Device;
            // The counter advances before any request, so the recursive call in each branch moves
            // on to the next device; currentDevice keeps the device being processed for the
            // callbacks.
            _deviceCounter++;

            if (DiagnosticManagerBase.DesiredCpesList[_deviceCounter - 1].IsSelected)
            {
                if (!currentDevice.IsAccessible)
                {
                    // Errors are appended as name, " - reason; ", so several devices accumulate in
                    // one string, which SendFinishReport turns into an Error.
                    ErrorString = ErrorString + currentDevice.Name + " - Unreachable; ";
                    CollectSiteInformation();
                    return;
                }

                currentDevice.GetDataRequest(BLConsts.eMPBLInterrupts.EventsCounter,
                    eventsCounter =>
                    {
                        if (eventsCounter == null || eventsCounter.Error != null)
                        {
                            ErrorString = ErrorString + currentDevice.Name + " - Timeout; ";
                            CollectSiteInformation();
                            return;
                        }

                        // History is requested only after the counter request succeeds; the
                        // counter response itself is used for nothing beyond that check.
                        currentDevice.GetDataRequest(BLConsts.eMPBLInterrupts.EventsHistory,
                            historyTablle =>
                            {
                                if (historyTablle == null || historyTablle.Error != null)
                                {
                                    ErrorString = ErrorString + currentDevice.Name + " - Timeout; ";
                                    CollectSiteInformation();
                                    return;
                                }

                                if (historyTablle.Responce == null || historyTablle.Responce.DataObject == null ||
                                    !(historyTablle.Responce.DataObject is ITableDataList<IRecentEventItem>))
                                {
                                    ErrorString = ErrorString + currentDevice.Name + " - Wrong Data; ";
                                    CollectSiteInformation();
                                    return;
                                }

                                AnalizeReceivedData(currentDevice,
                                    historyTablle.Responce.DataObject as ITableDataList<IRecentEventItem>);

                                CollectSiteInformation();
                            });
                    }
                );
            }
            else
                CollectSiteInformation();
        }

        private void AnalizeReceivedData(IDevice device, ITableDataList<IRecentEventItem> evTable)
        {
            try
            {
                var dev = _settings.GetDeviceTitle(device);
                m_mainStringBuilder.Append(dev + " - ").Append(device.Name + ":").Append(Environment.NewLine);
                m_mainStringBuilder.Append(evTable.GetTitle(m_delimeter));
                // Exceptions here go only to the error log and never reach ErrorString, so a
                // device can finish with only part of its text appended.
                evTable.ForEach(a => { m_mainStringBuilder.Append(a.ToRawString(m_delimeter)); });
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        private void ProcessEventLogs(IEnumerable<IEventLog> eventLog)
        {
            // Each field is followed by the delimiter, so every row ends with a trailing delimiter
            // before the line break.
            foreach (var item in eventLog)
            {
                m_mainStringBuilder.Append(item.Index);
                m_mainStringBuilder.Append(m_delimeter);
                m_mainStringBuilder.Append(item.DateTime);
                m_mainStringBuilder.Append(m_delimeter);
                m_mainStringBuilder.Append(item.Message);
                m_mainStringBuilder.Append(m_delimeter);
                m_mainStringBuilder.Append(item.Source);
                m_mainStringBuilder.Append(m_delimeter);
                m_mainStringBuilder.Append(item.Ip);
                m_mainStringBuilder.Append(m_delimeter);
                m_mainStringBuilder.Append(item.Severity);
                m_mainStringBuilder.Append(m_delimeter);
                m_mainStringBuilder.Append(Environment.NewLine);
            }
        }
    }
}
