/*
 * Keeps BaseObject keys paired with V2DObjectList values in two parallel arrays in sorted key
 * order, so lookups are binary searches and inserts and removals shift the array tails. All state
 * lives in one Data object. The dictionary, its lazily created key and value views, its
 * enumerators and any read-only wrapper hold that same instance, so a change made through the
 * dictionary shows in each of them. Writes find their slot with Data.IndexOfKey, then go through
 * Data.InsertAt, which doubles the arrays when they are full. Enumerators throw once Count differs
 * from what they recorded.
 */
using System;
using System.Collections;
using Brivelin.CyCore.V2D;
using NineRays.Obfuscator;

namespace Brivelin.CyCore.Collections
{
	[Serializable]
	public partial class BaseObjectV2DObjectListDictionary : IBaseObjectV2DObjectListDictionary, IBaseObjectV2DObjectListCollection, IDictionary, ICollection, IEnumerable, ICloneable
	{
		/// <summary>
		/// Holds every piece of state. It is passed by reference to views, enumerators and
		/// ReadOnlyWrapper, so they all see this dictionary's live contents.
		/// </summary>
		[NotObfuscate]
		private readonly Data _data;

		/// <summary>
		/// Adopts an existing Data without copying it. ReadOnlyWrapper uses this to share storage
		/// with the dictionary it wraps.
		/// </summary>
		private BaseObjectV2DObjectListDictionary(Data data)
		{
			_data = data;
		}

		/// <summary>
		/// Starts with 16 empty slots and Comparer.Default. That comparer is the one
		/// Data.IndexOfKey recognises for its direct CompareTo path.
		/// </summary>
		public BaseObjectV2DObjectListDictionary()
		{
			_data = new Data();
			_data.Keys = new BaseObject[16];
			_data.Values = new V2DObjectList[16];
			_data.Comparer = Comparer.Default;
		}

		/// <summary>
		/// A null comparer keeps the Comparer.Default set by the parameterless constructor.
		/// </summary>
		public BaseObjectV2DObjectListDictionary(IComparer comparer)
			: this()
		{
			if (comparer != null)
			{
				_data.Comparer = comparer;
			}
		}

		public BaseObjectV2DObjectListDictionary(IDictionary dictionary)
			: this(dictionary, null)
		{
		}

		/// <summary>
		/// Takes the entries of dictionary, sorted by comparer (Comparer.Default when null).
		/// </summary>
		public BaseObjectV2DObjectListDictionary(IDictionary dictionary, IComparer comparer): this(comparer, (dictionary == null ? 0 : dictionary.Count))
		{
			if (dictionary == null)
				throw new ArgumentNullException("dictionary");
			// Both CopyTo calls fill the arrays from index 0, so keys[i] and values[i] pair up
			// only if the source enumerates Keys and Values in the same order. The sort that
			// follows then moves each value together with its key.
			dictionary.Keys.CopyTo(_data.Keys, 0);
			dictionary.Values.CopyTo(_data.Values, 0);
			Array.Sort(_data.Keys, _data.Values, _data.Comparer);
			// Count is set last, after the arrays hold the sorted entries.
			_data.Count = dictionary.Count;
		}

