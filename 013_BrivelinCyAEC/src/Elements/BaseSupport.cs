/*
 * Represents a placed base support, either a rectangular block or an elliptical or circular
 * column, whose type, dimensions and material live in a BaseSupportProperties object held in the
 * element's property list. ConstructSolidGeometry is the hub: it combines those properties with
 * the element transformation to build a display solid, a hull solid without material indices,
 * anchor points and measurement lines. Dialog apply, resize, story level and height changes and
 * reconstruction all end by calling it. Plan and section views draw from the same solid. The
 * length, area and volume queries recompute their figures from the stored width, depth and height,
 * and some place them in world space through the transformation matrix.
 */
namespace Brivelin.CyAEC.Elements
{
  using System;
  using System.Collections;
  using System.Collections.Generic;
  using System.Windows.Forms;

  using Brivelin.CyCore;
  using ResourceHelper = Brivelin.CyAEC.ResourceHelper;
  using Brivelin.CyGUI.Base;
  using Brivelin.CyGUI.Drawing;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Collections;
  using Brivelin.CyMath.Geo2D;
  using Brivelin.CyMath.Geo3D;
  using Brivelin.CySolid;
  using Brivelin.MeltaBex.Public;
  using Brivelin.CyAEC.Elements.Support;
  using Brivelin.CyAEC.Materials;
  using Brivelin.PrilaZo.Attributes;
  using Brivelin.CyCore.Quantities;

  using CyUnit = Brivelin.PrilaZo.Unit;
  using FlagSet = Brivelin.PrilaZo.FlagSet;

