/*
 * Represents a steel girder whose geometry comes from an NC beam node (Bough) with a cross section
 * looked up from the girder's series and size. ConstructSolidGeometry rebuilds the element's
 * solids. It clears the old ones and takes externally supplied result solids if there are any.
 * Otherwise it makes sure the node sits in an NC tree, refreshes the cross section through
 * ChangeCrossSection, stores width, height and material on the node and lets the tree create the
 * solids. ChangeCrossSection also writes the section's width and height into the steel properties,
 * and the cross-section dimension properties read them back from there. Notifications from linked
 * joints either add a reference or re-insert the jointed elements into the view managers while the
 * views are disabled.
 */
using System;
using System.Collections;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Text;
using Brivelin.AECPlus.SteelWork;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CySolid;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.Elements.Beams
{
  [Serializable]
  public class BaseSteelGirder : AECNcNodeElement
  {
    #region CTORS
    public BaseSteelGirder(Document doc, BaseSteelGirderProperties properties) : base(doc, properties, true) {}

    /// <summary>
    /// Constructor für die Preview im Dialog
    /// </summary>
    public BaseSteelGirder(Document doc, Matrix34 globalMatrix, double axisLen, BaseSteelGirderProperties properties)
      : base(doc, properties, true)
    {
      // The beam axis is given as two points taken from the matrix by MultPointX at 0 and at
      // axisLen.
      Vector3List verts = new Vector3List();
      verts.Add(globalMatrix.MultPointX(0.0));
      verts.Add(globalMatrix.MultPointX(axisLen));

      NcTree tree = new NcTree();

      // Only the first polygon of the returned list becomes the beam's cross section; a null list
      // stops construction with an exception.
      Poly2List sectionList = SectionalGirder.CreateSectionalPoly(properties.Series, properties.Size, 6);
      if (sectionList == null)
      {
        throw new BaseArgumentNullException("Arg is Null0032");
      }

      // The node is created in a tree built just for this preview, named after the properties.
      this.Bough = tree.Root.CreateBeamNode(true, properties.Name, globalMatrix, axisLen, verts, sectionList[0], 1);
    }

    public BaseSteelGirder(BaseSteelGirder src)
      : base(src) {}

    public BaseSteelGirder(SerializationInfo info, StreamingContext context) : base(info, context) {}

    #endregion

    #region autom properties

    /// <summary>
    /// Returns null when the property set holds no BaseSteelGirderProperties. The dimension and
    /// texture properties below dereference it directly, so they require it to be present.
    /// </summary>
    public BaseSteelGirderProperties SteelProperties
    {
      get
      {
        return this.objectProps.GetTypedObject(typeof(BaseSteelGirderProperties)) as BaseSteelGirderProperties;
      }
    }

    #endregion

    #region Properties

    public override eBeamDrawingType BeamDrawingType
    {
      get
      {
        return eBeamDrawingType.eBaseSteelGirder;
      }
    }

    /// <summary>
    /// Holds the height last stored in the steel properties, which ChangeCrossSection sets from the
    /// section's bounding box.
    /// </summary>
    public override double CrossSectionHeight
    {
      get
      {
        return this.SteelProperties.Height;
      }
    }

    public override double CrossSectionWidth
    {
      get
      {
        return this.SteelProperties.Width;
      }
    }

    public override Transform3D TextureTransform
    {
      get
      {
        return SteelProperties.TextureTransform;
      }
    }

    #endregion

    #region implementation of ISerializable

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
    }

    #endregion

    #region notify related

    /// <summary>
    /// Returns true as soon as any object-altering, notification-fired, assign-properties,
    /// transform or property-altering flag is present in the modification; any other combination
    /// gives false.
    /// </summary>
    public override bool IsMutableBy(Modifications modification)
    {
      if (FlagSet.AnyFlagsSet(modification, Modifications.ObjectAltering))
      {
        return true;
      }
      if (FlagSet.AnyFlagsSet(modification, Modifications.eNotificationFired))
      {
        return true;
      }
      if (FlagSet.AnyFlagsSet(modification, (Modifications.AssignProperties | Modifications.ObjectAltering | Modifications.Transform)))
      {
        return true;
      }
      if (FlagSet.AnyFlagsSet(modification, (Modifications.PropertyAltering)))
      {
        return true;
      }

      return false;
    }

    /// <summary>
    /// The base handler always runs first. Further handling happens only when the sender is a
    /// joint. A link event registers a reference to that joint; modify and mutate events refresh
    /// the jointed elements in the views.
    /// </summary>
    protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
    {
      bool vmdeactivate = false;
      try
      {
        base.OnBaseObjectNotification(eventArgs);
        BaseNcJoint jnt = eventArgs.Sender as BaseNcJoint;
        if (jnt != null)
        {
          switch (eventArgs.Description)
          {
            case BaseObjectEventDescription.eInvalidate:
              break;
            case BaseObjectEventDescription.eObjectDependentChanged:
              break;
            case BaseObjectEventDescription.eRelease:
              break;
            case BaseObjectEventDescription.eUnlink:
              break;
            case BaseObjectEventDescription.eLink:
              base.AddReferenceTo(jnt);
              break;
            case BaseObjectEventDescription.eModify:
            case BaseObjectEventDescription.eMutate:
              // vmdeactivate records what the disable call returned. The finally block re-enables
              // the views only when that value is true, and it does so even if the loop below
              // throws.
              vmdeactivate = Document.DisableAllViewMans(ViewManEnableToggleFlags.None);
              foreach (AECElement elem in jnt.GetJointedElements())
              {
                // Only elements the joint reports as clipped are removed from the view managers
                // and then inserted again, in that order.
                if (jnt.OnClipElement(elem))
                {
                  Document.ViewManRemove(elem, true);
                  Document.ViewManInsert(elem, true);
                }
              }

              break;
          }

        }
      }
      catch
      {
      }
      finally
      {
        if (vmdeactivate)
        {
          Document.EnableAllViewMans(true);
        }
      }
      return;
    }

    /// <summary>
    /// The base reconstruction step runs before the solids are rebuilt from the node.
    /// </summary>
    public override void OnReconstructSolidGeometry()
    {
      base.OnReconstructSolidGeometry();
      this.ConstructSolidGeometry();
    }

    #endregion

    #region altes Zeugs

    /// <summary>
    /// Acts only when the node's first solid is a poly-along-spline sweep. The bounding box of the
    /// first section polygon sets the stored dimensions: a box 0.2 wide and 0.4 high gives Width
    /// 0.2 and Height 0.4. The sweep's cross polygon is then replaced. Exceptions are logged with
    /// their stack trace.
    /// </summary>
    public void ChangeCrossSection()
    {
      try
      {
        SolidPolyAlongSpline spas = Bough.Solids[0] as SolidPolyAlongSpline;
        if (spas != null)
        {
          Poly2List wandelFlaechen = SectionalGirder.CreateSectionalPoly(SteelProperties.Series, SteelProperties.Size, 6);
          BBox2 bb2 = wandelFlaechen[0].GetBBox();
          SteelProperties.Width = bb2.Width;
          SteelProperties.Height = bb2.Height;
          spas.SetCrossPolyKoords(wandelFlaechen[0]);
        }
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }


    /// <summary>
    /// Anwenden der Daten auf ein NicObject
    /// </summary>
    public override bool ApplyDataToObject(CyDialogData data, CyDialogChangeEventArgs eventArgs)
    {
      bool flag = base.ApplyDataToObject(data, eventArgs);
      return (flag);
    }

    /// <summary>
    /// Anwenden der Daten auf Array von NcObjektes
    /// </summary>
    public override bool ApplyDataToObject(IList dataObjects, CyDialogChangeEventArgs eventArgs)
    {
      bool flag = base.ApplyDataToObject(dataObjects, eventArgs);

      return (flag);
    }

    public override void ConstructSolidGeometry()
    {
      try
      {
        if (this.visualizationObject != null)
        {
          // Disposing the visualization and clearing the solids first means an early return leaves
          // the element without stale geometry.
          this.DisposeVisualizationObject(false);
        }
        this.ClearSolidGeometry();

        AECProperties prop = this.GetAECProperties;             // BeamProperties

        if (prop != null)
        {
          // The material index stays -1 when the properties list no materials; otherwise it is the
          // first material's visual index.
          int routMaterial = -1;
          if (prop.Materials.Count > 0)
          {
            routMaterial = prop.Materials[0].VisuMaterialIndex;
          }

          // External result solids take precedence: they are added as they are and the node and
          // tree are not touched.
          if (mExternResultObjs != null)
          {
            foreach (SolidObj externObj in mExternResultObjs)
            {
              this.solids.Add(externObj.mCySolid);
            }
            return;
          }

          double z = SteelProperties.Bough.Parameter.FindDouble("line width");
          NcTree tree = Bough.GetParentTree() as NcTree;
          // A node without a parent tree is put into a new tree, and Bough is reassigned to the
          // client the root returns.
          if (tree == null)
          {
            tree = new NcTree();
            Bough = tree.Root.AddClient(Bough);
          }
          // The section must be refreshed before the width and height parameters are written,
          // because CrossSectionWidth and CrossSectionHeight read the values it stores.
          ChangeCrossSection();
          NcBaseObj temp = this.Bough;

          temp.MaterialID = routMaterial;
          temp.Parameter.Set(new NcPara("cross section width", CrossSectionWidth));
          NcPara par = temp.Parameter.Set(new NcPara("cross section height", CrossSectionHeight));

          SolidObjCollection mysolids = tree.CreateSolids(null);

          if (mysolids != null)
          {
            foreach (SolidObj sobj in mysolids)
            {
              Solid sol;
              sol = sobj.mCySolid;
              // Each solid's texture matrix is set to the inverse of its placement matrix.
              sol.TextureMatrixInverted = Matrix34.Invert(sobj.mMatrix);

              this.solids.Add(sol);
            }
          }
        }
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }
    #endregion

    #region STUFF
    /// <summary>
    /// Clone gives the copy a new GUID after the copy constructor runs; CloneUndo below skips that
    /// step.
    /// </summary>
    public override object Clone()
    {
      BaseSteelGirder clone;

      clone = new BaseSteelGirder(this);
      clone.objectGuid = Guid.NewGuid();

      return clone;
    }

    public override object CloneUndo()
    {
      return new BaseSteelGirder(this);
    }

    /// <summary>
    /// Any case other than upper case falls back to the lower-case resource string.
    /// </summary>
    public override string GetTypeName(TypeNameCase nameCase)
    {
      switch (nameCase)
      {
        case TypeNameCase.LowerCase: return ResourceHelper.GetString("stahltrŠger");
        case TypeNameCase.UpperCase: return ResourceHelper.GetString("STAHLTRöGER");
      }
      return ResourceHelper.GetString("stahltrŠger");
    }


    #endregion
  }
}
