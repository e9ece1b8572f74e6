/*
 * Sorts TrapDataObj items: the abstract base implements IComparer<TrapDataObj> and stores the sort
 * direction, and five subclasses each compare one property (Text, Index, DateTime, SenderIP or
 * Location). The direction is fixed at construction. Any of them can be passed wherever an
 * IComparer<TrapDataObj> is expected.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace BraveRo.Components.TrapViewer
{
    public abstract class ComparerTrapDataObj : IComparer<TrapDataObj>
    {
        abstract public int Compare(TrapDataObj x, TrapDataObj y);

        /// <summary>
        /// True gives ascending order.
        /// </summary>
        protected Boolean IsAscendingOrder
        {
            get;
            set;
        }
    
        public ComparerTrapDataObj(Boolean ascending)
        {
            this.IsAscendingOrder = ascending;
        }
    }

    public class ComparerTrapDataObjByText : ComparerTrapDataObj
    {
        public ComparerTrapDataObjByText(Boolean ascending) : base(ascending)
        { }

        public override int Compare(TrapDataObj x, TrapDataObj y)
        {
            // Descending order comes from swapping x and y rather than negating the result; for
            // example, Text "a" against "b" gives a negative value ascending and a positive value
            // descending. Neither item may be null, because its members are read without a check.
            if (this.IsAscendingOrder)
                return x.Text.CompareTo(y.Text);
            else
                return y.Text.CompareTo(x.Text);
        }
    }

    public class ComparerTrapDataObjByIndex : ComparerTrapDataObj
    {
        public ComparerTrapDataObjByIndex(Boolean ascending)
            : base(ascending)
        { }

        public override int Compare(TrapDataObj x, TrapDataObj y)
        {
            if (this.IsAscendingOrder)
                return x.Index.CompareTo(y.Index);
            else
                return y.Index.CompareTo(x.Index);
        }
    }

    public class ComparerTrapDataObjByDate : ComparerTrapDataObj
    {
        public ComparerTrapDataObjByDate(Boolean ascending)
            : base(ascending)
        { }

        public override int Compare(TrapDataObj x, TrapDataObj y)
        {
            // Equal dates return 0, so an unstable sort may leave such items in any order.
            if (this.IsAscendingOrder)
                return x.DateTime.CompareTo(y.DateTime);
            else
                return y.DateTime.CompareTo(x.DateTime);
        }
    }

    public class ComparerTrapDataObjBySender : ComparerTrapDataObj
    {
        public ComparerTrapDataObjBySender(Boolean ascending)
            : base(ascending)
        { }

        public override int Compare(TrapDataObj x, TrapDataObj y)
        {
            if (this.IsAscendingOrder)
                return x.SenderIP.CompareTo(y.SenderIP);
            else
                return y.SenderIP.CompareTo(x.SenderIP);
        }
    }

    public class ComparerTrapDataObjBySiteName : ComparerTrapDataObj
    {
        public ComparerTrapDataObjBySiteName(Boolean ascending)
            : base(ascending)
        { }

        public override int Compare(TrapDataObj x, TrapDataObj y)
        {
            // The site name is taken from the Location property.
            if (this.IsAscendingOrder)
                return x.Location.CompareTo(y.Location);
            else
                return y.Location.CompareTo(x.Location);
        }
    }
}
