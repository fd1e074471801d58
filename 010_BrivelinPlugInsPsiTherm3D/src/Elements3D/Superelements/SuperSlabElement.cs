/*
 * Slab-shaped super element whose geometry comes from the inherited NC tree node; it also carries
 * mesh lists and transparent solids that are set from outside. GetVisualizationObject builds the
 * base scene node. When the element is selected it redraws the outlines; otherwise it applies the
 * representation mode from SuperProps and adds each transparent solid as a transparent child with
 * red edge lines. Deselect clears those child lines again. Section drawing, tooltips and 3D
 * insertion go through SceneDrawing or the parent PsiDetail3DElement first and fall back to the
 * slab base behaviour.
 */
using System;
using A;
using System.Text;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using DortaRo.Elements.SlabElements;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyNcStruct;
using Brivelin.MeltaBex.Public;
using Brivelin.CyMath.Geo3D;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.CyMath.Geo2D;
using Brivelin.CySolid;
using Brivelin.PrilaZo.Attributes;
using Brivelin.AECPlus.Tools;
using Brivelin.PlugIns.PsiTherm3D.MathTools.VisibleSurfaceDetection;
using Brivelin.CySolid.Collections;


namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements
{
    [Serializable]
    public class SuperSlabElement : SlabNcBaseElement, ISuperElement3D
    {

        /// <summary>
        /// These solids are drawn as transparent children of the visualization node; null means
        /// none are added.
        /// </summary>
        SolidCollList transparentSolidList = null;

        /// <summary>
        /// The mesh lists start null and are only changed through their properties; none of this
        /// class's own members fill them.
        /// </summary>
        private BaseList<MeshSuperElement> meshRefList = null;
        private BaseList<MacroBaseEle> meshMacroEleList = null;
        private BaseList<Solid> meshFiniteMacroSolids = null;
        /// <summary>
        /// Unlike the other lists, this one starts as an empty list under every constructor,
        /// because field initializers run before each constructor's base call.
        /// </summary>
        private BaseList<VisibleSurface> visibleSurfaces = new BaseList<VisibleSurface>();

        public SuperSlabElement(Document doc, SuperSlabProperties properties) :
            base(doc, properties, true)
        {
            // Only this constructor builds the solid geometry immediately; the other constructors
            // leave the geometry as their base constructor sets it up.
            ConstructSolidGeometry();
        }

        /// <summary>Constructor zum Klonen</summary>
        public SuperSlabElement(Document doc, SuperSlabProperties properties, bool cloneVisuMat) :
            base(doc, properties, cloneVisuMat)
        {
        }

        public SuperSlabElement(Document doc) :
            base(doc, null, true)
        {
        }

        /// <summary>
        /// Copy constructor that both Clone and CloneUndo use.
        /// </summary>
        public SuperSlabElement(SuperSlabElement src) :
            base(src)
        {
        }

        public SuperSlabElement(Document doc, Matrix34 globalMatrix, Poly2 polyBottom, SuperSlabProperties properties) :
            base(doc, properties, true)
        {
            NcTree tree = new NcTree();
            // Builds a fresh NC tree whose root gets a single slab node from polyBottom, placed by
            // globalMatrix, using GetExpandVector's (0, 0, 1) and the properties' Thickness.
            Bough = tree.Root.CreateSlabNode(true, "undef", globalMatrix, polyBottom, properties.GetExpandVector(), properties.Thickness, 1);
        }

        /// <summary>Creates a new instance from deserialization</summary>
        public SuperSlabElement(SerializationInfo info, StreamingContext context) : base(info, context) { }

        #region Properties

        public BaseList<MeshSuperElement> MeshRefList { get { return meshRefList; } set { meshRefList = value; } }

        public BaseList<MacroBaseEle> MeshMacroEleList { get { return meshMacroEleList; } set { meshMacroEleList = value; } }

        public BaseList<Solid> MeshFiniteMacroSolids
        {
            get { return meshFiniteMacroSolids; }
            set { meshFiniteMacroSolids = value; }
        }

        public BaseList<VisibleSurface> VisibleSurfaces { get { return visibleSurfaces; } set { visibleSurfaces = value; } }

        public override Transform3D TextureTransform
        {
            get { return SlabProperties.TextureTransform; }
        }

        public SolidCollList TransparentSolidList
        {
            get { return transparentSolidList; }
            set { transparentSolidList = value; }
        }

        [AssignableProperty(typeof(ResourceHelper), "strDlgSuperSlabElement3D", default(AssignablePropertyType))]
        public SuperElement3DProperties SuperProps
        {
            // Returns the first SuperElement3DProperties found in Properties, or null if there is
            // none; the SceneDrawing calls below receive that value unchanged.
            get
            {
                foreach (BaseProperties prop in Properties)
                    if (prop is SuperElement3DProperties)
                        return prop as SuperElement3DProperties;
                return null;
            }
        }

        public PsiDetail3DElement ParentDetail
        {
            // Null when the element has no parent or its parent is not a PsiDetail3DElement.
            get { return Parent as PsiDetail3DElement; }
        }

        #endregion


        #region BaseObject Members

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Adds nothing beyond the base, so the mesh lists, visible surfaces and transparent
            // solids are not written by this override.
            base.GetObjectData(info, context);
        }

        public override object Clone()
        {
            SuperSlabElement result = new SuperSlabElement(this);
            // The clone gets a new objectGuid, which makes it a separate object; CloneUndo leaves
            // this step out.
            result.objectGuid = Guid.NewGuid();
            return result;
        }


        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // Elements that SceneDrawing.IsNotHole rejects get no 2D representation at all.
            if (!SceneDrawing.IsNotHole(this, viewMan))
                return;

            if (viewMan is ViewManSection)
            {
                ViewManSection viewManSec = (ViewManSection)viewMan;

                // Only the perspective and section-view managers draw visible-surface fills; any
                // other section manager goes straight to the base drawing.
                if (viewManSec.ViewManKey == PsiTherm3D.VIEMAN_PERSPECTIVE_GUID ||
                    viewManSec.ViewManKey == PsiTherm3D.VIEMAN_SECTIONVIEW_GUID)
                {
                    DrawingPriority = 6;
                    bool isCut;
                    SceneDrawing.InsertVisibleSurfaceFills(this, viewMan, out isCut);
                    // When the element is cut in this view, the fills stand in for the base
                    // representation, so the base drawing is skipped.
                    if (isCut)
                        return;
                }
            }
            base.Insert2DRep(viewMan);
        }

        #endregion

        public override object CloneUndo()
        {
            return new SuperSlabElement(this);
        }

        #region BConstructionalElement Members

        public override string GetTypeName(TypeNameCase nameCase)
        {
            // Lower uses its own resource string; Upper and every other case share the upper-case
            // string.
            switch (nameCase)
            {
                case TypeNameCase.Lower:
                    return ResourceHelper.GetString(ResourceHelper.STR_SUPERSLABELEMENT);

                case TypeNameCase.Upper:
                    return ResourceHelper.GetString(ResourceHelper.STR_SUPERSLABELEMENT_UPPER);

                default:
                    return ResourceHelper.GetString(ResourceHelper.STR_SUPERSLABELEMENT_UPPER);
            }
        }

        public override bool IsMutableBy(Modifications modification)
        {
            // Constructive, style or property modifications are accepted; a modification with none
            // of these flags is refused.
            if (modification.AnyFlagsSet(Modifications.ConstructiveModifications))
                return true;
            if (modification.AnyFlagsSet(Modifications.StyleModifications))
                return true;
            if (modification.AnyFlagsSet(Modifications.Properties))
                return true;
            return false;
        }

        public override void OnInitClonedElement(BaseObject srcObj)
        {
            // Calls RemoveDiffElementReferences with the source's document first. The clone is
            // then added as a child of the source's parent. If the source is not an AECElement or
            // has no parent, the clone stays unattached.
            base.RemoveDiffElementReferences(srcObj.Document);

            AECElement srcElement = (srcObj as AECElement);
            if (srcElement != null)
            {
                if (srcElement.Parent != null)
                {
                    int index = srcElement.Parent.AddChildElement(this, false);
                }
            }
        }

        public override ObjectToolTipInfo GetToolTipInfoCustomize(System.Drawing.Point point, ViewMapGeo viewMap)
        {
            try
            {
                // The parent detail is asked first, and a null answer falls back to the base
                // tooltip. If ParentDetail is null or the lookup throws, the catch logs the stack
                // trace at debug level and also returns the base tooltip.
                ObjectToolTipInfo objToolTipInfo = ParentDetail.GetSuperElementToolTipInfo(point, viewMap);
                if (objToolTipInfo != null) return objToolTipInfo;

                return base.GetToolTipInfoCustomize(point, viewMap);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                return base.GetToolTipInfoCustomize(point, viewMap);
            }
        }

        /// <summary>
        /// Outlines every face contour of solid in red: point k is joined to point k+1, and the
        /// last point back to point 0, so a contour with 4 points gives 4 lines. The lines are
        /// appended to soParent's Lines3D, which Deselect later clears.
        /// </summary>
        private void MarkFacesPolys(ISceneNode soParent, Solid solid)
        {
            foreach (Poly3Ex p3 in solid.FacesPolys())
            {
                if (p3.Contours.Count >= 1)
                {
                    foreach (Poly3 contour in p3.Contours)
                    {
                        Vector3 tmpStartPoint = null;
                        for (int k = 0; k < contour.Points.Count; k++)
                        {
                            if (k < contour.Points.Count - 1)
                                tmpStartPoint = contour.Points[k + 1];
                            else
                                tmpStartPoint = contour.Points[0];

                            ColoredLine3 tmpLine =
                                new Brivelin.MeltaBex.Public.ColoredLine3();
                            tmpLine.Color = new Brivelin.MeltaBex.Color4(System.Drawing.Color.Red);
                            tmpLine.Line.p1.CopyValuesFrom(contour.Points[k]);
                            tmpLine.Line.p2.CopyValuesFrom(tmpStartPoint);
                            tmpLine.ParentNode = soParent;
                            soParent.Lines3D.Add(tmpLine);
                        }
                    }
                }
            }
        }

        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();

            // Sets each macro element's parent field back to this element; nothing happens when
            // the list is null.
            if (meshMacroEleList != null)
                foreach (MacroBaseEle macro in meshMacroEleList)
                    macro.parent = this;
        }

        public override void Select(ViewMan viewMan)
        {
            base.Select(viewMan);
            if (IsSelected)
            {
                // After the base selection, an element drawn with TransparentVisualization has the
                // Selected flag on its visualization node reset to false.
                if (TransparentVisualization)
                    if (visualizationObject != null)
                        visualizationObject.Selected = false;
            }
        }

        public override void Deselect(ViewMan viewMan)
        {
            if (visualizationObject != null)
            {
                // Clears the 3D lines of every direct child of the visualization node before the
                // base deselection runs. This removes the red outlines that MarkFacesPolys added
                // to the transparent-solid children.
                for (int i = 0; i < visualizationObject.ChildCount; i++)
                {
                    ISceneNode child = visualizationObject.GetChild(i);
                    if (child != null)
                    {
                        child.Lines3D.Clear();
                    }
                }
            }
            base.Deselect(viewMan);
        }

        public override ISceneNode GetVisualizationObject()
        {
            try
            {
                // When the element is selected, the outlines are redrawn and the node is returned;
                // if that throws, the code falls through to the unselected path below.
                if (IsSelected)
                {
                    try
                    {
                        ISceneNode visuNode = base.GetVisualizationObject();
                        // anzeigen von Makroelementen
                        SceneDrawing.RedrawOutlines(this, visualizationObject);
                        return visualizationObject;
                    }
                    catch { }
                }

                // In the unselected path, the representation mode from SuperProps is applied
                // first, then the transparent solids are added if the list is set.
                ISceneNode visuNodeAll = base.GetVisualizationObject();
                // anzeigen von Makroelementen
                SceneDrawing.ApplyRepresentationMode(this, SuperProps, visualizationObject);

                // zeichnen der transparenten injections
                if (transparentSolidList == null) return visualizationObject;
                {
                    foreach (CySolid.Solid solidTr in transparentSolidList)
                    {
                        // Each transparent solid becomes its own child node, marked transparent,
                        // with red face outlines from MarkFacesPolys.
                        ISceneNode tmpNode = solidTr.VisualizationObject(VisualizationMaterials);
                        tmpNode.Transparent = true;
                        MarkFacesPolys(tmpNode, solidTr);
                        visualizationObject.AddChild(tmpNode);
                    }
                }
                return visualizationObject;
            }
            catch { }
            // If building throws, visualizationObject is returned as it stands, possibly without
            // some transparent children.
            return visualizationObject;
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
            try
            {
                // Base 3D insertion runs only when SetupFilledMaterial returns true; an exception
                // is swallowed, so the element is left out of that view.
                if (SceneDrawing.SetupFilledMaterial(this, SuperProps))
                    base.Insert3DRep(viewMan);
            }
            catch
            {
            }
        }


        #endregion
    }
}
