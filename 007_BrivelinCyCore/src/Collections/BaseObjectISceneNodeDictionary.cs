/*
 * Keeps BaseObject keys mapped to ISceneNode values in two parallel arrays sorted by key, so
 * lookups are binary searches and enumeration runs in key order. All state sits in one Data
 * object. The dictionary, the read-only wrapper from ReadOnly, the lazily built key and value
 * views and every enumerator hold that same Data, so a change made through the dictionary shows in
 * all of them. Inserts and removals shift the tail of both arrays to keep the order, and growth
 * doubles the array length. Enumerators detect changes only by comparing a saved Count with the
 * live one.
 */
using System;
using System.Collections;
using System.ComponentModel;
using NineRays.Obfuscator;

namespace Brivelin.CyCore.Collections
{
	[Serializable]
	public partial class BaseObjectISceneNodeDictionary : IBaseObjectISceneNodeDictionary, ICloneable, System.Collections.IDictionary, System.Collections.ICollection, System.Collections.IEnumerable
	{
		/// <summary>
		/// Shared storage for the whole dictionary. The private constructor below lets
		/// ReadOnlyWrapper reuse another dictionary's Data instead of copying it, which is why a
		/// wrapper reflects later changes to its source.
		/// </summary>
		[NotObfuscate]
		private readonly Data _data;
		
		private BaseObjectISceneNodeDictionary(Data data)
		{
			this._data = data;
		}
		
		public BaseObjectISceneNodeDictionary()
		{
			// Starts with DefaultCapacity (16) slots and Comparer.Default. Under Comparer.Default,
			// Data.IndexOfKey calls BaseObject.CompareTo directly.
			this._data = new Data();
			this._data.Keys = new BaseObject[Data.DefaultCapacity];
			this._data.Values = new Brivelin.MeltaBex.Public.ISceneNode[Data.DefaultCapacity];
			this._data.Comparer = Comparer.Default;
		}
		
		public BaseObjectISceneNodeDictionary(IComparer comparer): this()
		{
			// A null comparer keeps Comparer.Default instead of throwing.
			if (comparer != null)
				this._data.Comparer = comparer;
		}
		
		public BaseObjectISceneNodeDictionary(IDictionary dictionary): this(dictionary, null)
		{
		}
		
		/// <summary>
		/// Takes the entries of dictionary, sorted by comparer (Comparer.Default when null).
		/// </summary>
		public BaseObjectISceneNodeDictionary(IDictionary dictionary, IComparer comparer): this(comparer, (dictionary == null ? 0 : dictionary.Count))
		{
			// The capacity expression in the chained call maps a null dictionary to 0, so
			// construction gets this far and throws ArgumentNullException rather than a
			// NullReferenceException.
			if (dictionary == null)
				throw new ArgumentNullException("dictionary");
			// Keys and values are copied in the source's own order.
			dictionary.Keys.CopyTo(_data.Keys, 0);
			dictionary.Values.CopyTo(_data.Values, 0);
			// Array.Sort reorders both arrays together by key, so Values[i] still belongs to
			// Keys[i]. This establishes the sorted order that the binary search in Data.IndexOfKey
			// relies on.
			Array.Sort(_data.Keys, _data.Values, _data.Comparer);
			// Count is set last; until then the copied entries sit in the arrays but are not
			// counted.
			_data.Count = dictionary.Count;
		}

		public BaseObjectISceneNodeDictionary(int capacity)
		{
			// A capacity of 0 is accepted. The first Insert then grows the arrays straight to
			// DefaultCapacity through Data.SetCapacity.
			if (capacity < 0)
				throw new ArgumentOutOfRangeException("capacity", capacity, "ArgumentOutOfRange_NeedNonNegNum");
			this._data = new Data();
			this._data.Keys = new BaseObject[capacity];
			this._data.Values = new Brivelin.MeltaBex.Public.ISceneNode[capacity];
			this._data.Comparer = Comparer.Default;
		}
		
