using System;
using System.Collections;
using System.Drawing;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Cursors
{
  /// <summary>
  /// Implements a base class for all tool cursors.
  /// </summary>
  public abstract class Cursor : IDisposable
  {
    #region Ctor

    /// <summary>
    /// Creates a cursor for the given tool.
    /// </summary>
    /// <param name="tool">The tool that this cursor belongs to.</param>
    public Cursor(Tool tool)
    {
      this.tool = tool;
      lines3D = new System.Collections.ArrayList();
      pixelLines = new LinePixList();
      visuObject = null;
      visuFaces = null;
    }

    #endregion

    #region Basic Methods

    /// <summary>
    /// Disposes this cursor object.
    /// </summary>
    /// <param name="disposing"><i>true</i> to release both managed and unmanaged resources, <i>false</i> to release only unmanaged resources.</param>
    protected virtual void Dispose(bool disposing)
    {
      // isDisposed is set after the check even when disposing is false. Only the scene node counts
      // as a managed resource here.
      if (isDisposed == false)
      {
        // If disposing equals true, dispose all managed 
        // and unmanaged resources.
        if (disposing)
        {
          // Dispose managed resources.
          if (visuObject != null)
          {
            // Allow for disposing.
            visuObject.LockDispose = false;
            SceneManager.DisposeSceneNode(visuObject);
            visuObject = null;
          }
        }
      }
      isDisposed = true;
    }


    /// <summary>
    /// Disposes this cursor object.
    /// </summary>
    public void Dispose()
    {
      Dispose(true);
    }

    #endregion

    #region Protected elements

    /// <summary>
    /// Flag indicating whether this cursor has been disposed.
    /// </summary>
    private bool isDisposed;

    /// <summary>
    /// A list of 3D lines, defining the outline of the cursor.
    /// </summary>
    protected System.Collections.ArrayList lines3D;

    /// <summary>
    /// A list of Pixel based 2D lines, defining the outline of the cursor.
    /// Used for drawing in 2D views. 
    /// </summary>
    protected LinePixList pixelLines;

    /// <summary>
    /// The size of the linework for drawing the cursor. 
    /// </summary>
    protected int lineWidth = 1;

    /// <summary>
    /// The color of the linework for drawing the cursor. 
    /// </summary>
    protected Color lineColor = Color.Black;

    /// <summary>
    /// The BriveLin 3D/visu representation of the cursor.
    /// </summary>
    protected ISceneNode visuObject;

    /// <summary>
    /// The visu faces representing this cursor.
    /// </summary>
    protected IGeometryNode visuFaces;

    /// <summary>
    /// The half length of the 3D crosswire lines.
    /// </summary>
    private const double EPSILON = 1.0e-1;

    /// <summary>
    /// A static crosswire color.
    /// </summary>
    private static readonly Color4 crossWireColor = new Color4(1.0, 0.0, 0.0);

    /// <summary>
    /// The combining filter in the tools that allows to draw the tools 2D cursor
    /// or a crosswire into the 3d scene.
    /// </summary>
    protected CursorDrawingFlags drawFlags = CursorDrawingFlags.DrawCursor3D | CursorDrawingFlags.DrawCrosswire3D | CursorDrawingFlags.FillFaces3D;

    /// <summary>
    /// Used to combine all flags conveniently.
    /// </summary>
    protected const CursorDrawingFlags drawingFlagsAll = CursorDrawingFlags.DrawCursor3D | CursorDrawingFlags.DrawCrosswire3D | CursorDrawingFlags.FillFaces3D;

    /// <summary>
    /// Bool flag indicating that this cursor should be drawn at the old position and is
    /// being replaced right now.
    /// </summary>
    protected bool drawOldCursor = false;

    /// <summary>
    /// The tool that this cursor belongs to.
    /// </summary>
    protected Tool tool;

    /// <summary>
    /// Decodes the viewmanipulation lines and draws the result on the screen.
    /// </summary>
    /// <param name="graphics">The graphics context for drawing.</param>
    /// <param name="viewMap">The given view map to draw on.</param>
    /// <param name="point">The current 3D point in world coordinates.</param>
    /// <param name="viewManLines">The list of given view manipulation lines.</param>
    protected virtual void DrawViewManLines2D(Graphics graphics, IViewMapGeo viewMap, Vector3 point, Line2List viewManLines)
    {
      ViewMap2D vMap2D = viewMap as ViewMap2D;

      // This applies only to 2D view maps. An empty list returns early, so no GDI context is
      // acquired for nothing.
      if (vMap2D == null || viewManLines.Count == 0)
        return;

      LinePixList pl = new LinePixList();
      foreach (Line2 Line in viewManLines)
      {
        // Lines are converted through the view-manipulation mapping and are not projected from
        // world points. Segments that collapse to one pixel are dropped.
        Point p1 = vMap2D.ViewManCtoDC(Line.p1);
        Point p2 = vMap2D.ViewManCtoDC(Line.p2);

        if (p1 == p2)
        {
          continue;
        }

        LinePix pl1 = new LinePix(p1, p2);

        // Check if part of any existing line.
        foreach (LinePix pl2 in pl)
        {
          // Same merge rule as in DrawLines3D. A new segment whose two ends both lie on an already
          // collected segment is folded into it, within the 1e-5 tolerance around the 0..1 range
          // returned by SectionIndicator. That existing segment's ends may be moved, and the new
          // segment is not added, so overlapping pieces are drawn once.
          if (pl2.Contains(p1) && pl2.Contains(p2))
          {
            double sec1 = pl2.SectionIndicator(p1);
            double sec2 = pl2.SectionIndicator(p2);

            if (sec1 < sec2)
            {
              if (sec2 < -1.0E-5)
              {
                continue;
              }
              if (sec1 <= 1.00001)
              {
                if (sec1 < 0.0)
                {
                  pl2.p2 = p1;
                }
                else if (sec1 > 1.0)
                {
                  pl2.p1 = p1;
                }
                if (sec2 < 0.0)
                {
                  pl2.p2 = p2;
                }
                else if (sec2 > 1.0)
                {
                  pl2.p1 = p2;
                }
                pl1 = null;
                break;
              }
              else
              {
                continue;
              }
            }
            if (sec1 < -1.0E-5 || 1.00001 < sec2)
            {
              continue;
            }
            if (sec1 < 0.0)
            {
              pl2.p2 = p1;
            }
            else if (sec1 > 1.0)
            {
              pl2.p1 = p1;
            }
            if (sec2 < 0.0)
            {
              pl2.p2 = p2;
            }
            else if (sec2 > 1.0)
            {
              pl2.p1 = p2;
            }
            pl1 = null;
            break;
          }
        } // Check end.

        // Merge into point list.
        if (pl1 != null)
        {
          pl.Add(pl1);
        }
      }

      using (GdiXorDrawing xor = new GdiXorDrawing(graphics, lineWidth, lineColor))
      {
        // The lines are placed relative to the world origin, then shifted by the screen offset
        // between the point and the origin. For example, if the point maps to (120, 80) and the
        // origin to (100, 100), every line moves by (20, -20).
        Point offsetPoint = viewMap.WCtoDC(point) - new Size(viewMap.WCtoDC(new Vector3(0.0, 0.0, 0.0)));
        foreach (LinePix p in pl)
        {
          Point cPoint = p.p1 + new Size(offsetPoint);
          Point cPoint2 = p.p2 + new Size(offsetPoint);

          xor.DrawLine(cPoint, cPoint2);
        }
      }
    } // DrawViewManLines2D			   

    /// <summary>
    /// Creates the default representation of this cursor in 3D.
    /// </summary>
    protected void CreateDefaultCursor3D()
    {
      // Create meltabex node.
      visuObject = SceneManager.CreateGroupNode();
      // The group node is locked against disposal. Dispose(bool) clears the lock first so the node
      // can then be released.
      visuObject.LockDispose = true;

      visuFaces = SceneManager.CreateGeometryNode();
      
      visuFaces.Parent = visuObject;
      // The face material is red, half transparent and two sided, so the filled cursor faces show
      // from both sides without hiding the scene behind them.
      visuFaces.Material = SceneManager.CreateBaseMaterial();
      visuFaces.Material.BaseColor.Set(1.0, 0.0, 0.0);
      visuFaces.Material.Transparency = 0.5;
      visuFaces.Material.TwoSided = true;
    } // CreateDefaultCursor3D

    /// <summary>
    /// Draws a 3D crosswire in the drawing canvas. This is backed by the meltabex lines.
    /// </summary>
    /// <param name="point">The point at which the cursor is located.</param>
    /// <param name="color">The color of the lines; pass <i>null</i> for an adequate default.</param>
    protected void DrawCrosswire3D(Vector3 point, Color4 color = null)
    {
      // Nothing is added without a scene node. The DrawCrosswire3D flag can switch the crosswire
      // off even when a node exists.
      if (visuObject == null || point == null)
        return;

      if (!FlagSet.AnyFlagsSet(drawFlags, CursorDrawingFlags.DrawCrosswire3D))
        return;
      
      // Horizontal line.
      ColoredLine3 coloredLine = new ColoredLine3();
      // When color is null, the static red crosswire colour is used.
      coloredLine.Color = color == null ? crossWireColor : color;

      coloredLine.Line.p1.CopyValuesFrom(point);
      // Each axis gets a segment from point minus EPSILON to point plus EPSILON. With EPSILON =
      // 0.1 each arm is 0.2 long in world units.
      coloredLine.Line.p1.x -= EPSILON;
      coloredLine.Line.p2.CopyValuesFrom(point);
      coloredLine.Line.p2.x += EPSILON;
      coloredLine.Endless = false;

      coloredLine.ParentNode = visuObject;
      int index = visuObject.Lines3D.Add(coloredLine);

      // Vertical line.
      coloredLine = new ColoredLine3();
      coloredLine.Color = color == null ? crossWireColor : color;

      coloredLine.Line.p1.CopyValuesFrom(point);
      coloredLine.Line.p1.y -= EPSILON;
      coloredLine.Line.p2.CopyValuesFrom(point);
      coloredLine.Line.p2.y += EPSILON;
      coloredLine.Endless = false;

      coloredLine.ParentNode = visuObject;
      visuObject.Lines3D.Add(coloredLine);

      // Depth line.
      coloredLine = new ColoredLine3();
      coloredLine.Color = color == null ? crossWireColor : color;

      coloredLine.Line.p1.CopyValuesFrom(point);
      coloredLine.Line.p1.z -= EPSILON;
      coloredLine.Line.p2.CopyValuesFrom(point);
      coloredLine.Line.p2.z += EPSILON;
      coloredLine.Endless = false;

      coloredLine.ParentNode = visuObject;
      int addRes = visuObject.Lines3D.Add(coloredLine);
    } // DrawCrosswire3D

    /// <summary>
    /// Draws a 3D polygon in the drawing canvas. This is backed by the meltabex lines.
    /// </summary>
    /// <param name="poly">The polygon that should be drawn.</param>
    /// <param name="color">The color of the lines; pass <i>null</i> for an adequate default.</param>
    protected void DrawPolygon3D(Poly3 poly, Color4 color = null)
    {
      if (visuObject == null || poly == null)
        return;

      if (!FlagSet.AnyFlagsSet(drawFlags, CursorDrawingFlags.DrawCursor3D))
        return;

      // Consecutive points are joined, and the last point is not joined back to the first. Callers
      // close the outline by repeating the first point, and fewer than two points add no line.
      for (int i = 0; i < poly.Points.Count - 1; ++i)
      {
        ColoredLine3 coloredLine = new ColoredLine3();
        // When color is null, the ColoredLine3 keeps its own default colour.
        if (color != null)
          coloredLine.Color = color;

        coloredLine.Line.p1.CopyValuesFrom(poly.Points[i]);
        coloredLine.Line.p2.CopyValuesFrom(poly.Points[i+1]);
        coloredLine.Endless = false;

        coloredLine.ParentNode = visuObject;
        int index = visuObject.Lines3D.Add(coloredLine);
      }

      // Polygon with more than 2 active points
      // => Closed cursor.
      if (poly.Points.Count > 2)
      {
        if (visuFaces != null)
        {
          if (FlagSet.AnyFlagsSet(drawFlags, CursorDrawingFlags.FillFaces3D))
          {
            visuFaces.AddPolygon(poly);
          }

        }
      } // Polygon with more than 2 active points

    } // DrawPolygon3D

    /// <summary>
    /// Draws the rectangle spanned by the first tool point and the given point in 3D.
    /// </summary>
    /// <param name="theTool">The tool holding the first corner point.</param>
    /// <param name="point">The opposite corner point.</param>
    protected void DrawRectangle3D(ToolNPoints theTool, Vector3 point)
    {
      // At least one tool point is needed as the first corner.
      if (theTool == null || theTool.Count < 1)
        return;

      if (!FlagSet.AnyFlagsSet(drawFlags, CursorDrawingFlags.DrawCursor3D))
        return;

      // Calculate bounding box points, since the loaded tool poly points are not normalized.
      BBox3 bbox = new BBox3(theTool.Points[0], point);

      Poly3 poly = new Poly3();
      // Five points, with the last equal to the first, because DrawPolygon3D does not close the
      // outline. All corners lie in the plane z = bbox.min.z.
      poly.Points.Add(new Vector3(bbox.min.x, bbox.min.y, bbox.min.z));

      int i1 = poly.Points.Add(new Vector3(bbox.max.x, bbox.min.y, bbox.min.z));
      int i2 = poly.Points.Add(new Vector3(bbox.max.x, bbox.max.y, bbox.min.z));

      poly.Points.Add(new Vector3(bbox.min.x, bbox.max.y, bbox.min.z));

      int i3 = poly.Points.Add(new Vector3(bbox.min.x, bbox.min.y, bbox.min.z));

      DrawPolygon3D(poly, null);
    } // DrawRectangle3D

    #endregion

    #region Public properties

    /// <summary>
    /// Gets the list of 3D lines that make up the cursor.
    /// </summary>

    protected System.Collections.ArrayList Lines3D
    {
      get
      {
        return (lines3D);
      }
    }

    /// <summary>
    /// Gets the converted 3D lines of the cursor stored as 2D pixel based lines.
    /// </summary>
    protected LinePixList PixelLines
    {
      get { return pixelLines; }
    }

    /// <summary>
    /// Gets or sets the tool that this cursor belongs to.
    /// </summary>
    public virtual Tool Tool
    {
      set { tool = value; }
      get { return tool; }
    }

    /// <summary>
    /// Gets or sets the BriveLin Visu cursor representation.
    /// </summary>
    public virtual ISceneNode Cursor3D
    {
      get { return visuObject; }
      set
      {
        // The old node is disposed only when it is being replaced by a different one. Assigning
        // the same node again keeps it.
        if (visuObject != null && visuObject != value)
        {
          // Dispose current object.
          visuObject.LockDispose = false;
          SceneManager.DisposeSceneNode(visuObject);
        }
        this.visuObject = value;
      }
    } // Cursor3D

    /// <summary>
    /// Gets or sets a flag indicating whether this cursor should be drawn at the old position.
    /// Typically used during the replacement of the cursor, with the old one being removed
    /// and the new one beoing drawn.
    /// </summary>
    public virtual bool DrawOldCursor
    {
      set { drawOldCursor = value; }
      get { return drawOldCursor; }
    }

    /// <summary>
    /// Gets or sets the color of the cursor's linework.
    /// </summary>
    public virtual System.Drawing.Color LineColor
    {
      set { lineColor = value; }
      get { return lineColor; }
    }

    #endregion

    #region Draw

    /// <summary>
    /// This method does the Graphic Drawing ... called by every Tool and the 
    /// Draw-Methods of the derived cursor-objects, if they have a two-dimensional representation
    /// </summary>
    public virtual void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
    {
      // Paint the Cursor.
      if (lines3D.Count > 0)
        DrawLines3D(graphics, viewMap, point + tool.ToggleOffset);
    } // Draw

    /// <summary>
    /// This method does the drawing of the snap visualisation.
    /// </summary>
    public virtual void DrawSnap(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
    {
      // Snap possible?
      if (this.tool.SnapInfo == null)
        return;

      // The marker position is the given point projected to device pixels, for the current and the
      // old snap alike.
      System.Drawing.Point dcPoint = viewMap.WCtoDC(point);

      if (drawOldCursor == false && this.tool.SnapInfo != null)
      {
        // Only the view map the snap was found in draws the marker, and only that view map's
        // CursorSnapInfo is updated.
        if (this.tool.SnapInfo.ViewMap == viewMap)
        { // only draw if this is the same viewgraphics

          SnapInfo info = this.tool.SnapInfo;
          if (info != null)
          {
            if (info.Count > 0)
            {
              // Only the type of the first snap entry selects the marker, so other entries do not
              // change what is shown.
              if (info[0].Type == SnapData.SnapType.Intersection)
              {
                DrawSnapIntersection(graphics, dcPoint);
              }
              else if (info[0].Type == SnapData.SnapType.Line)
              {
                DrawSnapLine(graphics, dcPoint);
              }
              else if (info[0].Type == SnapData.SnapType.Point)
              {
                DrawSnapPoint(graphics, dcPoint);
              }
            }
          }

          viewMap.CursorSnapInfo = info;
        }
      } // Not old cursor.

      // Erase old drawings if this way was used.
      if (drawOldCursor == true && this.tool.LastSnapInfo != null)
      {
        if (this.tool.LastSnapInfo.ViewMap == viewMap)
        { // only draw if this is the same viewgraphics

          SnapInfo info = this.tool.LastSnapInfo;
          if (info != null)
          {
            if (info.Count > 0)
            {
              if (info[0].Type == SnapData.SnapType.Intersection)
              {
                DrawSnapIntersection(graphics, dcPoint);
              }
              else if (info[0].Type == SnapData.SnapType.Line)
              {
                DrawSnapLine(graphics, dcPoint);
              }
              else if (info[0].Type == SnapData.SnapType.Point)
              {
                DrawSnapPoint(graphics, dcPoint);
              }
            }
          }
          viewMap.CursorSnapInfo = null;
        } 
      } // Old cursor.
    } // DrawSnap

    /// <summary>
    /// Performs 3D drawing of the cursor.
    /// </summary>
    /// <param name="viewMap">The viewMap to draw.</param>
    /// <param name="point">The center of the cursor.</param>
    public virtual void Draw3D(IViewMapGeo viewMap, Vector3 point)
    {
      if (visuObject == null)
        return;
    
      ViewMap3D map3d = viewMap as ViewMap3D;
      if (map3d != null)
      {
        // The target is raised by half the node's z extent. MoveBy is relative, so the move is the
        // target minus the current world position, and repeated calls do not accumulate.
        Vector3 newPos = new Vector3(point.x, point.y, point.z + 0.5 * visuObject.GetWorldExtends().z);
        newPos += tool.ToggleOffset;
        visuObject.TransformControl.MoveBy(newPos - visuObject.GetWorldPosition());
        map3d.AddVisuObject(visuObject);
      }
    } // Draw3D

    /// <summary>
    /// Removes the cursor from the 3D widget.
    /// </summary>
    /// <param name="viewMap">The viewMap to draw.</param>
    public virtual void Clear3D(IViewMapGeo viewMap)
    {
      if (visuObject == null)
        return;

      ViewMap3D map3d = viewMap as ViewMap3D;
      if (map3d != null)
      {
        // The node is removed from the 3D view but stays owned by this cursor, so it can be added
        // again by Draw3D.
        map3d.RemoveVisuObject(visuObject, false);
      }
    } // Clear3D
    #endregion

    #region Drawing functions
    /// <summary>
    /// Draws the marker for a snap onto a line.
    /// </summary>
    /// <param name="graphics">The graphics context to draw into.</param>
    /// <param name="dcPoint">The snap point in device coordinates.</param>
    public virtual void DrawSnapLine(Graphics graphics,System.Drawing.Point dcPoint)
    {
      using (GdiXorDrawing xor = new GdiXorDrawing(graphics, 1,0xFF0000))
      {
        // The line-snap marker is a circle about 10 pixels across, centred on the snap point.
        xor.DrawEllipse(new System.Drawing.Point(dcPoint.X-5, dcPoint.Y-5),
                        new System.Drawing.Point(dcPoint.X+5, dcPoint.Y+5));
      }
    } // DrawSnapLine

    /// <summary>
    /// Draws the marker for a snap onto an intersection.
    /// </summary>
    /// <param name="graphics">The graphics context to draw into.</param>
    /// <param name="dcPoint">The snap point in device coordinates.</param>
    public virtual void DrawSnapIntersection(Graphics graphics,System.Drawing.Point dcPoint)
    {
      using (GdiXorDrawing xor = new GdiXorDrawing(graphics, 1, GdiXorDrawing.RGB(0xFF, 0x00, 0x00)))
      {
        // The two diagonals of the cross run from -4 to +5 pixels around the snap point.
        xor.DrawLine(new System.Drawing.Point(dcPoint.X-4, dcPoint.Y-4),
                        new System.Drawing.Point(dcPoint.X+5, dcPoint.Y+5));
        xor.DrawLine(new System.Drawing.Point(dcPoint.X-4, dcPoint.Y+4),
                        new System.Drawing.Point(dcPoint.X+5, dcPoint.Y-5));
      }
    }

    /// <summary>
    /// Draws the marker for a snap onto a point.
    /// </summary>
    /// <param name="graphics">The graphics context to draw into.</param>
    /// <param name="dcPoint">The snap point in device coordinates.</param>
    public virtual void DrawSnapPoint(Graphics graphics,System.Drawing.Point dcPoint)
    {
      using (GdiXorDrawing xor = new GdiXorDrawing(graphics, 1, GdiXorDrawing.RGB(0x00, 0x00, 0xFF)))
      {
        xor.DrawLine(new System.Drawing.Point(dcPoint.X-4, dcPoint.Y-4),
                        new System.Drawing.Point(dcPoint.X+5, dcPoint.Y+5));
        xor.DrawLine(new System.Drawing.Point(dcPoint.X-4, dcPoint.Y+4),
                        new System.Drawing.Point(dcPoint.X+5, dcPoint.Y-5));
      }
      // Flush pushes the pending drawing through to the display after the point marker.
      graphics.Flush();
    }

    #endregion

    /// <summary>
    /// Replacing the cursoor symbol
    /// </summary>
    /// <param name="graphics">The graphics context to draw into.</param>
    /// <param name="viewMap">The view map to draw on.</param>
    public virtual void Replace(Graphics graphics,IViewMapGeo viewMap)
    {
      if (viewMap is ViewMap3D)
      {
        // drawOldCursor is true only while the old 3D cursor is cleared, and it is reset before
        // the tool may change the cursor and the new one is drawn.
        drawOldCursor = true;
        Clear3D(viewMap);
        drawOldCursor = false;
        if (tool != null)
          tool.ModifyCursorOnReplace(viewMap);

        Draw3D(viewMap, tool.CurrentPoint);
        return;
      }


      ViewMap2D viewMap2d = viewMap as ViewMap2D;
      // A 2D view is repainted first to remove the previous outline, then the outline and snap
      // marker are drawn again at the current point.
      if (viewMap2d != null)
        viewMap2d.Repaint(graphics);

      drawOldCursor = false;
      if (tool != null)
        tool.ModifyCursorOnReplace(viewMap);

      Draw(graphics, viewMap, tool.CurrentPoint);
      DrawSnap(graphics, viewMap, tool.CurrentPoint);
    } // Replace

    /// <summary>
    /// Allows this cursor to have an own drawing order of it's own lines
    /// _Must_ be followed by a replace, too!!
    /// </summary>
    public virtual void Lines3DClear()
    {
      // After clearing, nothing is shown until the next Replace draws the new lines.
      lines3D.Clear();
    } // Lines3DClear

    /// <summary>
    /// Add a single line for drawing by the cursor.
    /// </summary>
    /// <param name="line">The new line to add.</param>
    public virtual void Lines3DAddLine(Line3 line)
    {
      int count = lines3D.Add((Line3)line);
    } // 	Lines3DAddLine

    /// <summary>
    /// Adds a list of lines to be drawn by the cursor.
    /// </summary>
    /// <param name="lines">The added list of lines.</param>
    public virtual void Lines3DAddLines(Line3List lines)
    {
      lines3D.AddRange(lines);
    } // 	Lines3DAddLines

    /// <summary>
    /// Adds a 3D poly as 3D lines ot the list of lines to be drawn by the cursor.
    /// The poly is closed automatically
    /// </summary>
    public virtual void Lines3DAddPoly(Poly3 poly)
    {
      // Each edge from GetEdge is added as its own line. The polygon is closed, as its summary
      // states.
      for (int i = 0; i < poly.EdgeCount; ++i)
      {
        int index = lines3D.Add(poly.GetEdge(i));
      }
    } // 	Lines3DAddPoly

    /// <summary>
    /// Adds a poly to be drawn by the cursor; the poly may contain holes (= 'contours').
    /// </summary>
    /// <param name="poly">The poly with its contours.</param>
    public virtual void Lines3DAddPoly(Poly3Ex poly)
    {
      // The outer outline and each hole are added as separate closed polygons.
      foreach (Poly3 p in poly.Contours)
      {
        Lines3DAddPoly(p);
      }
    } // Lines3DAddPoly

    /// <summary>
    /// Adds a list of extended polys that can hold holes etc. to theby the cursor.
    /// </summary>
    /// <param name="polyList">The added list of polys.</param>
    public virtual void Lines3DAddPolys(Poly3ExList polyList)
    {
      foreach (Poly3Ex p in polyList)
      {
        Lines3DAddPoly(p);
      }
    } // Lines3DAddPolys

    /// <summary>
    /// Draws the set of 3D lines stored in the lines3D property.
    /// In this drawing precision and speed will be balanced to achieve a good visual quality.
    /// </summary>
    /// <param name="graphics">The graphics context to draw in.</param>
    /// <param name="viewMap">The viewMap to draw.</param>
    /// <param name="point">The center of the cursor.</param>
    public virtual void DrawLines3D(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
    {
      // The pixel list is rebuilt on every call from lines3D, so it always matches the current
      // projection.
      pixelLines.Clear();

      // Draw line set defining the cursor.
      IEnumerator en = lines3D.GetEnumerator();

      while (en.MoveNext())
      {
        Line3 line = (Line3)en.Current;

        // Each 3D line is projected to device pixels. Lines whose ends fall on the same pixel have
        // no visible length and are skipped.
        System.Drawing.Point p1 = viewMap.WCtoDC(line.p1);
        System.Drawing.Point p2 = viewMap.WCtoDC(line.p2);

        if (p1 == p2)
          continue;

        LinePix lp1 = new LinePix(p1, p2);

        // Check if part of existing line.

        foreach (LinePix lp2 in pixelLines)
        {
          // The new segment is merged only when both its ends lie on an existing segment.
          // SectionIndicator values are compared against 0 and 1, with a tolerance of 1e-5 outside
          // that range. On a merge the existing segment's ends may be moved to p1 or p2 and lp1 is
          // set to null.
          if (lp2.Contains(p1) && lp2.Contains(p2))
          {
            double sec1 = lp2.SectionIndicator(p1);
            double sec2 = lp2.SectionIndicator(p2);

            // The first branch handles the two section values in ascending order, the code below
            // handles the reverse order. Segments lying fully outside the tolerance band are left
            // to the next candidate.
            if (sec1 < sec2)
            {
              if (sec2 < -1.0E-5)
              {
                continue;
              }
              if (sec1 <= 1.00001)
              {
                if (sec1 < 0.0)
                {
                  lp2.p2 = p1;
                }
                else if (sec1 > 1.0)
                {
                  lp2.p1 = p1;
                }
                if (sec2 < 0.0)
                {
                  lp2.p2 = p2;
                }
                else if (sec2 > 1.0)
                {
                  lp2.p1 = p2;
                }
                lp1 = null;
                break;
              }
              else
              {
                continue;
              }
            }
            if (sec1 < -1.0E-5 || 1.00001 < sec2)
            {
              continue;
            }
            if (sec1 < 0.0)
            {
              lp2.p2 = p1;
            }
            else if (sec1 > 1.0)
            {
              lp2.p1 = p1;
            }
            if (sec2 < 0.0)
            {
              lp2.p2 = p2;
            }
            else if (sec2 > 1.0)
            {
              lp2.p1 = p2;
            }
            lp1 = null;
            break;
          }
        } // Check end.

        // Merge into pixel pixelLines.
        if (lp1 != null)
        {
          pixelLines.Add(lp1);
        }
      }

      // One GDI context is used for the whole set of lines, and lineWidth and lineColor apply to
      // every segment.
      using (GdiXorDrawing xor = new GdiXorDrawing(graphics, lineWidth, this.lineColor))
      {
        // The outline is projected as if centred on the world origin, then moved in pixel space by
        // the screen offset of the given point, so the geometry in lines3D is never moved itself.
        Point offsetPoint = viewMap.WCtoDC(point) - new Size(viewMap.WCtoDC(new Vector3(0.0, 0.0, 0.0)));

        foreach (LinePix p in pixelLines)
        {
          Point cPoint = p.p1 + new Size(offsetPoint);
          Point cPoint2 = p.p2 + new Size(offsetPoint);

          xor.DrawLine(cPoint, cPoint2);
        }
      }

    } // DrawLines3D

    /// <summary>
    /// Clears the text of the status bar.
    /// </summary>
    public virtual void ClearStatusbarText()
    {
      // An empty string clears the status bar text.
      Application.StatusbarText = "";
    } // ClearStatusbarText

    #region Static

    /// <summary>
    /// Used to indicate the a tool cannot draw at the given point. This will most likely be
    /// used to show that it makes no sense to use this tool at the current cursor position.
    /// Do <i>not</i> use this to indicate that a tool as not been prepared properly, it should
    /// show any such things via it's normal representation.
    /// </summary>
    /// <param name="graphics">The graphics context to draw into.</param>
    /// <param name="viewMap">The view map to use.</param>
    /// <param name="point">The point at which to draw this 'error indicator'.</param>
    public static void DrawNotAllowedCursor(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
    {
      // Nothing is drawn without a graphics context, view map, point or cursor image.
      if (graphics == null || viewMap == null || point == null || CommonImages.NotAllowedCursor == null)
        return;

      Point dcPoint = viewMap.WCtoDC(point);
      // The image is centred on the point. A 32×32 image, for example, is shifted up and left by
      // 16 pixels.
      dcPoint.X -= CommonImages.NotAllowedCursor.Width / 2;
      dcPoint.Y -= CommonImages.NotAllowedCursor.Height / 2;

      graphics.DrawImageUnscaled(CommonImages.NotAllowedCursor, dcPoint);
    } // DrawNotAllowedCursor

    #endregion

    #region Private class

    /// <summary>
    /// Class for Drawing using the old Graphics/GDI paradigm.
    /// </summary>
    protected sealed class GdiXorDrawing : IDisposable
    {
      #region declaration

      /// <summary>
      /// Stock object index of the hollow brush.
      /// </summary>
      private const int HOLLOW_BRUSH = 5;

      /// <summary>
      /// Stock object index of the black pen.
      /// </summary>
      private const int BLACK_PEN = 7;

      /// <summary>
      /// Stock object index of the OEM fixed font.
      /// </summary>
      private const int OEM_FIXED_FONT = 10;

      /// <summary>
      /// Text alignment: left.
      /// </summary>
      private const int TA_LEFT = 0;

      /// <summary>
      /// Text alignment: update current position.
      /// </summary>
      private const int TA_UPDATECP = 1;

      /// <summary>
      /// Text alignment: right.
      /// </summary>
      private const int TA_RIGHT = 2;

      /// <summary>
      /// Raster operation: inverse of the XOR of pen and screen colour.
      /// </summary>
      private const int R2_NOTXORPEN = 10;

      /// <summary>
      /// The graphics object the device context was acquired from.
      /// </summary>
      private Graphics graphics;

      #region win32 declarations

      /// <summary>
      /// Selects a region as the current clipping region for a device context.
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern int SelectClipRgn(IntPtr hdc, IntPtr hrgn);

      /// <summary>
      /// Creates a rectangular region.
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern IntPtr CreateRectRgn(int x1, int y1, int x2, int y2);

      /// <summary>
      /// Modifies the viewport origin for a device context using the specified horizontal and vertical offsets.
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool SetViewportOrgEx(IntPtr hdc, int X, int Y, IntPtr lpPoint);

      /// <summary>
      /// Specifies the window origin of a device context using the specified coordinates.
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool SetWindowOrgEx(IntPtr hdc, int X, int Y, IntPtr lpPoint);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern int SetROP2(IntPtr hdc, int fnDrawMode);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern IntPtr CreatePen(PenStyle fnPenStyle, int nWidth, int crColor);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern IntPtr CreateSolidBrush(int crColor);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool DeleteObject(IntPtr hObject);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern IntPtr SelectObject(IntPtr hdc, IntPtr hgdiobj);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern void Rectangle(IntPtr hDC, int nLeft, int nTop,
                                   int nRight, int nBottom);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern void Ellipse(IntPtr hDC, int nLeft, int nTop, int nRight, int nBottom);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern void Arc(IntPtr hDC, int nLeft, int nTop,
                             int nRight, int nBottom, int nXStartArc, int nYStartArc,
                             int nXEndArc, int nYEndArc);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern IntPtr GetStockObject(int nIndex);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool MoveToEx(IntPtr hdc, int X, int Y, IntPtr lpPoint);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool LineTo(IntPtr hdc, int nXEnd, int nYEnd);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool BeginPath(IntPtr hdc);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool EndPath(IntPtr hdc);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool AbortPath(IntPtr hdc);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool FillPath(IntPtr hdc);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern int SaveDC(IntPtr hdc);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern bool RestoreDC(IntPtr hdc, int nSavedDC);

      /// <summary>
      /// Windows API Call
      /// </summary>
      [System.Runtime.InteropServices.DllImport("gdi32.dll")]
      static extern int SetBkMode(IntPtr hdc, int nMode);

      #endregion win32 declarations

      #endregion declarations

      #region Ctor

      /// <summary>
      /// Constructor for black line with width 1.
      /// </summary>
      /// <param name="graphics">Graphics object to be used for the acquisition of the display device context handle.</param>
      public GdiXorDrawing(Graphics graphics)
        : this(graphics, 1, 0)
      {
      }

      /// <summary>
      /// This constructor initializes the graphics for an interactive drawing
      /// procedure with a given colour. It selects a pen, a hollow brush and
      /// a default font into the device context.
      /// </summary>
      /// <param name="graphics">Graphics object to get the handle from.</param>
      /// <param name="penWidth">Width of the pen to draw the line.</param>
      /// <param name="penColor">Colour to draw.</param>
      public GdiXorDrawing(Graphics graphics, int penWidth, System.Drawing.Color penColor)
        : this(graphics, penWidth, RGB(penColor.R, penColor.G, penColor.B))
      {
      } // GdiDraw

      /// <summary>
      /// This constructor initializes the graphics for an interactive drawing
      /// procedure with a given colour. It selects a pen, a hollow brush and
      /// a default font into the device context, taking over the clipping
      /// region and origin of the graphics object.
      /// </summary>
      /// <param name="graphics">Graphics object to get the handle from.</param>
      /// <param name="penWidth">Width of the pen to draw the line.</param>
      /// <param name="penColorRGB">Colour to draw.</param>
      public GdiXorDrawing(Graphics graphics, int penWidth, System.Int32 penColorRGB)
      {
        // Both pen-and-colour constructors end here, and the Color overload packs its colour
        // through RGB first. Null is rejected before anything is acquired, so a failed call leaves
        // no handle to release.
        if (graphics == null)
        {
          throw new BaseArgumentNullException("graphics");
        }

        this.graphics = graphics;
        // The clip region and the transform offsets are read before GetHdc. While the HDC is held,
        // the Graphics object cannot be used for other calls until ReleaseHdc.
        Region region = graphics.Clip;
        if (region != null)
        {
          // The clip is turned into an HRGN so the same clipping applies to the raw HDC. The
          // region handle is kept in prevClipRegion and deleted in Dispose.
          prevClipRegion = region.GetHrgn(graphics);
        }

        // Only the translation part of the transform is carried over, and the cast drops any
        // fraction (12.7 becomes 12). Scale and rotation do not reach the GDI calls.
        int nOriginX = (int)graphics.Transform.OffsetX;
        int nOriginY = (int)graphics.Transform.OffsetY;

        // get dc
        hDC = graphics.GetHdc();

        // XOR-style drawing, so drawing the same lines twice restores the screen.
        SetROP2(hDC, R2_NOTXORPEN);

        if (prevClipRegion != IntPtr.Zero)
        {
          int n = SelectClipRgn(hDC, prevClipRegion);
        }

        // The viewport origin is moved only for a non-zero offset. GDI drawing then lands where
        // the translated Graphics would draw.
        if ((nOriginX != 0) || (nOriginY != 0))
        {
          bool ret = SetViewportOrgEx(hDC, nOriginX, nOriginY, IntPtr.Zero);
        }


        // create pen with width and rgb color
        pen = CreatePen(PenStyle.PS_SOLID, penWidth, penColorRGB);
        // The previously selected pen is kept so Dispose can select it back before deleting the
        // pen created here.
        prevPen = SelectObject(hDC, pen);

        // create hollow brush
        prevBrush = GetStockObject(HOLLOW_BRUSH);
        // A hollow brush is selected so Ellipse and Rectangle draw only outlines and do not fill
        // over the view.
        prevHollowBrush = SelectObject(hDC, prevBrush);

        // create Font
        Gdi32Api.LOGFONT lf = new Gdi32Api.LOGFONT();

        // The default LOGFONT is all zero fields and is handed to GDI unchanged. The font handle
        // is deleted in Dispose.
        hFont = Gdi32Api.CreateFontIndirect(ref lf);
        prevFont = SelectObject(hDC, hFont);
      } // GdiDraw

      #region Overloaded:  GDI-Draw-Object-Redefinition

      /// <summary>
      /// This constructor initializes the graphics for an interactive drawing
      /// procedure with a black pen of width 1, a hollow brush and the given font.
      /// </summary>
      /// <param name="graphics">Graphics object to get the handle from.</param>
      /// <param name="logFont">The font to select.</param>
      public GdiXorDrawing(Graphics graphics, Gdi32Api.LOGFONT logFont)
      {
        // This overload uses a black pen of width 1 and the caller's font. It does not take over
        // the clip region or the origin from the Graphics.
        if (graphics == null)
        {
          throw new BaseArgumentNullException("graphics");
        }

        this.graphics = graphics;

        // get dc
        hDC = graphics.GetHdc();

        // create pen with width and rgb color
        pen = CreatePen(PenStyle.PS_SOLID, 1, 0);
        prevPen = SelectObject(hDC, pen);

        // create hollow brush
        prevBrush = GetStockObject(HOLLOW_BRUSH);
        prevHollowBrush = SelectObject(hDC, prevBrush);

        // create Font
        hFont = Gdi32Api.CreateFontIndirect(ref logFont);
        prevFont = SelectObject(hDC, hFont);
      } // GdiDraw

      #endregion

      /// <summary>
      /// RGB macro - create combined RGB value
      /// </summary>
      /// <param name="R">Red value.</param>
      /// <param name="G">Green value.</param>
      /// <param name="B">Blue value.</param>
      /// <returns>RGB integer based value.</returns>
      public static int RGB(int R, int G, int B)
      {
        // COLORREF order puts red in the low byte, then green, then blue. RGB(0xFF, 0x00, 0x00)
        // gives 0x0000FF, and RGB(0x00, 0x00, 0xFF) gives 0xFF0000.
        return (int)(((int)R) | (((int)G) << 8) | (((int)B) << 16));
      }

      #endregion

      #region IDisposable Member

      #region declarations
      IntPtr hDC = IntPtr.Zero;
      IntPtr pen = IntPtr.Zero;
      IntPtr prevPen = IntPtr.Zero;
      IntPtr prevBrush = IntPtr.Zero;
      IntPtr prevHollowBrush = IntPtr.Zero;
      IntPtr hFont = IntPtr.Zero;
      IntPtr prevFont = IntPtr.Zero;
      IntPtr prevClipRegion = IntPtr.Zero;
      #region GDI objects (enumerated types)
      /// <summary>
      /// GDI Pen drawing style
      /// </summary>
      private enum PenStyle : int
      {
        PS_SOLID = 0,
        PS_DASH = 1,
        PS_DOT = 2,
        PS_DASHDOT = 3,
        PS_DASHDOTDOT = 4
      } // PenStyle	
      private bool IsDisposed = false;

      #endregion GDI objects
      #endregion declarations

      /// <summary>
      /// Destructor
      /// </summary>
      ~GdiXorDrawing()
      {
        Dispose(false);
      }

      private void Dispose(bool disposing)
      {
        if (!this.IsDisposed)
        {
          // Restore original objects
          IntPtr hOldPen = SelectObject(hDC, prevPen);
          DeleteObject(pen);

          IntPtr hOldFont = SelectObject(hDC, prevFont);
          bool retFont = DeleteObject(hFont);

          SelectObject(hDC, prevHollowBrush);
          DeleteObject(prevBrush);
          DeleteObject(prevClipRegion);

          // The HDC is released only after all selections are restored. Until then the Graphics
          // object cannot be used again.
          graphics.ReleaseHdc(hDC);
          hDC = IntPtr.Zero;
          pen = IntPtr.Zero;
          prevPen = IntPtr.Zero;
          hFont = IntPtr.Zero;
          prevFont = IntPtr.Zero;
          prevBrush = IntPtr.Zero;
          prevHollowBrush = IntPtr.Zero;
        }
        // The flag is set even when the block is skipped, so a second Dispose or the finalizer
        // does nothing.
        this.IsDisposed = true;
      }
      /// <summary>
      /// Dispose pen and brush.
      /// </summary>
      public void Dispose()
      {
        Dispose(true);
        // Once Dispose has run, the finalizer is not needed, so it is suppressed.
        GC.SuppressFinalize(this);
      }
      #endregion

      #region Draw*

      /// <summary>
      /// This line method allows drawing of lines having ints as endpoints,
      /// so that the lineparameters does not need to be int or transformed
      /// into at first.
      /// </summary>
      /// <param name="startPoint">The start point for the line.</param>
      /// <param name="endPoint">The end point for the line.</param>
      public void DrawLine(System.Drawing.Point startPoint, System.Drawing.Point endPoint)
      {
        // MoveToEx followed by LineTo draws one segment with the pen selected in the constructor.
        bool ret = MoveToEx(hDC, startPoint.X, startPoint.Y, IntPtr.Zero);
        ret = LineTo(hDC, endPoint.X, endPoint.Y);
      } // DrawLine

      /// <summary>
      /// Draws a Rectangle defined by top and bottom corners coordinates
      /// </summary>
      /// <param name="topLeft">The top left point for the line.</param>
      /// <param name="bottomRight">The bottom right point for the line.</param>
      public void DrawRectangle(System.Drawing.Point topLeft, System.Drawing.Point bottomRight)
      {
        Rectangle(this.hDC,
          topLeft.X,
          topLeft.Y,
          bottomRight.X,
          bottomRight.Y);
      } // DrawRectangle

      /// <summary>
      /// Windows-drawMethod drawArc
      /// Arc(hDC,x1,y1,x2,y2,x3,y3,x4,y4)
      /// </summary>
      /// <param name="topLeft">The top left point for the line.</param>
      /// <param name="bottomRight">The bottom right point for the line.</param>
      /// <param name="startPoint">The start point for the arc.</param>
      /// <param name="endPoint">The end point for the arc.</param>
      public void DrawArc(System.Drawing.Point topLeft, System.Drawing.Point bottomRight, System.Drawing.Point startPoint,
        System.Drawing.Point endPoint)
      {
        Arc(this.hDC, topLeft.X, topLeft.Y, bottomRight.X, bottomRight.Y,
          startPoint.X, startPoint.Y, endPoint.X, endPoint.Y);
      } // DrawArc

      /// <summary>
      /// Draws an Ellipse defined by top and bottom corners coordinates
      /// </summary>
      /// <param name="topLeft">The top left point for the line.</param>
      /// <param name="bottomRight">The bottom right point for the line.</param>
      public void DrawEllipse(System.Drawing.Point topLeft, System.Drawing.Point bottomRight)
      {
        Ellipse(this.hDC,
          topLeft.X,
          topLeft.Y,
          bottomRight.X,
          bottomRight.Y);
      } // DrawEllipse			

      /// <summary>
      /// Draws a text.
      /// </summary>
      /// <param name="pos">The point to draw the text.</param>
      /// <param name="text">The text.</param>
      public void DrawText(System.Drawing.Point pos, string text)
      {
        // SaveDC and RestoreDC bracket the whole text operation, so the background mode, the path
        // and the brush changes do not leak into later drawing.
        int iOldBkVal = SaveDC(this.hDC);
        int iOldBkMode = SetBkMode(this.hDC, 1 /*Transparent*/);
        // TextOut inside BeginPath/EndPath records the glyph outlines as a path instead of
        // painting them. FillPath then fills that path with the selected brush.
        BeginPath(this.hDC);

        // draw outlined text (path)
        IntPtr ptrret = Gdi32Api.TextOut(this.hDC, pos.X, pos.Y, text, text.Length);


        EndPath(this.hDC);

        // select solid black as fill brush and draw
        IntPtr fillBrush = CreateSolidBrush(RGB(0, 0, 0));
        IntPtr oldBrush = SelectObject(this.hDC, fillBrush);

        FillPath(this.hDC);

        SetBkMode(this.hDC, iOldBkMode);

        // deselect brush
        bool ret = DeleteObject(SelectObject(this.hDC, oldBrush));
        ret = RestoreDC(this.hDC, iOldBkVal);

      } // DrawText

      /// <summary>
      /// Text Aligmnet
      /// </summary>
      /// <param name="wFlags">The text alignment flags.</param>
      public void TextAlign(int wFlags)
      {
        Gdi32Api.SetTextAlign(this.hDC, wFlags);
      } // TextAlign

      #endregion

    } // GdiXorDrawing class
    #endregion
  } // Cursor class
} // Namespace
