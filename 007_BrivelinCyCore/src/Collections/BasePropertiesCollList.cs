using System;
using System.Collections;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;

using Brivelin.CyCore;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// The property objects of one object (its owner), in the order they were added. An added
	/// property object gets the owner as its parent; GeneratedBy hands the list and its property
	/// objects to a new owner (after a copy or a deserialization). Clone copies the list (same
	/// property objects), Copy also clones each property object.
	/// </summary>
	[Serializable]
	public class BasePropertiesCollList : ArrayList, IBasePropertiesList
	{
		[NonSerialized]
		private object owner;

		public BasePropertiesCollList()
		{
		}

		public BasePropertiesCollList(object owner, int capacity) : base(capacity)
		{
			this.owner = owner;
		}

		public object Owner
		{
			get { return owner; }
		}

		public new BaseProperties this[int index]
		{
			get { return (BaseProperties)base[index]; }
			set
			{
				base[index] = value;
				SetParent(value);
			}
		}

		/// <summary>
		/// When set, a property object already in the list is not added a second time (Add then
		/// gives its index).
		/// </summary>
		public bool IsUnique
		{
			get { return isUnique; }
			set { isUnique = value; }
		}
		private bool isUnique;

		public int Add(BaseProperties value)
		{
			if (isUnique && base.Contains(value))
				return base.IndexOf(value);
			SetParent(value);
			return base.Add(value);
		}

		public bool Contains(BaseProperties value) { return base.Contains(value); }
		public int IndexOf(BaseProperties value) { return base.IndexOf(value); }
		public void Remove(BaseProperties value) { base.Remove(value); }
		public void CopyTo(BaseProperties[] array, int arrayIndex) { base.CopyTo(array, arrayIndex); }

		public void Insert(int index, BaseProperties value)
		{
			SetParent(value);
			base.Insert(index, value);
		}

		/// <summary>
		/// The first property object that is of the given type or derives from it, or null.
		/// </summary>
		public BaseProperties GetTypedObject(Type type)
		{
			foreach (object item in (ArrayList)this)
			{
				if (type.IsInstanceOfType(item))
					return (BaseProperties)item;
			}
			return null;
		}

		/// <summary>
		/// Makes the given object the owner of the list and the parent of each property object.
		/// </summary>
		public void GeneratedBy(object newOwner)
		{
			owner = newOwner;
			foreach (object item in (ArrayList)this)
				SetParent(item as BaseProperties);
		}

		public new IBasePropertiesEnumerator GetEnumerator()
		{
			return new Enumerator(this);
		}

		public override object Clone()
		{
			BasePropertiesCollList list = new BasePropertiesCollList(owner, Count);
			list.AddRange(this);
			return list;
		}

		/// <summary>
		/// Each property object of the source copies its values into the one of its type here
		/// (a clone is added where this list has none).
		/// </summary>
		public void CopyValuesFrom(BasePropertiesCollList source)
		{
			if (source == null || source == this) return;
			foreach (BaseProperties props in (ArrayList)source)
			{
				if (props == null) continue;
				BaseProperties own = GetTypedObject(props.GetType());
				if (own != null) own.CopyValuesFrom(props);
				else Add((BaseProperties)props.Clone());
			}
		}

		/// <summary>
		/// A new list holding a clone of each property object (null stays null).
		/// </summary>
		public BasePropertiesCollList Copy()
		{
			BasePropertiesCollList list = new BasePropertiesCollList(owner, Count);
			foreach (BaseProperties props in (ArrayList)this)
				list.Add(props == null ? null : (BaseProperties)props.Clone());
			return list;
		}

		/// <summary>
		/// Shows the property objects in one page dialog (the list dialog, or the tree dialog
		/// where the first one prefers it), as BaseObject.ShowDialog does.
		/// </summary>
		public DialogResult ShowDialog(IWin32Window owner)
		{
			DialogCreateFlags flags = DialogCreateFlags.HelpButton | DialogCreateFlags.Preview3DButton;
			CyPageDialog pageDialog;
			if (Count > 0 && this[0] != null && this[0].PreferedPageDialog == PageDialogType.TreeDialog)
				pageDialog = new CyTreeDialog(flags);
			else
				pageDialog = new CyListDialog(flags);
			return pageDialog.ShowDialog(owner, (IList)this);
		}

		private void SetParent(BaseProperties value)
		{
			if (value != null && owner != null)
				value.Parent = owner;
		}

		private class Enumerator : IBasePropertiesEnumerator
		{
			private readonly IEnumerator inner;
			public Enumerator(ArrayList list) { inner = ((IEnumerable)list).GetEnumerator(); }
			public BaseProperties Current { get { return (BaseProperties)inner.Current; } }
			public bool MoveNext() { return inner.MoveNext(); }
			public void Reset() { inner.Reset(); }
		}
	}
}
