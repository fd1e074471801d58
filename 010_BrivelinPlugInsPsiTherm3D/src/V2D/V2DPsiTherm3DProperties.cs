/*
 * Holds display settings for PSI-Therm3D 2D views as public fields, plus two free isotherms
 * described by parallel arrays of flags, temperatures and colors.
 */
using System.Drawing;

namespace Brivelin.PlugIns.PsiTherm3D.V2D
{
  public class V2DPsiTherm3DProperties
  {
    public bool drawFillColor = false;
    public bool drawIsotherms = false;
    public bool drawIsoWithColor = false;
    public double elementScale = 1d;
    public double fillColorTrans = 1d;

    public bool drawFEMElements = true;
    public bool drawEleNum = true;

    /// <summary>
    /// Setters store a copy of the given array, so later edits to the caller's array do not show;
    /// getters return the stored array itself, and a null value throws on Clone.
    /// </summary>
    public bool[] DrawFreeIsoWith
    {
      set { drawFreeIsoWith = value.Clone() as bool[]; }
      get { return drawFreeIsoWith; }
    }
    public bool drawIsoWithLettering = true;
    public double drawIsoTextHeight = 0.01;

    public double[] DrawFreeIsoTemp
    {
      set { drawFreeIsoTemp = value.Clone() as double[]; }
      get { return drawFreeIsoTemp; }
    }
    public Color[] DrawFreeIsoColor
    {
      set { drawFreeIsoColor = value.Clone() as Color[]; }
      get { return drawFreeIsoColor; }
    }
    public double drawFreeIsoLineWidth = 0.35;

    /// <summary>
    /// The three arrays default to two entries each; the same index in each describes one free
    /// isotherm.
    /// </summary>
    private bool[] drawFreeIsoWith = new bool[2];
    private double[] drawFreeIsoTemp = new double[] { 12.6, 0 };
    private Color[] drawFreeIsoColor = new Color[] { Color.Red, Color.Blue };
  }
}
