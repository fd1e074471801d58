namespace Brivelin.PrilaZo {
    using System;
    
    
    /// <summary>
    /// Marks a class as a serializable document object, with its serialization flags.
    /// </summary>
    [System.AttributeUsage(System.AttributeTargets.Class, AllowMultiple=false, Inherited=false)]
    public class SerializableObjectAttribute : Attribute {
        
        private readonly SerializableFlags flags;
        
        public SerializableObjectAttribute(SerializableFlags flags) {
            this.flags = flags;
        }
    }
}
