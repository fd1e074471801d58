using System;
using System.Linq;
using System.Text;
using Brivelin.CyAEC.Elements;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.MeltaBex;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;
using Brivelin.PrilaZo.Attributes;
using System.Drawing;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.AECPlus.Elements.Beams;
using GarmeZo;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;

namespace Brivelin.AECPlus.Elements
{
  #region BaseNcBeam Class definition

  /// <summary>
  /// Beam element based on an NC beam node. Additional transparent solids can be attached
  /// and are shown with red outlines in the visualization.
  /// </summary>
  [Serializable]
  public class BaseNcBeam : AECNcNodeElement
  {
    #region Members

    /// <summary>
    /// Extra solids drawn transparent with red edges as children of the visualization node. Null
    /// means none are drawn. This field is not copied by the copy constructor shown here.
    /// </summary>
    private SolidCollList transparentSolidList;

    #endregion


    #region Constructors, Destructors      

    public BaseNcBeam(Document doc, BaseNcBeamProperties properties)
      : base(doc, properties, true)
    {
      // Only these two constructors build solid geometry at construction time. The copy,
      // document-only, serialization and flagged constructors do not.
      ConstructSolidGeometry();
    }


    public BaseNcBeam(Document doc, AECNcNodeElementProperties properties)
      : base(doc, properties, true)
    {
      ConstructSolidGeometry();
    }


    public BaseNcBeam(Document doc, BaseNcBeamProperties properties, bool cloneVisuMat)
      : base(doc, properties, cloneVisuMat)
    {
    }


    public BaseNcBeam(Document doc)
      : base(doc, null, true)
    {
    }


    public BaseNcBeam(BaseNcBeam src)
      : base(src)
    {
    }


    public BaseNcBeam(Document doc, Line3 axis, double rotX, BaseNcBeamProperties properties)
      : base(doc, properties, true)
    {
      NcTree tree = new NcTree();
      // The node is created in a fresh NcTree from the axis end points, the properties and rotX.
      Bough = tree.Root.CreateBeamNode(true, properties.Name, axis.p1, axis.p2,
        properties.AxisPosture,
        properties.Width,
        properties.Height,
        rotX,
        1);

      // properties.Name must not be null. The default name is set on BeamProperties after the node
      // has already been created with the empty name.
      if (properties.Name.Length < 1)
      {
        BeamProperties.Name = ResourceHelper.GetString("strBeam");
      }
    }
   
       
    /// <summary>
    /// Creates a beam from a global matrix and an axis length.
    /// </summary>
    /// <param name="doc"></param>
    /// <param name="globalMatrix"></param>
    /// <param name="axisLen"></param>
    /// <param name="properties"></param>
    public BaseNcBeam(Document doc, Matrix34 globalMatrix, double axisLen, BaseNcBeamProperties properties)
      : base(doc, properties, true)
    {
      NcTree tree = new NcTree();
      Bough = tree.Root.CreateBeamNode(true, properties.Name, globalMatrix, properties.AxisPosture, axisLen,
          properties.Width, properties.Height,
          1   // 1 = PIA-axis source
        );
      if (properties.Name.Length < 1)
      {
        BeamProperties.Name = ResourceHelper.GetString("strBeam");
      }
    }    

    /// <summary>
    /// Creates a beam from a global matrix, an axis length and a cross section
    /// </summary>
    /// <param name="doc"></param>
    /// <param name="globalMatrix"></param>
    /// <param name="axisLen"></param>
    /// <param name="crossSection">cross section polygons, the first one is used</param>
    /// <param name="properties"></param>
    public BaseNcBeam(Document doc, Matrix34 globalMatrix, double axisLen, Poly2List crossSection, BaseNcBeamProperties properties)
      : base(doc, properties, true)
    {
      Vector3List csPoints = new Vector3List();
      // The cross-section beam is given its axis end points by mapping 0 and axisLen along the
      // local X axis into global space.
      csPoints.Add(globalMatrix.MultPointX(0));
      int dummy = csPoints.Add(globalMatrix.MultPointX(axisLen));

      // The name is replaced here only when it is empty, as in the other constructors.
      // The node still receives properties.Name.
      if (properties.Name.Length < 1)
      {
        BeamProperties.Name = ResourceHelper.GetString("strBeam");
      }

      NcTree tree = new NcTree();
      // Only the first cross-section polygon is used, so crossSection must hold at least one.
      Bough = tree.Root.CreateBeamNode(true, properties.Name, globalMatrix, axisLen, csPoints,
          crossSection[0],
          1   // 1 = PIA-axis source
      );
    }


