using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace WmuxCommonCS
{
    /// <summary>
    /// Extension methods class for various things
    /// </summary>
    public static class ExtensionMethods
    {
        /// <summary>
        /// Checks to see if the supplied value is equal to all paramenter values
        /// </summary>
        /// <param name="val"></param>
        /// <param name="parameters"></param>
        /// <returns>True if the supplied string is equal to all parameters, false otherwise</returns>
        public static bool EqualsToAll(this Int32 val, params Int32[] parameters)
        {
            // The seed is true, so an empty parameter list returns true.
            return parameters.Aggregate(true, (current, item) => current && val == item);
        }

        /// <summary>
        /// Checks to see if the supplied value is equal to all paramenter values
        /// </summary>
        /// <param name="val"></param>
        /// <param name="parameters"></param>
        /// <returns>True if the supplied string is equal to all parameters, false otherwise</returns>
        public static bool EqualsToAll(this double val, params double[] parameters)
        {
            // Uses exact == comparison, so NaN never matches and values that differ only by
            // rounding do not match.
            return parameters.Aggregate(true, (current, item) => current && val == item);
        }

        /// <summary>
        /// Checks to see if the supplied value is equal to all paramenter values
        /// </summary>
        /// <param name="str"></param>
        /// <param name="parameters"></param>
        /// <returns>True if the supplied string is equal to all parameters, false otherwise</returns>
        public static bool EqualsToAll(this string str, params string[] parameters)
        {
            // A null item makes the result false instead of being compared. An empty list returns
            // true.
            return parameters.Aggregate(true,
                                        (current, item) =>
                                        current
                                        && (item != null && str.Equals(item)));
        }

        /// <summary>
        /// Extension to sort a list with a comparison lambda
        /// </summary>
        /// <param name="list"></param>
        /// <param name="comparison"></param>
        public static void Sort<T>(this IList<T> list, Comparison<T> comparison)
        {
            // The list must also implement the non-generic IList, or the cast throws. The sort is
            // done in place through the adapter and is not stable.
            ArrayList.Adapter((IList)list).Sort(new ComparisonComparer<T>(comparison));
        }

        /// <summary>
        /// Extension method to OrderBy for IEnumerables
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="list"></param>
        /// <param name="comparison"></param>
        /// <returns></returns>
        public static IEnumerable<T> OrderBy<T>(this IEnumerable<T> list, Comparison<T> comparison)
        {
            // This resolves to the LINQ overload that takes a key selector and an IComparer, so it
            // does not call itself. The ordering is stable and deferred.
            return list.OrderBy(t => t, new ComparisonComparer<T>(comparison));
        }

        /// <summary>
        /// Extension method just to take last N in list
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="source"></param>
        /// <param name="N"></param>
        /// <returns></returns>
        public static IEnumerable<T> TakeLast<T>(this IEnumerable<T> source, int N)
        {
            // The source is enumerated twice. Example: with 5 items and N=2 it skips 3. If N is
            // larger than the count, all items are returned; if N is zero or less, none are.
            return source.Skip(Math.Max(0, source.Count() - N));
        }

        /// <summary>
        /// Little comparer class for comparison lambdas
        /// </summary>
        /// <typeparam name="T"></typeparam>
        public class ComparisonComparer<T> : IComparer<T>, IComparer
        {
            private readonly Comparison<T> _comparison;

            /// <summary>
            /// Ctor stores the lambda in a private variable for later use
            /// </summary>
            /// <param name="comparison"></param>
            public ComparisonComparer( Comparison<T> comparison)
            {
                _comparison = comparison;
            }


            /// <summary>
            /// Invokes the lambda compare
            /// </summary>
            /// <param name="x"></param>
            /// <param name="y"></param>
            /// <returns></returns>
            public int Compare(T x, T y)
            {
                return _comparison.Invoke(x, y);
            }

            /// <summary>
            /// Invokes the lambda compare
            /// </summary>
            /// <param name="o1"></param>
            /// <param name="o2"></param>
            /// <returns></returns>
            public int Compare(object o1, object o2)
            {
                // Items that are not T make the cast throw.
                return _comparison.Invoke((T)o1, (T)o2);
            }

            
       }
       

    }
}
