/*
 * Pairs a screen manager that callers use to switch, close or repeat screens with an owner
 * interface. The owner's six On... methods mirror the manager's six matching requests, while the
 * map notification leaves through the OnShowNotificationOnMap event instead.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using LogoFX.Async;

namespace WmuxDALIntefaces.Fta
{
    public interface IFtaScreenManager
    {
        event Action InstallerViewSwitchRequest;
        event Action SurveyorViewSwitchRequest;

        event Action<string> OnShowNotificationOnMap;
        void ActivateAntennaAlignmentView();
        void ActivatePostAlignmentView();
        void RepeatPostALignmentTest();

        void ClosePreferences();
        void CloseConnectionToServerWindow();
        void CloseConnectionToDeviceWindow();
        void ShowNotificationOnMap(string errorText);
    }
    public interface IFtaScreenManagerOwner
    {
		void OnActivateAntennaAlignmentView();
        void OnActivatePostAlignmentView();
        void OnClosePreferences();
        void OnCloseConnectionToServerWindow();
        void OnCloseConnectionToDeviceWindow();
        void OnRepeatPostALignmentTest();
    }
}
