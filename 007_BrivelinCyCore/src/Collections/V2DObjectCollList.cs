/*
 * A typed ArrayList of V2DObject items. Clone gives a new list that shares the same objects, while
 * Copy puts a clone of each object into the new list. The typed indexer and the enumerator's
 * Current cast each item to V2DObject.
 */
using System;
using System.Collections;

using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// A list of V2DObject, the base of V2DObjectList. Clone copies the list (same objects), Copy
	/// also clones each object.
	/// </summary>
	[Serializable]
	public class V2DObjectCollList : ArrayList, IV2DObjectList
	{
		public V2DObjectCollList()
		{
		}

		public V2DObjectCollList(int capacity) : base(capacity)
		{
		}

		public new V2DObject this[int index]
		{
			get { return (V2DObject)base[index]; }
			set { base[index] = value; }
		}

		public virtual int Add(V2DObject value) { return base.Add(value); }

		public virtual void AddRange(V2DObjectCollList collection) { base.AddRange(collection); }

		public bool Contains(V2DObject value) { return base.Contains(value); }
		public int IndexOf(V2DObject value) { return base.IndexOf(value); }
		public void Insert(int index, V2DObject value) { base.Insert(index, value); }
		public void Remove(V2DObject value) { base.Remove(value); }
		public void CopyTo(V2DObject[] array, int arrayIndex) { base.CopyTo(array, arrayIndex); }

		public new IV2DObjectEnumerator GetEnumerator()
		{
			return new Enumerator(this);
		}

		public override object Clone()
		{
			// The capacity is set to Count, so filling the new list needs no regrowth.
			V2DObjectCollList list = new V2DObjectCollList(Count);
			// The ICollection cast picks ArrayList.AddRange rather than the virtual typed
			// overload, so an override of AddRange(V2DObjectCollList) does not run during Clone.
			list.AddRange((ICollection)this);
			return list;
		}

		/// <summary>
		/// A new list holding a clone of each object (null stays null).
		/// </summary>
		public V2DObjectCollList Copy()
		{
			V2DObjectCollList list = new V2DObjectCollList(Count);
			// Each item is appended with Insert at the end rather than the virtual Add, so an
			// overridden Add is not called; null items stay null in the copy.
			foreach (V2DObject v2d in (ArrayList)this)
				list.Insert(list.Count, v2d == null ? null : (V2DObject)v2d.Clone());
			return list;
		}

		private class Enumerator : IV2DObjectEnumerator
		{
			private readonly IEnumerator inner;
			public Enumerator(ArrayList list) { inner = ((IEnumerable)list).GetEnumerator(); }
			public V2DObject Current { get { return (V2DObject)inner.Current; } }
			public bool MoveNext() { return inner.MoveNext(); }
			public void Reset() { inner.Reset(); }
		}
	}
}
