/*
 * Plain holder for a RADIUS access reply's user profile and timeout, both starting at zero.
 */
using WmuxDALIntefaces;
using LogoFX.Async;

namespace WmuxDALImpl.Classes.Holders
{
	public class RadiusAccessResponse
	{
		public RadiusAccessResponse ()
		{
			Timeout = 0;
			UserProfile = 0;
		}

		public int UserProfile
		{
			get;
			set;
		}

		public int Timeout
		{
			get;
			set;
		}
	}
}
