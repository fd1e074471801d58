using System;
using System.Collections;
using System.Collections.Generic;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.PrilaZo;


namespace GarmeZo
{
  // Ein Dach-Querschnitt, dsse sind die einzelnen module fr den Polygonverlauf.


  public partial class GarmeZoSection
    : IDisposable
  {
    // Deklarationen Felder
    // -----------------------------
    protected Line2 baseLine;
    protected double m_dWallThickness;
    protected ArrayList mRoofCreases;
    protected ArrayList roofEavesBreaks;
    protected GarmeZoStyle mParentRoof;
    protected GarmeZoSection mOpposide;
    protected Object mRefObject;

    #region Member

    /// <summary>
    /// Builds a section from a wall line; the 3D line is reduced to a 2D base line and both lists
    /// start empty, so AddCrease and AddEavesBreak work at once.
    /// </summary>
    public GarmeZoSection(Line3 line)
    {
      if (line == null)
        throw new BaseArgumentNullException("line", "RoofSection-Constructor");
      baseLine = new Line2(line);
      mRoofCreases = new ArrayList();
      this.roofEavesBreaks = new ArrayList();
    }


    /// <summary>
    /// Leaves every list null, so a subclass using this constructor must create mRoofCreases before
    /// AddCrease, GetCreaseCount or CopyValue.
    /// </summary>
    protected GarmeZoSection()
    {
      this.baseLine = null;
      this.m_dWallThickness = 0;
      this.mRoofCreases = null;
      this.roofEavesBreaks = null;
      this.mParentRoof = null;
      this.mOpposide = null;
    }// Ende Element

    #endregion

    /// <summary>
    /// Appends clones of the source creases and eaves breaks to this section's own lists; existing
    /// entries are kept, so call it on an empty section to get an exact copy.
    /// </summary>
    protected void CopyValue(GarmeZoSection source)
    {
      IEnumerator enuCreases = source.mRoofCreases.GetEnumerator();
      while (enuCreases.MoveNext())
      {
        GarmeZoCreaseBase crease = ((GarmeZoCreaseBase)enuCreases.Current).Clone();
        // Each clone is re-parented to this section so it does not point back at the source.
        crease.ParentSection = this;
        mRoofCreases.Add(crease);
      }
      // A source made by the protected constructor has no eaves break list; it is skipped, but
      // this section's list must exist if the source's does.
      if (source.roofEavesBreaks != null)
      {
        enuCreases = source.roofEavesBreaks.GetEnumerator();
        while (enuCreases.MoveNext())
        {
          Poly2 poly2 = enuCreases.Current as Poly2;
          roofEavesBreaks.Add(poly2.Clone() as Poly2);
        }
      }
    }

    private void CppGarmeZoClassDeClear()
    {
    }

    // Persistente Werte
    // --------------------------
    /// <summary>
    /// Wandstrke (Mte) Fuss-Dach-Punkt zu SparrenFuss
    /// </summary>
    public double WallThickness
    {
      get { return (this.m_dWallThickness); }
      set { this.m_dWallThickness = value; }
    }

    /// <summary>
    /// Rckgabe aller R?cken
    /// </summary>
    public ArrayList RoofCreases
    {
      get { return (this.mRoofCreases); }
    }
    // Referenzen
    // -----------------------------
    //
    public virtual bool IsDormer
    {
      // Overridden to true by C1DormerSection; GarmeZoStyle.HasDormer relies on it.
      get { return (false); }
    }

    public virtual GarmeZoSection ParentSection
    {
      // A plain section has no parent section; only dormer sections return one.
      get { return (null); }
    }

    /// <summary>
    /// Rckgabe der Referenz auf dem Dachobjekt (Plattform)
    /// </summary>
    public GarmeZoStyle ParentRoof
    {
      get { return (this.mParentRoof); }
      set { this.mParentRoof = value; }
    }

    /// <summary>
    /// Rckgabe der Referenz auf der Gegenseite im QuerDach-Dach-Plattform-Objekt
    /// </summary>
    public GarmeZoSection Opposide
    {
      get { return (this.mOpposide); }
      set { this.mOpposide = value; }
    }

    /// <summary>
    /// Rckgabe der Ausschneide-Polygone bezogen auf die Traufe
    /// </summary>
    public ArrayList EavesBreaks
    {
      get { return (this.roofEavesBreaks); }
    }

    /// <summary>
    /// Wrde die Bodenlinie (TraufLinie) ergeben
    /// </summary>
    public Line2 BaseLine
    {
      get { return (this.baseLine); }
    }
    // Methoden
    // -----------------------------

    public int GetCreaseCount()
    {
      return (this.mRoofCreases.Count);
    }

    /// <summary>
    /// Throws ArgumentOutOfRangeException for an index outside 0 to GetCreaseCount() - 1, unlike
    /// GetSurface, which returns null.
    /// </summary>
    public GarmeZoCreaseBase GetCrease(int creaseIndex)
    {
      return ((GarmeZoCreaseBase)this.mRoofCreases[creaseIndex]);
    }

    /// <summary>
    /// Sets the back reference before adding, so every crease in the list knows its section.
    /// </summary>
    public void AddCrease(GarmeZoCreaseBase crease)
    {
      crease.ParentSection = this;
      mRoofCreases.Add(crease);
    }

    public void AddEavesBreak(Poly2 poly2)
    {
      this.roofEavesBreaks.Add((object)poly2);
    }

    // ------------------- IDisposable -------------
    // Code, der Ressourcen bereinigt.

    // Hinweis: Dispose() wird die Garbage Collection durch Aufrufen von SuppressFinalize() mitgeteilt,
    // um zu verhindern, dass ein Destruktor fr diese Klasse aufgerufen wird.

    protected virtual void Dispose(bool disposing)
    {
      if (disposing) // Verwaltete Ressourcen bereinigen.
      {
        CppGarmeZoClassDeClear();
      }
    }

    /// <summary>
    /// Suppresses finalization after the managed cleanup.
    /// </summary>
    public void Dispose()
    {
      this.Dispose(true); GC.SuppressFinalize(this);
    }
  }
}
