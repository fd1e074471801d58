/*
 * Keeps IMaterial references in a growable array and offers list operations on them: add, insert,
 * remove, search, sort, reverse, copy, and lookup by name or GUID. All state lives in a nested
 * Data object that holds the array, the live count and a uniqueness flag. The list, its read-only
 * wrappers and its enumerators each hold a reference to the same Data, so a change made through
 * one is seen by the others. When the uniqueness flag is set, Add, Insert, AddRange and the
 * indexer setter check by reference equality and throw before changing anything. The non-generic
 * IList members cast their object arguments to IMaterial and forward to the typed methods.
 */
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using NineRays.Obfuscator;
using System;
using System.Collections;

namespace Brivelin.MeltaBex.Collections
{
	/// <summary>
	/// Implements the <see cref="IMaterialList"/> interface using an array whose size is dynamically
	/// increased as required.
	/// </summary>
	[Serializable]
	public class MaterialList : IMaterialList, IList
    {
        #region Fields

        /// <summary>
        /// The only state of the list. Read-only wrappers made by ReadOnly share this same instance
        /// rather than a copy.
        /// </summary>
        [NotObfuscate] private readonly Data _data;

        #endregion

        #region Class Data setup

        /// <summary>
        /// Holds the backing array, the live count and the uniqueness flag in one object. A wrapper
        /// or enumerator that references it sees every later change made through the owning list.
        /// </summary>
        [Serializable]
        [NotObfuscate] sealed class Data
        {
            #region Attributes

            /// <summary>
            /// Used when the array first grows from length 0, and when SetCapacity is asked for 0.
            /// </summary>
            [NotObfuscate] public const int DefaultCapacity = 16;

            /// <summary>
            /// The array length is the capacity. Slots at index Count and above are kept null by
            /// Clear, RemoveAt and RemoveRange, so removed elements are not held by the array.
            /// </summary>
            [NotObfuscate] public IMaterial[] Items;
            /// <summary>
            /// The number of live elements, which sit in Items[0] through Items[Count - 1].
            /// </summary>
            [NotObfuscate] public int Count;
            /// <summary>
            /// When true, an element already in the list (the same reference) cannot be added
            /// again. Toggling the flag goes through MaterialList.IsUnique, which first checks the
            /// existing elements.
            /// </summary>
            [NotObfuscate] public bool IsUnique;

            #endregion Attributes

            #region Methods

            /// <summary>
            /// Runs the argument checks for ICollection.CopyTo before Array.Copy runs. The early
            /// return lets an empty list copy into an empty array at index 0; without it, the
            /// arrayIndex &gt;= array.Length check would reject that case. Example: with Count 3,
            /// copying into an array of length 5 at index 3 fails, because 3 &gt; 5 - 3.
            /// </summary>
            public void Validate(Array array, int arrayIndex)
            {
                if (array == null)
                    throw new BaseArgumentNullException(Resources.S243896_array);
                if (array.Rank > 1)
                    throw new ArgumentException(Resources.S250221_array, Resources.S243896_array);
                if (arrayIndex == 0 && Count == 0)
                    return;
                if (arrayIndex < 0)
                    throw new BaseArgumentOutOfRangeException(Resources.S250294_arrayIndex, arrayIndex,
                                                               Resources.S243907_CannotBeNegative);
                if (arrayIndex >= array.Length)
                    throw new ArgumentException(Resources.S250315_arrayIndexNotFromArray,
                                                Resources.S250294_arrayIndex);

                if (Count > array.Length - arrayIndex)
                    throw new ArgumentException(Resources.S250396_numberOfElementsExceedsArrayBounds,
                                                Resources.S243896_array);
            }

            /// <summary>
            /// Doubles the capacity, or starts at DefaultCapacity from an empty array, but never
            /// goes below the amount asked for. Example: length 16 with 17 needed gives 32. Length
            /// 16 with 50 needed doubles to 32, which is too small, so 50 is used.
            /// </summary>
            public void EnsureMinimumCapacity(int minimum)
            {
                int newCapacity = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;
                if (newCapacity < minimum)
                    newCapacity = minimum;
                SetCapacity(newCapacity);
            }

            /// <summary>
            /// Reallocates the array and copies only the live elements. Callers must not pass a
            /// value below Count, or the copy would overrun the new array. A request for 0 gives a
            /// fresh DefaultCapacity array rather than an empty one, so TrimToSize on an empty list
            /// leaves 16 slots.
            /// </summary>
            public void SetCapacity(int value)
            {
                if (value == Items.Length)
                    return;
                if (value == 0)
                {
                    Items = new IMaterial[DefaultCapacity];
                    return;
                }
                IMaterial[] newItems = new IMaterial[value];
                Array.Copy(Items, 0, newItems, 0, Count);
                Items = newItems;
            }

            #endregion Methods
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Lets ReadOnly and the read-only wrapper's Clone build a list over an existing Data
        /// object without copying it.
        /// </summary>
        private MaterialList(Data data)
        {
            _data = data;
        }

        public MaterialList()
        {
            _data = new Data {Items = new IMaterial[Data.DefaultCapacity]};
        }

        /// <summary>
        /// A capacity of 0 is allowed. The first Add then grows the array to DefaultCapacity
        /// through EnsureMinimumCapacity.
        /// </summary>
        public MaterialList(int capacity)
        {
            if (capacity < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S244386_capacity, capacity,
                                                           Resources.S243907_CannotBeNegative);
            _data = new Data {Items = new IMaterial[capacity]};
        }

        /// <summary>
        /// Sizes the array to the source's Count and copies its live elements. The new list starts
        /// with IsUnique false, so AddRange does no duplicate check here.
        /// </summary>
        public MaterialList(MaterialList collection)
        {
            if (collection == null)
                throw new BaseArgumentNullException(Resources.S243875_collection);
            _data = new Data {Items = new IMaterial[collection.Count]};
            AddRange(collection._data.Items, collection.Count);
        }

        /// <summary>
        /// Copies all of the array's entries, null ones included, into a new array of exactly the
        /// same length.
        /// </summary>
        public MaterialList(IMaterial[] array)
        {
            if (array == null)
                throw new BaseArgumentNullException(Resources.S243896_array);
            _data = new Data {Items = new IMaterial[array.Length]};
            AddRange(array, array.Length);
        }

        #endregion

        #region Properties

        public virtual int Capacity
        {
            get { return _data.Items.Length; }
            // Rejects values below Count so that SetCapacity never truncates live elements.
            // Setting the current length is a no-op inside SetCapacity.
            set
            {
                if (value < _data.Count)
                    throw new BaseArgumentOutOfRangeException(Resources.S243353_value, value,
                                                               Resources.S243370_CannotBeLessThanNumberOfElements);
                _data.SetCapacity(value);
            }
        }

        public int Count
        {
            get { return _data.Count; }
        }

        public virtual bool IsFixedSize
        {
            get { return false; }
        }

        public virtual bool IsReadOnly
        {
            get { return false; }
        }

        public bool IsSynchronized
        {
            get { return false; }
        }

        public virtual bool IsUnique
        {
            get { return _data.IsUnique; }
            // The existing elements are checked before the flag is set. If a duplicate is found,
            // the exception leaves IsUnique false and the list unchanged. Clearing the flag needs
            // no check.
            set
            {
                if (value == _data.IsUnique)
                    return;
                if (value)
                    EnsureUniqueElements();
                _data.IsUnique = value;
            }
        }

        public virtual IMaterial this[int index]
        {
            get
            {
                if (index < 0)
                    throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                               Resources.S245371_LessThanZero);
                if (index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                               Resources.S245480_EqualOrGreaterThanCount);
                return _data.Items[index];
            }
            // Passing the target index lets a slot be set again to the element it already holds in
            // unique mode. Placing that element in any other slot throws.
            set
            {
                if (index < 0)
                    throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                               Resources.S245599_LessThanZero);
                if (index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                               Resources.S245708_EqualOrGreaterThanCount);
                if (_data.IsUnique) 
                    EnsureUnique(value, index);
                _data.Items[index] = value;
            }
        }

