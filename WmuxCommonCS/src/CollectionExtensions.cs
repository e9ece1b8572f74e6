using System.Collections.Generic;

namespace System
{
    /// <summary>
    /// ForEach and AddRange on any sequence or collection. In namespace System so that every caller
    /// reaches them, whichever of WmuxCommonCS or System.Collections.Extensions it imports.
    /// </summary>
    public static class CollectionExtensions
    {
        public static void ForEach<T>(this IEnumerable<T> items, Action<T> action)
        {
            foreach (T item in items) action(item);
        }

        /// <summary>Runs the action on each item with its index (0, 1, ...).</summary>
        public static void For<T>(this IEnumerable<T> items, Action<T, int> action)
        {
            int index = 0;
            foreach (T item in items) action(item, index++);
        }

        public static void AddRange<T>(this ICollection<T> collection, IEnumerable<T> items)
        {
            foreach (T item in items) collection.Add(item);
        }
    }
}

namespace System.Collections.Extensions
{
    /// <summary>The namespace that 008, 009 and 016 import for the extensions above.</summary>
    public static class NamespaceMarker { }
}
