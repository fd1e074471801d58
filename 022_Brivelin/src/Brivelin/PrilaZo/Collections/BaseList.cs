/*
 * A List that adds a data-version number, index-keyed ISerializable support and three kinds of
 * copy. Clone copies item references. Copy builds a new list of cloned items. CopyValuesFrom
 * updates an existing list in place so that it matches a source. Serialization writes version,
 * count and one named entry per index, and the protected constructor reads them back in the same
 * order.
 */
namespace Brivelin.PrilaZo.Collections {
    using System;
    using System.Collections.Generic;
    using System.Runtime.Serialization;
    
    
    [System.Serializable()]
    public partial class BaseList<T> : List<T>, ICloneable, ICopyable<BaseList<T>>, ISerializable {
        
        private int dataVersion;
        
        private const int DataVersionStamp = 0;

        /// <summary>
        /// Formatted with the item index to name each serialized item, for example bli0 for the
        /// first.
        /// </summary>
        private const string dataVersionNameFormat = "bli{0}";
        
        public BaseList() {
            this.dataVersion = 0;
        }
        
        /// <summary>
        /// Items are copied by reference from the collection, with no cloning.
        /// </summary>
        public BaseList(IEnumerable<T> collection) : base(collection) {
        }
        
        /// <summary>
        /// A negative capacity is rejected before it reaches List.Capacity.
        /// </summary>
        public BaseList(int capacity) {
            if ((capacity < 0)) {
                throw new BaseArgumentOutOfRangeException(Resource.ColLib_exArgOutOfRange_Capacity, capacity, Resource.ColLib_exNegativeValue);
            }
            this.dataVersion = 0;
            this.Capacity = capacity;
        }
        
        /// <summary>
        /// A deserialization failure is logged and the exception is rethrown to the caller.
        /// </summary>
        protected BaseList(SerializationInfo info, StreamingContext context) {
            try {
                this.dataVersion = info.GetInt32(Resource.ColLib_key_DataVersion);
                int count = info.GetInt32(Resource.ColLib_key_Count);
                Type itemType = typeof(T);
                // Exactly Count items are read back, in index order, as written by GetObjectData.
                for (int i = 0; (i < count); i = (i + 1)) {
                    this.Add(((T)(info.GetValue(string.Format(dataVersionNameFormat, i), itemType))));
                }
            }
            catch (Exception ex) {
                Logging.Log(this, Resource.ColLib_logSerializationCtor, ex, LoggingType.ExceptionCaught);
                Logging.LogSerilizationData(this, info, context);
                throw;
            }
        }
        
        public virtual object Clone() {
            return new BaseList<T>(this);
        }
        
        /// <summary>
        /// Delegates to destination.CopyValuesFrom, so both directions share one algorithm. Copying
        /// onto itself is a no-op.
        /// </summary>
        public virtual void CopyValuesTo(BaseList<T> destination) {
            if ((destination == null)) {
                throw new BaseArgumentNullException(Resource.ColLib_exArgNull_Destination);
            }
            if (object.ReferenceEquals(destination, this)) {
                return;
            }
            destination.CopyValuesFrom(this);
        }
        
        /// <summary>
        /// Makes this list match the source by position. Extra trailing items are removed first.
        /// Each shared index is updated in place when both items have the same runtime type, and
        /// otherwise replaced by a clone of the source item. Remaining source items are cloned and
        /// appended. For example, with 3 items here and 2 in the source, index 2 is removed and
        /// indexes 0 and 1 are updated. With 1 here and 3 in the source, index 0 is updated and two
        /// clones are appended. An exception partway through leaves earlier indexes already
        /// changed.
        /// </summary>
        public virtual void CopyValuesFrom(BaseList<T> source) {
            if ((source == null)) {
                throw new BaseArgumentNullException(Resource.ColLib_exArgNull_Source);
            }
            if (object.ReferenceEquals(source, this)) {
                return;
            }
            if ((this.Count > source.Count)) {
                this.RemoveRange(source.Count, (this.Count - source.Count));
            }
            this.dataVersion = source.dataVersion;
            int i = 0;
            while ((i < source.Count)) {
                if ((i < this.Count)) {
                    // The ICopyable<T> check comes before the type comparison, so an existing item
                    // without it throws even when it would have been replaced by a clone.
                    ICopyable<T> thisCopyable = (this[i] as ICopyable<T>);
                    if ((thisCopyable == null)) {
                        throw new BaseNotSupportedException(Resource.ColLib_exUnableCopy);
                    }
                    if ((this[i].GetType() == source[i].GetType())) {
                        thisCopyable.CopyValuesFrom(source[i]);
                    }
                    else {
                        System.ICloneable sourceCloneable = (source[i] as System.ICloneable);
                        if ((sourceCloneable == null)) {
                            throw new BaseNotSupportedException(Resource.ColLib_exUnableClone);
                        }
                        this[i] = ((T)(sourceCloneable.Clone()));
                    }
                }
                else {
                    System.ICloneable sourceCloneable = (source[i] as System.ICloneable);
                    if ((sourceCloneable == null)) {
                        throw new BaseNotSupportedException(Resource.ColLib_exUnableClone);
                    }
                    this.Add(((T)(sourceCloneable.Clone())));
                }
                i = (i + 1);
            }
        }
        
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
            info.AddValue(Resource.ColLib_key_DataVersion, this.dataVersion);
            int count = this.Count;
            info.AddValue(Resource.ColLib_key_Count, count);
            for (int i = 0; (i < count); i = (i + 1)) {
                info.AddValue(string.Format(dataVersionNameFormat, i), this[i]);
            }
        }
        
        /// <summary>
        /// Pre-sizes the new list to the current count. DeepCopyFieldsTo does the item cloning.
        /// </summary>
        public virtual object Copy() {
            BaseList<T> deepCopy = new BaseList<T>(this.Count);
            this.DeepCopyFieldsTo(deepCopy);
            return deepCopy;
        }
        
        /// <summary>
        /// Compares by reference identity rather than by Equals, so of two equal but distinct
        /// objects only the exact instance is found. Returns -1 when absent.
        /// </summary>
        public int IndexOfReference(T item) {
            for (int i = 0; (i < this.Count); i = (i + 1)) {
                if (object.ReferenceEquals(this[i], item)) {
                    return i;
                }
            }
            return -1;
        }
        
        /// <summary>
        /// Every item must implement ICloneable, and a null item also fails that test. The first
        /// one that does not throws, and the partly filled copy is not returned by Copy.
        /// </summary>
        protected virtual void DeepCopyFieldsTo(BaseList<T> deepCopy) {
            deepCopy.dataVersion = this.dataVersion;
            foreach (T item in this) {
                System.ICloneable cloneableT = (item as System.ICloneable);
                if ((cloneableT == null)) {
                    throw new BaseNotSupportedException(Resource.ColLib_exDeepNotSupported);
                }
                deepCopy.Add(((T)(cloneableT.Clone())));
            }
        }
        
        protected int DataVersion {
            get {
                return this.dataVersion;
            }
            set {
                // Only raises the version. For example, 4 stays 4 when 1 is assigned.
                this.dataVersion = ((value > this.dataVersion) 
                            ? value
                            : this.dataVersion);
            }
        }
    }
}
