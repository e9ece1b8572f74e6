/*
 * Produces the monitor section from a single asynchronous request to the data layer, which returns
 * text already formatted with the current delimiter.
 */
using Caliburn.Micro;
using LogoFX.Async;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    internal class MonitorDiagnosticItem : DiagnosticItemBase
    {
        public MonitorDiagnosticItem()
            : base("Monitor")
        {
        }

        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            // ErrorString and OperationStatus are not reset before the request; only the callback
            // assigns them.
            _reportCallback = resultCallback;

            // The response has three outcomes. A failure sets ErrorString without writing. An
            // empty string sets the shared IsEmptyData flag and counts as success without writing
            // anything. Any other text gets the section header and is written to the file.
            IoC.Get<IDataAccess>().DataLayer.GetMonitorDiagnosticData(m_delimeter, resp =>
                                                                                   {
                                                                                       if (resp == null ||
                                                                                           resp.Error != null ||
                                                                                           resp.Responce == null)
                                                                                       {
                                                                                           ErrorString =
                                                                                               "Monitor data cannot be retrieved";
                                                                                       }
                                                                                       else if (resp.Responce.Equals(
                                                                                           string.Empty))
                                                                                       {
                                                                                           // IsEmptyData is static on DiagnosticManagerBase, so
                                                                                           // the flag applies to the whole diagnostic run, not
                                                                                           // just this item.
                                                                                           DiagnosticManagerBase
                                                                                               .IsEmptyData = true;
                                                                                           OperationStatus = true;
                                                                                       }
                                                                                       else
                                                                                       {
                                                                                           // The header is added only when there is data, so an
                                                                                           // empty result leaves no section title in the file.
                                                                                           CreateDiagnosticItemHeader
                                                                                               ();
                                                                                           m_mainStringBuilder.Append
                                                                                               (resp.Responce);
                                                                                           OperationStatus =
                                                                                               WriteDataToFile();
                                                                                       }
                                                                                       // Reached after every branch, so the caller always
                                                                                       // receives one response; in the failure branch that
                                                                                       // response carries the error message.
                                                                                       SendFinishReport(
                                                                                           _reportCallback);
                                                                                   });
        }
    }
}
