/*
 * A checkbox list view that keeps a snapshot of each item's checked state, taken in RefreshList,
 * and reports IsDirty when any item differs from it. When IsReadOnly is set, check changes are
 * reverted and enabled-state changes are not passed to the base.
 */
using System;
using System.Windows.Forms;

namespace WmuxCommonCS
{
	public class WmuxChannelListView : System.Windows.Forms.ListView, IBLControl
	{
		/// <summary>
		/// Snapshot from RefreshList, one slot longer than the item count at that time. It is null
		/// until RefreshList is first called.
		/// </summary>
		private bool[] m_List;
		private bool m_isReadOnly = false;

		public bool IsDirty
		{
			get
			{
				bool functionReturnValue = false;
				try
				{
					functionReturnValue = false;
					// Before RefreshList, or once there are more items than the snapshot holds,
					// indexing fails. The error is logged and IsDirty reports false.
					for (int i = 0; i <= Items.Count - 1; i++)
					{
						if (Items[i].Checked != m_List[i])
						{
							return true;
						}
					}
					return false;
				}
				catch (Exception ex)
				{
					ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
				}
				return functionReturnValue;
			}
		}

		public void RefreshList()
		{
			try
			{
				m_List = new bool[Items.Count + 1];
				for (int i = 0; i <= Items.Count - 1; i++)
				{
					m_List[i] = Items[i].Checked;
				}
			}
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
		}

		public bool CheckedItem(string Text)
		{
			bool functionReturnValue = false;
			try
			{
				functionReturnValue = false;
				for (int i = 0; i <= Items.Count - 1; i++)
				{
					// An exact, case-sensitive text match where the first matching item wins. No
					// match gives false.
					if (Items[i].Text == Text)
					{
						return Items[i].Checked;
					}
				}
			}
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
			return functionReturnValue;
		}

		public bool IsReadOnly
		{
			get
			{
				return m_isReadOnly;
			}
			set
			{
				m_isReadOnly = value;
			}
		}

		protected override void OnEnabledChanged(EventArgs e)
		{
			// While read-only the base handler is skipped, so EnabledChanged is not raised.
			if (!m_isReadOnly)
			{
				base.OnEnabledChanged(e);
			}
		}

		protected override void OnItemCheck(ItemCheckEventArgs ice)
		{
			if (m_isReadOnly)
			{
				// Setting the new value back to the current one keeps every item's check unchanged
				// while read-only.
				ice.NewValue = ice.CurrentValue;
			}
			base.OnItemCheck(ice);
		}
	}
}
