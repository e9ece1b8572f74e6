/*
 * Pairs each VLAN ingress mode (transparent, untag-egress, filter) with a localized label and
 * exposes the three pairs as one lazily built array, in the same shape as the egress list.
 */
using WmuxCommonCS;
namespace BraveRo
{
	public class IngressPortItem
	{
		/// <summary>
		/// The values match the property names DisplayValue and Mode, so keep them in step with
		/// those properties.
		/// </summary>
		public const string DisplayMember = "DisplayValue";
		public const string ValueMember = "Mode";
		private static IngressPortItem[] _modeArr;

		public GlobalConsts.eOduVlanIngressMode Mode
		{
			get;
			private set;
		}

		public string DisplayValue
		{
			get;
			private set;
		}
		public static IngressPortItem[] PortStatesList
		{
			get
			{
				// Later reads return the cached instance, so its labels stay fixed after the first
				// access.
				if (_modeArr != null)
				{
					return _modeArr;
				}
				_modeArr = new IngressPortItem[]
				{
					new IngressPortItem {
						Mode = GlobalConsts.eOduVlanIngressMode.TRANSPARENT,
						DisplayValue = GlobalResource.VLANTransparent
					},
					 new IngressPortItem {
						 Mode = GlobalConsts.eOduVlanIngressMode.UNTAG_EGRESS,
						DisplayValue = GlobalResource.VLANUnTagAllEgress
					},
					 new IngressPortItem {
						 Mode = GlobalConsts.eOduVlanIngressMode.FILTER,
						DisplayValue = GlobalResource.VLANFilter
					}
				};
				return _modeArr;
			}
		}
	}
}
