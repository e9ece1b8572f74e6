/*
 * Supplies the two VLAN membership modes as display items for a drop-down list.
 */
using WmuxBusinessLogic;

namespace BraveRo
{
	public class VlanModeItem		//enum of membership in DDL (UI, not logic or business logic)
	{
		/// <summary>
		/// These name the Mode and DisplayValue properties, for use as the list's value and display
		/// members.
		/// </summary>
		public const string DisplayMember = "DisplayValue";
		public const string ValueMember = "Mode";

		private static VlanModeItem[] _modeArr;

		/// <summary>
		/// The array is built on first access and cached, so each localized DisplayValue is read
		/// from the resource once. Every later access returns the same two items.
		/// </summary>
		public static VlanModeItem[] PortStatesList
		{
			get
			{
				if (_modeArr != null)
					return _modeArr;
				_modeArr = new VlanModeItem[] { new VlanModeItem { Mode = eIduVlanMode.NetworkMgmtBased, DisplayValue = WmuxCommonCS.GlobalResource.IduVlanMembershipModeName },
												new VlanModeItem { Mode = eIduVlanMode.PriorityBased, DisplayValue = WmuxCommonCS.GlobalResource.IduVlanNormalModeName } };

				return _modeArr;
			}
		}

		public eIduVlanMode Mode { get; private set; }

		public string DisplayValue { get; private set; }

	}

}
