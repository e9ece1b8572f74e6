/*
 * Manager that builds diagnostic data asynchronously and starts or stops collection. It reports
 * whether collection is running or any item is selected, and raises OnDispose.
 */
using System;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IDiagnosticManager : IModel
    {
        void CreateDiagnosticData(ResultCallback<IDiagnosticData> callback);

        void StopCollectData();
        void StartCollectData();

        bool IsCollectDataInProcess { get; }
        string Delimeter { set; }

        bool AtLeastOneSelected { get; }


        event EventHandler OnDispose;

        void Dispose();
    }
}
