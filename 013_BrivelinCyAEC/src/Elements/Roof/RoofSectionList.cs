/*
 * Keeps roof sections in an untyped ArrayList and casts each one back to RoofSection when it is
 * read. Most members hand straight on to that inner list, and the nested enumerator steps through
 * it by index using the list's indexer and Count.
 */
using System;
using System.Collections;

namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Typed list of <see cref="RoofSection"/> objects, the sections of a roof style.
	/// </summary>
	[Serializable]
	public class RoofSectionList : IRoofSectionList
	{
		private readonly ArrayList _items;

		public RoofSectionList()
		{
			_items = new ArrayList();
		}

		public RoofSectionList(int capacity)
		{
			_items = new ArrayList(capacity);
		}

		#region IRoofSectionCollection Members

		public bool IsSynchronized
		{
			get { return false; }
		}

		public int Count
		{
			get { return _items.Count; }
		}

		public object SyncRoot
		{
			get { return _items.SyncRoot; }
		}

		public void CopyTo(RoofSection[] array, int arrayIndex)
		{
			_items.CopyTo(array, arrayIndex);
		}

		public IRoofSectionEnumerator GetEnumerator()
		{
			return new Enumerator(this);
		}

		#endregion

		#region IRoofSectionList Members

		public bool IsFixedSize
		{
			get { return false; }
		}

		public bool IsReadOnly
		{
			get { return false; }
		}

		public RoofSection this[int index]
		{
			// Only typed members add items, so the cast meets a RoofSection or null.
			get { return (RoofSection)_items[index]; }
			set { _items[index] = value; }
		}

		public int Add(RoofSection value)
		{
			return _items.Add(value);
		}

		public void Clear()
		{
			_items.Clear();
		}

		public bool Contains(RoofSection value)
		{
			return _items.Contains(value);
		}

		public int IndexOf(RoofSection value)
		{
			return _items.IndexOf(value);
		}

		public void Insert(int index, RoofSection value)
		{
			_items.Insert(index, value);
		}

		public void Remove(RoofSection value)
		{
			_items.Remove(value);
		}

		public void RemoveAt(int index)
		{
			_items.RemoveAt(index);
		}

		#endregion

		/// <summary>
		/// Appends the sections of another list (the same objects, not copies).
		/// </summary>
		public void AddRange(RoofSectionList collection)
		{
			// Reads the other list's private store directly, so a null argument throws
			// NullReferenceException here.
			_items.AddRange(collection._items);
		}

		private sealed class Enumerator : IRoofSectionEnumerator
		{
			private readonly RoofSectionList _list;
			/// <summary>
			/// Begins at -1 so the first MoveNext reaches index 0.
			/// </summary>
			private int _index = -1;

			public Enumerator(RoofSectionList list)
			{
				_list = list;
			}

			public RoofSection Current
			{
				get { return _list[_index]; }
			}

			public bool MoveNext()
			{
				// Count is read anew on each call, e.g. with one section MoveNext gives true, then
				// false.
				return ++_index < _list.Count;
			}

			public void Reset()
			{
				_index = -1;
			}
		}
	}
}
