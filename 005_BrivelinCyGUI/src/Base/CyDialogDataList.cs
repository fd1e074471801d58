using System;
using System.Collections;
using System.Runtime.Serialization;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// The data objects of one dialog object, in the order its dialog pages use them. Each added
	/// data object learns its index in the list (DataIndex), by which applied data finds its way
	/// back. Clone copies the list (same data objects), Copy also clones each data object.
	/// </summary>
	[Serializable]
	public class CyDialogDataList : ArrayList, ICyDialogDataList
	{
		private readonly object owner;

		public CyDialogDataList(object owner, int capacity) : base(capacity)
		{
			this.owner = owner;
		}

		public object Owner
		{
			get { return owner; }
		}

		/// <summary>
		/// The raw data of data objects a loader could not read, kept with the list; null while
		/// there are none.
		/// </summary>
		public ArrayList DataBlackBox
		{
			get { return dataBlackBox; }
		}
		[OptionalField]
		private ArrayList dataBlackBox;

		/// <summary>
		/// The first data object of the given type (or derived from it), or null.
		/// </summary>
		public CyDialogData GetTypedObject(Type type)
		{
			foreach (object item in (ArrayList)this)
			{
				if (type.IsInstanceOfType(item))
					return (CyDialogData)item;
			}
			return null;
		}

		public new CyDialogData this[int index]
		{
			get { return (CyDialogData)base[index]; }
			set { base[index] = value; }
		}

		public int Add(CyDialogData value)
		{
			int index = base.Add(value);
			if (value != null)
				value.DataIndex = index;
			return index;
		}

		public bool Contains(CyDialogData value) { return base.Contains(value); }
		public int IndexOf(CyDialogData value) { return base.IndexOf(value); }
		public void Insert(int index, CyDialogData value) { base.Insert(index, value); }
		public void Remove(CyDialogData value) { base.Remove(value); }
		public void CopyTo(CyDialogData[] array, int arrayIndex) { base.CopyTo(array, arrayIndex); }

		public new ICyDialogDataEnumerator GetEnumerator()
		{
			return new Enumerator(this);
		}

		public override object Clone()
		{
			CyDialogDataList list = new CyDialogDataList(owner, Count);
			list.AddRange(this);
			return list;
		}

		/// <summary>
		/// A new list holding a clone of each data object (null stays null).
		/// </summary>
		public CyDialogDataList Copy()
		{
			CyDialogDataList list = new CyDialogDataList(owner, Count);
			foreach (CyDialogData data in (ArrayList)this)
			{
				CyDialogData clone = data == null ? null : (CyDialogData)data.Clone();
				list.Insert(list.Count, clone);
			}
			return list;
		}

		private class Enumerator : ICyDialogDataEnumerator
		{
			private readonly IEnumerator inner;
			public Enumerator(ArrayList list) { inner = ((IEnumerable)list).GetEnumerator(); }
			public CyDialogData Current { get { return (CyDialogData)inner.Current; } }
			public bool MoveNext() { return inner.MoveNext(); }
			public void Reset() { inner.Reset(); }
		}
	}
}
