/*
 * A Dictionary that carries a data-version number and writes itself through ISerializable as flat,
 * index-numbered key/value entries. GetObjectData and the protected deserialization constructor
 * must agree on that layout: version, count, then one key and one value per index. Clone and the
 * copy constructor duplicate the pairs and the version.
 */
namespace Brivelin.PrilaZo.Collections {
    using System;
    using System.Collections.Generic;
    using System.Runtime.Serialization;
    
    
    [System.Serializable()]
    public class BaseDictionary<TKey, TValue> : Dictionary<TKey, TValue>, ICloneable, ISerializable {
        
        /// <summary>
        /// The DataVersion setter only ever raises this value. The copy constructor and
        /// deserialization overwrite it directly.
        /// </summary>
        private int dataVersion;
        
        private const int DataVersionStamp = 0;

        /// <summary>
        /// Formatted with the entry index, so the first pair is stored under index 0, giving names
        /// such as bdk0 and bdv0.
        /// </summary>
        private const string keyNameFormat = "bdk{0}";
        
        private const string valueNameFormat = "bdv{0}";
        
        public BaseDictionary() {
            this.dataVersion = 0;
        }
        
        /// <summary>
        /// Pairs are added as they are, so reference-type keys and values are shared with the
        /// source rather than duplicated.
        /// </summary>
        public BaseDictionary(BaseDictionary<TKey, TValue> source) {
            if ((source == null)) {
                throw new BaseArgumentNullException(Resource.ColLib_exArgNull_Source);
            }
            this.dataVersion = source.dataVersion;
            foreach (System.Collections.Generic.KeyValuePair<TKey, TValue> pair in source) {
                this.Add(pair.Key, pair.Value);
            }
        }
        
        /// <summary>
        /// A failure, such as a duplicate key in the data, is logged and the exception is rethrown
        /// to the caller.
        /// </summary>
        protected BaseDictionary(SerializationInfo info, StreamingContext context) {
            try {
                this.dataVersion = info.GetInt32(Resource.ColLib_key_DataVersion);
                int count = info.GetInt32(Resource.ColLib_key_Count);
                Type keyType = typeof(TKey);
                Type valueType = typeof(TValue);
                for (int i = 0; (i < count); i = (i + 1)) {
                    // Add throws on a repeated key, which lands in the catch below.
                    this.Add(((TKey)(info.GetValue(string.Format(keyNameFormat, i), keyType))), ((TValue)(info.GetValue(string.Format(valueNameFormat, i), valueType))));
                }
            }
            catch (Exception ex) {
                Logging.Log(this, Resource.ColLib_logSerializationCtor, ex, LoggingType.ExceptionCaught);
                Logging.LogSerilizationData(this, info, context);
                throw;
            }
        }
        
        /// <summary>
        /// Always builds a BaseDictionary&lt;TKey, TValue&gt;, so a subclass keeps its own type
        /// only by overriding this method.
        /// </summary>
        public virtual object Clone() {
            return new BaseDictionary<TKey, TValue>(this);
        }
        
        /// <summary>
        /// Two entries produce, after the version and a count of 2, the names bdk0, bdv0, bdk1 and
        /// bdv1. Enumeration order decides which pair gets which index.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context) {
            info.AddValue(Resource.ColLib_key_DataVersion, this.dataVersion);
            info.AddValue(Resource.ColLib_key_Count, this.Count);
            int i = 0;
            foreach (System.Collections.Generic.KeyValuePair<TKey, TValue> pair in this) {
                info.AddValue(string.Format(keyNameFormat, i), pair.Key);
                info.AddValue(string.Format(valueNameFormat, i), pair.Value);
                i = (i + 1);
            }
        }
        
        protected int DataVersion {
            get {
                return this.dataVersion;
            }
            set {
                // Monotonic: with a current value of 3, assigning 2 keeps 3 and assigning 5 stores
                // 5.
                this.dataVersion = ((value > this.dataVersion) 
                            ? value
                            : this.dataVersion);
            }
        }
    }
}
