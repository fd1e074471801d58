/*
 * Keeps roof creases in an untyped ArrayList and gives typed access to them by casting each item
 * on the way out. Most members hand straight on to that one inner list. The nested enumerator
 * walks by index through the list's own indexer and Count, so it sees changes made during a walk.
 * Copy builds a new list of equal size with each crease cloned.
 */
using System;
using System.Collections;

namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Typed list of <see cref="RoofCrease"/> objects, the creases of a roof section from bottom to top.
	/// </summary>
	[Serializable]
	public class RoofCreaseList : IRoofCreaseList
	{
		private readonly ArrayList _items;

		public RoofCreaseList()
		{
			_items = new ArrayList();
		}

		public RoofCreaseList(int capacity)
		{
			_items = new ArrayList(capacity);
		}

		#region IRoofCreaseCollection Members

		public bool IsSynchronized
		{
			// Reports false although SyncRoot hands out the inner list's root, so callers that
			// share the list lock SyncRoot themselves.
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

		public void CopyTo(RoofCrease[] array, int arrayIndex)
		{
			_items.CopyTo(array, arrayIndex);
		}

		public IRoofCreaseEnumerator GetEnumerator()
		{
			return new Enumerator(this);
		}

		#endregion

		#region IRoofCreaseList Members

		public bool IsFixedSize
		{
			get { return false; }
		}

		public bool IsReadOnly
		{
			get { return false; }
		}

		public RoofCrease this[int index]
		{
			// Only the typed members store items, so the cast meets either a RoofCrease or null;
			// null may be added and is read back as null.
			get { return (RoofCrease)_items[index]; }
			set { _items[index] = value; }
		}

		public int Add(RoofCrease value)
		{
			// Returns the index of the new crease, which is the Count before the add, e.g. 3 for a
			// list of three.
			return _items.Add(value);
		}

		public void Clear()
		{
			_items.Clear();
		}

		public bool Contains(RoofCrease value)
		{
			return _items.Contains(value);
		}

		public int IndexOf(RoofCrease value)
		{
			return _items.IndexOf(value);
		}

		public void Insert(int index, RoofCrease value)
		{
			_items.Insert(index, value);
		}

		public void Remove(RoofCrease value)
		{
			_items.Remove(value);
		}

		public void RemoveAt(int index)
		{
			_items.RemoveAt(index);
		}

		#endregion

		/// <summary>
		/// Removes count creases starting at index.
		/// </summary>
		public void RemoveRange(int index, int count)
		{
			_items.RemoveRange(index, count);
		}

		/// <summary>
		/// A deep copy: each crease is cloned, so changes to the copy leave this list's creases
		/// as they are.
		/// </summary>
		public RoofCreaseList Copy()
		{
			RoofCreaseList list = new RoofCreaseList(Count);
			foreach (RoofCrease crease in _items)
			{
				// Null entries stay null in the copy instead of being cloned.
				list.Add(crease == null ? null : (RoofCrease)crease.Clone());
			}
			return list;
		}

		private sealed class Enumerator : IRoofCreaseEnumerator
		{
			private readonly RoofCreaseList _list;
			/// <summary>
			/// Starts before the first item, so the first MoveNext lands on 0; reading Current
			/// before that asks the indexer for -1 and throws.
			/// </summary>
			private int _index = -1;

			public Enumerator(RoofCreaseList list)
			{
				_list = list;
			}

			public RoofCrease Current
			{
				get { return _list[_index]; }
			}

			public bool MoveNext()
			{
				// Count is read on each call, e.g. with two creases MoveNext gives true, true,
				// then false.
				return ++_index < _list.Count;
			}

			public void Reset()
			{
				_index = -1;
			}
		}
	}
}
