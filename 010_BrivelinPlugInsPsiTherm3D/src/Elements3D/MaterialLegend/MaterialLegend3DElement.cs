/*
 * Draws a material legend for the active Psi detail into 2D plot views. The legend is a box
 * centred on the element's transformation origin, and its sizes come from the attached
 * MaterialLegend3DProperties. Insert2DRep checks the view-specific mode and then calls DrawLegend.
 * DrawLegend lays out two header rows through DrawColumnHeaders, then writes one row per material,
 * reusing the returned x positions so each value sits under its header. GetLegendWidth feeds both
 * the drawing and GetBoxPoly3, whose rectangle becomes the outline from GetPoly2D and the source
 * of the toggle offsets. Nothing is drawn in 3D.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;

using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Drawing;
using Brivelin.PlugIns.PsiTherm3D.Utils;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.MaterialLegend
{

  /// <summary>
  /// The element declares no fields of its own: its settings sit in the inherited Properties
  /// collection and are read back through MaterialLegend3DProps, and its position is the origin of
  /// the transformation matrix.
  /// </summary>
  [Serializable]
  public class MaterialLegend3DElement : AECElement, IToggleOffsetProvider, IPsiTherm3DElement, IPsiTherm3DPlotElement
  {
    #region Construction/Destruction

    public MaterialLegend3DElement(Document doc, MaterialLegend3DProperties properties)
      : base(doc)
    {
      DrawingPriority = DrawingPrio.CYELEMENT;

      // Stores a clone of the passed properties rather than the instance the caller holds.
      Properties.Add(properties.Clone() as MaterialLegend3DProperties);
    }

    public MaterialLegend3DElement(MaterialLegend3DElement source)
      : base(source)
    {
    }

    protected MaterialLegend3DElement(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
    }
    #endregion

    public Vector3 Position
    {
      get
      {
        return this.transformation.Matrix.Origin;
      }
    }

    /// <summary>
    /// Returns the same value as Position; the layout code below uses this private name.
    /// </summary>
    private Vector3 Pos
    {
      get
      {
        return this.transformation.Matrix.Origin;
      }
    }

    #region BaseObject overrides

    public override object Clone()
    {
      // Unlike CloneUndo, which returns the copy as built, Clone gives the copy a new object guid.
      MaterialLegend3DElement clone = new MaterialLegend3DElement(this);

      // the cloned object should have different guids
      clone.objectGuid = Guid.NewGuid();

      return clone;
    }

    /// <summary>
    /// Adds one offset per corner, from that corner to the box centre; the centre is the midpoint
    /// of the diagonal topLeft/bottomRight. Example: a box of half width 9 and half height 5 at the
    /// origin yields (9,-5), (9,5), (-9,5), (-9,-5). If properties are missing the box has no
    /// points, nothing is added, and the method still returns true.
    /// </summary>
    public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
    {
      Poly3 poly3 = GetBoxPoly3();
      if (poly3 != null)
      {
        if (poly3.Points.Count == 4)
        {
          Vector3 p1 = poly3.Points[0];
          Vector3 p2 = poly3.Points[1];
          Vector3 p3 = poly3.Points[2];
          Vector3 p4 = poly3.Points[3];

          Vector3 center = 0.5 * (p1 + p3);

          int index1 = toggleOffsets.Add(center - p1);
          int index2 = toggleOffsets.Add(center - p2);
          int index3 = toggleOffsets.Add(center - p3);
          int index4 = toggleOffsets.Add(center - p4);
        }
      }

      return true;
    }

    /// <summary>
    /// Builds the legend outline around Pos at z = 0, in the order topLeft, bottomLeft,
    /// bottomRight, topRight. Example: Pos (0,0), legend width 18 and Height 10 give x from -9 to 9
    /// and y from -5 to 5. If no properties are attached, the returned Poly3 is empty.
    /// </summary>
    public Poly3 GetBoxPoly3()
    {
      Poly3 poly = new Poly3();
      MaterialLegend3DProperties props = MaterialLegend3DProps;
      if (props != null)
      {
        // Coords for legend box
        double width = GetLegendWidth() * 0.5;
        double height = props.Height * 0.5;

        Vector3 topLeft = new Vector3(Pos.x - width, Pos.y + height, 0);
        Vector3 bottomLeft = new Vector3(Pos.x - width, Pos.y - height, 0);
        Vector3 bottomRight = new Vector3(Pos.x + width, Pos.y - height, 0);
        Vector3 topRight = new Vector3(Pos.x + width, Pos.y + height, 0);

        int id1 = poly.Points.Add(topLeft);
        int id2 = poly.Points.Add(bottomLeft);
        int id3 = poly.Points.Add(bottomRight);
        int id4 = poly.Points.Add(topRight);
      }

      return poly;
    }

    public override void TransformToggleOffset(Vector3 toggleOffset)
    {
      base.TransformToggleOffset(toggleOffset);
    }

    /// <summary>
    /// Rejects changes that come from a plugin or from undo/redo; every other modification is
    /// allowed.
    /// </summary>
    public override bool IsMutableBy(Modifications modification)
    {
      if (FlagSet.AnyFlagsSet(modification,
          Modifications.IS_BY_PLUGIN | Modifications.FROM_UNDO_REDO | Modifications.UNDO_REDO))
      {
        return false;
      }

      return true;
    }

    public override void UpdateModified(BaseObjectEventArgs eventArgs)
    {
      // nothing to update
    }

    protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
    {
      base.OnBaseObjectNotification(eventArgs);
    }

    /// <summary>
    /// After the base move, only x and y of the origin are shifted, so z stays where it was.
    /// </summary>
    public override void Move(Vector3 translation, bool createUndoEntry)
    {
      base.Move(translation, createUndoEntry);

      Pos.x += translation.x;
      Pos.y += translation.y;
    }

    public override void Transform(Matrix4 matrix, bool createUndoEntry)
    {
    }
    #endregion

    #region 2D Drawing

    /// <summary>
    /// The layout origin is the left edge of the box, one ColumnHeaderSize below its top. Nothing
    /// is drawn when there is no active Psi detail, when no plot element is found for this foil, or
    /// when the plot turns the material legend off.
    /// </summary>
    private void DrawLegend(ViewMan2D viewMan)
    {
      MaterialLegend3DProperties props = MaterialLegend3DProps;

      // Coords for legend box
      double width = this.GetLegendWidth() * 0.5;

      Vector2 origin = new Vector2(this.Pos.x - width, Pos.y + props.Height * 0.5 - props.ColumnHeaderSize);

      PsiDetail3DElement psiDetail = PsiTherm3D.GetActivePsiDetail3DElement();
      Plot2DElement plotElement = Plot2DElement.GetPlotData2DFromFoil(this.Foil);
      if (psiDetail == null || null == plotElement)
      {
        return;
      }

      if (plotElement.Plot2DProps.DrawMaterialLegend)
      {
        // The headers are drawn before the materials are looked up, so they appear even when the
        // material list is empty. The returned array holds the right-aligned x of the three value
        // columns.
        double[] columnsXPos = this.DrawColumnHeaders(viewMan, props, origin);

        List<Printout.MaterialItem> mats = ToolMaterialLegend.FindMaterials(psiDetail);
        if (mats == null || mats.Count < 1)
        {
          return;
        }

        mats.Sort(PsiTherm3DUtils.CompareMaterialItemByNameIgnoreCase);

        // ColumnHeaderSize / 2 * 2.0 equals ColumnHeaderSize, so the first row starts two header
        // heights below the top, under both header rows. Example: top 5 and header size 1 give 3.
        double verticalPos = origin.y - (props.ColumnHeaderSize / 2 * 2.0);
        V2DObjectList objectList = new V2DObjectList();

        // Uses the same third of LambdaColWidth as DrawColumnHeaders, so each value fits the cell
        // width of its header.
        double columnWidth = props.LambdaColWidth / 3.0;
        double lineheightoffset = props.TextSize * 0.2; //Vertikaler Abstand

        // Each row has a filled square TextSize wide at the left edge, the name starting 2 *
        // TextSize from that edge, and three right-aligned values at the header x positions.
        for (int i = 0; i < mats.Count; i++)
        {
          // Define vertices
          double yBottom = verticalPos - props.TextSize;
          Vector2 p1 = new Vector2(origin.x, verticalPos);
          Vector2 p2 = new Vector2(origin.x + props.TextSize, verticalPos);
          Vector2 p3 = new Vector2(origin.x + props.TextSize, yBottom);
          Vector2 p4 = new Vector2(origin.x, yBottom);

          // Define poly
          Poly2 polygonPolyMat = new Poly2();
          int polyID1 = polygonPolyMat.Points.Add(p1);
          int polyID2 = polygonPolyMat.Points.Add(p2);
          int polyID3 = polygonPolyMat.Points.Add(p3);
          int polyID4 = polygonPolyMat.Points.Add(p4);
          polygonPolyMat.Closed = true;

          // Falls back to black when the material's brush is not a SolidBrush.
          SolidBrush sb = mats[i].GetBrush() as SolidBrush;
          Color colMatPic = Color.Black;
          if (sb != null)
          {
            colMatPic = sb.Color;
          }

          // Graphic/Line?Fill
          LineProperties linePoly = new LineProperties();
          linePoly.LineColor = Color.Empty;
          linePoly.LineStyle = LineStyle.NONE;
          linePoly.FillProperties = new FillProperties();
          linePoly.FillProperties.FillColor = colMatPic;
          linePoly.FillProperties.FillStyle = FillStyle.SOLID;
          V2DPolygon polyMatPic = new V2DPolygon(polygonPolyMat, linePoly.FillProperties, linePoly,
          V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.NONE | V2DObjectBehaviorFlags.USER_SELECTABLE |
          V2DObjectBehaviorFlags.DELETABLE_BY_USER);
          // The swatches are collected and inserted together after the loop, while each text is
          // inserted into the view as soon as it is created.
          int polyMatPicID = objectList.Add(polyMatPic);

          // Centres the text vertically on the swatch, half a TextSize below the row top.
          double yCentered = p1.y - props.TextSize * 0.5;

          string matName = PsiTherm3DUtils.CutNameAfterHyphon(mats[i].Name, 80);

          TextProperties matNameML = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.TextSize, matName, HAlignment.LEFT);
          PsiTherm3DUtils.InsertTextObj(this, viewMan, matNameML, new Vector3(origin.x + props.TextSize * 2.0, yCentered, 0), props.TextSize, props.MaterialColumnWidth);

          TextProperties lambX = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.TextSize, string.Format(A.CLL.L(48530), mats[i].LambdaX), HAlignment.RIGHT);
          PsiTherm3DUtils.InsertTextObj(this, viewMan, lambX, new Vector3(columnsXPos[0], yCentered, 0), props.TextSize, columnWidth);

          TextProperties lambY = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.TextSize, string.Format(A.CLL.L(48530), mats[i].LambdaY), HAlignment.RIGHT);
          PsiTherm3DUtils.InsertTextObj(this, viewMan, lambY, new Vector3(columnsXPos[1], yCentered, 0), props.TextSize, columnWidth);

          TextProperties lambZ = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.TextSize, string.Format(A.CLL.L(48530), mats[i].LambdaZ), HAlignment.RIGHT);
          PsiTherm3DUtils.InsertTextObj(this, viewMan, lambZ, new Vector3(columnsXPos[2], yCentered, 0), props.TextSize, columnWidth);

          // Rows step down by 1.2 * TextSize, leaving a gap of 0.2 * TextSize. Example: with
          // TextSize 1 and a start of 3, rows begin at 3, 1.8 and 0.6.
          verticalPos = verticalPos - (props.TextSize + lineheightoffset);
        }

        viewMan.InsertV2DObjectList(this, objectList);
      }
    }

    /// <summary>
    /// Header text starts 2 * TextSize right of the passed left edge. Row one holds the material
    /// caption and a caption centred over the lambda area; row two sits one ColumnHeaderSize lower
    /// and holds the three lambda captions. Example: left edge -9, TextSize 1, MaterialColumnWidth
    /// 10 and LambdaColWidth 6 put the centred caption at 6 and the lambda columns at 5, 7 and 9.
    /// The last of these is the right edge of the box.
    /// </summary>
    private double[] DrawColumnHeaders(ViewMan2D viewMan, MaterialLegend3DProperties props, Vector2 position)
    {
      double[] columnPositions = new double[3];

      double lambdaColumnWidth = props.LambdaColWidth;
      double columnWidth = props.LambdaColWidth / 3.0;
      Vector2 origin = new Vector2(position.x + (props.TextSize + props.TextSize), position.y + props.ColumnHeaderSize * 0.5);

      double columnXOffset = origin.x;
      double rowYOffset = origin.y;

      TextProperties matCol = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.ColumnHeaderSize, ResourceHelper.GetString(A.CLL.L(22680)), HAlignment.LEFT);
      PsiTherm3DUtils.InsertTextObj(this, viewMan, matCol, new Vector3(columnXOffset, rowYOffset, 0), props.ColumnHeaderSize, props.MaterialColumnWidth);

      TextProperties wratio = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.ColumnHeaderSize, ResourceHelper.GetString(A.CLL.L(22703)), HAlignment.CENTER);
      columnXOffset = columnXOffset + props.MaterialColumnWidth + lambdaColumnWidth * 0.5;
      PsiTherm3DUtils.InsertTextObj(this, viewMan, wratio, new Vector3(columnXOffset, rowYOffset, 0), props.ColumnHeaderSize, lambdaColumnWidth);

      TextProperties emptyTextE = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.ColumnHeaderSize, string.Empty, HAlignment.LEFT);
      // Writes an empty cell under the material caption in the second header row.
      rowYOffset = rowYOffset - props.ColumnHeaderSize;
      PsiTherm3DUtils.InsertTextObj(this, viewMan, emptyTextE, new Vector3(origin.x, rowYOffset, 0), props.ColumnHeaderSize, props.MaterialColumnWidth);

      TextProperties lambdaX = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.ColumnHeaderSize, A.CLL.L(48543), HAlignment.RIGHT);
      columnXOffset = origin.x + props.MaterialColumnWidth + columnWidth;
      PsiTherm3DUtils.InsertTextObj(this, viewMan, lambdaX, new Vector3(columnXOffset, rowYOffset, 0), props.ColumnHeaderSize, columnWidth);
      columnPositions[0] = columnXOffset;

      TextProperties lambdaY = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.ColumnHeaderSize, A.CLL.L(48546), HAlignment.RIGHT);
      columnXOffset = columnXOffset + columnWidth;
      PsiTherm3DUtils.InsertTextObj(this, viewMan, lambdaY, new Vector3(columnXOffset, rowYOffset, 0), props.ColumnHeaderSize, columnWidth);
      columnPositions[1] = columnXOffset;

      TextProperties lambdaZ = PsiTherm3DUtils.CreateTextProperty<MaterialLegend3DElement>(props.ColumnHeaderSize, A.CLL.L(48549), HAlignment.RIGHT);
      columnXOffset = columnXOffset + columnWidth;
      PsiTherm3DUtils.InsertTextObj(this, viewMan, lambdaZ, new Vector3(columnXOffset, rowYOffset, 0), props.ColumnHeaderSize, columnWidth);
      columnPositions[2] = columnXOffset;

      return columnPositions;
    }

    /// <summary>
    /// Adds room for the swatch and its gap (2 * TextSize) to both column widths. Example: TextSize
    /// 1, material 10 and lambda 6 give 18.
    /// </summary>
    private double GetLegendWidth()
    {
      MaterialLegend3DProperties props = this.MaterialLegend3DProps;

      return props.TextSize * 2 + props.MaterialColumnWidth + props.LambdaColWidth;
    }
    #endregion

    #region Insert 2D/3D
    /// <summary>
    /// The legend is drawn only when the element's IsViewSpecific matches the view's
    /// PrefersViewSpecific. Any exception is logged with its stack trace and goes no further.
    /// </summary>
    public override void Insert2DRep(ViewMan2D viewMan)
    {
      try
      {
        base.Insert2DRep(viewMan);

        // Return if special conditions are not fullfilled
        if (viewMan.PrefersViewSpecific && !this.IsViewSpecific)
        {
          return;
        }
        if (!viewMan.PrefersViewSpecific && this.IsViewSpecific)
        {
          return;
        }

        DrawLegend(viewMan);
      }
      catch (Exception e)
      {
        Logging.Log(this, e.StackTrace, LoggingType.ERROR);
      }
    }

    public override void Insert3DRep(ViewMan3D viewMan)
    {
    }
    #endregion

    #region Whatever

    /// <summary>
    /// Returns the closed legend box. An empty Poly2 is returned when viewMan is null or building
    /// the box throws.
    /// </summary>
    public override Poly2 GetPoly2D(ViewMan2D viewMan)
    {
      Poly2 poly = new Poly2();

      try
      {
        if (viewMan != null)
        {
          poly = new Poly2(this.GetBoxPoly3());
          poly.Closed = true;
        }
      }
      catch (Exception)
      {
      }

      return poly;
    }

    /// <summary>
    /// Returns a copy built by the copy constructor, without the new guid that Clone assigns.
    /// </summary>
    public override object CloneUndo()
    {
      return new MaterialLegend3DElement(this);
    }

    /// <summary>
    /// Returns null when there is no page dialog. Otherwise it sets the dialog title, adds the
    /// pages, and selects update-and-bind event handling.
    /// </summary>
    public override IList PreparePageDialog(CyDialogPageArgs args)
    {
      if (args.PageDialog == null)
      {
        return null;
      }

      args.PageDialog.Text = ResourceHelper.GetString(A.CLL.L(6477));
      IList dialogPages = this.AddDialogPages(args);

      args.PageDialog.DataEventHandling = PageEventHandlingType.UPDATE_DIALOG | PageEventHandlingType.SC_BIND;

      return dialogPages;
    }
    #endregion

    #region ISerializable Members

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      // Sets the version to 1 before the base class serializes the object.
      this.ObjectVersion = 1;

      // Called when the object is serialized.
      // Allows one to add additional information to be serialized.
      base.GetObjectData(info, context);
    }
    #endregion

    #region IPsiTherm3DElement Members

    public bool IsPartOfPsiTherm
    {
      get
      {
        return true;
      }
    }
    #endregion

    #region IPlotElement Members

    public bool IsPlotElement
    {
      get
      {
        return true;
      }
    }
    #endregion

    public override bool SaveToSymbolFile
    {
      get
      {
        return false;
      }
    }

    public override void OnReconstructReferences()
    {
      base.OnReconstructReferences();
    }

    #region Statics

    /// <summary>
    /// Returns the first MaterialLegend3DElement in the list; the result is null for a null list or
    /// when the list has none.
    /// </summary>
    public static MaterialLegend3DElement Find(BaseObjectCollList list)
    {
      if (list == null)
      {
        return null;
      }

      MaterialLegend3DElement element = null;
      foreach (BaseObject baseObject in list)
      {
        element = baseObject as MaterialLegend3DElement;
        if (element != null)
        {
          break;
        }
      }

      return element;
    }

    /// <summary>
    /// Any exception, including one caused by a null foil, yields null.
    /// </summary>
    public static MaterialLegend3DElement Find(BFoil foil)
    {
      try
      {
        return Find(foil.BaseObjectList);
      }
      catch
      {
        return null;
      }
    }
    #endregion


    /// <summary>
    /// Returns the first MaterialLegend3DProperties in Properties, or null when none is attached.
    /// </summary>
    public MaterialLegend3DProperties MaterialLegend3DProps
    {
      get
      {
        foreach (object obj in this.Properties)
        {
          if (obj is MaterialLegend3DProperties)
          {
            return obj as MaterialLegend3DProperties;
          }
        }

        return null;
      }
    }
  }
}
