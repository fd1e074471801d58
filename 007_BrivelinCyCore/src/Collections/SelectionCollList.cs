/*
 * A typed ArrayList of Selection entries: the indexer, Add and the lookups cast to and from
 * Selection, and GetEnumerator yields Selection items directly.
 */
using System;
using System.Collections;

using Brivelin.CyCore;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// A list of Selection entries, the base of SelectionList.
	/// </summary>
	[Serializable]
	public class SelectionCollList : ArrayList, ISelectionList
	{
		public SelectionCollList()
		{
		}

		public SelectionCollList(int capacity) : base(capacity)
		{
		}

		public new Selection this[int index]
		{
			// The cast fails on read for an item that is not a Selection, for instance one stored
			// through ArrayList's untyped members.
			get { return (Selection)base[index]; }
			set { base[index] = value; }
		}

		/// <summary>
		/// Only Add is virtual here, so a derived list can override it but not Insert.
		/// </summary>
		public virtual int Add(Selection value) { return base.Add(value); }

		public bool Contains(Selection value) { return base.Contains(value); }
		public int IndexOf(Selection value) { return base.IndexOf(value); }
		public void Insert(int index, Selection value) { base.Insert(index, value); }
		public void Remove(Selection value) { base.Remove(value); }
		public void CopyTo(Selection[] array, int arrayIndex) { base.CopyTo(array, arrayIndex); }

		/// <summary>
		/// This hides ArrayList's enumerator only when the static type is SelectionCollList;
		/// through an ArrayList reference, foreach uses the base one.
		/// </summary>
		public new ISelectionEnumerator GetEnumerator()
		{
			return new Enumerator(this);
		}

		private class Enumerator : ISelectionEnumerator
		{
			private readonly IEnumerator inner;
			public Enumerator(ArrayList list) { inner = ((IEnumerable)list).GetEnumerator(); }
			public Selection Current { get { return (Selection)inner.Current; } }
			public bool MoveNext() { return inner.MoveNext(); }
			public void Reset() { inner.Reset(); }
		}
	}
}
