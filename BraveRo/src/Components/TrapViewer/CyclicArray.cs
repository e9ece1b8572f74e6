// Written for the build (no file of the project held it): CyclicArray<T>, the ring of the
// trap viewer that remembers the order in which rows came, so the oldest can be dropped when the
// viewer is full.
using System.Collections.Generic;

namespace BraveRo.Components.TrapViewer
{
    public class CyclicArray<T>
    {
        private readonly T[] m_items;
        private int m_first;
        private int m_count;

        public CyclicArray(int p_capacity)
        {
            m_items = new T[p_capacity > 0 ? p_capacity : 1];
        }

        /// <summary>Adds an item; when full, the oldest item is overwritten.</summary>
        public void Add(T p_item)
        {
            m_items[(m_first + m_count) % m_items.Length] = p_item;
            if (m_count < m_items.Length)
            {
                m_count++;
            }
            else
            {
                m_first = (m_first + 1) % m_items.Length;
            }
        }

        /// <summary>Takes out the n oldest items (fewer when it holds fewer).</summary>
        public T[] GetFirstN(int p_n)
        {
            int n = p_n < m_count ? p_n : m_count;
            if (n < 0) n = 0;
            T[] result = new T[n];
            for (int i = 0; i < n; i++)
            {
                result[i] = m_items[m_first];
                m_items[m_first] = default(T);
                m_first = (m_first + 1) % m_items.Length;
                m_count--;
            }
            return result;
        }

        public void Clear()
        {
            for (int i = 0; i < m_items.Length; i++) m_items[i] = default(T);
            m_first = 0;
            m_count = 0;
        }
    }
}
