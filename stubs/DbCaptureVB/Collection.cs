// Stands in for the VBA Collection the capture engine hands out (VBA.Collection): an ordered
// list with the VB method forms the callers use.
using System.Collections.Generic;

namespace VBA
{
    public class Collection : IEnumerable<object>
    {
        private readonly List<object> m_items = new List<object>();

        public int Count() { return m_items.Count; }
        public void Add(object item) { m_items.Add(item); }
        /// <summary>Removes by 1-based index, as VB does.</summary>
        public void Remove(ref object index) { m_items.RemoveAt(System.Convert.ToInt32(index) - 1); }
        public IEnumerator<object> GetEnumerator() { return m_items.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return m_items.GetEnumerator(); }
    }
}
