/*
 * Builds the solid geometry of a site terrain. The terrain is a block whose top surface is shaped
 * by height points from the environment's terrain shapers. Its footprint is either its own
 * width/depth rectangle or the bounding box of the terrain areas. Building outlines are cut out of
 * it, and thin skins are laid over the surface for terrain elements. ConstructSolidGeometry works
 * in stages: it splats shaper points into the nested HeightGrid, averages them, drops flat grid
 * lines, then emits top faces, a bottom and four walls and hands them to the solid modeller.
 * Constructors, data-applied events, story insertion, deserialization and Rebuild all lead into
 * ConstructSolidGeometry, which does nothing while LockUpdate is in effect; it also fills
 * textureTransforms, which are read back by material index when the visualization object is first
 * created.
 */
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Windows.Forms;

namespace Brivelin.CyAEC.Elements.Terrain
{
  /// <summary>
  /// Terrain element whose 2D top-view representation is its property rectangle, while its 3D
  /// solids are recomputed from the document's environment.
  /// </summary>
  [Serializable]
  public class BaseTerrain : AECElement
  {
    /// <summary>
    /// When true, ConstructSolidGeometry and Rebuild return at once; it is set by LockUpdate and
    /// cleared by UnlockUpdate, which then rebuilds once.
    /// </summary>
    private bool lockUpdate;
    /// <summary>
    /// Height grid of the most recent ConstructSolidGeometry run; it is replaced on every run.
    /// </summary>
    private BaseTerrain.HeightGrid grid;
    /// <summary>
    /// Texture transforms indexed by visualization material index. The base and top transforms come
    /// first in material-index order, followed by one per terrain element in the order their
    /// materials were appended. Filled by ConstructSolidGeometry and read by
    /// ApplyTextureTransforms.
    /// </summary>
    private readonly Transform3DList textureTransforms = new Transform3DList();

    public BaseTerrain(Document doc, BaseTerrainProperties defaultProperties)
      : base(doc)
    {
      // Version 2 makes OnDeserializationFinished skip the foil migration for this object.
      this.ObjectVersion = 2;
      // The defaults are cloned so that changes to this terrain's properties go to its own
      // properties object and not to the shared default.
      BaseTerrainProperties properties = (BaseTerrainProperties) defaultProperties.Clone();
      this.objectProps.Add(properties);
      // Visualization materials must exist before the base and top materials register into
      // visualizationMaterials. Both steps must precede ConstructSolidGeometry, which reads their
      // VisuMaterialIndex.
      properties.Materials.CloneOrInstantiateVisuMaterials();
      properties.BaseMaterial.UpdateVisuMaterials(this.visualizationMaterials);
      properties.TopMaterial.UpdateVisuMaterials(this.visualizationMaterials);
      this.ConstructSolidGeometry();
    }

    /// <summary>
    /// Builds a terrain with no document; the given properties object is used as is, without
    /// cloning.
    /// </summary>
    internal BaseTerrain(BaseTerrainProperties properties)
      : base((Document) null)
    {
      this.objectProps.Add(properties);
      properties.Materials.InstantiateVisuMaterials(true);
      properties.BaseMaterial.UpdateVisuMaterials(this.visualizationMaterials);
      properties.TopMaterial.UpdateVisuMaterials(this.visualizationMaterials);
      this.ConstructSolidGeometry();
    }

    /// <summary>
    /// Copy used by Clone and CloneUndo; it re-registers the base and top materials but does not
    /// call ConstructSolidGeometry itself.
    /// </summary>
    public BaseTerrain(BaseTerrain source)
      : base((AECElement) source)
    {
      this.TerrainProps.BaseMaterial.UpdateVisuMaterials(this.visualizationMaterials);
      this.TerrainProps.TopMaterial.UpdateVisuMaterials(this.visualizationMaterials);
    }

    protected BaseTerrain(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
    }

    public override bool IsMutableBy(Modifications modification) => false;

    /// <summary>
    /// The base and top materials are re-registered on every path first, since the applied values
    /// may have changed which materials they use.
    /// </summary>
    protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
    {
      base.OnAppliedData(eventArgs);
      this.TerrainProps.BaseMaterial.UpdateVisuMaterials(this.visualizationMaterials);
      this.TerrainProps.TopMaterial.UpdateVisuMaterials(this.visualizationMaterials);
      // Without dialog details the change is handled as a full update, rebuilding both the solids
      // and the visualization object.
      if (eventArgs == null || eventArgs.EventArgs == null)
      {
        this.ConstructSolidGeometry();
        this.visualizationObject = this.CreateVisualizationObject();
        return;
      }
      switch (eventArgs.EventArgs.Reason)
      {
        // A single value change only refreshes the existing visualization object without
        // rebuilding solids; any reason other than these two does nothing beyond the material
        // update above.
        case DialogChangeReason.ValueChanged:
          this.UpdateVisualizationObject();
          break;
        // Once the dialog's child pages are initialized, solids and visualization object are
        // rebuilt from the settled values.
        case DialogChangeReason.ChildrenInitialized:
          this.ConstructSolidGeometry();
          this.visualizationObject = this.CreateVisualizationObject();
          break;
      }
    }

    public override void Insert2DRep(ViewMan2D viewMan)
    {
      // The top view draws the property rectangle centred on TranslationX/TranslationY. For
      // example, TranslationX 0, Width 10, TranslationY 2 and Depth 4 give corners (-5, 0) and (5,
      // 4). The terrain areas that ConstructSolidGeometry uses for its footprint are not consulted
      // here.
      if (viewMan is ViewManTopView)
      {
        Poly2 poly2 = new Poly2();
        poly2.Closed = true;
        double x1 = this.TerrainProps.TranslationX + -0.5 * this.TerrainProps.Width;
        double y1 = this.TerrainProps.TranslationY + -0.5 * this.TerrainProps.Depth;
        double x2 = x1 + this.TerrainProps.Width;
        double y2 = y1 + this.TerrainProps.Depth;
        poly2.Points.Add(new Vector2(x1, y1));
        poly2.Points.Add(new Vector2(x2, y1));
        poly2.Points.Add(new Vector2(x2, y2));
        poly2.Points.Add(new Vector2(x1, y2));
        // Corners are built in local coordinates and then moved by the element's transformation
        // matrix.
        poly2.Transform(this.transformation.Matrix);
        viewMan.InsertPoly2(this, poly2, this.TerrainProps.LineProps, FillProperties.Empty, V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snappable);
      }
      else
        base.Insert2DRep(viewMan);
    }

    public override ObjectToolTipInfo GetToolTipInfo() => (ObjectToolTipInfo) null;

