/*
 * Models a bar-shaped 3D superelement whose geometry comes from a beam or cross-section node in an
 * NcTree, built from an axis line, a global matrix with an axis length, or a matrix with a
 * cross-section polygon. Its drawing depends on the first SuperElement3DProperties found in
 * Properties (SuperProps). In perspective and section views, 2D output goes through
 * visible-surface fills. 3D output applies the representation mode, and may add transparent solids
 * outlined in red, which Deselect clears again. Mesh lists and visible surfaces are held for other
 * code through plain properties. Clone, undo clone and paste set identity and reattach the copy to
 * the original's parent.
 */
using A;
using System;
using System.Text;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.Drawing;
using System.Diagnostics;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Collections;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyGUI.Base;
using DortaRo.Elements.BarElements;
using Brivelin.AECPlus.Elements;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using Brivelin.PlugIns.PsiTherm3D.MathTools.VisibleSurfaceDetection;
using Brivelin.CyNcStruct;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements
{
    [Serializable]
    public class SuperBarElement : BarBaseElement, ISuperElement3D
    {
        /// <summary>
        /// Solids drawn as extra transparent child nodes, each with red contour lines, by
        /// GetVisualizationObject. While this is null, that method returns the base visualization
        /// after the representation mode is applied.
        /// </summary>
        private SolidCollList transparentSolidList;

        #region Mesh-Member
        /// <summary>
        /// Mesh data is only stored and exposed through properties here. GetObjectData adds nothing
        /// beyond the base call, so this class writes none of these lists. OnReconstructReferences
        /// resets the parent of every entry in meshMacroEleList to this element.
        /// </summary>
        private BaseList<MeshSuperElement> meshRefList;
        private BaseList<MacroBaseEle> meshMacroEleList;
        private BaseList<Solid> meshFiniteMacroSolids;
        #endregion Mesh-Member

        #region VisibleSurfaces
        /// <summary>
        /// Starts as an empty list, so readers get a non-null list until the setter replaces it.
        /// </summary>
        private BaseList<VisibleSurface> visibleSurfaces = new BaseList<VisibleSurface>();
        #endregion VisibleSurfaces

        #region Construction and Destruction

        /// <summary>
        /// The base call gets true, the same value the three-argument overload names cloneVisuMat.
        /// The solid geometry is built at once from the properties.
        /// </summary>
        public SuperBarElement(Document doc, BarBaseProperties properties)
            : base(doc, properties, true)
        {
            ConstructSolidGeometry();
        }

        public SuperBarElement(Document doc, BarNcBaseProperties properties)
            : base(doc, properties)
        {
            ConstructSolidGeometry();
        }

        /// <summary>
        /// No ConstructSolidGeometry call here, unlike the two-argument property constructors.
        /// </summary>
        public SuperBarElement(Document doc, BarBaseProperties properties, bool cloneVisuMat)
            : base(doc, properties, cloneVisuMat)
        {
        }

        public SuperBarElement(Document doc)
            : base(doc, null, true)
        {
        }

        public SuperBarElement(SuperBarElement src)
            : base(src)
        {
        }

        /// <summary>
        /// The geometry is created as a beam node from the axis end points, the width and height of
        /// the properties, the posture and the rotation rotX. The node is stored in Bough.
        /// </summary>
        public SuperBarElement(Document doc, Line3 axis, double rotX, BarBaseProperties properties)
            : base(doc, properties, true)
        {
            NcTree tree = new NcTree();
            // Knoten erzeugen, hier wird die eigentliche Geometrie erstellt
            Bough = tree.Root.CreateBeamNode(true, properties.Name, axis.p1, axis.p2, properties.AxisPosture, properties.Width,
                                                           properties.Height, rotX, 1);
            // The fallback name is assigned only after CreateBeamNode has already received
            // properties.Name.
            if (properties.Name.Length < 1)
            {
                BarProperties.Name = ResourceHelper.GetString("strSuperElement");
            }          
        }

        /// <summary>
        /// The properties build the cross section into a fresh tree from the matrix and the axis
        /// length. This constructor does not assign Bough itself.
        /// </summary>
        public SuperBarElement(Document doc, Matrix34 globalMatrix, double axisLen, BarBaseProperties properties)
            : base(doc, properties, true)
        {
            NcTree tree = new NcTree();
            // Node bilden
            properties.CreateCrossSection(tree, globalMatrix, axisLen);
            if (properties.Name.Length < 1)
            {
                BarProperties.Name = ResourceHelper.GetString("strSuperElement");
            }
        }

        public SuperBarElement(Document doc, Matrix34 globalMatrix, double axisLen, Poly2List crossSection, BarBaseProperties properties)
            : base(doc, properties, true)
        {
            // The two points are the local x-axis start and end in global coordinates. For
            // example, axisLen 2.5 gives MultPointX(0) and MultPointX(2.5).
            Vector3List punkteV3 = new Vector3List();
            punkteV3.Add(globalMatrix.MultPointX(0));
            punkteV3.Add(globalMatrix.MultPointX(axisLen));

            // Unlike the other geometry constructors, the name is overwritten unconditionally,
            // whatever properties.Name holds.
            BarProperties.Name = ResourceHelper.GetString("strSuperElement");
            // Only the first polygon, crossSection[0], is passed to the beam node. Any further
            // polygons in the list are ignored.
            NcTree tree = new NcTree();
            // Knoten erzeugen, hier wird die eigentliche Geometrie erstellt
            Bough = tree.Root.CreateBeamNode(true, properties.Name, globalMatrix, axisLen,
                                                           punkteV3, crossSection[0], 1);
        }

        public SuperBarElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
        #endregion CONSTRUCTION AND DESTRUCTION

        #region Properties
        public BaseList<MeshSuperElement> MeshRefList
        {
            get { return meshRefList; }
            set { meshRefList = value; }
        }

        public BaseList<MacroBaseEle> MeshMacroEleList
        {
            get { return meshMacroEleList; }
            set { meshMacroEleList = value; }
        }

        public BaseList<Solid> MeshFiniteMacroSolids
        {
            get { return meshFiniteMacroSolids; }
            set { meshFiniteMacroSolids = value; }
        }

        public BaseList<VisibleSurface> VisibleSurfaces
        {
            get { return visibleSurfaces; }
            set { visibleSurfaces = value; }
        }

        /// <summary>
        /// Returns the first entry of Properties that is a SuperElement3DProperties, or null if
        /// there is none. GetVisualizationObject and Insert3DRep pass this value on to
        /// SceneDrawing.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strDlgSuperBarElement3D", AssignablePropertyType.PageDialog)]
        public SuperElement3DProperties SuperProps
        {
            get 
            {
                foreach (BaseProperties baseProp in Properties)
                {
                    if (baseProp is SuperElement3DProperties)
                    {
                        return baseProp as SuperElement3DProperties; 
                    }
                }
                return null; 
            }
        }

        public override double CrossSectionHeight
        {
            get { return BarProperties.Height; }
        }

        public override double CrossSectionWidth
        {
            get { return BarProperties.Width; }
        }

        public override Transform3D TextureTransform
        {
            get { return BarProperties.TextureTransform; }
        }

        /// <summary>
        /// Null when the parent is not a PsiDetail3DElement. In GetToolTipInfoCustomize the
        /// resulting exception is caught and the base tooltip is used.
        /// </summary>
        public PsiDetail3DElement ParentDetail
        {
            get { return Parent as PsiDetail3DElement; }
        }
        #endregion Properties

        #region Operations

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        public override object Clone()
        {
            // Clone assigns a new objectGuid after copying. CloneUndo below leaves whatever
            // identity the copy constructor produced.
            SuperBarElement newElement = new SuperBarElement(this);
            newElement.objectGuid = Guid.NewGuid();
            return newElement;
        }

        public override object CloneUndo()
        {
            SuperBarElement newElement = new SuperBarElement(this);
            return newElement;
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            // Elements for which IsNotHole is false draw nothing in 2D.
            if (!SceneDrawing.IsNotHole(this, viewMan))
            {
                return;
            }
            
            if (viewMan is ViewManSection)
            {
                ViewManSection viewManSection = viewMan as ViewManSection;
                // Only the perspective and section-view managers use visible-surface fills, with
                // drawing priority 6. If the fill routine reports the element as handled, base
                // drawing is skipped. Otherwise the base 2D drawing runs as well.
                if (viewManSection.ViewManKey == PsiTherm3D.VIEMAN_PERSPECTIVE_GUID || viewManSection.ViewManKey == PsiTherm3D.VIEMAN_SECTIONVIEW_GUID)
                {
                    DrawingPriority = 6;
                    bool alreadyHandled;
                    SceneDrawing.InsertVisibleSurfaceFills(this, viewMan, out alreadyHandled);
                    if (alreadyHandled)
                    {
                        return;
                    }
                }
            }
            
            base.Insert2DRep(viewMan);
        }

        public override string GetTypeName(CyGUI.Base.TypeNameCase nameCase)
        {
            // Capitalized and every other case return the same singular string. Only PluralCased
            // gets the plural.
            switch (nameCase)
            {
                case CyGUI.Base.TypeNameCase.PluralCased:
                    return ResourceHelper.GetString("strSuperElements");

                case CyGUI.Base.TypeNameCase.Capitalized:
                    return ResourceHelper.GetString("strSuperElement");

                default:
                    return ResourceHelper.GetString("strSuperElement");
            }
        }

        /// <summary>
        /// True as soon as the request contains any one of AssignPosture, MaterialsOnly, Edit,
        /// AssignWrappingMat or AssignGlobalMatrix. A request made only of other flags returns
        /// false.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.AssignPosture))
            {
                return true;
            }

            if (FlagSet.AnyFlagsSet(modification, Modifications.MaterialsOnly | Modifications.Edit | Modifications.AssignWrappingMat))
            {
                return true;
            }

            if (FlagSet.AnyFlagsSet(modification, Modifications.AssignGlobalMatrix))
            {
                return true;
            }
            return false;
        }

        #region TOOLTIP

        public override ObjectToolTipInfo GetToolTipInfoCustomize(Point point, ViewMapGeo viewMap)
        {
            // Prefers the parent detail's superelement tooltip and falls back to the base tooltip
            // when that is null. An exception, such as a missing parent detail, is logged and also
            // falls back.
            try
            {
                ObjectToolTipInfo toolTipInfo = ParentDetail.GetSuperElementToolTipInfo(point, viewMap);
                if (toolTipInfo != null)
                {
                    return toolTipInfo;
                }
                else
                {
                    return base.GetToolTipInfoCustomize(point, viewMap);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return base.GetToolTipInfoCustomize(point, viewMap);
            }
        }

        private void AddContourLines(ISceneNode parentNode, Solid solidRef)
        {
            foreach (Poly3Ex poly in solidRef.FacesPolys())
            {
                if (poly.Contours.Count >= 1)
                {
                    foreach (Poly3 innerContour in poly.Contours)
                    {
                        Vector3 p2 = null;
                        for (int i = 0; i < innerContour.Points.Count; i++)
                        {
                            if (i < innerContour.Points.Count - 1)
                            {
                                p2 = innerContour.Points[i + 1];
                            }
                            else
                            {
                                p2 = innerContour.Points[0];
                            }

                            ColoredLine3 newLine = new ColoredLine3();

                            newLine.Color = new Color4(Color.Red);
                            newLine.Line.p1.CopyValuesFrom(innerContour.Points[i]);
                            newLine.Line.p2.CopyValuesFrom(p2);
                            newLine.ParentNode = parentNode;
                            parentNode.Lines3D.Add(newLine);
                        }
                    }
                }
            }
        }
        #endregion TOOLTIP

        public override void OnReconstructReferences()
        {
            base.OnReconstructReferences();
            if (meshMacroEleList != null)
            {
                foreach (MacroBaseEle ele in meshMacroEleList)
                {
                    ele.parent = this;
                }
            }
        }

        #region VISUALIZATION

        /// <summary>
        /// After the base selection, with transparent visualization the Selected flags on the root
        /// node and its direct children are reset to false. Deeper descendants are not touched.
        /// </summary>
        public override void Select(ViewMan viewMan)
        {
            base.Select(viewMan);

            if (IsSelected)
            {
                if (TransparentVisualization && visualizationObject != null)
                {
                    visualizationObject.Selected = false;
                    for (int i = 0; i < visualizationObject.ChildCount; i++)
                    {
                        ISceneNode childNode = visualizationObject.GetChild(i);
                        if (childNode != null)
                        {
                            childNode.Selected = false;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Clears the 3D lines of the direct child nodes, including the contour lines
        /// AddContourLines put on transparent solid nodes, before the base deselection runs.
        /// </summary>
        public override void Deselect(ViewMan viewMan)
        {
            // 3DLines der Kindknoten des VisualizationObject clearen
            if (visualizationObject != null)
            {
                for (int i = 0; i < visualizationObject.ChildCount; i++)
                {
                    ISceneNode childNode = visualizationObject.GetChild(i);
                    if (childNode != null)
                    {
                       childNode.Lines3D.Clear();
                    }
                }
            }

            base.Deselect(viewMan);
        }

        public override ISceneNode GetVisualizationObject()
        {
            try
            {
                // A selected element only rebuilds through the base and redraws outlines. The
                // representation mode and transparent solids are skipped. If that path throws, it
                // falls through to the normal build below.
                if (this.IsSelected)
                {
                    try
                    {
                        base.GetVisualizationObject();
                        SceneDrawing.RedrawOutlines(this, visualizationObject);
                        return visualizationObject;
                    }
                    catch
                    {
                    }
                }

                base.GetVisualizationObject();
                
                SceneDrawing.ApplyRepresentationMode(this, SuperProps, visualizationObject);

                if (transparentSolidList == null)
                {
                    return visualizationObject;
                }

                foreach (Solid solid in transparentSolidList)
                {
                    // Each transparent solid gets its own node built with this element's
                    // visualization materials, is flagged transparent and is attached as a child.
                    ISceneNode transparentSolidVisuNode = solid.VisualizationObject(base.VisualizationMaterials);
                    transparentSolidVisuNode.Transparent = true;
                    AddContourLines(transparentSolidVisuNode, solid);
                    visualizationObject.AddChild(transparentSolidVisuNode);
                }
         
                return visualizationObject;
            }

            catch
            {
                return visualizationObject;
            }
        }

        public override void Insert3DRep(ViewMan3D viewMan)
        {
            // 3D insertion happens only when SceneDrawing can set up the filled material for the
            // current SuperProps.
            if (SceneDrawing.SetupFilledMaterial(this, SuperProps))
            {
                base.Insert3DRep(viewMan);
            }
        }
        #endregion VISUALIZATION

        #region Copy and Paste

        public override bool PrepareForCopying(bool notifyDereferencedObjects,
                                               BaseObjectCollList origs,
                                               BaseObjectCollList copies)
        {
            return base.PrepareForCopying(notifyDereferencedObjects, origs, copies);
        }

        public override bool PrepareForPasting(Document document, BFoil foil,
                                               BaseObjectCollList copyObjects,
                                               BaseObjectCollList pasteObjects)
        {
            return base.PrepareForPasting(document, foil, copyObjects, pasteObjects);
        }

        /// <summary>
        /// References to elements of a different document are removed first. The clone is then
        /// registered as a child of the original's parent when one exists. The base method is not
        /// called.
        /// </summary>
        public override void OnInitClonedElement(BaseObject srcObj)
        {
            RemoveDiffElementReferences(srcObj.Document);
            AECElement original = srcObj as AECElement;
            if (original != null)
            {
                if (original.Parent != null)
                {
                    original.Parent.AddChildElement(this, false);
                }
            }
        }
        #endregion Copy and Paste
        #endregion Operations
    }
} // ENDE NAMESPACE
