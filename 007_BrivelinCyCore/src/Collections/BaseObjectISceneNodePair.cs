using System;
using System.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Pair of a <see cref="BaseObject"/> key and its <see cref="ISceneNode"/> value.
	/// </summary>
    [Serializable]
    public struct BaseObjectISceneNodePair
    {
        private BaseObject _key;
        private ISceneNode _value;

        /// <summary>
        /// Initializes an instance of the BaseObjectISceneNodePair structure with the specified key and value. 
        /// </summary>
        /// <param name="key"></param>
        /// <param name="value"></param>
        public BaseObjectISceneNodePair(BaseObject key, ISceneNode value)
        {
            // The key is never null when set through this constructor or the Key setter. A
            // default-constructed pair, however, has a null Key.
            if (key == null)
                throw new ArgumentNullException("key");

            _key = key;
            _value = value;
        }


        /// <summary>
        /// Gets or sets the key of this BaseObjectISceneNodePair.
        /// </summary>
        public BaseObject Key
        {
            get
            {
                return _key;
            }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("value");

                _key = value;
            }
        }


        /// <summary>
        /// Gets or sets the value of this BaseObjectISceneNodePair.
        /// </summary>
        public ISceneNode Value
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
        /// This method is an override to the Object method. 
        /// Equals tests for equality by reference. 
        /// To test for a logical value equality, use the Equals(BaseObjectISceneNodePair) method.
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;

            if (!(obj is BaseObjectISceneNodePair))
                return false;

            return this.Equals((BaseObjectISceneNodePair)obj);
        }


        /// <summary>
        /// Tests equality by comparing both the Key and Value of the structures.
        /// </summary>
        /// <param name="pair"></param>
        /// <returns></returns>
        public bool Equals(BaseObjectISceneNodePair pair)
        {
            // Keys are compared null-safely with BaseObject.Equals, and values are compared null-safely.
            if (this.Key == null ? pair.Key != null : !this.Key.Equals(pair.Key))
                return false;

            if (this.Value == null)
            {
                if (pair.Value != null)
                    return false;
            }
            else
            {
                if (!this.Value.Equals(pair.Value))
                    return false;
            }

            return true;
        }


        /// <summary>
        /// Type-safe version of Equals.
        /// </summary>
        /// <param name="lhs"></param>
        /// <param name="rhs"></param>
        /// <returns></returns>
        public static bool Equals(BaseObjectISceneNodePair lhs, BaseObjectISceneNodePair rhs)
        {
            return lhs.Equals(rhs);
        }


        /// <summary>
        /// This method is an override to the Object method. 
        /// It generates a hash code appropriate for array indexing.
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            // Key and value hashes are combined with XOR, and a null part contributes 0. Equal
            // pairs hash equally because Equals compares both parts.
            int _hc = 0;

            if (this.Key != null)
                _hc = this.Key.GetHashCode();

            if (this.Value != null)
                _hc ^= this.Value.GetHashCode();

            return _hc;
        }


        /// <summary>
        /// Given a DictionaryEntry, produces a BaseObjectISceneNodePair.
        /// </summary>
        /// <param name="entry"></param>
        /// <returns></returns>
        public static BaseObjectISceneNodePair FromDictionaryEntry(DictionaryEntry entry)
        {
            // Starts from a default pair. A null entry key leaves Key null because the setter is
            // skipped. A key or value of the wrong type throws InvalidCastException.
            BaseObjectISceneNodePair _pair = new BaseObjectISceneNodePair();

            if (entry.Key != null)
                _pair.Key = (BaseObject)entry.Key;

            if (entry.Value != null)
                _pair.Value = (ISceneNode)entry.Value;

            return _pair;
        }


        /// <summary>
        /// Given a BaseObjectISceneNodePair, produces a DictionaryEntry.
        /// </summary>
        /// <param name="pair"></param>
        /// <returns></returns>
        public static DictionaryEntry ToDictionaryEntry(BaseObjectISceneNodePair pair)
        {
            DictionaryEntry _entry = new DictionaryEntry();

            // A null Key leaves the entry key at its default of null.
            if (pair.Key != null)
                _entry.Key = pair.Key;

            _entry.Value = pair.Value;

            return _entry;
        }


        /// <summary>
        /// Equals operator. Returns true if the operands are equal
        /// , false otherwise.
        /// </summary>
        /// <param name="lhs"></param>
        /// <param name="rhs"></param>
        /// <returns></returns>
        public static bool operator ==(BaseObjectISceneNodePair lhs, BaseObjectISceneNodePair rhs)
        {
            return lhs.Equals(rhs);
        }


        /// <summary>
        /// Not Equals operator. Returns true if the operands are not equal
        /// , false otherwise.
        /// </summary>
        /// <param name="lhs"></param>
        /// <param name="rhs"></param>
        /// <returns></returns>
        public static bool operator !=(BaseObjectISceneNodePair lhs, BaseObjectISceneNodePair rhs)
        {
            return !lhs.Equals(rhs);
        }


        /// <summary>
        /// Implicit DictionaryEntry to BaseObjectISceneNodePair conversion operator.
        /// </summary>
        /// <param name="entry"></param>
        /// <returns></returns>
        public static implicit operator BaseObjectISceneNodePair(DictionaryEntry entry)
        {
            return FromDictionaryEntry(entry);
        }


        /// <summary>
        /// Implicit BaseObjectISceneNodePair to DictionaryEntry conversion operator.
        /// </summary>
        /// <param name="pair"></param>
        /// <returns></returns>
        public static implicit operator DictionaryEntry(BaseObjectISceneNodePair pair)
        {
            return ToDictionaryEntry(pair);
        }
    }//public struct BaseObjectISceneNodePair
}
