/*
 * Keeps an ordered list of string-keyed entries in two parallel arrays held by one shared IT
 * instance, so lookups by key or value are linear scans and duplicate keys are never rejected.
 * StringObjectDictionary is a thin front over that IT: the read-only wrapper, the cached key and
 * value list views and every enumerator hold the same IT, so they all see later changes made to
 * it. Enumerators record the count and throw from MoveNext once it differs, and Reset records it
 * again. Arrays grow by doubling through EnsureCapacity, and IT.CopyTo holds the argument checks
 * shared by the CopyTo paths.
 */
using System;
using NineRays.Obfuscator;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Entries are addressed both by position, as an IList, and by key; key lookups return the
	/// first match in position order, and positions shift on Insert and RemoveAt.
	/// </summary>
	[Serializable]
	public class StringObjectDictionary : IStringObjectList, IStringObjectCollection, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, System.ICloneable
	{
		#region Own types

		#region IT

		/// <summary>
		/// Storage shared by a dictionary, its read-only wrappers and its key and value views:
		/// slots 0 to _count - 1 of _keys and _values form the entries, and both arrays are
		/// replaced together so their lengths stay equal.
		/// </summary>
		[Serializable]
		[NotObfuscate]
		sealed private class IT
		{
			#region Own methods

			#region CopyTo

			/// <summary>
			/// Only validates a destination for copying _count entries and never writes to it;
			/// callers do the actual copy afterwards with Array.Copy or SetValue.
			/// </summary>
			public void CopyTo(Array array, int index)
			{
				if (array == null)
					throw new ArgumentNullException(A.UA.L(245876));

				if (array.Rank > 1)
					throw new ArgumentException(A.UA.L(246964), A.UA.L(245876));

				int count = _count;

				// Copying nothing to the start is accepted even for a zero-length array, which the
				// index >= Length test below would otherwise reject; index 1 with count 0 into a
				// one-element array still throws there.
				if (index == 0 && count == 0)
					return;

				if (index < 0)
					throw new ArgumentOutOfRangeException(A.UA.L(246965), index, A.UA.L(246966));

				if (index >= array.Length)
					throw new ArgumentException(A.UA.L(246967), A.UA.L(246965));

				// Room check: with a 10-element array and index 4 only 6 slots remain, so a count
				// of 7 throws.
				if (count > array.Length - index)
					throw new ArgumentException(A.UA.L(246968), A.UA.L(245876));
			}

			#endregion

			#region EnsureCapacity

			/// <summary>
			/// Grows to double the current length, or to DEFAULT_CAPACITY from zero, but never
			/// below minimum: length 16 needing 17 gives 32, length 16 needing 40 gives 40, length
			/// 0 needing 1 gives 16.
			/// </summary>
			public void EnsureCapacity(int minimum)
			{
				int size = _keys.Length == 0 ? DEFAULT_CAPACITY : _keys.Length * 2;

				if (size < minimum)
					size = minimum;

				SetCapacity(size);
			}

			#endregion

			#region Equals

			/// <summary>
			/// Positional comparison: both must have the same count and equal key and value at each
			/// index, so the same pairs in a different order compare unequal; a null value matches
			/// only null.
			/// </summary>
			public bool Equals(IT other)
			{
				if (_count != other._count)
					return false;

				for (int index = 0; index < _count; index ++)
				{
					if (!_keys[index].Equals(other._keys[index]))
						return false;

					if (_values[index] == null)
					{
						if (other._values[index] != null)
							return false;
					}
					else
					if (!_values[index].Equals(other._values[index]))
						return false;
				}

				return true;
			}

			#endregion

			#region IndexOfKey

			/// <summary>
			/// Linear scan of the used slots returning the first index whose key equals the given
			/// one by string.Equals, which is ordinal and case-sensitive, or -1; with duplicate
			/// keys the later copies are never found. key is dereferenced, and the dictionary's own
			/// key methods reject null before calling.
			/// </summary>
			public int IndexOfKey(string key)
			{
				int index = _count;
				string[] currentkeys = _keys;

				for (int i = 0; i < index; i ++)
				{
					if (key.Equals(currentkeys[i]))
						return i;
				}

				return -1;
			}

			#endregion

			#region IndexOfValue

			/// <summary>
			/// Linear scan of the used value slots returning the first match or -1; a null value is
			/// looked for by comparing each slot with null, since Equals cannot be called on it,
			/// and otherwise value.Equals decides.
			/// </summary>
			public int IndexOfValue(object value)
			{
				if (value == null)
				{
					int index = _count;
					object[] currentvalues = _values;

					for (int i = 0; i < index; i ++)
					{
						if (currentvalues[i] == null)
							return i;
					}

					return -1;
				}

				int index2 = _count;
				object[] currentvalues2 = _values;

				for (int i2 = 0; i2 < index2; i2 ++)
				{
					if (value.Equals(currentvalues2[i2]))
						return i2;
				}

				return -1;
			}

			#endregion

			#region SetCapacity

			/// <summary>
			/// Reallocates both arrays to exactly value slots and copies the first _count entries;
			/// an equal length is a no-op. Callers keep value at or above _count: the Capacity
			/// setter checks it, TrimToSize passes _count and EnsureCapacity only grows.
			/// </summary>
			public void SetCapacity(int value)
			{
				if (value == _keys.Length)
					return;

				// A request for zero gives fresh DEFAULT_CAPACITY arrays with nothing copied; it
				// comes only with _count at zero, so trimming an empty dictionary whose capacity
				// is 16 leaves it at 16 rather than 0.
				if (value == 0)
				{
					_keys = new string[ DEFAULT_CAPACITY ];
					_values = new object[ DEFAULT_CAPACITY ];
					return;
				}
				else
				{
					#region SetCapacity

					string[] newkeys = new string[value];
					object[] newvalues = new object[value];

					// Only the used slots are copied; the rest of each new array starts null.
					Array.Copy(_keys, newkeys, _count);
					_keys = newkeys;

					Array.Copy(_values, newvalues, _count);
					_values = newvalues;

					#endregion
				}
			}

			#endregion

			#endregion

			#region Constants

			/// <summary>
			/// Initial size for the parameterless constructor, the growth floor in EnsureCapacity
			/// and the size chosen by SetCapacity(0).
			/// </summary>
			public const int			DEFAULT_CAPACITY = 16;

			/// <summary>
			/// Entry keys in position order; slots from _count onward are null, since RemoveAt and
			/// Clear null the slots they free.
			/// </summary>
			[NotObfuscate]
			public string[]				_keys;

			/// <summary>
			/// Entry values, paired with _keys by index.
			/// </summary>
			[NotObfuscate]
			public object[]				_values;

			/// <summary>
			/// Number of used slots; also the value the enumerators compare against to detect
			/// additions and removals.
			/// </summary>
			[NotObfuscate]
			public int					_count;

			/// <summary>
			/// Key view created on the first GetKeyList call and shared by every dictionary over
			/// this IT; it is not serialized, so it is rebuilt on demand after deserialization.
			/// </summary>
			[NonSerialized]
			public KeyList				keyList;

			/// <summary>
			/// Value view, cached the same way as keyList.
			/// </summary>
			[NonSerialized]
			public ValueList			valueList;

			#endregion
		}

		#endregion

		#region Enumerator

		/// <summary>
		/// Enumerates the entries as StringObjectPair; the non-generic and dictionary enumerator
		/// interfaces receive the same entry converted to DictionaryEntry.
		/// </summary>
		[Serializable]
		sealed private class Enumerator : IStringObjectEnumerator, System.Collections.IDictionaryEnumerator
		{
			#region Constructor

			/// <summary>
			/// Starts before the first entry and records the count it will enumerate up to.
			/// </summary>
			internal Enumerator(IT it)
			{
				_data = it;
				_count = it._count;
				_index = -1;
			}

			#endregion

			#region Properties

			#region Current

			public StringObjectPair Current
			{
				get
				{
					return Entry;
				}
			}

			#endregion

			#region System.Collections.IEnumerator.Current

			object System.Collections.IEnumerator.Current
			{
				get
				{
					return (System.Collections.DictionaryEntry)Entry;
				}
			}

			#endregion

			#region Entry

			/// <summary>
			/// Builds a new pair from the slots at the current index; the range test uses the live
			/// count, so it throws before the first MoveNext, after the end, or when entries were
			/// removed underneath.
			/// </summary>
			public StringObjectPair Entry
			{
				get
				{
					if (_index < 0 || _index >= _data._count)
						throw new System.InvalidOperationException(A.UA.L(119987));

					return new StringObjectPair(_data._keys[_index], _data._values[_index]);
				}
			}

			#endregion

			#region System.Collections.IDictionaryEnumerator.Entry

			System.Collections.DictionaryEntry System.Collections.IDictionaryEnumerator.Entry
			{
				get
				{
					return (System.Collections.DictionaryEntry)Entry;
				}
			}

			#endregion

			#region Key

			public string Key
			{
				get
				{
					if (_index < 0 || _index >= _data._count)
						throw new System.InvalidOperationException(A.UA.L(119987));

					return _data._keys[_index];
				}
			}

			#endregion

			#region System.Collections.IDictionaryEnumerator.Key

			object System.Collections.IDictionaryEnumerator.Key
			{
				get
				{
					return Key;
				}
			}

			#endregion

			#region Value

			public object Value
			{
				get
				{
					if (_index < 0 || _index >= _data._count)
						throw new System.InvalidOperationException(A.UA.L(119987));

					return _data._values[_index];
				}
			}

			#endregion

			#region System.Collections.IDictionaryEnumerator.Value

			object System.Collections.IDictionaryEnumerator.Value
			{
				get
				{
					return Value;
				}
			}

			#endregion

			#endregion

			#region Own methods

			#region MoveNext

			/// <summary>
			/// Throws once the count has changed since construction or Reset, as after Add, Insert,
			/// RemoveAt or a non-empty Clear; edits that keep the count, such as SetByIndex or the
			/// indexer setter, go unnoticed and are seen in place.
			/// </summary>
			public bool MoveNext()
			{
				if (_count != _data._count)
					throw new System.InvalidOperationException(A.UA.L(119988));

				// With 3 entries the calls return true for indexes 0, 1 and 2 and false once the
				// index reaches 3; the index keeps rising on further calls, so Current keeps
				// throwing.
				return ++_index < _count;
			}

			#endregion

			#region Reset

			/// <summary>
			/// Records the count again, so enumeration can restart after modifications without
			/// MoveNext throwing.
			/// </summary>
			public void Reset()
			{
				_count = _data._count;
				_index = -1;
			}

			#endregion

			#endregion

			#region Members

			/// <summary>
			/// Live storage, not a copy; _count is the recorded end of the walk and _index the
			/// current slot.
			/// </summary>
			readonly private IT		_data;
			private int				_count;
			private int				_index;

			#endregion
		}

		#endregion

		#region ReadOnlyStringObjectDictionary

		/// <summary>
		/// Read-only view over another dictionary's IT: reads go to the base class and see later
		/// changes made through the original, while each mutator throws NotSupportedException.
		/// </summary>
		sealed private class ReadOnlyStringObjectDictionary : StringObjectDictionary
		{
			#region Constructors

			/// <summary>
			/// Shares the given storage through the private base constructor instead of copying it.
			/// </summary>
			public ReadOnlyStringObjectDictionary(IT data) : base(data)
			{
			}

			#endregion

			#region Properties

			#region Capacity

			/// <summary>
			/// The getter reports the shared array length; setting it is refused.
			/// </summary>
			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
					throw new System.NotSupportedException(A.UA.L(119984));
				}
			}

			#endregion

			#region IsFixedSize

			public override bool IsFixedSize
			{
				get
				{
					return true;
				}
			}

			#endregion

			#region IsReadOnly

			public override bool IsReadOnly
			{
				get
				{
					return true;
				}
			}

			#endregion

			#region this [int]

			public override StringObjectPair this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new System.NotSupportedException(A.UA.L(119984));
				}
			}

			#endregion

			#endregion

			#region Own methods

			#region Add(StringObjectPair)

			/// <summary>
			/// Add(string, object) and IList.Add reach this override through the virtual call, so
			/// they throw too, the former after its null-key check.
			/// </summary>
			public override int Add(StringObjectPair entry)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region AddRange(StringObjectDictionary)

			public override void AddRange(StringObjectDictionary collection)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region AddRange(StringObjectPair[])

			public override void AddRange(StringObjectPair[] array)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Clear

			public override void Clear()
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Clone

			/// <summary>
			/// Copies the current entries into new storage through the base Clone and wraps that,
			/// so the clone stays read-only but no longer follows the original.
			/// </summary>
			public override object Clone()
			{
				return new StringObjectDictionary.ReadOnlyStringObjectDictionary( ((StringObjectDictionary)base.Clone())._data );
			}

			#endregion

			#region Insert

			public override void Insert(int index, StringObjectPair entry)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region RemoveAt

			/// <summary>
			/// The base Remove reaches this only when the entry is found, so removing a missing
			/// entry from a read-only view returns without an exception.
			/// </summary>
			public override void RemoveAt(int index)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region SetByIndex

			public override void SetByIndex(int index, object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region SetByKey

			/// <summary>
			/// Refused before any lookup, whether or not the key exists.
			/// </summary>
			public override int SetByKey(string key, object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region TrimToSize

			public override void TrimToSize()
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#endregion
		}

		#endregion

		#region KeyList

		/// <summary>
		/// Read-only list view of the keys of a shared IT, handed out by GetKeyList and Keys; it
		/// reads the live arrays, so it reflects later changes to the dictionary.
		/// </summary>
		[Serializable]
		sealed private class KeyList : IStringList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable
		{
			#region Constructors

			internal KeyList(IT it)
			{
				_data = it;
			}

			#endregion

			#region Interface implementations

			#region IStringCollection

			#region Properties

			#region Count

			public int Count
			{
				get
				{
					return _data._count;
				}
			}

			#endregion

			#region IsReadOnly

			public bool IsReadOnly
			{
				get
				{
					return true;
				}
			}

			#endregion

			#endregion

			#region Methods

			#region Add

			/// <summary>
			/// Every mutator of this view refuses, even while the dictionary behind it is writable.
			/// </summary>
			public int Add(string key)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Clear

			public void Clear()
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Contains

			/// <summary>
			/// Linear search through IT.IndexOfKey, where the first match decides.
			/// </summary>
			public bool Contains(string key)
			{
				return 0 <= _data.IndexOfKey(key);
			}

			#endregion

			#region CopyTo

			/// <summary>
			/// Goes through the explicit ICollection.CopyTo so the IT.CopyTo validation also covers
			/// typed calls.
			/// </summary>
			public void CopyTo(string[] array, int arrayIndex)
			{
				((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
			}

			#endregion

			#region GetEnumerator

			public IStringEnumerator GetEnumerator()
			{
				return new StringObjectDictionary.KeyEnumerator(_data);
			}

			#endregion

			#region Remove

			public void Remove(string key)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#endregion

			#endregion

			#region IStringList

			#region Properties

			#region this [int]

			/// <summary>
			/// Bounds are checked against the used count, not the capacity, so slots past _count
			/// are never exposed.
			/// </summary>
			public string this[int index]
			{
				get
				{
					if (index < 0)
						throw new System.ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246966));

					if (index >= _data._count)
						throw new System.ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(115280));

					return _data._keys[index];
				}
				set
				{
					throw new System.NotSupportedException(A.UA.L(119984));
				}
			}

			#endregion

			#endregion

			#region Methods

			#region IndexOf

			public int IndexOf(string key)
			{
				return _data.IndexOfKey(key);
			}

			#endregion

			#region Insert

			public void Insert(int index, string key)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region RemoveAt

			public void RemoveAt(int index)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#endregion

			#endregion

			#region System.Collections.IList

			#region Properties

			#region this [int]

			object System.Collections.IList.this[int index]
			{
				get
				{
					return this[index];
				}
				set
				{
					throw new System.NotSupportedException(A.UA.L(119984));
				}
			}

			#endregion

			#region IsFixedSize

			public bool IsFixedSize
			{
				get
				{
					return true;
				}
			}

			#endregion

			#endregion

			#region Methods

			#region Add

			int System.Collections.IList.Add(object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Contains

			/// <summary>
			/// A non-string argument fails at the cast with InvalidCastException.
			/// </summary>
			bool System.Collections.IList.Contains(object value)
			{
				return Contains((string)value);
			}

			#endregion

			#region IndexOf

			int System.Collections.IList.IndexOf(object value)
			{
				return IndexOf((string)value);
			}

			#endregion

			#region Insert

			void System.Collections.IList.Insert(int index, object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Remove

			void System.Collections.IList.Remove(object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#endregion

			#endregion

			#region System.Collections.ICollection

			#region Properties

			#region IsReadOnly

			#region IsSynchronized

			public bool IsSynchronized
			{
				get
				{
					return false;
				}
			}

			#endregion

			#region SyncRoot

			/// <summary>
			/// Returns the shared IT, the same object the dictionary and the value view hand out,
			/// so locking on any of them locks one object.
			/// </summary>
			public object SyncRoot
			{
				get
				{
					return _data;
				}
			}

			#endregion

			#endregion

			#endregion

			#region Methods

			#region CopyTo

			/// <summary>
			/// Validates the destination with IT.CopyTo, then copies _count keys in one Array.Copy
			/// starting at arrayIndex.
			/// </summary>
			void System.Collections.ICollection.CopyTo(Array array, int arrayIndex)
			{
				_data.CopyTo(array, arrayIndex);
				Array.Copy(_data._keys, 0, array, arrayIndex, _data._count);
			}

			#endregion

			#endregion

			#endregion

			#region System.Collections.IEnumerable

			#region Methods

			#region GetEnumerator

			System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
			{
				return (System.Collections.IEnumerator)GetEnumerator();
			}

			#endregion

			#endregion

			#endregion

			#endregion

			#region Members

			readonly private IT		_data;

			#endregion
		}

		#endregion

		#region KeyEnumerator

		/// <summary>
		/// Walks the keys of a shared IT under the same count rule as Enumerator.
		/// </summary>
		[Serializable]
		sealed private class KeyEnumerator : IStringEnumerator, System.Collections.IEnumerator
		{
			#region Constructor

			internal KeyEnumerator(IT it)
			{
				_data = it;
				_count = it._count;
				_index = -1;
			}

			#endregion

			#region Interface implementations

			#region IStringEnumerator

			#region Properties

			#region Current

			/// <summary>
			/// The range test uses the live count, so it throws before the first MoveNext and after
			/// the end.
			/// </summary>
			public string Current
			{
				get
				{
					if (_index < 0 || _index >= _data._count)
						throw new System.InvalidOperationException(A.UA.L(119987));
					return _data._keys[_index];
				}
			}

			#endregion

			#endregion

			#endregion

			#region System.Collections.IEnumerator

			#region Properties

			#region Current

			object System.Collections.IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}

			#endregion

			#endregion

			#region Methods

			#region MoveNext

			public bool MoveNext()
			{
				if (_count != _data._count)
					throw new System.InvalidOperationException(A.UA.L(119988));

				return ++_index < _count;
			}

			#endregion

			#region Reset

			public void Reset()
			{
				_count = _data._count;
				_index = -1;
			}

			#endregion

			#endregion

			#endregion

			#endregion

			#region Members

			readonly private IT		_data;
			private int				_count;
			private int				_index;

			#endregion
		}

		#endregion

		#region ValueList

		/// <summary>
		/// Value counterpart of KeyList over the same IT; Contains and IndexOf use IT.IndexOfValue,
		/// so null can be searched for.
		/// </summary>
		[Serializable]
		sealed private class ValueList : IObjectList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable
		{
			#region Constructors

			internal ValueList(IT it)
			{
				_data = it;
			}

			#endregion

			#region Interface implementations

			#region IObjectCollection

			#region Properties

			#region Count

			public int Count
			{
				get
				{
					return _data._count;
				}
			}

			#endregion

			#region IsReadOnly

			public bool IsReadOnly
			{
				get
				{
					return true;
				}
			}

			#endregion

			#endregion

			#region Methods

			#region Add

			public int Add(object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Clear

			public void Clear()
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Contains

			public bool Contains(object value)
			{
				return 0 <= _data.IndexOfValue(value);
			}

			#endregion

			#region CopyTo

			public void CopyTo(object[] array, int arrayIndex)
			{
				((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
			}

			#endregion

			#region GetEnumerator

			public IObjectEnumerator GetEnumerator()
			{
				return new StringObjectDictionary.ValueEnumerator(_data);
			}

			#endregion

			#region Remove

			public void Remove(object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#endregion

			#endregion

			#region IObjectList

			#region Properties

			#region this [int]

			/// <summary>
			/// Positional read of a value, bounded by the used count.
			/// </summary>
			public object this[int index]
			{
				get
				{
					if (index < 0)
						throw new System.ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246966));

					if (index >= _data._count)
						throw new System.ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(115280));

					return _data._values[index];
				}
				set
				{
					throw new System.NotSupportedException(A.UA.L(119984));
				}
			}

			#endregion

			#endregion

			#region Methods

			#region IndexOf

			public int IndexOf(object value)
			{
				return _data.IndexOfValue(value);
			}

			#endregion

			#region Insert

			public void Insert(int index, object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region RemoveAt

			public void RemoveAt(int index)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#endregion


			#endregion

			#region System.Collections.IList

			#region Properties

			#region this [int]

			object System.Collections.IList.this[int index]
			{
				get
				{
					return this[index];
				}
				set
				{
					throw new System.NotSupportedException(A.UA.L(119984));
				}
			}

			#endregion

			#region IsFixedSize

			public bool IsFixedSize
			{
				get
				{
					return true;
				}
			}

			#endregion

			#endregion

			#region Methods

			#region Add

			int System.Collections.IList.Add(object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Contains

			bool System.Collections.IList.Contains(object value)
			{
				return Contains(value);
			}

			#endregion

			#region IndexOf

			int System.Collections.IList.IndexOf(object value)
			{
				return IndexOf(value);
			}

			#endregion

			#region Insert

			void System.Collections.IList.Insert(int index, object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#region Remove

			void System.Collections.IList.Remove(object value)
			{
				throw new System.NotSupportedException(A.UA.L(119984));
			}

			#endregion

			#endregion

			#endregion

			#region System.Collections.ICollection

			#region Properties

			#region IsReadOnly

			#region IsSynchronized

			public bool IsSynchronized
			{
				get
				{
					return false;
				}
			}

			#endregion

			#region SyncRoot

			public object SyncRoot
			{
				get
				{
					return _data;
				}
			}

			#endregion

			#endregion

			#endregion

			#region Methods

			#region CopyTo

			/// <summary>
			/// Validation first, then a single Array.Copy of the used value slots; the destination
			/// element type must accept each stored value, or Array.Copy throws.
			/// </summary>
			void System.Collections.ICollection.CopyTo(Array array, int arrayIndex)
			{
				_data.CopyTo(array, arrayIndex);
				Array.Copy(_data._values, 0, array, arrayIndex, _data._count);
			}

			#endregion

			#endregion

			#endregion

			#region System.Collections.IEnumerable

			#region Methods

			#region GetEnumerator

			System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
			{
				return (System.Collections.IEnumerator)GetEnumerator();
			}

			#endregion

			#endregion

			#endregion

			#endregion

			#region Members

			readonly private IT		_data;

			#endregion
		}

		#endregion

		#region ValueEnumerator

		/// <summary>
		/// Walks the values of a shared IT under the same count rule as Enumerator.
		/// </summary>
		[Serializable]
		sealed private class ValueEnumerator : IObjectEnumerator, System.Collections.IEnumerator
		{
			#region Constructor

			internal ValueEnumerator(IT it)
			{
				_data = it;
				_count = it._count;
				_index = -1;
			}

			#endregion

			#region Interface implementations

			#region IObjectEnumerator

			#region Properties

			#region Current

			public object Current
			{
				get
				{
					if (_index < 0 || _index >= _data._count)
						throw new System.InvalidOperationException(A.UA.L(119987));
					return _data._values[_index];
				}
			}

			#endregion

			#endregion

			#endregion

			#region System.Collections.IEnumerator

			#region Properties

			#region Current

			object System.Collections.IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}

			#endregion

			#endregion

			#region Methods

			#region MoveNext

			/// <summary>
			/// A changed count since construction or Reset throws here, as in the other
			/// enumerators.
			/// </summary>
			public bool MoveNext()
			{
				if (_count != _data._count)
					throw new System.InvalidOperationException(A.UA.L(119988));

				return ++_index < _count;
			}

			#endregion

			#region Reset

			public void Reset()
			{
				_count = _data._count;
				_index = -1;
			}

			#endregion

			#endregion

			#endregion

			#endregion

			#region Members

			readonly private IT		_data;
			private int				_count;
			private int				_index;

			#endregion
		}

		#endregion

		#endregion

		#region Constructors

		#region StringObjectDictionary()

		/// <summary>
		/// Starts empty with DEFAULT_CAPACITY slots.
		/// </summary>
		public StringObjectDictionary()
		{
			_data = new IT();
			_data._keys = new string[ IT.DEFAULT_CAPACITY ];
			_data._values = new object[ IT.DEFAULT_CAPACITY ];
		}

		#endregion

		#region StringObjectDictionary(int)

		/// <summary>
		/// Zero is allowed: the first Add then grows the arrays to DEFAULT_CAPACITY through
		/// EnsureCapacity.
		/// </summary>
		public StringObjectDictionary(int capacity)
		{
			if (capacity < 0)
				throw new ArgumentOutOfRangeException(A.UA.L(246929), capacity, A.UA.L(246966));

			_data = new IT();
			_data._keys = new string[capacity];
			_data._values = new object[capacity];
		}

		#endregion

		#region StringObjectDictionary(StringObjectDictionary)

		/// <summary>
		/// Sizes the arrays to exactly the source count, so AddRange needs no growth; entries are
		/// copied while the value objects themselves are shared.
		/// </summary>
		public StringObjectDictionary(StringObjectDictionary collection)
		{
			if (collection == null)
				throw new ArgumentNullException(A.UA.L(245879));

			_data = new IT();
			_data._keys = new string[collection.Count];
			_data._values = new object[collection.Count];
			AddRange(collection);
		}

		#endregion

		#region StringObjectDictionary(StringObjectPair[])

		/// <summary>
		/// Sizes the arrays to exactly the array length, so AddRange writes without growing.
		/// </summary>
		public StringObjectDictionary(StringObjectPair[] array)
		{
			if (array == null)
				throw new ArgumentNullException(A.UA.L(245876));

			_data = new IT();
			_data._keys = new string[array.Length];
			_data._values = new object[array.Length];
			AddRange(array);
		}

		#endregion

		#region StringObjectDictionary(IT)

		/// <summary>
		/// Adopts existing storage without copying, so the read-only wrapper and the dictionary it
		/// came from operate on one IT.
		/// </summary>
		private StringObjectDictionary(IT data)
		{
			_data = data;
		}

		#endregion

		#endregion

		#region Properties

		#region Capacity

		/// <summary>
		/// Capacity is the array length; it may be set down to Count but not below, and setting the
		/// current length changes nothing.
		/// </summary>
		public virtual int Capacity
		{
			get
			{
				return _data._keys.Length;
			}
			set
			{
				if (value < _data._count)
					throw new ArgumentOutOfRangeException(A.UA.L(119986), value, A.UA.L(119983));

				_data.SetCapacity(value);
			}
		}

		#endregion

		#region Count

		public int Count
		{
			get
			{
				return _data._count;
			}
		}

		#endregion

		#region IsFixedSize

		/// <summary>
		/// Overridden to return true by the read-only wrapper, as is IsReadOnly.
		/// </summary>
		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}

		#endregion

		#region IsReadOnly

		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		#endregion

		#region IsSynchronized

		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		#endregion

		#region this [int]

		/// <summary>
		/// The getter returns a new pair built from the two slots; the setter replaces key and
		/// value at an existing index only and does not compare the new key with the others.
		/// </summary>
		public virtual StringObjectPair this[int index]
		{
			get
			{
				if (index < 0)
					throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246966));

				if (index >= _data._count)
					throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(115280));

				return new StringObjectPair(_data._keys[index], _data._values[index]);
			}
			set
			{
				if (index < 0)
					throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246966));

				if (index >= _data._count)
					throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(115280));

				_data._keys[index] = value.Key;
				_data._values[index] = value.Value;
			}
		}

		#endregion

		#region System.Collections.IList.this [int]

		/// <summary>
		/// IList access converts between StringObjectPair and DictionaryEntry in both directions
		/// through the casts shown.
		/// </summary>
		object System.Collections.IList.this[int index]
		{
			get
			{
				return (System.Collections.DictionaryEntry)this[index];
			}
			set
			{
				this[index] = (StringObjectPair)(System.Collections.DictionaryEntry)value;
			}
		}

		#endregion

		#region Keys

		#region get

		/// <summary>
		/// Returns the cached KeyList from GetKeyList, typed as the narrower collection interface.
		/// </summary>
		public IStringCollection Keys
		{
			get
			{
				return GetKeyList();
			}
		}

		#endregion

		#endregion

		#region SyncRoot

		/// <summary>
		/// The shared IT is the lock object for the dictionary and every view over it.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return _data;
			}
		}

		#endregion

		#region Values

		#region get

		public IObjectCollection Values
		{
			get
			{
				return GetValueList();
			}
		}

		#endregion

		#endregion

		#endregion

		#region Own methods

		#region ReadOnly

		/// <summary>
		/// Wraps the same storage, so the result reflects later changes made through collection;
		/// wrapping a Clone gives a fixed snapshot instead.
		/// </summary>
		public static StringObjectDictionary ReadOnly(StringObjectDictionary collection)
		{
			if (collection == null)
				throw new ArgumentNullException(A.UA.L(245879));

			return new StringObjectDictionary.ReadOnlyStringObjectDictionary(collection._data);
		}

		#endregion

		#region Add(StringObjectPair)

		/// <summary>
		/// Appends without looking for an existing key and returns the new index; a full array
		/// grows first, e.g. 16 entries in 16 slots grow to 32 before slot 16 is written.
		/// </summary>
		public virtual int Add(StringObjectPair entry)
		{
			int index = _data._count;

			if (index == _data._keys.Length)
				_data.EnsureCapacity(index + 1);

			_data._keys[index] = entry.Key;
			_data._values[index] = entry.Value;
			// Post-increment returns the index just written and then counts it.
			return _data._count ++;
		}

		#endregion

		#region Add(string, object)

		/// <summary>
		/// This overload and the key-based lookups reject a null key; Add(StringObjectPair) does
		/// not check.
		/// </summary>
		public int Add(string key, object value)
		{
			if (key == null)
				throw new ArgumentNullException(A.UA.L(246968));

			return Add(new StringObjectPair(key, value));
		}

		#endregion

		#region System.Collections.IList.Add

		int System.Collections.IList.Add(object value)
		{
			return Add((StringObjectPair)value);
		}

		#endregion

		#region AddRange(StringObjectDictionary)

		/// <summary>
		/// Bulk-appends the other dictionary's used slots with two Array.Copy calls after at most
		/// one growth; 10 entries added to 10 entries in 16 slots need 20, which grows the arrays
		/// to 32.
		/// </summary>
		public virtual void AddRange(StringObjectDictionary collection)
		{
			if (collection == null)
				throw new ArgumentNullException(A.UA.L(245879));

			// Reads the count from the source storage directly, so a read-only wrapper works as a
			// source too.
			int cnt = collection._data._count;

			if (cnt == 0)
				return;

			int index = _data._count;

			if (index + cnt > _data._keys.Length)
				_data.EnsureCapacity(index + cnt);

			Array.Copy(collection._data._keys, 0, _data._keys, index, cnt);
			Array.Copy(collection._data._values, 0, _data._values, index, cnt);

			_data._count += cnt;
		}

		#endregion

		#region AddRange(StringObjectPair[])

		/// <summary>
		/// Same growth rule as the other overload, then writes key and value of each pair into the
		/// slots after the current count.
		/// </summary>
		public virtual void AddRange(StringObjectPair[] array)
		{
			if (array == null)
				throw new ArgumentNullException(A.UA.L(245876));

			int cnt = array.Length;

			if (cnt == 0)
				return;

			int index = _data._count;

			if (index + cnt > _data._keys.Length)
				_data.EnsureCapacity(index + cnt);

			string[] currentkeys = _data._keys;
			object[] currentvalues = _data._values;

			for (int i = 0; i < cnt; ++ i)
			{
				currentkeys[index + i] = array[i].Key;
				currentvalues[index + i] = array[i].Value;
			}

			// The count is raised only after all slots are written.
			_data._count += cnt;
		}

		#endregion

		#region Clear

		/// <summary>
		/// Nulls only the used slots, releasing their references, and keeps the capacity; an empty
		/// dictionary returns at once.
		/// </summary>
		public virtual void Clear()
		{
			if (_data._count == 0)
				return;

			Array.Clear(_data._keys, 0, _data._count);
			Array.Clear(_data._values, 0, _data._count);

			_data._count = 0;
		}

		#endregion

		#region Clone

		/// <summary>
		/// New dictionary with capacity equal to Count and arrays of its own; keys and value
		/// references are copied, not the value objects.
		/// </summary>
		public virtual object Clone()
		{
			StringObjectDictionary clone = new StringObjectDictionary(_data._count);
			Array.Copy(_data._keys, clone._data._keys, _data._count);
			Array.Copy(_data._values, clone._data._values, _data._count);
			clone._data._count = _data._count;
			return clone;
		}

		#endregion

		#region Contains

		/// <summary>
		/// Matches key and value together through IndexOf.
		/// </summary>
		public bool Contains(StringObjectPair entry)
		{
			return 0 <= IndexOf(entry);
		}

		#endregion

		#region System.Collections.IList.Contains

		bool System.Collections.IList.Contains(object value)
		{
			return Contains((StringObjectPair)value);
		}

		#endregion

		#region ContainsKey

		/// <summary>
		/// Key-only search that accepts any value.
		/// </summary>
		public bool ContainsKey(string key)
		{
			if (key == null)
				throw new ArgumentNullException(A.UA.L(246968));

			return 0 <= _data.IndexOfKey(key);
		}

		#endregion

		#region ContainsValue

		public bool ContainsValue(object value)
		{
			return 0 <= _data.IndexOfValue(value);
		}

		#endregion

		#region CopyTo

		/// <summary>
		/// Routes through the explicit ICollection.CopyTo, so validation and pair creation happen
		/// in one place.
		/// </summary>
		public void CopyTo(StringObjectPair[] array, int arrayIndex)
		{
			((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
		}

		#endregion

		#region System.Collections.ICollection.CopyTo

		/// <summary>
		/// After IT.CopyTo validates, each entry becomes a new StringObjectPair stored with
		/// SetValue, so the destination may be any one-dimensional array whose element type accepts
		/// a StringObjectPair.
		/// </summary>
		void System.Collections.ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.CopyTo(array, arrayIndex);
			int count = _data._count;
			string[] currentkeys = _data._keys;
			object[] currentvalues = _data._values;

			for (int i = 0; i < count; ++ i)
				array.SetValue(new StringObjectPair(currentkeys[i], currentvalues[i]), arrayIndex + i);
		}

		#endregion

		#region Equals

		/// <summary>
		/// Null compares unequal; otherwise IT.Equals compares position by position.
		/// </summary>
		public bool Equals(StringObjectDictionary collection)
		{
			if (collection == null)
				return false;

			return _data.Equals(collection._data);
		}

		#endregion

		#region GetByIndex

		public object GetByIndex(int index)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246966));

			if (index >= _data._count)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(115280));

			return _data._values[index];
		}

		#endregion

		#region GetByKey

		/// <summary>
		/// Returns the value of the first entry with this key, or null when none exists, so a
		/// stored null and a missing key look alike; ContainsKey tells them apart.
		/// </summary>
		public object GetByKey(string key)
		{
			if (key == null)
				throw new ArgumentNullException(A.UA.L(246968));

			int index = _data.IndexOfKey(key);

			if (0 <= index)
				return _data._values[index];
			else
				return null;
		}

		#endregion

		#region GetEnumerator

		/// <summary>
		/// The enumerator reads live storage; adding or removing during a foreach makes the next
		/// MoveNext throw.
		/// </summary>
		public IStringObjectEnumerator GetEnumerator()
		{
			return new StringObjectDictionary.Enumerator(_data);
		}

		#endregion

		#region System.Collections.IEnumerable.GetEnumerator

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return (System.Collections.IEnumerator)GetEnumerator();
		}

		#endregion

		#region GetKey

		public string GetKey(int index)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246966));

			if (index >= _data._count)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(115280));

			return _data._keys[index];
		}

		#endregion

		#region GetKeyList

		/// <summary>
		/// Creates the key view once per IT and stores it there, so the dictionary and any
		/// read-only wrapper of it return the same instance.
		/// </summary>
		public IStringList GetKeyList()
		{
			if (_data.keyList == null)
				_data.keyList = new StringObjectDictionary.KeyList(_data);

			return _data.keyList;
		}

		#endregion

		#region GetValueList

		/// <summary>
		/// Creates and caches the value view once per IT, as GetKeyList does for keys.
		/// </summary>
		public IObjectList GetValueList()
		{
			if (_data.valueList == null)
				_data.valueList = new StringObjectDictionary.ValueList(_data);

			return _data.valueList;
		}

		#endregion

		#region IndexOf

		/// <summary>
		/// Finds the first index where key and value both match; keys compare with the static
		/// string.Equals, which accepts nulls, and values with Equals on the stored value, where
		/// null matches only null.
		/// </summary>
		public int IndexOf(StringObjectPair entry)
		{
			int index = _data._count;
			string[] currentkeys = _data._keys;
			object[] currentvalues = _data._values;

			for (int i = 0; i < index; i ++)
			{
				if (string.Equals(currentkeys[i], entry.Key))
				{
					if (currentvalues[i] == null)
					{
						if (entry.Value == null)
							return i;
					}
					else
					if (currentvalues[i].Equals(entry.Value))
						return i;
				}
			}

			return -1;
		}

		#endregion

		#region System.Collections.IList.IndexOf

		int System.Collections.IList.IndexOf(object value)
		{
			return IndexOf((StringObjectPair)value);
		}

		#endregion

		#region IndexOfKey

		public int IndexOfKey(string key)
		{
			if (key == null)
				throw new ArgumentNullException(A.UA.L(246968));

			return _data.IndexOfKey(key);
		}

		#endregion

		#region IndexOfValue

		public int IndexOfValue(object value)
		{
			return _data.IndexOfValue(value);
		}

		#endregion

		#region Insert

		/// <summary>
		/// index may equal Count, which appends; every entry from index onward moves up one slot.
		/// With 3 entries, inserting at 1 moves slots 1 and 2 to 2 and 3, then writes slot 1.
		/// </summary>
		public virtual void Insert(int index, StringObjectPair entry)
		{
			int size = _data._count;

			if (index < 0)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246966));

			if (index > size)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246930));

			// Growth comes before the array references are read below, since EnsureCapacity
			// replaces the arrays.
			if (size == _data._keys.Length)
				_data.EnsureCapacity(size + 1);

			string[] currentkeys = _data._keys;
			object[] currentvalues = _data._values;

			if (index < size)
			{
				Array.Copy(currentkeys, index, currentkeys, index + 1, size - index);
				Array.Copy(currentvalues, index, currentvalues, index + 1, size - index);
			}

			currentkeys[index] = entry.Key;
			currentvalues[index] = entry.Value;

			_data._count ++;
		}

		#endregion

		#region System.Collections.IList.Insert

		void System.Collections.IList.Insert(int index, object value)
		{
			Insert(index, (StringObjectPair)value);
		}

		#endregion

		#region Remove

		/// <summary>
		/// Removes only the first entry equal in both key and value; no match is ignored without an
		/// exception.
		/// </summary>
		public void Remove(StringObjectPair entry)
		{
			int index = IndexOf(entry);

			if (0 <= index)
				RemoveAt(index);
		}

		#endregion

		#region System.Collections.IList.Remove

		void System.Collections.IList.Remove(object value)
		{
			Remove((StringObjectPair)value);
		}

		#endregion

		#region RemoveAt

		/// <summary>
		/// Shifts the tail down one slot and nulls the freed last slot. With 4 entries, removing
		/// index 1 moves slots 2 and 3 to 1 and 2 and clears slot 3.
		/// </summary>
		public virtual void RemoveAt(int index)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246966));

			if (index >= _data._count)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(115280));

			// The count drops before the copy, so size is both the new count and the index of the
			// slot left over.
			int size = -- _data._count;
			string[] currentkeys = _data._keys;
			object[] currentvalues = _data._values;

			if (index < size)
			{
				Array.Copy(currentkeys, index + 1, currentkeys, index, size - index);
				Array.Copy(currentvalues, index + 1, currentvalues, index, size - index);
			}

			currentkeys[size] = null;
			currentvalues[size] = null;
		}

		#endregion

		#region SetByIndex

		/// <summary>
		/// Replaces only the value; key and position stay, and enumerators do not notice because
		/// the count is unchanged.
		/// </summary>
		public virtual void SetByIndex(int index, object value)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(246966));

			if (index >= _data._count)
				throw new ArgumentOutOfRangeException(A.UA.L(104042), index, A.UA.L(115280));

			_data._values[index] = value;
		}

		#endregion

		#region SetByKey

		/// <summary>
		/// Updates the first entry with this key and returns its index, or appends a new entry and
		/// returns the index Add reports.
		/// </summary>
		public virtual int SetByKey(string key, object value)
		{
			if (key == null)
				throw new ArgumentNullException(A.UA.L(246968));

			int index = _data.IndexOfKey(key);

			if (0 <= index)
			{
				_data._values[index] = value;
				return index;
			}

			return Add(key, value);
		}

		#endregion

		#region ToArray

		/// <summary>
		/// Snapshot of the entries in position order, sized exactly to Count; later changes to the
		/// dictionary do not reach it.
		/// </summary>
		public StringObjectPair[] ToArray()
		{
			int count = _data._count;
			StringObjectPair[] array = new StringObjectPair[count];
			string[] keys = _data._keys;
			object[] values = _data._values;

			for (int i = 0; i < count; ++ i)
				array[i] = new StringObjectPair(keys[i], values[i]);

			return array;
		}

		#endregion

		#region TrimToSize

		/// <summary>
		/// Shrinks capacity to Count; an empty dictionary ends at DEFAULT_CAPACITY, because
		/// SetCapacity(0) allocates that size.
		/// </summary>
		public virtual void TrimToSize()
		{
			_data.SetCapacity(_data._count);
		}

		#endregion

		#region CreateTypeList

		/// <summary>
		/// Builds a new TypeList from the keys of each TypeStringDictionary stored as a value under
		/// a non-null key, in entry order; other values are skipped.
		/// </summary>
		public TypeList CreateTypeList()
		{
			// get the list
			//
			TypeList typeList = new TypeList();

			// go through all entries
			//
			foreach (StringObjectPair pair in this)
			{
				if (pair.Key != null)
				{
					if (pair.Value != null)
					{
						TypeStringDictionary tsd = pair.Value as TypeStringDictionary;

						if (tsd != null)
						{
							// Each inner key goes to TypeList.Add in the inner dictionary's
							// enumeration order.
							foreach (TypeStringPair p in tsd)
							{
								int index = typeList.Add( p.Key );
							}
						}
					}
				}
			}

			// return the results
			//
			return typeList;
		}

		#endregion

		#region FillTypeList

		/// <summary>
		/// Same walk as CreateTypeList but adds into the caller's list; a null list makes it return
		/// without doing anything.
		/// </summary>
		public void FillTypeList(TypeList typeList)
		{
			// if no type list...
			//
			if (typeList == null) return;

			// go through all entries
			//
			foreach (StringObjectPair pair in this)
			{
				// if key...
				//
				if (pair.Key != null)
				{
					// if value...
					//
					if (pair.Value != null)
					{
						// if dictionary...
						//
						TypeStringDictionary tsd = pair.Value as TypeStringDictionary;

						// if type string dictionary...
						//
						if (tsd != null)
						{
							// for all
							//
							foreach (TypeStringPair p in tsd)
							{
								// add type to list
								//
								int index = typeList.Add( p.Key );
							}
						}
					}
				}
			}
		}

		#endregion

		#endregion

		#region Members

		/// <summary>
		/// The single storage object behind this dictionary; it is readonly, so capacity changes
		/// replace the arrays inside it rather than the IT itself.
		/// </summary>
		[NotObfuscate]
		private readonly IT		_data;

		#endregion
	}
}
