namespace Brivelin.CyAEC.Collections
{
	/// <summary>
	/// Provides a class to manage a dynamic array (ArrayList) of <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> objects.
	/// </summary>
	/// <remarks>
	/// <para>
	/// The capacity of an ArrayList is the number of elements the ArrayList can hold. As elements
	/// are added to an ArrayList, the capacity is automatically increased as required through
	/// reallocation.
	/// </para>
	/// </remarks>
	////////////////////////////////////////////////////////////////////////
	[System.Serializable]
	////////////////////////////////////////////////////////////////////////
	public class AECModelNodeList : IAECModelNodeList, IAECModelNodeCollection, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, System.ICloneable
	{
		#region Data
		[NineRays.Obfuscator.NotObfuscate]
		private readonly AECModelNodeList.Data _data;
		[System.Serializable]
		[NineRays.Obfuscator.NotObfuscate]
		private sealed class Data
		{
			public Data()
			{
			}
			[NineRays.Obfuscator.NotObfuscate]
			public const int _MinCapacity = 16;

			[NineRays.Obfuscator.NotObfuscate]
			public Brivelin.CyAEC.Model.IAECModelNode[] Items;
			[NineRays.Obfuscator.NotObfuscate]
			public int Count;
			// When this ArrayList is set for uniqueness,
			// the ArrayList `cannot' contain equal elements
			// For the current implementation this condition is established and satisfied.
			[NineRays.Obfuscator.NotObfuscate]
			public bool IsUnique;

			public void CopyTo(System.Array array, int arrayIndex)
			{
				if (array == null)
					throw new Brivelin.PrilaZo.BaseArgumentNullException(Brivelin.PrilaZo.Localize._("C7253077CF76A939790DA43ABAE7E2ADCDFF1966EB3EDA889BAB7B94D7170FCF"));
				if (array.Rank > 1)
					throw new System.ArgumentException(Brivelin.PrilaZo.Localize._("D61AA4F8CF6D441C187C751BDD405846F13DE80FB677437F9A0480BDADE2E607"), Brivelin.PrilaZo.Localize._("C7253077CF76A939790DA43ABAE7E2ADCDFF1966EB3EDA889BAB7B94D7170FCF"));
				// Copying an empty list to index 0 is allowed even for a zero-length target array,
				// which the arrayIndex >= array.Length check below would otherwise reject.
				if (arrayIndex == 0 && Count == 0)
					return;
				if (arrayIndex < 0)
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("3ABE6AE549A18F9BBE7FC19C5B0FFA55118F2128BC5AACF6D7B22693F9A4D515"), arrayIndex, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
				if (arrayIndex >= array.Length)
					throw new System.ArgumentException(Brivelin.PrilaZo.Localize._("461E89F7D37237BA85E85C34FBC24F6CAFC2B46D71F1B753455D123F43A131D9"), Brivelin.PrilaZo.Localize._("3ABE6AE549A18F9BBE7FC19C5B0FFA55118F2128BC5AACF6D7B22693F9A4D515"));
				// This runs only as a precondition check; the caller does the actual copy once it
				// returns without throwing.
				if (Count > array.Length - arrayIndex)
					throw new System.ArgumentException(Brivelin.PrilaZo.Localize._("2C028AD8BE1E104E815DB883D28EC340471581BE750C9E8329080B053D6162D8_01"), Brivelin.PrilaZo.Localize._("C7253077CF76A939790DA43ABAE7E2ADCDFF1966EB3EDA889BAB7B94D7170FCF"));
			}

			// This method doesn't validate that 'newCapacity' is at least 'Count'.
			// The caller should ensure this condition.
			public void EnsureCapacity(int minCapacity)
			{
				// An empty backing array grows to 16; otherwise the size doubles. For example, 16
				// becomes 32, and a request for 40 when the capacity is 16 gives 40, because
				// doubling to 32 is not enough.
				int newCapacity = Items.Length == 0 ? _MinCapacity : Items.Length * 2;
				if (newCapacity < minCapacity)
				{
					newCapacity = minCapacity;
				}

				SetCapacity(newCapacity);
			}

			public void SetCapacity(int value)
			{
				// An unchanged size does not reallocate, so repeated TrimToSize calls are cheap.
				if (value == Items.Length)
					return;
				if (value == 0)
				{
					// A zero request allocates 16 slots rather than 0, and the old contents are
					// not copied. Only the Capacity setter with Count 0, or TrimToSize on an empty
					// list, reaches here, so no elements are lost.
					Items = new Brivelin.CyAEC.Model.IAECModelNode[_MinCapacity];
					return;
				}
				Brivelin.CyAEC.Model.IAECModelNode[] items = new Brivelin.CyAEC.Model.IAECModelNode[value];
				// Only the first Count slots are copied, so a value below Count would throw here.
				// The Capacity setter checks this before calling.
				System.Array.Copy(Items, items, Count);
				Items = items;
			}
		}

		[System.Serializable]
		private sealed class Enumerator : IAECModelNodeEnumerator, System.Collections.IEnumerator
		{
			readonly private AECModelNodeList.Data _data;
			private int _count;
			private int _index;

