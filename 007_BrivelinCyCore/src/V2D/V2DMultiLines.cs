namespace Brivelin.CyCore.V2D {
  using System;
  using System.Drawing;
  using System.Runtime.Serialization;

  using A;
  using Brivelin.CyCore.Graphics2D;
  using Brivelin.CyGUI.Drawing;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Collections;
  using Brivelin.CyMath.Geo2D;
  using Brivelin.CyMath.Geo3D;
  using Brivelin.PrilaZo;

  /// <summary>
  /// The V2DMultiLines class draws a set of independent line segments
  /// that share one set of line properties.
  /// </summary>
  [Serializable]
  public class V2DMultiLines : V2DObject {

    #region Protected data
    /// <summary>
    /// Line properties used to draw the lines.
    /// </summary>
    protected LineProperties lineProperties;
    /// <summary>
    /// The line segments of this V2DMultiLines.
    /// </summary>
    protected Line2List lines;
    /// <summary>
    /// Bounding box around all the line segments.
    /// </summary>
    protected V2DBoundingBox boundingBox = new V2DBoundingBox();
    #endregion

    #region Construction

    /// <summary>
    /// Create a new instance of a V2DMultiLines.
    /// </summary>
    /// <param name="lines">Line segments to draw; must contain at least one line.</param>
    /// <param name="lineProperties">Line properties; default properties are used when null.</param>
    /// <param name="behaviorFlags">Specifies the behavior flags associated with 
    /// this V2DObject.</param>
    public V2DMultiLines(Line2List lines, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags)
      : base(behaviorFlags) {

      if (lines == null) {
        throw new BaseArgumentNullException(UA.L(35201));
      }
      if (lines.Count <= 0) {
        throw new BaseInvalidOperationException(UA.L(35212));
      }

      this.lines = lines;
      // A null lineProperties argument falls back to default properties, so lineProperties is
      // never null after construction.
      this.lineProperties = lineProperties ?? new LineProperties();

      // The box is built from end points only; line width is added later in GetDrawingRect.
      foreach (Line2 line in this.lines) {
        this.boundingBox.Add(line.p1);
        this.boundingBox.Add(line.p2);
      }
    }

    /// <summary>
    /// Create a new instance of a V2DMultiLines.
    /// </summary>
    /// <param name="lines">Line segments to draw; must contain at least one line.</param>
    /// <param name="lineProperties">Line properties; default properties are used when null.</param>
    /// <param name="behaviorFlags">Specifies the behavior flags associated with 
    /// this V2DObject.</param>
    /// <param name="priority">Priority to be used in the drawing of the V2DObject.</param>
    public V2DMultiLines(Line2List lines, LineProperties lineProperties, V2DObjectBehaviorFlags behaviorFlags, int priority)
      : this(lines, lineProperties, behaviorFlags) {

      // Set after the chained constructor has run, so it replaces the default priority of 10
      // without going through the 0..20 clamp.
      this.drawingPriority = priority;
    }

    /// <summary>
    /// Copy constructor for the V2DMultiLines class.
    /// </summary>
    /// <param name="source"></param>
    public V2DMultiLines(V2DMultiLines source) : base(source) {

      // Lines and properties are copied in depth so transforming the clone leaves the source
      // alone.
      this.lines = source.lines.Copy();
      this.lineProperties = new LineProperties(source.lineProperties);
      this.boundingBox = new V2DBoundingBox(source.boundingBox);
    }

    /// <summary>
    /// Serialization constructor.
    /// </summary>
    /// <param name="info"></param>
    /// <param name="context"></param>
    protected V2DMultiLines(SerializationInfo info, StreamingContext context) : base(info, context) {

      this.lines = (Line2List)info.GetValue(UA.L(35190), typeof(Line2List));
      this.boundingBox = (V2DBoundingBox)info.GetValue(UA.L(35035), typeof(V2DBoundingBox));
      this.lineProperties = (LineProperties)info.GetValue(UA.L(34987), typeof(LineProperties));
    }
    #endregion

    #region Properties
    /// <summary>
    /// Read-only property for the line properties of this V2DMultiLines.
    /// </summary>
    public LineProperties LineProps {

      get { return this.lineProperties; }
    }

    /// <summary>
    /// Read-only property for the line segments of this V2DMultiLines.
    /// </summary>
    public Line2List Lines {

      get { return this.lines; }
    }
    #endregion

    #region V2DObject Members
    public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap) {

      // The stored box is returned itself, not a copy; callers that change it change this object's
      // bounds.
      return this.boundingBox;
    }

    public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap) {

      V2DBoundingBox drawingRect = new V2DBoundingBox(GetBoundingBox(viewMan, viewMap));
      // Inflate is called on a copy of the stored box, so the bounds grow by width/1000 only in
      // the returned rect; for a width of 5 that adds 0.005.
      drawingRect.Inflate(this.lineProperties.Width / 1000.0);
      return (drawingRect);
    }

    public override Line2List GetLines() {

      // An object that is hidden but shown only when selected still gives its lines for cursor and
      // snapping use.
      if (this.Visible == true || this.DrawSelectedOnly == true) {
        return this.lines.Copy();
      }
      return null;
    }

    public override BaseObject CreateBaseObject(ViewMan2D viewMan2D) {

      if (viewMan2D == null) {
        throw new BaseArgumentNullException(UA.L(34897));
      }
      if (viewMan2D.ViewManDoc == null) {
        throw new BaseNullReferenceException(UA.L(34916));
      }
      // Objects marked DontSaveToSymbol give no stored object; callers must handle null.
      if (this.DontSaveToSymbol == true) {
        return null;
      }

      Line2DProperties properties = new Line2DProperties(typeof(BaseMultiLines), 0, this.lineProperties);
      Line3List worldLines = new Line3List();
      foreach (Line2 line in this.lines) {
        // Each 2D segment is raised to 3D and converted from view coordinates to world coordinates
        // before it is stored.
        worldLines.Add(viewMan2D.ViewManCtoWC(new Line3(line)));
      }

      return new BaseMultiLines(viewMan2D.ViewManDoc, true, worldLines, properties);
    }

    /// <summary>
    /// Draws all line segments with the given pen.
    /// </summary>
    private void DrawLines(ViewMap2D viewMap, System.Drawing.Graphics graphics, Pen pen) {

      foreach (Line2 line in this.lines) {
        Point start = viewMap.ViewManCtoDC(line.p1);
        Point end = viewMap.ViewManCtoDC(line.p2);
        graphics.DrawLine(pen, start, end);
      }
    }

    public override void Draw(ViewMap2D viewMap, System.Drawing.Graphics graphics, V2DObjectDrawingFlags drawingFlags) {

      if (this.Visible == false) {
        return;
      }

      bool highlightedOwner = this.owner != null && this.owner.IsHighlighted;
      // A selected-only object is drawn in normal mode only when it is also highlighted-only and
      // its owner is highlighted.
      if (this.DrawSelectedOnly == true && !(this.DrawHighlightedOnly == true && highlightedOwner)) {
        return;
      }
      // A highlighted-only object with an owner is drawn only while that owner is highlighted;
      // with no owner it is drawn anyway.
      if (this.DrawHighlightedOnly == true && this.owner != null && !highlightedOwner) {
        return;
      }

      Color color = this.lineProperties.LineColor;
      if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Highlighted)) {
        color = DrawUtil.HighlightColor;
      }
      // Pale is applied after highlight, so both flags together give a pale highlight color.
      if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Pale)) {
        color = DrawUtil.PaleColorFrom(color);
      }

      // Width 0 gives a one-pixel pen whatever the zoom; the pen is disposed after each call.
      using (Pen pen = new Pen(color, 0f)) {
        DrawLines(viewMap, graphics, pen);
      }
    }

    public override void DrawSelected(ViewMap2D viewMap, System.Drawing.Graphics graphics) {

      if (this.Visible == false && this.DrawSelectedOnly == false) {
        return;
      }

      Color color = this.DrawAlwaysNormal ? this.lineProperties.LineColor : Application.Settings.Selection.SelectionColor;
      using (Pen pen = new Pen(color, 0f)) {
        DrawLines(viewMap, graphics, pen);
      }
    }

    public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance) {

      bool found = false;
      double nearestDistance = 0.0;
      Vector2 nearestPoint = null;

      foreach (Line2 line in this.lines) {
        Vector2[] endPoints = new Vector2[] { line.p1, line.p2 };
        foreach (Vector2 endPoint in endPoints) {
          double endDistance = point.GetDistanceTo(endPoint);
          if (endDistance > distance) {
            continue;
          }
          // The first hit within range is always taken; after that only a strictly closer end
          // point replaces it, so ties keep the earlier one.
          if (found == false || endDistance < nearestDistance) {
            nearestDistance = endDistance;
            nearestPoint = endPoint;
            found = true;
          }
        }
      }

      if (found == false) {
        return false;
      }
      if (snapPoint != null) {
        snapPoint.CopyValuesFrom(nearestPoint);
      }
      return true;
    }

    public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, double distance) {

      bool found = false;
      double nearestDistance = 0.0;
      Vector2 nearestPoint = null;
      Line2 nearestLine = null;

      foreach (Line2 line in this.lines) {
        Vector2 footPoint = line.PerpendicularPoint(point);
        // Feet that land beyond a segment's ends are ignored; the end points themselves are
        // handled by SnapToPoint.
        if (line.OnLineSegment(footPoint) == false) {
          continue;
        }
        double footDistance = point.GetDistanceTo(footPoint);
        if (footDistance > distance) {
          continue;
        }
        if (found == false || footDistance < nearestDistance) {
          nearestDistance = footDistance;
          nearestPoint = footPoint;
          nearestLine = line;
          found = true;
        }
      }

      if (found == false) {
        return false;
      }
      if (snapPoint != null) {
        snapPoint.CopyValuesFrom(nearestPoint);
      }
      if (snapLine != null) {
        // The values are copied into the caller's instance so the stored segment is not exposed.
        nearestLine.CopyValuesTo(snapLine);
      }
      return true;
    }

    public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance) {

      // Fresh instances are passed so SnapToLine fills them in; the hit point gives the distance
      // reported back.
      Line2 hitLine = new Line2();
      Vector2 hitPoint = new Vector2();
      if (SnapToLine(viewMap, point, hitLine, hitPoint, distance) == false) {
        return false;
      }
      distance = point.GetDistanceTo(hitPoint);
      return true;
    }

    public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance) {

      return false;
    }

    public override void Transform(Matrix4 matrix) {

      this.lines.Transform(matrix);
      // The bounds are rebuilt after the transform so the cached box matches the moved lines.
      this.boundingBox = new V2DBoundingBox(this.lines.GetBBox());
    }
    #endregion

    #region ICloneable Members
    public override object Clone() {

      return new V2DMultiLines(this);
    }
    #endregion

    #region ISerializable Members
    public override void GetObjectData(SerializationInfo info, StreamingContext context) {

      // The base writes the flags and priority first; the keys here must match the ones read in
      // the serialization constructor.
      base.GetObjectData(info, context);
      info.AddValue(UA.L(35190), this.lines);
      info.AddValue(UA.L(35035), this.boundingBox);
      info.AddValue(UA.L(34987), this.lineProperties);
    }
    #endregion
  }
}
