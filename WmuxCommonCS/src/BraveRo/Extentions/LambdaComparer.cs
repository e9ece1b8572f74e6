// Missing piece of the project, written from its callers (Extensions.Except/Intersect/
// SequenceEqual): an IEqualityComparer built from an equality function.
using System;
using System.Collections.Generic;

namespace BraveRo.Extentions
{
    public class LambdaComparer<T> : IEqualityComparer<T>
    {
        private readonly Func<T, T, bool> m_comparer;

        public LambdaComparer(Func<T, T, bool> comparer)
        {
            m_comparer = comparer;
        }

        public bool Equals(T x, T y)
        {
            return m_comparer(x, y);
        }

        /// <summary>
        /// The function says nothing about hashing, so every item shares one hash code and the
        /// LINQ operators fall back to the function for every pair.
        /// </summary>
        public int GetHashCode(T obj)
        {
            return 0;
        }
    }
}
