using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.IO;
using System.Windows.Forms;
using Brivelin.PrilaZo;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// A list describing a collection of file system paths.
	/// </summary>
	[Serializable]
	public class PathList : IPathList, IList, ICloneable
	{
		/// <summary>
		/// The internal shared data
		/// </summary>
		[NineRays.Obfuscator.NotObfuscate]
		private readonly Data _data;

		/// <summary>
		/// The user path or display path, to show in browse dialog etc. This path must always point to a 
		/// file system path directly.
		/// </summary>
		[NonSerialized()]
		private string _userPath;

		/// <summary>
		/// The last used path.
		/// It is the path that was last used when storing to or loading a file(file dialog only!).
		/// So that you can store the path in your applications settings. Unlike the user path it can be
		/// any path (absolute, relative)
		/// </summary>
		[NonSerialized()]
		private string _lastUsedPath;      

		/// <summary>
		/// Initializes a new instance of the PathList class that shares the supplied data.
		/// </summary>
		private PathList(Data data)
		{
			// Shares the Data object instead of copying it, so a read-only wrapper always sees
			// changes made through the list it wraps.
			_data = data;
		}

		/// <summary>
		/// Initializes a new instance of the PathList class that is 
		/// empty and has the default initial capacity.
		/// </summary>
		public PathList()
		{
			// Starts with room for 16 items, so the first 16 adds need no reallocation.
			_data = new Data();
			_data.Items = new PathListItem[Data.InitialCapacity];
		}

		/// <summary>
		/// Initializes a new instance of the PathList class that has the specified initial capacity.
		/// </summary>
		/// <param name="capacity">The number of elements that the new list can initially store</param>
		public PathList(Int32 capacity)
		{
			// A capacity of zero is allowed; the first Add then grows the array to 16.
			if(capacity < 0)
				throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListCapacityError"), capacity, ExceptionMessages.ZeroOrGreaterOnly);
			_data = new Data();
			_data.Items = new PathListItem[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the PathList class that contains elements copied from the specified list and 
		/// has the same initial capacity as the number of elements copied.
		/// </summary>
		/// <param name="collection">The collection to copy</param>
		public PathList(PathList collection)
		{
			if(collection == null)
				throw new BaseArgumentNullException("collection");
			_data = new Data();
			_data.Items = new PathListItem[collection.Count];
			// Only the first Count slots of the source are copied; its spare slots past Count are
			// not included.
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the PathList class that contains elements copied from an array 
		/// and has a the same initial capacity as the number of elements.
		/// </summary>
		/// <param name="array">The <code>PathList</code> array to copy</param>
		public PathList(PathListItem[] array)
		{
			if(array == null)
				throw new BaseArgumentNullException("array");
			_data = new Data();
			_data.Items = new PathListItem[array.Length];
			AddRange(array, array.Length);
		}


		#region IPathList Members	
		/// <summary>
		/// sets or gets the capacity of the list.
		/// </summary> 
		public virtual int Capacity
		{
			get { return _data.Items.Length; }
			set
			{
				// Capacity can never go below Count, so shrinking never drops stored items.
				if(value < _data.Count)
					throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListCapacityError"), value, ExceptionMessages.ValueMustBeGreaterThenOrEqualToCount);
				_data.SetCapacity(value);
			}
		}

		/// <summary>
		/// gets the number of elements actually contained in the list.
		/// </summary> 
		public int Count
		{
			get { return _data.Count; }
		}

		/// <summary>
		/// checks if the list has a fixed size.
		/// </summary> 
		public virtual bool IsFixedSize
		{
			get { return false; }
		}

		/// <summary>
		/// checks if the list is read only.
		/// </summary> 
		public virtual bool IsReadOnly
		{
			get { return false; }
		}

		/// <summary>
		/// gets if the list is synchronized (thread safe).
		/// </summary> 
		public bool IsSynchronized
		{
			get { return false; }
		}

		/// <summary>
		/// checks if the list contains unique objects only, so no object 
		/// is contained in the list twice.
		/// </summary>
		public virtual bool IsUnique
		{
			get { return _data.IsUnique; }
			set
			{
				// Turning uniqueness on checks the current items first and throws if any
				// duplicates exist; turning it off is never checked.
				if(value == _data.IsUnique) return;
				if(value) EnsureUnique();
				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// gets or sets an element at the specified index.
		/// </summary>
		public virtual PathListItem this[int index]
		{
			get
			{
				if(index < 0)
                    throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, ExceptionMessages.ZeroOrGreaterOnly);
				if(index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, "index out of range");
				return _data.Items[index];
			}
			set
			{
				if(index < 0)
                    throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, ExceptionMessages.ZeroOrGreaterOnly);
				if(index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, "index out of range");

				// In unique mode an item may be set back to its own index, but not to a slot while
				// it already sits elsewhere in the list.
				if(_data.IsUnique) IsValueUnique(value, index);
				_data.Items[index] = value;
			}
		}

		/// <summary>
		/// gets or sets an element at the specified index.
		/// </summary>
		object IList.this[int index]
		{
			get { return this[index]; }
			set { this[index] = (PathListItem)value; }
		}

		/// <summary> 
		/// gets an object that can be used to synchronized the list.
		/// </summary> 
		public object SyncRoot
		{
			// Locking on the shared Data covers a list and every read-only wrapper made from it.
			get { return _data; }
		}
		#endregion

		/// <summary>
		/// user path must always end with a back slash!
		/// </summary>
		public string UserPath
		{
			get{ return _userPath; }
			set { _userPath = value; }
		}

		/// <summary>
		/// The last used path, see <see cref="GetLastUsedPath"/>.
		/// </summary>
		public string LastUsedPath
		{
			get{ return _lastUsedPath; }
			set { _lastUsedPath = value; }
		}

		#region IPathList Members
		/// <summary>
		/// adds an element to the end of the list.
		/// </summary> 
		public virtual int Add(PathListItem value)
		{
			if(_data.IsUnique) IsValueUnique(value);
			int index = _data.Count;
			// Grows only when the array is full, doubling it, so a run of adds reallocates rarely:
			// 16, 32, 64 and so on.
			if(index == _data.Items.Length)
			{
				_data.EnsureCapacity(index + 1);
			}
			_data.Items[index] = value;
			// Post-increment returns the index the item was stored at, then counts it.
			return _data.Count++;			
		}

		/// <summary>
		/// Adds an object to the end of the Collection.
		/// </summary>
		/// <param name="value">The PathListItem to be added to the end of the PathList</param>
		/// <returns><code>Index</code> successfully added</returns>
		int IList.Add(object value)
		{
			return Add((PathListItem)value);
		}

		/// <summary>
		/// add the elements of an object to the end of the list.
		/// </summary> 
		public virtual void AddRange(PathList collection)
		{
			if(collection == null)
                throw new BaseArgumentNullException("collection");
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// add the elements of an array to the end of the list.
		/// </summary> 
		public virtual void AddRange(PathListItem[] array)
		{
			if(array == null)
                throw new BaseArgumentNullException("array");
			AddRange(array, array.Length);
		}

		/// <summary>
		/// searches for the specified object and returns its index.
		/// </summary> 
		public int BinarySearch(PathListItem value, IComparer comparer)
		{
			// BinarySearch expects the items to be sorted by the same comparer, and only the first
			// Count slots are searched.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		/// searches for the specified object and returns its index.
		/// </summary> 
		public int BinarySearch(int index, int count, PathListItem value, IComparer comparer)
		{
			if(index < 0)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, ExceptionMessages.ZeroOrGreaterOnly);
			if(count < 0)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListCount"), count, ExceptionMessages.ZeroOrGreaterOnly);
			if(index + count > _data.Count)
                throw new ArgumentException("Value of 'index' and 'count' is out of range.");
			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <summary>
		/// removes all elements from the list.
		/// </summary> 
		public virtual void Clear()
		{
			if(_data.Count == 0) return;
			// Clearing the slots drops references so removed items can be collected; capacity is
			// kept.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// creates a copy of the list.
		/// </summary> 
		public virtual object Clone()
		{
			PathList tmp = new PathList(_data.Count);
			Array.Copy(_data.Items, 0, tmp._data.Items, 0, _data.Count);
			tmp._data.Count = _data.Count;
			// Clone copies item references, not the items, so both lists hold the same
			// PathListItem objects.
			tmp._data.IsUnique = _data.IsUnique;
			return tmp;
		}

		/// <summary>
		/// checks if the list contains the specified object.
		/// </summary>
		public bool Contains(PathListItem value)
		{
			return IndexOf(value) >= 0;
		}

		/// <summary>
		/// checks if the list contains the specified object.
		/// </summary>
		bool IList.Contains(object value)
		{
			return Contains((PathListItem)value);
		}

		/// <summary>
		/// copies the list or parts of it into an array.
		/// </summary>
		public void CopyTo(PathListItem[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}

		/// <summary>
		/// copies the list or parts of it into an array.
		/// </summary>
		public void CopyTo(PathListItem[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}

		/// <summary> 
		/// copies the list or parts of it into an array.
		/// </summary> 
		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			// Argument checks happen before the copy, so a bad target array leaves it unchanged.
			_data.VerifyCopyToArguments(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}

		/// <summary>
		/// gets an enumerator, which can iterate through the list and
		/// return the contained objects.
		/// </summary>
		public IPathEnumerator GetEnumerator()
		{
			return new Enumerator(_data); 
		}

		/// <summary>
		/// gets an enumerator, which can iterate through the list and
		/// return the contained objects.
		/// </summary>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)GetEnumerator();
		}

		/// <summary>
		/// searches for the specified object and returns its index.
		/// </summary>
		public int IndexOf(PathListItem value)
		{
			int size = _data.Count;
			PathListItem[] items = _data.Items;
			if(value == null)
			{
				for(int i = 0; i < size; i++)
					if(items[i] == null) return i;
			}
			else
			{
				for(int i = 0; i < size; i++)
					if(object.ReferenceEquals(value, items[i])) return i;
			}
			return -1;
		}

		/// <summary>
		/// searches for the specified object and returns its index.
		/// </summary> 
		int IList.IndexOf(object value)
		{
			return IndexOf((PathListItem)value);
		}

		/// <summary>
		/// inserts an element into the list at the specified index.
		/// </summary> 
		public virtual void Insert(int index, PathListItem value)
		{
			int size = _data.Count;
			if(index < 0)
                    throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, ExceptionMessages.ZeroOrGreaterOnly);
			if(index > size)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, "index out of range");
			if(_data.IsUnique) IsValueUnique(value);
			// An insert at index Count appends; otherwise later items move up one slot to make
			// room.
			if(size == _data.Items.Length)
			{				
				_data.EnsureCapacity(size + 1);
			}
			if(index < size)
			{
				Array.Copy(_data.Items, index, _data.Items, index + 1, size - index);
			}
			_data.Items[index] = value;
			_data.Count++;
		}

		/// <summary>
		/// inserts an element into the list at the specified index.
		/// </summary> 
		void IList.Insert(int index, object value)
		{
			Insert(index, (PathListItem)value);
		}

		/// <summary>
		/// returns a read-only list wrapper for the specified list.
		/// </summary>
		public static PathList ReadOnly(PathList collection)
		{
			if(collection == null) 
                throw new BaseArgumentNullException("collection");
			// The wrapper shares the data, so it is a live view and not a snapshot.
			return new ReadOnlyPathList(collection._data);
		}

		/// <summary>
		/// removes first occurrence of a specific object from the list.
		/// </summary>
		public void Remove(PathListItem value)
		{
			int found = IndexOf(value);
			if(found >= 0)
				RemoveAt(found);
		}

		/// <summary>
		/// removes first occurrence of a specific object from the list.
		/// </summary>
		void IList.Remove(object value)
		{
			Remove((PathListItem)value);
		}

		/// <summary>
		/// removes the element at the specified index.
		/// </summary>
		public virtual void RemoveAt(int index)
		{
			if(index < 0)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, ExceptionMessages.ZeroOrGreaterOnly);
			if(index >= _data.Count)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, "index out of range");
			Data tmp = _data;
			// Count is reduced first so size is the new last index; items after index move down
			// and that last slot is cleared.
			int size = --tmp.Count;
            PathListItem[] items = _data.Items;
			if (index < size)
			{
				Array.Copy(items, index + 1, items, index, size - index);
			}
			items[size] = null;
		}

		/// <summary>
		/// removes a range of elements from the list.
		/// </summary>
		public virtual void RemoveRange(int index, int count)
		{
			if(index < 0)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, ExceptionMessages.ZeroOrGreaterOnly);
			if(count < 0)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListCount"), count, ExceptionMessages.ZeroOrGreaterOnly);
			if(index + count > _data.Count)
                throw new ArgumentException("Value of 'index' and 'count' is out of range.");
			if(count == 0) return;
			 // Count is lowered before the move, so _data.Count - index is the number of trailing
			 // items to shift; for Count 10, index 2, count 3 it moves 5.
			 _data.Count -= count;
			if(index < _data.Count)
			{
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			// Clears the now unused tail so no stale references stay past Count.
			Array.Clear(_data.Items, _data.Count, count);
		}

		/// <summary>
		/// reverses the order of all elements in the list.
		/// </summary>
		public virtual void Reverse()
		{
			if(_data.Count > 1)
				Array.Reverse(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// reverses the order of the specified part of all element in the list.
		/// </summary> 
		public virtual void Reverse(int index, int count)
		{
			if(index < 0)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, ExceptionMessages.ZeroOrGreaterOnly);
			if(count < 0)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListCount"), count, ExceptionMessages.ZeroOrGreaterOnly);
			if(index + count > _data.Count)
                throw new ArgumentException("Value of 'index' and 'count' is out of range.");
			if(count > 1 && _data.Count > 1) 
				Array.Reverse(_data.Items, index, count);
		}

		/// <summary>
		/// sorts the list or part of it.
		/// </summary>
		public virtual void Sort()
		{
			if(_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// sorts list or part of it.
		/// </summary>
		public virtual void Sort(IComparer comparer)
		{
			if(_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count, comparer);
		}

		/// <summary>
		/// sorts list or part of it.
		/// </summary>
		public virtual void Sort(int index, int count, IComparer comparer)
		{
			if(index < 0)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, ExceptionMessages.ZeroOrGreaterOnly);
			if(count < 0)
                throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListCount"), count, ExceptionMessages.ZeroOrGreaterOnly);
			if(index + count > _data.Count)
                throw new ArgumentException("Value of 'index' and 'count' is out of range.");
			if(count > 1 && _data.Count > 1) 
				Array.Sort(_data.Items, index, count, comparer);
		}

		/// <summary>
		/// copy all elements into a native array.
		/// </summary>
		public PathListItem[] ToArray()
		{
			PathListItem[] tmp = new PathListItem[_data.Count];
			Array.Copy(_data.Items, tmp, _data.Count);
			return tmp;
		}

		/// <summary>
		/// sets the capacity to the number of elements actually contained in the list.
		/// </summary>
		public virtual void TrimToSize()
		{
			// With Count zero, SetCapacity resets to 16 slots instead of an empty array.
			_data.SetCapacity(_data.Count);
		}
		#endregion

		/// <summary>
		/// Returns the user path or if its null or empty the default storage path
		/// </summary>
		/// <returns>A file system path</returns>
		public String GetUserPath()
		{
			// An unset user path falls back to the local storage path, so a caller always gets a
			// directory.
			if(String.IsNullOrEmpty(_userPath)) 
				return GlobalConfig.GetLocalStoragePath(true);
			return _userPath;
		}

		/// <summary>
		/// Returns the last used path which is the last path that was used for
		/// for loading a file or writing to it. The last used path is returned
		/// unconditionally, so it can even be a relative path, what you need to
		/// be aware of when using it! To be sure that a valid path is returned
		/// use <see cref="GetUserPath"/>.
		/// </summary>
		/// <returns>A file system path</returns>
		public String GetLastUsedPath()
		{
			if(String.IsNullOrEmpty(_lastUsedPath)) 
				return GetDefaultPath();
			return _lastUsedPath;
		}

		/// <summary>
		/// Returns the path that is used at first by default 
		/// which is the path stored in the first entry of 
		/// the list. If the list is empty NULL is returned.
		/// </summary>
		/// <returns>A file system path</returns>
		public String GetDefaultPath()
		{
			if(Count<1) return null;				
			return this[0].Path;
		}

		/// <summary>
		/// Returns the PathListItem at the first position.
		/// </summary>
		/// <returns>The PathListItem</returns>
		public PathListItem GetDefaultPathListItem()
		{
			if(Count<1) return null;				
			return this[0];
		}

		/// <summary>
		/// Takes a relative path and returns an absolute valid path from it.
		/// </summary>
		/// <param name="relativePath">The relative path</param>
		/// <returns>An absolute path</returns>
		public String GetAbsolutePath(String relativePath)
		{
			if(Count<1) return null;							

			// Roots are tried in list order and the first that resolves wins, so order sets which
			// root has priority.
			IPathEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext())
			{
				String path = enumerator.Current.GetAbsolutePath(relativePath);
				if(path != null)
					return path;
			}
			return null;
		}

		/// <summary>
		/// Tries to find the supplied path and returns a valid relative path from it.
		/// </summary>
		/// <param name="filePath">An absolute file system path</param>
		/// <returns>A relative path</returns>
		public String GetRelativePath(String filePath)
		{
            if (Count < 1) return null;
			IPathEnumerator enumerator = GetEnumerator();
			// The first root that prefixes the file path gives the result, so a shorter root
			// listed earlier wins over a longer one listed later.
			while(enumerator.MoveNext())
			{
				String path = enumerator.Current.GetRelativePath(filePath);
				if(path != null)
					return path;
			}
			return null;
		}                        

		/// <summary>
		/// Add a new path to the list of paths.
		/// </summary>
		/// <param name="path">The path to add</param>
		/// <returns>The index of the new path entry</returns>
		public int AddPath(String path)
		{
			return AddPath(path, PathFlags.None);
		}

		/// <summary>
		/// Add a new path to the list of paths with specified flags.
		/// </summary>
		/// <param name="path">The path to add</param>
		/// <param name="pathFlags">The path flags <see description="PathFlags"/></param>
		/// <returns>The index of the new path entry</returns>
		public int AddPath(String path, PathFlags pathFlags)
		{
			PathListItem item = new PathListItem(path, pathFlags);
			return Add(item);
		}

		/// <summary>
		/// Adds a splitted file system path by using
		/// the 'basePath' as the first part
		/// and the 'subPath' as the second part, both
		/// parts are combined 
		/// using <code>System.IO.Path.Combine()</code>.
		/// </summary>
		/// <param name="basePath">The first part of the file system path</param>
		/// <param name="subPath">The second part of the file system path</param>
		/// <returns>The index of the new path entry</returns>
		public int AddSplittedPath(String basePath, String subPath)
		{
			return AddSplittedPath(basePath, subPath, PathFlags.None);
		}

		/// <summary>
		/// Adds a splitted file system path by using
		/// the 'basePath' as the first part
		/// and the 'subPath' as the second part, both
		/// parts are combined 
		/// using <code>System.IO.Path.Combine()</code>.
		/// </summary>
		/// <param name="basePath">The first part of the file system path</param>
		/// <param name="subPath">The second part of the file system path</param>
		/// <param name="pathFlags">The path flags <see description="PathFlags"/></param>
		/// <returns>The index of the new path entry</returns>
		public int AddSplittedPath(String basePath, String subPath, PathFlags pathFlags)
		{
			// Returns -1 instead of throwing when either part is null, and nothing is added.
			if(basePath == null || subPath == null) return -1;
			// The second part may be a list ("Image;Materials\Texture"): one entry a path, the
			// index returned is the first one's.
			int index = -1;
			foreach(String part in subPath.Split(';'))
			{
				int added = Add(new PathListItem(Path.Combine(basePath, part), pathFlags));
				if(index < 0) index = added;
			}
			return index;
		}        

		private void AddRange(PathListItem[] range, int count)
		{
			// Only the first count items of range are checked and copied.
			if(count == 0) return;
			if(_data.IsUnique)
			{
				for(int i = 0; i < count; i++)
				{
					// This checks against items already in the list and against the items before
					// it in range.
					IsValueUnique(range[i]);
					for(int j = 0; j < i; j++)
						if(object.ReferenceEquals(range[i], range[j]))
							throw new System.NotSupportedException("PathList is unique but contains duplicate items.");
				}
			}
			// Grows once to hold the whole range instead of once per item.
			if(_data.Count + count > _data.Items.Length)
			{
				_data.EnsureCapacity(_data.Count + count);
			}
			Array.Copy(range, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}

		private void EnsureUnique()
		{
			PathListItem[] items = _data.Items;
			// Index 0 needs no check, since IndexOf can never find an item earlier than the first
			// slot.
			for(int i = _data.Count - 1; i > 0; i--)
			{
				// IndexOf returns the first match, so an index below i means the same item also
				// appears earlier.
				if(IndexOf(items[i]) < i)
                    throw new System.InvalidOperationException("Cannot set 'IsUnique' to 'true' when the PathList contains duplicate items.");
			}
		}


		private void IsValueUnique(PathListItem item)
		{
			if(IndexOf(item) >= 0)
                throw new System.NotSupportedException("PathList is unique but contains duplicate items.");
		}

		private void IsValueUnique(PathListItem item, int indexToSet)
		{
			int found = IndexOf(item);
			if(found >= 0)
			{
				if(found != indexToSet)
                    throw new System.NotSupportedException("PathList is unique but contains duplicate items.");
			}
		}

		/// <summary>
		/// Contains information and fundamental methods
		/// for <see cref="PathList"/>.
		/// </summary>
		[Serializable]
		[NineRays.Obfuscator.NotObfuscate]
		private sealed class Data
		{
			/// <summary>
			/// Growth starts from this size when the array is empty, and SetCapacity(0) also resets
			/// to it.
			/// </summary>
			[NineRays.Obfuscator.NotObfuscate]
			public const int InitialCapacity = 16;
			[NineRays.Obfuscator.NotObfuscate]
			public PathListItem[] Items;
			[NineRays.Obfuscator.NotObfuscate]
			public int Count;
			[NineRays.Obfuscator.NotObfuscate]
			public bool IsUnique = false;
			public Data()
			{
			}
			public void VerifyCopyToArguments(Array array, int index)
			{
				if(array == null)
                    throw new BaseArgumentNullException("array");
				if(array.Rank > 1)
                    throw new ArgumentException("Another multidimensional array was not expected.", "array");
				// An empty list may copy to index 0 even of an empty array, which the later range
				// checks would reject.
				if(index == 0 && Count == 0) return;
				if(index < 0)
                    throw new BaseArgumentOutOfRangeException(ResourceHelper.GetString("IOPathListIndex"), index, ExceptionMessages.ZeroOrGreaterOnly);
				if(index >= array.Length)
                    throw new ArgumentException("Array must be one-dimensional.", ResourceHelper.GetString("IOPathListIndex"));
				if(Count > array.Length - index)
                    throw new ArgumentException("Collection itself cannot fit in 'array' starting at 'arrayIndex'.", "array");
			}
			public void EnsureCapacity(int minimum)
			{
				// Doubling unless the array is empty; if doubling is still too small, the
				// requested minimum is used, as for a large AddRange.
				int newCapacity = ((Items.Length == 0) ? InitialCapacity : (Items.Length * 2));
				if(newCapacity < minimum) newCapacity = minimum;
				SetCapacity(newCapacity);
			}
			public void SetCapacity(int value)
			{
				if(value == Items.Length) return;
				// A capacity of zero becomes 16 slots, so Items is never a zero-length array after
				// this call.
				if(value == 0)
				{
					Items = new PathListItem[InitialCapacity];
					return;
				}
				PathListItem[] tmp = new PathListItem[value];
				// Copies only the first Count items; callers keep value at Count or more, so
				// nothing is lost.
				Array.Copy(Items, tmp, Count);
				Items = tmp;
			}
		}        

		/// <summary>
		/// An <see cref="IPathEnumerator"/> which is able to 
		/// iterate through a <see cref="PathList"/> collection.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IPathEnumerator, IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;

			/// <summary>
			/// Initializes a new instance of the Enumerator class.
			/// </summary>
			internal Enumerator(Data data)
			{
				_data = data;
				// Count is recorded so MoveNext can tell the list changed size; a change that
				// keeps the count, such as setting an item, is not noticed.
				_count = data.Count;
				_index = -1;
			}

			/// <summary>
			/// gets the current enumerated element.
			/// </summary>
			public PathListItem Current
			{
				get
				{
					if(_index < 0 || _index >= _data.Count)
                        throw new System.InvalidOperationException("Out of enumerated list.");
					return _data.Items[_index];
				}
			}

			/// <summary>
			/// gets the current enumerated element.
			/// </summary>
			object IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}

			/// <summary>
			/// moves to the next element if available.
			/// </summary>
			public bool MoveNext()
			{
				// Throws on the next MoveNext once items were added or removed during iteration.
				if(_count != _data.Count)
                    throw new System.InvalidOperationException("List was modified.");
				return ++_index < _count;
			}

			/// <summary>
			/// Resets the enumerator to the first ELement in the Collection.
			/// </summary>
			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}
		
		/// <summary>
		/// A read only PathList object.
		/// </summary>
		private sealed class ReadOnlyPathList : PathList
		{
			/// <summary>
			/// Initializes a new instance of the <see cref="ReadOnlyPathList"/>.
			/// </summary> 
			public ReadOnlyPathList(Data data) : 
				base(data)
			{
			}

			/// <summary>
			/// gets or sets the capacity of the list.
			/// </summary> 
			public override int Capacity
			{
				get { return base.Capacity; }
				set { throw new System.NotSupportedException("List is read only."); }
			}

			/// <summary>
			/// gets if the list is fixed size (true).
			/// </summary> 
			public override bool IsFixedSize
			{
				get { return true; }
			}

			/// <summary>
			/// gets if the list is read only (true).
			/// </summary>
			public override bool IsReadOnly
			{
				get { return true; }
			}

			/// <summary>
			/// checks if the list contains unique objects only, so no object 
			/// is contained in the list twice.
			/// </summary>
			public override bool IsUnique
			{
				get { return base.IsUnique; }
				set { throw new System.NotSupportedException("List is read only."); }
			}
			
			/// <summary>
			/// gets or sets an element at the specified index.
			/// </summary>
			public override PathListItem this[int index]
			{
				get { return base[index]; }
				set { throw new System.NotSupportedException("List is read only."); }
			}

			/// <summary>
			/// adds an element to end of the list.
			/// </summary> 
			public override int Add(PathListItem value)
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary> 
			/// add the elements of an object to the end of the list.
			/// </summary> 
			public override void AddRange(PathList collection)
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary> 
			/// add the elements of an array to the end of the list.
			/// </summary> 
			public override void AddRange(PathListItem[] array)
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary>
			/// removes all elements from the list.
			/// </summary>
			public override void Clear()
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary>
			/// creates a copy of the list.
			/// </summary>
			public override object Clone()
			{
				// The Clone method of the base list returns 
				// an object of no read only type.
				return new ReadOnlyPathList(((PathList)base.Clone())._data);
			}

			/// <summary>
			/// inserts an element into the list at the specified index.
			/// </summary>
			public override void Insert(int index, PathListItem value)
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary>
			/// removes the element at the specified index.
			/// </summary>
			public override void RemoveAt(int index)
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary>
			/// removes a range of elements from the list.
			/// </summary>
			public override void RemoveRange(int index, int count)
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary>
			/// reverses the order of all elements in the list.
			/// </summary>
			public override void Reverse()
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary>
			/// reverses the order of the specified part of all element in the list.
			/// </summary>
			public override void Reverse(int index, int count)
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary>
			/// sorts the list or part of it.
			/// </summary>
			public override void Sort()
			{
				throw new System.NotSupportedException("List is read only.");
			}
        
			/// <summary>
			/// sorts the list or part of it.
			/// </summary>
			public override void Sort(IComparer comparer)
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary>
			/// sorts the list or part of it.
			/// </summary>
			public override void Sort(int index, int count, IComparer comparer)
			{
				throw new System.NotSupportedException("List is read only.");
			}

			/// <summary>
			/// sets the capacity to the number of elements actually contained in the list.
			/// </summary>
			public override void TrimToSize()
			{
				throw new System.NotSupportedException("List is read only.");
			}
		}
	}
}