    public override object Clone()
    {
      BaseTerrain baseTerrain = new BaseTerrain(this);
      // Clone gives the copy a new objectGuid, whereas CloneUndo keeps the source's objectGuid.
      baseTerrain.objectGuid = Guid.NewGuid();
      return baseTerrain;
    }

    public override object CloneUndo() => new BaseTerrain(this);

    public override string GetTypeName(TypeNameCase nameCase) => nameCase == TypeNameCase.Undo ? ResourceHelper.GetString("Terrain") : base.GetTypeName(nameCase);

    public override IList PreparePageDialog(CyDialogPageArgs args)
    {
      // A null argument yields no pages.
      if (args == null)
        return (IList) null;
      ((Control) args.PageDialog).Text = ResourceHelper.GetString("Terrain");
      IList list = this.AddDialogPages(args);
      args.PageDialog.DataEventHandling = PageEventHandlingType.Control_NoResidentEvent_NoSetValues;
      return list;
    }

    /// <summary>
    /// Walks the scene node tree depth first and gives each node the transform stored at the
    /// position equal to its SolidMaterialIndex. Nodes with a negative index keep their transform,
    /// but their children are still visited. Does nothing while textureTransforms is empty.
    /// </summary>
    private void ApplyTextureTransforms(ISceneNode node)
    {
      if (node == null || this.textureTransforms.Count == 0)
        return;
      // Requires textureTransforms to hold an entry for every material index that appears in the
      // solids.
      if (node.SolidMaterialIndex >= 0)
        node.TextureTransform.CopyValuesFrom(this.textureTransforms[node.SolidMaterialIndex]);
      for (int index = 0; index < node.ChildCount; ++index)
        this.ApplyTextureTransforms(node.GetChild(index));
    }

    public override ISceneNode GetVisualizationObject()
    {
      // Whether the object was missing is captured before the base call creates it. Transforms,
      // the visualization update and texture coordinate recalculation therefore run only when the
      // object is first created, not on every request.
      bool flag = this.visualizationObject == null;
      ISceneNode visualizationObject = base.GetVisualizationObject();
      if (flag)
      {
        this.ApplyTextureTransforms(visualizationObject);
        this.UpdateVisualizationObject();
        this.visualizationObject.RecalcTexcoords(TextureMode.None);
      }
      return visualizationObject;
    }

    /// <summary>
    /// Casts a ray straight down from (x, y, 1000) and returns the z of the first triangle in list
    /// order that it crosses, using the barycentric ray/triangle test; 0 is returned when no
    /// triangle covers the point. For example, a horizontal triangle at z 5 gives a ray distance of
    /// 995, so 1000 - 995 = 5.
    /// </summary>
    private static double GetHeightAt(VertexTriangle3List triangles, double x, double y)
    {
      Vector3 direction = new Vector3(0.0, 0.0, -1.0);
      Vector3 origin = new Vector3(x, y, 1000.0);
      foreach (VertexTriangle3 triangle in triangles)
      {
        Vector3 edge1 = triangle.p2.Position - triangle.p1.Position;
        Vector3 edge2 = triangle.p3.Position - triangle.p1.Position;
        Vector3 pvec = Vector3.CrossProduct(direction, edge2);
        double determinant = Vector3.DotProduct(edge1, pvec);
        // A zero determinant means the triangle is edge-on to the vertical ray, as a vertical face
        // is, so it cannot be hit. With double.Epsilon as the bound, only a determinant of
        // practically exactly zero is skipped.
        if (determinant > -double.Epsilon && determinant < double.Epsilon)
          continue;
        double inverseDeterminant = 1.0 / determinant;
        Vector3 tvec = origin - triangle.p1.Position;
        double u = Vector3.DotProduct(tvec, pvec) * inverseDeterminant;
        if (u >= 0.0 && u <= 1.0)
        {
          Vector3 qvec = Vector3.CrossProduct(tvec, edge1);
          double v = Vector3.DotProduct(direction, qvec) * inverseDeterminant;
          // The hit lies inside the triangle when u and v are non-negative and sum to at most 1;
          // the ray distance is then subtracted from the origin height.
          if (v >= 0.0 && u + v <= 1.0)
            return 1000.0 - Vector3.DotProduct(edge2, qvec) * inverseDeterminant;
        }
      }
      return 0.0;
    }

