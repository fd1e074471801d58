/*
 * Holds the fellow objects of one owner in an ArrayList with typed members, plus a flag that makes
 * the list refuse changes. The typed indexer setter, Add, Insert and Remove, and the overridden
 * RemoveAt and Clear, all call CheckWritable, which throws NotSupportedException while the flag is
 * set. Reading, searching and enumerating work either way. ReadOnly builds a separate flagged
 * copy, so the list it is made from stays writable.
 */
using System;
using System.Collections;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// The fellow objects of one dialog object: objects whose dialog pages are shown with its own.
	/// ReadOnly gives a view that refuses changes.
	/// </summary>
	[Serializable]
	public class CyDialogFellowObjectList : ArrayList, ICyDialogFellowObjectList
	{
		private readonly object owner;
		/// <summary>
		/// Set only by ReadOnly, on a fresh clone, and never cleared afterwards.
		/// </summary>
		private bool readOnly;

		public CyDialogFellowObjectList(object owner, int capacity) : base(capacity)
		{
			this.owner = owner;
		}

		public object Owner
		{
			get { return owner; }
		}

		public override bool IsReadOnly
		{
			get { return readOnly; }
		}

		public override bool IsFixedSize
		{
			get { return readOnly; }
		}

		public new ICyDialogFellowObject this[int index]
		{
			get { return (ICyDialogFellowObject)base[index]; }
			set { CheckWritable(); base[index] = value; }
		}

		public int Add(ICyDialogFellowObject value) { CheckWritable(); return base.Add(value); }
		public bool Contains(ICyDialogFellowObject value) { return base.Contains(value); }
		public int IndexOf(ICyDialogFellowObject value) { return base.IndexOf(value); }
		public void Insert(int index, ICyDialogFellowObject value) { CheckWritable(); base.Insert(index, value); }
		public void Remove(ICyDialogFellowObject value) { CheckWritable(); base.Remove(value); }
		public override void RemoveAt(int index) { CheckWritable(); base.RemoveAt(index); }
		public override void Clear() { CheckWritable(); base.Clear(); }
		public void CopyTo(ICyDialogFellowObject[] array, int arrayIndex) { base.CopyTo(array, arrayIndex); }

		public new ICyDialogFellowObjectEnumerator GetEnumerator()
		{
			return new Enumerator(this);
		}

		/// <summary>
		/// The new list keeps the same owner and the same object references. It is writable even
		/// when this list is read-only, because the flag is not copied.
		/// </summary>
		public override object Clone()
		{
			CyDialogFellowObjectList list = new CyDialogFellowObjectList(owner, Count);
			list.AddRange(this);
			return list;
		}

		/// <summary>
		/// A read-only copy of the list; null for null.
		/// </summary>
		public static CyDialogFellowObjectList ReadOnly(CyDialogFellowObjectList list)
		{
			if (list == null)
				return null;
			// The view holds its own copy of the references. Later changes to the source list do
			// not show up in it.
			CyDialogFellowObjectList view = (CyDialogFellowObjectList)list.Clone();
			view.readOnly = true;
			return view;
		}

		private void CheckWritable()
		{
			if (readOnly)
				throw new NotSupportedException("The list is read-only.");
		}

		private class Enumerator : ICyDialogFellowObjectEnumerator
		{
			private readonly IEnumerator inner;
			public Enumerator(ArrayList list) { inner = ((IEnumerable)list).GetEnumerator(); }
			public ICyDialogFellowObject Current { get { return (ICyDialogFellowObject)inner.Current; } }
			public bool MoveNext() { return inner.MoveNext(); }
			public void Reset() { inner.Reset(); }
		}
	}
}
