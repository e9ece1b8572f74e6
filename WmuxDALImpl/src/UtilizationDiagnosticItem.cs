/*
 * Adds the utilization section to a diagnostic report. It asks the sector for monitor data already
 * formatted with this item's delimiter, then saves the returned text.
 */
using WmuxCommonCS;
using LogoFX.Async;
using WmuxDALIntefaces;
using Caliburn.Micro;

namespace WmuxDALImpl
{
    class UtilizationDiagnosticItem : DiagnosticItemBase
    {
        public UtilizationDiagnosticItem()
            : base("Utilization")
        {
        }

        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;
            IoC.Get<IDataAccess>().Sector.GetUtilizationMonitorDiagnosticData(m_delimeter, (resp) =>
                {
                    // A failed or missing reply sets only the error text; OperationStatus is left
                    // as it was.
                    if(resp == null || resp.Error != null || resp.Responce == null)
                    {
                        ErrorString = "Utilization data cannot be retrieved";
                    }
                    else if(resp.Responce.Equals(string.Empty))
                    {
                        // An empty string counts as success with nothing to write. The shared
                        // IsEmptyData flag is set, and no header or file is produced.
                        DiagnosticManagerBase.IsEmptyData = true;
                        OperationStatus = true;
                    }
                    else
                    {
                        CreateDiagnosticItemHeader();
                        
                        m_mainStringBuilder.Append(resp.Responce);
                        
                        OperationStatus = WriteDataToFile();
                    }
                    // This is reached in all three cases, so the caller is notified whatever the
                    // reply.
                    SendFinishReport(_reportCallback);
                });
        }
    }
}
