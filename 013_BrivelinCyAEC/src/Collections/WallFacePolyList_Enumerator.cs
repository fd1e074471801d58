/*
 * Enumerates a WallFacePolyList by reading its shared Data in place, and throws once the list's
 * Count changes during iteration.
 */
#define Brivelin_CyAEC_Elements_Wall_WallFacePoly

using System;
using System.Collections;

namespace Brivelin.CyAEC.Collections {
	partial class WallFacePolyList {
		#region Enumerator
		[System.Serializable()]
		private sealed class Enumerator : IWallFacePolyEnumerator, IEnumerator {
			private readonly Data _data;
			private int _count;
			private int _index;
			
			/// <summary>
			/// Records Count at creation for MoveNext to compare against. Only a change in Count is
			/// detected.
			/// </summary>
			internal Enumerator(Data data) {
				_data = data;
				_count = data.Count;
				_index = -1;
			}
			
			public Brivelin.CyAEC.Elements.Wall.WallFacePoly Current {
				get {
					// Checks the live Count, so a slot past the current end is never returned.
					if (_index < 0 || _index >= _data.Count)
						throw new InvalidOperationException("no current element");
					return _data.Items[_index];
				}
			}
			
			object IEnumerator.Current {
				get {
					return this.Current;
				}
			}
			
			public bool MoveNext() {
				if (_count != _data.Count)
					throw new InvalidOperationException("the underlying collection has changed");
				return ++_index < _count;
			}
			
			/// <summary>
			/// Takes a fresh Count, so enumeration can restart after the list has changed.
			/// </summary>
			public void Reset() {
				_count = _data.Count;
				_index = -1;
			}
		}
		#endregion
	}
}
