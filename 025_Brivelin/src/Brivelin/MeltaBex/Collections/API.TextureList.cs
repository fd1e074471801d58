using System;
using System.Xml.Serialization;

using NineRays.Obfuscator;

using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;

namespace Brivelin.MeltaBex.Collections
{
	/// <summary>
	/// A growable array of ITexture with an optional no-duplicates rule. All state lives in Data,
	/// so read-only views can share it.
	/// </summary>
	[Serializable]
	public class TextureList : ITextureList, System.Collections.IList
	{
		#region Fields 

		[NotObfuscate] private readonly TextureList.Data _data;

		#endregion

		#region Constructors

		/// <summary>
		/// Stores data as it is, with no copy. The read-only wrapper uses this so that it shares
		/// storage with the list it wraps.
		/// </summary>
		private TextureList(TextureList.Data data)
		{
			_data = data;
		} // .ctor()

		/// <summary> Initializes a new instance of the <c>TextureList</c> class that is empty (contains  no elements) and has the default  initial capacity</summary>
		public TextureList()
		{
			_data = new TextureList.Data();
			_data.Items = new ITexture[Data.DefaultCapacity];
		} // .ctor()

		/// <summary> Initializes a new instance of the <c>TextureList</c> class that is  empty (contains no elements) and has the specified initial capacity</summary>
		public TextureList(int capacity)
		{
			if (capacity < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"capacity", // Имя аргумента
					capacity,  // Фактическое значение
					"internalResources.ArrayListMinCapacity");
			} // if

			_data = new TextureList.Data();
			_data.Items = new ITexture[capacity];
		} // .ctor() 

