using System;
using System.Reflection;
using System.Windows.Input;

namespace BraveRo.Helpers
{
    /// <summary>
    /// Helper to enable Ink inputs on touch-enabled displays in a WPF app.
    /// </summary>
    public static class InkInputHelper
    {
        /// <summary>
        /// The removal loop ends only because OnTabletRemoved(0) drops the first entry from
        /// Tablet.TabletDevices on each pass; if it did not, the loop would never exit.
        /// </summary>
        public static void DisableWpfTabletSupport()
        {
            // Get a collection of the tablet devices for this window.  
            TabletDeviceCollection devices = Tablet.TabletDevices;

            if (devices.Count > 0)
            {
                // Get the Type of InputManager.
                Type inputManagerType = typeof(InputManager);

                // Call the StylusLogic method on the InputManager.Current instance.
                object stylusLogic = inputManagerType.InvokeMember("StylusLogic",
                    BindingFlags.NonPublic | BindingFlags.GetProperty | BindingFlags.Instance,
                    null, InputManager.Current, null);

                // These members are non-public, so InvokeMember throws if the running framework
                // lacks them; a null StylusLogic leaves all devices in place.
                if (stylusLogic != null)
                {
                    //  Get the type of the StylusLogic returned from the call to StylusLogic.
                    Type stylusLogicType = stylusLogic.GetType();

                    // Loop until there are no more devices to remove.
                    while (devices.Count > 0)
                    {
                        // Remove the first tablet device in the devices collection.
                        stylusLogicType.InvokeMember("OnTabletRemoved",
                            BindingFlags.NonPublic | BindingFlags.InvokeMethod | BindingFlags.Instance,
                            null, stylusLogic, new object[] { (uint)0 });
                    }
                }
            }
        }
    }
}
