/*
 * A list of CheckableType items with lookup by the Type each item wraps. Clone and Copy are
 * overridden so that copies keep this list type rather than the BaseList base type.
 * SetCheckedState and ContainsType both scan linearly using Type.Equals.
 */
namespace Brivelin.PrilaZo.Collections {
    using System;
    using System.Runtime.Serialization;
    
    
    [System.Serializable()]
    public class CheckableTypeList : BaseList<CheckableType> {
        
        public CheckableTypeList() {
        }
        
        public CheckableTypeList(int capacity) : 
                base(capacity) {
        }
        
        /// <summary>
        /// Resolves to the BaseList constructor that takes IEnumerable&lt;T&gt;, so items are
        /// shared with the source rather than cloned.
        /// </summary>
        public CheckableTypeList(CheckableTypeList source) : 
                base(source) {
        }
        
        protected CheckableTypeList(SerializationInfo info, StreamingContext context) : 
                base(info, context) {
        }
        
        public override object Clone() {
            return new CheckableTypeList(this);
        }
        
        /// <summary>
        /// Uses the inherited DeepCopyFieldsTo, so every CheckableType must be ICloneable or the
        /// copy throws.
        /// </summary>
        public override object Copy() {
            CheckableTypeList deepCopy = new CheckableTypeList(Count);
            this.DeepCopyFieldsTo(deepCopy);
            return deepCopy;
        }
        
        /// <summary>
        /// Changes only the first item whose Type matches. An unknown type leaves the list
        /// unchanged without signalling.
        /// </summary>
        public void SetCheckedState(Type type, bool checkedState) {
            foreach (CheckableType thisType in this) {
                if (thisType.Type.Equals(type)) {
                    thisType.Checked = checkedState;
                    return;
                }
            }
        }
        
        public bool ContainsType(Type type) {
            foreach (CheckableType thisType in this) {
                if (thisType.Type.Equals(type)) {
                    return true;
                }
            }
            return false;
        }
    }
}
