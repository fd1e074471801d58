namespace Brivelin.CyAEC.Elements.Roof
{
  /// <summary>
  /// Definition of IRoofCreaseCollection.
  /// </summary>
  public interface IRoofCreaseCollection
  {
    /// <summary> Gets if the collection is synchronized. </summary>
    bool IsSynchronized { get; }

    /// <summary> Gets the count of the collection. </summary>
    int Count { get; }

    /// <summary> Gets the SyncRoot of the collection. </summary>
    object SyncRoot { get; }

    /// <summary> Copies collection to a target array.</summary>
    void CopyTo(RoofCrease[] array, int arrayIndex);

    /// <summary> Gets the enumerator of current collection. </summary>
    IRoofCreaseEnumerator GetEnumerator();
  }
}
