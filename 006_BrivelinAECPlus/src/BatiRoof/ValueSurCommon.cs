/*
 * Holds a named surface's area values, a comment, a parent name, four bitmaps and a list of holes.
 * Each bitmap method works as both getter and setter: passing null returns the stored bitmap, and
 * passing a bitmap stores it and returns null. Holes use the same class, so they carry all of
 * these values too.
 */
using System.Collections.Generic;
using System.Drawing;

namespace Brivelin.AECPlus.BatiRoof
{
  public class ValueSurCommon
  {
    public string name = "";
    public string parent = "";
    public string comment = "";
    public double valCompArea = 0;
    public double valInnrArea = 0;
    public double valOutrArea = 0;

    public ValueSurCommon(string name)
    {
      this.name = name;
    }

    /// <summary>
    /// Starts empty rather than null.
    /// </summary>
    public List<ValueSurHole> holes = new List<ValueSurHole>();

    //語ノ 図形 - 全体
    private Bitmap mainView = null;
    /// <summary>
    /// Since null means "read", a stored bitmap can't be cleared through this method.
    /// </summary>
    public Bitmap BitmapMainView(Bitmap bmp)
    {
      if (bmp == null)
      {
        return mainView;
      }
      mainView = bmp;
      return null;
    }

    //語ノ 図形 - 各面積相関図
    private Bitmap compArea = null;
    public Bitmap BitmapCompArea(Bitmap bmp)
    {
      if (bmp == null)
      {
        return compArea;
      }
      compArea = bmp;
      return null;
    }

    //動ノ 図形・外周
    private Bitmap outrArea = null;
    public Bitmap BitmapOutrArea(Bitmap bmp)
    {
      if (bmp == null)
      {
        return outrArea;
      }
      outrArea = bmp;
      return null;
    }

    //ч↓ 図形・穴
    private Bitmap innrArea = null;
    public Bitmap BitmapInnrArea(Bitmap bmp)
    {
      if (bmp == null)
      {
        return innrArea;
      }
      innrArea = bmp;
      return null;
    }
  }

  /// <summary>
  /// Adds nothing beyond passing the name to the base constructor.
  /// </summary>
  public class ValueSurHole : ValueSurCommon
  {
    public ValueSurHole(string name)
      : base(name)
    {
    }
  }
}
