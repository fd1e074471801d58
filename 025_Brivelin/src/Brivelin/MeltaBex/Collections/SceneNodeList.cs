using System;
using System.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using NineRays.Obfuscator;
using NineRays.Translator;

namespace Brivelin.MeltaBex.Collections
    {
    /// <summary>
    /// Represents a strongly typed collection of the <see cref="ISceneNode"/> instances.
    /// </summary>
    /// <see cref="ISceneNodeList"/>
    [Serializable]
    public class SceneNodeList : ISceneNodeList, IList
        {
        #region Data

        [Serializable]
        [NotObfuscate]
        private sealed class Data
            {
            [NotObfuscate]
            public const Int32 Capacity = 16;

            [NotObfuscate]
            public Int32 Count;

            [NotObfuscate]
            public Boolean IsUnique;

            [NotObfuscate]
            public ISceneNode[] Items;

            public Data()
                {
                }

            /// <summary>
            /// Validates parameters for <see cref="ICollection.CopyTo(Array,Int32)"/> method.
            /// </summary>
            /// <param name="array">
            /// The array to be validated.
            /// </param>
            /// <param name="index">
            /// A zero-based index in array at which copying begins.
            /// </param>
            public void Validate(
                Array array,
                Int32 index
                )
                {
                if (array == null)
                    throw new BaseArgumentNullException(
                        TXT.__(23518) //L "array"
                        );

                if (array.Rank > 1)
                    throw new ArgumentException(
                        TXT.__(23525), //L "Multi dimensional arrays are not supported."
                        TXT.__(23518) //L "array"
                        );

                // Copying an empty list to index 0 is accepted even when the destination array is
                // empty. Without this, the index >= Length check below would reject a zero-length
                // array.
                if (index == 0 && Count == 0)
                    return;

                if (index < 0)
                    throw new BaseArgumentOutOfRangeException(
                        TXT.__(23540), //L "index"
                        index,
                        TXT.__(23419) //L "Value is below zero."
                        );

                // An index equal to the array length is rejected here, even though it would be a
                // valid end position for an empty copy.
                if (index >= array.Length)
                    throw new ArgumentException(
                        TXT.__(23549), //L "Array is too small to fit the collection starting from the specified index."
                        TXT.__(23540) //L "index"
                        );

                // For example, with Count 3, array length 5 and index 3, only 2 slots remain, so
                // this throws.
                if (Count > array.Length - index)
                    throw new ArgumentException(
                        TXT.__(23432), //L "Destination array is not large enough."
                        TXT.__(23518) //L "array"
                        );
                }

            //------------------------------------------------------
            /// <summary>
            /// Reserves to accomodate specified number of items.
            /// </summary>
            /// <param name="capacity">
            /// The expected minimum number of items.
            /// </param>
            public void Reserve(
                Int32 capacity
                )
                {
                // Growth policy: an empty array jumps to 16 slots, otherwise the length doubles.
                // If doubling is still not enough, the requested minimum wins. For example, 16
                // becomes 32, and a request for 50 on 16 slots gives 50.
                var target = Items.Length == 0 ? 16 : Items.Length * 2;

                if (target < capacity)
                    target = capacity;

                ResizeTo(target);
                }

            /// <summary>
            /// Resizes the array of items to specified size.
            /// </summary>
            /// <param name="size">
            /// The desired size.
            /// </param>
            public void ResizeTo(Int32 size)
                {
                // Same length means no new array is allocated.
                if (size == Items.Length)
                    return;

                // A requested size of zero yields a fresh 16-slot array rather than an empty one.
                if (size == 0)
                    {
                    Items = new ISceneNode[16];
                    return;
                    }

                // Only the first Count items are carried over. The new size must be at least
                // Count, which the Capacity setter enforces.
                var data = new ISceneNode[size];
                Array.Copy(Items, data, Count);
                Items = data;
                }
            }

        #endregion
        #region Enumerator

        /// <summary>
        /// Fails fast on changes that alter Count. It keeps the Count seen at creation or Reset,
        /// and MoveNext compares it with the live Count. Replacing an item through the indexer does
        /// not change Count, so that kind of change is not detected.
        /// </summary>
        [Serializable]
        private sealed class Enumerator : ISceneNodeEnumerator, IEnumerator
            {
            /// <summary>
            /// The enumerator shares the list's Data, so it reads the live item array rather than a
            /// snapshot.
            /// </summary>
            private readonly Data _data;
            private Int32 _count;
            private Int32 _index;

            internal Enumerator(
                Data data
                )
                {
                _data = data;
                _count = data.Count;
                _index = -1;
                }

            public ISceneNode Current
                {
                get
                    {
                    // Reading Current before the first MoveNext, or after the last item, throws
                    // the same modification message.
                    if (_index < 0 || _index >= _data.Count)
                        throw new InvalidOperationException(
                            TXT.__(23563) //L "Collection has been modified. Enumerator is no longer valid."
                            );
                    return _data.Items[_index];
                    }
                }

            Object IEnumerator.Current
                {
                get
                    {
                    return Current;
                    }
                }

            public Boolean MoveNext()
                {
                if (_count != _data.Count)
                    throw new InvalidOperationException(
                        TXT.__(23647) //L "Collection has been modified. Enumerator is no longer valid."
                        );
                // The pre-increment moves to the next slot before comparing with the saved count.
                // Starting from -1, the first call lands on index 0.
                return ++_index < _count;
                }

            public void Reset()
                {
                // Reset takes a fresh count, so an enumerator can be reused after the list has
                // changed.
                _count = _data.Count;
                _index = -1;
                }
            }

        #endregion
        #region Fields

        /// <summary>
        /// All state lives in this one Data object, so a read-only wrapper and the enumerators can
        /// share it by reference.
        /// </summary>
        [NotObfuscate]
        private readonly Data _data;

        #endregion
        #region Constructors

        // use this for cloning and readonly
        private SceneNodeList(
            Data data
            )
            {
            _data = data;
            }

        /// <summary>
        /// Initializes a new instance of the <see cref="SceneNodeList"/>.
        /// </summary>
        public SceneNodeList()
            {
            _data = new Data
                {
                Items = new ISceneNode[Data.Capacity]
                };
            }

        /// <summary>
        /// Initializes a new instance of the <see cref="SceneNodeList"/> with initial specified capacity.
        /// </summary>
        /// <param name="capacity">
        /// The initial number of elements that the <b>SceneNodeList</b> instance can hold. 
        /// </param>
        /// <exception cref="BaseArgumentOutOfRangeException"><paramref name="capacity"/> is below zero.</exception>
        public SceneNodeList(
            Int32 capacity
            )
            {
            // A capacity of zero is allowed and gives an empty array. The first Add then grows it
            // to 16 slots.
            if (capacity < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(23676), //L "capacity"
                    capacity,
                    TXT.__(23419) //L "Value is below zero."
                    );

            _data = new Data
                {
                Items = new ISceneNode[capacity]
                };
            }

        /// <summary>
        /// Initializes a new instance of the <see cref="SceneNodeList"/> from another <see cref="SceneNodeList"/>.
        /// </summary>
        /// <param name="collection">
        /// The <see cref="SceneNodeList"/> whose elements are copied to the new collection.
        /// </param>
        /// <exception cref="BaseArgumentNullException"><paramref name="collection"/> is <see langword="null"/>.</exception>
        public SceneNodeList(
            SceneNodeList collection
            )
            {
            if (collection == null)
                throw new BaseArgumentNullException(
                    TXT.__(23713) //L "collection"
                    );

            // The array is sized exactly to the source Count, so the Reserve call below never
            // needs to grow it.
            _data = new Data
                {
                Items = new ISceneNode[collection.Count]
                };

            // IsUnique is false on a new Data, so no duplicate check runs while the items are
            // copied.
            Reserve(collection._data.Items, collection.Count);
            }

        /// <summary>
        /// Initializes a new instance of the <see cref="SceneNodeList"/> from a <see cref="ISceneNode"/> array.
        /// </summary>
        /// <param name="array">
        /// The <b>ISceneNode</b> array whose elements are copied to the new list.
        /// </param>
        /// <exception cref="BaseArgumentNullException"><paramref name="array"/> is <see langword="null"/>.</exception>
        public SceneNodeList(
            ISceneNode[] array
            )
            {
            if (array == null)
                throw new BaseArgumentNullException(
                    TXT.__(23734) //L "array"
                    );

            _data = new Data
                {
                Items = new ISceneNode[array.Length]
                };

            // Duplicates and nulls in the source array are copied as they are.
            Reserve(array, array.Length);
            }

        #endregion
        #region Public Properties

        /// <summary>
        /// Gets or sets the number of elements that the <see cref="ISceneNodeList"/> can contain.
        /// </summary>
        /// <returns>
        /// The number of elements that the <b>ISceneNodeList</b> can contain.
        /// </returns>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// The specified value is less than <see cref="Count"/>.
        /// </exception>
        public virtual Int32 Capacity
            {
            get { return _data.Items.Length; }
            set
                {
                // Capacity cannot drop below Count, because ResizeTo copies Count items into the
                // new array.
                if (value < _data.Count)
                    throw new BaseArgumentOutOfRangeException(
                        TXT.__(23750), //L "value"
                        value,
                        TXT.__(23767) //L "Value is beyond the supported range."
                        );

                _data.ResizeTo(value);
                }
            }

        /// <summary>
        /// Gets the number of elements contained in the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <returns>
        /// The number of elements contained in the <b>ISceneNodeList</b>.
        /// </returns>
        public Int32 Count
            {
            get { return _data.Count; }
            }

        /// <summary>
        /// Gets a value indicating whether the <see cref="ISceneNodeList"/> has a fixed size.
        /// </summary>
        /// <returns>
        /// <see langword="false"/>.
        /// </returns>
        public virtual Boolean IsFixedSize
            {
            get { return false; }
            }

        /// <summary>
        /// Gets a value indicating whether the <see cref="ISceneNodeList"/> is read-only.
        /// </summary>
        /// <returns>
        /// <see langword="false"/>.
        /// </returns>
        public virtual Boolean IsReadOnly
            {
            get { return false; }
            }

        /// <summary>
        /// Gets a value indicating whether access to the <see cref="ISceneNodeList"/> is synchronized (thread safe).
        /// </summary>
        /// <returns>
        /// <see langword="false"/>.
        /// </returns>
        public Boolean IsSynchronized
            {
            get { return false; }
            }

        /// <summary>
        /// Gets or sets a value indicating whether ISceneNodeList can contain duplicate elements.
        /// </summary>
        /// <value>
        /// <see langword="true"/> if collection will perform additional validation
        /// and not allow duplicate elements, <see langword="false"/> otherwise.
        /// </value>
        /// <exception cref="InvalidOperationException">
        /// Adding duplicate elements in the list in the case the list had <see langword="false"/> value but it has 
        /// been changed to <see langword="true"/>.
        /// </exception>
        /// <seealso cref="Add"/>
        public virtual Boolean IsUnique
            {
            get
                {
                return _data.IsUnique;
                }
            set
                {
                // Setting the current value again does nothing, which avoids a full duplicate
                // scan.
                if (value == _data.IsUnique)
                    return;

                // Turning uniqueness on first scans the existing items and throws if duplicates
                // are already present. In that case the flag stays off.
                if (value)
                    Validate();

                _data.IsUnique = value;
                }
            }

        #endregion
        #region Public Indexers

        /// <summary>
        /// Gets or sets the <see cref="ISceneNode"/> at the specified index.
        /// </summary>
        /// <param name="index">
        /// The index of <see cref="ISceneNode"/> to get or set.
        /// </param>
        /// <returns>
        /// The stored <see cref="ISceneNode"/>.
        /// </returns>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// <paramref name="index"/> is below zero.
        /// <paramref name="index"/> is equal or greater than <see cref="Count"/>.
        /// </exception>
        public virtual ISceneNode this[
            Int32 index
            ]
            {
            get
                {
                if (index < 0)
                    throw new BaseArgumentOutOfRangeException(
                        TXT.__(23782), //L "index [{0}] cannot be below zero."
                        index,
                        TXT.__(23795) //L "Given index points below the start of the collection."
                        );
                if (index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException(
                        TXT.__(23840), //L "index [{0}] cannot be equal or greater than [{1}]."
                        index,
                        TXT.__(23888) //L "Given index points beyond the end of the collection."
                        );
                return _data.Items[index];
                }
            set
                {
                if (index < 0)
                    throw new BaseArgumentOutOfRangeException(
                        TXT.__(23935), //L "index [{0}] cannot be below zero."
                        index,
                        TXT.__(23948) //L "Given index points below the start of the collection."
                        );
                if (index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException(
                        TXT.__(23993), //L "index [{0}] cannot be equal or greater than [{1}]."
                        index,
                        TXT.__(24041) //L "Given index points beyond the end of the collection."
                        );
                // Uniqueness is checked by reference through IndexOf, and null is treated as one
                // value.
                if (_data.IsUnique)
                    Validate(value, index);
                _data.Items[index] = value;
                }
            }

        Object IList.this[
            Int32 index
            ]
            {
            get
                {
                return this[index];
                }
            set
                {
                this[index] = (ISceneNode)value;
                }
            }

        #endregion
        #region Synchronization

        /// <summary>
        /// Gets an object that can be used to synchronize access to the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <returns>
        /// An object that can be used to synchronize access to the <b>ISceneNodeList</b>.
        /// </returns>
        public Object SyncRoot
            {
            // The lock object is the shared Data, so a read-only wrapper over this list locks the
            // same object.
            get { return _data; }
            }

        #endregion
        #region Public methods

        /// <summary>
        /// Adds a <see cref="ISceneNode"/> to the end of the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <param name="value">
        /// The <see cref="ISceneNode"/> to be added to the end of the <b>ISceneNodeList</b>.
        /// </param>
        /// <returns>
        /// The index at which the <paramref name="value"/> has been added.
        /// </returns>
        /// <exception cref="NotSupportedException">
        /// The value is already present in the list and <see cref="IsUnique"/> is set to <see langword="true"/>.
        /// </exception>
        /// <seealso cref="IsUnique"/>
        public virtual Int32 Add(
            ISceneNode value
            )
            {
            // With uniqueness on, this is a linear scan, which makes Add cost O(Count).
            if (_data.IsUnique)
                Validate(value);

            var index = _data.Count;

            // Grows only when every slot is full. Reserve(index + 1) then doubles, or starts at
            // 16.
            if (index == _data.Items.Length)
                _data.Reserve(index + 1);

            _data.Items[index] = value;
            // The post-increment returns the old Count, which is the index just written.
            return _data.Count++;
            }

        Int32 IList.Add(
            Object value
            )
            {
            return Add((ISceneNode)value);
            }

        /// <summary>
        /// Adds the elements of a <see cref="SceneNodeList"/> to the end of the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <param name="collection">
        /// The <see cref="SceneNodeList"/> whose elements should be added to the end of the <b>ISceneNodeList</b>.
        /// </param>
        /// <exception cref="BaseArgumentNullException">
        /// <paramref name="collection"/> is <see langword="null"/>.
        /// </exception>
        /// <exception cref="NotSupportedException">
        /// The value is already present in the list and <see cref="IsUnique"/> is set to <see langword="true"/>.
        /// </exception>
        /// <seealso cref="IsUnique"/>
        public virtual void AddRange(
            SceneNodeList collection
            )
            {
            if (collection == null)
                throw new BaseArgumentNullException(
                    TXT.__(24072) //L "collection"
                    );

            Reserve(collection._data.Items, collection.Count);
            }

        /// <summary>
        /// Adds the elements of a <see cref="ISceneNode"/> array to the end of the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <param name="array">
        /// The <b>ISceneNode</b> array whose elements should be added to the end of the <b>ISceneNodeList</b>.
        /// </param>
        /// <exception cref="BaseArgumentNullException">
        /// <paramref name="array"/> is <see langword="null"/>.
        /// </exception>
        /// <exception cref="NotSupportedException">
        /// The value is already present in the list and <see cref="IsUnique"/> is set to <see langword="true"/>.
        /// </exception>
        /// <seealso cref="IsUnique"/>
        public virtual void AddRange(
            ISceneNode[] array
            )
            {
            if (array == null)
                throw new BaseArgumentNullException(
                    TXT.__(24093) //L "array"
                    );

            Reserve(array, array.Length);
            }

        /// <summary>
        /// Searches the entire sorted <see cref="ISceneNodeList"/> for an element using the specified comparer.
        /// </summary>
        /// <param name="value">
        /// The <see cref="ISceneNode"/> to search for.
        /// </param>
        /// <param name="comparer">
        /// The <see cref="IComparer"/> implementation to use when comparing elements, 
        /// or <see langword="null"/> to use the default comparer.
        /// </param>
        /// <returns>
        /// The zero-based index of the element, if found; otherwise, a negative number.
        /// </returns>
        public Int32 BinarySearch(
            ISceneNode value,
            IComparer comparer
            )
            {
            // Only the first Count slots are searched, so the null slots beyond Count are never
            // compared. The list must already be sorted by the same comparer.
            return Array.BinarySearch(
                _data.Items,
                0,
                _data.Count,
                value,
                comparer
                );
            }

        /// <summary>
        /// Searches a range of elements in the sorted <see cref="ISceneNodeList"/> for an element using the 
        /// specified comparer.
        /// </summary>
        /// <param name="index">
        /// The zero-based starting index of the search.
        /// </param>
        /// <param name="count">
        /// The number of elements in the search range.
        /// </param>
        /// <param name="value">
        /// The <see cref="ISceneNode"/> to search for.
        /// </param>
        /// <param name="comparer">
        /// The <see cref="IComparer"/> implementation to use when comparing elements, 
        /// or <see langword="null"/> to use the default comparer.
        /// </param>
        /// <returns>
        /// The zero-based index of the element, if found; otherwise, a negative number.
        /// </returns>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// <paramref name="index"/> is below zero.
        /// <paramref name="count"/> is below zero.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="index"/> and <paramref name="count"/> do not specify a valid range in the <see cref="ISceneNodeList"/>.
        /// </exception>
        public Int32 BinarySearch(
            Int32 index, 
            Int32 count, 
            ISceneNode value, 
            IComparer comparer
            )
            {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(23935), //L "index [{0}] cannot be below zero."
                    index,
                    TXT.__(23419) //L "Value is below zero."
                    );
            if (count < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(24108), //L "count [{0}] cannot be below zero."
                    count,
                    TXT.__(23419) //L "Value is below zero."
                    );
            // For example, with Count 5, index 3 and count 3 end at 6, so this throws.
            if (index + count > _data.Count)
                throw new ArgumentException(
                    TXT.__(24117) //L "Index and count were out of bounds for the array or count is greater than than the number of elements from index to the end of the source collection."
                    );

            return Array.BinarySearch(
                _data.Items, 
                index, 
                count,
                value, 
                comparer
                );
            }

        /// <summary>
        /// Removes all elements from the <see cref="ISceneNodeList"/>.
        /// </summary>
        public virtual void Clear()
            {
            // Clearing an empty list does nothing. The array length stays the same, and the used
            // slots are set to null.
            if (_data.Count == 0)
                return;
            Array.Clear(_data.Items, 0, _data.Count);
            _data.Count = 0;
            }

        /// <summary>
        /// Creates a shallow copy of the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <returns>
        /// A shallow copy of the <b>ISceneNodeList</b>.
        /// </returns>
        public virtual Object Clone()
            {
            // The new array is exactly Count long. The nodes themselves are shared with this list,
            // not cloned.
            var clone = new SceneNodeList(_data.Count);

            Array.Copy(
                _data.Items,
                0,
                clone._data.Items,
                0,
                _data.Count
                );

            clone._data.Count = _data.Count;
            // The uniqueness setting is carried over without a duplicate scan, because the source
            // already satisfies it.
            clone._data.IsUnique = _data.IsUnique;

            return clone;
            }

        /// <summary>
        /// Determines whether an element is in the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <param name="value">
        /// The <see cref="ISceneNode"/> to locate in the <b>ISceneNodeList</b>.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the <paramref name="value"/> is found in the <see cref="ISceneNodeList"/>; 
        /// otherwise, <see langword="false"/>.
        /// </returns>
        public Boolean Contains(
            ISceneNode value
            )
            {
            return IndexOf(value) >= 0;
            }

        Boolean IList.Contains(
            Object value
            )
            {
            return Contains((ISceneNode)value);
            }

        /// <summary>
        /// Creates a deep copy of collection of items.
        /// </summary>
        /// <returns>
        /// A deep copy of the <see cref="ISceneNodeList"/>.
        /// </returns>
        /// <remarks>
        /// <see cref="Clone"/>.
        /// </remarks>
        public SceneNodeList Copy()
            {
            // Each non-null node is cloned through ICloneable, and null slots stay null. A node
            // that does not implement ICloneable makes the cast throw. The uniqueness setting is
            // not carried over.
            var count = _data.Count;

            var list = new SceneNodeList(count);
            var source = _data.Items;
            var target = list._data.Items;

            for (int index = 0; index < count; index++)
                {
                if (source[index] != null)
                    target[index] = (ISceneNode)((ICloneable)source[index]).Clone();
                }

            list._data.Count = count;

            return list;
            }

        /// <summary>
        /// Copies the entire <see cref="ISceneNodeList"/> to a compatible one-dimensional <see cref="Array"/>, 
        /// starting at the beginning of the target array.
        /// </summary>
        /// <param name="array">
        /// The one-dimensional <see cref="Array"/> that is the destination of the elements copied from
        /// <b>ISceneNodeList</b>. The <b>Array</b> must have zero-based indexing.
        /// </param>
        public void CopyTo(
            ISceneNode[] array
            )
            {
            CopyTo(array, 0);
            }

        /// <summary>
        /// Copies the entire <see cref="ISceneNodeList"/> to a compatible one-dimensional <see cref="ISceneNode"/> array, 
        /// starting at the beginning of the target array.
        /// </summary>
        /// <param name="array">
        /// The one-dimensional <see cref="ISceneNode"/> array that is the destination of the elements copied from
        /// <b>ISceneNodeList</b>. The <b>ISceneNode</b> array must have zero-based indexing.
        /// </param>
        /// <param name="arrayIndex">
        /// A zero-based index in array at which copying begins.
        /// </param>
        /// <exception cref="BaseArgumentNullException">
        /// <paramref name="array"/> is <see langword="null"/>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="array"/> is multidimensional.
        /// </exception>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// <paramref name="arrayIndex"/> is below zero.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="array"/> is too small to accomodate the <see cref="ISceneNodeList"/>.
        /// </exception>
        public void CopyTo(
            ISceneNode[] array,
            Int32 arrayIndex
            )
            {
            ((ICollection)this).CopyTo(array, arrayIndex);
            }

        void ICollection.CopyTo(
            Array array,
            Int32 arrayIndex
            )
            {
            // All argument checks run before anything is copied, so a rejected call leaves the
            // destination untouched.
            _data.Validate(array, arrayIndex);

            Array.Copy(
                _data.Items,
                0,
                array,
                arrayIndex,
                _data.Count
                );
            }

        /// <summary>
        /// Returns an <see cref="ISceneNodeEnumerator"/> for the entire <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <returns>
        /// An <see cref="ISceneNodeEnumerator"/> that can iterate through the <see cref="ISceneNodeList"/>.
        /// </returns>
        public ISceneNodeEnumerator GetEnumerator()
            {
            return new Enumerator(_data);
            }

        IEnumerator IEnumerable.GetEnumerator()
            {
            // The Enumerator class implements both interfaces, so this cast always succeeds.
            return (IEnumerator)GetEnumerator();
            }

        /// <summary>
        /// Searches for the specified <see cref="ISceneNode"/> and returns the zero-based index of
        /// the first occurrence within the entire <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <param name="value">
        /// The <b>ISceneNode</b> to locate in the <see cref="ISceneNodeList"/>.
        /// The value can be <see langword="null"/>.
        /// </param>
        /// <returns>
        /// The zero-based index of the first occurrence of <paramref name="value"/> in the
        /// entire <see cref="ISceneNodeList"/>, if found; otherwise, -1.
        /// </returns>
        public Int32 IndexOf(
            ISceneNode value
            )
            {
            var count = _data.Count;
            var items = _data.Items;

            // Null is matched only against null slots below Count.
            if (value == null)
                {
                for (int index = 0; index < count; index++)
                    {
                    if (items[index] == null)
                        return index;
                    }
                return -1;
                }

            for (int index = 0; index < count; index++)
                {
                // This compares references, as == does on an interface type, so two distinct but
                // equal nodes are not matched.
                if (value == items[index])
                    return index;
                }

            return -1;
            }

        Int32 IList.IndexOf(
            Object value
            )
            {
            return IndexOf((ISceneNode)value);
            }

        /// <summary>
        /// Inserts an element into the <see cref="ISceneNodeList"/> at the specified index.
        /// </summary>
        /// <param name="index">
        /// The zero-based index at which the <paramref name="value"/> should be inserted.
        /// </param>
        /// <param name="value">
        /// The <see cref="ISceneNode"/> to insert.
        /// The value can be <see langword="null"/>.
        /// </param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// <paramref name="index"/> is below zero.
        /// <paramref name="index"/> is greater than <see cref="Count"/>
        /// </exception>
        /// <exception cref="NotSupportedException">
        /// The value is already present in the list and <see cref="IsUnique"/> is set to <see langword="true"/>.
        /// </exception>
        /// <seealso cref="IsUnique"/>
        public virtual void Insert(
            Int32 index,
            ISceneNode value
            )
            {
            var count = _data.Count;

            if (index < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(24133), //L "index"
                    index,
                    TXT.__(23419) //L "Value is below zero."
                    );

            // An index equal to Count is allowed and appends at the end.
            if (index > count)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(24140), //L "index"
                    index,
                    TXT.__(24167) //L "Given index points beyond the end of the collection."
                    );

            // The duplicate check runs before any growth or shift, so a rejected value leaves the
            // list unchanged.
            if (_data.IsUnique)
                Validate(value);

            if (count == _data.Items.Length)
                _data.Reserve(count + 1);

            // Shifts the tail right by one to open the slot. For example, inserting at 1 with
            // Count 4 moves items 1 to 3 into slots 2 to 4. The array already has a spare slot
            // because of the growth step above.
            if (index < count)
                {
                Array.Copy(
                    _data.Items,
                    index,
                    _data.Items,
                    index + 1,
                    count - index
                    );
                }

            _data.Items[index] = value;
            _data.Count++;
            }

        void IList.Insert(
            Int32 index, 
            Object value
            )
            {
            Insert(index, (ISceneNode)value);
            }

        /// <summary>
        /// Returns the read-only list wrapper for the specified list.
        /// </summary>
        /// <param name="collection">
        /// The collection of <see cref="ISceneNode"/> items.
        /// </param>
        /// <returns>
        /// The read-only list based on the specified collection.
        /// </returns>
        /// <exception cref="BaseArgumentNullException">
        /// <paramref name="collection" /> is <see langword="null"/>.
        /// </exception>
        public static SceneNodeList ReadOnly(
            SceneNodeList collection
            )
            {
            if (collection == null)
                throw new BaseArgumentNullException(
                    TXT.__(23713) //L "collection"
                    );

            // The wrapper shares this list's Data, so later changes made through the original list
            // show up in it. It is not a copy.
            return new ReadOnlyList(collection._data);
            }

        /// <summary>
        /// Removes the first occurrence of a specific <see cref="ISceneNode"/> from the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <param name="value">
        /// The <b>ISceneNode</b> to remove from the <see cref="ISceneNodeList"/>.
        /// </param>
        public void Remove(
            ISceneNode value
            )
            {
            // Only the first occurrence is removed. A value not in the list is ignored without an
            // error.
            var index = IndexOf(value);
            if (index >= 0)
                RemoveAt(index);
            }

        void IList.Remove(
            Object value
            )
            {
            Remove((ISceneNode)value);
            }

        /// <summary>
        /// Removes the element at the specified index of the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <param name="index">
        /// The zero-based index of the element to remove.
        /// </param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// <paramref name="index"/> is below zero.
        /// <paramref name="index"/> is equal or greater than <see cref="Count"/>.
        /// </exception>
        public virtual void RemoveAt(
            Int32 index
            )
            {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(24193), //L "index"
                    index,
                    TXT.__(23419) //L "Value is below zero."
                    );

            if (index >= _data.Count)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(24200), //L "index"
                    index,
                    TXT.__(24167) //L "Given index points beyond the end of the collection."
                    );

            int count;
            ISceneNode[] array;

            // Count is decremented first, so count is now the index of the old last slot. That
            // slot gets cleared after the shift.
            count = --_data.Count;
            array = _data.Items;
            // For example, with Count 5 and index 1, the count becomes 4, and items 2 to 4 move to
            // 1 to 3.
            if (index < count)
                Array.Copy(array, index + 1, array, index, count - index);
            // Clears the vacated last slot so the array no longer holds that reference.
            array[count] = null;
            }

        /// <summary>
        /// Removes a range of elements from the <see cref="ISceneNodeList"/>.
        /// </summary>
        /// <param name="index">
        /// The zero-based starting index of the range of elements to remove.
        /// </param>
        /// <param name="count">
        /// The number of elements to remove.
        /// </param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// <paramref name="index"/> is below zero.
        /// <paramref name="count"/> is below zero.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="index"/> and <paramref name="count"/> do not specify a valid range in the <see cref="ISceneNodeList"/>.
        /// </exception>
        public virtual void RemoveRange(
            Int32 index,
            Int32 count
            )
            {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(23935), //L "index [{0}] cannot be below zero."
                    index,
                    TXT.__(23419) //L "Value is below zero."
                    );

            if (count < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(24108), //L "count [{0}] cannot be below zero."
                    count,
                    TXT.__(23419) //L "Value is below zero."
                    );

            if (index + count > _data.Count)
                throw new ArgumentException(
                    TXT.__(24117) //L "Index and count were out of bounds for the array or count is greater than than the number of elements from index to the end of the source collection."
                    );

            // A zero-length range is valid and leaves the list unchanged.
            if (count == 0)
                return;

            // After this, Count is the new length. For example, with old Count 8, index 2 and
            // count 3, the new Count is 5.
            _data.Count -= count;

            // Using the example above, items 5 to 7 move down to 2 to 4. When the removed range
            // reaches the end, nothing needs to move.
            if (index < _data.Count)
                {
                Array.Copy(
                    _data.Items,
                    index + count,
                    _data.Items,
                    index,
                    _data.Count - index
                    );
                }

            // Clears the count slots left at the tail, from the new Count onward, so the array
            // drops those references.
            Array.Clear(
                _data.Items,
                _data.Count,
                count
                );
            }

        /// <summary>
        /// Reverses the order of the elements in the <see cref="ISceneNodeList"/>.
        /// </summary>
        public virtual void Reverse()
            {
            if (_data.Count > 1)
                Array.Reverse(_data.Items, 0, _data.Count);
            }

        /// <summary>
        /// Reverses the order of the elements in the specified range.
        /// </summary>
        /// <param name="index">
        /// The zero-based starting index of the range to reverse.
        /// </param>
        /// <param name="count">
        /// The number of elements in the range to reverse.
        /// </param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// <paramref name="index"/> is below zero.
        /// <paramref name="count"/> is below zero.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="index"/> and <paramref name="count"/> do not denote a valid range of elements 
        /// in the <see cref="ISceneNodeList"/>.
        /// </exception>
        public virtual void Reverse(
            Int32 index,
            Int32 count
            )
            {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(23935), //L "index [{0}] cannot be below zero."
                    index,
                    TXT.__(23419) //L "Value is below zero."
                    );

            if (count < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(24108), //L "count [{0}] cannot be below zero."
                    count,
                    TXT.__(23419) //L "Value is below zero."
                    );

            if (index + count > _data.Count)
                throw new ArgumentException(
                    TXT.__(24117) //L "Index and count were out of bounds for the array or count is greater than than the number of elements from index to the end of the source collection."
                    );

            // Ranges of zero or one item are already in order, so the call is skipped.
            if (count > 1 && _data.Count > 1)
                Array.Reverse(_data.Items, index, count);
            }

        /// <summary>
        /// Sorts the elements in the entire <see cref="ISceneNodeList"/> using <see cref="IComparable"/>.
        /// </summary>
        public virtual void Sort()
            {
            // Without a comparer, each node must implement IComparable, or Array.Sort throws.
            if (_data.Count > 1)
                Array.Sort(_data.Items, 0, _data.Count);
            }

        /// <summary>
        /// Sorts the elements in the entire <see cref="ISceneNodeList"/> using the specified comparer.
        /// </summary>
        /// <param name="comparer">
        /// The <see cref="IComparer"/> implementation to use when comparing elements, 
        /// or <see langword="null"/> to use the default comparer.
        /// </param>
        /// <exception cref="InvalidOperationException">
        /// <paramref name="comparer"/> is <see langword="null"/>, 
        /// and the default comparer default cannot find an implementation of the <see cref=" IComparable"/>
        /// interface for type <see cref="ISceneNode"/>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// The implementation of comparer caused an error during the sort. 
        /// For example, comparer might not return 0 when comparing an item with itself.
        /// </exception>
        public virtual void Sort(
            IComparer comparer
            )
            {
            if (_data.Count > 1)
                Array.Sort(_data.Items, 0, _data.Count, comparer);
            }

        /// <summary>
        /// Sorts the elements in a range of elements in <see cref="ISceneNodeList"/> using the
        /// specified <see cref="IComparer"/>.
        /// </summary>
        /// <param name="index">
        /// The zero-based starting index of the range to sort.
        /// </param>
        /// <param name="count">
        /// The length of the range to sort.
        /// </param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// <paramref name="index"/> is below zero.
        /// <paramref name="count"/> is below zero.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="index"/> and <paramref name="count"/> do not specify a valid range in the
        /// <see cref="ISceneNodeList"/>.
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// <paramref name="comparer"/> is <see langword="null"/> and the default comparer
        /// cannot find an implementation of the <see cref="IComparable"/> interface for type <see cref="ISceneNode"/>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// The implementation of comparer caused an error during the sort. For example,
        /// comparer might not return 0 when comparing an item with itself.
        /// </exception>
        public virtual void Sort(
            Int32 index,
            Int32 count,
            IComparer comparer
            )
            {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(23935), //L "index [{0}] cannot be below zero."
                    index,
                    TXT.__(23419) //L "Value is below zero."
                    );

            if (count < 0)
                throw new BaseArgumentOutOfRangeException(
                    TXT.__(24108), //L "count [{0}] cannot be below zero."
                    count,
                    TXT.__(23419) //L "Value is below zero."
                    );

            if (index + count > _data.Count)
                throw new ArgumentException(
                    TXT.__(24117) //L "Index and count were out of bounds for the array or count is greater than than the number of elements from index to the end of the source collection."
                    );

            if (count > 1 && _data.Count > 1)
                Array.Sort(_data.Items, index, count, comparer);
            }

        /// <summary>
        /// Copies the elements of the <see cref="ISceneNodeList"/> to a new array of <see cref="ISceneNode"/> items.
        /// </summary>
        /// <returns>
        /// An array containing copies of the elements of the <see cref="ISceneNodeList"/>.
        /// </returns>
        public ISceneNode[] ToArray()
            {
            // The result is exactly Count long and shares the node references with the list.
            var target = new ISceneNode[_data.Count];
            Array.Copy(_data.Items, target, _data.Count);
            return target;
            }

        /// <summary>
        /// Sets the capacity to the actual number of elements in the <see cref="ISceneNodeList"/>.
        /// </summary>
        public virtual void TrimToSize()
            {
            // Shrinks the array to Count. On an empty list this goes through ResizeTo's zero case.
            _data.ResizeTo(_data.Count);
            }

        #endregion
        #region Implementation Part

        /// <summary>
        /// Appends the first count items of the array. Add-range, the copy constructor and the
        /// array constructor all share this helper. If uniqueness is on, the whole source array is
        /// checked against the current contents before anything is copied. A failing item therefore
        /// leaves the list unchanged.
        /// </summary>
        private void Reserve(
            ISceneNode[] array,
            Int32 count
            )
            {
            // Nothing to append. Returning here also skips the uniqueness scan and any growth.
            if (count == 0)
                return;

            if (_data.IsUnique)
                {
                for (int index = 0; index < count; index++)
                    {
                    Validate(array[index]);
                    for (int j = 0; j < index; j++)
                        if (array[index] == array[j])
                            throw new NotSupportedException(
                                TXT.__(24311) //L "This list requires unique values."
                                );
                    }
                }

            // Grows only when the combined count exceeds the current length. Data.Reserve takes
            // the larger of the doubled length and the required total. For example, Count 10 plus
            // 30 items on a 16-slot array asks for 40, and 40 beats 32.
            if (_data.Count + count > _data.Items.Length)
                _data.Reserve(_data.Count + count);
            
            Array.Copy(
                array,
                0,
                _data.Items,
                _data.Count,
                count
                );

            // Count is raised only after the copy has succeeded.
            _data.Count += count;
            }

        /// <summary>
        /// Scans from the last item down to index 1 and throws if an earlier slot holds the same
        /// reference. For example, with items A, B, A, checking index 2 finds A at index 0, and 0
        /// &lt; 2 means a duplicate. Index 0 is never checked because nothing comes before it.
        /// </summary>
        private void Validate()
            {
            var items = _data.Items;
            for (var index = _data.Count - 1; index > 0; index--)
                {
                // IndexOf returns the first match, so any result below the current index means an
                // equal reference appears earlier. Null counts as a value here, so two nulls also
                // fail.
                if (IndexOf(items[index]) < index)
                    throw new InvalidOperationException(
                        TXT.__(24220) //L "List already contains duplicate values."
                        );
                }
            }

        private void Validate(
            ISceneNode value
            )
            {
            if (IndexOf(value) >= 0)
                throw new NotSupportedException(
                    TXT.__(24311) //L "This list requires unique values."
                    );
            }

        /// <summary>
        /// Used by the indexer setter. Writing a node into the slot it already occupies is allowed,
        /// but the node must not appear in any other slot.
        /// </summary>
        private void Validate(
            ISceneNode value,
            Int32 index
            )
            {
            var found = IndexOf(value);
            if (found >= 0)
                {
                // When found equals index, the value is being written back to its own slot, so no
                // duplicate arises.
                if (found != index)
                    throw new NotSupportedException(
                        TXT.__(24311) //L "This list requires unique values."
                        );
                }
            }

        #endregion
        #region ReadOnlyList

        /// <summary>
        /// A wrapper over another list's Data. Every member that changes the items, their order,
        /// the capacity or the uniqueness flag throws. Reads go through the shared Data, so they
        /// reflect later changes to the wrapped list.
        /// </summary>
        private sealed class ReadOnlyList : SceneNodeList
            {
            public ReadOnlyList(
                Data data
                )
                : base(data)
                {
                }

            public override Int32 Capacity
                {
                get
                    {
                    return base.Capacity;
                    }
                set
                    {
                    throw new NotSupportedException(
                        TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                        );
                    }
                }

            public override Boolean IsFixedSize
                {
                get
                    {
                    return true;
                    }
                }

            public override Boolean IsReadOnly
                {
                get
                    {
                    return true;
                    }
                }

            public override Boolean IsUnique
                {
                get
                    {
                    return base.IsUnique;
                    }
                set
                    {
                    throw new NotSupportedException(
                        TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                        );
                    }
                }

            public override ISceneNode this[
                Int32 index
                ]
                {
                get
                    {
                    return base[index];
                    }
                set
                    {
                    throw new NotSupportedException(
                        TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                        );
                    }
                }

            public override int Add(
                ISceneNode value
                )
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void AddRange(
                SceneNodeList collection
                )
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void AddRange(
                ISceneNode[] array
                )
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void Clear()
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            /// <summary>
            /// Clones the current contents into a new Data and wraps that in a new read-only list.
            /// Unlike the wrapper itself, the result no longer follows the original list.
            /// </summary>
            public override Object Clone()
                {
                return new ReadOnlyList(
                    ((SceneNodeList)base.Clone())._data
                    );
                }

            public override void Insert(
                Int32 index, 
                ISceneNode value
                )
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void RemoveAt(
                Int32 index
                )
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void RemoveRange(
                Int32 index, 
                Int32 count
                )
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void Reverse()
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void Reverse(
                Int32 index, 
                Int32 count
                )
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void Sort()
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void Sort(
                IComparer comparer
                )
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void Sort(
                Int32 index, 
                Int32 count, 
                IComparer comparer
                )
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }

            public override void TrimToSize()
                {
                throw new NotSupportedException(
                    TXT.__(24327) //L "This collection is read-only. Modifications are not supported."
                    );
                }
            }

        #endregion
        }
    }
