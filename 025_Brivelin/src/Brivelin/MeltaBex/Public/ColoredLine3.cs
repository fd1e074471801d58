using System;
using System.Drawing;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

namespace Brivelin.MeltaBex.Public
{
  /// <summary>
  /// A simple serializable 3D-line class featuring a color and a selected color.
  /// </summary>
  [Serializable]
  public class ColoredLine3 : ICloneable, ISerializable
  {
    Line3 line;
    bool endless;
    Color4 color;
    Color4 selColor;
    bool selected;
    ISceneNode parentNode;
    Plane referencePlane;
    bool stayOnTop;
    float width = 1;


    /// <summary>
    /// Empty default constructor.
    /// </summary>
    public ColoredLine3()
    {
      line = new Line3();
      endless = false;
      color = new Color4(0.0, 1.0, 0.0);
      selColor = new Color4(System.Drawing.Color.Red);
      selected = false;
      referencePlane = null;
      stayOnTop = false;
    }

    /// <summary>
    /// Copy constructor.
    /// </summary>
    public ColoredLine3(ColoredLine3 l2)
    {
      if (l2==null) throw new BaseArgumentNullException("ColoredLine3(l2)", "l2");
      // Line, colors and plane are copied into new instances so the copy shares no mutable
      // geometry or color with the source.
      line = new Line3(l2.Line);
      endless = l2.Endless;
      color = new Color4(l2.Color);
      selColor = new Color4(l2.SelectedColor);
      selected = l2.Selected;
      referencePlane = l2.ReferencePlane != null ? new Plane(l2.ReferencePlane) : null;
      // StayOnTop is not taken from the source, so a copy or clone always starts with it off;
      // ParentNode is not copied either and stays null.
      stayOnTop = false;
      // Width is copied here but never set by the initializing constructor, which leaves it at 1.
      width = l2.width;
    }

    /// <summary>
    /// Initializing constructor.
    /// </summary>
    public ColoredLine3(Line3 srcLine, bool endless,
      Color4 srcColor, Color4 selColor, bool selected, Plane referencePlane, bool stayOnTop)
    {
      if (srcLine==null) throw new BaseArgumentNullException("ColoredLine3(srcLine, ...)", "srcLine");
      if (srcColor==null) throw new BaseArgumentNullException("ColoredLine3(..., srcColor, ...)", "srcColor");
      if (selColor==null) throw new BaseArgumentNullException("ColoredLine3(..., selColor, ...)", "selColor");
      line = new Line3(srcLine);
      this.endless = endless;
      this.color = new Color4(srcColor);
      this.selColor = new Color4(selColor);
      this.selected = selected;
      // A null reference plane stays null; the serialization methods record this through the
      // "hasRefPlane" flag.
      this.referencePlane = referencePlane != null ? new Plane(referencePlane) : null;
      this.stayOnTop = stayOnTop;
    }

    #region serialization constructor (for self-describing binary serialization)
    protected ColoredLine3(SerializationInfo info, StreamingContext context)
    {
      line = (Line3)info.GetValue("line", typeof(Line3));
      endless = (bool)info.GetValue("endless", typeof(bool));
      color = (Color4)info.GetValue("color", typeof(Color4));
      selColor = (Color4)info.GetValue("selColor", typeof(Color4));
      selected = (bool)info.GetValue("selected", typeof(bool));
      // The flag is read first because the "referencePlane" entry is only written when a plane
      // exists; asking for a missing entry would throw.
      if ((bool)info.GetValue("hasRefPlane", typeof(bool)))
        referencePlane = (Plane)info.GetValue("referencePlane", typeof(Plane));
      else
        referencePlane = null;
      stayOnTop = (bool)info.GetValue("stayOnTop", typeof(bool));
      // support prev version
      try 
      {
        // A stream written before the "width" entry existed makes this lookup throw; the exception
        // is swallowed so such data still loads with the default width of 1.
        width = (float)info.GetValue("width", typeof(float));
      }
      catch
      { // do nothing
      }
    }
    #endregion serialization constructor (for self-describing binary serialization)

    /// <summary>
    /// Gets or sets the (center)line.
    /// </summary>
    public Line3 Line
    {
      get { return line; }
      set { line = value; }
    }

    /// <summary>
    /// Gets or sets whether the line is endless.
    /// </summary>
    public bool Endless
    {
      get { return endless; }
      set { endless = value; }
    }

    /// <summary>
    /// Gets or sets the line's color.
    /// </summary>
    public Color4 Color
    {
      get { return color; }
      set { color = value; }
    }

    /// <summary>
    /// Gets or sets whether the line should be rendered in selected mode.
    /// </summary>
    public bool Selected
    {
      get { return selected; }
      set { selected = value; }
    }

    /// <summary>
    /// Gets or sets the line's color, when marked 'selected'.
    /// </summary>
    public Color4 SelectedColor
    {
      get { return selColor; }
      set { selColor = value; }
    }

    /// <summary>
    /// Gets or sets the parent scene node.
    /// </summary>
    public ISceneNode ParentNode
    {
      get { return parentNode; }
      set { parentNode = value; }
    }

    /// <summary>
    /// Gets or sets the reference plane, from where the line was picked.
    /// </summary>
    public Plane ReferencePlane
    {
      get { return referencePlane; }
      set { referencePlane = value; }
    }


    /// <summary>
    /// Gets or sets whether the line should be rendered on top of everything in the scene.
    /// </summary>
    public bool StayOnTop
    {
      get { return stayOnTop; }
      set { stayOnTop = value; }
    }

    /// <summary>
    /// Gets or sets the line width.
    /// </summary>
    public float Width
    {
      get { return width; }
      set { width = value; }
    }

    /// Clone 
    public object Clone()
    {
      // Returns a copy made by the copy constructor, so StayOnTop is reset and ParentNode is not
      // carried over.
      return new ColoredLine3(this);
    }

    #region Serializable
    /// <summary>
    /// Field names written here must match those read in the serialization constructor.
    /// </summary>
    public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      info.AddValue("line", line);
      info.AddValue("endless", endless);
      info.AddValue("color", color);
      info.AddValue("selColor", selColor);
      info.AddValue("selected", selected);
      // Writes the flag that the serialization constructor checks before reading "referencePlane",
      // so both must keep the same names and order of meaning.
      info.AddValue("hasRefPlane", referencePlane != null);
      if (referencePlane != null)
      {
        info.AddValue("referencePlane", referencePlane);
      }
      info.AddValue("stayOnTop", stayOnTop);
      info.AddValue("width", width); // support earlier version
    }
    #endregion

  }
}
