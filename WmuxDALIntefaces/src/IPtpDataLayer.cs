/*
 * Extends IUserDataLayer with Bts and Cpe ends and local and remote devices.
 */
namespace WmuxDALIntefaces
{
	/// <summary>IPtpDataLayer</summary>
	public interface IPtpDataLayer: IUserDataLayer
	{
		IBtsPtp Bts { get; }
		ICpePtp Cpe { get; }
		ILocalDevice LocalDevice { get; }
		IRemoteDevice RemoteDevice { get; }

        void CheckSectorForBandMismatch();
        /// <summary>
        /// Returns the result as a bool and a message through the out parameter.
        /// </summary>
        bool IsMultiHsuEnabled(out string message);
	}
}