		/// <summary>
		/// A capacity of 0 gives zero-length arrays here. The first InsertAt then grows them to 16
		/// through EnsureCapacity.
		/// </summary>
		public BaseObjectV2DObjectListDictionary(int capacity)
		{
			if (capacity < 0)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(41131), capacity, A.UA.L(40641));
			}
			_data = new Data();
			_data.Keys = new BaseObject[capacity];
			_data.Values = new V2DObjectList[capacity];
			_data.Comparer = Comparer.Default;
		}

		public BaseObjectV2DObjectListDictionary(IComparer comparer, int capacity)
			: this(capacity)
		{
			if (comparer != null)
			{
				_data.Comparer = comparer;
			}
		}

		/// <summary>
		/// Capacity is the length of the key array. The value array is always resized alongside it.
		/// </summary>
		public virtual int Capacity
		{
			get
			{
				return _data.Keys.Length;
			}
			set
			{
				// Shrinking below Count would drop entries, so it is rejected. A value equal to
				// Count trims the spare slots.
				if (value < _data.Count)
				{
					throw new ArgumentOutOfRangeException(A.UA.L(40559), value, A.UA.L(40576));
				}
				_data.SetCapacity(value);
			}
		}

		public int Count
		{
			get
			{
				return _data.Count;
			}
		}

		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}

		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// The getter returns null for a missing key, so a missing key and a stored null value look
		/// alike. The setter overwrites an existing key's value, or inserts at the position
		/// IndexOfKey encodes as a complement.
		/// </summary>
		public virtual V2DObjectList this[BaseObject key]
		{
			get
			{
				if (key == null)
				{
					throw new ArgumentNullException(A.UA.L(122514));
				}
				int num = _data.IndexOfKey(key);
				if (num >= 0)
				{
					return _data.Values[num];
				}
				return null;
			}
			set
			{
				if (key == null)
				{
					throw new ArgumentNullException(A.UA.L(122514));
				}
				int num = _data.IndexOfKey(key);
				if (num >= 0)
				{
					_data.Values[num] = value;
				}
				else
				{
					// ~num recovers the insertion point. For keys ordered A, C, E, looking up D
					// returns ~2 (-3), and ~(-3) puts D at index 2, keeping the order.
					_data.InsertAt(~num, key, value);
				}
			}
		}

		/// <summary>
		/// Non-generic access casts both key and value, so an argument of another type throws
		/// InvalidCastException before any lookup.
		/// </summary>
		object IDictionary.this[object key]
		{
			get
			{
				return this[(BaseObject)key];
			}
			set
			{
				this[(BaseObject)key] = (V2DObjectList)value;
			}
		}

		/// <summary>
		/// Keys and Values return the cached live views, not copies.
		/// </summary>
		public IBaseObjectCollection Keys
		{
			get
			{
				return GetKeyList();
			}
		}

		ICollection IDictionary.Keys
		{
			get
			{
				return (ICollection)Keys;
			}
		}

		/// <summary>
		/// Returns the shared Data, so the dictionary, its views and any wrapper over it lock on
		/// the same object.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return _data;
			}
		}

		public IV2DObjectListCollection Values
		{
			get
			{
				return GetValueList();
			}
		}

		ICollection IDictionary.Values
		{
			get
			{
				return (ICollection)Values;
			}
		}

		/// <summary>
		/// Unlike the indexer setter, Add refuses an existing key instead of overwriting it.
		/// </summary>
		public virtual void Add(BaseObject key, V2DObjectList value)
		{
			if (key == null)
			{
				throw new ArgumentNullException(A.UA.L(122514));
			}
			int num = _data.IndexOfKey(key);
			if (num >= 0)
			{
				throw new ArgumentException(A.UA.L(122521), A.UA.L(122514));
			}
			_data.InsertAt(~num, key, value);
		}

		void IDictionary.Add(object key, object value)
		{
			Add((BaseObject)key, (V2DObjectList)value);
		}

		/// <summary>
		/// Searches only the first Count keys with the comparer passed in, which may differ from
		/// the one the keys are sorted by. A miss returns the complement of the insertion point, as
		/// Array.BinarySearch does, not -1.
		/// </summary>
		public int BinarySearch(BaseObject value, IComparer comparer)
		{
			return Array.BinarySearch(_data.Keys, 0, _data.Count, value, comparer);
		}

		public int BinarySearch(int index, int count, BaseObject value, IComparer comparer)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (count < 0)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
			}
			// The range index..index+count must lie within the used part of the arrays. For
			// example, with Count 5, index 3 and count 3 is rejected.
			if (index + count > _data.Count)
			{
				throw new ArgumentException(A.UA.L(40846));
			}
			return Array.BinarySearch(_data.Keys, index, count, value, comparer);
		}

		public virtual void Clear()
		{
			// Only the used slots are cleared, which drops the references they held. Capacity
			// stays as it was.
			if (_data.Count != 0)
			{
				Array.Clear(_data.Keys, 0, _data.Count);
				Array.Clear(_data.Values, 0, _data.Count);
				_data.Count = 0;
			}
		}

		/// <summary>
		/// Makes a new dictionary with its own arrays, sized exactly to Count. Keys and values are
		/// the same objects as in the source, and the comparer is shared.
		/// </summary>
		public virtual object Clone()
		{
			BaseObjectV2DObjectListDictionary baseObjectV2DObjectListDictionary = new BaseObjectV2DObjectListDictionary(_data.Count);
			Array.Copy(_data.Keys, baseObjectV2DObjectListDictionary._data.Keys, _data.Count);
			Array.Copy(_data.Values, baseObjectV2DObjectListDictionary._data.Values, _data.Count);
			baseObjectV2DObjectListDictionary._data.Count = _data.Count;
			baseObjectV2DObjectListDictionary._data.Comparer = _data.Comparer;
			return baseObjectV2DObjectListDictionary;
		}

		/// <summary>
		/// Contains and ContainsKey both go through the public IndexOfKey, so a null key throws
		/// instead of returning false.
		/// </summary>
		public bool Contains(BaseObject key)
		{
			return IndexOfKey(key) >= 0;
		}

		bool IDictionary.Contains(object key)
		{
			return IndexOfKey((BaseObject)key) >= 0;
		}

		public bool ContainsKey(BaseObject key)
		{
			return IndexOfKey(key) >= 0;
		}

		/// <summary>
		/// Compares values one by one; see Data.IndexOfValue.
		/// </summary>
		public bool ContainsValue(V2DObjectList value)
		{
			return IndexOfValue(value) >= 0;
		}

		public void CopyTo(BaseObjectV2DObjectListPair[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo((Array)array, arrayIndex);
		}

		/// <summary>
		/// Writes one BaseObjectV2DObjectListPair per entry through SetValue, so the target array's
		/// element type must accept that pair type.
		/// </summary>
		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.CheckTargetArray(array, arrayIndex);
			int num = _data.Count;
			BaseObject[] keys = _data.Keys;
			V2DObjectList[] values = _data.Values;
			for (int i = 0; i < num; i++)
			{
				array.SetValue(new BaseObjectV2DObjectListPair(keys[i], values[i]), arrayIndex + i);
			}
		}

		/// <summary>
		/// Position-based access reads the sorted arrays directly. Index i is the i-th key in
		/// comparer order.
		/// </summary>
		public V2DObjectList GetByIndex(int index)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (index >= _data.Count)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
			}
			return _data.Values[index];
		}

		/// <summary>
		/// The enumerator walks the shared arrays in place and throws if Count changes during
		/// enumeration.
		/// </summary>
		public IBaseObjectV2DObjectListEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}

		IDictionaryEnumerator IDictionary.GetEnumerator()
		{
			return (IDictionaryEnumerator)GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)GetEnumerator();
		}

		public BaseObject GetKey(int index)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (index >= _data.Count)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
			}
			return _data.Keys[index];
		}

		/// <summary>
		/// Each view is made on first request and cached in Data. The cache field is not
		/// serialized, so after deserialization the view is rebuilt here.
		/// </summary>
		public IBaseObjectCollList GetKeyList()
		{
			if (_data.KeyListView == null)
			{
				_data.KeyListView = new KeyList(_data);
			}
			return _data.KeyListView;
		}

		public IV2DObjectListList GetValueList()
		{
			if (_data.ValueListView == null)
			{
				_data.ValueListView = new ValueList(_data);
			}
			return _data.ValueListView;
		}

		/// <summary>
		/// Collapses every negative insertion-point result to -1, so callers learn only whether the
		/// key is present.
		/// </summary>
		public int IndexOfKey(BaseObject key)
		{
			if (key == null)
			{
				throw new ArgumentNullException(A.UA.L(122514));
			}
			int num = _data.IndexOfKey(key);
			if (num < 0)
			{
				return -1;
			}
			return num;
		}

		public int IndexOfValue(V2DObjectList value)
		{
			return _data.IndexOfValue(value);
		}

		/// <summary>
		/// The caller chooses the position. Only the 0..Count range and a duplicate key are checked
		/// before the entry is placed at that index.
		/// </summary>
		public virtual void Insert(int index, BaseObject key, V2DObjectList value)
		{
			int count = _data.Count;
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (index > count)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40776));
			}
			if (_data.IndexOfKey(key) >= 0)
			{
				throw new ArgumentException(A.UA.L(122521), A.UA.L(122514));
			}
			if (count == _data.Keys.Length)
			{
				_data.EnsureCapacity(count + 1);
			}
			_data.InsertAt(index, key, value);
		}

		/// <summary>
		/// The wrapper shares the source's Data, so later changes to the source are visible through
		/// the read-only view.
		/// </summary>
		public static BaseObjectV2DObjectListDictionary ReadOnly(BaseObjectV2DObjectListDictionary dictionary)
		{
			if (dictionary == null)
			{
				throw new ArgumentNullException(A.UA.L(122598));
			}
			return new ReadOnlyWrapper(dictionary._data);
		}

		/// <summary>
		/// A missing key is ignored. Removal goes through the virtual RemoveAt, which
		/// ReadOnlyWrapper overrides to throw.
		/// </summary>
		public void Remove(BaseObject key)
		{
			if (key == null)
			{
				throw new ArgumentNullException(A.UA.L(122514));
			}
			int index = _data.IndexOfKey(key);
			if (index >= 0)
			{
				RemoveAt(index);
			}
		}

		void IDictionary.Remove(object key)
		{
			Remove((BaseObject)key);
		}

		public virtual void RemoveAt(int index)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (index >= _data.Count)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
			}
			Data data = _data;
			int num;
			BaseObject[] keys;
			V2DObjectList[] values;
			// Count is decremented first, and the new Count is the index of the last used slot.
			// For example, with Count 4 and index 1, num is 3, so keys[2..3] move to [1..2] and
			// slot 3 is cleared.
			int count = data.Count - 1;
			data.Count = count;
			num = count;
			keys = _data.Keys;
			values = _data.Values;
			if (index < num)
			{
				Array.Copy(keys, index + 1, keys, index, num - index);
				Array.Copy(values, index + 1, values, index, num - index);
			}
			// Nulling the vacated slot keeps the array from holding a reference to an entry that
			// was removed.
			keys[num] = null;
			values[num] = null;
		}

		/// <summary>
		/// Replaces only the value. The key and the sort order are untouched.
		/// </summary>
		public virtual void SetByIndex(int index, V2DObjectList value)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (index >= _data.Count)
			{
				throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
			}
			_data.Values[index] = value;
		}

		/// <summary>
		/// On an empty dictionary this gives 16 slots, not 0, because SetCapacity treats 0
		/// specially.
		/// </summary>
		public virtual void TrimToSize()
		{
			_data.SetCapacity(_data.Count);
		}

		/// <summary>
		/// Shared storage: parallel Keys and Values arrays whose first Count slots are used and
		/// kept sorted by Comparer. It also holds the cached views.
		/// </summary>
		[Serializable]
		[NotObfuscate]
		private sealed class Data
		{
			[NotObfuscate]
			public const int DefaultCapacity = 16;

			[NotObfuscate]
			public BaseObject[] Keys;

			[NotObfuscate]
			public V2DObjectList[] Values;

			[NotObfuscate]
			public IComparer Comparer;

			[NotObfuscate]
			public int Count;

			[NonSerialized]
			public KeyList KeyListView;

			[NonSerialized]
			public ValueList ValueListView;

			/// <summary>
			/// Binary search over Keys[0..Count-1]. It returns the index of a match, or the
			/// complement of the insertion point on a miss. The empty case returns -1, which is ~0,
			/// meaning insert at 0.
			/// </summary>
			public int IndexOfKey(BaseObject key)
			{
				if (Count == 0)
				{
					return -1;
				}
				int num = 0;
				int num2 = Count - 1;
				int num3;
				// A reference check. When the comparer is the default instance, the key's own
				// CompareTo is called directly instead of going through the comparer.
				if (Comparer == System.Collections.Comparer.Default)
				{
					do
					{
						num3 = (num + num2) / 2;
						int num4 = key.CompareTo(Keys[num3]);
						if (num4 == 0)
						{
							return num3;
						}
						if (num4 < 0)
						{
							num2 = num3 - 1;
						}
						else
						{
							num = num3 + 1;
						}
					}
					while (num <= num2);
				}
				else
				{
					do
					{
						num3 = (num + num2) / 2;
						int num4 = Comparer.Compare(key, Keys[num3]);
						if (num4 == 0)
						{
							return num3;
						}
						if (num4 < 0)
						{
							num2 = num3 - 1;
						}
						else
						{
							num = num3 + 1;
						}
					}
					while (num <= num2);
				}
				// After a miss, num (the low bound) is the first index whose key compares greater
				// than the searched key. Complementing it makes the result negative, even when
				// that index is 0.
				return ~num;
			}

			/// <summary>
			/// Shared argument checks for every CopyTo that targets a one-dimensional array.
			/// </summary>
			public void CheckTargetArray(Array array, int arrayIndex)
			{
				if (array == null)
				{
					throw new ArgumentNullException(A.UA.L(40765));
				}
				if (array.Rank > 1)
				{
					throw new ArgumentException(A.UA.L(127872), A.UA.L(40765));
				}
				// An empty dictionary copied to index 0 is accepted before the length checks, so a
				// zero-length array works.
				if (arrayIndex == 0 && Count == 0)
				{
					return;
				}
				if (arrayIndex < 0)
				{
					throw new ArgumentOutOfRangeException(A.UA.L(127945), arrayIndex, A.UA.L(40641));
				}
				if (arrayIndex >= array.Length)
				{
					throw new ArgumentException(A.UA.L(127966), A.UA.L(127945));
				}
				// The entries must fit from arrayIndex to the end. For example, with Count 3,
				// array length 5 and arrayIndex 3, only 2 slots remain, so it throws.
				if (Count > array.Length - arrayIndex)
				{
					throw new ArgumentException(A.UA.L(128047), A.UA.L(40765));
				}
			}

			public void EnsureCapacity(int minimum)
			{
				// Growth doubles the current length, or starts at 16 from zero. For example, a
				// full array of 16 asked for 17 becomes 32. The requested minimum wins only if it
				// is larger.
				int num = ((Keys.Length == 0) ? 16 : (Keys.Length * 2));
				if (num < minimum)
				{
					num = minimum;
				}
				SetCapacity(num);
			}

			/// <summary>
			/// A null value is matched by reference. Any other value is matched with its own
			/// Equals, scanning from index 0, so the first equal entry wins.
			/// </summary>
			public int IndexOfValue(V2DObjectList value)
			{
				if (value == null)
				{
					for (int i = 0; i < Count; i++)
					{
						if (Values[i] == null)
						{
							return i;
						}
					}
					return -1;
				}
				for (int j = 0; j < Count; j++)
				{
					if (value.Equals(Values[j]))
					{
						return j;
					}
				}
				return -1;
			}

			/// <summary>
			/// The caller must pass an index within 0..Count that keeps the keys sorted. This
			/// method grows the arrays if needed and shifts the tail right by one. For example,
			/// with Count 3 and index 1, two entries move from 1 to 2.
			/// </summary>
			public void InsertAt(int index, BaseObject key, V2DObjectList value)
			{
				if (Count == Keys.Length)
				{
					EnsureCapacity(Count + 1);
				}
				if (index < Count)
				{
					int num = Count - index;
					Array.Copy(Keys, index, Keys, index + 1, num);
					Array.Copy(Values, index, Values, index + 1, num);
				}
				Keys[index] = key;
				Values[index] = value;
				Count++;
			}

			/// <summary>
			/// Reallocates both arrays and copies only the first Count entries. A request of 0
			/// gives fresh 16-slot arrays instead of empty ones.
			/// </summary>
			public void SetCapacity(int capacity)
			{
				if (capacity == Keys.Length)
				{
					return;
				}
				if (capacity == 0)
				{
					Keys = new BaseObject[16];
					Values = new V2DObjectList[16];
					return;
				}
				BaseObject[] array = new BaseObject[capacity];
				V2DObjectList[] array2 = new V2DObjectList[capacity];
				Array.Copy(Keys, array, Count);
				Keys = array;
				Array.Copy(Values, array2, Count);
				Values = array2;
			}
		}

		/// <summary>
		/// Yields pairs from the shared arrays. _count is recorded at creation or Reset, and _index
		/// starts at -1, before the first entry.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IBaseObjectV2DObjectListEnumerator, IEnumerator, IDictionaryEnumerator
		{
			private readonly Data _data;

			private int _count;

			private int _index;

			public BaseObjectV2DObjectListPair Current
			{
				get
				{
					return Entry;
				}
			}

			object IEnumerator.Current
			{
				get
				{
					// The non-generic Current boxes a DictionaryEntry converted from the pair, as
					// IDictionaryEnumerator callers expect.
					return (DictionaryEntry)Entry;
				}
			}

			public BaseObjectV2DObjectListPair Entry
			{
				get
				{
					// Reading before the first MoveNext, or after MoveNext has returned false,
					// throws.
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException(A.UA.L(128154));
					}
					return new BaseObjectV2DObjectListPair(_data.Keys[_index], _data.Values[_index]);
				}
			}

			DictionaryEntry IDictionaryEnumerator.Entry
			{
				get
				{
					return (DictionaryEntry)Entry;
				}
			}

			public BaseObject Key
			{
				get
				{
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException(A.UA.L(128154));
					}
					return _data.Keys[_index];
				}
			}

			object IDictionaryEnumerator.Key
			{
				get
				{
					return Key;
				}
			}

			public V2DObjectList Value
			{
				get
				{
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException(A.UA.L(128154));
					}
					return _data.Values[_index];
				}
			}

			object IDictionaryEnumerator.Value
			{
				get
				{
					return Value;
				}
			}

			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public bool MoveNext()
			{
				// The check compares Count only, against the value recorded at creation or Reset.
				if (_count != _data.Count)
				{
					throw new InvalidOperationException(A.UA.L(128239));
				}
				Enumerator enumerator = this;
				int index = _index + 1;
				enumerator._index = index;
				return index < _count;
			}

			/// <summary>
			/// Takes a fresh Count, so enumeration can restart after the dictionary has changed.
			/// </summary>
			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// Subclass over a shared Data that throws NotSupportedException on every overridden
		/// mutator. Remove is also blocked, because it calls the overridden RemoveAt.
		/// </summary>
		[Serializable]
		private sealed class ReadOnlyWrapper : BaseObjectV2DObjectListDictionary
		{
			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
					throw new NotSupportedException(A.UA.L(128346));
				}
			}

			public override bool IsFixedSize
			{
				get
				{
					return true;
				}
			}

			public override bool IsReadOnly
			{
				get
				{
					return true;
				}
			}

			public override V2DObjectList this[BaseObject key]
			{
				get
				{
					return base[key];
				}
				set
				{
					throw new NotSupportedException(A.UA.L(128346));
				}
			}

			internal ReadOnlyWrapper(Data data)
				: base(data)
			{
			}

			public override void Add(BaseObject key, V2DObjectList value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public override void Clear()
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			/// <summary>
			/// Clones the shared data into independent arrays, then wraps them. The result is a
			/// read-only snapshot that no longer follows the source.
			/// </summary>
			public override object Clone()
			{
				return new ReadOnlyWrapper(((BaseObjectV2DObjectListDictionary)base.Clone())._data);
			}

			public override void Insert(int index, BaseObject key, V2DObjectList value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public override void RemoveAt(int index)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public override void SetByIndex(int index, V2DObjectList value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public override void TrimToSize()
			{
				throw new NotSupportedException(A.UA.L(128346));
			}
		}

		/// <summary>
		/// Read-only IList view of the keys in sorted order. Every mutating member throws, and
		/// reads go to the live shared arrays.
		/// </summary>
		[Serializable]
		private sealed class KeyList : IBaseObjectCollList, IBaseObjectCollection, IList, ICollection, IEnumerable
		{
			private readonly Data _data;

			public int Count
			{
				get
				{
					return _data.Count;
				}
			}

			public bool IsReadOnly
			{
				get
				{
					return true;
				}
			}

			public bool IsFixedSize
			{
				get
				{
					return true;
				}
			}

			public bool IsSynchronized
			{
				get
				{
					return false;
				}
			}

			public BaseObject this[int index]
			{
				get
				{
					if (index < 0)
					{
						throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
					}
					if (index >= _data.Count)
					{
						throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
					}
					return _data.Keys[index];
				}
				set
				{
					throw new NotSupportedException(A.UA.L(128346));
				}
			}

			object IList.this[int index]
			{
				get
				{
					return this[index];
				}
				set
				{
					throw new NotSupportedException(A.UA.L(128346));
				}
			}

			public object SyncRoot
			{
				get
				{
					return _data;
				}
			}

			internal KeyList(Data data)
			{
				_data = data;
			}

			public int Add(BaseObject key)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			int IList.Add(object value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public void Clear()
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public bool Contains(BaseObject key)
			{
				return IndexOf(key) >= 0;
			}

			bool IList.Contains(object value)
			{
				return Contains((BaseObject)value);
			}

			public void CopyTo(BaseObject[] array, int arrayIndex)
			{
				((ICollection)this).CopyTo((Array)array, arrayIndex);
			}

			void ICollection.CopyTo(Array array, int arrayIndex)
			{
				_data.CheckTargetArray(array, arrayIndex);
				// Keys are already in order, so one Array.Copy of the used slots does the copy.
				Array.Copy(_data.Keys, 0, array, arrayIndex, _data.Count);
			}

			public IBaseObjectEnumerator GetEnumerator()
			{
				return new KeyEnumerator(_data);
			}

			IEnumerator IEnumerable.GetEnumerator()
			{
				return (IEnumerator)GetEnumerator();
			}

			public int IndexOf(BaseObject key)
			{
				// A null key is not checked here before Data.IndexOfKey. Any miss is reduced to
				// -1, as IList requires.
				int num = _data.IndexOfKey(key);
				if (num < 0)
				{
					return -1;
				}
				return num;
			}

			int IList.IndexOf(object value)
			{
				return IndexOf((BaseObject)value);
			}

			public void Insert(int index, BaseObject key)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			void IList.Insert(int index, object value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public void Remove(BaseObject key)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			void IList.Remove(object value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public void RemoveAt(int index)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}
		}

		/// <summary>
		/// Same snapshot-Count rule as Enumerator, yielding keys only.
		/// </summary>
		[Serializable]
		private sealed class KeyEnumerator : IBaseObjectEnumerator, IEnumerator
		{
			private readonly Data _data;

			private int _count;

			private int _index;

			public BaseObject Current
			{
				get
				{
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException(A.UA.L(128154));
					}
					return _data.Keys[_index];
				}
			}

			object IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}

			internal KeyEnumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public bool MoveNext()
			{
				if (_count != _data.Count)
				{
					throw new InvalidOperationException(A.UA.L(128239));
				}
				KeyEnumerator keyEnumerator = this;
				int index = _index + 1;
				keyEnumerator._index = index;
				return index < _count;
			}

			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// Read-only IList view of the values in key order. Value lookups are linear scans through
		/// Data.IndexOfValue.
		/// </summary>
		[Serializable]
		private sealed class ValueList : IV2DObjectListList, IV2DObjectListCollection, IList, ICollection, IEnumerable
		{
			private readonly Data _data;

			public int Count
			{
				get
				{
					return _data.Count;
				}
			}

			public bool IsReadOnly
			{
				get
				{
					return true;
				}
			}

			public bool IsFixedSize
			{
				get
				{
					return true;
				}
			}

			public bool IsSynchronized
			{
				get
				{
					return false;
				}
			}

			public V2DObjectList this[int index]
			{
				get
				{
					if (index < 0)
					{
						throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
					}
					if (index >= _data.Count)
					{
						throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
					}
					return _data.Values[index];
				}
				set
				{
					throw new NotSupportedException(A.UA.L(128346));
				}
			}

			object IList.this[int index]
			{
				get
				{
					return this[index];
				}
				set
				{
					throw new NotSupportedException(A.UA.L(128346));
				}
			}

			public object SyncRoot
			{
				get
				{
					return _data;
				}
			}

			internal ValueList(Data data)
			{
				_data = data;
			}

			public int Add(V2DObjectList value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			int IList.Add(object value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public void Clear()
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public bool Contains(V2DObjectList value)
			{
				return IndexOf(value) >= 0;
			}

			bool IList.Contains(object value)
			{
				return Contains((V2DObjectList)value);
			}

			public void CopyTo(V2DObjectList[] array, int arrayIndex)
			{
				((ICollection)this).CopyTo((Array)array, arrayIndex);
			}

			void ICollection.CopyTo(Array array, int arrayIndex)
			{
				_data.CheckTargetArray(array, arrayIndex);
				// Copies the used value slots in key order, after the same argument checks as the
				// other CopyTo methods.
				Array.Copy(_data.Values, 0, array, arrayIndex, _data.Count);
			}

			public IV2DObjectListEnumerator GetEnumerator()
			{
				return new ValueEnumerator(_data);
			}

			IEnumerator IEnumerable.GetEnumerator()
			{
				return (IEnumerator)GetEnumerator();
			}

			public int IndexOf(V2DObjectList value)
			{
				return _data.IndexOfValue(value);
			}

			int IList.IndexOf(object value)
			{
				return IndexOf((V2DObjectList)value);
			}

			public void Insert(int index, V2DObjectList value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			void IList.Insert(int index, object value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public void Remove(V2DObjectList value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			void IList.Remove(object value)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}

			public void RemoveAt(int index)
			{
				throw new NotSupportedException(A.UA.L(128346));
			}
		}

		/// <summary>
		/// Same snapshot-Count rule as Enumerator, yielding values only.
		/// </summary>
		[Serializable]
		private sealed class ValueEnumerator : IV2DObjectListEnumerator, IEnumerator
		{
			private readonly Data _data;

			private int _count;

			private int _index;

			public V2DObjectList Current
			{
				get
				{
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException(A.UA.L(128154));
					}
					return _data.Values[_index];
				}
			}

			object IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}

			internal ValueEnumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public bool MoveNext()
			{
				if (_count != _data.Count)
				{
					throw new InvalidOperationException(A.UA.L(128239));
				}
				ValueEnumerator valueEnumerator = this;
				int index = _index + 1;
				valueEnumerator._index = index;
				// Returns false once the index reaches the recorded count. A later Current then
				// throws, because the index is past Count.
				return index < _count;
			}

			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}
	}
}
