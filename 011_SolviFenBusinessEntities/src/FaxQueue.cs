/*
 * Wraps an IList<Fax> and forwards each list operation to it, so a FaxQueue can be indexed,
 * enumerated and bound like a list. The inner list can be swapped through Faxes, after which every
 * member acts on the new list. Lookups use Fax's reference equality, so a Clone of a queued fax is
 * not found.
 */
namespace SolviFen.BusinessEntities
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using SolviFen.BusinessEntities.Enum;

    public class FaxQueue : IList<Fax>
    {
        IList<Fax> _faxes;

        public FaxQueue()
        {
            _faxes = new List<Fax>();
        }

        public IList<Fax> Faxes
        {
            get { return _faxes; }
            set { _faxes = value; }
        }

        #region IList<Fax> Members

        public Fax this[int index]
        {
            get
            {
                return _faxes[index];
            }
            set
            {
                _faxes[index] = value;
            }
        }

        public int IndexOf(Fax fax)
        {
            return _faxes.IndexOf(fax);
        }

        public bool IsSynchronized
        {
            get { return false; }
            
        }

        public int Count
        {
            get { return _faxes.Count; }
        }

        public void Add(Fax fax)
        {
            _faxes.Add(fax);
        }

        public void Insert(int index, Fax fax)
        {
            _faxes.Insert(index, fax);
        }

        /// <summary>
        /// The fax must be in the queue. With the default List&lt;Fax&gt;, IndexOf returns -1 for a
        /// missing fax and RemoveAt(-1) throws ArgumentOutOfRangeException. The
        /// ICollection&lt;Fax&gt;.Remove form returns false instead.
        /// </summary>
        public void Remove(Fax fax)
        {
            RemoveAt(IndexOf(fax));
        }

        public void RemoveAt(int index)
        {
            _faxes.RemoveAt(index);
        }

        /// <summary>
        /// Same effect as Clear: both empty the current inner list.
        /// </summary>
        public void ResetQueue()
        {
            _faxes.Clear();
        }

        #endregion

        #region ICollection<Fax> Members

        public void Clear()
        {
            _faxes.Clear();
        }

        public bool Contains(Fax item)
        {
            return _faxes.Contains(item);
        }

        public void CopyTo(Fax[] array, int arrayIndex)
        {
            _faxes.CopyTo(array, arrayIndex);
        }

        public bool IsReadOnly
        {
            get { return _faxes.IsReadOnly; }
        }

        bool ICollection<Fax>.Remove(Fax item)
        {
            return _faxes.Remove(item);
        }

        #endregion

        #region IEnumerable<Fax> Members

        /// <summary>
        /// Both enumerators come from the inner list, so changing the queue during a foreach over a
        /// List&lt;Fax&gt; throws InvalidOperationException.
        /// </summary>
        IEnumerator<Fax> IEnumerable<Fax>.GetEnumerator()
        {
            return _faxes.GetEnumerator();
        }

        #endregion

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            return _faxes.GetEnumerator();
        }

        #endregion
    }
}