			/// <summary>
			/// The enumerator takes Count at creation; any later change to Count makes MoveNext
			/// throw.
			/// </summary>
			internal Enumerator(AECModelNodeList.Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public Brivelin.CyAEC.Model.IAECModelNode Current
			{
				get
				{
					// This is checked against the live Count, not the snapshot, so Current throws
					// once the list shrinks below the current index.
					if ((_index < 0) || (_index >= _data.Count))
						throw new System.InvalidOperationException(Brivelin.PrilaZo.Localize._("ED35A46F97BC266C24FD1F1E97C27C9202873E1ACE06D0B26081475E0C02CC60"));
					return _data.Items[_index];
				}
			}
			object System.Collections.IEnumerator.Current
			{
				get { return Current; }
			}

			public bool MoveNext()
			{
				// Only Count is compared, so a change that keeps Count the same, such as setting
				// an element, sorting or reversing, is not detected. Two changes that cancel out,
				// such as an Add followed by a RemoveAt, are not detected either.
				if (_count != _data.Count)
					throw new System.InvalidOperationException(Brivelin.PrilaZo.Localize._("A2DCD7591B453D5430FF07C7CB6F0F49964330ADEA639EDE7CC6CEA08518CDB2"));
				// The index keeps growing on each call past the end, so Current keeps throwing
				// after MoveNext has returned false, until Reset is called.
				return ++_index < _count;
			}

			public void Reset()
			{
				// Reset takes a new snapshot of Count, so an enumerator that failed because the
				// list changed can be used again after Reset.
				_count = _data.Count;
				_index = -1;
			}
		}
		#endregion

		#region Initialize

		/// <summary>
		/// Initializes a new empty instance of the <see cref="AECModelNodeList"/> class.
		/// </summary>
		public AECModelNodeList() : this(16)
		{
		}