		public BaseObjectISceneNodeDictionary(IComparer comparer, int capacity): this(capacity)
		{
			if (comparer != null)
				this._data.Comparer = comparer;
		}
		
		// Properties
		
		public virtual int Capacity
		{
			get
			{
				return this._data.Keys.Length;
			}
			set
			{
				// Shrinking below Count would drop entries, so that throws. Otherwise SetCapacity2
				// reallocates to exactly value slots, except that asking for 0 while the arrays
				// are non-empty allocates DefaultCapacity slots.
				if (value < this._data.Count)
					throw new ArgumentOutOfRangeException("value", value, "ArgumentOutOfRange_SmallCapacity");
				this._data.SetCapacity2(value);
			}
		}
		
		public int Count
		{
			get
			{
				return this._data.Count;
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
		
		public virtual Brivelin.MeltaBex.Public.ISceneNode this[BaseObject key]
		{
			get
			{
				// A missing key yields null, the same result as a key stored with a null value;
				// ContainsKey tells the two apart.
				if (key == null)
					throw new ArgumentNullException("key");
				int i = this._data.IndexOfKey(key);
				if (i >= 0)
					return this._data.Values[i];
				return null;
			}
			set
			{
				if (key == null)
					throw new ArgumentNullException("key");
				// A negative result from Data.IndexOfKey is the bitwise complement of the slot
				// that keeps keys sorted, and ~index turns it back into that slot. An existing key
				// only has its value replaced, so Count stays the same.
				int index = this._data.IndexOfKey(key);
				if (index >= 0) {
					this._data.Values[index] = value;
					return;
				}
				this._data.Insert(~index, key, value);
			}
		}
		
		object IDictionary.this[object key]
		{
			get
			{
				// A key of another type throws InvalidCastException. A null object key passes the
				// cast and reaches the typed indexer, which throws ArgumentNullException.
				return this[(BaseObject)key];
			}
			set
			{
				this[(BaseObject)key] = (Brivelin.MeltaBex.Public.ISceneNode)value;
			}
		}
		
		public IBaseObjectCollection Keys
		{
			get
			{
				// Returns the cached live view, so the collection follows later changes instead of
				// being a snapshot.
				return this.GetKeyList();
			}
		}
		
		ICollection IDictionary.Keys
		{
			get
			{
				return (ICollection)this.Keys;
			}
		}
		
		public object SyncRoot
		{
			get
			{
				// Returns the shared Data, so this dictionary, its read-only wrappers and its key
				// and value views all lock on one object.
				return _data;
			}
		}
		
		public IISceneNodeCollection Values
		{
			get
			{
				return this.GetValueList();
			}
		}
		
		ICollection IDictionary.Values
		{
			get
			{
				return (ICollection)this.Values;
			}
		}
		
		// Methods
		
		public virtual void Add(BaseObject key, Brivelin.MeltaBex.Public.ISceneNode value)
		{
			if (key == null)
				throw new ArgumentNullException("key");
			// The same search as the indexer setter, but a key already present throws instead of
			// being overwritten.
			int index = this._data.IndexOfKey(key);
			if (index >= 0)
				throw new ArgumentException("Argument_AddingDuplicate", "key");
			this._data.Insert(~index, key, value);
		}
		
		void IDictionary.Add(object key, object value)
		{
			this.Add((BaseObject)key, (Brivelin.MeltaBex.Public.ISceneNode)value);
		}
		
		public virtual void Clear()
		{
			// Only the first Count slots can hold references. Clearing them releases the keys and
			// values while Capacity stays unchanged.
			if (this._data.Count == 0)
				return;
			Array.Clear(_data.Keys, 0, _data.Count);
			Array.Clear(_data.Values, 0, _data.Count);
			_data.Count = 0;
		}
		
		public virtual object Clone()
		{
			// The clone's capacity equals Count, and its arrays hold the same key and value
			// references. The comparer is copied so the sorted order stays valid. Key and value
			// views are not copied and are built on first use.
			BaseObjectISceneNodeDictionary clone = new BaseObjectISceneNodeDictionary(_data.Count);
			Array.Copy(this._data.Keys, clone._data.Keys, this._data.Count);
			Array.Copy(this._data.Values, clone._data.Values, this._data.Count);
			clone._data.Count = this._data.Count;
			clone._data.Comparer = this._data.Comparer;
			return clone;
		}
		
		public bool Contains(BaseObject key)
		{
			// Contains and ContainsKey run the same test; both throw on a null key through
			// IndexOfKey.
			return (this.IndexOfKey(key) >= 0);
		}
		
		bool IDictionary.Contains(object key)
		{
			return (this.IndexOfKey((BaseObject)key) >= 0);
		}
		
		public bool ContainsKey(BaseObject key)
		{
			return (this.IndexOfKey(key) >= 0);
		}
		
		public bool ContainsValue(Brivelin.MeltaBex.Public.ISceneNode value)
		{
			// A linear scan, because values are not sorted.
			return (this.IndexOfValue(value) >= 0);
		}
		
		public void CopyTo(BaseObjectISceneNodePair[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}
		
		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			// Each entry is written as a new BaseObjectISceneNodePair through SetValue, in key
			// order. The destination element type must therefore accept that struct.
			this._data.ValidateCopyToArguments(array, arrayIndex);
			int count = this._data.Count;
			BaseObject[] keys = this._data.Keys;
			Brivelin.MeltaBex.Public.ISceneNode[] values = this._data.Values;
			for (int i = 0; i < count; ++i)
				array.SetValue(new BaseObjectISceneNodePair(keys[i], values[i]), arrayIndex + i);
		}
		
		public Brivelin.MeltaBex.Public.ISceneNode GetByIndex(int index)
		{
			// Index is the position in sorted key order, not insertion order.
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
			if (index >= this._data.Count)
				throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_Index");
			return this._data.Values[index];
		}
		
		public IBaseObjectISceneNodeEnumerator GetEnumerator()
		{
			// The enumerator records the current Count and uses it to notice later additions or
			// removals.
			return new Enumerator(this._data);
		}
		

		IDictionaryEnumerator IDictionary.GetEnumerator()
		{
			// Enumerator implements IDictionaryEnumerator, so this cast holds.
			return (IDictionaryEnumerator)this.GetEnumerator();
		}
		
		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)this.GetEnumerator();
		}
		