    /// <summary>
    /// Recomputes the solids in this order: bounds, shaper heights, grid thinning, surface and
    /// closing faces, building cut-outs, then element overlays. Returns without change while locked
    /// or when the document yields no environment. Otherwise the old visualization object and
    /// solids are discarded before anything new is built.
    /// </summary>
    public override void ConstructSolidGeometry()
    {
      if (this.lockUpdate)
        return;
      BEnvironment environment = AECManager.GetEnvironment(this.Document);
      if (environment == null)
        return;
      if (this.visualizationObject != null)
        this.DisposeVisualizationObject(false);
      this.ClearSolidGeometry();
      // Grid heights are stored relative to topLevel, which becomes the grid's offsetZ.
      double topLevel = environment.Terrain.TopLevel;
      double translationZ = topLevel;
      // translationZ only limits how high the bottom may sit. With AutoHeight it is the lowest
      // working-plane z among AEC foils, never above topLevel; for example, topLevel 0 with foils
      // at 0 and -3 gives -3. Otherwise it is topLevel minus Height.
      if (this.TerrainProps.AutoHeight)
      {
        foreach (BFoil foil in this.Document.DocumentGroup.BaseObjectList)
        {
          if (foil.WorkingPlane != null && foil is BFoilAEC)
          {
            double z = foil.WorkingPlane.PlanePoint.z;
            if (z < translationZ)
              translationZ = z;
          }
        }
      }
      else
        translationZ = topLevel - this.TerrainProps.Height;
      // Start values for the min/max search: d1/d2 become the minimum x/y and d3/d4 the maximum
      // x/y of the footprint.
      double d1 = 10000000000.0;
      double d2 = 10000000000.0;
      double d3 = -10000000000.0;
      double d4 = -10000000000.0;
      // Without terrain areas the footprint is the property rectangle. With areas it is the
      // bounding box of every area polygon point, and the width, depth and translation properties
      // play no part in it.
      if (environment.Terrain.TerrainAreas.Count == 0)
      {
        d1 = this.TerrainProps.TranslationX + -0.5 * this.TerrainProps.Width;
        d2 = this.TerrainProps.TranslationY + -0.5 * this.TerrainProps.Depth;
        d3 = d1 + this.TerrainProps.Width;
        d4 = d2 + this.TerrainProps.Depth;
      }
      else
      {
        foreach (BaseTerrainArea area in environment.Terrain.TerrainAreas)
        {
          foreach (Vector2 point in area.AreaPolygon.Points)
          {
            if (point.x < d1)
              d1 = point.x;
            if (point.x > d3)
              d3 = point.x;
            if (point.y < d2)
              d2 = point.y;
            if (point.y > d4)
              d4 = point.y;
          }
        }
      }
      double width = d3 - d1;
      double depth = d4 - d2;
      // Segments is clamped to 10..512 cells per axis; for example, 5 becomes 10 and 1000 becomes
      // 512.
      int segments = this.TerrainProps.Segments;
      if (segments < 10)
        segments = 10;
      else if (segments > 512)
        segments = 512;
      // num2 and num3 are the cell sizes along x and y. num4, the larger of the two, is the
      // smallest influence radius any height point gets, so no point's influence is narrower than
      // one cell.
      double num2 = width / segments;
      double num3 = depth / segments;
      double num4 = num2 <= num3 ? num3 : num2;
      // vector4List1 collects Replace/Insert points and vector4List2 collects Add points, each
      // stored as (x, y, height, influence radius).
      List<Vector4> vector4List1 = new List<Vector4>();
      List<Vector4> vector4List2 = new List<Vector4>();
      foreach (BaseTerrainShaper shaper in environment.Terrain.TerrainShaper)
      {
        Vertex3List heightPoints = shaper.HeightPoints;
        if (heightPoints == null)
          continue;
        // Replace and Insert points are stored as heights above topLevel, with a radius of twice
        // that difference. For example, topLevel 0, a point at z 3 and cell sizes 2 and 1 give
        // radius max(6, 2) = 6.
        if (shaper.CombineMode == BTerrain.TerrainOp.Replace || shaper.CombineMode == BTerrain.TerrainOp.Insert)
        {
          foreach (Vertex3 vertex in heightPoints)
          {
            Vector3 position = vertex.Position;
            double radius = Math.Abs(position.z - topLevel) * 2.0;
            if (radius < num4)
              radius = num4;
            vector4List1.Add(new Vector4(position.x, position.y, position.z - topLevel, radius));
          }
        }
        else if (shaper.CombineMode == BTerrain.TerrainOp.Add)
        {
          // Add points use their z directly as an offset, so their radius is twice |z|, again at
          // least one cell.
          foreach (Vertex3 vertex in heightPoints)
          {
            Vector3 position = vertex.Position;
            double radius = Math.Abs(position.z) * 2.0;
            if (radius < num4)
              radius = num4;
            vector4List2.Add(new Vector4(position.x, position.y, position.z, radius));
          }
        }
      }
      // With shaper points the grid uses the segment cell sizes. With none, passing width and
      // depth as the spacing yields a single flat cell spanning the footprint.
      if (vector4List1.Count > 0 || vector4List2.Count > 0)
        this.grid = new BaseTerrain.HeightGrid(num2, num3, d1, d2, width, depth, topLevel);
      else
        this.grid = new BaseTerrain.HeightGrid(width, depth, d1, d2, width, depth, topLevel);
      // Nodes for TerrainMath.LagrangeInterpolate: 0 at 0, rising to 1 at 0.5 and falling back to
      // 0 at 1, with extra zero nodes outside that range. The splat loops sample it at weight / 2,
      // which stays within 0..0.5. Influence therefore grows from the node value 0 at the radius
      // edge to the node value 1 at the point itself.
      Vector2[] vector2Array = new Vector2[7]
      {
        new Vector2(-0.25, 0.0),
        new Vector2(0.0, 0.0),
        new Vector2(0.25, 0.5),
        new Vector2(0.5, 1.0),
        new Vector2(0.75, 0.5),
        new Vector2(1.0, 0.0),
        new Vector2(1.25, 0.0)
      };
      // Scratch vector that GetPosition fills for each grid node visited.
      Vector3 vector3 = new Vector3();
      foreach (Vector4 item in vector4List1)
      {
        // Each point is splatted onto the nodes around its nearest node, within a window of
        // radius/cell + 2 nodes on either side, clipped to the grid. For example, radius 6 and
        // cell size 2 give a half-width of 5 nodes.
        int centerX = (int) Math.Round((item.x - d1) / width * this.grid.countX);
        int centerY = (int) Math.Round((item.y - d2) / depth * this.grid.countY);
        int rangeX = (int) (item.w / num2) + 2;
        int rangeY = (int) (item.w / num3) + 2;
        int minX = centerX - rangeX;
        // A window lying wholly beyond an edge of the grid makes the point contribute nothing.
        if (minX < 0)
          minX = 0;
        else if (minX > this.grid.countX)
          continue;
        int maxX = centerX + rangeX;
        if (maxX < 0)
          continue;
        if (maxX > this.grid.countX)
          maxX = this.grid.countX;
        int minY = centerY - rangeY;
        if (minY < 0)
          minY = 0;
        else if (minY > this.grid.countY)
          continue;
        int maxY = centerY + rangeY;
        if (maxY < 0)
          continue;
        if (maxY > this.grid.countY)
          maxY = this.grid.countY;
        for (int indexX = minX; indexX <= maxX; ++indexX)
        {
          for (int indexY = minY; indexY <= maxY; ++indexY)
          {
            this.grid.GetPosition(indexX, indexY, vector3);
            double dx = item.x - vector3.x;
            double dy = item.y - vector3.y;
            double distance = Math.Sqrt(dx * dx + dy * dy);
            // Only nodes inside the radius are affected; weight runs from 1 at the point to 0 at
            // the edge. Sums and counts are kept apart so that AverageHeights can average
            // overlapping points.
            if (distance <= item.w)
            {
              double weight = (item.w - distance) / item.w;
              this.grid.heights[indexX, indexY] += item.z * TerrainMath.LagrangeInterpolate(vector2Array, weight / 2.0);
              ++this.grid.heightCounts[indexX, indexY];
            }
          }
        }
      }
      // Same splat for Add points, into the separate added arrays, so they are averaged on their
      // own and then added on top of the Replace/Insert result.
      foreach (Vector4 item in vector4List2)
      {
        int centerX = (int) Math.Round((item.x - d1) / width * this.grid.countX);
        int centerY = (int) Math.Round((item.y - d2) / depth * this.grid.countY);
        int rangeX = (int) (item.w / num2) + 2;
        int rangeY = (int) (item.w / num3) + 2;
        int minX = centerX - rangeX;
        if (minX < 0)
          minX = 0;
        else if (minX > this.grid.countX)
          continue;
        int maxX = centerX + rangeX;
        if (maxX < 0)
          continue;
        if (maxX > this.grid.countX)
          maxX = this.grid.countX;
        int minY = centerY - rangeY;
        if (minY < 0)
          minY = 0;
        else if (minY > this.grid.countY)
          continue;
        int maxY = centerY + rangeY;
        if (maxY < 0)
          continue;
        if (maxY > this.grid.countY)
          maxY = this.grid.countY;
        for (int indexX = minX; indexX <= maxX; ++indexX)
        {
          for (int indexY = minY; indexY <= maxY; ++indexY)
          {
            this.grid.GetPosition(indexX, indexY, vector3);
            double dx = item.x - vector3.x;
            double dy = item.y - vector3.y;
            double distance = Math.Sqrt(dx * dx + dy * dy);
            if (distance <= item.w)
            {
              double weight = (item.w - distance) / item.w;
              this.grid.addedHeights[indexX, indexY] += item.z * TerrainMath.LagrangeInterpolate(vector2Array, weight / 2.0);
              ++this.grid.addedCounts[indexX, indexY];
            }
          }
        }
      }
      // Heights must be final before ComputeUsedLines tests which lines are non-zero and before
      // minHeight/maxHeight are read below.
      this.grid.AverageHeights();
      this.grid.ComputeUsedLines();
      // The bottom sits at least 0.5 below the lowest surface node and never above translationZ.
      // For example, topLevel 0, lowest node 0 and Height 1 without AutoHeight give translationZ
      // -1, so -0.5 is lowered to -1.
      double num31 = 0.5;
      double bottomLevel = this.grid.minHeight + this.grid.offsetZ;
      double topHeight = this.grid.maxHeight + this.grid.offsetZ;
      bottomLevel -= num31;
      if (bottomLevel > translationZ)
        bottomLevel = translationZ;
      if (topHeight - bottomLevel < num31)
        bottomLevel = topHeight - num31;
      // Top surface, built per cell between consecutive kept columns and rows. The polygons added
      // here are the first count entries of the list and receive the top material.
      VertexPoly3List vertexPoly3List = new VertexPoly3List();
      for (int column = 0; column < this.grid.usedColumns.Count - 1; ++column)
      {
        int indexX1 = this.grid.usedColumns[column];
        int indexX2 = this.grid.usedColumns[column + 1];
        for (int row = 0; row < this.grid.usedRows.Count - 1; ++row)
        {
          int indexY1 = this.grid.usedRows[row];
          int indexY2 = this.grid.usedRows[row + 1];
          Vertex3 vertex3_1 = this.grid.GetVertex(indexX1, indexY1);
          Vertex3 vertex3_2 = this.grid.GetVertex(indexX2, indexY1);
          Vertex3 vertex3_3 = this.grid.GetVertex(indexX2, indexY2);
          Vertex3 vertex3_4 = this.grid.GetVertex(indexX1, indexY2);
          // num37 and num38 are the height differences along the cell's two diagonals (corner 1 to
          // 3 and corner 2 to 4). When both are below double.Epsilon, in effect zero, the cell
          // stays one quad. Otherwise it is split into two triangles along the diagonal with the
          // smaller difference. For example, corners at 0, 1, 0 and 3 give 0 and 2, so the cell is
          // split along the 1-3 diagonal.
          double num37 = Math.Abs(vertex3_1.Position.z - vertex3_3.Position.z);
          double num38 = Math.Abs(vertex3_2.Position.z - vertex3_4.Position.z);
          if (num37 < double.Epsilon && num38 < double.Epsilon)
          {
            VertexPoly3 vertexPoly3 = new VertexPoly3();
            vertexPoly3.Points.Add(vertex3_1);
            vertexPoly3.Points.Add(vertex3_2);
            vertexPoly3.Points.Add(vertex3_3);
            vertexPoly3.Points.Add(vertex3_4);
            vertexPoly3.Closed = true;
            vertexPoly3List.Add(vertexPoly3);
          }
          else if (num37 <= num38)
          {
            VertexPoly3 vertexPoly3 = new VertexPoly3();
            vertexPoly3.Points.Add(vertex3_1);
            vertexPoly3.Points.Add(vertex3_3);
            vertexPoly3.Points.Add(vertex3_4);
            vertexPoly3.Closed = true;
            vertexPoly3List.Add(vertexPoly3);
            VertexPoly3 polygon = new VertexPoly3();
            polygon.Points.Add(vertex3_1);
            polygon.Points.Add(vertex3_2);
            polygon.Points.Add(vertex3_3);
            polygon.Closed = true;
            vertexPoly3List.Add(polygon);
          }
          else
          {
            VertexPoly3 vertexPoly3 = new VertexPoly3();
            vertexPoly3.Points.Add(vertex3_1);
            vertexPoly3.Points.Add(vertex3_2);
            vertexPoly3.Points.Add(vertex3_4);
            vertexPoly3.Closed = true;
            vertexPoly3List.Add(vertexPoly3);
            vertexPoly3 = new VertexPoly3();
            vertexPoly3.Points.Add(vertex3_2);
            vertexPoly3.Points.Add(vertex3_3);
            vertexPoly3.Points.Add(vertex3_4);
            vertexPoly3.Closed = true;
            vertexPoly3List.Add(vertexPoly3);
          }
        }
      }
      // count marks where the top faces end; every polygon after it is base-material geometry.
      int count = vertexPoly3List.Count;
      // Bottom faces repeat the kept cells at bottomLevel, with downward normals and the corner
      // order reversed relative to the top quads.
      for (int column = 0; column < this.grid.usedColumns.Count - 1; ++column)
      {
        int indexX1 = this.grid.usedColumns[column];
        int indexX2 = this.grid.usedColumns[column + 1];
        for (int row = 0; row < this.grid.usedRows.Count - 1; ++row)
        {
          int indexY1 = this.grid.usedRows[row];
          int indexY2 = this.grid.usedRows[row + 1];
          // Corner positions come from d1/d2 plus index times spacing. Since spacing is the size
          // divided by the count, index countX lands on d3 (and countY on d4) up to rounding.
          double x1 = d1 + indexX1 * this.grid.spacingX;
          double y1 = d2 + indexY1 * this.grid.spacingY;
          double x2 = d1 + indexX2 * this.grid.spacingX;
          double y2 = d2 + indexY2 * this.grid.spacingY;
          VertexPoly3 vertexPoly3 = new VertexPoly3();
          vertexPoly3.Points.Add(new Vertex3(x1, y1, bottomLevel, x1, y1, 0.0, 0.0, -1.0));
          vertexPoly3.Points.Add(new Vertex3(x1, y2, bottomLevel, x1, y2, 0.0, 0.0, -1.0));
          vertexPoly3.Points.Add(new Vertex3(x2, y2, bottomLevel, x2, y2, 0.0, 0.0, -1.0));
          vertexPoly3.Points.Add(new Vertex3(x2, y1, bottomLevel, x2, y1, 0.0, 0.0, -1.0));
          vertexPoly3.Closed = true;
          vertexPoly3List.Add(vertexPoly3);
        }
      }
      // Walls along the y = d2 and y = d4 edges, one quad per kept column span, rising from
      // bottomLevel to the heights of the first and last grid rows. They use the same kept columns
      // as the top surface, so each wall meets the surface edge at the same vertices.
      for (int column = 0; column < this.grid.usedColumns.Count - 1; ++column)
      {
        int indexX1 = this.grid.usedColumns[column];
        int indexX2 = this.grid.usedColumns[column + 1];
        double x1 = d1 + indexX1 * this.grid.spacingX;
        double y1 = d2;
        double x2 = d1 + indexX2 * this.grid.spacingX;
        double y2 = d4;
        double z1 = this.grid.heights[indexX1, 0] + this.grid.offsetZ;
        double z2 = this.grid.heights[indexX2, 0] + this.grid.offsetZ;
        VertexPoly3 vertexPoly3 = new VertexPoly3();
        vertexPoly3.Points.Add(new Vertex3(x2, y1, bottomLevel, x2, bottomLevel, 0.0, 1.0, 0.0));
        vertexPoly3.Points.Add(new Vertex3(x2, y1, z2, x2, z2, 0.0, 1.0, 0.0));
        vertexPoly3.Points.Add(new Vertex3(x1, y1, z1, x1, z1, 0.0, 1.0, 0.0));
        vertexPoly3.Points.Add(new Vertex3(x1, y1, bottomLevel, x1, bottomLevel, 0.0, 1.0, 0.0));
        vertexPoly3.Closed = true;
        vertexPoly3List.Add(vertexPoly3);
        double z3 = this.grid.heights[indexX1, this.grid.countY] + this.grid.offsetZ;
        double z4 = this.grid.heights[indexX2, this.grid.countY] + this.grid.offsetZ;
        VertexPoly3 polygon = new VertexPoly3();
        polygon.Points.Add(new Vertex3(x1, y2, bottomLevel, x1, bottomLevel, 0.0, -1.0, 0.0));
        polygon.Points.Add(new Vertex3(x1, y2, z3, x1, z3, 0.0, -1.0, 0.0));
        polygon.Points.Add(new Vertex3(x2, y2, z4, x2, z4, 0.0, -1.0, 0.0));
        polygon.Points.Add(new Vertex3(x2, y2, bottomLevel, x2, bottomLevel, 0.0, -1.0, 0.0));
        polygon.Closed = true;
        vertexPoly3List.Add(polygon);
      }
      // Walls along the x = d1 and x = d3 edges, one quad per kept row span, rising from
      // bottomLevel to the heights of the first and last grid columns.
      for (int row = 0; row < this.grid.usedRows.Count - 1; ++row)
      {
        int indexY1 = this.grid.usedRows[row];
        int indexY2 = this.grid.usedRows[row + 1];
        double x1 = d1;
        double y1 = d2 + indexY1 * this.grid.spacingY;
        double x2 = d3;
        double y2 = d2 + indexY2 * this.grid.spacingY;
        double z1 = this.grid.heights[0, indexY1] + this.grid.offsetZ;
        double z2 = this.grid.heights[0, indexY2] + this.grid.offsetZ;
        VertexPoly3 vertexPoly3 = new VertexPoly3();
        vertexPoly3.Points.Add(new Vertex3(x1, y1, bottomLevel, x1, bottomLevel, 1.0, 0.0, 0.0));
        vertexPoly3.Points.Add(new Vertex3(x1, y1, z1, x1, z1, 1.0, 0.0, 0.0));
        vertexPoly3.Points.Add(new Vertex3(x1, y2, z2, x2, z2, 1.0, 0.0, 0.0));
        vertexPoly3.Points.Add(new Vertex3(x1, y2, bottomLevel, x2, bottomLevel, 1.0, 0.0, 0.0));
        vertexPoly3.Closed = true;
        vertexPoly3List.Add(vertexPoly3);
        double z3 = this.grid.heights[this.grid.countX, indexY1] + this.grid.offsetZ;
        double z4 = this.grid.heights[this.grid.countX, indexY2] + this.grid.offsetZ;
        VertexPoly3 polygon = new VertexPoly3();
        polygon.Points.Add(new Vertex3(x2, y2, bottomLevel, x2, bottomLevel, -1.0, 0.0, 0.0));
        polygon.Points.Add(new Vertex3(x2, y2, z4, x2, z4, -1.0, 0.0, 0.0));
        polygon.Points.Add(new Vertex3(x2, y1, z3, x1, z3, -1.0, 0.0, 0.0));
        polygon.Points.Add(new Vertex3(x2, y1, bottomLevel, x1, bottomLevel, -1.0, 0.0, 0.0));
        polygon.Closed = true;
        vertexPoly3List.Add(polygon);
      }
      // Base and top transforms are added in ascending order of their material indices. With those
      // materials at indices 0 and 1, a transform's list position then equals its material index,
      // which ApplyTextureTransforms relies on; for example, base 1 and top 0 put the top
      // transform first.
      int materialIndex = this.TerrainProps.BaseMaterial.VisuMaterialIndex;
      int visuMaterialIndex = this.TerrainProps.TopMaterial.VisuMaterialIndex;
      this.textureTransforms.Clear();
      if (materialIndex < visuMaterialIndex)
      {
        this.textureTransforms.Add(this.TerrainProps.TextureTransformBase);
        this.textureTransforms.Add(this.TerrainProps.TextureTransformTop);
      }
      else
      {
        this.textureTransforms.Add(this.TerrainProps.TextureTransformTop);
        this.textureTransforms.Add(this.TerrainProps.TextureTransformBase);
      }
      // One material per polygon: top faces get the top material, while bottom and walls get the
      // base material.
      int[] numArray = new int[vertexPoly3List.Count];
      for (int index11 = 0; index11 < count; ++index11)
        numArray[index11] = visuMaterialIndex;
      for (int index12 = count; index12 < vertexPoly3List.Count; ++index12)
        numArray[index12] = materialIndex;
      // Entries after the first two are removed, including any appended for terrain elements by an
      // earlier run. Those are added again below, in step with textureTransforms.
      if (this.visualizationMaterials != null)
      {
        for (int index13 = this.visualizationMaterials.Count - 1; index13 > 1; --index13)
          this.visualizationMaterials.RemoveAt(index13);
      }
      Solid solid1 = new Solid();
      solid1.ConstructEx(vertexPoly3List, numArray);
      Solid solid2 = (Solid) null;
      // Building outlines are merged into one solid. The first outline returned starts the union,
      // and later ones are added only when non-empty.
      foreach (BBuilding building in environment.Buildings)
      {
        if (solid2 == null)
        {
          solid2 = building.GetOutlineSolid();
        }
        else
        {
          Solid outlineSolid = building.GetOutlineSolid();
          if (outlineSolid != null && !outlineSolid.IsEmpty)
            solid2 += outlineSolid;
        }
      }
      // Without building outlines the plain terrain solid is used. Otherwise the merged outline is
      // tagged with the base material and subtracted, cutting the terrain where buildings stand.
      // Either way, solid2 ends up as the terrain solid that the element overlays are cut against.
      if (solid2 == null || solid2.IsEmpty)
      {
        solid2 = solid1;
        this.solids.Add(solid1);
      }
      else
      {
        solid2.SetMaterialID(materialIndex);
        solid2 = solid1 - solid2;
        // The texture frame is taken from the first two vertices of the first top polygon.
        solid2.TextureMatrixInverted = new Matrix34(vertexPoly3List[0].Points[0].Position, vertexPoly3List[0].Points[1].Position, true);
        this.solids.Add(solid2);
      }
      // Each terrain element with AEC properties becomes a thin skin on the surface. Its first
      // material is appended to visualizationMaterials and its texture transform to
      // textureTransforms, keeping both lists at matching positions. Elements without
      // AECProperties are skipped.
      foreach (BaseTerrainElement element in environment.Terrain.TerrainElements)
      {
        AECProperties aecProperties = (AECProperties) null;
        foreach (BaseProperties properties in ((BaseObject) element).Properties)
        {
          if (properties is AECProperties)
          {
            aecProperties = properties as AECProperties;
            break;
          }
        }
        if (aecProperties != null)
        {
          IMaterial visuMaterial = aecProperties.Materials[0].VisuMaterial;
          int elementMaterialIndex = this.visualizationMaterials.Add(visuMaterial);
          this.textureTransforms.Add(element.TextureTransform);
          Poly3 poly1 = new Poly3();
          Vector3 vector3_1 = new Vector3();
          // The element outline is flattened to bottomLevel and swept upward past the highest
          // surface point, giving a prism over the full terrain height inside the footprint.
          foreach (Vector3 point in element.ElementPolygon.Points)
          {
            vector3_1.CopyValuesFrom(point);
            poly1.Points.Add(new Vector3(vector3_1.x, vector3_1.y, bottomLevel));
          }
          Solid solid3 = new Solid();
          solid3.Sweep(poly1, new Vector3(0.0, 0.0, topHeight + 10.0));
          // Intersecting with the terrain, raising by 0.05 and subtracting the terrain leaves only
          // the layer sticking out above the surface. Lowering it by 0.04 then sits it 0.01 proud;
          // for example, with the surface at z 2 the layer spans 2.00..2.05 and ends up at
          // 1.96..2.01.
          Solid solid4 = Solid.Intersection(solid2, solid3);
          solid4.Translate(0.0, 0.0, 0.05);
          Solid solid5 = Solid.Difference(solid4, solid2);
          solid5.Translate(0.0, 0.0, -0.04);
          solid5.SetMaterialID(elementMaterialIndex);
          // The texture frame needs the element polygon to have at least two points.
          solid5.TextureMatrixInverted = new Matrix34(element.ElementPolygon.Points[0], element.ElementPolygon.Points[1], true);
          this.solids.Add(solid5);
        }
      }
    }

