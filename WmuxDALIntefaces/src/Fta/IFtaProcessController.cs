/*
 * Contract of the controller that moves the field-test application through its
 * FtaApplicationStates and announces each change through ApplicationStateChanged. It exposes the
 * configuration helper and the working-orders collection. Outside commands such as StartTest,
 * FinishTest or BackToStartRequest drive it, and test results are handed in through the Store
 * methods.
 */
using System;
using LogoFX.Async;
using LogoFX.Data;
using System.Collections.Generic;
using Microsoft.Win32;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.SiteSurveyor;

namespace WmuxDALIntefaces.Fta
{
    public interface IFtaProcessController:IDisposable
    {
        event Action<FtaApplicationStates> ApplicationStateChanged;
        event Action<WorkingOrderDownloadStatus> ServerCommunicationError;
        event Action<NavigationItems> NavigationItemChanged;
        void Init(Action act);
        FtaApplicationStates ApplicationState { get; }
        IFtaConfigHelper ConfigHelper { get; }
        IWorkingOrdersCollection WorkingOrders { get; }
        string DefaultIpAddress { get; }


        /// <summary>
        /// Site-walk results arrive as a list of channel throughput records, while installation
        /// results arrive as one output object.
        /// </summary>
        void StoreSiteWalkOutputData(List<ITputChannelData> list);

        void StoreInstallationOutputData(ICommissionOutputData outputData);
        void AggregateConnectionState();


        void InitConfigHelper(Action iniCbwCallBack);
        void ChangeIp(string ipAddress);
        bool IsSkipAlignmentAllowed { get; }
        bool IsDebugModeActive{get;}
        bool IsAnyTestRunning { get; }

        // External commands
        bool PasswordValidation(string password);
        void BackToStartRequest();
        void ChangeProjectRequest();
        void OpenProject();
        void StartTest();
        void FinishTest();
        void ManualModeSelected();
        void StopApplication();
        void StartApplication();

        void IvokeNavigationItemChange(NavigationItems item);
    }
}