		/// <summary>
		/// Initializes a new empty instance of the <see cref="AECModelNodeList"/>
		/// class, with a specified number of <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> elements.
		/// </summary>
		/// <param name="capacity">The number of elements the collection can initially store.</param>
		/// <exception cref="CyUtil.BaseArgumentOutOfRangeException">
		/// <para><paramref name="capacity"/> is less than 0.</para>
		/// </exception>
		public AECModelNodeList(int capacity)
		{
			if (capacity < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("9F0DB5B1E071736EB797B1D82A0E80B6D055E047C04FC26A00770121A088EF96"), capacity, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			_data = new AECModelNodeList.Data();
			_data.Items = new Brivelin.CyAEC.Model.IAECModelNode[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="AECModelNodeList"/> class.
		/// </summary>
		/// <param name="collection">The <see cref="AECModelNodeList"/> whose elements are copied to the new collection.</param>
		/// <exception cref="CyUtil.BaseArgumentNullException">
		/// <para><paramref name="collection"/> is <c>null</c>.</para>
		/// </exception>
		public AECModelNodeList(AECModelNodeList collection)
		{
			if (collection == null)
				throw new Brivelin.PrilaZo.BaseArgumentNullException(Brivelin.PrilaZo.Localize._("8F10B8B1852C2FC913C8EC21DD22874BF82E3E687117389F871C1A3C3EA84E25"));
			_data = new AECModelNodeList.Data();
			// The array is sized exactly to the source Count. When that Count is 0 the capacity is
			// 0, and the first Add grows it to 16.
			_data.Items = new Brivelin.CyAEC.Model.IAECModelNode[collection.Count];
			// The source's backing array is passed with its Count, so only live slots are copied.
			// The new list starts with IsUnique false, so the source's uniqueness setting is not
			// carried over.
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="AECModelNodeList"/> class.
		/// </summary>
		/// <param name="array">The <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> array whose elements are copied to the new collection.</param>
		/// <exception cref="CyUtil.BaseArgumentNullException">
		/// <para><paramref name="array"/> is <c>null</c>.</para>
		/// </exception>
		public AECModelNodeList(Brivelin.CyAEC.Model.IAECModelNode[] array)
		{
			if (array == null)
				throw new Brivelin.PrilaZo.BaseArgumentNullException(Brivelin.PrilaZo.Localize._("C7253077CF76A939790DA43ABAE7E2ADCDFF1966EB3EDA889BAB7B94D7170FCF"));
			_data = new AECModelNodeList.Data();
			// The array is sized exactly to the input length; a zero-length input gives a list
			// with capacity 0.
			_data.Items = new Brivelin.CyAEC.Model.IAECModelNode[array.Length];
			AddRange(array, array.Length);
		}

		// Initializes a new ArrayList to use
		// as `ReadOnly' or `IsUnique' decorator.
		private AECModelNodeList(AECModelNodeList.Data data)
		{
			_data = data;
		}
		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the number of elements that the <see cref="AECModelNodeList"/> can contain.
		/// </summary>
		////////////////////////////////////////////////////////////////////////
		public virtual int Capacity
		////////////////////////////////////////////////////////////////////////
		{
			get
			{
				// Property Value
				// same as the internal array size
				return _data.Items.Length;
			}
			set
			{
				// Shrinking below Count is rejected. A value of 0 is accepted only when the list
				// is empty, and SetCapacity then gives 16 slots, not 0.
				if (value < _data.Count)
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("55C8A333820697B880E40EA8E952F3F1A6A8874B185F3CC0970EC5FD533286B4"), value, Brivelin.PrilaZo.Localize._("E25A56EC897C749C928D29FCAF11F464B1A75255FBBDF96E37493FF444FF65A1"));
				// Save memory here (dynamically resize _items array).
				_data.SetCapacity(value);
			}
		}

		/// <summary>
		/// Gets the number of elements actually contained in the <see cref="AECModelNodeList"/>.
		/// </summary>
		////////////////////////////////////////////////////////////////////////
		public int Count
		////////////////////////////////////////////////////////////////////////
		{
			get
			{
				// Property Value
				// 0 if ArrayList is empty,
				// between 1 and `Capacity' otherwise.
				return _data.Count;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the <see cref="AECModelNodeList"/> has a fixed size.
		/// </summary>
		////////////////////////////////////////////////////////////////////////
		public virtual bool IsFixedSize
		////////////////////////////////////////////////////////////////////////
		{
			get
			{
				// Property Value
				// false
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the <see cref="AECModelNodeList"/> is read-only.
		/// </summary>
		////////////////////////////////////////////////////////////////////////
		public virtual bool IsReadOnly
		////////////////////////////////////////////////////////////////////////
		{
			get
			{
				// Property Value
				// false
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether access to the <see cref="AECModelNodeList"/> is synchronized (thread safe).
		/// </summary>
		////////////////////////////////////////////////////////////////////////
		public bool IsSynchronized
		////////////////////////////////////////////////////////////////////////
		{
			get
			{
				// Property Value
				// false
				return false;
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the <see cref="AECModelNodeList"/> can
		/// contain only uniqely values.
		/// </summary>
		////////////////////////////////////////////////////////////////////////
		public virtual bool IsUnique
		////////////////////////////////////////////////////////////////////////
		{
			get
			{
				// Property Value
				// the type of ArrayList (Default or IsUnique).
				return _data.IsUnique;
			}
			set
			{
				// all ArrayList types satisfy condition set(get(x) = x)

				if (value == _data.IsUnique)
					return;

				// Switching uniqueness off needs no check; switching it on throws if duplicate
				// references are already present.
				if (value)
					VerifyIntegrity();

				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets or sets the <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> at the specified index.
		/// </summary>
		/// <param name="index">
		/// The zero-based index of the <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> to get or set.
		/// </param>
		/// <returns>
		/// The element at the specified <paramref name="index"/>.
		/// </returns>
		/// <exception cref="CyUtil.BaseArgumentOutOfRangeException">
		/// <para><paramref name="index"/> is less than zero. In C#, this property is the indexer for the ArrayList class.</para>
		/// </exception>
		////////////////////////////////////////////////////////////////////////
		public virtual Brivelin.CyAEC.Model.IAECModelNode this[int index]
		////////////////////////////////////////////////////////////////////////
		{
			get
			{
				if (index < 0)
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
				if (index >= _data.Count)
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("7C07A4070AAE7916F7365976E595A9D3025AD64B6B9B038F08C9E5E23A546572"));
				// Property Value
				return _data.Items[index];
			}
			set
			{
				if (index < 0)
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
				if (index >= _data.Count)
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("7C07A4070AAE7916F7365976E595A9D3025AD64B6B9B038F08C9E5E23A546572"));
				// The uniqueness check runs after the range checks, so an index out of range
				// throws first, whatever the value.
				if (_data.IsUnique)
					VerifyUniqueness(value, index);

				_data.Items[index] = value;
			}
		}
		object System.Collections.IList.this[int index]
		{
			get { return this[index]; }
			// A value that is not a node throws InvalidCastException from the cast, not an
			// argument exception; a null passes the cast.
			set { this[index] = (Brivelin.CyAEC.Model.IAECModelNode)value; }
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the <see cref="AECModelNodeList"/>.
		/// </summary>
		////////////////////////////////////////////////////////////////////////
		public object SyncRoot
		////////////////////////////////////////////////////////////////////////
		{
			get
			{
				// Property Value
				// ArrayList container object
				return _data;
			}
		}
		#endregion

		#region Methods

		/// <summary>
		/// Adds an <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> object to the end of the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <param name="value">
		/// The <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> to be added to the end of the <see cref="AECModelNodeList"/>.
		/// </param>
		/// <returns>
		/// The ArrayList index at which the <paramref name="value"/> has been added.
		/// </returns>
		////////////////////////////////////////////////////////////////////////
		public virtual int Add(Brivelin.CyAEC.Model.IAECModelNode value)
		////////////////////////////////////////////////////////////////////////
		{
			// Method Return Value
			// the index at which the value has been added.

			if (_data.IsUnique)
				VerifyUniqueness(value);

			int n = _data.Count;

			// Growth happens only when the array is full. With a capacity of 0, this gives 16
			// slots.
			if (n == _data.Items.Length)
				_data.EnsureCapacity(n + 1);

			_data.Items[n] = value;
			// The post-increment returns the old Count, which is the index just written.
			return _data.Count++;
		}
		/// <summary>
		/// A value that is not a node fails the cast with InvalidCastException.
		/// </summary>
		int System.Collections.IList.Add(object L) { return Add((Brivelin.CyAEC.Model.IAECModelNode)L); }

		/// <summary>
		/// Adds the elements of an <see cref="AECModelNodeList"/>
		/// collection to the end of the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <param name="collection">
		/// The <see cref="AECModelNodeList"/> whose elements should be added to the end of
		/// the <see cref="AECModelNodeList"/>. The collection itself cannot be <c>null</c>,
		/// but it can contain elements that are <c>null</c>.
		/// </param>
		/// <exception cref="CyUtil.BaseArgumentNullException">
		/// <para><paramref name="collection"/> is <c>null</c>.</para>
		/// </exception>
		////////////////////////////////////////////////////////////////////////
		public virtual void AddRange(AECModelNodeList collection)
		////////////////////////////////////////////////////////////////////////
		{
			if (collection == null)
				throw new Brivelin.PrilaZo.BaseArgumentNullException(Brivelin.PrilaZo.Localize._("8F10B8B1852C2FC913C8EC21DD22874BF82E3E687117389F871C1A3C3EA84E25"));

			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Adds the elements of an <see cref="Brivelin.CyAEC.Model.IAECModelNode"/>
		/// array to the end of the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <param name="array">
		/// The <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> array whose elements should be added to the end of
		/// the <see cref="AECModelNodeList"/>. The array itself cannot be <c>null</c>,
		/// but it can contain elements that are <c>null</c>.
		/// </param>
		/// <exception cref="CyUtil.BaseArgumentNullException">
		/// <para><paramref name="array"/> is <c>null</c>.</para>
		/// </exception>
		////////////////////////////////////////////////////////////////////////
		public virtual void AddRange(Brivelin.CyAEC.Model.IAECModelNode[] array)
		////////////////////////////////////////////////////////////////////////
		{
			if (array == null)
				throw new Brivelin.PrilaZo.BaseArgumentNullException(Brivelin.PrilaZo.Localize._("C7253077CF76A939790DA43ABAE7E2ADCDFF1966EB3EDA889BAB7B94D7170FCF"));

			AddRange(array, array.Length);
		}

		/// <summary>
		/// Searches the current sorted <see cref="AECModelNodeList"/> for an
		/// <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> using the defined comparer.
		/// </summary>
		/// <param name="value">The object to locate.</param>
		/// <param name="comparer">The comparer to use.</param>
		/// <returns>
		/// The zero-based index of <paramref name="value"/> within the entire sorted
		/// ArrayList, if found.
		/// </returns>
		////////////////////////////////////////////////////////////////////////
		public int BinarySearch(Brivelin.CyAEC.Model.IAECModelNode value, System.Collections.IComparer comparer)
		////////////////////////////////////////////////////////////////////////
		{
			// Method Return Value
			// the index of value
			return System.Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		/// Searches a section of the current <see cref="AECModelNodeList"/> for an
		/// <see cref="Brivelin.CyAEC.Model.IAECModelNode"/>  using the specified comparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value">The object to locate.</param>
		/// <param name="comparer">The comparer to use.</param>
		/// <returns>
		/// The zero-based index of <paramref name="value"/> within the entire sorted
		/// collection, if found.
		/// </returns>
		/// <exception cref="CyUtil.BaseArgumentOutOfRangeException">
		/// <para><paramref name="index"/> is less than 0.</para>
		/// <para>-or-</para>
		/// <para><paramref name="count"/> is less than 0.</para>
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <para><paramref name="index"/> and <paramref name="count"/> do not specify a
		/// valid range in the ArrayList</para>
		/// </exception>
		////////////////////////////////////////////////////////////////////////
		public int BinarySearch(int index, int count, Brivelin.CyAEC.Model.IAECModelNode value, System.Collections.IComparer comparer)
		////////////////////////////////////////////////////////////////////////
		{
			if (index < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			if (count < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("C7B1EB4BD5A7351603FFE1286471D29114E134B3EB14416C847579E0789F17F0"), count, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			// This checks the live Count, not Capacity, so unused slots are never searched.
			if (index + count > _data.Count)
				throw new System.ArgumentException(Brivelin.PrilaZo.Localize._("DA1BD8630A7B20FB0726570EF34DA7154ED5D6D21BFF69F6BCC079F52E6250EC"));

			// Method Return Value
			// the index of value
			return System.Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <summary>
		/// Removes all elements from the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <remarks>
		/// The removed elements are inaccessible from the resulting collection
		/// object.
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void Clear()
		////////////////////////////////////////////////////////////////////////
		{
			if (_data.Count == 0)
				return;
			// Only the live slots are cleared. The capacity is kept, so a later Add does not
			// reallocate.
			System.Array.Clear(_data.Items, 0, _data.Count);

			_data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy (cloning) of the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <remarks>
		/// <para>
		/// A <b>Clone</b> method stdandard package method and is common method to
		/// create a shallow copy of an collection or class instance. Because the new ArrayList
		/// contains references to the elements of the original, any changes made to the
		/// elements of the ArrayList to which the method belongs will be reflected in the
		/// new ArrayList hence the effect 'shallow'.
		/// </para>
		/// </remarks>
		/// <returns>
		/// A shallow copy of the <see cref="AECModelNodeList"/>.
		/// </returns>
		////////////////////////////////////////////////////////////////////////
		public virtual object Clone()
		////////////////////////////////////////////////////////////////////////
		{
			// The copy's capacity equals Count. When Count is 0 the copy starts with capacity 0
			// and grows to 16 on its first Add.
			AECModelNodeList L = new AECModelNodeList(_data.Count);
			System.Array.Copy(_data.Items, 0, L._data.Items, 0, _data.Count);

			L._data.Count = _data.Count;
			// The uniqueness flag is copied directly, with no recheck; the source already
			// satisfies it.
			L._data.IsUnique = _data.IsUnique;

			return L;
		}

		/// <summary>
		/// Determines whether an element is in the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <param name="value">
		/// The <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> to locate in the <see cref="AECModelNodeList"/>.
		/// </param>
		/// <returns>
		/// <c>true</c>, if <paramref name="value"/> is found in the
		/// <see cref="AECModelNodeList"/> or <paramref name="value"/> is null and there is
		/// at least one null value within the <see cref="AECModelNodeList"/>; otherwise, <c>false</c>.
		/// </returns>
		////////////////////////////////////////////////////////////////////////
		public bool Contains(Brivelin.CyAEC.Model.IAECModelNode value)
		////////////////////////////////////////////////////////////////////////
		{
			// Method Return Value
			// true if value is found in the ArrayList.
			// full search in the ArrayList class is performed.
			return IndexOf(value) >= 0;
		}
		bool System.Collections.IList.Contains(object L) { return Contains((Brivelin.CyAEC.Model.IAECModelNode)L); }

		/// <summary>
		/// Copies the entire <see cref="AECModelNodeList"/> to a one-dimensional
		/// <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> array.
		/// </summary>
		/// <param name="array">The one-dimensional <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> array to copy to.</param>
		/// <exception cref="CyUtil.BaseArgumentNullException">
		/// <para><paramref name="array"/> is <c>null</c>.</para>
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <para>The number of elements in the source ArrayList is greater than the number
		/// of elements that the destination <paramref name="array"/> can contain.</para>
		/// </exception>
		////////////////////////////////////////////////////////////////////////
		public void CopyTo(Brivelin.CyAEC.Model.IAECModelNode[] array)
		////////////////////////////////////////////////////////////////////////
		{
			CopyTo(array, 0);
		}

		/// <summary>
		/// Copies the entire <see cref="AECModelNodeList"/> to a one-dimensional
		/// <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> array, starting at the specified index of the target array.
		/// </summary>
		/// <param name="array">The one-dimensional <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> array to copy to.</param>
		/// <param name="arrayIndex">The zero-based index in <paramref name="array"/> at which copying begins.</param>
		/// <exception cref="CyUtil.BaseArgumentNullException">
		/// <para><paramref name="array"/> is <c>null</c>.</para>
		/// </exception>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <para><paramref name="arrayIndex"/> is less than zero.</para>
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <para>The number of elements in the source ArrayList is greater than the number
		/// of elements that the destination <paramref name="array"/> can contain.</para>
		/// </exception>
		////////////////////////////////////////////////////////////////////////
		public void CopyTo(Brivelin.CyAEC.Model.IAECModelNode[] array, int arrayIndex)
		////////////////////////////////////////////////////////////////////////
		{
			((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
		}
		void System.Collections.ICollection.CopyTo(System.Array L, int M)
		{
			// Validation runs first, so nothing is written into the target array when the
			// arguments are rejected.
			_data.CopyTo(L, M);
			// System.Array.Copy throws if the target array's element type cannot hold these node
			// references.
			System.Array.Copy(_data.Items, 0, L, M, _data.Count);
		}

		////////////////////////////////////////////////////////////////////////
		public IAECModelNodeEnumerator
		////////////////////////////////////////////////////////////////////////
		GetEnumerator()
		////////////////////////////////////////////////////////////////////////
		{
			return new AECModelNodeList.Enumerator(_data);
		}
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return (System.Collections.IEnumerator)(this.GetEnumerator());
		}

		/// <summary>
		/// Searches for the specified <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> and returns the zero-based index of the first occurrence
		/// within the entire <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <param name="value">
		/// The <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> to locate in the <see cref="AECModelNodeList"/>.
		/// The value can be <c>null</c>.
		/// </param>
		/// <returns>
		/// The zero-based index of the first occurrence of <paramref name="value"/> within the
		/// entire <see cref="AECModelNodeList"/>, if found; otherwise, <c>-1</c>.
		/// </returns>
		/// <remarks>
		/// This method searches for the specified <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> and returns
		/// the zero-based index of the first occurrence within the entire
		/// <see cref="AECModelNodeList"/>. This method determines equality by reference.
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public int IndexOf(Brivelin.CyAEC.Model.IAECModelNode value)
		////////////////////////////////////////////////////////////////////////
		{
			// Method Return Value
			// `n' is found in ArrayList
			int n = _data.Count;
			Brivelin.CyAEC.Model.IAECModelNode[] items = _data.Items;

			// NULL-value or empty value
			if (value == null)
			{
				for (int i = 0; i < n; i++)
				{
					if (items[i] == null)
						return i;
				}
				return -1;
			}

			// not NULL-value
			for (int i = 0; i < n; i++)
			{
				// Matching is by reference only, so an equal but distinct node object is not
				// found, and any Equals override is ignored.
				if (object.ReferenceEquals(value, items[i]))
					return i;
			}

			// not found
			return -1;
		}
		int System.Collections.IList.IndexOf(object L) { return IndexOf((Brivelin.CyAEC.Model.IAECModelNode)L); }

		/// <summary>
		/// Inserts an element into the <see cref="AECModelNodeList"/> at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which <paramref name="value"/> should be inserted.</param>
		/// <param name="value">The <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> to insert. The value can be <c>null</c>.</param>
		/// <exception cref="CyUtil.BaseArgumentOutOfRangeException">
		/// <para><paramref name="index"/> is less than zero.</para>
		/// <para>-or-</para>
		/// <para><paramref name="index"/> is greater than <see cref="Count"/>.</para>
		/// </exception>
		/// <remarks>
		/// All the elements that follow the insertion point move up to accommodate
		/// the new element.
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void Insert(int index, Brivelin.CyAEC.Model.IAECModelNode value)
		////////////////////////////////////////////////////////////////////////
		{
			int n = _data.Count;

			if (index < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			// Inserting at index == Count is allowed and appends to the end.
			if (index > n)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("B1EE0851735361433B45305093788C4BAE4E4BB2F084DBFB0E6489E44C807542_00"));

			// The uniqueness check runs after the index checks and before any shifting, so a
			// rejected value leaves the list unchanged.
			if (_data.IsUnique)
				VerifyUniqueness(value);

			if (n == _data.Items.Length)
				_data.EnsureCapacity(n + 1);
			if (index < n)
			{
				// Elements from index up are shifted one slot right. For example, with Count 3,
				// inserting at 1 moves slots 1 and 2 into slots 2 and 3.
				System.Array.Copy(_data.Items, index, _data.Items, index + 1, n - index);
			}

			_data.Items[index] = value;
			_data.Count++;
		}
		void System.Collections.IList.Insert(int L, object M) { Insert(L, (Brivelin.CyAEC.Model.IAECModelNode)M); }

		/// <summary>
		/// Returns an <see cref="AECModelNodeList"/> wrapper that is read-only.
		/// A wrapper uses a specified <see cref="AECModelNodeList"/> to provide
		/// a new read-only ArrayList object.
		/// </summary>
		/// <param name="collection">The ArrayList for which to return a read-only wrapper.</param>
		/// <returns>The read-only ArrayList wrapper around <paramref name="collection"/>.</returns>
		/// <exception cref="CyUtil.BaseArgumentNullException">
		/// <paramref name="collection"/> is <c>null</c>.
		/// </exception>
		/// <remarks>
		/// <para>
		/// To prevent any modifications to List, expose List only through this wrapper.
		/// A ReadOnly collection returned by the ReadOnly method does not allow modifications.
		/// </para>
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public static AECModelNodeList ReadOnly(AECModelNodeList collection)
		////////////////////////////////////////////////////////////////////////
		{
			if (collection == null)
				throw new Brivelin.PrilaZo.BaseArgumentNullException(Brivelin.PrilaZo.Localize._("8F10B8B1852C2FC913C8EC21DD22874BF82E3E687117389F871C1A3C3EA84E25"));

			// The wrapper is a view over the same storage, not a snapshot.
			return new AECModelNodeList.ReadOnlyArrayList(collection._data);
		}

		/// <summary>
		/// Removes the first occurrence of a specific object from the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <param name="value">The <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> to remove from the <see cref="AECModelNodeList"/>.</param>
		/// <remarks>
		/// All the elements that follow the removal point move up to occupy the space left
		/// by the removed element.
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public void Remove(Brivelin.CyAEC.Model.IAECModelNode value)
		////////////////////////////////////////////////////////////////////////
		{
			int n = IndexOf(value);
			if (n >= 0)
			{
				RemoveAt(n);
			}
		}
		void System.Collections.IList.Remove(object L) { Remove((Brivelin.CyAEC.Model.IAECModelNode)L); }

		/// <summary>
		/// Removes the element at the specified index of the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <param name="index">The zero-based index of the element to remove.</param>
		/// <exception cref="CyUtil.BaseArgumentOutOfRangeException">
		/// <para><paramref name="index"/> is less than zero.</para>
		/// <para>-or-</para>
		/// <para><paramref name="index"/> is equal to or greater than <see cref="Count"/></para>
		/// </exception>
		/// <remarks>
		/// All the elements that follow the removal point move up to occupy the space left
		/// by the removed element.
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void RemoveAt(int index)
		////////////////////////////////////////////////////////////////////////
		{
			if (index < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			if (index >= _data.Count)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("7C07A4070AAE7916F7365976E595A9D3025AD64B6B9B038F08C9E5E23A546572"));

			// Count is decremented before the shift, so n is the new Count and n - index elements
			// move left. For example, with Count 5, removing at 1 moves the four slots 2 to 5...
			// that is, slots 2, 3 and 4 move to 1, 2 and 3.
			int n = --_data.Count;
			Brivelin.CyAEC.Model.IAECModelNode[] items = _data.Items;
			if (index < n)
			{
				System.Array.Copy(items, index + 1, items, index, n - index);
			}
			// The freed last slot is set to null so the array no longer keeps a reference to the
			// removed node.
			items[n] = null;
		}

		/// <summary>
		/// Removes a range of elements from the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range of elements to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		/// <exception cref="CyUtil.BaseArgumentOutOfRangeException">
		/// <para><paramref name="index"/> is less than zero.</para>
		/// <para>-or-</para>
		/// <para><paramref name="count"/> is less than zero.</para>
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <para><paramref name="index"/> and <paramref name="count"/> do not denote a valid
		/// range of elements in the ArrayList.</para>
		/// </exception>
		/// <remarks>
		/// All the elements that follow the removal point move up to occupy the space
		/// left by the removed element(s).
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void RemoveRange(int index, int count)
		////////////////////////////////////////////////////////////////////////
		{
			if (index < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			if (count < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("C7B1EB4BD5A7351603FFE1286471D29114E134B3EB14416C847579E0789F17F0"), count, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			if (index + count > _data.Count)
				throw new System.ArgumentException(Brivelin.PrilaZo.Localize._("DA1BD8630A7B20FB0726570EF34DA7154ED5D6D21BFF69F6BCC079F52E6250EC"));

			if (count == 0)
				return;

			// Count is reduced first. For example, with Count 10, index 2 and count 3, the new
			// Count is 7, slots 5 to 9 move to 2 to 6, and slots 7 to 9 are cleared.
			_data.Count -= count;

			if (index < _data.Count)
			{
				System.Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}

			// The vacated tail is cleared so removed nodes are no longer referenced from the
			// array.
			System.Array.Clear(_data.Items, _data.Count, count);
		}

		/// <summary>
		/// Reverses the order of the elements in the entire <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <remarks>
		/// The order of the elements in the collection is reversed. For example, the
		/// sequence A, B, C is reversed as C, B, A.
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void Reverse()
		////////////////////////////////////////////////////////////////////////
		{
			if (_data.Count > 1)
				System.Array.Reverse(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// Reverses the order of the elements in the specified range.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to reverse.</param>
		/// <param name="count">The number of elements in the range to reverse.</param>
		/// <exception cref="CyUtil.BaseArgumentOutOfRangeException">
		/// <para><paramref name="index"/> is less than zero.</para>
		/// <para>-or-</para>
		/// <para><paramref name="count"/> is less than zero.</para>
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <para><paramref name="index"/> and <paramref name="count"/> do not denote a valid
		/// range of elements in the ArrayList.</para>
		/// </exception>
		/// <remarks>
		/// The order of the elements in the range is reversed. For example, the sequence A,
		/// B, C is reversed as C, B, A.
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void Reverse(int index, int count)
		////////////////////////////////////////////////////////////////////////
		{
			if (index < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			if (count < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("C7B1EB4BD5A7351603FFE1286471D29114E134B3EB14416C847579E0789F17F0"), count, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			if (index + count > _data.Count)
				throw new System.ArgumentException(Brivelin.PrilaZo.Localize._("DA1BD8630A7B20FB0726570EF34DA7154ED5D6D21BFF69F6BCC079F52E6250EC"));

			// Ranges of 0 or 1 elements return early, after the range has been validated.
			if (count > 1 && _data.Count > 1)
				System.Array.Reverse(_data.Items, index, count);
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <remarks>
		/// This method uses the default comparer of
		/// <see cref="Brivelin.CyAEC.Model.IAECModelNode"/>.
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void Sort()
		////////////////////////////////////////////////////////////////////////
		{
			if (_data.Count > 1)
				System.Array.Sort<Brivelin.CyAEC.Model.IAECModelNode>(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="AECModelNodeList"/> using the specified comparer.
		/// </summary>
		/// <param name="comparer">
		/// The <see cref="IComparer"/> implementation to use when comparing elements, or <c>null</c>
		/// to use the default comparer <see cref="Comparer"/>.
		/// </param>
		/// <remarks>
		/// <para>
		/// To compare 2 instances of the <see cref="Brivelin.CyAEC.Model.IAECModelNode"/> collection, you should
		/// use the overloaded ArrayList sort method which takes a <see cref="IComparer"/> interface
		/// parameter. According to the <see cref="Array.Sort"/> MSDN documentation, the <see cref="Comparer"/>
		/// data type used here should derive from the <b>IComparer</b> interface which defines
		/// both a comparison method and a <see cref="object"/> property. Classes
		/// which specifically do not interpret arrays in the normal fashion are likely candidates
		/// to override this member function.
		/// </para>
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void Sort(System.Collections.IComparer comparer)
		////////////////////////////////////////////////////////////////////////
		{
			if (_data.Count > 1)
				System.Array.Sort(_data.Items, 0, _data.Count, comparer);
		}

		/// <summary>
		/// Sorts the elements in a range of elements in <see cref="AECModelNodeList"/> using
		/// the specified comparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to sort.</param>
		/// <param name="count">The length of the range to sort.</param>
		/// <param name="comparer">
		/// The <see cref="IComparer"/> implementation to use when comparing
		/// elements, or <c>null</c> to use the default comparer <see cref="Comparer"/>.
		/// </param>
		/// <exception cref="CyUtil.BaseArgumentOutOfRangeException">
		/// <para><paramref name="index"/> is less than zero.</para>
		/// <para>-or-</para>
		/// <para><paramref name="count"/> is less than zero.</para>
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <para><paramref name="index"/> and <paramref name="count"/> do not denote a valid
		/// range of elements in the ArrayList.</para>
		/// </exception>
		/// <remarks>
		/// <para>
		/// To compare 2 instances of the AECModelNodeList, you should use the overloaded
		/// ArrayList sort method which takes a <see cref="IComparer"/> interface
		/// parameter. According to the <see cref="Array.Sort"/> MSDN documentation, the
		/// <see cref="Comparer"/> data type used here should derive from the
		/// <b>IComparer</b> interface which defines both a comparison method and a
		/// <see cref="object"/> property. Classes which specifically do not interpret
		/// arrays in the normal fashion are likely candidates to override this member
		/// function.
		/// </para>
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void Sort(int index, int count, System.Collections.IComparer comparer)
		////////////////////////////////////////////////////////////////////////
		{
			if (index < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("2CA506FF6D6F0A2CEBB7A45C7E71769F4191C2972BD101E7F0108F2B94FCB125"), index, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			if (count < 0)
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException(Brivelin.PrilaZo.Localize._("C7B1EB4BD5A7351603FFE1286471D29114E134B3EB14416C847579E0789F17F0"), count, Brivelin.PrilaZo.Localize._("3DEDB5A47F383C451A9AFC54A7C16FE4727C9EBFA42A41C2541BDEE305374787"));
			if (index + count > _data.Count)
				throw new System.ArgumentException(Brivelin.PrilaZo.Localize._("DA1BD8630A7B20FB0726570EF34DA7154ED5D6D21BFF69F6BCC079F52E6250EC"));

			if (count > 1 && _data.Count > 1)
				System.Array.Sort(_data.Items, index, count, comparer);
		}

		/// <summary>
		/// Copies the elements of the <see cref="AECModelNodeList"/>
		/// to a new <see cref="Array"/>.
		/// </summary>
		/// <returns>
		/// A new <see cref="Array"/> with a size corresponding
		/// to the number of elements in the <see cref="AECModelNodeList"/>
		/// and containing copies of the elements of the <see cref="AECModelNodeList"/>.
		/// </returns>
		////////////////////////////////////////////////////////////////////////
		public Brivelin.CyAEC.Model.IAECModelNode[] ToArray()
		////////////////////////////////////////////////////////////////////////
		{
			Brivelin.CyAEC.Model.IAECModelNode[] items = new Brivelin.CyAEC.Model.IAECModelNode[_data.Count];
			System.Array.Copy(_data.Items, items, _data.Count);
			return items;
		}

		/// <summary>
		/// Sets the capacity to the actual number of elements in the <see cref="AECModelNodeList"/>.
		/// </summary>
		/// <remarks>
		/// This method can be used to minimize an ArrayList's memory overhead if no elements will
		/// be added to the ArrayList. It is most commonly called after a few operations to
		/// free unnecessary heap memory. (No advantage results from calling TrimToSize
		/// if an application intends to add more objects.)
		/// </remarks>
		////////////////////////////////////////////////////////////////////////
		public virtual void TrimToSize()
		////////////////////////////////////////////////////////////////////////
		{
			// On an empty list this leaves a capacity of 16, not 0, because of how SetCapacity
			// handles 0.
			_data.SetCapacity(_data.Count);
		}

		// Ensures that the ArrayList set for uniqueness satisfies the uniqueness condition.

		////////////////////////////////////////////////////////////////////////
		private void VerifyIntegrity()
		////////////////////////////////////////////////////////////////////////
		{
			// This is a full scan with an IndexOf for each slot, so the cost is quadratic in
			// Count. It runs only when uniqueness is switched on, before the flag is set, so a
			// failed check leaves the flag off.
			Brivelin.CyAEC.Model.IAECModelNode[] items = _data.Items;

			// Scan the elements one by one
			for (int i = _data.Count - 1; i > 0; i--)
			{
				// IndexOf returns the first reference-equal match, so a result below i means an
				// earlier slot holds the same reference, or another null when items[i] is null.
				// Slot 0 has no earlier slot, which is why the loop stops at 1.
				if (IndexOf(items[i]) < i)
					throw new System.InvalidOperationException(Brivelin.PrilaZo.Localize._("0E8466242970EC63C334A855FF18EC9B5ADA79AD6063D22E3965EE904EDF9111"));
			}
		}

		// Ensures that the uniqueness condition will not be violated by the specified value.

		////////////////////////////////////////////////////////////////////////
		private void VerifyUniqueness(Brivelin.CyAEC.Model.IAECModelNode value)
		////////////////////////////////////////////////////////////////////////
		{
			// A null value counts as a duplicate when a null is already stored, because IndexOf
			// matches nulls.
			if (IndexOf(value) >= 0)
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("5652FE6785390DC5B34ECC1EC80F003BE31E72A5B99E3096CFDFE7E8DD004995"));
		}

		// Ensures that the uniqueness condition will not be violated by the specified value,
		// unless this value is already inserted at the specified index.

		////////////////////////////////////////////////////////////////////////
		private void VerifyUniqueness(Brivelin.CyAEC.Model.IAECModelNode value, int index)
		////////////////////////////////////////////////////////////////////////
		{
			// Equality here is by reference, the same as in IndexOf. Writing a value back into its
			// own slot is allowed; any other position that already holds the value throws.
			int n = IndexOf(value);
			// when this element is already in array
			if (n >= 0)
			{
				if (n != index)
					throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("5652FE6785390DC5B34ECC1EC80F003BE31E72A5B99E3096CFDFE7E8DD004995"));
			}
		}

		// Adds the specified number of elements from 'array' starting from the
		// 1-st element to this ArrayList (at the end of it).
		// Call it carefully for IsUnique collection, because
		// 'array' may contain identical elements.

		////////////////////////////////////////////////////////
		private void AddRange(Brivelin.CyAEC.Model.IAECModelNode[] array, int count)
		////////////////////////////////////////////////////////
		{
			// no elements to add
			if (count == 0)
				return;

			if (_data.IsUnique)
			{
				// Each element is checked against what is already in this list and against the
				// incoming elements before it.
				for (int i = 0; i < count; i++)
				{
					VerifyUniqueness(array[i]);
					for (int j = 0; j < i; j++)
						if (object.ReferenceEquals(array[i], array[j]))
							throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("5652FE6785390DC5B34ECC1EC80F003BE31E72A5B99E3096CFDFE7E8DD004995"));
				}
			}

			// Growth happens only when the current storage is too small. EnsureCapacity doubles
			// the size, or jumps straight to Count + count when doubling is not enough.
			if (_data.Count + count > _data.Items.Length)
				_data.EnsureCapacity(_data.Count + count);

			// Elements are copied from index 0 of the source, and only count of them. Reference
			// copies are shallow, so the nodes are shared with the source.
			System.Array.Copy(array, 0, _data.Items, _data.Count, count);

			_data.Count += count;
		}
		#endregion

		#region ReadOnlyArrayList
		// Base class read-only wrapper for this type.

		private sealed class ReadOnlyArrayList : AECModelNodeList
		{
			/// <summary>
			/// The wrapper holds the same Data object as the list it wraps. Only the members
			/// overridden here throw; Remove, CopyTo, IndexOf and the non-virtual members still go
			/// through the base code.
			/// </summary>
			public ReadOnlyArrayList(AECModelNodeList.Data data)
				: base(data)
			{
			}

			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
					// Only the setter is blocked here. TrimToSize is overridden separately,
					// because it does not go through this property.
					throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
				}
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
				get
				{
					return base.IsUnique;
				}
				set
				{
					// The uniqueness flag cannot be changed through the wrapper, but it can still
					// change through the wrapped list, because they share Data.
					throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
				}
			}

			public override Brivelin.CyAEC.Model.IAECModelNode this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
				}
			}

			public override int Add(Brivelin.CyAEC.Model.IAECModelNode value)
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void AddRange(AECModelNodeList collection)
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void AddRange(Brivelin.CyAEC.Model.IAECModelNode[] array)
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void Clear()
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override object Clone()
			{
				// The clone is a new writable list whose Data is then wrapped, so the copy stays
				// read-only and shares no storage with the source list.
				return new AECModelNodeList.ReadOnlyArrayList(((AECModelNodeList)base.Clone())._data);
			}

			public override void Insert(int index, Brivelin.CyAEC.Model.IAECModelNode value)
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void RemoveAt(int index)
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void RemoveRange(int index, int count)
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void Reverse()
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void Reverse(int index, int count)
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void Sort()
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void Sort(System.Collections.IComparer comparer)
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void Sort(int index, int count, System.Collections.IComparer comparer)
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}

			public override void TrimToSize()
			{
				throw new System.NotSupportedException(Brivelin.PrilaZo.Localize._("DE7F47CEF28205C8237E859168C41C49AB8A454E067B443356DBC347AD1C05C1"));
			}
		}
		#endregion
	}
}