    /// <summary>
    /// The terrain is rebuilt so its geometry reflects the document after the new story is added.
    /// </summary>
    public override void OnNewStoryInserted(BStory story, double offset)
    {
      base.OnNewStoryInserted(story, offset);
      this.ConstructSolidGeometry();
    }

    /// <summary>
    /// Materials are registered again once references are restored, so their visualization indices
    /// point into this object's list.
    /// </summary>
    public override void OnReconstructReferences()
    {
      base.OnReconstructReferences();
      this.TerrainProps.BaseMaterial.UpdateVisuMaterials(this.visualizationMaterials);
      this.TerrainProps.TopMaterial.UpdateVisuMaterials(this.visualizationMaterials);
    }

    public override void OnReconstructSolidGeometry()
    {
      base.OnReconstructSolidGeometry();
      this.ConstructSolidGeometry();
    }

    /// <summary>
    /// Geometry is always rebuilt after loading. Objects read with ObjectVersion below 2 also
    /// subscribe once to DocumentDeserialized, so the terrain is moved to the shell foil after the
    /// whole document has been read.
    /// </summary>
    public override void OnDeserializationFinished()
    {
      base.OnDeserializationFinished();
      this.ConstructSolidGeometry();
      if (this.ObjectVersion >= 2)
        return;
      Brivelin.CyCore.Application.DocManager.DocumentDeserialized += new DocumentEventHandler(this.OnDocumentDeserialized);
    }

