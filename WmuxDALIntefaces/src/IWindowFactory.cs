/*
 * Contract that creates or shows windows for one or more devices, keyed by window type and an
 * optional identifier. It also checks whether a window is open and closes one window or all of
 * them.
 */
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
	public interface IWindowFactory
	{
		IMultiWindowItem CreateOrShowWindow<T>(List<IDevice> deviceList, string identifier = null)
			where T : class, IMultiWindowItem;

		/// <summary>
		/// This overload also tells the caller through isNewOne whether the window was newly
		/// created.
		/// </summary>
		T CreateOrShowWindow<T>(List<IDevice> deviceList, out bool isNewOne, string identifier = null)
			where T : class, IMultiWindowItem;

		IMultiWindowItem CreateOrShowWindow<T>(IDevice device, string identifier = null, object state = null)
			where T : class, IMultiWindowItem;

		bool IsWindowOpened<TWinType>(IDevice device, string identifier = null);

		int WindowCounter { get; }
		void CloseAllWindows();
		void CloseWindow(WindowKey capturedKey);
	}
}