    public BaseNcBeam(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
      : base(info, context)
    {
    }

    #endregion


    #region Methods, Properties

    #region Properties

    /// <summary>
    ///  Returns the beam properties.
    /// </summary>
    [AssignableProperty(typeof(ResourceHelper), "strBeamProps", AssignablePropertyType.Embed)]
    public BaseNcBeamProperties BeamProperties
    {
      get { return (objectProps.GetTypedObject(typeof(BaseNcBeamProperties)) as BaseNcBeamProperties); }
    }

    /// <summary>
    /// Returns the drawing type of this beam object.
    /// </summary>
    public override eBeamDrawingType BeamDrawingType
    {
      get { return eBeamDrawingType.eBaseNcBeam; }
    }

    /// <summary>
    /// The cross section height.
    /// </summary>
    public override double CrossSectionHeight
    {
      get { return NcBeamProperties.Height; }
    }

    /// <summary>
    /// The cross section width.
    /// </summary>
    public override double CrossSectionWidth
    {
      get { return NcBeamProperties.Width; }
    }

    /// <summary>
    /// Returns the texture transformation of the beam properties.
    /// </summary>
    public override Transform3D TextureTransform
    {
      get { return BeamProperties.TextureTransform; }
    }

    public SolidCollList TransparentSolidList
    {
      get { return transparentSolidList; }
      set { transparentSolidList = value; }
    }
    #endregion      


    #region Methods

    public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
    {
      base.GetObjectData(info, context);
    }


    /// <summary>
    /// Clones this BaseNcBeam instance.
    /// </summary>
    /// <returns>a clone of this object with a new GUID.</returns>
    public override object Clone()
    {
      // A copy with a new identity. CloneUndo keeps the GUID so an undo can restore the same
      // object.
      return new BaseNcBeam(this) { objectGuid = Guid.NewGuid() };
    }


    /// <summary>
    /// Clones this and preserves the GUID.
    /// </summary>
    /// <returns></returns>
    public override object CloneUndo()
    {
      return new BaseNcBeam(this);
    }


    /// <summary>
    /// Returns the type name of this NcBeam.
    /// </summary>
    /// <returns>
    /// <list type="table">
    /// <listheader>
    /// <term>Return</term>
    /// <description>NcBeam type name</description>
    /// </listheader>
    /// <item>
    /// <term>Long</term>
    /// <description>"Balken" or something like that</description>
    /// </item>
    /// <item>
    /// <term>Default or Short</term>
    /// <description>"Balken"</description>
    /// </item>
    /// </list>
    /// </returns>
    public override string GetTypeName(TypeNameCase nameCase)
    {
      switch (nameCase)
      {
        case TypeNameCase.Long:
          return ResourceHelper.GetString("strBaseNcBeam");
        case TypeNameCase.Standard:
        case TypeNameCase.Short:
        default:
          return ResourceHelper.GetString("strBeam");
      }
    }


    /// <summary>
    /// Checks if the such defined modification can change this object in any way
    /// </summary>
    /// <param name="modification"></param>
    /// <returns></returns>
    public override bool IsMutableBy(Modifications modification)
    {
      if (modification.AnyFlagsSet(Modifications.PropertyAltering))
      {
        return true;
      }

      if (modification.AnyFlagsSet(Modifications.Moving | Modifications.Rotating | Modifications.Scale))
      {
        return true;
      }

      if (modification.AnyFlagsSet(Modifications.PropertyAltering))
      {
        return true;
      }

      if (modification.AnyFlagsSet(Modifications.Copying))
      {
        return true;
      }
      return false;
    }

    /// <summary>
    /// Adds one red line per polygon edge, closing each contour from the last point back to the
    /// first. Faces without contours are skipped.
    /// </summary>
    private void createTransparency(ISceneNode newNode, Solid itsSolid)
    {
      foreach (Poly3Ex poly3 in itsSolid.FacesPolys())
      {
        if (poly3.Contours.Count < 1) { continue; }

        foreach (Poly3 p in poly3.Contours)
        {
          Vector3 vec3 = null;
          for (int k = 0; k < p.Points.Count; k++)
          {
            if (k < p.Points.Count - 1)
            {
              vec3 = p.Points[k + 1];
            }
            else
            {
              vec3 = p.Points[0];
            }

            ColoredLine3 newLine = new ColoredLine3();
            newLine.Color = new Color4(Color.Red);
            // Coordinates are copied into the line's own points, so later edits to the solid's
            // polygons do not move the outline.
            newLine.Line.p1.CopyValuesFrom(p.Points[k]);
            newLine.Line.p2.CopyValuesFrom(vec3);
            newLine.ParentNode = newNode;
            int dummy = newNode.Lines3D.Add(newLine);            
          }        
        }

      }
    }

    public override ISceneNode GetVisualizationObject()
    {
      ISceneNode sn = base.GetVisualizationObject();
      // Builds the base node first, then returns the visualizationObject member rather than the
      // local sn.
      if(transparentSolidList == null) { return visualizationObject; }
      
      foreach(Solid aSolid in transparentSolidList)
      {
        ISceneNode newNode = aSolid.VisualizationObject(VisualizationMaterials);
        newNode.Transparent = true;

        createTransparency(newNode, aSolid);

        // Each transparent solid becomes a child node on every call. Whether repeated calls add
        // duplicates depends on whether the base rebuilds visualizationObject.
        int dummy = visualizationObject.AddChild(newNode);
      }

      return visualizationObject;
    }

    public override bool PrepareForCopying(bool notifyDereferencedObjects, BaseObjectCollList origs, BaseObjectCollList copies)
    {
      return base.PrepareForCopying(notifyDereferencedObjects, origs, copies);
    }

    //-------------------------------------------------------------
    public override bool PrepareForPasting(Document document, BFoil foil, BaseObjectCollList copyObjects, BaseObjectCollList pasteObjects)
    {
      return base.PrepareForPasting(document, foil, copyObjects, pasteObjects);
    }

    #endregion Methods

    #endregion Methods, Properties

  }

  #endregion BaseNcBeam Class definition

}