    /// <summary>
    /// Moves the terrain from its current foil into the document's shell foil, first creating and
    /// adding one named from the "Site" resource when the document has none. A terrain already on a
    /// shell foil stays where it is. The handler then unsubscribes; a new delegate instance works
    /// for this because delegates compare equal by target and method.
    /// </summary>
    private void OnDocumentDeserialized(DocumentEventArgs e)
    {
      BFoilShell foil = this.Foil as BFoilShell;
      if (foil == null)
      {
        if (e.Document.FoilShell == null)
        {
          foil = new BFoilShell(e.Document, new WorkingPlane(ResourceHelper.GetString("Site")));
          e.Document.AddFoil(foil, true);
        }
        ((BGroup) this.Foil).RemoveBaseObject(this);
        ((BGroup) this.Document.FoilShell).AddBaseObject(this);
      }
      Brivelin.CyCore.Application.DocManager.DocumentDeserialized -= new DocumentEventHandler(this.OnDocumentDeserialized);
    }

    /// <summary>
    /// Rebuilds with view updates suspended: the terrain is removed from the views, rebuilt and
    /// inserted again. Views are re-enabled only if this call disabled them, and the finally block
    /// does so even when rebuilding throws. Does nothing while locked.
    /// </summary>
    public void Rebuild(bool fireChangedEvent)
    {
      if (this.lockUpdate)
        return;
      bool allViewMans = this.Document.DisableAllViewMans(ViewManEnableToggleFlags.Rebuild);
      try
      {
        this.Document.ViewManRemove(this, false);
        this.ConstructSolidGeometry();
        if (fireChangedEvent)
          this.FireBaseObjectModifiedEvent(BaseObjectEventDescription.Changed, (object) null);
        this.Document.ViewManInsert(this, false);
      }
      finally
      {
        if (allViewMans)
          this.Document.EnableAllViewMans(true);
      }
    }