  [Serializable]
  public class BaseSupport : AECElement,
    IAnchorPointsProvider,
    IMeasureIntersectionLinesProvider,
    IToggleOffsetProvider,
    IAreaProvider,
    IVolumeProvider,
    IResizableObject
  {
    /// <summary>
    /// Selects what GetArea and GetAreaResult measure: ContactArea is the footprint (width by
    /// depth) and SurfaceArea is the side walls only (perimeter times height). Both methods default
    /// to SurfaceArea when no option is passed.
    /// </summary>
    public enum SupportAreaType
    {
      ContactArea,
      SurfaceArea
    }

    #region Member Variables
    /// <summary>
    /// Copy of the support body built without visualization material indices. HullSolid creates it
    /// lazily, and each ConstructSolidGeometry replaces it after disposing the previous instance.
    /// </summary>
    private Solid hullSolid = null;
    /// <summary>
    /// World-space points, bottom ring first and then top ring, rebuilt by ConstructAnchorPoints.
    /// AnchorPoints hands out this same list instance, so callers see later rebuilds.
    /// </summary>
    private Vector3List anchorPoints = new Vector3List();
    /// <summary>
    /// World-space edges and verticals rebuilt by ConstructMeasureIntersectionLines and exposed as
    /// they are through MeasureIntersectionLines.
    /// </summary>
    private Line3List measureIntersectionLines = new Line3List();
    #endregion

    #region Constructors
    /// <summary>
    /// Clones the defaults so this element owns a property set that later edits won't share with
    /// the template. It then places the element by moving its transformation to pos and prepares
    /// its own visualization materials. Geometry is built last because ConstructSolidGeometry reads
    /// the properties, material and transformation.
    /// </summary>
    public BaseSupport(Document doc, Vector3 pos, BaseSupportProperties defaultProperties)
      : base(doc)
    {
      BaseSupportProperties BaseSupportProps = (BaseSupportProperties)defaultProperties.Clone();
      this.objectProps.Add(BaseSupportProps);

      this.transformation.Move(pos);

      BaseSupportProps.Materials.CloneOrInstantiateVisuMaterials();
      BaseSupportProps.Material.UpdateVisuMaterials(this.visualizationMaterials);

      ConstructSolidGeometry();
    }

    /// <summary>
    /// Called when construct from catalog.
    /// </summary>
    internal BaseSupport(BaseSupportProperties properties)
      : base((Brivelin.CyCore.Document)null)
    {
      // Catalog entries have no document, and the passed properties are added as they are, without
      // cloning, so this element works on the caller's instance.
      int pos = this.objectProps.Add(properties);
      properties.Materials.InstantiateVisuMaterials(true);
      properties.Material.UpdateVisuMaterials(this.visualizationMaterials);

      ConstructSolidGeometry();
    }

    /// <summary>
    /// Copy constructor used by Clone and CloneUndo; it relies on the base copy and builds no
    /// geometry here.
    /// </summary>
    public BaseSupport(BaseSupport source)
      : base(source)
    { }

    protected BaseSupport(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
      : base(info, context) { }
    #endregion

    #region Public Properites
    public override string ItemDescription
    {
      get
      {
        // Formats dimensions with the unit at index 1 of the application's unit settings; if that
        // entry is null the base description is used instead.
        CyUnit defUnit = Brivelin.CyCore.Application.Settings.Unit.Units[1];
        if (defUnit != null)
        {
          // Rectangular supports show width and depth; every other type gets the elliptical text
          // and only the width.
          if (this.SupportProps.SupportType == SupportType.Rectangular)
          {
            return String.Format(ResourceHelper.GetString("strCyAECBaseSupportRectangularDescription"),
                                 ResourceHelper.GetString("strAecBaseSupport"),
                                 defUnit.FormatValue(this.Width, false),
                                 defUnit.FormatValue(this.Depth, false));
          }
          else
          {
            return String.Format(ResourceHelper.GetString("strCyAECBaseSupportEllipticalDescription"),
                                 ResourceHelper.GetString("strAecCatBaseSupportEllipticalName"),
                                 defUnit.FormatValue(this.Width, false));
          }
        }
        return base.ItemDescription;
      }
    }
    #endregion

    #region Public Methods

    /// <summary>
    /// Refuses any modification that includes a transformation, stand-timber or calculation change,
    /// even when combined with other flags; all other modifications are allowed.
    /// </summary>
    public override bool IsMutableBy(Modifications modification)
    {
      if (FlagSet.AnyFlagsSet(modification,
                                (Modifications.TransformationChange |
                                 Modifications.StandTimberChange |
                                 Modifications.CalculationChange)))
      {
        return false;
      }
      return true;
    }

    protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
    {
      base.OnAppliedData(eventArgs);
      // The material is refreshed before the reason is inspected, so every path, including the
      // visual-only ones, sees the new visualization materials.
      this.SupportProps.Material.UpdateVisuMaterials(this.visualizationMaterials);

      // With no dialog details the change reason is unknown, so the full path runs: rebuild the
      // solids and replace the visualization object.
      if (eventArgs == null || eventArgs.EventArgs == null)
      {
        ConstructSolidGeometry();
        this.visualizationObject = CreateVisualizationObject();
        return;
      }

      // Name, style and colour changes only update the existing visualization. Geometry changes
      // must rebuild the solid before a new visualization object is made from it. Any other reason
      // gets only the material refresh above.
      switch (eventArgs.EventArgs.Reason)
      {
        case DialogChangeReason.Name:
        case DialogChangeReason.Style:
        case DialogChangeReason.Color:
          this.UpdateVisualizationObject();
          break;

        case DialogChangeReason.Geometry:
          ConstructSolidGeometry();
          this.visualizationObject = CreateVisualizationObject();
          break;
      }
    }

    public override void Insert2DRep(ViewMan2D viewMan)
    {
      Vector3 pos = this.transformation.ExtractTranslate();
      // In plan view the element shows a centre marker at its translation and the solid outline
      // filled with the material's fill style. Elliptical supports also get a marker at each
      // anchor point.
      if (viewMan is ViewManTopView)
      {
        // center marker
        viewMan.InsertPoint(this,
                            pos,
                            new Brivelin.CyCore.V2D.MarkerProperties(),
                            Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.None);
        if (this.SupportProps.SupportType == SupportType.Elliptical)
        {
          // anchor points
          foreach (Vector3 pt in this.anchorPoints)
          {
            viewMan.InsertPoint(this,
                                pt,
                                new Brivelin.CyCore.V2D.MarkerProperties(),
                                Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.None);
          }
        }

        // outline
        this.InsertSolid2DRep(viewMan, this.SupportProps.LineProps, this.SupportProps.Material.FillStyle);
      }
      else if (viewMan is ViewManSection)
      {
        // In section views a vertical line runs from the insertion point up by Height, and the
        // solid is drawn with an empty fill.
        viewMan.InsertLineSegment(this,
                                  pos,
                                  new Vector3(pos.x, pos.y, pos.z + SupportProps.Height),
                                  LineProperties.Default,
                                  Brivelin.CyCore.V2D.V2DObjectBehaviorFlags.None);
        this.InsertSolid2DRep(viewMan, this.SupportProps.LineProps, FillProperties.Empty);
      }
    }

    public override object Clone()
    {
      // A clone gets a fresh objectGuid so it can exist beside its source as a separate element.
      BaseSupport newBaseSupport = new BaseSupport(this);
      newBaseSupport.objectGuid = Guid.NewGuid();
      return newBaseSupport;
    }

    public override object CloneUndo()
    {
      // Undo copies get no new objectGuid, keeping whatever value the copy constructor left.
      BaseSupport newBaseSupport = new BaseSupport(this);
      return newBaseSupport;
    }

    public override string GetTypeName(TypeNameCase nameCase)
    {
      // Capitalize and FirstLower return the same catalog name, chosen by support type. Plural
      // returns the shared supports label, and other cases fall through to the base.
      switch (nameCase)
      {
        case TypeNameCase.Capitalize:
        case TypeNameCase.FirstLower:
          return ResourceHelper.GetString(this.SupportProps.SupportType == SupportType.Rectangular ?
                                          "strAecCatBaseSupportRectangularName" :
                                          "strAecCatBaseSupportEllipticalName");
        case TypeNameCase.Plural:
          return ResourceHelper.GetString("strAecCatSupports");
      }
      return base.GetTypeName(nameCase);
    }

    public override IList PreparePageDialog(CyDialogPageArgs args)
    {
      // Without arguments no dialog can be prepared, so null is returned and no pages are added.
      if (args == null)
      {
        return null;
      }

      // set dialog title
      if (SupportProps.SupportType == SupportType.Rectangular)
      {
        args.PageDialog.Text = ResourceHelper.GetString("strAecCatBaseSupportRectangularName");
      }
      else
      {
        args.PageDialog.Text = ResourceHelper.GetString("strAecCatBaseSupportEllipticalName");
      }

      IList pages = this.AddDialogPages(args);

      args.PageDialog.DataEventHandling = PageEventHandlingType.ObjectDialogSkipGeominteractionOnApply;
      return pages;
    }

    public override void Resize(BaseObjectEventDataResized resizeData, bool createUndoEntry)
    {
      // The base resize runs first. The element then moves by the difference of the new and old
      // positions: going from (1,2,0) to (1.5,2,0) moves it by (0.5,0,0). The solid is then
      // rebuilt at the new place. Both geometries are read with an as-cast to Vector3.
      base.Resize(resizeData, createUndoEntry);
      Vector3 newPos = resizeData.newGeo as Vector3;
      Vector3 oldPos = resizeData.oldGeo as Vector3;
      this.transformation.Move(newPos - oldPos);
      this.ConstructSolidGeometry();
    }

    public override ISceneNode GetVisualizationObject()
    {
      // Whether the object was missing is captured before the base call, because that call creates
      // it. The extra update then runs only on that first creation, not on later cached returns.
      bool createVisu = this.visualizationObject == null;
      ISceneNode visualizationObject = base.GetVisualizationObject();
      if (createVisu)
      {
        UpdateVisualizationObject();
      }
      return visualizationObject;
    }

    public override void ConstructSolidGeometry()
    {
      base.ClearSolidGeometry();

      // The displayed body carries material indices. If no properties are found, nothing is added,
      // and the anchor points, measure lines and hull field keep their previous values.
      Solid hullSolid = CreateHullSolid(false);
      if (hullSolid == null)
      {
        return;
      }
      hullSolid.MaterialInfo = this.Material;

      int pos = solids.Add(hullSolid);

      // ConstructAnchorPoints always returns true, so the short-circuit still lets the measure
      // lines be rebuilt. The hull field is rebuilt last, without material indices.
      bool success = this.ConstructAnchorPoints();
      success = success && this.ConstructMeasureIntersectionLines();

      this.ConstructHullSolid();
    }

    public override bool IsHandledByAECManagerIntersection()
    {
      return true;
    }

    public override void OnFoilLevelChanged(Model.BStory story, double offset)
    {
      base.OnFoilLevelChanged(story, offset);
      // Only supports whose height follows the story react; others keep their height.
      if (this.SupportProps.AutoHeight == true)
      {
        // Is override of story height?
        if (offset >= story.Height)
        {
          SupportProps.AutoHeight = false;
          return;
        }

        // A raised floor level shortens the support by the same amount: Height 2.5 with offset 0.1
        // becomes 2.4. The visualization is disposed before the solid is rebuilt.
        this.Height = this.Height - offset;
        this.DisposeVisualizationObject(false);
        this.ConstructSolidGeometry();
      }
    }

    public override void OnStoryHeightChanged(Model.BStory story, double offset)
    {
      base.OnStoryHeightChanged(story, offset);
      if (this.SupportProps.AutoHeight == true)
      {
        // The support grows with the story: Height 2.5 and offset 0.2 give 2.7, and a negative
        // offset shrinks it by the same rule.
        this.Height += offset;
        this.DisposeVisualizationObject(false);
        this.ConstructSolidGeometry();
      }
    }

    public override void OnReconstructReferences()
    {
      base.OnReconstructReferences();
      // After references are restored, the material's visualization materials are attached to this
      // element again.
      this.SupportProps.Material.UpdateVisuMaterials(this.visualizationMaterials);
    }
    
    public override void OnReconstructSolidGeometry()
    {
      base.OnReconstructSolidGeometry();
      this.ConstructSolidGeometry();
    }
    #endregion

    #region IResizableObject Members
    public bool CanDoModification(ResizeModifications modification)
    {
      // Any modification containing the Resize flag is refused; all others are accepted.
      if (FlagSet.AnyFlagsSet(modification,
                              (ResizeModifications.Resize |
                               ResizeModifications.Resize)))
      {
        // only resizing at P1 allowed
        return false;
      }
      return true;
    }

    public IGeo3D ResizeData
    {
      // The resize handle is the transformation origin, matching the Vector3 positions that Resize
      // reads from the event data.
      get { return transformation.Matrix.Origin; }
    }

    public Plane ResizePlane
    {
      get
      {
        // Resizing works in a horizontal plane, normal +Z, through the element origin.
        return new Plane(Vector3.unitZ, transformation.Matrix.Origin);
      }
    }
    #endregion

    #region ICMAECAnchorPoints

    public Vector3List AnchorPoints
    {
      get { return this.anchorPoints; }
    }
    #endregion

    #region ICMAECMeasureIntersectionLines

    public Line3List MeasureIntersectionLines
    {
      get { return this.measureIntersectionLines; }
    }
    #endregion

    #region IToggleOffsetProvider

    public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
    {
      // Offsets are relative to the centre, listed counter-clockwise from the (-x,-y) corner. For
      // width 0.4 and depth 0.2 they are (-0.2,-0.1), (0.2,-0.1), (0.2,0.1) and (-0.2,0.1). A
      // near-zero width or depth adds nothing and returns false, and elliptical supports get the
      // same bounding-rectangle corners.
      double width = this.Width;
      double depth = this.Depth;
      if (Util.NearZero(width) || Util.NearZero(depth))
      {
        return false;
      }

      int pos1 = toggleOffsets.Add(new Vector3(-0.5 * width, -0.5 * depth, 0.0));
      int pos2 = toggleOffsets.Add(new Vector3( 0.5 * width, -0.5 * depth, 0.0));
      int pos3 = toggleOffsets.Add(new Vector3( 0.5 * width,  0.5 * depth, 0.0));
      int pos4 = toggleOffsets.Add(new Vector3(-0.5 * width,  0.5 * depth, 0.0));
      return true;
    }
    #endregion

    #region Public Properties

    public double Height
    {
      // Height, Width and Depth write straight into the properties without rebuilding geometry, so
      // callers that change them must call ConstructSolidGeometry themselves, as the story
      // handlers do.
      get { return this.SupportProps.Height; }
      set { this.SupportProps.Height = value; }
    }

    public double Width
    {
      get { return this.SupportProps.Width; }
      set { this.SupportProps.Width = value; }
    }

    public double Depth
    {
      get { return this.SupportProps.Depth; }
      set { this.SupportProps.Depth = value; }
    }

    [AssignableProperty(typeof(ResourceHelper), "strCommonProps")]
    public BaseSupportProperties SupportProps
    {
      get
      {
        // Found by type in the element's property list; the as-cast yields null when no such entry
        // exists, which the measure methods check for.
        return this.objectProps.GetTypedObject(typeof(BaseSupportProperties)) as BaseSupportProperties;
      }
    }

    public IAECMaterial Material
    {
      get { return this.SupportProps.Material; }
    }

    public Solid HullSolid
    {
      get
      {
        // Built on first access if ConstructSolidGeometry hasn't made it yet.
        if (this.hullSolid == null)
        {
          ConstructHullSolid();
        }

        return this.hullSolid;
      }
    }
    #endregion

    #region IMeasurable implementation

    public double GetLength(params object [] options)
    {
      // Returns the footprint perimeter: a 0.4 by 0.3 rectangle gives 2*(0.4+0.3)=1.4. An
      // elliptical support returns the length of its discretized ellipse polygon with half-axes
      // Width/2 and Depth/2, so it approximates the circumference. Missing properties or an
      // unknown type give 0.
      BaseSupportProperties sProps = this.SupportProps;
      if (sProps == null)
      {
        return 0.0;
      }

      double length = 0.0;
      switch (sProps.SupportType)
      {
        case SupportType.Rectangular:
          length = 2 * (sProps.Width + sProps.Depth);
          break;

        case SupportType.Elliptical:
          Ellipse2 ellipse2D = new Ellipse2(Vector2.zeroVector, 0.5 * sProps.Width, 0.5 * sProps.Depth);
          Poly2 discEllipse = ellipse2D.Discretize(false);
          length = discEllipse.Length;
          break;

        default:
          break;
      }
      return length;
    }

    public LengthResult GetLengthResult(params object[] options)
    {
      // Gives the same perimeter, but as a world-space polygon for formula output. The ellipse is
      // discretized at z 0 and moved by the transformation, and any other type falls through to
      // the rectangle below.
      BaseSupportProperties sProps = this.SupportProps;
      if (sProps == null)
      {
        return null;
      }

      switch (sProps.SupportType)
      {
        case SupportType.Elliptical:
          Ellipse2 ellipse2D = new Ellipse2(Vector2.zeroVector, 0.5 * sProps.Width, 0.5 * sProps.Depth);
          Poly3 ellipseLp = new Poly3(ellipse2D.Discretize(false), 0.0);
          ellipseLp.Transform(this.transformation.Matrix);
          return FormulaCreator.CreateLengthResult(ellipseLp);

        default:
          break;
      }

      // The rectangle is built from the origin corner and closed. It is then shifted by half width
      // and depth so its centre sits at the element origin before the transformation places it.
      Poly3 lp = new Poly3();
      int i1 = lp.Points.Add(new Vector3(0.0, 0.0, 0.0));
      int i2 = lp.Points.Add(new Vector3(sProps.Width, 0.0, 0.0));
      int i3 = lp.Points.Add(new Vector3(sProps.Width, sProps.Depth, 0.0));
      int i4 = lp.Points.Add(new Vector3(0.0, sProps.Depth, 0.0));
      lp.Closed = true;
      lp.Translate(-0.5 * sProps.Width, -0.5 * sProps.Depth, 0.0);
      lp.Transform(this.transformation.Matrix);
      return FormulaCreator.CreateLengthResult(lp);
    }

    public double GetArea(params object[] options)
    {
      SupportAreaType computeArea = SupportAreaType.SurfaceArea;
      // The first option, if it is a SupportAreaType, selects the measure; anything else keeps
      // SurfaceArea.
      if (options != null && options.Length > 0 && options[0] != null &&
          options[0] is SupportAreaType)
      {
        computeArea = (SupportAreaType)options[0];
      }

      BaseSupportProperties sProps = this.SupportProps;
      if (sProps == null)
      {
        return 0.0;
      }

      double area = 0.0;
      switch (computeArea)
      {
        // Footprint area: a rectangle gives Width*Depth, and an ellipse gives π·(W/2)·(D/2) =
        // 0.25·π·W·D. For 0.4 by 0.3 that is 0.12 and about 0.094.
        case SupportAreaType.ContactArea:
          switch (sProps.SupportType)
          {
            case SupportType.Rectangular:
              area = sProps.Width * sProps.Depth;
              break;

            case SupportType.Elliptical:
              area = 0.25 * Math.PI * sProps.Width * sProps.Depth;
              break;

            default:
              break;
          }
          break;

        // Counts side walls only, with top and bottom excluded: perimeter times height, so a 0.4
        // by 0.3 block 2.5 high gives 1.4*2.5=3.5. The ellipse uses the discretized perimeter.
        case SupportAreaType.SurfaceArea:
          switch (sProps.SupportType)
          {
            case SupportType.Rectangular:
              area = 2 * (sProps.Width + sProps.Depth) * sProps.Height;
              break;

            case SupportType.Elliptical:
              Ellipse2 discEllipse2D = new Ellipse2(Vector2.zeroVector, 0.5 * sProps.Width, 0.5 * sProps.Depth);
              Poly2 pPoly2 = discEllipse2D.Discretize(false);
              area = pPoly2.Length * sProps.Height;
              break;

            default:
              break;
          }
          break;

        default:
          break;
      }

      return area;
    }

    public AreaResult GetAreaResult(params object[] options)
    {
      // Mirrors GetArea but returns world-space polygons for formula output. It returns null when
      // the properties are missing or the type is not handled.
      SupportAreaType computeArea = SupportAreaType.SurfaceArea;
      if (options != null && options.Length > 0 && options[0] != null &&
          options[0] is SupportAreaType)
      {
        computeArea = (SupportAreaType)options[0];
      }
      BaseSupportProperties sProps = this.SupportProps;
      if (sProps == null)
      {
        return null;
      }
      switch (computeArea)
      {
        case SupportAreaType.ContactArea:
          switch (sProps.SupportType)
          {
            case SupportType.Rectangular:
              // Footprint rectangle corners go around from the origin corner, then are centred on
              // the element origin and transformed.
              Poly3 lp = new Poly3();
              int i1 = lp.Points.Add(new Vector3(0.0, 0.0, 0.0));
              int i2 = lp.Points.Add(new Vector3(0.0, sProps.Depth, 0.0));
              int i3 = lp.Points.Add(new Vector3(sProps.Width, sProps.Depth, 0.0));
              int i4 = lp.Points.Add(new Vector3(sProps.Width, 0.0, 0.0));
              lp.Translate(-0.5 * sProps.Width, -0.5 * sProps.Depth, 0.0);
              lp.Transform(this.transformation.Matrix);
              return FormulaCreator.CreateAreaResult(new Poly3Ex(lp));

            case SupportType.Elliptical:
              Ellipse2 discEllipse2D = new Ellipse2(Vector2.zeroVector, 0.5 * sProps.Width, 0.5 * sProps.Depth);
              Poly2 pPoly2 = discEllipse2D.Discretize(false);
              Poly3Ex contactPoly = new Poly3Ex(new Poly3(pPoly2));
              contactPoly.Transform(this.transformation.Matrix);
              return FormulaCreator.CreateAreaResult(contactPoly);
          }
          break;

        case SupportAreaType.SurfaceArea:
          switch (sProps.SupportType)
          {
            case SupportType.Rectangular:
              Poly3 lp = new Poly3();
              int i1 = lp.Points.Add(new Vector3(0.0, 0.0, 0.0));
              int i2 = lp.Points.Add(new Vector3(0.0, sProps.Depth, 0.0));
              int i3 = lp.Points.Add(new Vector3(sProps.Width, sProps.Depth, 0.0));
              int i4 = lp.Points.Add(new Vector3(sProps.Width, 0.0, 0.0));
              lp.Translate(-0.5 * sProps.Width, -0.5 * sProps.Depth, 0.0);
              lp.Transform(this.transformation.Matrix);
              Poly3ExList list = new Poly3ExList(4);
              // Builds one quad per wall: side i runs from corner i to corner j, and j wraps to 0
              // so the last wall joins corner 3 back to corner 0. Each quad is a bottom edge plus
              // the same edge raised by Height in world z.
              for (int i = 0; i < 4; ++i) 
              {
                int j = i + 1;
                if (j >= 4)
                {
                  j = 0;
                }
                Poly3 outline = new Poly3();
                int l1 = outline.Points.Add(lp.Points[i]);
                int l2 = outline.Points.Add(lp.Points[j]);
                int l3 = outline.Points.Add(new Vector3(lp.Points[j].x,
                                                        lp.Points[j].y,
                                                        lp.Points[j].z + sProps.Height));
                int l4 = outline.Points.Add(new Vector3(lp.Points[i].x,
                                                        lp.Points[i].y,
                                                        lp.Points[i].z + sProps.Height));
                list.Add(new Poly3Ex(outline));
              }
              return FormulaCreator.CreateAreaResult(list);

            case SupportType.Elliptical:
              Ellipse2 discEllipse2D = new Ellipse2(Vector2.zeroVector, 0.5 * sProps.Width, 0.5 * sProps.Depth);
              Poly2 pPoly2 = discEllipse2D.Discretize(false);
              Poly3 discEllipseLp = new Poly3(pPoly2);
              Poly3ExList areasList = new Poly3ExList();
              // Each edge of the discretized ellipse becomes a wall quad ordered p1, p2, raised
              // p2, raised p1, so the points go around the face. Each quad is transformed to world
              // space on its own, while the rectangle above is transformed before the walls are
              // raised.
              System.Collections.Generic.IEnumerator<Line3> allLinesEnum = discEllipseLp.GetEdges().GetEnumerator();
              while (allLinesEnum.MoveNext() == true)
              {
                Line3 edge = allLinesEnum.Current;
                Poly3 outline = new Poly3(new Vector3List(4), true);
                int l1 = outline.Points.Add(edge.p1);
                int l2 = outline.Points.Add(edge.p2);
                Line3 extended = new Line3(edge);
                extended.Translate(0.0, 0.0, sProps.Height);
                int l3 = outline.Points.Add(extended.p2);
                int l4 = outline.Points.Add(extended.p1);
                outline.Transform(this.transformation.Matrix);
                areasList.Add(new Poly3Ex(outline));
              }
              return FormulaCreator.CreateAreaResult(areasList);
          }
          break;
      }

      return null;
    }

    public double GetVolume(params object[] options)
    {
      // Builds the solids on demand when none exist, then sums the volumes of all solids the
      // element holds.
      if (this.solids == null || this.solids.Count == 0)
      {
        this.ConstructSolidGeometry();
      }

      double volume = 0;
      foreach (Solid s in this.Solids)
      {
        volume += s.Volume();
      }

      return volume;
    }

    public VolumeResult GetVolumeResult(params object[] options)
    {
      if (this.solids == null || this.solids.Count == 0)
      {
        this.ConstructSolidGeometry();
      }
      // Only the first solid feeds the formula; if construction produced none, null is returned.
      if (this.solids.Count > 0)
      {
        return FormulaCreator.CreateVolumeResult(this.solids[0]);
      }
      return null;
    }

    #endregion

    #region Private Methods
    private Solid CreateHullSolid(bool ignoreVisuMatterial)
    {
      // Builds the body at the local origin, base at z 0 and centred in x and y, then moves it
      // into place with the transformation. With ignoreVisuMatterial true the primitives get no
      // material indices; otherwise every face uses the material's visualization index. FacesPolys
      // is cleared before building.
      Solid theSolid = new Solid();
      BaseSupportProperties bsp = SupportProps;
      if (bsp == null)
      {
        return null;
      }
      int visuIndex = bsp.Material.VisuMaterialIndex;

      this.FacesPolys.Clear();
      switch (SupportProps.SupportType)
      {
        case SupportType.Rectangular:
          if (ignoreVisuMatterial == true)
          {
            // The box spans 0..W, 0..D and 0..H, so it is shifted back by half width and depth; a
            // 0.4 by 0.3 box then spans x -0.2..0.2 and y -0.15..0.15.
            theSolid.Box(new Vector3(bsp.Width, bsp.Depth, bsp.Height));
            theSolid.Translate(-0.5 * bsp.Width, -0.5 * bsp.Depth, 0.0);
          }
          else
          {
            theSolid.Box(new Vector3(bsp.Width, bsp.Depth, bsp.Height),
                         visuIndex, visuIndex, visuIndex);
            theSolid.Translate(-0.5 * bsp.Width, -0.5 * bsp.Depth, 0.0);
          }
          break;

        case SupportType.Elliptical:
          // When width and depth are nearly equal, a cylinder of radius Width/2 is used. Otherwise
          // the discretized ellipse outline is swept straight up by Height. An unknown type adds
          // no primitive, but the solid is still transformed and returned.
          if (Util.NearEqual(bsp.Width, bsp.Depth))
          {
            // create a cylinder in case the ellipse is actually a circle
            if (ignoreVisuMatterial == true)
            {
              theSolid.Cylinder(0.5 * bsp.Width, Height);
            }
            else
            {
              theSolid.Cylinder(0.5 * bsp.Width, Height, 32, visuIndex, visuIndex, visuIndex);
            }
          }
          else
          {
            Ellipse2 ellipse2D = new Ellipse2(new Vector2(Vector2.zeroVector), 0.5 * bsp.Width, 0.5 * bsp.Depth);
            Poly2 discEllipse = ellipse2D.Discretize(false);
            Poly3 discEllipseLp = new Poly3(discEllipse);
            if (ignoreVisuMatterial == true)
            {
              theSolid.Sweep(discEllipseLp, new Vector3(0.0, 0.0, Height));
            }
            else
            {
              theSolid.Sweep(discEllipseLp, new Vector3(0.0, 0.0, Height), visuIndex, visuIndex, visuIndex);
            }
          }
          break;

        default:
          break;
      }
      theSolid.Transform(this.transformation.Matrix);
      return theSolid;
    }

    private void ConstructHullSolid()
    {
      // The old hull is disposed before being replaced by a body built without material indices.
      if (hullSolid != null)
      {
        this.hullSolid.Dispose();
      }
      this.hullSolid = CreateHullSolid(true);
    }

    private bool ConstructAnchorPoints()
    {
      // Anchor points are rebuilt from scratch on every call. Rectangular supports take the
      // corners of a Width by Depth rectangle at z 0 and at Height. Elliptical ones take the four
      // axis ends in the order -x, -y, +x, +y, such as (-0.3,0,0), (0,-0.2,0), (0.3,0,0),
      // (0,0.2,0) for 0.6 by 0.4, then the same four at Height. All points are in world space;
      // other types leave the list empty.
      anchorPoints.Clear();

      switch (this.SupportProps.SupportType)
      {
        case SupportType.Rectangular:
          Poly3 lowerRect = Poly3.CreateShapeRectangular(Width, Depth, 0.0);
          lowerRect.Transform(this.transformation.Matrix);
          this.anchorPoints.AddRange(lowerRect.Points);
          Poly3 higherRect = Poly3.CreateShapeRectangular(Width, Depth, Height);
          higherRect.Transform(this.transformation.Matrix);
          this.anchorPoints.AddRange(higherRect.Points);
          break;

        case SupportType.Elliptical:
          Poly3 lower = new Poly3();
          int i1 = lower.Points.Add(new Vector3(-0.5 * Width, 0.0, 0.0));
          lower.Points.Add(new Vector3(0.0, -0.5 * Depth, 0.0));
          int i3 = lower.Points.Add(new Vector3(0.5 * Width, 0.0, 0.0));
          int i4 = lower.Points.Add(new Vector3(0.0, 0.5 * Depth, 0.0));
          lower.Transform(this.transformation.Matrix);
          this.anchorPoints.AddRange(lower.Points);

          // The bottom polygon is cleared and reused for the top ring after its points were added
          // to the list.
          lower.Points.Clear();
          int i5 = lower.Points.Add(new Vector3(-0.5 * Width, 0.0, Height));
          int i6 = lower.Points.Add(new Vector3(0.0, -0.5 * Depth, Height));
          int i7 = lower.Points.Add(new Vector3(0.5 * Width, 0.0, Height));
          int i8 = lower.Points.Add(new Vector3(0.0, 0.5 * Depth, Height));
          lower.Transform(this.transformation.Matrix);
          this.anchorPoints.AddRange(lower.Points);
          break;
      }
      return true;
    }

    /// <summary>
    /// An intersection line if a vertical lines going from lower hull base to higher hull base
    /// for any hull vertex.
    /// </summary>
    private bool ConstructMeasureIntersectionLines()
    {
      // Both support types use a Width by Depth rectangle here, so elliptical supports get
      // bounding-box lines. Bottom edges come first, then top edges, then one vertical per corner
      // pair when both rectangles have the same point count.
      measureIntersectionLines.Clear();
      Poly3 base1 = Poly3.CreateShapeRectangular(Width, Depth, 0.0);
      base1.Transform(this.transformation.Matrix);
      Poly3 base2 = Poly3.CreateShapeRectangular(Width, Depth, Height);
      base2.Transform(this.transformation.Matrix);

      this.measureIntersectionLines.AddRange(base1.GetEdges());
      this.measureIntersectionLines.AddRange(base2.GetEdges());
      if (base1.PointCount == base2.PointCount)
      {
        for (int i = 0; i < base1.PointCount; ++i)
        {
          this.measureIntersectionLines.Add(new Line3(base1.Points[i], base2.Points[i]));
        }
      }
      return true;
    }

    #endregion
  }
}
