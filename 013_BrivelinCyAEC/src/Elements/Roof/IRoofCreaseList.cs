namespace Brivelin.CyAEC.Elements.Roof
{
  /// <summary>
  /// Definition of IRoofCreaseList.
  /// </summary>
  public interface IRoofCreaseList : IRoofCreaseCollection
  {
    /// <summary> Gets if the size is fixed. </summary>
    bool IsFixedSize { get; }

    /// <summary> Gets if the list is read only. </summary>
    bool IsReadOnly { get; }

    /// <summary> Gets or sets <see cref="RoofCrease"/> by index. </summary>
    RoofCrease this[int index] { get; set; }

    /// <summary> Adds a crease to the list. </summary>
    int Add(RoofCrease value);

    /// <summary> Clears the list. </summary>
    void Clear();

    /// <summary> Determines whether list contains the specific crease. </summary>
    bool Contains(RoofCrease value);

    /// <summary> Gets index of the specific crease. </summary>
    int IndexOf(RoofCrease value);

    /// <summary> Inserts a crease at specific index. </summary>
    void Insert(int index, RoofCrease value);

    /// <summary> Removes the specific crease. </summary>
    void Remove(RoofCrease value);

    /// <summary> Removes a crease at specific index. </summary>
    void RemoveAt(int index);
  }
}
