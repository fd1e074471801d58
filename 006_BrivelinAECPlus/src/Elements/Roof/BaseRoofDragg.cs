using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Runtime.Serialization;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore.UndoRedo;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.AECPlus.Tools;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Tools;
using Brivelin.CySolid;
using Brivelin.CyMath.Collections;

namespace Brivelin.AECPlus.Elements.Roof {
  /// <summary>
  /// cloned for undo/redo (for simplified UndoEntryConstruct we clone again in CloneUndo)
  /// cloned for Copy&Paste
  /// </summary>
  [Serializable]
  public class BaseRoofDragg:AECRoofPartialElement,ISerializable,ICloneable
  {
    private Poly3 mPoly = new Poly3();

    public BaseRoofDragg(Document doc, RoofDraggMainProperties props)
        : base(doc)
    {
      int foo = objectProps.Add(props);
    }


    /// <summary>
    /// copy constructor used by Undo-Redo  
    /// </summary>
    public BaseRoofDragg(BaseRoofDragg src) : base(src)
    {     
      // mPoly is deep-copied so the undo copy does not share outline points with the source.
      if (src.mPoly != null) {mPoly = src.mPoly.Clone() as Poly3; }
    }


    /// <summary>
    /// Deserialisation Constructor
    /// </summary>
    public BaseRoofDragg(SerializationInfo info, StreamingContext context) : base(info, context) {}


    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
    }

    /// <summary>
    /// the rebuilding of references needs to be done after the deserialisation of all elements
    /// (because when reconstructing references, a reference is need to be resetted into another object which is newly
    /// constructed (from its SerializtionInfo with no chance of deserialization before)
    /// </summary>
    public override void OnReconstructReferences()
    {
      base.OnReconstructReferences();
      DraggProps.Materials.UpdateVisuMaterials(visualizationMaterials);
    }

    //===========================================
    public override void OnReconstructSolidGeometry()
    {
      base.OnReconstructSolidGeometry();
    }

    public override void OnDeserializationFinished()
    {
       base.OnDeserializationFinished();

      // The solid is rebuilt only when deserialization produced no solids.
      if (this.Solids == null || this.Solids.Count < 1)
      {
        ConstructSolidGeometry();
      }


    }


    /// <summary>
    /// clone for Copy&Paste
    /// </summary>
    public override object Clone()
    {
      BaseRoofDragg ret = new BaseRoofDragg(this);
      // new blank guid
      ret.objectGuid = Guid.NewGuid();
      return ret;
    }

    // clone for UndoEntry
    public override object CloneUndo() 
    {
      return new BaseRoofDragg(this);
    }




    /// <summary>
    /// Undo function
    /// </summary>
    protected override void InitializeUpdateUndo() {
      // When the piece sits under a roof shape, undo records the whole roof as a ReplaceRoof entry
      // instead of this element alone.
      BaseRoofShape roofShape = (FindParent(typeof(BaseRoofShape)) as BaseRoofShape);

      if (roofShape != null) {
        if (objectDocument != null && objectDocument.DocUndoManager != null) {
          string kind = ResourceHelper.GetString("EditPartialElement");
          bool openEntry = objectDocument.DocUndoManager.OpenEntry(UndoManager.UndoType.Replace, kind);
          bool addedElement = objectDocument.DocUndoManager.AddElement(roofShape);
        }
      }
      else {
        base.InitializeUpdateUndo();
      }
    }



