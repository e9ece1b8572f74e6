using System;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.Pages.ViewModels
{
    /// <summary>
    /// The screen manager that the hosting window puts into IFtaSharedDataService.ScreenManager: the
    /// pages ask it for a page change or to close a pop-up, and it hands each request to the owner
    /// (IFtaScreenManagerOwner). Map notices go out through OnShowNotificationOnMap.
    /// </summary>
    public class FtaScreenManager : IFtaScreenManager
    {
        private readonly IFtaScreenManagerOwner _owner;

        public FtaScreenManager(IFtaScreenManagerOwner owner)
        {
            _owner = owner;
        }

        public event Action InstallerViewSwitchRequest;
        public event Action SurveyorViewSwitchRequest;
        public event Action<string> OnShowNotificationOnMap;

        public void ActivateAntennaAlignmentView()
        {
            _owner.OnActivateAntennaAlignmentView();
        }

        public void ActivatePostAlignmentView()
        {
            _owner.OnActivatePostAlignmentView();
        }

        public void RepeatPostALignmentTest()
        {
            _owner.OnRepeatPostALignmentTest();
        }

        public void ClosePreferences()
        {
            _owner.OnClosePreferences();
        }

        public void CloseConnectionToServerWindow()
        {
            _owner.OnCloseConnectionToServerWindow();
        }

        public void CloseConnectionToDeviceWindow()
        {
            _owner.OnCloseConnectionToDeviceWindow();
        }

        public void ShowNotificationOnMap(string errorText)
        {
            var handler = OnShowNotificationOnMap;
            if (handler != null)
            {
                handler(errorText);
            }
        }
    }
}
