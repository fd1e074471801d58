using Brivelin.CyMath.Geo3D;

namespace GarmeZo
{
  // Ein Dach-Querschnitt, dsse sind die einzelnen module fr den Polygonverlauf.


  public class C1DormerSection
    : GarmeZoSection
  {
    // Deklarationen Felder
    // -----------------------------
    private GarmeZoSection mParentSection;
    private int mDormerIndex;

    #region Member

    /// <summary>
    /// A dormer section keeps the section it sits on and its dormer index; the base constructor
    /// rejects a null line before these are set.
    /// </summary>
    public C1DormerSection(Line3 line, GarmeZoSection parentSection, int dormerIndex)
        : base(line)
    {
      bool createSuccess = false;
      try
      {
        this.mDormerIndex = dormerIndex;
        this.mParentSection = parentSection;
        createSuccess = true;
      }
      finally
      {
        if (createSuccess == false)
          this.Dispose(true);
      }
    }
    /// <summary>
    /// Makes GarmeZoStyle.HasDormer true for any roof holding this section.
    /// </summary>
    public override bool IsDormer
    {
      get { return (true); }
    }


    /// <summary>
    /// Hides the base section's null result; it may still be null if null was passed in.
    /// </summary>
    public override GarmeZoSection ParentSection
    {
      get { return (this.mParentSection); }
    }

    public int DormerIndex
    {
      get { return (this.mDormerIndex); }
      set { this.mDormerIndex = value; }
    }
    #endregion
  }
}
