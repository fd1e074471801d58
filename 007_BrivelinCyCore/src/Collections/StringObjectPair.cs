using System;
using System.Collections;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Represents a strongly typed <see cref='String'/> and <see cref='Object'/> pair.
	/// </summary>
	[Serializable] 
	public struct StringObjectPair
	{
		/// <summary>
		/// Key of this <see cref='StringObjectPair'/>.
		/// </summary>
		private string _key;
		/// <summary>
		/// Value of this <see cref='StringObjectPair'/>.
		/// </summary>
		private object _value;

		/// <summary>
		/// Initializes a new instance of the <see cref='StringObjectPair'/> struct.
		/// </summary>
		public StringObjectPair(string key, object value)
		{
			// The key must not be null, but the value may be null.
			if(key==null)
				throw new ArgumentNullException("[Schlüssel kann nicht null sein]");

			_key = key;
			_value = value;
		}

		/// <summary>
		/// Gets or sets key of this <see cref='StringObjectPair'/>.
		/// </summary>
		public string Key
		{
			get
			{
				return _key;
			}
			set
			{
				if(value==null) 
					throw new ArgumentNullException("[Schlüssel kann nicht null sein]");

				_key = value;
			}
		}

		/// <summary>
		/// Gets or sets value of the pair.
		/// </summary>
		public object Value
		{
			get
			{
				return _value;
			}
			set
			{
				_value = value;
			}
		}

		/// <summary>
		/// Equalsess two <see cref='StringObjectPair'/> instances.
		/// </summary>
		public override bool Equals(object obj)
		{
			if(obj==null)
				return false;

			if(!(obj is StringObjectPair)) 
				return false;

			return this.Equals((StringObjectPair)obj);
		}

		/// <summary>
		/// Equalsess this <see cref='StringObjectPair'/> with
		/// another <see cref='StringObjectPair'/>.
		/// </summary>
		public bool Equals(StringObjectPair pair)
		{
			// Keys compare by ordinal string equality. A null key equals only another null key.
			if(!string.Equals(this.Key, pair.Key))
				return false;

			// A null value equals only a null value. Otherwise the value's own Equals decides.
			if(this.Value==null)
				return pair.Value==null;

			return this.Value.Equals(pair.Value);
		}
		
		/// <summary>
		/// Equalsess two <see cref='StringObjectPair'/> instances.
		/// </summary>
		static public bool Equals(StringObjectPair lhs,StringObjectPair rhs)
		{
			return lhs.Equals(rhs);
		}

		/// <summary>
		/// Calculates a hashcode for this <see cref='StringObjectPair'/>.
		/// </summary>
		public override int GetHashCode()
		{
			// Key and value hashes are combined with XOR. Pairs that are equal give equal hashes
			// because they use the same key string and equal values.
			int rtn=0;
			if(this.Key!=null)
				rtn = this.Key.GetHashCode();

			if(this.Value!=null)
				rtn ^= this.Value.GetHashCode();
			return rtn;
		}

		/// <summary>
		/// Creates a strongly typed <see cref='StringObjectPair'/> from an untyped <see cref='DictionaryEntry'/>.
		/// </summary>
		static public StringObjectPair FromDictionaryEntry(DictionaryEntry entry)
		{
			// A default struct has a null key. A null entry key leaves it null, because the Key
			// setter would reject null.
			StringObjectPair rtn = new StringObjectPair();

			if(entry.Key!=null)
				rtn.Key = (string)entry.Key;

			if(entry.Value!=null)
				rtn.Value = entry.Value;

			return rtn;
		}

		/// <summary>
		/// Creates an untyped <see cref='DictionaryEntry'/> from a strongly typed <see cref='StringObjectPair'/>.
		/// </summary>
		static public DictionaryEntry ToDictionaryEntry(StringObjectPair pair)
		{
			DictionaryEntry rtn = new DictionaryEntry();

			// A pair made with the default constructor may carry a null key. The key is then left
			// null in the entry.
			if(pair.Key!=null)
				rtn.Key = pair.Key;

			rtn.Value=pair.Value;

			return rtn;
		}

		/// <summary>
		/// Equalsess two <see cref='StringObjectPair'/> instances.
		/// </summary>
		static public bool operator ==(StringObjectPair lhs,StringObjectPair rhs)
		{
			return lhs.Equals(rhs);
		}

		/// <summary>
		/// Equalsess two <see cref='StringObjectPair'/> instances for reverse equality.
		/// </summary>
		static public bool operator !=(StringObjectPair lhs,StringObjectPair rhs)
		{
			return !lhs.Equals(rhs);
		}

		/// <summary>
		/// Implicitly converts an untyped <see cref='DictionaryEntry'/> to
		/// a strongly typed <see cref='StringObjectPair'/>.
		/// </summary>
		static public implicit operator StringObjectPair(DictionaryEntry entry)
		{
			return FromDictionaryEntry(entry);
		}
		
		/// <summary>
		/// Implicitly converts a strongly typed <see cref='StringObjectPair'/> to
		/// an untyped <see cref='DictionaryEntry'/>.
		/// </summary>
		static public implicit operator DictionaryEntry(StringObjectPair pair)
		{
			return ToDictionaryEntry(pair);
		}
	}
}
