namespace Brivelin.CyAEC.Elements.Roof
{
  /// <summary>
  /// Definition of IRoofSectionList.
  /// </summary>
  public interface IRoofSectionList : IRoofSectionCollection
  {
    /// <summary> Gets if the size is fixed. </summary>
    bool IsFixedSize { get; }

    /// <summary> Gets if the list is read only. </summary>
    bool IsReadOnly { get; }

    /// <summary> Gets or sets <see cref="RoofSection"/> by index. </summary>
    RoofSection this[int index] { get; set; }

    /// <summary> Adds a section to the list. </summary>
    int Add(RoofSection value);

    /// <summary> Clears the list. </summary>
    void Clear();

    /// <summary> Determines whether list contains the specific section. </summary>
    bool Contains(RoofSection value);

    /// <summary> Gets index of the specific section. </summary>
    int IndexOf(RoofSection value);

    /// <summary> Inserts a section at specific index. </summary>
    void Insert(int index, RoofSection value);

    /// <summary> Removes the specific section. </summary>
    void Remove(RoofSection value);

    /// <summary> Removes a section at specific index. </summary>
    void RemoveAt(int index);
  }
}
