using System;
using System.Collections;
using System.ComponentModel;
using NineRays.Obfuscator;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Implements a collection of <see cref='SnapData'/> objects.
	/// </summary>
	[ Serializable()]
	public class SnapDataList : ISnapDataList,ICloneable, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable
	{
		/// <summary>
		/// The storage object is shared with any read-only wrapper made by ReadOnly, so changes
		/// made through this list are visible through the wrapper.
		/// </summary>
		[NotObfuscate]
		private	readonly Data  _data;

		/// <summary>
		/// Wraps existing storage without copying it. ReadOnly uses this so the wrapper and the
		/// source see the same items, count and uniqueness flag.
		/// </summary>
		private SnapDataList(Data data)
		{
			this._data = data;
		}

		#region Constructors

		/// <overload>
		/// Initializes a new instance of the <see cref='SnapDataList'/> class.
		/// </overload>
		public SnapDataList()
		{
			this._data = new Data();
			// The default list starts with Data.DefaultCapacity (16) free slots, so the first 16 additions
			// never reallocate.
			this._data.Items = new SnapData[Data.DefaultCapacity];
		}

		/// <summary>
		/// Initializes a new instance of the <see cref='SnapDataList'/> class
		/// with the specified initial capacity.
		/// </summary>
		/// <param name='capacity'>
		///    The number of elements that the new <see cref='SnapDataList'/> is initially capable of storing.
		/// </param>
		public SnapDataList(int capacity)
		{
			// A capacity of zero is accepted here and gives an empty backing array. The first Add
			// then grows it to 16 slots through IncreaseCapacity.
			if(capacity<0)
				throw new ArgumentOutOfRangeException("capacity", capacity,"[Die Kapazität muss grösser oder gleich Null sein.]");

			this._data = new Data();
			this._data.Items = new SnapData[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the <see cref='SnapDataList'/> class
		/// that contains elements copied from the specified <see cref='SnapDataList'/>.
		/// </summary>
		/// <param name='collection'>
		/// The <see cref='SnapDataList'/> whose elements are copied to the new collection.
		/// </param>
		public SnapDataList(SnapDataList collection)
		{
			if(collection==null)
				throw new ArgumentNullException("[Argument als Auflistung muss angegeben werden]");

			this._data = new Data();
			// The backing array is sized to the source count, so the following AddRange fills it
			// exactly without growing.
			this._data.Items	= new SnapData[collection.Count];

			// Only the first Count slots of the source array are copied; the spare capacity beyond
			// Count is ignored.
			this.AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref='SnapDataList'/> class
		/// that contains elements copied from the specified <see cref='SnapData'/> array.
		/// </summary>
		/// <param name='array'>
		/// The <see cref='SnapData'/> array whose elements are copied to the new collection.
		/// </param>
		public SnapDataList(SnapData[] array)
		{
			if(array==null)
				throw new ArgumentNullException("[Array muss angegeben werden]");

			this._data = new Data();
			this._data.Items = new SnapData[array.Length];

			this.AddRange(array,array.Length);
		}

		#endregion
		#region Properties

		/// <summary>
		/// Gets or sets the number of elements that the <see cref='SnapDataList'/> can contain.
		/// </summary>
		public virtual int Capacity
		{
			get
			{
				return this._data.Items.Length;
			}
			set
			{
				// Capacity may never drop below Count, since that would cut off stored items.
				if(value<this._data.Count)
					throw new ArgumentOutOfRangeException("value",value,"");

				// Setting Capacity to zero while the list is empty gives 16 slots rather than
				// zero; see SetCapacity.
				this._data.SetCapacity(value);
			}
		}

		/// <summary>
		/// Gets the number of elements actually contained in the <see cref='SnapDataList'/>.
		/// </summary>
		public int Count
		{
			get
			{
				return this._data.Count;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the list has a fixed size.
		/// </summary>
		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the list is read-only.
		/// </summary>
		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether access to the collection is
		/// synchronized.
		/// </summary>
		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the object list is unque.
		/// </summary>
		public virtual bool IsUnique
		{
			get
			{
				return this._data.IsUnique;
			}
			set
			{
				// Setting the flag to its current value does nothing, which skips the full
				// duplicate scan.
				if(value==this._data.IsUnique)
					return;

				// The existing items are checked before the flag is set. If a duplicate is found
				// the exception leaves IsUnique unchanged.
				if(value)
					this.EnsureUnqueness();

				this._data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		public virtual SnapData this[int index]
		{
			get
			{
				if(index<0)
					throw new ArgumentOutOfRangeException("index",index,"["+nameof (index)+"]");

				if(index>=this._data.Count)
					throw new ArgumentOutOfRangeException("index",index,"[Index außerhalb des Bereichs.]");

				return _data.Items[index];
			}
			set
			{
				if(index<0)
					throw new ArgumentOutOfRangeException("index",index,"["+nameof (index)+"]");

				if(index>=this._data.Count)
					throw new ArgumentOutOfRangeException("index",index,"[Index außerhalb des Bereichs.]");

				// The value may stay at its own index, so assigning an item back to its current
				// slot does not count as a duplicate.
				if(this._data.IsUnique)
					this.EnsureUnqueness(value,index);

				_data.Items[index] = value;
			}
		}

		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] = (SnapData)value;
			}
		}

		/// <summary>
		/// Gets an object that can be used to synchronize collection access.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				// The shared storage object serves as the lock, so a read-only wrapper and its
				// source lock on the same object.
				return this._data;
			}
		}

		#endregion
			#region Methods
		/// <summary>
		/// Adds an object to the end of the <see cref='SnapDataList'/>.
		/// </summary>
		/// <param name='value'>
		/// The <see cref='SnapData'/> to be added to the end of
		/// the collection.
		/// </param>
		/// <returns>
		/// The collection index at which the <paramref name='value'/> has been added.
		/// </returns>
		public virtual int Add(SnapData value)
		{
			// The duplicate check runs before any change, so a rejected value leaves the list
			// untouched.
			if(this._data.IsUnique)
				 this.EnsureUnqueness(value);

			int rtn = this._data.Count;
			// Growth happens only when the array is completely full. For example, 16 slots holding
			// 16 items grow to 32.
			if(rtn==_data.Items.Length)
				_data.IncreaseCapacity(rtn+1);
			_data.Items[rtn]=value;
			// The post-increment returns the index of the new item, which is the old Count.
			return this._data.Count++;
		}

		/// <summary>
		/// Adds an object to the end of the <see cref='SnapDataList'/>.
		/// </summary>
		/// <param name='value'>
		/// The <see cref='SnapData'/> to be added to the end of
		/// the collection.
		/// </param>
		/// <returns>
		/// The collection index at which the <paramref name='value'/> has been added.
		/// </returns>
		int IList.Add(object value)
		{
			return Add((SnapData)value);
		}
		/// <summary>
		/// Adds the contents of another <see cref='SnapDataList'/> to the end of the collection.
		/// </summary>
		/// <param name='collection'>
		/// A <see cref='SnapDataList'/> containing the objects to be added to the end
		/// of the collection.
		/// </param>
		public virtual void AddRange(SnapDataList collection)
		{
			if(collection==null)
				throw new ArgumentNullException("[Argument als Auflistung muss angegeben werden]");

			this.AddRange(collection._data.Items,collection.Count);
		}

		/// <summary>
		/// Adds the contents of an <see cref='SnapData'/> array to the end of the collection.
		/// </summary>
		/// <param name='array'>
		/// An Array of <see cref='SnapData'/> objects to be added to the end of
		/// the collection.
		/// </param>
		public virtual void AddRange(SnapData[] array)
		{
			if(array==null)
				throw new ArgumentNullException("[Array muss angegeben werden]");

			this.AddRange(array,array.Length);
		}

		/// <overload>
		/// Performs a binary search for the specified <see cref='SnapData'/>.
		/// </overload>
		public int BinarySearch(SnapData value)
		{
			// An empty list returns -1, the same as ~0, meaning "insert at 0".
			if(this._data.Count==0)
				return -1;

			int  mid;
			int  low		= 0;
			int  high		= this._data.Count-1;
			SnapData[] items = this._data.Items;

			if(value==null)
			{
				do
				{
					// Shifting right by one halves the sum. For example, low 0 and high 9 give mid
					// 4.
					mid = (low+high)>>1;
					if(items[mid]==null)
						return mid;

					high = mid-1;
				}
				while(low<=high);
				return ~low;
			}

			do
			{
				mid = (low+high)>>1;
				SnapData temp = items[mid];
				// An exact match is found only by reference; the ordering comes from the SnapData
				// < operator, so the items must already be sorted by it.
				if((object)value==(object)temp)
					return mid;

				if(value<temp)
				{
					high = mid-1;
				}
				else
				{
					low = mid+1;
				}
			}
			while(low<=high);
			// When nothing matches, the result is the bitwise complement of the insertion point.
			// For example, low 3 returns -4.
			return ~low;
		}
		/// <summary>
		/// Performs a binary search for the specified <see cref='SnapData'/>.
		/// </summary>
		public int BinarySearch(SnapData value,IComparer comparer)
		{
			// Only the first Count slots are searched, so the spare capacity is never compared.
			return Array.BinarySearch((Array)this._data.Items,0,this._data.Count,value,comparer);
		}

		/// <summary>
		/// Performs a binary search for the specified <see cref='SnapData'/>.
		/// </summary>
		public int BinarySearch(int index,int count,
			SnapData value,IComparer comparer)
		{
			if(index<0)
				throw new ArgumentOutOfRangeException("index",index,"["+nameof (index)+"]");

			if(count<0)
				throw new ArgumentOutOfRangeException("count",count, "["+nameof (count)+"]");

			// Index plus count may equal Count but not exceed it. For example, Count 5 allows
			// index 2 with count 3.
			if(index+count>this._data.Count)
				throw new ArgumentException("[Argumentbereich out of range.]");

			return Array.BinarySearch((Array)this._data.Items,index,count,value,comparer);
		}

		/// <summary>
		/// Removes all objects from the <see cref='SnapDataList'/>.
		/// </summary>
		public virtual void Clear()
		{
			if(this._data.Count == 0)
				return;

			// Used slots are nulled so that removed items are not kept referenced by the backing
			// array.
			Array.Clear((Array)this._data.Items,0,this._data.Count);
			this._data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy of the <see cref='SnapDataList'/>.
		/// </summary>
		public virtual object Clone()
		{
			// The clone's array is exactly Count long. With Count 0 the clone starts with 0 slots.
			SnapDataList clone = new SnapDataList(this._data.Count);
			Array.Copy((Array)this._data.Items,0,(Array)clone._data.Items,0,this._data.Count);
			clone._data.Count	= this._data.Count;
			// The clone keeps the uniqueness rule. Its items are the same references, not copies.
			clone._data.IsUnique	= this._data.IsUnique;

			return clone;
		}

		/// <summary>
		/// Determines whether a specfic <see cref='SnapData'/> value is in the <see cref='SnapDataList'/>.
		/// </summary>
		public bool Contains(SnapData value)
		{
			return this.IndexOf(value)>=0;
		}

		/// <summary>
		/// Determines whether a specfic <see cref='object'/> value is in the <see cref='SnapDataList'/>.
		/// </summary>
		bool IList.Contains(object value)
		{
			return this.Contains((SnapData)value);
		}

		/// <summary>
		/// Copies the <see cref='SnapDataList'/> values to a one-dimensional <see cref='Array'/> instance at the 
		/// specified index.
		/// </summary>
		public void CopyTo(SnapData[] array)
		{
			((ICollection)this).CopyTo(array,0);
		}

		/// <summary>
		/// Copies the <see cref='SnapDataList'/> values to a one-dimensional <see cref='Array'/> instance at the 
		/// specified index.
		/// </summary>
		public void CopyTo(SnapData[] array,int arrayIndex)
		{
			((ICollection)this).CopyTo(array,arrayIndex);
		}

		/// <summary>
		/// Copies the <see cref='SnapDataList'/> values to a one-dimensional <see cref='Array'/> instance at the 
		/// specified index.
		/// </summary>
		void ICollection.CopyTo(Array array,int index)
		{
			// Validate throws before any copying, so a bad target array is left unchanged.
			this._data.Validate(array,index);
			Array.Copy((Array)this._data.Items,0,array,index,this._data.Count);
		}

		public ISnapDataEnumerator GetEnumerator() 
		{
			// The enumerator reads the shared storage directly. It records the count at creation
			// time.
			return new Enumerator(this._data);
		} //end GetEnumerator

		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)this.GetEnumerator();
		}
		/// <overload>
		/// Return the zero-based index of the first occurrence of a value in the <see cref='SnapDataList'/>.
		/// </overload>
		/// <summary>
		/// Returns the zero-based index of the first occurrence of a value in the <see cref='SnapDataList'/>.
		/// </summary>
		public int IndexOf(SnapData value)
		{
			int c		= this._data.Count;
			SnapData[] array	= this._data.Items;

			// Null is matched by a null slot; any other value is matched only by reference
			// identity, never by Equals.
			if(value==null)
			{
				for(int k=0;k<c;k++)
				{
					if(array[k]==null)
						return k;
				}
			}
			else
			{
				for(int k=0;k<c;k++)
				{
					if((object)value==(object)array[k])
						return k;
				}
			}
			return -1;
		}

		/// <summary>
		/// Returns the zero-based index of the first occurrence of a value in the <see cref='SnapDataList'/>.
		/// </summary>
		int IList.IndexOf(object value)
		{
			return IndexOf((SnapData)value);
		}

		/// <summary>
		/// Inserts an element into the <see cref='SnapDataList'/> at the
		/// specified index.
		/// </summary>
		public virtual void Insert(int index,SnapData value)
		{
			int count = this._data.Count;
			if(index<0)
				throw new ArgumentOutOfRangeException("index",index,"["+nameof (index)+"]");

			// An index equal to Count is allowed and appends at the end.
			if(index>count)
				throw new ArgumentOutOfRangeException("index",index,"[Index außerhalb des Bereichs.]");

			// The uniqueness check happens before growing or shifting, so a rejected insert
			// changes nothing.
			if(this._data.IsUnique)
				this.EnsureUnqueness(value);

			if(count==this._data.Items.Length)
				this._data.IncreaseCapacity(count+1);

			// Items from index to the end move up one slot. For example, Count 5 and index 2 move
			// the items at 2..4 to 3..5.
			if(index<count)
				Array.Copy((Array)this._data.Items,index,(Array)this._data.Items,index+1,count-index);

			this._data.Items[index]=value;
			_data.Count++;
		}

		/// <summary>
		/// Inserts an object into the <see cref='SnapDataList'/> at the
		/// specified index.
		/// </summary>
		void IList.Insert(int index,object value)
		{
			this.Insert(index,(SnapData)value);
		}

		/// <summary>
		/// Gets a useable <see cref="SnapDataList"/> given a 
		/// <see cref="SnapDataList"/> that is read-only
		/// Remarks::
		/// </summary>
		public static SnapDataList ReadOnly(SnapDataList collection)
		{
			if(collection==null)
				throw new ArgumentNullException("[Argument als Auflistung muss angegeben werden]");
			// The wrapper shares storage with the source, so later changes to the source show
			// through it.
			return new ReadOnlySnapDataList(collection._data);
		}

		/// <summary>
		/// Removes the first occurrence of a specific <see cref='SnapData'/> from the <see cref='SnapDataList'/>.
		/// </summary>
		public void Remove(SnapData value)
		{
			int index = this.IndexOf(value);
			if(index>=0)
				this.RemoveAt(index);
		}

		/// <summary>
		/// Removes the first occurrence of a specific <see cref='object'/> from the <see cref='SnapDataList'/>.
		/// </summary>
		void IList.Remove(object value)
		{
			this.Remove((SnapData)value);
		}

		/// <summary>
		/// Removes the element at the specified index of the <see cref='SnapDataList'/>.
		/// </summary>
		public virtual void RemoveAt(int index)
		{
			if(index<0)
				throw new ArgumentOutOfRangeException("index",index,"["+nameof (index)+"]");

			if(index>=this._data.Count)
				throw new ArgumentOutOfRangeException("index",index,"[Index außerhalb des Bereichs.]");

			// Count is decremented first, so last is the index of the slot that becomes empty
			// after the shift.
			int last			= --this._data.Count;
			SnapData[] items 	= _data.Items;
			if(index<last)
				Array.Copy((Array)items,index+1,(Array)items,index,last-index);
			// The old last slot is nulled so that it no longer holds a reference.
			items[last]=null;
		}

		/// <summary>
		/// Removes a range of elements from the <see cref='SnapDataList'/>.
		/// </summary>
		public virtual void RemoveRange(int index,int count)
		{
			if(index<0)
			{
				throw new ArgumentOutOfRangeException("index",index,"["+nameof (index)+"]");
			}

			if(count<0)
			{
				throw new ArgumentOutOfRangeException("count",count, "["+nameof (count)+"]");
			}

			if(index+count>this._data.Count)
			{
				throw new ArgumentException("[Argumentbereich out of range.]");
			}

			if(count==0) return;

			// Example: with Count 10, index 2 and count 3, Count becomes 7, items 5..9 move to
			// 2..6, and slots 7..9 are cleared.
			_data.Count -= count;
			if(index<_data.Count)
			{
				Array.Copy((Array)_data.Items,index+count,(Array)_data.Items,
					index,_data.Count-index);
			}
			Array.Clear((Array)_data.Items,_data.Count,count);
		}

		/// <summary>
		/// Reverses the order of the elements in the <see cref='SnapDataList'/>.
		/// </summary>
		public virtual void Reverse()
		{
			if(this._data.Count>1)
				Array.Reverse((Array)this._data.Items,0,this._data.Count);
		}

		/// <summary>
		/// Reverses the order of the elements in the specified range.
		/// </summary>
		public virtual void Reverse(int index,int count)
		{
			if(index<0)
			{
				throw new ArgumentOutOfRangeException("index",index,"["+nameof (index)+"]");
			}

			if(count<0)
			{
				throw new ArgumentOutOfRangeException("count",count, "["+nameof (count)+"]");
			}

			if(index+count>this._data.Count)
			{
				throw new ArgumentException("[Argumentbereich out of range.]");
			}

			// A range of zero or one items is left as it is.
			if(count>1 && this._data.Count>1)
				Array.Reverse((Array)this._data.Items,index,count);
		}

		/// <summary>
		/// Sorts the items of the <see cref='SnapDataList'/>.
		/// </summary>
		public virtual void Sort()
		{
			if(this._data.Count>1)
				Array.Sort(this._data.Items,0,this._data.Count);
		}

		/// <summary>
		/// Sorts the items of the <see cref='SnapDataList'/> using the given comparer.
		/// </summary>
		public virtual void Sort(IComparer comparer)
		{
			if(this._data.Count>1)
				Array.Sort((Array)this._data.Items,0,this._data.Count,comparer);
		}

		/// <summary>
		/// Sorts the specified Range of items of the <see cref='SnapDataList'/> using the given comparer.
		/// </summary>
		public virtual void Sort(int index,int count, IComparer comparer)
		{
			if(index<0)
			{
				throw new ArgumentOutOfRangeException("index",index,"["+nameof (index)+"]");
			}

			if(count<0)
			{
				throw new ArgumentOutOfRangeException("count",count, "["+nameof (count)+"]");
			}

			if(index+count>this._data.Count)
			{
				throw new ArgumentException("[Argumentbereich out of range.]");
			}

			if(count>1)
			{
				if(this._data.Count>1)
					Array.Sort((Array)this._data.Items,index,count,comparer);
			}
		}

		/// <summary>
		/// Creates a new array containing the elements of the <see cref='SnapDataList'/>.
		/// </summary>
		public SnapData[] ToArray()
		{
			SnapData[] rtn=new SnapData[this._data.Count];
			Array.Copy((Array)this._data.Items,(Array)rtn,this._data.Count);
			return rtn;
		}

		/// <summary>
		/// Sets the Capacity to the actual number of elements in the SnapDataList.
		/// </summary>
		public virtual void TrimToSize()
		{
			// Trimming an empty list gives 16 slots rather than zero, because SetCapacity treats
			// zero specially.
			this._data.SetCapacity(this._data.Count);
		}

		private void AddRange(SnapData[] array,int count)
		{
			// An empty range returns before the uniqueness scan and before any growth.
			if(count==0 )
				return;

			// Every item is checked against the existing contents before anything is copied, so a
			// duplicate leaves the list unchanged.
			if(this._data.IsUnique)
			{
				for(int k=0;k<count;k++)
				{
					this.EnsureUnqueness(array[k]);
					for(int j=0;j<k;j++)
						if((object)array[k]==(object)array[j])
							throw new NotSupportedException("[Das Element befinden sich bereits die SnapDataein und die Vereinigung es SnapDatas aktiviert.]");
				}
			}

			// Growth takes the larger of double the current length and the needed size. For
			// example, 4 slots plus 20 new items give 20 + Count.
			if(this._data.Count+count>_data.Items.Length)
				_data.IncreaseCapacity(this._data.Count+count);

			Array.Copy((Array)(array),0,(Array)(_data.Items),
				this._data.Count,count);
			this._data.Count += count;
		}

		/// <summary>
		/// Walks backward from the end. An item whose first occurrence lies before its own index is
		/// a duplicate. Index 0 cannot be a duplicate of an earlier item, so the loop stops at 1.
		/// </summary>
		private void EnsureUnqueness()
		{
			SnapData[] array = this._data.Items;
			for(int k=this._data.Count-1;k>0;k--)
			{
				if(IndexOf(array[k])<k)
					throw new InvalidOperationException("[Operation wird nicht unterstützt, als Duplikat wurde eine Element gefunden und die Vereinigung aktiviert.]");
			}
		}

		private void EnsureUnqueness(SnapData value)
		{
			if(IndexOf(value)>=0)
				throw new NotSupportedException("[Das Element befinden sich bereits die SnapDataein und die Vereinigung es SnapDatas aktiviert.]");
		}

		/// <summary>
		/// Like the check above, but a match at the given index is allowed, so a slot may be set to
		/// the value it already holds.
		/// </summary>
		private void EnsureUnqueness(SnapData value,int index)
		{
			int currentindex = IndexOf(value);
			if(currentindex>=0 && currentindex!=index)
				throw new NotSupportedException("[Das Element befinden sich bereits die SnapDataein und die Vereinigung es SnapDatas aktiviert.]");
		}

		#endregion
			[Serializable]
			[NotObfuscate]
		private sealed class Data
		{
			[NotObfuscate]
			public	const	int DefaultCapacity=16;
			[NotObfuscate]
			public	SnapData[] Items;
			[NotObfuscate]
			public	int	 Count;
			[NotObfuscate]
			public	bool IsUnique;

			public Data()
			{
			}

			/// <summary>
			/// Helper function that verifies that the given array and offset can be used with the given
			/// SnapDataList.
			/// </summary>
			public void Validate(Array array,int index)
			{
				if(array==null)
					throw new ArgumentNullException("strList");

				if(array.Rank>1)
					throw new ArgumentException("[Multi-dimensionalie Arrays werden nicht unterstützt.]","strList");

				// An empty list copied to index 0 is accepted for any array, even one of length
				// zero.
				if(index==0 && this.Count==0)
					return;

				if(index<0)
					throw new ArgumentOutOfRangeException("startIndex",index,"["+nameof (index)+"]");

				// The start index must lie inside the target array whenever there is something to
				// copy.
				if(index>=array.Length)
					throw new ArgumentException("[startIndex ist der Startwert] should be less than the Length of the Array","startIndex");

				if(this.Count>array.Length-index)
					throw new ArgumentException("[Die Destination array is not long enough.]","destinationArray");
			}

			/// <summary>
			/// Ensures that we have at least the desiredCapacity of entries available for us to use. Might result in an allocation
			/// and copy.
			/// </summary>
			public void IncreaseCapacity(int value)
			{
				// An empty array grows to 16 slots, otherwise to double its length. If the
				// requested size is larger, that size is used instead.
				int temp = this.Items.Length==0 ?  DefaultCapacity : this.Items.Length*2;
				if(temp<value)
					temp = value;
				this.SetCapacity(temp);
			}

			public void SetCapacity(int value)
			{
				if(value==this.Items.Length)
					return;

				// A requested capacity of zero gives Data.DefaultCapacity slots, not an empty array. Count is
				// zero on every path that reaches this.
				if(value==0)
				{
					this.Items	= new SnapData[DefaultCapacity];
					return;
				}

				SnapData[] array= new SnapData[value];
				// Only the first Count items are carried over; the rest of the new array stays
				// null.
				Array.Copy((Array)this.Items,(Array)array,this.Count);
				this.Items=array;
			}
		}

		[Serializable]
		private sealed class Enumerator:  ISnapDataEnumerator, System.Collections.IEnumerator
		{
			private	readonly Data		_data;
			private	int 				_count;
			private	int 				_index;

			internal Enumerator(Data data)
			{
				_data = data;
				// The count at creation time is kept so that MoveNext can detect additions or
				// removals made after it.
				_count=data.Count;
				this._index = -1;
			}

			public	SnapData Current
			{
				get
				{
					// Before the first MoveNext the index is -1, and after the end it equals the
					// count, so both states throw.
					if(_index<0 || _index >=_data.Count)
					{
						throw new InvalidOperationException("[Enumerator-Werte werden bei der ersten Wert zu haben nicht gelesen.]");
					}
					return _data.Items[_index];
				}
			}
			
			object IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}

			public bool MoveNext()
			{
				// Only a change in Count is detected. Replacing an item through the indexer keeps
				// Count, so it goes unnoticed.
				if(_count != _data.Count)
				{
					throw new InvalidOperationException("[Wird das Ergebnis für die Aktualisierung werden in der Auflistung im Enumerator.]");
				}
				return ++_index < _count;
			}

			public void Reset()
			{
				// Reset takes a new count, so an enumerator can be used again after the list has
				// changed.
				_count=_data.Count;
				this._index = -1;
			}
		}

		/// <summary>
		/// Returns a read-only <see cref='SnapDataList'/>
		/// <seealso cref="SnapDataList.ReadOnly"/>
		/// </summary>
		private sealed class ReadOnlySnapDataList : SnapDataList
		{
			/// <summary>
			/// Shares the source's storage without copying it.
			/// </summary>
			public ReadOnlySnapDataList(Data data):base(data)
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
					throw new NotSupportedException("[Die Kapazität wird nicht als Wert zu setzen, wegen es ist eine Schreibgeschützte [SnapDataList].]");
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


			public override bool IsUnique
			{
				get
				{
					return base.IsUnique;
				}
				set
				{
					throw new NotSupportedException("[IsUnique auf diesen nicht gesetzt werden weil es schreibgeschützt ist.]");
				}
			}

			public override SnapData this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new NotSupportedException("[Elemente Schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
				}
			}

			public override int Add(SnapData value)
			{
				throw new NotSupportedException("[Hinzufügen von Elemente Schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void AddRange(SnapDataList collection)
			{
				throw new NotSupportedException("[AddRange für Elemente Schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void AddRange(SnapData[] array)
			{
				throw new NotSupportedException("[AddRange für Elemente Schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void Clear()
			{
				throw new NotSupportedException("[Löschen aller Elemente für Elemente Schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override object Clone()
			{
				// The clone is a separate copy of the items, wrapped again so that it stays
				// read-only.
				return new ReadOnlySnapDataList(((SnapDataList)base.Clone())._data);
			}

			public override void Insert(int index,SnapData value)
			{
				throw new NotSupportedException("[Einfügen von Elementen für Elemente Schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void RemoveAt(int index)
			{
				throw new NotSupportedException("[Löschen der Elemente zu der entsprechenden Stelle für Elemente Schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void RemoveRange(int index, int count)
			{
				throw new NotSupportedException("[Löschen Reichweite von Elemente schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void Reverse()
			{
				throw new NotSupportedException("[Umkehren der Elemente schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void Reverse(int index, int count)
			{
				throw new NotSupportedException("[Umkehren der Elemente schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void Sort()
			{
				throw new NotSupportedException("[Umkehren der Elemente schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void Sort(IComparer comparer)
			{
				throw new NotSupportedException("[Sortierung der Elemente schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void Sort(int index, int count, IComparer comparer)
			{
				throw new NotSupportedException("[Sortierung der Elemente Schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}

			public override void TrimToSize()
			{
				throw new NotSupportedException("[TrimToSize für Elemente schreiben von rein gelesen [SnapDataList] nicht unterstützt.]");
			}
		}
	}

}
