namespace Brivelin.CyCore.Collections
{
	using System;
	using System.Collections;

	//------------------------------------------------------------------------
	/// <summary>
	/// Class used in <see cref="KeyTypeCollection"/>. May be used to remove
	/// each TypeList of another.
	/// </summary>
	[Serializable()]
	public struct TypeStringPair
	{
		/// <summary>
		/// A default instance has a null Key even though the constructor and the setter reject
		/// null.
		/// </summary>
		private Type   _key;
		private String _value;




		/// <summary>
		/// Parametrized constructor.
		/// </summary>
		public TypeStringPair(Type key, String value)
		{
			if(key == null)
				throw new ArgumentNullException("key");

			_key   = key;
			_value = value;
		}



		/// <summary>
		/// Instance property.
		/// </summary>
		public Type Key
		{
			get { return _key; }
			set
			{
				if(value == null)
					throw new ArgumentNullException("Key");

				_key = value;
			}
		}

		/// <summary>
		/// Instance property.
		/// </summary>
		public String Value
		{
			get { return _value; }
			set { _value = value; }
		}




		/// <summary>
		/// Instance method.
		/// </summary>
		public override bool Equals(object obj)
		{
			if(obj == null)
				return false;

			if(!(obj is TypeStringPair))
				return false;

			return this.Equals((TypeStringPair)obj);
		}

		/// <summary>
		/// Instance method.
		/// </summary>
		public bool Equals(TypeStringPair pair)
		{
			// Object.Equals handles a null Key on either side.
			if(!Object.Equals(this.Key, pair.Key))
				return false;

			// Value is compared with String.Equals, which is ordinal and case-sensitive.
			if(this.Value == null)
				return (pair.Value == null);

			return Value.Equals(pair.Value);
		}

		/// <summary>
		/// Global method.
		/// </summary>
		public static bool Equals(TypeStringPair lhs, TypeStringPair rhs)
		{ return lhs.Equals(rhs); }

		/// <summary>
		/// Instance method.
		/// </summary>
		public override int GetHashCode()
		{
			int h = 0;

			// Null parts add nothing to the hash. Key and Value are combined with XOR.
			if(Key != null)
				h = Key.GetHashCode();

			if(Value != null)
				h ^= Value.GetHashCode();

			return h;
		}

		/// <summary>
		/// Global method.
		/// </summary>
		public static TypeStringPair FromDictionaryEntry(DictionaryEntry entry)
		{
			// Null key or value stays null. A non-Type key or non-String value throws
			// InvalidCastException.
			TypeStringPair d = new TypeStringPair();

			if(entry.Key != null)
				d.Key = (Type)entry.Key;

			if(entry.Value != null)
				d.Value = (String)entry.Value;

			return d;
		}

		/// <summary>
		/// Global method.
		/// </summary>
		public static DictionaryEntry ToDictionaryEntry(TypeStringPair pair)
		{
			DictionaryEntry d = new DictionaryEntry();

			// A null Key is left as the DictionaryEntry default of null.
			if(pair.Key != null)
				d.Key = pair.Key;

			d.Value = pair.Value;
			return d;
		}

		/// <summary>
		/// Compares two <see cref="TypeStringPair"/> objects for equality.
		/// </summary>
		public static bool operator ==(TypeStringPair lhs, TypeStringPair rhs)
		{ return lhs.Equals(rhs); }

		/// <summary>
		/// Compares two <see cref="TypeStringPair"/> objects for inequality.
		/// </summary>
		public static bool operator !=(TypeStringPair lhs, TypeStringPair rhs)
		{ return !lhs.Equals(rhs); }

		/// <summary>
		/// Converts a <see cref="DictionaryEntry"/> to a <see cref="TypeStringPair"/>.
		/// </summary>
		public static implicit operator TypeStringPair(DictionaryEntry entry)
		{ return FromDictionaryEntry(entry); }

		/// <summary>
		/// Converts a <see cref="TypeStringPair"/> to a <see cref="DictionaryEntry"/>.
		/// </summary>
		public static implicit operator DictionaryEntry(TypeStringPair pair)
		{ return ToDictionaryEntry(pair); }
	}
}