        object IList.this[int index]
        {
            get { return this[index]; }
            set { this[index] = (IMaterial)value; }
        }

        /// <summary>
        /// Returns the shared Data, so a list and its read-only wrappers lock on the same object.
        /// </summary>
        public object SyncRoot => _data;

        #endregion

        #region IMaterialList Methods


        /// <summary>
        /// Grows only when the array is full, then writes at the old Count. The post-increment
        /// returns that old Count, which is the new element's index. Example: with Count 3 and
        /// capacity 16, the element goes to slot 3, the method returns 3, and Count becomes 4.
        /// </summary>
        public virtual int Add(IMaterial value)
        {
            if (_data.IsUnique) 
                EnsureUnique(value);
            int index = _data.Count;
            if (index == _data.Items.Length)
                _data.EnsureMinimumCapacity(index + 1);
            _data.Items[index] = value;
            return _data.Count++;
        }

        int IList.Add(object item)
        {
            return Add((IMaterial)item);
        }

        /// <summary>
        /// Passes the source's Count so that only live elements are read, not the unused tail of
        /// its array.
        /// </summary>
        public virtual void AddRange(MaterialList collection)
        {
            if (collection==null)
                throw new BaseArgumentNullException(Resources.S243875_collection);
            AddRange(collection._data.Items, collection.Count);
        }

        
        public virtual void AddRange(IMaterial[] array)
        {
            if (array == null)
                throw new BaseArgumentNullException(Resources.S243896_array);
            AddRange(array, array.Length);
        }


