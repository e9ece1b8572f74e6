/*
 * Pairs each VLAN egress mode with a localized label and serves the three pairs as one shared
 * array, whose DisplayMember and ValueMember constants name the properties holding the label and
 * the mode.
 */
using WmuxCommonCS;
namespace BraveRo
{
	public class EgressPortItem
	{
		/// <summary>
		/// These strings equal the property names DisplayValue and Mode, so renaming either
		/// property means updating them.
		/// </summary>
		public const string DisplayMember = "DisplayValue";
		public const string ValueMember = "Mode";
		private static EgressPortItem[] _modeArr;
		
		public GlobalConsts.eOduVlanEgressMode Mode
		{
			get;
			private set;
		}
		
		public string DisplayValue
		{
			get;
			private set;
		}
		
		public static EgressPortItem[] PortStatesList {
			get {
				// The array is built on the first read and then reused, so the resource text is
				// captured only once.
				if (_modeArr != null) {
					return _modeArr;
				}
				_modeArr = new EgressPortItem[] {
					new EgressPortItem {
						Mode = GlobalConsts.eOduVlanEgressMode.TRANSPARENT,
						DisplayValue = GlobalResource.VLANTransparent
					},
					new EgressPortItem {
						Mode = GlobalConsts.eOduVlanEgressMode.TAG_INGRESS,
						DisplayValue = GlobalResource.VLANTagIngress
					},
					new EgressPortItem {
						Mode = GlobalConsts.eOduVlanEgressMode.PROVIDER_TAG,
						DisplayValue = GlobalResource.VLANProviderTagging
					}
				};
				return _modeArr;
			}
		}
	}
}