    /// <summary>
    /// the main dialog pages of an element's properties are acquired here
    /// </summary>
    public override IList PreparePageDialog(CyDialogPageArgs args)
    {
      args.PageDialog.Text = ResourceHelper.GetString("PartialRoofDialogTitle");

      IList pageList = AddDialogPages(args);
      // turn off dialog event handling for performance reasons
      args.PageDialog.DataEventHandling = PageEventHandlingType.None;
      args.PageDialog.DefaultsEventHandling = PageEventHandlingType.None;
      args.PageDialog.PreviewEventHandling = PageEventHandlingType.None;

      return pageList;
    }
    /// <summary>
    /// this property method needs to be overwritten instead of the ModificationCallback in order
    /// not to disturb the synchronous progress of the  structure
    /// in particular the callback in BaseHost removes the structures ModificationCallback-Delegate first
    /// to avoid recursion
    /// and does not re-ad it
    /// </summary>
    public override void UpdateModified(BaseObjectEventArgs eventArgs)
    {
      try
      {
        BaseObjectEventDescription eventargDescr = eventArgs.Description;
        switch (eventargDescr)
        {
          case BaseObjectEventDescription.DataChanged:
            {
              // Inside a roof, the whole roof is replaced so that dependent parts update. A
              // standalone piece only rebuilds its own solid.
              BaseRoofShape roofShape = (FindParent(typeof(BaseRoofShape)) as BaseRoofShape);
              if (roofShape != null)
              {
                roofShape.ReplaceRoofInDocument();
              }
              else // roof not in document
              {

                ConstructSolidGeometry();
              }


            }

            break;

          default:
            break;
        }

        base.UpdateModified(eventArgs);
      }
      catch (Exception ex)
      {
        Logging.Log(null, ex.StackTrace, LoggingType.Error);
      }
    }

    /// <summary>
    /// update visualization modifications
    /// </summary>
    protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
    {
      if ((BaseProps != null))
      {
        if ((BaseProps.Materials.Count > 0))
        {
          BaseProps.Materials.UpdateVisuMaterials(visualizationMaterials);
        }
      }
    }




