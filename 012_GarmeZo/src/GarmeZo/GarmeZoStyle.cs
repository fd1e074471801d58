using System;
using System.Collections;
using System.Runtime.InteropServices;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

namespace GarmeZo
{
  /// <summary>
  /// Dach-Plattform aus mehreren Dachquerschnitten mit BoundingBox.
  /// </summary>
  public partial class GarmeZoStyle
    : IDisposable
  {
    // Deklarationen Felder
    // -----------------------------

    private ArrayList mRoofSections; // Wandlinie (2 oder mehr als 2), Fuss-Dach-Punkten zugeordnert
    private unsafe RoofCalc.CRoofNet* mpRoof; // aktives C++module
    private Vector3 mMin; // BoundingBox links, hinten, unten (hlo)
    private Vector3 mMax; // BoundingBox rechts, vorne, oben (rvo)

    /// <summary>
    /// Rckgabe der Polygone als Ganzes
    /// </summary>
    public Poly3List GetRoofPolygons()
    {
      Poly3List rf = new Poly3List();
      for (int sectionIndex = 0; sectionIndex < mRoofSections.Count; sectionIndex++)
      {
        for (int creaseIndex = 0; creaseIndex < GetSection(sectionIndex).GetCreaseCount(); creaseIndex++)
        {
          for (int surfaceIndex = 0; surfaceIndex < GetSection(sectionIndex).GetCrease(creaseIndex).GetSurfaceCount(); surfaceIndex++)
          {
            rf.Add(GetSection(sectionIndex).GetCrease(creaseIndex).GetSurface(surfaceIndex));
          }
        }
      }
      return (rf);
    }

    /// <summary>
    /// BoundingBox links, hinten, unten  
    /// </summary>
    public Vector3 Min
    {
      // Returns a fresh vector when unset, so a write to the result is lost; use the setter.
      get { return (((object)this.mMin != null) ? this.mMin : new Vector3()); }
      set { mMin = value; }
    }

    /// <summary>
    /// Sind ein oder mehrere Querdaecher mit Dachgaupen versehen?
    /// </summary>
    public bool HasDormer
    {
      [return: MarshalAs(UnmanagedType.U1)]
      get
      {
        // True as soon as any section is a dormer section; false for an empty list.
        foreach (GarmeZoSection section in mRoofSections)
        {
          if (section.IsDormer)
            return (true);
        }
        return (false);
      }
    }

    /// <summary>
    /// BoundingBox rechts, vorn, oben  
    /// </summary>
    public Vector3 Max
    {
      // Returns a fresh vector when unset, so a write to the result is lost.
      get { return (((object)this.mMax != null) ? this.mMax : new Vector3()); }
      set { mMax = value; }
    }

    #region Member

    /// <summary>
    /// Rckgabe der Dachquerschnitte
    /// </summary>
    public ArrayList Sections
    {
      get { return (this.mRoofSections); }
    }

    /// <summary>
    /// z. Beispiel opaque handle
    /// </summary>
    public Object BaseObjectReference
    {
      get { return (this.mBaseObjectReference); }
      set { this.mBaseObjectReference = value; }
    }


    private Object mBaseObjectReference;

    // ------------------- IDisposable -------------
    // Code, der Ressourcen bereinigt.

    // Hinweis: Dispose() wird die Garbage Collection durch Aufrufen von SuppressFinalize() mitgeteilt,
    // um zu verhindern, dass ein Destruktor für diese Klasse aufgerufen wird.


    protected virtual void Dispose(bool disposing)
    {
      if (disposing) // Verwaltete Ressourcen bereinigen.
        this.CppGarmeZoClassDeClear();
    }

    public void Dispose()
    {
      Dispose(true); GC.SuppressFinalize(this);
    }
    #endregion
  }
}
