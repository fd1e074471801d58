/*
 * Keeps ToolConstraint references in last-in-first-out order on an array whose used part runs from
 * index 0 (bottom) to Count - 1 (top), growing by doubling when a push finds it full. A private
 * Data object holds that array and count and is shared with enumerators, which walk from the top
 * down and fail if Count has changed since they started. Clone keeps the stored order, while
 * ToArray and CopyTo reverse it so the top comes first.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Brivelin.CyCore.Tools;

namespace Brivelin.CyCore.Collections
{
	[Serializable]
	public sealed class ToolConstraintCollStack : IToolConstraintCollection, ICollection, ICloneable
	{
		[NineRays.Obfuscator.NotObfuscateAttribute]
		private readonly Data _data;

		public ToolConstraintCollStack()
		{
			_data = new Data();
			_data.Items = new ToolConstraint[10];
		}

		public ToolConstraintCollStack(int capacity)
		{
			if (capacity < 0)
			{
				throw new ArgumentOutOfRangeException("capacity", capacity, "index_must_be_positive");
			}
			if (capacity < 10)
			{
				capacity = 10;
			}
			_data = new Data();
			_data.Items = new ToolConstraint[capacity];
		}

		/// <summary>
		/// Each item is pushed as it is enumerated, so the final one becomes the top. The array
		/// starts at exactly collection.Count slots, zero for an empty source, and Push later grows
		/// a zero-length array to 10.
		/// </summary>
		public ToolConstraintCollStack(IToolConstraintCollection collection)
		{
			if (collection == null)
			{
				throw new ArgumentNullException("x");
			}
			_data = new Data();
			_data.Items = new ToolConstraint[collection.Count];
			foreach (ToolConstraint value in collection)
			{
				Push(value);
			}
		}

		public ToolConstraintCollStack(ToolConstraint[] array)
		{
			if (array == null)
			{
				throw new ArgumentNullException("pWpirWWGQ");
			}
			_data = new Data();
			_data.Items = new ToolConstraint[array.Length];
			foreach (var value in array)
			{
				Push(value);
			}
			
		}

		public int Count
		{
			get { return _data.Count; }
		}

		public bool IsSynchronized
		{
			get { return false; }
		}

		public object SyncRoot
		{
			get { return _data; }
		}

		/// <summary>
		/// Only the occupied slots are nulled and the capacity is kept. Returning early on an empty
		/// stack skips a needless Array.Clear.
		/// </summary>
		public void Clear()
		{
			if (_data.Count == 0)
			{
				return;
			}
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		public object Clone()
		{
			// The capacity constructor raises small counts to 10, so a clone of an empty stack
			// still has 10 slots. Array.Copy then places the items in the same order.
			ToolConstraintCollStack clone = new ToolConstraintCollStack(_data.Count);
			Array.Copy(_data.Items, clone._data.Items, _data.Count);
			clone._data.Count = _data.Count;
			return clone;
		}

		public bool Contains(ToolConstraint value)
		{
			int count = _data.Count;
			ToolConstraint[] localItems = _data.Items;
			// A null argument is matched with == against the occupied slots. Any other value is
			// tested with its own Equals, scanning from bottom to top.
			if (value == null)
			{
				for (int i = 0; i < count; i++)
				{
					if (localItems[i] == null)
					{
						return true;
					}
				}
				return false;
			}
			for (int j = 0; j < count; j++)
			{
				if (value.Equals(localItems[j]))
				{
					return true;
				}
			}
			return false;
		}

		public void CopyTo(ToolConstraint[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}

		public void CopyTo(ToolConstraint[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}

		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.ValidateCopyToArguments(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
			Array.Reverse(array, arrayIndex, _data.Count);
		}

		public IToolConstraintEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)GetEnumerator();
		}

		public ToolConstraint Peek()
		{
			if (_data.Count == 0)
			{
				throw new InvalidOperationException("susAsvzp");
			}
			return _data.Items[_data.Count - 1];
		}

		public ToolConstraint Pop()
		{
			if (_data.Count == 0)
			{
				throw new InvalidOperationException("susAsvzp");
			}
			Data data = _data;
			int num = --data.Count;
			int index = num;
			ToolConstraint[] localItems = _data.Items;
			ToolConstraint result = localItems[index];
			localItems[index] = null;
			return result;
		}

		public void Push(ToolConstraint value)
		{
			// The array grows only when Count has reached its length. The store then uses the old
			// Count as the index before incrementing it, so Count always marks the next free slot.
			if (_data.Count == _data.Items.Length)
			{
				_data.EnsureEffectiveCapacity();
			}
			_data.Items[_data.Count++] = value;
		}

		public ToolConstraint[] ToArray()
		{
			ToolConstraint[] result = new ToolConstraint[_data.Count];
			Array.Copy(_data.Items, result, _data.Count);
			Array.Reverse(result);
			return result;
		}

		[Serializable]
		private sealed class Enumerator : IToolConstraintEnumerator, IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator(Data data)
			{
				_data = data;
				_count = _index = data.Count;
			}

			public ToolConstraint Current
			{
				get
				{
					// The cursor is out of range both before the first MoveNext, when it equals
					// Count, and after the last one, when it is -1.
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException("CwOAhcJKpFVvLnQbagsXA");
					}
					return _data.Items[_index];
				}
			}

			object IEnumerator.Current
			{
				get { return Current; }
			}

			public bool MoveNext()
			{
				// The check relies only on Count. A Push or Pop after the enumerator was created
				// or last reset changes it and makes this throw.
				if (_count != _data.Count)
				{
					throw new InvalidOperationException("umIPjewy");
				}
				Enumerator enumerator = this;
				int num = --enumerator._index;
				return num >= 0;
			}

			public void Reset()
			{
				_count = _index = _data.Count;
			}
		}
		[Serializable]
		[NineRays.Obfuscator.NotObfuscateAttribute]
		private sealed class Data
		{
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public const int DefaultCapacity = 10;
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public ToolConstraint[] Items;
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public int Count;

			public void ValidateCopyToArguments(Array array, int arrayIndex)
			{
				if (array == null)
				{
					throw new ArgumentNullException("pWpirWWGQ");
				}
				if (array.Rank > 1)
				{
					throw new ArgumentException("multidim_not_supported", "pWpirWWGQ");
				}
				// An empty copy at index 0 is accepted even into a zero-length array, which the
				// arrayIndex >= array.Length test below would otherwise reject.
				if (arrayIndex == 0 && Count == 0)
				{
					return;
				}
				if (arrayIndex < 0)
				{
					throw new ArgumentOutOfRangeException("DSDEe", arrayIndex, "index_must_be_positive");
				}
				if (arrayIndex >= array.Length)
				{
					throw new ArgumentException("NIYNR", "DSDEe");
				}
				// The space after arrayIndex must hold every item: a length-5 array at index 3 has
				// room for 2, so a Count of 3 throws.
				if (Count > array.Length - arrayIndex)
				{
					throw new ArgumentException(
						"subclass_smaller_than_index", "pWpirWWGQ");
				}
			}

			public void EnsureEffectiveCapacity()
			{
				// A length-0 array grows to 10, and any other length doubles. Only the Count used
				// slots are copied.
				ToolConstraint[] destinationArray = new ToolConstraint[Items.Length == 0 ? DefaultCapacity : 2 * Items.Length];
				Array.Copy(Items, destinationArray, Count);
				Items = destinationArray;
			}
		}
	}
}
