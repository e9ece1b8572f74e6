using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using WmuxDALIntefaces;

namespace WmuxCommonCS
{
    /// <summary>
    /// Observable list of IP addresses, so bound views update when an address is added or removed.
    /// </summary>
    public class IpCollectionNotifier : ObservableCollection<string>, IIpCollectionNotifier
    {
        public IpCollectionNotifier()
           : base()
        { }

        public IpCollectionNotifier(List<string> list)
           : base(list)
        { }

        /// <summary>
        /// Returns true only for generic types that implement IList&lt;&gt; or ICollection&lt;&gt;;
        /// arrays and enums are excluded first.
        /// </summary>
        public static bool IsSupported(Type t)
        {
            #region Exclusion cases
            // Collection must not be Array, enum, string etc.
            if (t.IsArray || t.IsEnum)
                return false;
            #endregion

            return
                t.IsGenericType && ((t.GetInterface(typeof(IList<>).FullName) != null) || t.GetInterface(typeof(ICollection<>).FullName) != null);
        }
    }
}

namespace WmuxDALIntefaces
{
    /// <summary>
    /// A list of IP addresses that tells bound views when an address is added or removed.
    /// </summary>
    public interface IIpCollectionNotifier
    {
    }
}