    /// <summary>
    /// Rebuilds the body from the current properties. It stops with no solid if the contour, point
    /// count or crease matrix is unusable.
    /// </summary>
    public override void ConstructSolidGeometry() {
      try
      {
        if (visualizationObject != null) { DisposeVisualizationObject(false); }

        ClearSolidGeometry();

        RoofDraggMainProperties props = DraggProps;

        BaseRoofCrease roofCrease = FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;

        // Compute Dragg Contour in cosPitch - length
        Poly2 poly2 = GetContourPoly(props, roofCrease, true);
        if (poly2 == null) {
          return;
        }

        
        int numPoints = poly2.Points.Count;
        if (numPoints <= 2) {
          return;
        }

        // it needs to be direct parent for getting the right matric
        Matrix34 creaseLoc = roofCrease.GetGlobalMatrix();
        if (creaseLoc == null) {
          return;
        }
        this.Transformation.Matrix.CopyValuesFrom(new Matrix4(creaseLoc));

        // Convert to 3d
        Poly3 contourPoly3 = new Poly3(poly2, 0.0);

        foreach (Vector3 point in contourPoly3.Points)
        {
          point.CopyValuesFrom(creaseLoc.MultPoint(point));
        }


        // for clipping with rooftile
        mPoly = new Poly3(contourPoly3);


        // The copy is taken before the closing point is added, so the swept contour stays open.
        contourPoly3 = new Poly3(mPoly);
        // close poly
        int indexClosed = mPoly.Points.Add(mPoly.Points[0]);

        // But in what direction,
        // by now it is the same direction as direction of summand 2
        // we must go in direction of crease 
        // so we must reverte Poly
        // or we look for normal vector in opposite direction
        contourPoly3.Revert();

        // elevation           
        Vector3 direction = new Vector3(0, 0, 0.01);
        Solid newSolid = new Solid();
        newSolid.Sweep(contourPoly3, direction);
        solids.Add(newSolid);

      }
      catch (System.Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }

    /// <summary>
    /// Procedure inserts a 2D represeantation of the element into an ViewMan object
    /// </summary>
    /// <param name="viewMan">A ViewMan-2D reference</param>
    public override void Insert2DRep(ViewMan2D viewMan)
    {
      if (solids == null || solids.Count < 1) { return; }
      // A body without an outline has nothing to draw in plan.
      if (mPoly.PointCount < 1) { return; }

      if ((viewMan != null) && (viewMan is ViewManTopView))
      {
        // the plan vieman requires the poly3 to be showen correctly
        viewMan.InsertPoly3(this, mPoly, new LineProperties(), new FillProperties(), V2DObjectBehaviorFlags.WorldSystem|V2DObjectBehaviorFlags.Transformable);
      }
    }

    /// <summary>
    /// Used to insert an 3D-Representation (stl-Object) into a Vieman-3D object
    /// </summary>
    /// <param name="viewMan">A ViewMan-3D reference </param>
    public override void Insert3DRep(ViewMan3D viewMan)
    {
      if ((solids == null || solids.Count < 1)) { return; }
      base.Insert3DRep(viewMan);
    }

    /// <summary>
    /// returns a render-object representing the element in current 3D visualizations
    /// </summary>
    /// <returns>A ISceneNode-reference</returns>
    public override Brivelin.MeltaBex.Public.ISceneNode GetVisualizationObject()
    {
      Brivelin.MeltaBex.Public.ISceneNode node = base.GetVisualizationObject();
      // The piece always renders transparent, so the roof below stays visible.
      node.Transparent = true;

      return node;
    }

    public override void InitDelegates(TreeMutationReason reason) {
      
      if (! BaseRoofShape.InitDelegatesWithRoofAsRoot(true, this, reason))
      {
        // update 3d visualization notifications of materials
        base.InitDelegates(reason);
      }

    }


    //----- static functions -----------------------------------
    public static bool CreateAndInsert(ToolMulti3D theTool, BaseRoofSurface surface,RoofDraggMainProperties properties)
    {
      Document doc = theTool.Document;
      bool disableDocViemans = BatiUtils.GetDisableAllViewMans(doc);

      try
      {
        BFoil foil = theTool.FoilRef;
        string undoStr = theTool.UndoTextRef;
        //----------------------------------------------

        RoofDraggMainProperties props = (properties.Clone() as RoofDraggMainProperties);

        // --- Compute DistToStart and DistToEnd ---
        BaseRoofCrease roofCrease = surface.FindParent(typeof(BaseRoofCrease)) as BaseRoofCrease;
        Matrix34 creaseGlobal = roofCrease.CreaseProperties.Data.GetMatrix();
        Matrix34 invMatrix = Matrix34.Invert(creaseGlobal);
        Vector3 v1glob = invMatrix.MultPoint(theTool.P1);
        Vector3 v2glob = invMatrix.MultPoint(theTool.P2);
        Vector3 v3glob = invMatrix.MultPoint(theTool.P3);

        props.DisToStart = v3glob.x;
        props.DisToEnd = v1glob.x;
        // ----- END ----------------


        BaseRoofDragg roofDragg = new BaseRoofDragg(doc, props);
        
        if (roofDragg != null)
        {
          roofDragg.multiTool3D = theTool;
          roofDragg.Parent = roofCrease;

          if (roofDragg.ShowDialog(Application.MDIParent as System.Windows.Forms.IWin32Window) == System.Windows.Forms.DialogResult.OK)
          {
            roofCrease.InitDelegates(TreeMutationReason.Changed);
            roofCrease.InsertBough(roofDragg, Document.UndoMode.CreateItem);

            return true;
          }
          else
          {
            roofDragg.Dispose();
            return false;
          }
        }
        else
        {
          return false;
        }        
      }
      catch (System.Exception ex) 
      {
        Logging.Log(null, ex.StackTrace, LoggingType.Error);
        return false;
      }
      finally
      {
        if(disableDocViemans) { doc.EnableAllViewMans(true); }
      }
    }

    /// <summary>
    /// Snaps pos to a tile row axis distance from the tile set. A distance within 0.0001 of pos is
    /// returned as is. Otherwise the nearer of the last distance below pos and the first above it
    /// is returned, and a tie goes to the lower one. This assumes the distances come in ascending
    /// order.
    /// </summary>
    public static double NextTileRow(BaseRoofTileSeperate tileSep, double pos)
    {
      double THR = .0001;
      double prePos = 0;
      double posInRow = double.MaxValue;
      // search in all distances from tiles
      DoubleCollection distances = tileSep.TileProperties.GetAxisDists();

      foreach (DoubleObject axisPos in distances)
      {
        if (Util.Abs(axisPos.Value - pos) < THR)
        {
          return axisPos.Value;
        }
        else if (axisPos.Value < pos)
        {
          prePos = axisPos.Value;
        }
        else
        {
          break;
        }

      }

      // If no distance lies above pos, posInRow stays double.MaxValue. Then pos - prePos is not
      // greater than posInRow - pos, so prePos is returned.
      foreach (DoubleObject axisPos in distances)
      {
        if (Util.Abs(axisPos.Value - pos) < THR)
        {
          return axisPos.Value;
        }
        else if (axisPos.Value > pos)
        {
          // Use the first pos in array which is after pos
          posInRow = axisPos.Value;
          break;
        }

      }
      
      // Example with rows at 0.30 and 0.62 and pos 0.50: 0.20 is greater than 0.12, so 0.62 is
      // returned.
      if ((pos - prePos) > (posInRow - pos)) {

        return posInRow;
      }
      else{

        return prePos;
      }

    }


    /// <summary>
    /// compute overhang  for circa overhang / tile row count
    /// circa overhang is some fixed constant
    /// the real overhang is computed differently for calculation of tile row count 
    /// and calculation of circa overhang
    /// done for circa controls only so far
    /// </summary>
    public static void ComputeOverhang(Crease parentCrease, RoofDraggMainProperties draggProps, eChangeType change)
    {
      // TempFirstDistance starts as FirstDistance, so every early return leaves it in a defined
      // state.
      draggProps.TempFirstDistance = draggProps.FirstDistance;

      if (!parentCrease.Battens.CreateBattens)
      {
        draggProps.Overhang = draggProps.CircaOverhang;
        return;
      }

      double cosPitch = Util.Cos(parentCrease.Pitch);
      double distEave = parentCrease.Battens.GetDistanceEavespointToSecendBatten();
      double firstLathingDist = parentCrease.Battens.FirstLathingDistance;
      // Converts the extra horizontal overhang beyond the crease overhang into a length along the
      // slope. Example: CircaOverhang 0.8, crease overhang 0.5, pitch 60° gives 0.3 / 0.5 = 0.6.
      double newRoofOverhang = (draggProps.CircaOverhang - parentCrease.Overhang) / cosPitch;
      double distEdge = newRoofOverhang + distEave;

      if (draggProps.IsCircaOverhang)
      {
        // Circa mode rounds to the nearest whole number of batten spacings. The overhang is then
        // rebuilt from that count, so it lands exactly on a tile row.
        int countTileRows = RoundToNearest((distEdge - distEave) / parentCrease.Battens.LathingDistance);
        // An explicit row count entered by the user overrides the computed one.
        if (change == eChangeType.TileRowCount)
        {
          countTileRows = draggProps.CountTileRows;
        }
        double distbats = parentCrease.Battens.LathingDistance * countTileRows;
        distbats += distEave;
        double roofOverhang = parentCrease.Overhang / cosPitch - distEave;
        double roofOverhangExt = roofOverhang + distbats;


        draggProps.CountTileRows = countTileRows;
        draggProps.Overhang = roofOverhangExt * cosPitch;
        draggProps.TempFirstDistance = draggProps.FirstDistance;


      }
      else
      {
        // In exact mode the count is truncated plus one, so it always covers distEdge. The
        // leftover, which is zero or negative, is kept as the first distance.
        int countTileRows = (int)((distEdge - distEave) / parentCrease.Battens.LathingDistance) + 1;
        if (change == eChangeType.TileRowCount)
        {

          countTileRows = draggProps.CountTileRows;
        }
        draggProps.CountTileRows = countTileRows;
        double distbats = distEdge - countTileRows * (parentCrease.Battens.LathingDistance);
        draggProps.TempFirstDistance = distbats;

      }



    }
    #region computation methods
    /// <summary>
    /// Rounds half toward the truncated value: 2.5 gives 2 and 2.6 gives 3. The cast truncates
    /// toward zero, so -2.6 gives -2 and is not rounded down.
    /// </summary>
    private static int RoundToNearest(double value)
    {
      int lower = (int)value;
      int upper = lower + 1;
      double dist1 = Brivelin.CyMath.Util.Abs(lower - value);
      double dist2 = Brivelin.CyMath.Util.Abs(upper - value);

      if (dist1 < dist2) { return lower; }
      else if (dist1 > dist2) { return upper; }
      else
      {
        return lower;
      }

    }

    /// <summary>
    /// Builds the outline in crease coordinates with X along the crease and the eave side at
    /// negative Y. It returns null when there is no crease or when an exception occurs. When
    /// inPitch is true, depths are stretched by 1/cos(pitch) to the length along the slope.
    /// </summary>
    public static Poly2 GetContourPoly(RoofDraggMainProperties props, BaseRoofCrease creaseElement, bool inPitch)
    {

      try
      {
        if (creaseElement == null) { return null; }

        Poly2 poly = new Poly2();

        // Orientation X-Axis down the crease

        double dist1 = props.DisToStart;
        double dist2 = props.DisToEnd;

        //find the tileRow, 
        BaseObjectCollList tileObjs = creaseElement.FindChildren(typeof(BaseRoofTileSeperate), true);
        // Only the first tile set found is used. Without one, the raw start and end distances stay
        // unsnapped.
        if (tileObjs.Count > 0)
        {
          // Each crease has one tile set 
          BaseRoofTileSeperate tiles = tileObjs[0] as BaseRoofTileSeperate;
          if (tiles != null)
          {
            if (props.IsTileRowLeft)
            {

              dist1 = NextTileRow(tiles, props.DisToStart);
              dist1 += props.DisTileRowLeft;
            }
            if (props.IsTileRowRight)
            {
              dist2 = NextTileRow(tiles, props.DisToEnd) + props.DisTileRowRight;
            }

          }

        }   
        
        // Circa mode uses the Overhang computed by ComputeOverhang. Otherwise the entered
        // CircaOverhang value is used directly.
        double overhang = 0;
        // Use cosPitchfrom crease properties ==> 3d
        if (props.IsCircaOverhang)
        {
          overhang = props.Overhang;
        }
        else
        {
          overhang = props.CircaOverhang;
        }
        double cosPitch = 1;
        double height = overhang;
        if (inPitch)
        {
          double pitch = creaseElement.CreaseProperties.Data.Pitch;
          cosPitch = 1 / Util.Cos(pitch);
        }
        // Compute dragg distance from left and right, depends on width of dragg and overall width of roof crease width
        double usableWidth = dist2 - dist1;
        // If the two side insets would exceed the width, DraggDistSide is scaled to half the
        // usable width. Example: width 1.0 with side 0.7 gives 0.5. This writes back into props.
        if (usableWidth < props.DraggDistSide * 2.0)
        {
          double value1 = props.DraggDistSide * 2.0;
          double value2 = (1 / value1) * props.DraggDistSide;
          props.DraggDistSide = usableWidth * value2;
        }

        switch (props.DraggType)
        {
          case eDraggType.rectangle:
          // An unknown type falls back to the rectangle.
          default:

            poly.Points.Add(new Vector2(dist1, 0));
            poly.Points.Add(new Vector2(dist2, 0));
            poly.Points.Add(new Vector2(dist2, (-height * cosPitch)));
            poly.Points.Add(new Vector2(dist1, (-height * cosPitch)));
            break;
          case eDraggType.trapezium:

            int i0 = poly.Points.Add(new Vector2(dist1, 0));
            int i1 = poly.Points.Add(new Vector2(dist2, 0));
            int i2 = poly.Points.Add(new Vector2(dist2, (-height + props.DraggDistFront) * cosPitch));
            int i3 = poly.Points.Add(new Vector2(dist2 - props.DraggDistSide, (-height * cosPitch)));
            int i4 = poly.Points.Add(new Vector2(dist1 + props.DraggDistSide, (-height * cosPitch)));
            int i5 = poly.Points.Add(new Vector2(dist1, (-height + props.DraggDistFront) * cosPitch));
            break;
          case eDraggType.triangle:
            poly.Points.Add(new Vector2(dist1, 0));
            int i6 = poly.Points.Add(new Vector2(dist2, 0));
            int i7 = poly.Points.Add(new Vector2(dist1 + (usableWidth / 2.0), (-height * cosPitch)));
            break;
        }
        // Coinciding corners, for example a zero side inset, are removed. The caller skips
        // outlines with two points or fewer.
        poly.RemoveDuplicates();
        return poly;

      }
      catch (Exception ex)
      {
        Logging.Log(null, ex.StackTrace, LoggingType.Error);
        return null;
      }

    }
    #endregion
    /// <summary>
    /// Only ModifyObject changes are accepted.
    /// </summary>
    public override bool IsMutableBy(Modifications modification)
    {
      if (FlagSet.AnyFlagsSet((object)modification, (object)Modifications.ObjectAltering))
        return true;
      return false;
    }

    public RoofDraggMainProperties DraggProps
    {
      get
      {
        return this.objectProps.GetTypedObject(typeof(RoofDraggMainProperties)) as RoofDraggMainProperties;
      }
    }

  }
}
