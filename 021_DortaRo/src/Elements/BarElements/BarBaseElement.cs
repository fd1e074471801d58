/*
 * Defines a bar element whose beam geometry sits in an NcNode beam node, built from an axis line,
 * a placement matrix or a 2D cross-section, while its dimensions and texture transform are read
 * back from the BarBaseProperties attached to the object. The constructors that take only
 * properties build the solid geometry at once; the copy, serialization and document-only
 * constructors leave that to the base class. When a transparent solid list is set,
 * GetVisualizationObject adds each of those solids as a transparent child scene node outlined with
 * red contour lines. Type names come from one localized resource string for every case.
 */
using System;
using System.Text;
using DortaRo;
using DortaRo.Elements.BarElements;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Solids;
using Brivelin.AECPlus;
using Brivelin.CyAEC.Elements;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using System.Drawing;
using System.Drawing.Drawing2D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid.Collections;
using Brivelin.CyCore.Collections;


namespace DortaRo.Elements.BarElements
{
  [Serializable]
  /// <summary>
  /// Summary description for BarBaseElement.
  /// </summary>
  public class BarBaseElement : BarNcBaseElement
  {
    /// <summary>
    /// Extra solids shown transparently on top of the normal visualization; while it is null
    /// nothing extra is added. It is assigned from outside through TransparentSolidList.
    /// </summary>
    SolidCollList transparentSolidList;

    #region construction
    /// <summary>
    /// Builds the element from properties and generates its solid geometry immediately;
    /// BarNcBaseProperties uses it with a null document to make its preview element.
    /// </summary>
    public BarBaseElement(Document doc, BarBaseProperties properties)
      : base(doc, properties, true)
    {
      ConstructSolidGeometry();
    }

    public BarBaseElement(Document doc, BarNcBaseProperties properties)
      : base(doc, properties, true)
    {
      ConstructSolidGeometry();
    }

    /// <summary>
    /// Unlike the two constructors above, this one does not call ConstructSolidGeometry and lets
    /// the caller choose whether visualization materials are cloned.
    /// </summary>
    public BarBaseElement(Document doc, BarBaseProperties properties, bool cloneVisuMat)
      : base(doc, properties, cloneVisuMat)
    {
    }

    /// <summary>
    /// Passes null properties to the base, so BarProperties has nothing typed to return until
    /// properties are attached.
    /// </summary>
    public BarBaseElement(Document doc) : base(doc, null, true)
		{
		}

    public BarBaseElement(BarBaseElement src)
      : base(src)
    {
    }

    /// <summary>
    /// Creates a fresh beam node from axis.p1 to axis.p2, sized by the properties' width and height
    /// and rotated by rotX about the axis.
    /// </summary>
    public BarBaseElement(Document doc, Line3 axis, double rotX, BarBaseProperties properties) : base(doc, properties, true)
    {
      this.Bough = new NcTree().Root.CreateBeamNode(true, properties.Name, axis.p1, axis.p2, properties.AxisPosture, properties.Width, properties.Height, rotX, 0x1);

      // An empty name in the given properties is replaced with the localized default bar name,
      // written through BarProperties.
      if (properties.Name.Length < 1)
        BarProperties.Name = ResourceHelper.GetString("Barelement");
    }

    public BarBaseElement(Document doc, Matrix34 globalMatrix, double axisLen, BarBaseProperties properties)
      : base(doc, properties, true)
    {
      this.Bough = new NcTree().Root.CreateBeamNode(true, properties.Name, globalMatrix, properties.AxisPosture, axisLen, properties.Width, properties.Height, 0x1);

      if (properties.Name.Length < 1)
        BarProperties.Name = ResourceHelper.GetString("Barelement");

    }

    /// <summary>
    /// Builds a beam by sweeping the first polygon of crossSection along the local x axis of
    /// globalMatrix for axisLen; crossSection must hold at least one polygon.
    /// </summary>
    public BarBaseElement(Document doc, Matrix34 globalMatrix, double axisLen, Poly2List crossSection, BarBaseProperties properties)
      : base(doc, properties, true)
    {

      // Two axis vertices, both transformed by globalMatrix into global coordinates; their indices
      // in the list are kept in start and end.
      Vector3List vertices = new Vector3List();
      int start = vertices.Add(globalMatrix.MultPointX(0));	// 1 vertex for start pos (x-min in local axis)
      int end = vertices.Add(globalMatrix.MultPointX(axisLen));	// 1 vertex for end pos (x-max in local axis)


      // Sets the default bar name unconditionally, whereas the other geometry constructors do so
      // only when the given name is empty.
      BarProperties.Name = ResourceHelper.GetString("Barelement");
      this.Bough = new NcTree().Root.CreateBeamNode(true, properties.Name,
        globalMatrix, axisLen, vertices, crossSection[0], 0x1);
    }

    public BarBaseElement(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
    }

    #endregion construction

    /// <summary>
    /// Typed view of the attached properties; it is null when no BarBaseProperties is attached, and
    /// the dimension and texture properties below then dereference null.
    /// </summary>
    public BarBaseProperties BarProperties
    {
      get { return this.objectProps.GetTypedObject(typeof(BarBaseProperties)) as BarBaseProperties; }
    }