    /// <summary>
    /// Lets a caller change several properties without a rebuild after each change; each call
    /// should be paired with UnlockUpdate.
    /// </summary>
    public void LockUpdate() => this.lockUpdate = true;

    /// <summary>
    /// Clears the lock and rebuilds once, without firing a modified event.
    /// </summary>
    public void UnlockUpdate()
    {
      this.lockUpdate = false;
      this.Rebuild(false);
    }

    /// <summary>
    /// The properties object of type BaseTerrainProperties found among objectProps, or null when
    /// none is present.
    /// </summary>
    public BaseTerrainProperties TerrainProps => this.objectProps.GetTypedObject(typeof (BaseTerrainProperties)) as BaseTerrainProperties;

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      // The object is always saved as version 2, so a reloaded terrain skips the foil migration.
      this.ObjectVersion = 2;
      base.GetObjectData(info, context);
    }

    /// <summary>
    /// Regular grid of (countX + 1) x (countY + 1) height nodes over the footprint. heights and
    /// addedHeights collect splatted values, and heightCounts and addedCounts count the
    /// contributions. After AverageHeights, heights holds final values relative to offsetZ, with
    /// minHeight and maxHeight as their range. usedColumns and usedRows list the node lines kept
    /// for meshing.
    /// </summary>
    private class HeightGrid
    {
      public double offsetX;
      public double offsetY;
      public double sizeX;
      public double sizeY;
      public double minHeight;
      public double maxHeight;
      public int countX;
      public int countY;
      public double[,] heights;
      public int[,] heightCounts;
      public double[,] addedHeights;
      public int[,] addedCounts;
      public double spacingX;
      public double spacingY;
      /// <summary>
      /// Offsets of the eight neighbours in ring order around a node; GetVertex rewrites only their
      /// z on each call.
      /// </summary>
      public Vector3[] neighbours;
      public double offsetZ;
      public List<int> usedColumns;
      public List<int> usedRows;