		public BaseObject GetKey(int index)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
			if (index >= this._data.Count)
				throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_Index");
			return this._data.Keys[index];
		}
		
		public IBaseObjectList GetKeyList()
		{
			// The view is created on first use and cached in Data. KeyCollection is not
			// serialized, so after deserialization it is null and is rebuilt here.
			if (this._data.KeyCollection == null) {
				this._data.KeyCollection = new KeyList(this._data);
			}
			return this._data.KeyCollection;
		}
		
		public IISceneNodeList GetValueList()
		{
			if (this._data.ValueCollection == null) {
				this._data.ValueCollection = new ValueList(this._data);
			}
			return this._data.ValueCollection;
		}
		
		public int IndexOfKey(BaseObject key)
		{
			if (key == null)
				throw new ArgumentNullException("key");
			int index = this._data.IndexOfKey(key);
			// Collapses the complemented insertion point to -1, so callers only learn found or not
			// found.
			if (index < 0)
				return -1;
			return index;
		}
		
		public int IndexOfValue(Brivelin.MeltaBex.Public.ISceneNode value)
		{
			return _data.IndexOfValue(value);
		}
		
		public static BaseObjectISceneNodeDictionary ReadOnly(BaseObjectISceneNodeDictionary dictionary)
		{
			if (dictionary == null)
				throw new ArgumentNullException("dictionary");
			// Wraps the same Data rather than a copy. Later changes to the dictionary are visible
			// through the wrapper, while writes through it throw NotSupportedException.
			return new ReadOnlyWrapper(dictionary._data);
		}
		
