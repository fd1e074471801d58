/*
 * Implements a last-in-first-out stack of Tool references on a growable array: Push writes at
 * index Count, Peek and Pop read index Count - 1, and the array doubles when full. The array and
 * the count live together in a private Data object that the stack and its enumerators share, so an
 * enumerator sees pushes and pops made after it was created. Enumeration, ToArray and CopyTo all
 * yield items from top to bottom.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Brivelin.CyCore.Tools;

namespace Brivelin.CyCore.Collections
{
	[Serializable]
	public class ToolCollStack : IToolCollection, ICollection, ICloneable
	{
		/// <summary>
		/// Readonly, so enumerators and SyncRoot keep pointing at the same object even when growth
		/// replaces Items inside it.
		/// </summary>
		[NineRays.Obfuscator.NotObfuscateAttribute]
		private readonly Data _data;
		
		public ToolCollStack()
		{
			_data = new Data();
			_data.Items = new Tool[10];
		}

		/// <summary>
		/// A negative capacity throws, and anything below 10 is raised to 10, so new
		/// ToolCollStack(3) starts with room for 10 items.
		/// </summary>
		public ToolCollStack(int capacity)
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
			_data.Items = new Tool[capacity];
		}

		/// <summary>
		/// Sizes the array to exactly collection.Count and pushes items in enumeration order, so
		/// the last item enumerated ends up on top. An empty collection gives a zero-length array,
		/// which the first Push grows to 10.
		/// </summary>
		public ToolCollStack(IToolCollection collection)
		{
			if (collection == null)
			{
				throw new ArgumentNullException("x");
			}
			_data = new Data();
			_data.Items = new Tool[collection.Count];
			foreach (Tool value in collection)
			{
				Push(value);
			}
		}

		public ToolCollStack(Tool[] array)
		{
			if (array == null)
			{
				throw new ArgumentNullException("pWpirWWGQ");
			}
			_data = new Data();
			_data.Items = new Tool[array.Length];
			foreach (Tool value in array)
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

		public void Clear()
		{
			if (_data.Count == 0)
			{
				return;
			}
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// Copies the occupied slots in their stored order, so the clone has the same top. The
		/// capacity constructor gives it at least 10 slots, and the Tool references are shared
		/// rather than duplicated.
		/// </summary>
		public object Clone()
		{
			ToolCollStack clone = new ToolCollStack(_data.Count);
			Array.Copy(_data.Items, clone._data.Items, _data.Count);
			clone._data.Count = _data.Count;
			return clone;
		}

		public bool Contains(Tool value)
		{
			int count = _data.Count;
			Tool[] localItems = _data.Items;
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

		public void CopyTo(Tool[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}

		public void CopyTo(Tool[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}

		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.ValidateCopyToArguments(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
			// Items are stored bottom first, so reversing the copied range puts the top at
			// arrayIndex: after pushing A, B, C the target receives C, B, A.
			Array.Reverse(array, arrayIndex, _data.Count);
		}

		public IToolEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)GetEnumerator();
		}

		public Tool Peek()
		{
			if (_data.Count == 0)
			{
				throw new InvalidOperationException("susAsvzp");
			}
			return _data.Items[_data.Count - 1];
		}

		public Tool Pop()
		{
			if (_data.Count == 0)
			{
				throw new InvalidOperationException("susAsvzp");
			}
			Data data = _data;
			int num = --data.Count;
			int index = num;
			Tool[] localItems = _data.Items;
			Tool result = localItems[index];
			// Clearing the vacated slot stops the array from keeping a reference to the popped
			// item.
			localItems[index] = null;
			return result;
		}

		public void Push(Tool value)
		{
			if (_data.Count == _data.Items.Length)
			{
				_data.EnsureEffectiveCapacity();
			}
			_data.Items[_data.Count++] = value;
		}

		public Tool[] ToArray()
		{
			Tool[] result = new Tool[_data.Count];
			Array.Copy(_data.Items, result, _data.Count);
			Array.Reverse(result);
			return result;
		}

		[Serializable]
		private sealed class Enumerator : IToolEnumerator, IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator(Data data)
			{
				_data = data;
				// The count snapshot and the cursor both start at Count, one past the top, so
				// Current throws until the first MoveNext.
				_count = _index = data.Count;
			}

			public Tool Current
			{
				get
				{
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

			/// <summary>
			/// Throws if the stack's Count differs from the snapshot, otherwise steps the cursor
			/// down. With Count 3 the cursor goes to 2, 1 and 0, returning true each time, then to
			/// -1, returning false.
			/// </summary>
			public bool MoveNext()
			{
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
			public Tool[] Items;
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
				if (Count > array.Length - arrayIndex)
				{
					throw new ArgumentException(
						"subclass_smaller_than_index", "pWpirWWGQ");
				}
			}

			public void EnsureEffectiveCapacity()
			{
				// Doubles the capacity, or uses 10 when the array has length 0, then copies the
				// Count occupied slots across: 10 slots become 20.
				Tool[] destinationArray = new Tool[Items.Length == 0 ? DefaultCapacity : 2 * Items.Length];
				Array.Copy(Items, destinationArray, Count);
				Items = destinationArray;
			}
		}
	}
}
