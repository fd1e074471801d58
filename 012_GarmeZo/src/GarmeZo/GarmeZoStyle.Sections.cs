using System.Collections;

namespace GarmeZo
{
  public partial class GarmeZoStyle
  {
    /// <summary>
    /// An empty roof: no sections, no bounding box and no C++ module yet.
    /// </summary>
    public unsafe GarmeZoStyle()
    {
      this.mRoofSections = new ArrayList();
      this.mpRoof = null;
      this.mMin = null;
      this.mMax = null;
      this.mBaseObjectReference = null;
    }

    public int GetSectionCount()
    {
      return (this.mRoofSections.Count);
    }

    /// <summary>
    /// Throws ArgumentOutOfRangeException for an index outside 0 to GetSectionCount() - 1.
    /// </summary>
    public GarmeZoSection GetSection(int sectionIndex)
    {
      return ((GarmeZoSection)this.mRoofSections[sectionIndex]);
    }

    /// <summary>
    /// Sets the back reference before adding, so every section knows its roof.
    /// </summary>
    public void AddSection(GarmeZoSection section)
    {
      section.ParentRoof = this;
      this.mRoofSections.Add(section);
    }

    /// <summary>
    /// Removes all sections and the bounding box.
    /// </summary>
    public void Clear()
    {
      this.CppGarmeZoClassDeClear();
      this.mRoofSections.Clear();
      this.mMin = null;
      this.mMax = null;
    }

    /// <summary>
    /// Lets go of the C++ roof module.
    /// </summary>
    private unsafe void CppGarmeZoClassDeClear()
    {
      this.mpRoof = null;
    }
  }
}