    public override double CrossSectionHeight
    {
      get
      {
        return BarProperties.Height;
      }
    }

    public override double CrossSectionWidth
    {
      get
      {
        return BarProperties.Width;
      }
    }

    public override Transform3D TextureTransform
    {
      get
      {
        return this.BarProperties.TextureTransform;
      }
    }

    public SolidCollList TransparentSolidList
    {
      get { return this.transparentSolidList; }
      set { this.transparentSolidList = value; }
    }

    #region Serialization
    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
    }
    #endregion Serialization

    #region ICloneable Members
    /// <summary>
    /// A clone gets a new GUID so it counts as a separate object, whereas CloneUndo keeps the
    /// original GUID.
    /// </summary>
    public override object Clone()
    {
      BarBaseElement obj = new BarBaseElement(this);
      obj.objectGuid = Guid.NewGuid();

      return obj;
    }
    #endregion

    public override object CloneUndo()
    {
      return new BarBaseElement(this);
    }

    /// <summary>
    /// Every listed case and any other value return the same localized string.
    /// </summary>
    public override string GetTypeName(TypeNameCase nameCase)
    {
      switch (nameCase)
      {
        case TypeNameCase.LowerCase:
          {
            return ResourceHelper.GetString("Barelement");
          }

        case TypeNameCase.UpperFirstCase:
          {
            return ResourceHelper.GetString("Barelement");
          }
        case TypeNameCase.UpperCase:
          {
            return ResourceHelper.GetString("Barelement");
          }
      }
      return ResourceHelper.GetString("Barelement");
    }

    /// <summary>
    /// Accepts transform, move, rotate, property assignment, copy, delete and CHOOSING
    /// modifications; any other flag combination is refused.
    /// </summary>
    public override bool IsMutableBy(Modifications modification)
    {
      if (FlagSet.AnyFlagsSet(modification, Modifications.Transform))
      {
        return true;
      }

      if (FlagSet.AnyFlagsSet(modification, (Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ) | (Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ) | Modifications.Transform | Modifications.Transform))
      {
        return true;
      }

      if (FlagSet.AnyFlagsSet(modification, Modifications.AssignProperties | Modifications.AssignProperties | Modifications.Copy | Modifications.Delete))
      {
        return true;
      }

      if (FlagSet.AnyFlagsSet(modification, Modifications.CHOOSING))
      {
        return true;
      }

      return false;
    }

    #region 2D Representation of 3D Element
    public override void Insert2DRep(ViewMan2D viewMan)
    {
      base.Insert2DRep(viewMan);
    }

    /// <summary>
    /// Walks every contour of every face polygon and adds one red line per edge, closing each
    /// contour by joining its last point to the first; a contour A, B, C yields A-B, B-C and C-A.
    /// </summary>
    private void AddContourLines(ISceneNode sceneNode, Solid solid)
    {
      foreach (Poly3Ex face in solid.FacesPolys())
      {
        if (face.Contours.Count >= 1)
        {
          foreach (Poly3 poly in face.Contours)
          {
            for (int i = 0; i < poly.Points.Count; i++)
            {
              Vector3 point = null;
              if (i < poly.Points.Count - 1)
              {
                point = poly.Points[i + 1];
              }
              else
              {
                point = poly.Points[0];
              }

              ColoredLine3 d = new ColoredLine3();
              d.Color = new Color4(System.Drawing.Color.Red);
              // Coordinates are copied into the line's own points instead of sharing the polygon's
              // vectors.
              d.Line.p1.CopyValuesFrom(poly.Points[i]);
              d.Line.p2.CopyValuesFrom(point);
              d.ParentNode = sceneNode;
              sceneNode.Lines3D.Add(d);
            }
          }
        }
      }
    }

    /// <summary>
    /// Builds the base visualization first, then appends each transparent solid as a child of the
    /// visualizationObject field and returns that field.
    /// </summary>
    public override ISceneNode GetVisualizationObject()
    {
      ISceneNode sceneNode2 = base.GetVisualizationObject();

      if (transparentSolidList != null)
      {
        foreach (Solid current in transparentSolidList)
        {
          ISceneNode sceneNode = current.VisualizationObject(base.VisualizationMaterials);
          sceneNode.Transparent = true;

          this.AddContourLines(sceneNode, current);
          visualizationObject.AddChild(sceneNode);
        }
      }

      return visualizationObject;
    }

    #endregion 2D Representation of 3D Element

    #region Execute
    public override bool PrepareForCopying(bool notifyDereferencedObjects, BaseObjectCollList origs, BaseObjectCollList copies)
    {

      return base.PrepareForCopying(notifyDereferencedObjects, origs, copies);
    }

    public override bool PrepareForPasting(Document document, BFoil foil, BaseObjectCollList copyObjects, BaseObjectCollList pasteObjects)
    {

      return base.PrepareForPasting(document, foil, copyObjects, pasteObjects);
    }
    #endregion Execute

  }
}
