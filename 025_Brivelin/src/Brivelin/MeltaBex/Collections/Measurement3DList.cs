/*
 * Wraps a private generic List of Measurement3D values and passes each list operation straight to
 * it. Add reports where the value landed. A nested enumerator walks the items by position in the
 * live backing list, without taking a snapshot.
 */
namespace Brivelin.MeltaBex.Collections {
	using System;
	using System.Collections.Generic;
	using Brivelin.MeltaBex.Public;

	/// <summary>
	/// A typed list of Measurement3D objects.
	/// </summary>
	[Serializable]
	public class Measurement3DList : IMeasurement3DList {
		private readonly List<Measurement3D> items = new List<Measurement3D>();
		/// <summary>
		/// Not serialized. After deserialization, SyncRoot creates a fresh lock object when it is
		/// first read.
		/// </summary>
		[NonSerialized]
		private object syncRoot;

		public Measurement3DList() {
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

		public Measurement3D this[Int32 index] {
			get { return items[index]; }
			set { items[index] = value; }
		}

		public void CopyTo(Measurement3D[] array, Int32 arrayIndex) {
			items.CopyTo(array, arrayIndex);
		}

		public IMeasurement3DEnumerator GetEnumerator() {
			return new Enumerator(this);
		}

		public Int32 Add(Measurement3D value) {
			items.Add(value);
			// The new item sits at the end, so its index is the count minus one. For example,
			// appending to an empty list returns 0.
			return items.Count - 1;
		}

		public void Clear() {
			items.Clear();
		}

		public bool Contains(Measurement3D value) {
			return items.Contains(value);
		}

		public Int32 IndexOf(Measurement3D value) {
			return items.IndexOf(value);
		}

		public void Insert(Int32 index, Measurement3D value) {
			items.Insert(index, value);
		}

		public void Remove(Measurement3D value) {
			items.Remove(value);
		}

		public void RemoveAt(Int32 index) {
			items.RemoveAt(index);
		}

		private sealed class Enumerator : IMeasurement3DEnumerator {
			private readonly Measurement3DList list;
			/// <summary>
			/// The starting value of -1 means the walk sits before the first element. Reset puts it
			/// back there, so the next MoveNext starts over at 0.
			/// </summary>
			private int index = -1;

			public Enumerator(Measurement3DList list) {
				this.list = list;
			}

			public Measurement3D Current {
				// This performs no bounds check of its own. Outside positions 0 through Count
				// minus 1, the backing list throws.
				get { return list.items[index]; }
			}

			public bool MoveNext() {
				// The index is raised first and then tested. With 2 items, MoveNext returns true,
				// true, then false, leaving the index at 2.
				return ++index < list.items.Count;
			}

			public void Reset() {
				index = -1;
			}
		}
	}
}
