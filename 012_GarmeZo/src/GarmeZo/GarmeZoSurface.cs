using System;
using System.Runtime.InteropServices;
using System.Reflection;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

namespace GarmeZo
{
  [DefaultMember("Item")]
  public partial class GarmeZoSurface
    : C1Poly3W
  {
    /// <summary>
    /// Both index fields use -1 for "none".
    /// </summary>
    private int externalIndex;
    private Poly3List holes;
    private Poly3List rungs;
    private GarmeZoCreaseBase mParentCrease;
    private GarmeZoSurface mParentSurface;
    private int mRungIndex;

    /// <summary>
    /// Vaterrcksprung zur GarmeZoSurface, die uns hervor gebracht hat
    /// </summary>
    private void SetParentSurface(GarmeZoSurface parentSurface) { mParentSurface = parentSurface; }

    public GarmeZoSurface()
    {
      this.mParentCrease = null;
      this.mParentSurface = null;
      this.mRungIndex = -1;
      this.holes = null;
      this.rungs = null;
      this.externalIndex = -1;
    }

    /// <summary>
    /// Referenzwert auf Index des Werkzeugs
    /// </summary>
    public int ExternalIndex
    {
      get { return (this.externalIndex); }
      set { this.externalIndex = value; }
    }

    /// <summary>
    /// Rcksprung zum Objekt GarmeZoCrease wo sie geboren wurde
    /// </summary>
    public GarmeZoCreaseBase Crease
    {
      get { return (this.mParentCrease); }
      set { this.mParentCrease = value; }
    }

    /// <summary>
    /// Rckgabe der inneren Loecher
    /// </summary>
    public Poly3List Holes { get { return (this.holes); } }

    /// <summary>
    /// Rckgabe der waagerechten Querschnitte fr Einsatz bei Rundung
    /// </summary>
    public Poly3List Rungs { get { return (this.rungs); } }


    /// <summary>
    /// Rckgabe, ob die GarmeZoSurface kurvig ist
    /// </summary>
    public bool IsCurved { [return: MarshalAs(UnmanagedType.U1)]
    get { return ((rungs != null) ? true : false); } }

    /// <summary>
    /// Spezialeigenschaft: Flche ist eine Sprosse
    /// </summary>
    public bool IsRung { [return: MarshalAs(UnmanagedType.U1)]
    get { return ((mRungIndex >= 0) ? true : false); } }

    /// <summary>
    /// Spezialeigenschaft: Flche ist ein Loch
    /// </summary>
    public bool IsHole { [return: MarshalAs(UnmanagedType.U1)]
    get { return ((mParentSurface != null) &&
              mRungIndex < 0 ? true : false); } }

    /// <summary>
    /// Spezialeigenschaft: Index der Sprosse
    /// </summary>
    public int RungIndex { get { return (mRungIndex); } set { mRungIndex = value; } }
  }
}
