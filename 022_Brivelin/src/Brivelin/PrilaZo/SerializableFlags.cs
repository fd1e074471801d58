namespace Brivelin.PrilaZo {
    
    /// <summary>
    /// Flags of a serializable document object (SerializableObjectAttribute).
    /// </summary>
    [System.Flags]
    public enum SerializableFlags {
        None = 0
    }
}
