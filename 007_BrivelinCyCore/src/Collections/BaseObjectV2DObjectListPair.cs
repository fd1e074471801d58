/*
 * Holds one BaseObject key and one V2DObjectList value, with equality over both parts. Implicit
 * conversions to and from DictionaryEntry let it stand in for the non-generic dictionary entry
 * type.
 */
using System;
using Brivelin.CyCore;

namespace Brivelin.CyCore.Collections
{
	[Serializable]
	public struct BaseObjectV2DObjectListPair
	{
		private BaseObject _key;
		private Brivelin.CyCore.V2D.V2DObjectList _value;
		
		public BaseObjectV2DObjectListPair(BaseObject key, Brivelin.CyCore.V2D.V2DObjectList value)
		{
			// The constructor rejects a null key, but a default-constructed pair still has a null
			// Key.
			if (key == null)
				throw new ArgumentNullException("key");
			this._key = key;
			this._value = value;
		}
		
		public BaseObject Key
		{
			get
			{
				return this._key;
			}
			set
			{
				// The Key setter also rejects null.
				if (value == null)
					throw new ArgumentNullException("value");
				this._key = value;
			}
		}
		
		public Brivelin.CyCore.V2D.V2DObjectList Value
		{
			get
			{
				return this._value;
			}
			set
			{
				this._value = value;
			}
		}
		
		public override bool Equals(object obj)
		{
			if (obj == null)
				return false;
			if (!(obj is BaseObjectV2DObjectListPair))
				return false;
			return this.Equals((BaseObjectV2DObjectListPair)obj);
		}
		
		public bool Equals(BaseObjectV2DObjectListPair pair)
		{
			// A default-constructed pair has a null key, which only matches another null key.
			if (!(object.Equals(this.Key, pair.Key)))
				return false;
			// A null Value equals only another null Value. Otherwise V2DObjectList.Equals decides.
			if (this.Value == null)
				return pair.Value == null;
			return this.Value.Equals(pair.Value);
		}
		
		public static bool Equals(BaseObjectV2DObjectListPair lhs, BaseObjectV2DObjectListPair rhs)
		{
			return lhs.Equals(rhs);
		}
		
		public override int GetHashCode()
		{
			// XOR of the parts' hash codes. A pair with both parts null hashes to 0, and equal
			// pairs hash alike.
			int hash = 0;
			if (this.Key != null)
				hash = this.Key.GetHashCode();
			if (this.Value != null)
				hash ^= this.Value.GetHashCode();
			return hash;
		}
		
		public static BaseObjectV2DObjectListPair FromDictionaryEntry(System.Collections.DictionaryEntry entry)
		{
			// Starts from the default pair and sets only non-null parts, so a null entry key
			// yields a null Key without throwing. A key of another type throws
			// InvalidCastException.
			BaseObjectV2DObjectListPair pair  = new BaseObjectV2DObjectListPair();
			if (entry.Key != null)
				pair.Key = (BaseObject)entry.Key;
			if (entry.Value != null)
				pair.Value = (Brivelin.CyCore.V2D.V2DObjectList)entry.Value;
			return pair;
		}
		
		public static System.Collections.DictionaryEntry ToDictionaryEntry(BaseObjectV2DObjectListPair pair)
		{
			System.Collections.DictionaryEntry entry = new System.Collections.DictionaryEntry();
			// A null Key leaves entry.Key null.
			if (pair.Key != null)
				entry.Key = pair.Key;
			entry.Value = pair.Value;
			return entry;
		}
		
		public static bool operator ==(BaseObjectV2DObjectListPair lhs, BaseObjectV2DObjectListPair rhs)
		{
			return lhs.Equals(rhs);
		}
		
		public static bool operator !=(BaseObjectV2DObjectListPair lhs, BaseObjectV2DObjectListPair rhs)
		{
			return !lhs.Equals(rhs);
		}
		
		/// <summary>
		/// Implicit, so a DictionaryEntry can be used wherever this pair is expected.
		/// </summary>
		public static implicit operator BaseObjectV2DObjectListPair(System.Collections.DictionaryEntry entry)
		{
			return FromDictionaryEntry(entry);
		}
		
		public static implicit operator System.Collections.DictionaryEntry(BaseObjectV2DObjectListPair pair)
		{
			return ToDictionaryEntry(pair);
		}
	}
}
