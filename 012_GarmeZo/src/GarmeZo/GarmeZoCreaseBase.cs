using System;
using System.Collections;
using System.Runtime.InteropServices;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;


namespace GarmeZo
{
  public partial class GarmeZoCreaseBase
    : IDisposable
  {

    // Deklarationen Felder
    // -----------------------------
    protected double m_dPitch; // Dachneigung
    protected double m_dWidth;
    protected bool m_bManuel;
    protected bool m_bWingSupported;
    protected int m_lExternalIndex;

    // Innere Arrays mit Polygone
    protected ArrayList mRoofSurfaces;

    protected Vector3List mCurvePoints;
    protected Vector3 mSweepVector;

    protected Vector3List mEavesDragPoints;

    protected GarmeZoSection mParentSection;

    protected ArrayList mExternSurfaces;
    protected ArrayList mRoofOpenings;
    protected Object mCreaseDataObject;
    protected Vector2 mPos;
    protected double m_dOverhang;

    #region Member
    /// <summary>
    /// The default pitch is pi/4 (45 degrees). The extern surface list stays null until first use;
    /// the surface and opening lists always exist.
    /// </summary>
    public GarmeZoCreaseBase()
    {
      this.m_dPitch = Math.PI / 4.0;
      this.m_dWidth = 0;
      this.m_bManuel = false;
      this.m_bWingSupported = false;
      this.m_lExternalIndex = -1;
      this.mRoofSurfaces = new ArrayList();
      this.mCurvePoints = null;
      this.mSweepVector = null;
      this.mEavesDragPoints = null;
      this.mParentSection = null;
      this.mExternSurfaces = null;
      this.mRoofOpenings = new ArrayList();
      this.mCreaseDataObject = null;
      this.mPos = new Vector2();
      this.m_dOverhang = 0.0;
    }//Ende Element

    #endregion

    private void CppGarmeZoClassDeClear()
    {
    }

    /// <summary>
    /// Gleiche Werte wie beim Original einstellen.
    /// </summary>
    protected static void CopyValues(GarmeZoCreaseBase a, GarmeZoCreaseBase b)
    {
      a.m_dWidth = b.m_dWidth;
      a.m_bManuel = b.m_bManuel;
      a.m_bWingSupported = b.m_bWingSupported;
      a.mCreaseDataObject = b.mCreaseDataObject;
      a.m_dPitch = b.m_dPitch;

      // Makes a new vector so the two creases never share a position.
      a.mPos = new Vector2(b.mPos);
      a.m_lExternalIndex = b.m_lExternalIndex;

      IEnumerator enm;

      if (b.mExternSurfaces != null)
      {
        // Replaces any extern surfaces a already had; AddExternSurface re-parents each clone to a.
        a.mExternSurfaces = new ArrayList();
        enm = b.mExternSurfaces.GetEnumerator();
        if (enm.MoveNext())
        {
          do
          {
            GarmeZoSurface surface = (enm.Current as GarmeZoSurface).Clone() as GarmeZoSurface;
            a.AddExternSurface(surface);
          }
          while (enm.MoveNext());
        }
      }

      // Openings are appended to a's list, not replacing it, so a should start empty.
      ArrayList openings = b.mRoofOpenings;
      if (openings != null)
      {
        IEnumerator enm1 = openings.GetEnumerator();
        if (enm1.MoveNext())
        {
          do
          {
            Poly2 poly2 = enm1.Current as Poly2;
            a.mRoofOpenings.Add(poly2.Clone() as Poly2);
          }
          while (enm1.MoveNext());
        }
      }
    }

    /// <summary>
    /// Dachneigung in Radian (zwischen 0 und pi/ 2)
    /// </summary>
    public double Pitch
    {
      get { return (this.m_dPitch); }
      set { this.m_dPitch = value; }
    }

    public double Width
    {
      get { return (this.m_dWidth); }
      set { this.m_dWidth = value; }
    }

    /// <summary>
    /// Wird bei textueller Eingabe der Firste des Grund-Rechteck auf true gesetzt
    /// </summary>
    public bool IsManuel
    {
      [return: MarshalAs(UnmanagedType.U1)]
      get { return (this.m_bManuel); }
      [param: MarshalAs(UnmanagedType.U1)]
      set { this.m_bManuel = value; }
    }

    /// <summary>
    /// Absolute Position des oberen Ursprung-Punkts
    /// </summary>
    public Vector2 Pos
    {
      get { return (this.mPos); }
      // Stores a copy, so later changes to the caller's vector do not move this crease.
      set { this.mPos = new Vector2(value); }
    }

    /// <summary>
    /// Absolute Hhe im Raum des Ursprung-Punkts
    /// </summary>
    public double Height
    {
      // Height is the y of Pos, so setting it changes Pos in place.
      get { return (this.mPos.y); }
      set { this.mPos.y = value; }
    }

    /// <summary>
    /// Referenz auf ein zugeordnetes Datenobjekt
    /// </summary>
    public Object CreaseDataReference
    {
      get { return (this.mCreaseDataObject); }
      set { this.mCreaseDataObject = value; }
    }

    /// <summary>
    /// Referenzwert auf Index des Werkzeugs
    /// </summary>
    public int ExternalIndex
    {
      get { return (this.m_lExternalIndex); }
      set { this.m_lExternalIndex = value; }
    }

    /// <summary>
    /// Rksprungreferenz zum Objekt GarmeZoSection wo wir geboren sind.<br />
    /// Diese Referenz kann NULL liefern, falls der Vater noch nicht geboren ist.
    /// </summary>
    public GarmeZoSection ParentSection
    {
      get { return (this.mParentSection); }
      set { this.mParentSection = value; }
    }

    /// <summary>
    /// Special Verge (vertical cut)
    /// </summary>
    public virtual bool IsVerge
    {
      get
      {
        // A pitch where cos is near 0 (about pi/2) counts as a vertical cut.
        return (Util.Abs(Util.Cos(this.m_dPitch)) < 0.001); // vertikaler Schnitt
      }
    }

    /// <summary>
    /// Special DormerWing (Shed, Arc, Eyebrow)
    /// </summary>
    public virtual bool IsDormerWing
    {
      get { return (false); }
    }

    public virtual double Overhang
    {
      get { return (this.m_dOverhang); }
      set { this.m_dOverhang = value; }
    }

    /// <summary>
    /// Example: a pitch of pi/4 with a 0.5 overhang gives tan = 1, so the eaves lie 0.5 below
    /// Pos.y. For a verge the overhang is ignored, because tan would blow up near pi/2.
    /// </summary>
    public virtual double EavesHeight
    {
      get
      {
        if (IsVerge == true) // IsVerge: berstand ist Uninteressant
          return (mPos.y);

        Vector2 localPos = mPos;
        double dDelta = Util.Tan(m_dPitch) * m_dOverhang;
        return (localPos.y - dDelta);
      }
    }

    /// <summary>
    /// RueckgabeWert zeigt an, ob Winkel untersttzt werden.
    /// </summary>
    public bool WingSupported
    {
      [return: MarshalAs(UnmanagedType.U1)]
      get { return (this.m_bWingSupported); }
      [param: MarshalAs(UnmanagedType.U1)]
      set { this.m_bWingSupported = value; }
    }

    public Vector3List CurvePoints
    {
      get { return (this.mCurvePoints); }
      set { this.mCurvePoints = value; }
    }

    /// <summary>
    /// in 3D-Rumen Eingabe zum ziehen der TraufHhe
    /// </summary>
    public Vector3List EavesDragPoints
    {
      get { return (this.mEavesDragPoints); }
      set { this.mEavesDragPoints = value; }
    }

    public Vector3 SweepVector
    {
      get { return (this.mSweepVector); }
      set { this.mSweepVector = value; }
    }

    /// <summary>
    /// Rckgabe der Dachflchen
    /// </summary>
    public ArrayList Surfaces
    {
      get { return (this.mRoofSurfaces); }
    }

    /// <summary>
    /// Rckgabe der externen Flchen
    /// </summary>
    public ArrayList ExternSurfaces
    {
      get { return (this.mExternSurfaces); }
    }

    public ArrayList RoofOpenings
    {
      get { return (this.mRoofOpenings); }
    }

    /// <summary>
    /// Hhe ber der Wand - liefert andere
    /// Werte als EavesHeight
    /// </summary>
    public virtual double GetHeightAboutWall() { return mPos.y; }

    /// <summary>
    /// Returns 0 rather than throwing if the list is null.
    /// </summary>
    public int GetSurfaceCount()
    {
      ArrayList surfaces = this.mRoofSurfaces;
      if (surfaces == null)
        return (0);
      return (surfaces.Count);
    }

    /// <summary>
    /// A null surface is ignored; otherwise the surface is re-parented to this crease.
    /// </summary>
    public void AddSurface(GarmeZoSurface surface)
    {
      if (surface != null)
      {
        surface.Crease = this;
        this.mRoofSurfaces.Add(surface);
      }
    }

    /// <summary>
    /// Creates the list lazily; until the first add, ExternSurfaces returns null.
    /// </summary>
    public void AddExternSurface(GarmeZoSurface surface)
    {
      if (surface != null)
      {
        surface.Crease = this;
        if (this.mExternSurfaces == null)
          this.mExternSurfaces = new ArrayList();
        this.mExternSurfaces.Add(surface);
      }
    }

    /// <summary>
    /// Returns null instead of throwing for an index out of range.
    /// </summary>
    public GarmeZoSurface GetSurface(int surfaceIndex)
    {
      if ((surfaceIndex >= 0) && (surfaceIndex < this.GetSurfaceCount()))
        return ((GarmeZoSurface)this.mRoofSurfaces[surfaceIndex]);
      return (null);
    }

    /// <summary>
    /// Not checked for null, and the crease is not set, unlike AddSurface.
    /// </summary>
    public void AddOpening(Poly2 poly2)
    {
      mRoofOpenings.Add(poly2);
    }

    // ------------------- IDisposable -------------
    // Code, der Ressourcen bereinigt.

    // Hinweis: Dispose() wird die Garbage Collection durch Aufrufen von SuppressFinalize() mitgeteilt,
    // um zu verhindern, dass ein Destruktor fr diese Klasse aufgerufen wird.

    protected virtual void Dispose(bool disposing)
    {
      if (disposing) // Verwaltete Ressourcen bereinigen.
      {
        this.CppGarmeZoClassDeClear();
      }
    }

    public void Dispose()
    {
      Dispose(true); GC.SuppressFinalize(this);
    }
  }


}
