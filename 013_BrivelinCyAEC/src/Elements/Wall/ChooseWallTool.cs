using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Elements.Wall {
  /// <summary>
  /// Tool for choosing a wallside or the axis of a wall
  /// </summary>
  public class ChooseWallTool : CyCore.Tools.ToolChooseObject {

    /// <summary>
    /// The tool chooses these different objects
    /// </summary>
    public enum ChooseType {
      /// <summary>
      /// A wall
      /// </summary>
      Wall,
      
      /// <summary>
      /// A wallside
      /// </summary>
      WallSide,
    }

    #region Member Variables
    /// <summary>
    /// The wall to apply the tool on
    /// </summary>
    private BaseWall wall;
    /// <summary>
    /// The wall segment to apply the tool on
    /// </summary>
    private WallSegment wallSegment;
    /// <summary>
    /// The wallSide to apply the tool on
    /// </summary>
    private WallSide wallSide;
    /// <summary>
    /// A specific choosing type, see ChooseType
    /// </summary>
    protected ChooseType type;
    #endregion

    #region Constructor
    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="doc">The document the tool is running in</param>
    /// <param name="foil">A foil</param>
    /// <param name="undoText">Text for Undo/Redo</param>
    public ChooseWallTool(Document doc, BFoil foil, string undoText) : this(doc, foil, undoText, ChooseType.WallSide) { }
    
    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="doc">The document the tool is running in</param>
    /// <param name="foil">A foil</param>
    /// <param name="undoText">Text for Undo/Redo</param>
    /// <param name="type">A specific ChooseType, see ChooseType enumeration</param>
    public ChooseWallTool(Document doc, BFoil foil, string undoText, ChooseType type) : base(doc, foil, undoText) {
      // The first constructor passes WallSide, so only callers that pass Wall get the whole-wall
      // outline.
      this.type = type;
      // Restricts detection to BaseWall objects, so currentObject below is either a wall or null.
      int detectType = this.detectionArgs.IncludeTypes.Add(typeof(BaseWall));
      this.wallSegment = null;
      this.wall = null;
      this.cursor = new CursorChooseObject(this);
    }
    #endregion

    #region Property Accessors
    /// <summary>
    /// Wall the tool will work on
    /// </summary>
    public BaseWall CurrentWall {
      get { return wall; }
      set { wall = value; }
    }

    /// <summary>
    /// Wall segment the tool will work on
    /// </summary>
    public WallSegment CurrentSegment {
      get { return wallSegment; }
    }

    /// <summary>
    /// WallSide the tool will work on
    /// </summary>
    public WallSide Side {
      set { wallSide = value; }
      // A segment found under the cursor takes precedence over a side set through the setter.
      get {
        if (wallSegment != null)
          return wallSegment.WallSide;
        else
          return wallSide;
      }
    }
    #endregion

    #region Internal Methods
    /// <summary>
    /// A new active object within the tool's range was detected
    /// </summary>
    protected override void OnCurrentObjectChanged() {
      base.OnCurrentObjectChanged();
      // On a new wall in WallSide mode the segment is searched again; on the same wall it is still
      // searched, because the cursor may have moved to another side. wallSegment is cleared
      // together with the wall when no wall is detected.
      BaseWall w = currentObject as BaseWall;
      if (w == null) {
        this.wall = null;
        this.wallSegment = null;
      } else {
        if (w != this.wall) {
          if (this.type == ChooseType.WallSide) {
            this.wall = w;
            WallSegment ws = this.FindClosestWallSegment();
            if (ws != this.wallSegment) {
              this.wallSegment = ws;
            }                          
          } else {
            this.wall = w;
          }
        } else {
          if (this.type == ChooseType.WallSide) {
            WallSegment ws = this.FindClosestWallSegment();
            if (ws != this.wallSegment) {
              this.wallSegment = ws;
            }
          }
        }
      }
    }

    /// <summary>
    /// Cursor update
    /// </summary>
    protected override void UpdateCursor(IViewMapGeo viewMap) {
      // Outlines are drawn only in 2D views; the cleared lines are not refilled when no wall or
      // segment is current.
      if ((viewMap is ViewMap2D) && (viewMap.ViewMan is ViewMan2D)) {
        this.cursor.Lines3DClear();
        if (this.wall == null)
          return;

        switch (this.type) {
          case ChooseType.Wall:
            UpdateCursorWall();
            break;

          case ChooseType.WallSide:
              if (wallSegment == null) {
                return;
              } else {
                UpdateCursorWallSide();
              }
            
            break;
        }
      }
    }

    /// <summary>
    /// Returns the segment the cursor lies on; otherwise the first segment of the nearest side
    /// whose span the cursor projects onto, or null if none does.
    /// </summary>
    private WallSegment FindClosestWallSegment() {
      if (wall == null) {
        return null;
      }
      Vector2 pos = new Vector2(this.currentPoint);
      WallSegment foundSegment;
      // Sides are indexed 0 to 3, matching the four corners of TopViewEdgesIntersected.
      for (int i = 0; i < 4; i++) {
        foreach (WallSegment wallSegment in wall.WallSides[i].Segments) {
          if (pos.OnLineSegment(wallSegment.p1, wallSegment.p2)) {
            foundSegment = wallSegment;
            return foundSegment;
          }
        }
      }

      // Side i runs from corner i to corner i+1, wrapping 3 back to 0, so top, right, bottom and
      // left are sides 0, 1, 2 and 3.
      double dist_top = new Line2(wall.TopViewEdgesIntersected[0], wall.TopViewEdgesIntersected[1]).GetDistanceTo(pos);
      double dist_right = new Line2(wall.TopViewEdgesIntersected[1], wall.TopViewEdgesIntersected[2]).GetDistanceTo(pos);
      double dist_bottom = new Line2(wall.TopViewEdgesIntersected[2], wall.TopViewEdgesIntersected[3]).GetDistanceTo(pos);
      double dist_left = new Line2(wall.TopViewEdgesIntersected[3], wall.TopViewEdgesIntersected[0]).GetDistanceTo(pos);

      double minDistance = 0;
      int foundSide = 0;

      // Strict comparisons keep the lower index on ties; a tie between top and right picks right,
      // since the first test fails.
      if (dist_top < dist_right) {
        minDistance = dist_top;
        foundSide = 0;
      } else {
        minDistance = dist_right;
        foundSide = 1;
      }
      if (dist_bottom < minDistance) {
        minDistance = dist_bottom;
        foundSide = 2;
      }
      if (dist_left < minDistance) {
        foundSide = 3;
      }

      // A point outside every segment's perpendicular span on the nearest side yields null.
      foreach (WallSegment wallSegment in wall.WallSides[foundSide].Segments) {
        if (wallSegment.PerpendicularPoint(pos) != null) {
          foundSegment = wallSegment;
          return foundSegment;
        }
      }

      return null;
    }

    private void UpdateCursorWall() {      
      // The footprint is drawn twice, at the wall base z and at Height, then joined by four
      // vertical edges.
      Poly3 poly = new Poly3(this.wall.TopViewEdgesIntersected, this.wall.Transformation.Matrix.Origin.z);
      // Repeating the first point closes the outline.
      int index = poly.Points.Add(poly.Points[0]);
      base.Cursor.Lines3DAddPoly(poly);

      Poly3 poly2 = new Poly3(this.wall.TopViewEdgesIntersected, this.wall.Height);
      int index2 = poly2.Points.Add(poly2.Points[0]);
      base.Cursor.Lines3DAddPoly(poly2);

      for (int i = 0; i < 4; i++) {
        Line3 l = new Line3(new Vector3(this.wall.TopViewEdgesIntersected[i], this.wall.Transformation.Matrix.Origin.z), new Vector3(this.wall.TopViewEdgesIntersected[i], this.wall.Height));
        base.Cursor.Lines3DAddLine(l);
      }
    }

    private void UpdateCursorWallSide() {
      // The side Location is used as its start corner index; the end corner wraps, so side 3 runs
      // from corner 3 to corner 0.
      int startpoint = (int) wallSegment.WallSide.Location;
      int endpoint = startpoint + 1;
      if (endpoint >= 4) {
        endpoint = 0;
      }

      // The four lines form the side's rectangle: bottom edge, far vertical, top edge, near
      // vertical.
      Line3 line1 = new Line3(new Vector3(this.wall.TopViewEdgesIntersected[startpoint], this.wall.Transformation.Matrix.Origin.z), new Vector3(this.wall.TopViewEdgesIntersected[endpoint], this.wall.Transformation.Matrix.Origin.z));
      base.Cursor.Lines3DAddLine(line1);

      Line3 line2 = new Line3(new Vector3(this.wall.TopViewEdgesIntersected[endpoint], this.wall.Transformation.Matrix.Origin.z), new Vector3(this.wall.TopViewEdgesIntersected[endpoint], this.wall.Height));      
      base.Cursor.Lines3DAddLine(line2);

      Line3 line3 = new Line3(new Vector3(this.wall.TopViewEdgesIntersected[endpoint], this.wall.Height), new Vector3(this.wall.TopViewEdgesIntersected[startpoint], this.wall.Height));
      base.Cursor.Lines3DAddLine(line3);

      Line3 line4 = new Line3(new Vector3(this.wall.TopViewEdgesIntersected[startpoint], this.wall.Height), new Vector3(this.wall.TopViewEdgesIntersected[startpoint], this.wall.Transformation.Matrix.Origin.z));
      base.Cursor.Lines3DAddLine(line4);
    }
    #endregion
  }
}
