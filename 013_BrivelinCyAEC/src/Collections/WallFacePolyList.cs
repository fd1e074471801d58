/*
 * Stores WallFacePoly items in a growable array list that can optionally reject duplicates. All
 * state lives in a nested Data object holding the backing array, the live count and the uniqueness
 * flag. The list reads and writes that object directly, and other members of the class share the
 * same instance by reference. Growth goes through EnsureCapacity, which picks a size and hands it
 * to Realloc. When IsUnique is set, each addition is checked against the current items with
 * IndexOf before anything is copied.
 */
#define Brivelin_CyAEC_Elements_Wall_WallFacePoly

using System;
using System.Collections;

using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Collections {
	[System.Serializable()]
	public partial class WallFacePolyList : IWallFacePolyList, IWallFacePolyCollection, IList, ICollection, IEnumerable, System.ICloneable {
		#region Data
		/// <summary>
		/// Keeps the backing array, the count and the uniqueness flag in one object, so the list,
		/// its read-only wrapper and its enumerators can share them by reference.
		/// </summary>
		[System.Serializable()]
		[NineRays.Obfuscator.NotObfuscateAttribute()]
		private sealed class Data {
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public const int DefaultCapacity = 16;

			/// <summary>
			/// Only the first Count entries are list items; slots from Count up to Items.Length are
			/// spare capacity.
			/// </summary>
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public Brivelin.CyAEC.Elements.Wall.WallFacePoly[] Items;

			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public int Count;

			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public bool IsUnique;

			public Data() {
			}

			
			/// <summary>
			/// The early return lets an empty list copy to index 0 of a zero-length array, which
			/// the arrayIndex &gt;= array.Length test would otherwise reject.
			/// </summary>
			public void CheckCopyToParameters(System.Array array, int arrayIndex) {
				if (array == null)
					throw new ArgumentNullException("array");
				if (array.Rank > 1)
					throw new ArgumentException("Cannot copy to a multidimensional array", "array");
				if (arrayIndex == 0 && Count == 0)
					return;
				if (arrayIndex < 0)
					throw new ArgumentOutOfRangeException("arrayIndex", arrayIndex, "arrayIndex cannot be less then zero");
				if (arrayIndex >= array.Length)
					throw new ArgumentException("arrayIndex must be smaller then the size of array", "arrayIndex");
				if (Count > array.Length - arrayIndex)
					throw new ArgumentException("count is greater then the number of elements from index to the end of the array", "array");
			}

			/// <summary>
			/// Takes double the current length, or DefaultCapacity when the array is empty, and
			/// uses the requested capacity instead if that is larger. For example, length 16 with
			/// 40 needed gives 40, while 20 needed gives 32.
			/// </summary>
			public void EnsureCapacity(int capacity) {
				int newCapacity = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;
				if (newCapacity < capacity)
					newCapacity = capacity;
				Realloc(newCapacity);
			}

			/// <summary>
			/// Copies only the first Count items, so callers must pass a size no smaller than
			/// Count. A size of zero yields a DefaultCapacity array unless the array is already
			/// zero-length, in which case the first test returns.
			/// </summary>
			public void Realloc(int size) {
				if (size == Items.Length)
					return;
				if (size == 0) {
					Items = new Brivelin.CyAEC.Elements.Wall.WallFacePoly [DefaultCapacity];
					return;
				}
				Brivelin.CyAEC.Elements.Wall.WallFacePoly[] array = new Brivelin.CyAEC.Elements.Wall.WallFacePoly [size];
				System.Array.Copy(Items, array, Count);
				Items = array;
			}
		}
		
		#endregion
		
		#region Fields
		[NineRays.Obfuscator.NotObfuscateAttribute()]
		private readonly Data _data;
		#endregion
		
		#region Ctors
		private WallFacePolyList(Data data) {
			_data = data;
		}

		public WallFacePolyList() {
			_data = new Data();
			_data.Items = new Brivelin.CyAEC.Elements.Wall.WallFacePoly [Data.DefaultCapacity];
		}

		/// <summary>
		/// A capacity of zero gives a zero-length array; the first growth then jumps to
		/// DefaultCapacity.
		/// </summary>
		public WallFacePolyList(int capacity) {
			if (capacity < 0)
				throw new ArgumentOutOfRangeException("capacity", capacity, "capacity is less then zero");
			_data = new Data();
			_data.Items = new Brivelin.CyAEC.Elements.Wall.WallFacePoly [capacity];
		}

		/// <summary>
		/// The new list starts with IsUnique false, so AddRange copies the items without duplicate
		/// checks.
		/// </summary>
		public WallFacePolyList(WallFacePolyList collection) {
			if (collection == null)
				throw new ArgumentNullException("collection");
			_data = new Data();
			_data.Items = new Brivelin.CyAEC.Elements.Wall.WallFacePoly [collection.Count];
			AddRange(collection._data.Items, collection.Count);
		}

		public WallFacePolyList(Brivelin.CyAEC.Elements.Wall.WallFacePoly[] array) {
			if (array == null)
				throw new ArgumentNullException("array");
			_data = new Data();
			_data.Items = new Brivelin.CyAEC.Elements.Wall.WallFacePoly [array.Length];
			AddRange(array, array.Length);
		}
		#endregion
		
		#region Capacity
		/// <summary>
		/// Setting it reallocates the backing array, so values below Count are refused to keep
		/// every item.
		/// </summary>
		public virtual int Capacity {
			get {
				return _data.Items.Length;
			}
			set {
				if (value < _data.Count)
					throw new ArgumentOutOfRangeException("value", value, "value is less then Count");
				_data.Realloc(value);
			}
		}
		#endregion
		
		#region Count
		public int Count {
			get {
				return _data.Count;
			}
		}
		#endregion
		
		#region IsFixedSize
		public virtual bool IsFixedSize {
			get {
				return false;
			}
		}
		#endregion
		
		#region IsReadOnly
		public virtual bool IsReadOnly {
			get {
				return false;
			}
		}
		#endregion
		
		#region IsSynchronized
		public bool IsSynchronized {
			get {
				return false;
			}
		}
		#endregion
		
		#region IsUnique
		public virtual bool IsUnique {
			get {
				return _data.IsUnique;
			}
			// Turning the flag on first scans for existing duplicates and leaves it off if any are
			// found. Turning it off needs no check.
			set {
				if (value == _data.IsUnique)
					return;
				if (value)
					ValidateNoDups();
				_data.IsUnique = value;
			}
		}
		#endregion
		
		#region ValidateNoDups
		/// <summary>
		/// Walks back from the last item and asks IndexOf for each. A first match at a lower index
		/// means an equal item sits earlier. Index 0 is skipped because nothing precedes it. The
		/// cost grows with the square of Count.
		/// </summary>
		private void ValidateNoDups() {
			Brivelin.CyAEC.Elements.Wall.WallFacePoly[]items = _data.Items;
			for (int i = _data.Count - 1; i > 0; --i) {
				if (IndexOf(items[i]) < i)
					throw new InvalidOperationException("WallFacePolyList.IsUnique cannot be true as this list contains duplicate items");
			}
		}
		#endregion
		
		#region AddRange
		/// <summary>
		/// When the list is unique, each incoming item is checked against the list and against the
		/// earlier items of the same array before any is copied, so a rejected batch leaves the
		/// list unchanged. Two nulls count as equal.
		/// </summary>
		private void AddRange(Brivelin.CyAEC.Elements.Wall.WallFacePoly[]array, int count) {
			if (count == 0)
				return;
			if (_data.IsUnique)
				for (int i = 0; i < count; ++i) {
					Debug_VerifyUnique(array[i]);
					for (int j = 0; j < i; ++j)
						if (array[i] == null ? array[j] == null : array[i].Equals(array[j]))
							throw new NotSupportedException("this list does not allow duplicates");
				}
			// Grows only when the batch does not fit in the spare slots.
			if (_data.Count + count > _data.Items.Length)
				_data.EnsureCapacity(_data.Count + count);
			System.Array.Copy(array, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}
		#endregion
		
		#region Debug_VerifyUnique
		/// <summary>
		/// Throws if value already occurs anywhere in the list, using the equality rules of
		/// IndexOf.
		/// </summary>
		private void Debug_VerifyUnique(Brivelin.CyAEC.Elements.Wall.WallFacePoly value) {
			if (IndexOf(value) >= 0) {

				throw new NotSupportedException("this list does not allow duplicates");
			}
		}
		#endregion
		
		#region Debug_VerifyUnique
		/// <summary>
		/// Used when replacing the item at index. A match at that same index is allowed, so writing
		/// back the same or an equal item succeeds.
		/// </summary>
		private void Debug_VerifyUnique(Brivelin.CyAEC.Elements.Wall.WallFacePoly value, int index) {
			int i = IndexOf(value);
			if (i >= 0) {
				if (i != index) {

					throw new NotSupportedException("this list does not allow duplicates");
				}
			}
		}
		#endregion
	}
}