      /// <summary>
      /// Fits a whole number of cells to the size, then recomputes the spacing so the grid covers
      /// the size exactly. For example, size 100 with requested spacing 30 gives countX 4 and
      /// spacingX 25.
      /// </summary>
      public HeightGrid(
        double vertexSpaceX,
        double vertexSpaceY,
        double offsetX,
        double offsetY,
        double sizeX,
        double sizeY,
        double visuOffsetZ)
      {
        this.offsetX = offsetX;
        this.offsetY = offsetY;
        this.sizeX = sizeX;
        this.sizeY = sizeY;
        this.countX = (int) Math.Ceiling(sizeX / vertexSpaceX);
        this.countY = (int) Math.Ceiling(sizeY / vertexSpaceY);
        this.spacingX = sizeX / this.countX;
        this.spacingY = sizeY / this.countY;
        this.offsetZ = visuOffsetZ;
        this.heights = new double[this.countX + 1, this.countY + 1];
        this.heightCounts = new int[this.countX + 1, this.countY + 1];
        this.addedHeights = new double[this.countX + 1, this.countY + 1];
        this.addedCounts = new int[this.countX + 1, this.countY + 1];
        for (int index1 = 0; index1 <= this.countX; ++index1)
        {
          for (int index2 = 0; index2 <= this.countY; ++index2)
          {
            this.heights[index1, index2] = 0.0;
            this.heightCounts[index1, index2] = 0;
            this.addedHeights[index1, index2] = 0.0;
            this.addedCounts[index1, index2] = 0;
          }
        }
        // These offsets use the requested spacing vertexSpaceX/Y, not the adjusted spacingX/Y.
        this.neighbours = new Vector3[8]
        {
          new Vector3(-vertexSpaceX, -vertexSpaceY, 0.0),
          new Vector3(-vertexSpaceX, 0.0, 0.0),
          new Vector3(-vertexSpaceX, vertexSpaceY, 0.0),
          new Vector3(0.0, vertexSpaceY, 0.0),
          new Vector3(vertexSpaceX, vertexSpaceY, 0.0),
          new Vector3(vertexSpaceX, 0.0, 0.0),
          new Vector3(vertexSpaceX, -vertexSpaceY, 0.0),
          new Vector3(0.0, -vertexSpaceY, 0.0)
        };
      }

      /// <summary>
      /// Nearest node indices for a position, rounded but not clamped, so positions outside the
      /// footprint give indices outside the arrays.
      /// </summary>
      public void GetIndices(Vector3 position, out int indexX, out int indexY)
      {
        indexX = (int) Math.Round((position.x - this.offsetX) / this.sizeX * this.countX);
        indexY = (int) Math.Round((position.y - this.offsetY) / this.sizeY * this.countY);
      }

      /// <summary>
      /// Fills the caller's vector rather than returning a new one; z is the node height plus
      /// offsetZ.
      /// </summary>
      public void GetPosition(int indexX, int indexY, Vector3 position)
      {
        position.x = this.offsetX + indexX * this.spacingX;
        position.y = this.offsetY + indexY * this.spacingY;
        position.z = this.heights[indexX, indexY] + this.offsetZ;
      }