		public void Remove(BaseObject key)
		{
			if (key == null)
				throw new ArgumentNullException("key");
			int index = this._data.IndexOfKey(key);
			// A missing key is ignored. Because RemoveAt is virtual, Remove on a read-only wrapper
			// throws only when the key exists.
			if (index >= 0)
				this.RemoveAt(index);
		}
		
		void IDictionary.Remove(object key)
		{
			this.Remove((BaseObject)key);
		}
		
		public virtual void RemoveAt(int index)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
			if (index >= this._data.Count)
				throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_Index");
			Data data = this._data;
			int count;
			// Count is decremented first, so count becomes the index of the last live slot. For
			// example, Count 4 and index 1 give count 3: the entries in slots 2–3 move to slots
			// 1–2, and slot 3 is cleared.
			data.Count = count = data.Count - 1;
			BaseObject[] keys = this._data.Keys;
			Brivelin.MeltaBex.Public.ISceneNode[] values = this._data.Values;
			if (index < count) {
				Array.Copy(keys, index + 1, keys, index, count - index);
				Array.Copy(values, index + 1, values, index, count - index);
			}
			// The vacated last slot is cleared so the arrays do not keep a removed key or value
			// alive.
			keys[count] = null;
			values[count] = null;
		}
		
		public virtual void SetByIndex(int index, Brivelin.MeltaBex.Public.ISceneNode value)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
			if (index >= this._data.Count)
				throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_Index");
			// Only the value changes, so key order and Count are unaffected and running
			// enumerators keep going.
			_data.Values[index] = value;
		}
		
		public virtual void TrimToSize()
		{
			// On an empty dictionary this gives DefaultCapacity slots rather than zero, through
			// the 0 case in SetCapacity2.
			this._data.SetCapacity2(this._data.Count);
		}
		
		// Nested Types
		
		[Serializable, NotObfuscate]
		private sealed class Data
		{
			/// <summary>
			/// Keys[0..Count) are kept sorted by Comparer, and Values[i] pairs with Keys[i]. Add
			/// rejects equal keys, and the indexer overwrites them. When the arrays are empty,
			/// growth starts at DefaultCapacity.
			/// </summary>
			[NotObfuscate]
			public const int DefaultCapacity = 16;
			[NotObfuscate]
			public BaseObject[] Keys;
			[NotObfuscate]
			public Brivelin.MeltaBex.Public.ISceneNode[] Values;
			[NotObfuscate]
			public IComparer Comparer;
			[NotObfuscate]
			public int Count;
			/// <summary>
			/// Views are not serialized and are recreated lazily by GetKeyList and GetValueList.
			/// </summary>
			[NonSerialized]
			public KeyList KeyCollection;
			[NonSerialized]
			public ValueList ValueCollection;
			
			/// <summary>
			/// Binary search over Keys[0..Count). Example with keys [a, c, e] and key d: i=0, j=2,
			/// k=1, d&gt;c so i=2; then k=2, d&lt;e so j=1. The loop ends and returns ~2 = -3,
			/// which Insert turns back into slot 2. An empty dictionary returns -1, which is ~0.
			/// </summary>
			public int IndexOfKey(BaseObject key)
			{
				if (this.Count == 0)
					return -1;
				int i = 0;
				int j = this.Count - 1;
				int k;
				// A reference comparison with Comparer.Default selects a path that calls
				// key.CompareTo directly. That path needs a non-null key, which every public
				// caller checks first.
				if (this.Comparer == System.Collections.Comparer.Default) {
					do {
						k = (i + j) / 2;
						int num3 = key.CompareTo(this.Keys[k]);
						if (num3 == 0)
							return k;
						if (num3 < 0)
							j = k - 1;
						else
							i = k + 1;
					}
					while (i <= j);
				} else {
					do {
						k = (i + j) / 2;
						int num3 = this.Comparer.Compare(key, this.Keys[k]);
						if (num3 == 0)
							return k;
						if (num3 < 0)
							j = k - 1;
						else
							i = k + 1;
					}
					while (i <= j);
				}
				return ~i;
			}
			
			public void ValidateCopyToArguments(Array array, int arrayIndex)
			{
				if (array == null)
					throw new ArgumentNullException("array");
				if (array.Rank > 1)
					throw new ArgumentException("Arg_RankMultiDimNotSupported", "array");
				// Copying an empty dictionary to index 0 is accepted even into a zero-length
				// array, which the later checks would reject.
				if ((arrayIndex == 0) && (this.Count == 0))
					return;
				if (arrayIndex < 0)
					throw new ArgumentOutOfRangeException("arrayIndex", arrayIndex, "ArgumentOutOfRange_NeedNonNegNum");
				if (arrayIndex >= array.Length)
					throw new ArgumentException("Arg_IndexMustBeLessOrEqual", "arrayIndex");
				// The entries must fit after arrayIndex. For example, Length 5, arrayIndex 3 and
				// Count 3 throw, because only 2 slots remain.
				if (this.Count > (array.Length - arrayIndex))
					throw new ArgumentException("Argument_InvalidOffLen", "array");
			}
			
			public void SetCapacity(int capacity)
			{
				// Growth doubles the current length, or starts at DefaultCapacity from empty, but
				// is never less than the request. For example, 16 full slots and a request for 17
				// give 32.
				int num = ((this.Keys.Length == 0) ? DefaultCapacity : (this.Keys.Length * 2));
				if (num < capacity)
					num = capacity;
				this.SetCapacity2(num);
			}
			
			public int IndexOfValue(Brivelin.MeltaBex.Public.ISceneNode value)
			{
				// Null is matched by reference. Other values are matched with value.Equals, and
				// the first matching index is returned.
				if (value == null) {
					for (int i = 0; i < this.Count; ++i) {
						if (this.Values[i] == null)
							return i;
					}
					return -1;
				}
				for (int i = 0; i < this.Count; ++i) {
					if (value.Equals(this.Values[i]))
						return i;
				}
				return -1;
			}
			
			public void Insert(int index, BaseObject key, Brivelin.MeltaBex.Public.ISceneNode value)
			{
				// The arrays grow before shifting, so the shift always has a free slot at the end.
				if (this.Count == this.Keys.Length)
					this.SetCapacity(this.Count + 1);
				// Moves the entries at and after index up by one. For example, Count 3 and index 1
				// copy slots 1–2 to slots 2–3.
				if (index < this.Count) {
					int length = this.Count - index;
					Array.Copy(this.Keys, index, this.Keys, index + 1, length);
					Array.Copy(this.Values, index, this.Values, index + 1, length);
				}
				this.Keys[index] = key;
				this.Values[index] = value;
				this.Count++;
			}
			
			public void SetCapacity2(int capacity)
			{
				// Asking for the current length does nothing, so repeated TrimToSize calls do not
				// reallocate.
				if (capacity == this.Keys.Length)
					return;
				// Reached only when Count is 0, because the Capacity setter rejects values below
				// Count; the arrays are replaced with empty DefaultCapacity ones.
				if (capacity == 0) {
					this.Keys = new BaseObject[DefaultCapacity];
					this.Values = new Brivelin.MeltaBex.Public.ISceneNode[DefaultCapacity];
					return;
				}
				BaseObject[] keys = new BaseObject[capacity];
				Brivelin.MeltaBex.Public.ISceneNode[] values = new Brivelin.MeltaBex.Public.ISceneNode[capacity];
				// Only the first Count entries are copied; the extra slots start out null.
				Array.Copy(this.Keys, keys, this.Count);
				this.Keys = keys;
				Array.Copy(this.Values, values, this.Count);
				this.Values = values;
			}
		}
		
		[Serializable]
		private sealed class Enumerator : IBaseObjectISceneNodeEnumerator, IDictionaryEnumerator
		{
			private readonly Data _data;
			/// <summary>
			/// A snapshot of Count, which MoveNext compares with the live Count.
			/// </summary>
			private int _count;
			private int _index;
			
			internal Enumerator(Data data)
			{
				this._data = data;
				this._count = data.Count;
				this._index = -1;
			}
			
			// Properties
			
			public BaseObjectISceneNodePair Current
			{
				get
				{
					return this.Entry;
				}
			}
			
			object IEnumerator.Current
			{
				get
				{
					// The non-generic Current converts the entry to a DictionaryEntry, the element
					// type non-generic IDictionary enumeration works with.
					return (DictionaryEntry)this.Entry;
				}
			}
			
			public BaseObjectISceneNodePair Entry
			{
				get
				{
					// Throws before the first MoveNext and after the end. Otherwise it builds a
					// new pair on each read.
					if ((this._index < 0) || (this._index >= this._data.Count))
						throw new InvalidOperationException("InvalidOperation_EnumOpCantHappen");
					return new BaseObjectISceneNodePair(this._data.Keys[this._index], this._data.Values[this._index]);
				}
			}
			
			DictionaryEntry IDictionaryEnumerator.Entry
			{
				get
				{
					return this.Entry;
				}
			}
			
			public BaseObject Key
			{
				get
				{
					if ((this._index < 0) || (this._index >= this._data.Count))
						throw new InvalidOperationException("InvalidOperation_EnumOpCantHappen");
					return this._data.Keys[this._index];
				}
			}
			
			object IDictionaryEnumerator.Key
			{
				get
				{
					return this.Key;
				}
			}
			
			public Brivelin.MeltaBex.Public.ISceneNode Value
			{
				get
				{
					if ((this._index < 0) || (this._index >= this._data.Count))
						throw new InvalidOperationException("InvalidOperation_EnumOpCantHappen");
					return this._data.Values[this._index];
				}
			}
			
			object IDictionaryEnumerator.Value
			{
				get
				{
					return this.Value;
				}
			}
			
			// Methods
			
			public bool MoveNext()
			{
				// Only Count is compared, so Add, Remove and Clear make the next MoveNext throw.
				// Replacing a value through the indexer or SetByIndex keeps Count and passes this
				// check.
				if (this._count != this._data.Count)
					throw new InvalidOperationException("InvalidOperation_EnumFailedVersion");
				int i;
				// The index keeps advancing past the end, so later calls keep returning false.
				this._index = (i = this._index + 1);
				return (i < this._count);
			}
			
			public void Reset()
			{
				// Reset takes a new snapshot of Count, so the enumerator works again after the
				// dictionary changed.
				this._count = this._data.Count;
				this._index = -1;
			}
		}
		
		/// <summary>
		/// A read-only dictionary over another dictionary's Data. Reads are inherited, while every
		/// overridden mutator throws NotSupportedException. Non-virtual members such as Add(object,
		/// object) and Remove reach these overrides through virtual calls.
		/// </summary>
		[Serializable]
		private sealed class ReadOnlyWrapper : BaseObjectISceneNodeDictionary
		{
			// Constructors
			
			internal ReadOnlyWrapper(Data data): base(data)
			{
			}
			
			// Properties
			
			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
					throw new NotSupportedException("NotSupported_ReadOnlyCollection");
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
			
			public override Brivelin.MeltaBex.Public.ISceneNode this[BaseObject key]
			{
				get
				{
					return base[key];
				}
				set
				{
					throw new NotSupportedException("NotSupported_ReadOnlyCollection");
				}
			}
			
			// Methods
			
			public override void Add(BaseObject key, Brivelin.MeltaBex.Public.ISceneNode value)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public override void Clear()
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public override object Clone()
			{
				// base.Clone copies the entries into a new Data, and the result wraps that copy.
				// It is read-only and no longer follows the original dictionary.
				return new ReadOnlyWrapper(((BaseObjectISceneNodeDictionary)base.Clone())._data);
			}
			
			public override void RemoveAt(int index)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public override void SetByIndex(int index, Brivelin.MeltaBex.Public.ISceneNode value)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public override void TrimToSize()
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
		}
		
		/// <summary>
		/// A read-only, positional live view of the sorted keys in the shared Data.
		/// </summary>
		[Serializable]
		private sealed class KeyList : IBaseObjectList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable
		{
			private readonly Data _data;
			
			internal KeyList(Data data)
			{
				this._data = data;
			}
			
			public int Count
			{
				get
				{
					return this._data.Count;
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
						throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
					if (index >= this._data.Count)
						throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_Index");
					return this._data.Keys[index];
				}
				set
				{
					throw new NotSupportedException("NotSupported_ReadOnlyCollection");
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
					throw new NotSupportedException("NotSupported_ReadOnlyCollection");
				}
			}
			
			public object SyncRoot
			{
				get
				{
					return this._data;
				}
			}
			
			public int Add(BaseObject key)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			int IList.Add(object key)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public void Clear()
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public bool Contains(BaseObject key)
			{
				return (this.IndexOf(key) >= 0);
			}
			
			bool IList.Contains(object key)
			{
				return this.Contains((BaseObject)key);
			}
			
			public void CopyTo(BaseObject[] array, int arrayIndex)
			{
				((ICollection)this).CopyTo(array, arrayIndex);
			}
			
			void ICollection.CopyTo(Array array, int arrayIndex)
			{
				this._data.ValidateCopyToArguments(array, arrayIndex);
				// Keys are copied with Array.Copy, so the destination element type must accept
				// BaseObject.
				Array.Copy(this._data.Keys, 0, array, arrayIndex, this._data.Count);
			}
			
			public IBaseObjectEnumerator GetEnumerator()
			{
				return new KeyEnumerator(this._data);
			}
			
			IEnumerator IEnumerable.GetEnumerator()
			{
				return (IEnumerator)this.GetEnumerator();
			}
			
			public int IndexOf(BaseObject key)
			{
				// Returns -1 for a null key instead of throwing, unlike the dictionary's
				// IndexOfKey.
				if (key == null)
					return -1;
				int num = this._data.IndexOfKey(key);
				if (num < 0)
					return -1;
				return num;
			}
			
			int IList.IndexOf(object key)
			{
				return this.IndexOf((BaseObject)key);
			}
			
			public void Insert(int index, BaseObject key)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			void IList.Insert(int index, object value)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public void Remove(BaseObject key)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			void IList.Remove(object key)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public void RemoveAt(int index)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
		}
		
		/// <summary>
		/// Walks Keys in sorted order, with the same Count-snapshot change check as Enumerator.
		/// </summary>
		[Serializable]
		private sealed class KeyEnumerator : IBaseObjectEnumerator, System.Collections.IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;
			
			internal KeyEnumerator(Data data)
			{
				this._data = data;
				this._count = data.Count;
				this._index = -1;
			}
			
			// Properties
			
			public BaseObject Current
			{
				get
				{
					if ((this._index < 0) || (this._index >= this._data.Count))
						throw new InvalidOperationException("InvalidOperation_EnumOpCantHappen");
					return this._data.Keys[this._index];
				}
			}
			
			object IEnumerator.Current
			{
				get
				{
					return this.Current;
				}
			}
			
			// Methods
			
			public bool MoveNext()
			{
				if (this._count != this._data.Count)
					throw new InvalidOperationException("InvalidOperation_EnumFailedVersion");
				int i;
				this._index = (i = this._index + 1);
				return (i < this._count);
			}
			
			public void Reset()
			{
				this._count = this._data.Count;
				this._index = -1;
			}
		}
		
		/// <summary>
		/// A read-only, positional live view of the values in key order. IndexOf and Contains scan
		/// it linearly.
		/// </summary>
		[Serializable]
		private sealed class ValueList : IISceneNodeList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable
		{
			private readonly Data _data;
			
			internal ValueList(Data data)
			{
				this._data = data;
			}
			
			// Properties
			
			public int Count
			{
				get
				{
					return this._data.Count;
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
			
			public Brivelin.MeltaBex.Public.ISceneNode this[int index]
			{
				get
				{
					if (index < 0)
						throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
					if (index >= this._data.Count)
						throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_Index");
					return this._data.Values[index];
				}
				set
				{
					throw new NotSupportedException("NotSupported_ReadOnlyCollection");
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
					throw new NotSupportedException("NotSupported_ReadOnlyCollection");
				}
			}
			
			public object SyncRoot
			{
				get
				{
					return this._data;
				}
			}
			
			// Methods
			
			public int Add(Brivelin.MeltaBex.Public.ISceneNode value)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			int IList.Add(object value)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public void Clear()
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public bool Contains(Brivelin.MeltaBex.Public.ISceneNode value)
			{
				return (this.IndexOf(value) >= 0);
			}
			
			bool IList.Contains(object value)
			{
				return this.Contains((Brivelin.MeltaBex.Public.ISceneNode)value);
			}
			
			public void CopyTo(Brivelin.MeltaBex.Public.ISceneNode[] array, int arrayIndex)
			{
				((ICollection)this).CopyTo(array, arrayIndex);
			}
			
			void ICollection.CopyTo(Array array, int arrayIndex)
			{
				this._data.ValidateCopyToArguments(array, arrayIndex);
				// Values are copied with Array.Copy, so the destination element type must accept
				// ISceneNode.
				Array.Copy(this._data.Values, 0, array, arrayIndex, this._data.Count);
			}
			
			public IISceneNodeEnumerator GetEnumerator()
			{
				return new ValueEnumerator(this._data);
			}
			
			IEnumerator IEnumerable.GetEnumerator()
			{
				return (IEnumerator)this.GetEnumerator();
			}
			
			public int IndexOf(Brivelin.MeltaBex.Public.ISceneNode value)
			{
				return this._data.IndexOfValue(value);
			}
			
			int IList.IndexOf(object value)
			{
				return this.IndexOf((Brivelin.MeltaBex.Public.ISceneNode)value);
			}
			
			public void Insert(int index, Brivelin.MeltaBex.Public.ISceneNode value)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			void IList.Insert(int index, object value)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public void Remove(Brivelin.MeltaBex.Public.ISceneNode value)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			void IList.Remove(object value)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
			
			public void RemoveAt(int index)
			{
				throw new NotSupportedException("NotSupported_ReadOnlyCollection");
			}
		}
		
		/// <summary>
		/// Walks Values in key order, with the same Count-snapshot change check as Enumerator.
		/// </summary>
		[Serializable]
		private sealed class ValueEnumerator : IISceneNodeEnumerator, System.Collections.IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;
			
			internal ValueEnumerator(Data data)
			{
				this._data = data;
				this._count = data.Count;
				this._index = -1;
			}
			
			// Properties
			
			public Brivelin.MeltaBex.Public.ISceneNode Current
			{
				get
				{
					if ((this._index < 0) || (this._index >= this._data.Count))
						throw new InvalidOperationException("InvalidOperation_EnumOpCantHappen");
					return this._data.Values[this._index];
				}
			}
			
			object IEnumerator.Current
			{
				get
				{
					return this.Current;
				}
			}
			
			// Methods
			
			public bool MoveNext()
			{
				if (this._count != this._data.Count)
					throw new InvalidOperationException("InvalidOperation_EnumFailedVersion");
				int i;
				this._index = (i = this._index + 1);
				return (i < this._count);
			}
			
			public void Reset()
			{
				this._count = this._data.Count;
				this._index = -1;
			}
		}
	}
}
