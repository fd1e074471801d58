namespace Brivelin.CyNcStruct.Solids
{
  using System;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Geo3D;
  using Brivelin.CySolid;

  /// <summary>
  /// Ein erzeugter Solid mit der Globalmatrix, unter der er gebaut wurde, und dem NC-Objekt,
  /// das ihn erzeugt hat.
  /// </summary>
  public class SolidObj
  {
    #region Field

    /// <summary>
    /// Der Solid in Weltkoordinaten.
    /// </summary>
    public Solid mCySolid;
    /// <summary>
    /// Globalmatrix, mit der der Solid aus seinem lokalen System transformiert wurde.
    /// </summary>
    public Matrix34 mMatrix;
    /// <summary>
    /// Erzeugendes NC-Objekt; kann null sein.
    /// </summary>
    public NcBaseSolid mNcRef;
    /// <summary>
    /// Zusatzinformation des Erzeugers.
    /// </summary>
    internal object mTag;

    #endregion Field

    /// <summary>
    /// Zusatzinformation des Erzeugers.
    /// </summary>
    public object Tag
    {
      get { return this.mTag; }
      set { this.mTag = value; }
    }

    /// <summary>
    /// Der NC-Knoten, aus dem ein Solid des Baumes entstand (sein Tag ist dessen SolidObj); sonst null.
    /// </summary>
    public static NcNode GetNcNodeRef(Solid solid)
    {
      SolidObj obj = (solid == null) ? null : solid.Tag as SolidObj;
      return (obj == null) ? null : obj.mNcRef as NcNode;
    }

    #region Constructor

    public SolidObj(Matrix34 matrix, NcBaseSolid ncRef, Solid solid, object tag)
    {
      this.mMatrix = matrix;
      this.mNcRef = ncRef;
      this.mCySolid = solid;
      this.mTag = tag;
    }

    public SolidObj(Matrix34 matrix, NcBaseSolid ncRef, Solid solid)
      : this(matrix, ncRef, solid, null)
    {
    }

    #endregion Constructor

    #region Solid

    /// <summary>
    /// Spiegelt den Solid: die Orientierung der Facetten wird umgekehrt, wie nach einer
    /// Transformation mit ungerader Anzahl von Spiegelungen nötig.
    /// </summary>
    internal void Revert()
    {
      if(this.mCySolid != null) this.mCySolid.Revert();
    }

    /// <summary>
    /// Umhüllender Quader im lokalen System des Solids (die Globalmatrix rückgängig gemacht).
    /// </summary>
    /// <param name="min">Kleinste Ecke.</param>
    /// <param name="max">Größte Ecke.</param>
    /// <returns>false, wenn es keinen Solid oder keine Punkte gibt.</returns>
    public bool GetLocalBox(out Vector3 min, out Vector3 max)
    {
      min = null;
      max = null;
      try
      {
        if(this.mCySolid == null) return false;
        Matrix34 _inv = (this.mMatrix != null) ? Matrix34.Invert(this.mMatrix) : new Matrix34();

        foreach(Poly3Ex _face in this.mCySolid.FacesPolys())
        {
          foreach(Poly3 _contour in _face.Contours)
          {
            foreach(Vector3 _pt in _contour.Points)
            {
              Vector3 _p = _inv.MultPoint(_pt);
              if(min == null)
              {
                min = new Vector3(_p);
                max = new Vector3(_p);
                continue;
              }
              min.x = Math.Min(min.x, _p.x); max.x = Math.Max(max.x, _p.x);
              min.y = Math.Min(min.y, _p.y); max.y = Math.Max(max.y, _p.y);
              min.z = Math.Min(min.z, _p.z); max.z = Math.Max(max.z, _p.z);
            }
          }
        }
        return min != null;
      }
      catch
      {
        return false;
      }
    }

    /// <summary>
    /// Gibt den Solid frei.
    /// </summary>
    public void Dispose()
    {
      if(this.mCySolid != null) this.mCySolid.Dispose();
      this.mCySolid = null;
    }

    #endregion Solid
  }
}