      /// <summary>
      /// Builds the vertex at a node with a normal derived from its eight neighbours. Directions
      /// from each neighbour to a centre at the origin are normalized, and the cross products of
      /// consecutive directions are summed and normalized. For example, on flat ground every
      /// direction is horizontal and the result is (0, 0, 1).
      /// </summary>
      public Vertex3 GetVertex(int indexX, int indexY)
      {
        double x = this.offsetX + indexX * this.spacingX;
        double y = this.offsetY + indexY * this.spacingY;
        double z = this.heights[indexX, indexY] + this.offsetZ;
        // At the border the node's own line is reused in place of the missing neighbour, so the
        // slope across the grid edge counts as zero.
        int previousX = indexX - 1 < 0 ? 0 : indexX - 1;
        int previousY = indexY - 1 < 0 ? 0 : indexY - 1;
        int nextX = indexX + 1 > this.countX ? this.countX : indexX + 1;
        int nextY = indexY + 1 > this.countY ? this.countY : indexY + 1;
        this.neighbours[0].z = this.heights[previousX, previousY] + this.offsetZ;
        this.neighbours[1].z = this.heights[previousX, indexY] + this.offsetZ;
        this.neighbours[2].z = this.heights[previousX, nextY] + this.offsetZ;
        this.neighbours[3].z = this.heights[indexX, nextY] + this.offsetZ;
        this.neighbours[4].z = this.heights[nextX, nextY] + this.offsetZ;
        this.neighbours[5].z = this.heights[nextX, indexY] + this.offsetZ;
        this.neighbours[6].z = this.heights[nextX, previousY] + this.offsetZ;
        this.neighbours[7].z = this.heights[indexX, previousY] + this.offsetZ;
        Vector3 center = new Vector3(0.0, 0.0, z);
        Vector3 normal = new Vector3();
        for (int index = 0; index < 8; ++index)
        {
          Vector3 direction = (center - this.neighbours[index]).Normalized();
          Vector3 cross = Vector3.CrossProduct((center - this.neighbours[(index + 1) % 8]).Normalized(), direction);
          normal.Translate(cross);
        }
        normal.Normalize();
        return new Vertex3(x, y, z, x, y, normal.x, normal.y, normal.z);
      }

      /// <summary>
      /// Turns sums into means: Replace/Insert contributions are averaged, and Add contributions
      /// are averaged separately and added on top. For example, Replace contributions of 2 and 4
      /// plus one Add of 1 give 3 + 1 = 4. Counts of 0 or 1 leave the sum as it is, which also
      /// avoids dividing by zero.
      /// </summary>
      public void AverageHeights()
      {
        this.minHeight = 10000000000.0;
        this.maxHeight = -10000000000.0;
        for (int index1 = 0; index1 <= this.countX; ++index1)
        {
          for (int index2 = 0; index2 <= this.countY; ++index2)
          {
            if (this.heightCounts[index1, index2] > 1)
              this.heights[index1, index2] /= this.heightCounts[index1, index2];
            if (this.addedCounts[index1, index2] > 1)
              this.addedHeights[index1, index2] /= this.addedCounts[index1, index2];
            this.heights[index1, index2] += this.addedHeights[index1, index2];
            if (this.heights[index1, index2] < this.minHeight)
              this.minHeight = this.heights[index1, index2];
            if (this.heights[index1, index2] > this.maxHeight)
              this.maxHeight = this.heights[index1, index2];
          }
        }
      }

      public void ComputeUsedLines()
      {
        bool[] flagArray1 = new bool[this.countX + 1];
        flagArray1[0] = flagArray1[this.countX] = true;
        for (int index1 = 1; index1 < this.countX; ++index1)
        {
          bool flag = false;
          for (int index2 = 0; index2 <= this.countY; ++index2)
          {
            // Nodes that no point reached, or whose final height is zero, do not flag the line.
            if (this.heightCounts[index1, index2] == 0 && this.addedCounts[index1, index2] == 0)
              continue;
            if (this.heights[index1, index2] > -double.Epsilon && this.heights[index1, index2] < double.Epsilon)
              continue;
            flag = true;
            break;
          }
          flagArray1[index1] = flag;
        }
        this.usedColumns = new List<int>(this.countX);
        this.usedColumns.Add(0);
        for (int index = 1; index < this.countX; ++index)
        {
          if (index == 1)
          {
            if (flagArray1[index] || flagArray1[index + 1])
              this.usedColumns.Add(index);
          }
          else if (index == this.countX - 1)
          {
            if (flagArray1[index] || flagArray1[index - 1])
              this.usedColumns.Add(index);
          }
          else
          {
            if (flagArray1[index - 1] || flagArray1[index] || flagArray1[index + 1])
              this.usedColumns.Add(index);
          }
        }
        this.usedColumns.Add(this.countX);
        // Rows are thinned by the same rule, scanning each row along x.
        bool[] flagArray2 = new bool[this.countY + 1];
        flagArray2[0] = flagArray2[this.countY] = true;
        for (int index3 = 1; index3 < this.countY; ++index3)
        {
          bool flag = false;
          for (int index4 = 0; index4 <= this.countX; ++index4)
          {
            if (this.heightCounts[index4, index3] == 0 && this.addedCounts[index4, index3] == 0)
              continue;
            if (this.heights[index4, index3] > -double.Epsilon && this.heights[index4, index3] < double.Epsilon)
              continue;
            flag = true;
            break;
          }
          flagArray2[index3] = flag;
        }
        this.usedRows = new List<int>(this.countY);
        this.usedRows.Add(0);
        for (int index = 1; index < this.countY; ++index)
        {
          if (index == 1)
          {
            if (flagArray2[index] || flagArray2[index + 1])
              this.usedRows.Add(index);
          }
          else if (index == this.countY - 1)
          {
            if (flagArray2[index] || flagArray2[index - 1])
              this.usedRows.Add(index);
          }
          else
          {
            if (flagArray2[index - 1] || flagArray2[index] || flagArray2[index + 1])
              this.usedRows.Add(index);
          }
        }
        this.usedRows.Add(this.countY);
      }

      /// <summary>
      /// Bilinear height at (x, y) from the four surrounding nodes, plus offsetZ; points outside
      /// the footprint return offsetZ. For example, grid position (2.25, 3.5) weights node (2, 3)
      /// by 0.75 x 0.5 = 0.375. On the last line the upper index is clamped, so the same node is
      /// read twice.
      /// </summary>
      public double GetHeight(double x, double y)
      {
        double num1 = (x - this.offsetX) / this.sizeX * this.countX;
        double num2 = (y - this.offsetY) / this.sizeY * this.countY;
        if (num1 < 0.0 || num1 > this.countX || (num2 < 0.0 || num2 > this.countY))
          return this.offsetZ;
        int index1 = (int) num1;
        int index2 = (int) num2;
        if (index1 > this.countX)
          index1 = this.countX;
        if (index2 > this.countY)
          index2 = this.countY;
        int index3 = index1 + 1;
        int index4 = index2 + 1;
        if (index3 > this.countX)
          index3 = this.countX;
        if (index4 > this.countY)
          index4 = this.countY;
        double num3 = num1 - index1;
        double num4 = num2 - index2;
        double num5 = 1.0 - num3;
        double num6 = 1.0 - num4;
        double height1 = this.heights[index1, index2];
        double height2 = this.heights[index3, index2];
        double height3 = this.heights[index1, index4];
        double height4 = this.heights[index3, index4];
        return num5 * num6 * height1 + num3 * num6 * height2 + num5 * num4 * height3 + num3 * num4 * height4 + this.offsetZ;
      }
    }
  }
}
