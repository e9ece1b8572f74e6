using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxMVCInterfaces;
using System.Windows;
using System.Windows.Controls;

using WmuxBusinessLogic;
using Caliburn.Micro;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Reflects a monitored device to the business layer: its state machine, data objects,
    /// communication adapter and monitoring events.
    /// </summary>
    public interface IDeviceReflectionManager
    {
        /// <summary>
        /// Raised when a monitoring poll produces new device data.
        /// </summary>
        event DeviceMonitorDataUpdatedEventHandler DeviceMonitorDataUpdated;
        /// <summary>
        /// Returns the Passive State Machine object
        /// </summary>
        IPassiveStateMachine BLStateMachine { get; }
        /// <summary>
        /// Returns a CBasicDataObj network element object
        /// </summary>
        CBasicDataObj BasicDataObj { get; }
        /// <summary>
        /// Allows raising BL interrupt requests
        /// </summary>
        /// <param name="p_BLInterruptType"></param>
        /// <param name="p_data"></param>
        /// <param name="p_communityType"></param>
        void RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes p_BLInterruptType,
            object p_data, GlobalConsts.eCommunityType p_communityType);
        /// <summary>
        /// Disposing the the reflection, mainly used atthe closing of the app
        /// </summary>
        void Dispose();

        /// <summary>
        /// Returns the polling interval for th ereflection betwen two polls
        /// In Miliseconds
        /// </summary>
        int MonitorInterval { get; set; }
        /// <summary>
        /// Event that occurs at Unsupported release detection
        /// </summary>
        event UnsupportedReleaseEventHandler UnsupportedReleaseDetected;
        /// <summary>
        /// Returs the communication layer adapter used currently 
        /// </summary>
        ICommunicationAdapter CLAdapter { get; }
        /// <summary>
        /// Responsible for returning the Chat model 
        /// </summary>
        IChatDataModel ChatDataModel { get; }

        /// <summary>
        /// This method is responsible for invoking a communication with the device 
        /// </summary>
        void StartWork();
    }
}