        public int BinarySearch(IMaterial value, IComparer comparer)
        {
            return BinarySearch(0, _data.Count, value, comparer);
        }


        /// <summary>
        /// The range must lie within the live elements. The result follows Array.BinarySearch: the
        /// index if found, or otherwise the bitwise complement of the insertion point. The range
        /// must already be sorted by the same comparer.
        /// </summary>
        public int BinarySearch(int index, int count, IMaterial value, IComparer comparer)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                           Resources.S243907_CannotBeNegative);
            if (count < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S243964_count, count,
                                                           Resources.S243907_CannotBeNegative);
            if (index + count > _data.Count)
                throw new ArgumentException(Resources.S243975_ValueNotInCollection);
            return Array.BinarySearch(_data.Items, index, count, value, comparer);
        }


        /// <summary>
        /// Nulls the live slots so the array no longer holds the elements, but keeps the current
        /// capacity.
        /// </summary>
        public virtual void Clear()
        {
            if (_data.Count == 0)
                return;
            Array.Clear(_data.Items, 0, _data.Count);
            _data.Count = 0;
        }


        /// <summary>
        /// Makes a shallow copy: the same element references, the same IsUnique flag, and a
        /// capacity equal to Count.
        /// </summary>
        public virtual object Clone()
        {
            MaterialList newList = new MaterialList(_data.Count);
            Array.Copy(_data.Items, 0, newList._data.Items, 0, _data.Count);
            newList._data.Count = _data.Count;
            newList._data.IsUnique = _data.IsUnique;
            return newList;
        }

        public bool Contains(IMaterial value)
        {
            return IndexOf(value) >= 0;
        }

        bool IList.Contains(object item)
        {
            return Contains((IMaterial)item);
        }

        /**
         * A custom clone that attempts to clone each element
         */
        public MaterialList Copy()
        {
            int count = _data.Count;
            MaterialList newList = new MaterialList(count);
            IMaterial[] items = _data.Items;
            IMaterial[] newItems = newList._data.Items;
            for (int i = 0; i < count; i++)
                if (items[i] != null)
                    newItems[i] = (IMaterial)((ICloneable)items[i]).Clone();
            newList._data.Count = count;
            return newList;
        }

        public void CopyTo(IMaterial[] array)
        {
            ((ICollection) this).CopyTo(array, 0);
        }

        public void CopyTo(IMaterial[] array, int arrayIndex)
        {
            ((ICollection) this).CopyTo(array, arrayIndex);
        }

        /// <summary>
        /// Both typed CopyTo overloads route through here so that Validate runs before any copying.
        /// </summary>
        void ICollection.CopyTo(Array array, int arrayIndex)
        {
            _data.Validate(array, arrayIndex);
            Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
        }


        public IMaterialEnumerator GetEnumerator()
        {
            return new Enumerator(_data);
        }

        /// <summary>
        /// The cast succeeds because Enumerator implements both IMaterialEnumerator and
        /// IEnumerator.
        /// </summary>
        IEnumerator IEnumerable.GetEnumerator()
        {
            return (IEnumerator) GetEnumerator();
        }


        /// <summary>
        /// Compares with == on the interface type, which is reference equality. The null branch
        /// finds the first null slot among the live elements. Returns -1 when there is no match.
        /// </summary>
        public int IndexOf(IMaterial value)
        {
            int count = _data.Count;
            IMaterial[] items = _data.Items;
            if (value == null)
            {
                for (int i = 0; i < count; i++)
                    if (items[i] == null)
                        return i;
                return -1;
            }
            for (int i = 0; i < count; i++)
                if (value == items[i])
                    return i;
            return -1;
        }

        int IList.IndexOf(object item)
        {
            return IndexOf((IMaterial)item);
        }

        
        /// <summary>
        /// An index equal to Count appends. The array grows before the shift so there is room for
        /// the moved tail. Example: with Count 4 and index 1, slots 1 to 3 move to 2 to 4, the
        /// value goes into slot 1, and Count becomes 5.
        /// </summary>
        public virtual void Insert(int index, IMaterial value)
        {
            int count = _data.Count;
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                           Resources.S243907_CannotBeNegative);
            if (index > count)
                throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                           Resources.S244062_GreaterThanCount);
            if (_data.IsUnique) 
                EnsureUnique(value);
            if (count == _data.Items.Length)
                _data.EnsureMinimumCapacity(count + 1);
            if (index < count)
                Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
            _data.Items[index] = value;
            _data.Count++;
        }

        void IList.Insert(int index, object item)
        {
            Insert(index, (IMaterial)item);
        }


        /// <summary>
        /// Wraps the source's Data instead of copying it, so later changes made through the source
        /// list are visible through the wrapper, while the wrapper's own mutators throw.
        /// </summary>
        public static MaterialList ReadOnly(MaterialList collection)
        {
            if (collection == null)
                throw new BaseArgumentNullException(Resources.S243875_collection);
            return new ReadOnlyMaterialList(collection._data);
        }

        /// <summary>
        /// Removes only the first reference-equal match and does nothing when the value is absent.
        /// Because it calls the virtual RemoveAt, on a read-only wrapper it throws only when the
        /// value is found.
        /// </summary>
        public void Remove(IMaterial value)
        {
            int index = IndexOf(value);
            if (index >= 0)
                RemoveAt(index);
        }

        void IList.Remove(object item)
        {
            Remove((IMaterial)item);
        }


        /// <summary>
        /// Decrements Count first, so the new Count is also the index of the old last slot. That
        /// slot is nulled after the tail shifts left by one. Example: with Count 5 and index 1,
        /// slots 2 to 4 move to 1 to 3 and slot 4 is cleared.
        /// </summary>
        public virtual void RemoveAt(int index)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                           Resources.S243907_CannotBeNegative);
            if (index >= _data.Count)
                throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                           Resources.S244121_EqualOrGreaterThanCount);

            int count, lastIndex;
            IMaterial[] items;
            count = --_data.Count;
            lastIndex = count;

            items = _data.Items;
            if (index < lastIndex)
                Array.Copy(items, index + 1, items, index, lastIndex - index);
            items[lastIndex] = null;
        }


        /// <summary>
        /// Example: with Count 10, index 2 and count 3, Count becomes 7, the elements in slots 5 to
        /// 9 move to 2 to 6, and slots 7 to 9 are cleared. When the range reaches the end, no shift
        /// is needed and only the clear runs.
        /// </summary>
        public virtual void RemoveRange(int index, int count)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                           Resources.S243907_CannotBeNegative);
            if (count < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S243964_count, count,
                                                           Resources.S243907_CannotBeNegative);
            if (index + count > _data.Count)
                throw new ArgumentException(Resources.S243975_ValueNotInCollection);

            if (count == 0)
                return;

            _data.Count -= count;
            if (index < _data.Count)
            {
                Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
            }
            Array.Clear(_data.Items, _data.Count, count);
        }


        public virtual void Reverse()
        {
            if (_data.Count > 1)
            {
                Array.Reverse(_data.Items, 0, _data.Count);
            }
        }


        public virtual void Reverse(int index, int count)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                           Resources.S243907_CannotBeNegative);
            if (count < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S243964_count, count,
                                                           Resources.S243907_CannotBeNegative);
            if (index + count > _data.Count)
                throw new ArgumentException(Resources.S243975_ValueNotInCollection);

            if (count > 1 && _data.Count > 1)
            {
                Array.Reverse(_data.Items, index, count);
            }
        }


        /// <summary>
        /// Without a comparer, Array.Sort relies on the elements' own IComparable implementation
        /// and throws InvalidOperationException if the elements cannot be compared.
        /// </summary>
        public virtual void Sort()
        {
            if (_data.Count > 1)
            {
                Array.Sort(_data.Items, 0, _data.Count);
            }
        }


        public virtual void Sort(IComparer comparer)
        {
            if (_data.Count > 1)
            {
                Array.Sort(_data.Items, 0, _data.Count, comparer);
            }
        }


        public virtual void Sort(int index, int count, IComparer comparer)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S241590_index, index,
                                                           Resources.S243907_CannotBeNegative);
            if (count < 0)
                throw new BaseArgumentOutOfRangeException(Resources.S243964_count, count,
                                                           Resources.S243907_CannotBeNegative);
            if (index + count > _data.Count)
                throw new ArgumentException(Resources.S243975_ValueNotInCollection);

            if (count > 1 && _data.Count > 1)
            {
                Array.Sort(_data.Items, index, count, comparer);
            }
        }


        /// <summary>
        /// Returns a new array of exactly Count length, holding the same element references.
        /// </summary>
        public IMaterial[] ToArray()
        {
            IMaterial[] array = new IMaterial[_data.Count];
            Array.Copy(_data.Items, array, _data.Count);
            return array;
        }


        /// <summary>
        /// Shrinks the array to Count. An empty list gets a DefaultCapacity array instead, because
        /// of how SetCapacity treats 0.
        /// </summary>
        public virtual void TrimToSize()
        {
            _data.SetCapacity(_data.Count);
        }

        #endregion

        #region Find

        /// <summary>
        /// Returns the first live element whose Name matches, ignoring case, by the current
        /// culture's rules. Null slots are skipped. Returns null when nothing matches.
        /// </summary>
        public IMaterial FindMaterial(string materialName)
        {
            int count = _data.Count;
            IMaterial[] items = _data.Items;
            for (int i = 0; i < count; i++)
            {
                if(items[i]==null)
                    continue;
                if (string.Compare(items[i].Name, materialName, true) == 0)
                    return items[i];
            }
            return null;
        }

        /// <summary>
        /// Returns the first live element whose GUID equals the one given. Null slots are skipped,
        /// and null is returned when nothing matches.
        /// </summary>
        public IMaterial FindMaterial(Guid materialGuid)
        {
            int count = _data.Count;
            IMaterial[] items = _data.Items;
            for (int i = 0; i < count; i++)
            {
                if(items[i]==null)
                    continue;
                if (items[i].GUID == materialGuid)
                    return items[i];
            }
            return null;
        }

        #endregion

        #region List dispose

        /// <summary>
        /// Releases each element's hold before emptying the list: it clears LockDispose and takes
        /// one off ReferenceCount. The loop only changes element properties, not Count, so the
        /// enumerator does not throw during it.
        /// </summary>
        public void ClearAndDispose()
        {
            foreach (IMaterial reference in this)
            {
                reference.LockDispose = false;
                reference.ReferenceCount -= 1;
            }
            Clear();
        }

        #endregion Dispose

        #region Private helpers

        /// <summary>
        /// In unique mode, every incoming element is checked against the current list and against
        /// the earlier entries of the same array before anything is copied. A failure therefore
        /// leaves the list unchanged. Growth happens once, for the whole batch.
        /// </summary>
        private void AddRange(IMaterial[] array, int count)
        {
            if (count == 0)
                return;
            if (_data.IsUnique)
            {
                for (int i = 0; i < count; i++)
                {
                    EnsureUnique(array[i]);
                    for (int j = 0; j < i; j++)
                        if (array[i] == array[j])
                            throw new NotSupportedException(Resources.S244279_ElementAlreadyInList);
                }
            }
            if (_data.Count + count > _data.Items.Length)
                _data.EnsureMinimumCapacity(_data.Count + count);
            Array.Copy(array, 0, _data.Items, _data.Count, count);
            _data.Count += count;
        }

        /// <summary>
        /// Walks from the end. IndexOf returns the first occurrence, so a result below i means an
        /// equal reference sits earlier in the list. Index 0 is skipped because nothing comes
        /// before it.
        /// </summary>
        private void EnsureUniqueElements()
        {
            IMaterial[] items = _data.Items;
            for (int i = _data.Count - 1; i > 0; i--)
            {
                if (IndexOf(items[i]) < i)
                    throw new InvalidOperationException(Resources.S244188_DuplicateElements);
            }
        }

        private void EnsureUnique(IMaterial value)
        {
            if (IndexOf(value) >= 0)
                throw new NotSupportedException(Resources.S244279_ElementAlreadyInList);
        }

        /// <summary>
        /// Throws only when the value is found somewhere other than the slot being overwritten.
        /// </summary>
        private void EnsureUnique(IMaterial value, int index)
        {
            int existing = IndexOf(value);
            if (existing >= 0 && existing != index)
                throw new NotSupportedException(Resources.S244279_ElementAlreadyInList);
        }

        #endregion Private helpers

        #region Default ReadOnlyMaterialList list

        /**
         * The implementation of the default read-only material list 
         * Decorator pattern: same as Collection.ReadOnly
         */
 
        private sealed class ReadOnlyMaterialList : MaterialList
        {
            /// <summary>
            /// Shares the given Data. Every mutating virtual member is overridden below to throw
            /// NotSupportedException, while reads pass through to the base class.
            /// </summary>
            public ReadOnlyMaterialList(Data data) : base(data)
            {
            }

            public override int Add(IMaterial value)
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override void AddRange(MaterialList collection)
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override void AddRange(IMaterial[] array)
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override int Capacity
            {
                get { return base.Capacity; }
                set { throw new NotSupportedException(Resources.S250695_ReadOnly); }
            }

            public override void Clear()
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            /// <summary>
            /// base.Clone builds a plain MaterialList over a new array. Wrapping its Data gives a
            /// read-only list that no longer tracks the original.
            /// </summary>
            public override object Clone()
            {
                return new ReadOnlyMaterialList(((MaterialList) base.Clone())._data);
            }

            public override bool IsFixedSize
            {
                get { return true; }
            }

            public override bool IsReadOnly
            {
                get { return true; }
            }

            public override bool IsUnique
            {
                get { return base.IsUnique; }
                set { throw new NotSupportedException(Resources.S250695_ReadOnly); }
            }

            public override void Insert(int index, IMaterial value)
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override IMaterial this[int index]
            {
                get { return base[index]; }
                set { throw new NotSupportedException(Resources.S250695_ReadOnly); }
            }

            public override void RemoveAt(int index)
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override void RemoveRange(int index, int count)
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override void Reverse()
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override void Reverse(int index, int count)
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override void Sort()
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override void Sort(IComparer comparer)
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override void Sort(int index, int count, IComparer comparer)
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }

            public override void TrimToSize()
            {
                throw new NotSupportedException(Resources.S250695_ReadOnly);
            }
        }

        #endregion Default ReadOnlyMaterialList list

        #region Enumerator

        /**
         * Enumerable to use to enumerate the entire list, like the darn 
         * normal .NET List<T> can do 
         */

        [Serializable]
        private sealed class Enumerator : IMaterialEnumerator, IEnumerator
        {
            #region Fields

            /// <summary>
            /// The same Data as the list, so Current reads whatever is in the live array at that
            /// moment.
            /// </summary>
            private readonly Data _data;
            /// <summary>
            /// A snapshot of Count, taken at creation and again on Reset. It is used to detect an
            /// add or remove made during enumeration.
            /// </summary>
            private int _count;
            private int _index;

            #endregion

            #region Constructors

            internal Enumerator(Data data)
            {
                _data = data;
                _count = data.Count;
                _index = -1;
            }

            #endregion

            #region Methods

            public IMaterial Current
            {
                get
                {
                    // Throws before the first MoveNext and after MoveNext has returned false,
                    // because _index is then -1 or at least Count.
                    if (_index < 0 || _index >= _data.Count)
                        throw new InvalidOperationException(Resources.S250503_ColListEnumOpCantHappen);
                    return _data.Items[_index];
                }
            }

            object IEnumerator.Current { get { return Current; } }

            /// <summary>
            /// Throws if Count has changed since the snapshot. Otherwise it advances, and returns
            /// false once the index reaches the snapshot count.
            /// </summary>
            public bool MoveNext()
            {
                if (_count != _data.Count)
                    throw new InvalidOperationException(Resources.S250588_ColEnumeratorCreationFailed);
                return ++_index < _count;
            }

            /// <summary>
            /// Takes a new snapshot of Count, so enumeration can restart after the list has been
            /// changed.
            /// </summary>
            public void Reset()
            {
                _count = _data.Count;
                _index = -1;
            }


            #endregion

        }

        #endregion Enumerator
    }
}
