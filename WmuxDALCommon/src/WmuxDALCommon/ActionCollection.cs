/*
 * Wraps an ArrayList of ActionHandler items as a non-generic ICollection. Add and Remove edit the
 * list, while Count, CopyTo and enumeration pass straight through to it.
 */
using System;
using System.Collections;

namespace WmuxDALCommon
{
	public class ActionCollection : ICollection
	{
		private ArrayList actions = new ArrayList();
		public ActionCollection()
		{

		}

		public void Add(ActionHandler action)
		{
			actions.Add(action);	
		}

		public void Remove(ActionHandler action)
		{
			actions.Remove(action);
		}

		public bool IsSynchronized
		{
			get {return false;}
		}

		public int Count
		{
			get {return actions.Count;}
		}

		public void CopyTo(Array array, int index)
		{
			actions.CopyTo(array, index);
		}

		public object SyncRoot
		{
			// SyncRoot is this instance, so callers who lock it lock the whole collection; the
			// list itself takes no locks of its own.
			get
			{return this;}
		}

		public IEnumerator GetEnumerator()
		{
			return actions.GetEnumerator();
		}
	}
}