		/// <summary> Initializes a new instance of the <c>TextureList</c> class that contains elements copied from  the specified collection and that has the same initial capacity as the number of elements copied</summary>
		public TextureList(TextureList collection)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection"); // .ctor()
			} // if
			_data = new TextureList.Data();
			// Sized to the source Count so that AddRange needs no growth. A zero count still
			// produces DefaultCapacity slots.
			_data.Items = new ITexture[collection.Count];
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary> Initializes a new instance of the <c>TextureList</c> class as a  wrapper for the specified array</summary>
		public TextureList(ITexture[] array)
		{
			if (array == null)
			{
				throw new  BaseArgumentNullException("array"); // .ctor
			} // if
			_data = new TextureList.Data();
			// The array's contents are copied in; the list does not keep a reference to the array
			// itself.
			_data.Items = new ITexture[array.Length];
			AddRange(array, array.Length);
		} // .ctor()

		#endregion

		#region Property 

		/// <summary> Gets or sets the number of elements  that the TextureList can contain</summary>
		public virtual int Capacity
		{
			get {return _data.Items.Length;}
			set
			{
				// Capacity can never drop below Count. SetCapacity then copies exactly Count
				// elements into the new buffer.
				if (value < _data.Count)
				{
					throw new BaseArgumentOutOfRangeException(
						"value",
						value,
						"internalResources.ArrayListSmallCapacity");
				} // if
				_data.SetCapacity(value);
			} // set Capacity
		} // property Capacity

		/// <summary> Gets the number of elements actually contained in the TextureList.</summary>
		public int Count
		{
			get {return _data.Count;}
		} // property Count

		/// <summary> Gets a value indicating whether the TextureList has a fixed size.</summary>
		/// <value>Always returns <value>false</value>.</value>
		public virtual bool IsFixedSize
		{
			get {return false;}
		} // property IsFixedSize

		/// <summary> Gets a value indicating whether the TextureList is read-only.</summary>
		/// <value>Always returns <value>false</value>.</value>
		public virtual bool IsReadOnly
		{
			get {return false;}
		} // property IsReadOnly

		/// <summary> Gets a value indicating whether the TextureList is synchronized (thread-safe).</summary>
		/// <value>Always returns <value>false</value>.</value>
		public bool IsSynchronized
		{
			get {return false;}
		} // property IsSynchronized

		/// <summary> Gets or sets a value indicating whether each element in the TextureList instance is unique.</summary>
		/// <value>Read/write. The default is <value>false</value>.</value>
		public virtual bool IsUnique
		{
			get {return _data.IsUnique;}
			set
			{
				// Если ничего не изменилось
				if (value == _data.IsUnique)
				{
					return;
				} // if

				// Если не нашли повторений, то возводим флаг
				if (value)
				{
					// Runs before the flag is stored, so if a duplicate exists the exception
					// leaves IsUnique false and the contents unchanged.
					CheckUnique();
				} // if

				// Собственно сохраняем атрибут
				_data.IsUnique = value;
			} // set IsUnique
		} // property IsUnique

		/// <summary> Gets or sets the item at the specified index.</summary>
		public virtual ITexture this[int index]
		{
			get
			{
				if (index < 0)
				{
					throw new BaseArgumentOutOfRangeException(
						"index",
						index,
						"internalResources.ArrayListMinIndex");
				} // if

				if (index >= _data.Count)
				{
					throw new BaseArgumentOutOfRangeException(
						"index",
						index,
						"internalResources.ArrayListMinIndex");
				} // if

				return _data.Items[index];
			} // get
			set
			{
				if (index < 0)
				{
					throw new BaseArgumentOutOfRangeException(
						"index",
						index,
						"internalResources.ArrayListMinIndex"); 
				} // if

				if (index >= _data.Count)
				{
					throw new BaseArgumentOutOfRangeException(
						"index",
						index,
						"internalResources.ArrayListMinIndex");
				} // if

				if (_data.IsUnique)
				{
					CheckUnique(value, index);
				} // if

				_data.Items[index] = value;
			} // set this[int index]
		} // property Item

		object System.Collections.IList.this[int index]
		{
			get {return this[index];}
			set {this[index] = (ITexture)value;}
		} // property System.Collections.IList.Item

		/// <summary> Gets an object that can be used to synchronize access to the TextureList.</summary>
		/// <value>Always returns the internal data of the TextureList instance.</value>
		public object SyncRoot
		{
			// Every list and read-only view built over the same Data returns the same SyncRoot
			// object.
			get {return _data;}
		} // property SyncRoot

		#endregion

		#region Methods

		#region Add() 

		/// <summary> Adds an object to the end of the TextureList.</summary>
		/// <returns>The TextureList index at which the value has been added.</returns>
		public virtual int Add(ITexture value)
		{
			if (_data.IsUnique)
			{
				CheckUnique(value);
			} // if

			int count = _data.Count;
			// Grows only when full, so Count always stays within Items.Length.
			if (count == _data.Items.Length)
			{
				_data.EnsureCapacity(count + 1);
			} // if

			_data.Items[count] = value;

			// Post-increment returns the old Count, which is the slot just written.
			return _data.Count++;
		} // Add()

		int System.Collections.IList.Add(object value)
		{
			return Add((ITexture)value);
		} // System.Collections.IList.Add()

		/// <summary> Adds  the elements of a  TextureList to the end of this TextureList instance</summary>
		public virtual void AddRange(TextureList collection)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection"); //AddRange
			} // if
			AddRange(collection._data.Items, collection.Count);
		} // AddRange()

		/// <summary> Adds  the elements of an array to the end of this TextureList instance</summary>
		public virtual void AddRange(ITexture[] array)
		{
			if (array == null)
			{
				throw new BaseArgumentNullException("array"); //AddRange
			} // if
			AddRange(array, array.Length);
		} // AddRange()

		#endregion

		/// <summary> Searches the sorted TextureList instance for an element  using the specified comparer and returns the zero-based index of the element.</summary>
		public int BinarySearch(ITexture value, System.Collections.IComparer comparer)
		{
			// Only the first Count slots are searched, so spare null slots never take part. A
			// negative result is the bitwise complement of the insertion point.
			return System.Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		} // BinarySearch()

		/// <summary> Searches a range of elements in the sorted TextureList instance for an element using the specified comparer and returns the zero-based index of the element.</summary>
		public int BinarySearch(int index, int count, ITexture value, System.Collections.IComparer comparer)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"index",
					index,
					"internalResources.ArrayListMinIndex"); //BinarySearch
			} // if

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"count",
					count,
					"internalResources.ArrayListMinIndex"); //BinarySearch
			} // if

			// The range must lie inside the live elements, not inside the spare capacity.
			if (index + count > _data.Count)
			{
				throw new ArgumentException(
					"internalResources.ArrayListBinarySearchLength"); //BinarySearch
			} // if

			return System.Array.BinarySearch(_data.Items, index, count, value, comparer);
		} // BinarySearch()

		/// <summary> Removes all elements from the TextureList.</summary>
		public virtual void Clear()
		{
			if (_data.Count == 0)
			{
				return;
			} // if

			// Only the live part is cleared. Capacity is kept, and an empty list returns before
			// doing any work.
			System.Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		} // Clear()

		/// <summary> Creates a copy of a TextureList instance.</summary>
		/// <returns>A clone of the original TextureList object</returns>
		public virtual object Clone()
		{
			// Capacity equals Count here. An empty source therefore gets DefaultCapacity slots,
			// because a zero capacity is replaced by the default.
			TextureList ret = new TextureList(_data.Count);
			System.Array.Copy(_data.Items, 0, ret._data.Items, 0, _data.Count);
			
			ret._data.Count    = _data.Count;
			// The references are shared with the source, unlike in Copy, and the uniqueness flag
			// is carried over.
			ret._data.IsUnique = _data.IsUnique;
			return ret;
		} // Clone()

		/// <summary> Determines whether a value is in the TextureList.</summary>
		public bool Contains(ITexture value)
		{
			return IndexOf(value) >= 0;
		} // Contains()

		bool System.Collections.IList.Contains(object value)
		{
			return Contains((ITexture)value);
		} // System.Collections.IList.Contains()

		/// <summary> Copies the elements of the ITextureList to a new TextureList instance.</summary>
		/// <returns>A new TextureList containing copies of the elements of the original ITextureList</returns>
		public TextureList Copy()
		{
			// Each non-null element is cloned, and null slots stay null. IsUnique is not copied,
			// so the new list starts with it false.
			int count = _data.Count;
			TextureList ret = new TextureList(count);
			ITexture[] items    = _data.Items;
			ITexture[] retItems = ret._data.Items;
			for (int i=0; i<count; i++)
			{
				if (items[i] != null)
				{
                    retItems[i] = (ITexture) items[i].Clone();
				} // if
			} // for i

			ret._data.Count = count;
			return ret;
		} // Copy()

		/// <summary> Copies the entire TextureList to a one-dimensional array.</summary>
		public void CopyTo(ITexture[] array)
		{
			((System.Collections.ICollection)this).CopyTo(array, 0);
		} // CopyTo()

		/// <summary> Copies the entire TextureList to a one-dimensional array, starting at the specified index of the target array.</summary>
		public void CopyTo(ITexture[] array, int arrayIndex)
		{
			((System.Collections.IList)this).CopyTo(array, arrayIndex);
		} // CopyTo()

		void System.Collections.ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.ValidateData(array, arrayIndex);
			System.Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		} // System.Collections.ICollection.CopyTo()

		/// <summary> Returns an enumerator that can iterate through the TextureList.</summary>
		public ITextureEnumerator GetEnumerator()
		{
			return new TextureList.Enumerator(_data);
		} // GetEnumerator()

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return ((System.Collections.IEnumerator) GetEnumerator());
		} // System.Collections.IEnumerator.GetEnumerator()

		/// <summary> Returns the index of the first occurrence of a value in the TextureList.</summary>
		public int IndexOf(ITexture value)
		{
			int count = _data.Count;
			ITexture[] items = _data.Items;
			// Null is searched for separately. All other matches compare object references, and no
			// Equals override is involved.
			if (value == null)
			{
				for (int i=0; i<count; i++)
				{
					if (items[i] == null)
					{
						return i;
					} // if
				} // for i
				return -1;
			} // if

			for (int i=0; i<count; i++)
			{
				if ((object) value == (object) items[i])
				{
					return i;
				} // if
			} // for i
			return -1;
		} // IndexOf()

		int System.Collections.IList.IndexOf(object value)
		{
			return IndexOf((ITexture)value);
		} // System.Collections.IList.IndexOf()

		/// <summary> Inserts an element into the TextureList at the specified index.</summary>
		public virtual void Insert(int index, ITexture value)
		{
			int count = _data.Count;
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"index",
					index,
					"internalResources.ArrayListMinIndex"); 
			} // if
			if (index > count)
			{
				throw new BaseArgumentOutOfRangeException(
					"index",
					index,
					"internalResources.ArrayListMinIndex"); //Insert
			} //if

			// Если уникальность данных важна, то добавляем уникально
			// если нет, то добавляем естественным образом
			if (_data.IsUnique)
			{
				this.CheckUnique(value);
			} // if

			// Capacity must be ensured before the shift, because the shift writes one slot beyond
			// Count.
			if (count == _data.Items.Length)
			{
				_data.EnsureCapacity(count+1);
			} // if

			// Inserting at index == count appends, so nothing needs to move.
			if (index < count)
			{
				// Сдвигаем после index элемента все вправо на один
				System.Array.Copy(_data.Items, index, _data.Items, index+1, count-index);
			} //if 

			// Вставляем элемент на свободное место
			_data.Items[index] = value;

			// Корректируем счетчик элементов массива
			_data.Count++;
		} // Insert()

		void System.Collections.IList.Insert(int index, object value)
		{
			Insert(index, (ITexture)value);
		} // System.Collections.IList.Insert()


		/// <summary> Returns a read-only wrapper for the specified TextureList.</summary>
		/// <remarks>
		/// The wrapper shares the data of the specified TextureList instead of copying it.
		/// <para>
		/// To determine whether an arbitrary TextureList instance is read-only,
		/// refer to the <see cref="IsReadOnly"/> property.
		/// </para>
		/// </remarks>
		public static TextureList ReadOnly(TextureList collection)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection"); // ReadOnly()
			} // if
			// The wrapper and collection share one Data instance; nothing is copied.
			return new ReadOnlyTextureList(collection._data);
		} // ReadOnly()

		/// <summary> Removes the first occurrence of a specific object from the TextureList.</summary>
		public void Remove(ITexture value)
		{
			int index = IndexOf(value);
			if (index >= 0)
			{
				RemoveAt(index);
			} // if
		} // Remove()

		void System.Collections.IList.Remove(object value)
		{
			Remove((ITexture)value);
		} // System.Collections.IList.Remove()

		/// <summary> Removes the element at the specified index of the TextureList.</summary>
		public virtual void RemoveAt(int index)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"index",
					index,
					"internalResources.ArrayListMinIndex"); //RemoveAt
			} // if

			if (index >= _data.Count)
			{
				throw new BaseArgumentOutOfRangeException(
					"index",
					index,
					"internalResources.ArrayListMinIndex"); //RemoveAt
			} // if

			Data data = _data;
			int  count;
			ITexture[] items;

			// Count is lowered first, so count is now the index of the last live element. The tail
			// after index is shifted one place left into the gap.
			count = --(data.Count);
			items = _data.Items;
			if (index < count)
			{
				// Копируем все после удоляемого элемента в сторону уменьшения
				Array.Copy(items, index+1, items, index, count-index);
			} // if
			// Clearing the vacated last slot drops the reference it held.
			items[count] = null;
		} // RemoveAt()

		/// <summary> Removes a range of elements from the TextureList.</summary>
		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"index",
					index,
					"internalResources.ArrayListMinIndex"); //RemoveRange
			} // if

			if (count < 0)
			{
                throw new BaseArgumentOutOfRangeException(
                  "count",
                  count,
                  "internalResources.ArrayListMinIndex"); //RemoveRange
            } // if

            if (index + count > _data.Count)
            {
				throw new ArgumentException(
					"internalResources.ArrayListRemoveRangeLength"); //RemoveRange
            } // if

			if (count == 0)
			{
				return;
			} // if

			// With 10 elements, RemoveRange(2, 3) leaves Count 5, moves elements 5 to 9 into slots
			// 2 to 6, then clears slots 5 to 7.
			_data.Count -= count;
			if (index < _data.Count)
            {
				// Копируем все после удоляемого диапазона в сторону уменьшения
				// и сдвигая туда же
				Array.Copy(_data.Items, index+count, _data.Items, index, _data.Count-index);
            } // if
			// Clears the slots just after the new end. There are count of them, and together with
			// the shifted block they cover every vacated position.
			Array.Clear(_data.Items, _data.Count, count);
		} // RemoveRange()

		/// <summary> Reverses the order of the elements in the TextureList.</summary>
		public virtual void Reverse()
        {
            if (_data.Count >1)
            {
				System.Array.Reverse(_data.Items, 0, _data.Count);
            } // if
		} // Reverse()

		/// <summary> Reverses the order of the elements in the specified range</summary>
		public virtual void Reverse(int index, int count) 
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"index",
					index,
					"internalResources.ArrayListMinIndex"); //Reverse
			} // if

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"count",
					count,
					"internalResources.ArrayListMinIndex"); //Reverse
			} // if

			if (index + count > _data.Count)
			{
				throw new System.ArgumentException(
					"internalResources.ArrayListReverseCountOverflow"); //Reverse
			} // if

			if (count > 1)
			{
				// This holds whenever count > 1 passes, since index + count <= Count.
				if (_data.Count>1)
				{
					System.Array.Reverse(_data.Items, index, count);
				} // if (Items.Length>1)
			} // if
		} // Reverse()

		public virtual void Sort()
		{
			if (_data.Count >1)
			{
				// With no comparer, Array.Sort relies on each element implementing IComparable.
				System.Array.Sort(_data.Items,0,_data.Count); 
			} // if
		} // Sort()

		public virtual void Sort(System.Collections.IComparer comparer)
		{
			if (_data.Count >1)
			{
				System.Array.Sort(_data.Items, 0, _data.Count, comparer);
			} // if
		} // Sort()

		/// <summary> Sorts a range of elements in the TextureList using the specified comparer.</summary>
		public virtual void Sort(int index, int count, System.Collections.IComparer comparer)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"index",
					index,
					"internalResources.ArrayListMinIndex"); //Sort
			} // if

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException(
					"count",
					count,
					"internalResources.ArrayListMinIndex"); //Sort
			} // if

			if (index + count > _data.Count)
			{
				throw new System.ArgumentException(
					"internalResources.ArrayListSortOverflow"); //Sort
			} // if

			if (count > 1)
			{
				if (_data.Count>1)
				{
					System.Array.Sort(_data.Items, index, count, comparer); //Sort
				} // if (count>1
			} // if
		} // Sort()

		/// <summary> Copies the elements of the TextureList to a new array.</summary>
		public ITexture[] ToArray()
		{
			ITexture[] ret = new ITexture[_data.Count];
			System.Array.Copy(_data.Items, ret, _data.Count);
			return ret;
		} // ToArray()

        /// <summary> Sets the capacity to the actual number of elements in TextureList.</summary>
        public virtual void TrimToSize()
        {
			// On an empty list this leaves DefaultCapacity slots rather than zero.
			_data.SetCapacity(_data.Count);
		} // TrimToSize()

		#region Private methods

        /// <summary>
        /// Shared by the constructors and both public AddRange overloads; count is how many leading
        /// elements of array to append, so a source whose backing array has spare slots contributes
        /// only its live elements. With count 0 nothing is checked or copied.
        /// </summary>
        private void AddRange(ITexture[] array, int count)
        {
			if (count == 0)
			{
				return;
			} // if

			if (_data.IsUnique)
			{
				for (int i=0; i<count; i++)
				{
					CheckUnique(array[i]);
					for (int j=0; j<i; j++)
					{
						if ((object) array[i] == (object) array[j])
						{
							throw new NotSupportedException(
								"internalResources.ArrayListValueIsNotUnique");
						} // if
					} // for
				} // foreach value
			} // if

			// The buffer grows only when the new total exceeds the current length, so appending 3
			// items to a list of 10 with capacity 16 copies straight into slots 10 to 12.
			if (_data.Count + count > _data.Items.Length)
			{
				_data.EnsureCapacity(_data.Count + count);
			} // if

			// The copy goes after the current last element, and Count is raised only after it
			// succeeds.
			System.Array.Copy(array, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		} // AddRange()

        /// <summary>
        /// Walks from the end and compares each element with the first index at which an equal
        /// reference occurs. If any element has an earlier twin, the list is not unique. Element 0
        /// needs no check because nothing comes before it.
        /// </summary>
        private void CheckUnique()
        {
			ITexture[] items = _data.Items;
			for (int i=_data.Count - 1; i>0; i--)
			{
				// IndexOf matches by reference, or by null, so two null slots also count as a
				// duplicate.
				if (IndexOf(items[i]) < i)
				{
					throw new InvalidOperationException(
						"internalResources.ArrayListNotUnique"); //CheckUnique()
				} // if
			} // for i
		} // CheckUnique()

        /// <summary>
        /// Any existing occurrence of value, including null, blocks the addition.
        /// </summary>
        private void CheckUnique(ITexture value)
        {
			if (IndexOf(value) >= 0)
			{
				throw new NotSupportedException(
					"internalResources.ArrayListValueIsNotUnique"); //CheckUnique()
			} // if
		} // CheckUnique()

        /// <summary>
        /// Used by the indexer setter. A value may be stored back into its own slot, but it may not
        /// equal any other element.
        /// </summary>
        private void CheckUnique(ITexture value, int index)
        {
			int i = IndexOf(value);
			if (i >= 0 && i != index)
			{
				throw new NotSupportedException(
					"internalResources.ArrayListValueIsNotUnique"); // CheckUnique()
			} // if
		} // CheckUnique()

		#endregion

		#endregion

		#region class Data

		[NotObfuscate]
		[Serializable]
		private sealed class Data
		{
            #region Fields 

			/// <summary>
			/// Used by the default constructor and whenever storage is grown from, or set to, zero.
			/// </summary>
			[NotObfuscate] public const int DefaultCapacity = 16; // Размер, на который первоначально расширяеться массив


			[NotObfuscate] public ITexture[] Items;
			[NotObfuscate] public int Count;
			[NotObfuscate] public bool IsUnique;

			#endregion

			#region Methods 

            /// <summary> Проверяет корректность указанных аргументов</summary>
			public void ValidateData(Array array, int arrayIndex)
			{
				if (array == null)
				{
					throw new BaseArgumentNullException("array"); //VaildateData()
				} // if

				if (array.Rank > 1)
				{
					throw new ArgumentException("ArrayListRankMultiDimNotSupported", "array"); // VaildateData()
				} // if

				// Copying an empty list to index 0 is allowed even for a zero-length target, which
				// the later arrayIndex >= Length check would reject.
				if (arrayIndex == 0 && Count == 0)
				{
					return;
				} // if

				if (arrayIndex < 0)
				{
					throw new BaseArgumentOutOfRangeException(
						"arrayIndex",
						arrayIndex,
						"internalResources.ArrayListMinIndex"); //VaildateData
				} // if

				if (arrayIndex >= array.Length)
				{
					throw new ArgumentException(
						"internalResources.ArrayListLowerBoundsMatch",
						"arrayIndex"); //VaildateData()
				} // if

				// Example: copying 5 elements into an array of length 8 needs arrayIndex no
				// greater than 3.
				if (Count > array.Length - arrayIndex)
				{
					throw new ArgumentException(
						"internalResources.ArrayListArrayTooSmall",
						"array"); //VaildateData()
				} // if
			} // ValidateData()

			public void EnsureCapacity(int min)
			{
				// Capacity doubles, and an empty buffer jumps to DefaultCapacity, unless the
				// caller asks for more. From 16 slots, adding one more item gives 32. An AddRange
				// of 40 items into 16 slots gives 56, because min exceeds 32.
				int n = (Items.Length == 0) ? DefaultCapacity : Items.Length * 2;
				if (n < min)
				{
					n = min;
				} // if
				SetCapacity(n);
			} // EnsureCapacity()


            /// <summary> Метод устанавливает размерность массива</summary>
            public void SetCapacity(int capacity)
            {
				// Если размер остался как был, то ничего не делаем.
				if (capacity == Items.Length)
				{
					return;
				} // if

				// Если запрошен нулевой размер, то создаем массив размера по умолчанию.
				if (capacity == 0)
				{
					Items = new ITexture[DefaultCapacity];
					return;
				} // if
				
				// Создаем необходимое количество переменных
				ITexture[] newArray = new ITexture[capacity];

				// Копируем массив
				System.Array.Copy(Items, newArray, Count);

				// Меняем ссылку - вот вам и Capacity
				Items = newArray;
			} // SetCapacity()

			#endregion
		} // class Data

		#endregion // class Data

		#region class Enumerator

		[Serializable]
		private sealed class Enumerator : ITextureEnumerator, System.Collections.IEnumerator
		{
			#region Fields 

			/// <summary>
			/// Holds the list's live Data, not a copy, so it reads whatever the list holds now.
			/// </summary>
			private readonly Data _data;
			private      int      _count;
			private      int      _index;

			#endregion

			#region Constructors 

			internal Enumerator(Data data)
			{
				_data  = data;
				_count = data.Count;
				_index = -1;
			} // .ctor()

			#endregion

			#region Properties 

			public ITexture Current
			{
				get
				{
					// Bounds are checked against the live Count, not the snapshot, so Current
					// throws before the first MoveNext and after the last.
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException("internalResources.ArrayListEnumIllegalIndex"); //this_data()
					} // if

					return _data.Items[_index];
				} // get this_data
			} // property Current

			object System.Collections.IEnumerator.Current
			{
				get {return Current;} // get System.Collections.IEnumerator.Current
			} // property System.Collections.IEnumerator.Current

			#endregion

			#region Методы 

			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			} // Reset()

			public bool MoveNext()
			{
				// Only a change in Count between creation or Reset and this call is treated as a
				// modification. Replacing an element through the indexer keeps Count the same and
				// is not detected.
				if (_count != _data.Count)
				{
					throw new InvalidOperationException("internalResources.ArrayListEnumFailedVersion"); //MoveNext()
				} // if
				
				// The index keeps growing after the end is reached, so repeated calls past the end
				// go on returning false, and Current throws.
				return (++_index < _count);
			} // MoveNext()

			#endregion

		} // class Enumerator

		#endregion // class Enumerator

		#region class ReadOnlyTextureList

		/// <summary>
		/// A read-only view over the same Data as the wrapped list. Changes made through the
		/// wrapped list stay visible here, and every mutating member throws NotSupportedException.
		/// </summary>
		private sealed class ReadOnlyTextureList : TextureList
		{
		    #region Собственно методы 
			public ReadOnlyTextureList(Data data) : base(data) {} // .ctor

			public override bool IsFixedSize
			{
				get {return true;} // get IsFixedSize
			} // property IsFixedSize

			public override bool IsReadOnly
			{
				get {return true;} // get IsReadOnly
			} // property IsReadOnly

			public override int Capacity
			{
				get {return base.Capacity;} // get Capacity
				set {throw new NotSupportedException("internalResources.ReadOnlyTextureList");}  // set Capacity
			} // property Capacity

			public override bool IsUnique
			{
				get {return base.IsUnique;} // IsUnique
				set {throw new NotSupportedException("internalResources.ReadOnlyTextureList");}  // IsUnique
			} // property IsUnique

			public override ITexture this[int index]
			{
				get {return base[index];} // get this[Index]
				set {throw new NotSupportedException("internalResources.ReadOnlyTextureList");}  // set this[Index]
			} // property this[Index]

			public override int Add(ITexture value)
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // Add()
			} // Add()

			public override void AddRange(TextureList collection)
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // AddRange()
			} // AddRange()

			public override void AddRange(ITexture[] array)
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // AddRange()
			} // AddRange()

			public override void Clear()
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // Clear()
			} // Clear()

			public override object Clone()
			{
				// The clone is a read-only view over a new copy of the data, not over the original
				// list's data.
				return new ReadOnlyTextureList(((TextureList)base.Clone())._data);
			} // Clone()

			public override void Insert(int index, ITexture value)
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // Insert()
			} // Insert()

			public override void RemoveAt(int index)
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // RemoveAt()
			} // RemoveAt()

			public override void RemoveRange(int index, int count)
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // RemoveRange()
			} // RemoveRange()

			public override void Reverse()
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // Reverse()
			} // Reverse()

			public override void Reverse(int index, int count)
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // Reverse()
			} // Reverse()

			public override void Sort()
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // Sort()
			} // Sort()

			public override void Sort(System.Collections.IComparer comparer)
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // Sort()
			} // Sort()

			public override void Sort(int index, int count, System.Collections.IComparer comparer)
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // Sort()
			} // Sort()

			public override void TrimToSize()
			{
				throw new NotSupportedException("internalResources.ReadOnlyTextureList"); // TrimToSize()
			} // TrimToSize()

			#endregion
		} // class ReadOnlyTextureList

		#endregion // class ReadOnlyTextureList
	} // class TextureList
} // namespace Brivelin.MeltaBex.Collections
