/*
 * Collects the active alarms of each selected device in the shared DesiredCpesList and appends
 * them as delimited text to the item's report, then writes the file and reports completion.
 * CollectDataFromDevices resets the per-run state and writes the header. It starts the walk only
 * if the device in the first list entry is reachable. CollectSiteInformation handles one list
 * index per call, and every branch, including each asynchronous response, calls it again. The walk
 * therefore ends only when the counter passes the last index or the manager reports cancellation.
 * Failures on one device are added to ErrorString and do not stop the walk.
 */
namespace WmuxDALImpl
{
    using System;
    using System.Linq;
    using LogoFX.Async;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    internal class ActiveAlarmsDiagnosticItem : DiagnosticItemBase
    {
        public ActiveAlarmsDiagnosticItem()
            : base("Active Alarms")
        {
        }

        /// <summary>
        /// IBts and ICpeDirect devices with an operational status count as reachable even when
        /// IsAccessible is false. Any other device relies on IsAccessible alone.
        /// </summary>
        public bool IsDeviceAccessible(IDevice device)
        {
            if (device is IBts)
                return device.IsAccessible || ((IBts)device).Status == BLConsts.eBtsStates.STATE_OPERATIONAL;
            if (device is ICpeDirect)
                return device.IsAccessible || ((ICpeDirect)device).Status == BLConsts.eBtsStates.STATE_OPERATIONAL;
            return device.IsAccessible;
        }

        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            // The counter, the finished flag, the error text and the status are reset so that a
            // run starts at index 0, with no errors carried over from an earlier run.
            _reportCallback = resultCallback;
            _deviceCounter = 0;
            _isCollectDataFinished = false;
            ErrorString = string.Empty;
            OperationStatus = false;

            CreateDiagnosticItemHeader();
            // The first list entry decides the whole run; both managers shown place the BTS or the
            // direct CPE there. If that device is unreachable, no device is queried, and the file
            // is written and completion reported at once.
            if (IsDeviceAccessible(DiagnosticManagerBase.DesiredCpesList[0].Device))
            {
                CollectSiteInformation();
            }
            else
            {
                IsCollectDataFinished = true;
                OperationStatus = WriteDataToFile();
                SendFinishReport(_reportCallback);
            }
        }

        private void CollectSiteInformation()
        {
            // The walk stops on cancellation or once the counter has passed the last index. For
            // example, with 3 entries it stops when _deviceCounter reaches 3.
            if (DiagnosticManagerBase.IsCanceled || _deviceCounter > DiagnosticManagerBase.DesiredCpesList.Count - 1)
            {
                m_mainStringBuilder.Append(Environment.NewLine);
                IsCollectDataFinished = true;
                OperationStatus = WriteDataToFile();
                SendFinishReport(_reportCallback);
            }
            else
            {
                IDevice currentDevice = DiagnosticManagerBase.DesiredCpesList[_deviceCounter].Device;
                // The counter advances before any request is sent, so each re-entry, including the
                // one from the response callback, moves on to the next entry.
                _deviceCounter++;

                // Unselected entries are skipped without sending any request.
                if (!DiagnosticManagerBase.DesiredCpesList[_deviceCounter - 1].IsSelected)
                    CollectSiteInformation();
                else
                    if (!IsDeviceAccessible(currentDevice))
                    {
                        // An unreachable selected device is noted in ErrorString, and the walk
                        // continues with the next entry.
                        ErrorString += currentDevice.Name + " - Unreachable ";
                        CollectSiteInformation();
                    }
                    else
                        currentDevice.GetDataRequest(BLConsts.eMPBLInterrupts.iMPBL_GetActiveAlarms,
                                                     e =>
                                                     {
                                                         // A null response or a response carrying an error is
                                                         // recorded as a timeout for this device.
                                                         if (e == null || e.Error != null)
                                                         {
                                                             ErrorString += currentDevice.Name + " - Timeout; ";
                                                             CollectSiteInformation();
                                                             return;
                                                         }
                                                         // A WRONG_CPE_NO_ROUTE status skips the device
                                                         // silently, adding nothing to the report or to
                                                         // ErrorString.
                                                         if (e.Responce.ErrorStatus ==
                                                             BLConsts.eErrStatus.WRONG_CPE_NO_ROUTE)
                                                         {
                                                             CollectSiteInformation();
                                                             return;
                                                         }
                                                         var item = (ITableDataList<IActiveAlarmItem>)e.Responce.DataObject;
                                                         // A response that carries no data object is recorded
                                                         // as wrong data.
                                                         if (item == null)
                                                         {
                                                             ErrorString += currentDevice.Name + " - Wrong Data; ";
                                                             CollectSiteInformation();
                                                             return;
                                                         }
                                                         // Each device section is a line "<device title> -
                                                         // <name>:", then the table title and one raw row per
                                                         // alarm, both built with m_delimeter.
                                                         string type = _settings.GetDeviceTitle(currentDevice);
                                                         m_mainStringBuilder.Append(type + " - ")
                                                                            .Append(currentDevice.Name + ":")
                                                                            .Append(Environment.NewLine);
                                                         m_mainStringBuilder.Append(item.GetTitle(m_delimeter));
                                                         item.ForEach(
                                                                      a =>
                                                                      m_mainStringBuilder.Append(
                                                                                                 a.ToRawString(
                                                                                                               m_delimeter)));
                                                         // The walk moves to the next entry only after this
                                                         // device's rows have been appended.
                                                         CollectSiteInformation();
                                                     }, 0);
            }
        }
    }
}
