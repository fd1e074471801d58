/*
 * Keeps ColoredLine3 values in order in a private generic List and hands every count, index,
 * search, insert and remove call straight to it. Walking the items goes through a nested
 * enumerator that reads that same backing list by position. Because it reads the live list rather
 * than a copy, later changes to the list show up in a walk that is still running.
 */
namespace Brivelin.MeltaBex.Collections {
	using System;
	using System.Collections.Generic;
	using Brivelin.MeltaBex.Public;

	/// <summary>
	/// A typed list of ColoredLine3 objects.
	/// </summary>
	[Serializable]
	public class ColoredLine3List : IColoredLine3List {
		private readonly List<ColoredLine3> items = new List<ColoredLine3>();
		/// <summary>
		/// Excluded from serialization, so a deserialized list starts with no lock object and
		/// SyncRoot makes a new one the first time it is read.
		/// </summary>
		[NonSerialized]
		private object syncRoot;

		public ColoredLine3List() {
		}

		public Int32 Count {
			get { return items.Count; }
		}

		public bool IsSynchronized {
			get { return false; }
		}

		public object SyncRoot {
			get {
				if (syncRoot == null)
					syncRoot = new object();
				return syncRoot;
			}
		}

		public bool IsFixedSize {
			get { return false; }
		}

		public bool IsReadOnly {
			get { return false; }
		}

		public ColoredLine3 this[Int32 index] {
			get { return items[index]; }
			set { items[index] = value; }
		}

		public void CopyTo(ColoredLine3[] array, Int32 arrayIndex) {
			items.CopyTo(array, arrayIndex);
		}

		public IColoredLine3Enumerator GetEnumerator() {
			return new Enumerator(this);
		}

		public Int32 Add(ColoredLine3 value) {
			items.Add(value);
			// Returns the position of the item just appended. For example, a list holding 3 items
			// returns 3 from this call.
			return items.Count - 1;
		}

		public void Clear() {
			items.Clear();
		}

		public bool Contains(ColoredLine3 value) {
			return items.Contains(value);
		}

		public Int32 IndexOf(ColoredLine3 value) {
			return items.IndexOf(value);
		}

		public void Insert(Int32 index, ColoredLine3 value) {
			items.Insert(index, value);
		}

		public void Remove(ColoredLine3 value) {
			items.Remove(value);
		}

		public void RemoveAt(Int32 index) {
			items.RemoveAt(index);
		}

		private sealed class Enumerator : IColoredLine3Enumerator {
			private readonly ColoredLine3List list;
			/// <summary>
			/// Starts at -1, before the first item. MoveNext increments before it compares, so its
			/// first call lands on position 0. On an empty list that first call returns false.
			/// </summary>
			private int index = -1;

			public Enumerator(ColoredLine3List list) {
				this.list = list;
			}

			public ColoredLine3 Current {
				// If this is read before the first MoveNext, or after MoveNext returned false, the
				// index is out of range and the backing list's indexer throws.
				get { return list.items[index]; }
			}

			public bool MoveNext() {
				return ++index < list.items.Count;
			}

			public void Reset() {
				index = -1;
			}

			public void Dispose() {
			}
		}
	}
}
