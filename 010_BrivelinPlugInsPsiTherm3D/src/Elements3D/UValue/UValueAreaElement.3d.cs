/*
 * Defines a slab-based U-value area element and its properties. UValueAreaElement builds a single
 * slab node from a polygon. Each geometry rebuild recomputes AreaProps.Area as the summed area of
 * the solids' faces lying on the node's origin plane facing local -Z. Its color and tooltip come
 * from the UValueTable item that AreaProps.TableIndex selects in the parent or active detail's
 * properties. UValueAreaProperties adds that table index and the area to the slab properties and
 * carries both through serialization, cloning and dialog value copies. CreateSurfaceSceneNode
 * separately turns mesh surfaces into a colored scene node, optionally scaling each face about its
 * centroid.
 */
using System;
using A;
using System.Runtime;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Drawing;

using NineRays.Obfuscator;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyNcStruct;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.AECPlus;
using Brivelin.AECPlus.Elements.Common;

using DortaRo.Elements.SlabElements;
using DortaRo.Common.Tools;
using DortaRo.Common;

using Brivelin.PlugIns.PsiTherm3D.Mesh;
using Brivelin.CyAEC.Elements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue
{
    [NotObfuscate()]
    [Serializable()]
    public class UValueAreaElement : SlabNcBaseElement
    {
        #region Constructors
        /// <summary>
        /// Builds the solid geometry right away, which also sets AreaProps.Area; the other
        /// constructors do not call ConstructSolidGeometry.
        /// </summary>
        public UValueAreaElement(Document doc, UValueAreaProperties properties) : base(doc, properties, true)
        {
            // FIRST INSERTION OF ELEMENT
            // Construct geometry
            ConstructSolidGeometry();
        }


        public UValueAreaElement(Document doc, UValueAreaProperties properties, bool cloneVisuMat) : base(doc, properties, cloneVisuMat)
        {
        }


        /// <summary>
        /// Default progenitory constructor for copy use
        /// </summary>
        public UValueAreaElement(Document doc) : base(doc, null, true)
        {
        }


        /// <summary>
        /// Copy constructor used by both Clone and CloneUndo.
        /// </summary>
        public UValueAreaElement(UValueAreaElement src) : base(src)
        {
        }

        /// <summary>
        /// Creates a new node tree whose root gets one slab node built from polyBottom, placed by
        /// globalMatrix and extruded along local +Z by properties.Thickness. Math.Abs keeps the
        /// starting area non-negative whichever sign Poly2.Area returns, so a 2 by 3 rectangle
        /// gives 6. AreaProps must find a UValueAreaProperties in objectProps here, otherwise the
        /// assignment throws.
        /// </summary>
        public UValueAreaElement(Document doc, Matrix34 globalMatrix, Poly2 polyBottom, UValueAreaProperties properties) : base(doc, properties, true)
        {
            NcTree tree = new NcTree();

            this.Bough = tree.Root.CreateSlabNode(true, "Not_Composite", globalMatrix, polyBottom, new Vector3(0, 0, 1), properties.Thickness, 1);
            AreaProps.Area = Math.Abs(polyBottom.Area);
        }
        /// <summary>
        /// Derserialization constructor
        /// </summary>
        public UValueAreaElement(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
        /// <summary>
        /// Serialization function.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }


        /// <summary>
        /// Scans objectProps on every access and returns the first UValueAreaProperties, or null
        /// when there is none. ConstructSolidGeometry and the tooltip use the result without a null
        /// check.
        /// </summary>
        public UValueAreaProperties AreaProps
        {
            get
            {
                foreach (object o in objectProps)
                {
                    if (o is UValueAreaProperties)
                    {
                        return o as UValueAreaProperties;
                    }
                }
                return null;
            }
        }
        #endregion Constructors
       

        public override Transform3D TextureTransform
        {
            get
            {
                return SlabProperties.TextureTransform;
            }
        }
        public PsiDetail3DElement ParentDetail
        {
            get
            {
                return Parent as PsiDetail3DElement;
            }
        }
        /// <summary>
        /// Clone assigns a fresh objectGuid so the copy counts as a separate object, whereas
        /// CloneUndo assigns none.
        /// </summary>
        public override object Clone()
        {
            UValueAreaElement element = new UValueAreaElement(this);
            element.objectGuid = Guid.NewGuid();

            return element;
        }
        public override object CloneUndo()
        {
            return new UValueAreaElement(this);
        }
        #region .

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);
        }
        #endregion .
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                // None breaks out to the same default string that any unlisted case gets.
                case TypeNameCase.None:
                    break;
                case TypeNameCase.Lowercase:
                    return ResourceHelper.GetString("strUValueLowercase");
                case TypeNameCase.CamelCase:      
                    return ResourceHelper.GetString("strUValueCamelCase");
            }
            return ResourceHelper.GetString("strUValue");
        }
        /// <summary>
        /// Accepts moving, rotating, mirroring, scaling and editing; a request with none of these
        /// flags returns false.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            // Check movable by modification
            if (modification.AnyFlagsSet(Modifications.Move))
            {
                return true;
            }
            // Check size by modification
            if (modification.AnyFlagsSet(Modifications.Rotate | Modifications.Mirror |
                Modifications.ChangeScale))
            {
                return true;
            }
            // Check edit by modification
            if (modification.AnyFlagsSet(Modifications.Edit))
            {
                return true;
            }

            return false;
        }
        /// <summary>
        /// Defines if object should be saved to .Sym file
        /// </summary>
        public override bool SaveToSymbolFile
        {
            get
            {
                return false;
            }
        }
        #region Construct geometry
        /// <summary>
        /// Recomputes Area from scratch on each call. It is zeroed, then the face polygons of every
        /// solid that lie on the plane through the node origin, with the node's local -Z as normal,
        /// are summed. Example: two such faces of 4 and 2 give Area 6. With no node Area stays 0.
        /// Errors, including a missing AreaProps, are only logged.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            try
            {
                // A prior scene node is dropped so it does not outlive the geometry it was built
                // from.
                if (visualizationObject != null)
                {
                    DisposeVisualizationObject(false);
                }
                // Base implementation
                //   - nc tree and solids geometry
                base.ConstructSolidGeometry();
                UValueAreaProperties properties = AreaProps;
                properties.Area = 0;
                NcNode node = Bough;
                if (node != null)
                {
                    Matrix34 globalMatrix = node.ComputeGlobalMatrix();
                    Plane plane = new Plane(globalMatrix.MultNormal(new Vector3(0, 0, -1)), globalMatrix.Origin);
                    foreach (Solid solid in Solids)
                    {
                        var polysOnPlane = solid.GetFacesPolysPlaneSpecific(plane);
                        if (polysOnPlane != null)
                        {
                            foreach (Poly3Ex poly in polysOnPlane)
                            {
                                properties.Area += poly.Area;
                            }
                        }
                    }
                }
            }
            catch (System.Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }


        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);
        }

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                // Reacts only when the sender is a UValueAreaElement. Property changes drop the
                // scene node and refresh the parent detail's visualization. Geometry changes
                // rebuild the solids, then remove and reinsert this element in the view managers
                // so they show the new shape.
                if (eventArgs.Sender is UValueAreaElement)
                {
                    switch (eventArgs.Description)
                    {

                        case BaseObjectEventDescription.BaseProps:
                            if (visualizationObject != null)
                            {
                                DisposeVisualizationObject(false);
                            }
                            // ParentDetail is null when the parent is not a PsiDetail3DElement;
                            // the resulting exception is caught and logged below.
                            ParentDetail.UpdateVisualization(false);
                            break;
                        case BaseObjectEventDescription.Geometry:
                            if (visualizationObject != null)
                            {
                                DisposeVisualizationObject(false);
                            }
                            ConstructSolidGeometry();
                            this.Document.ViewManRemove((BaseObject)(this), true);
                            this.Document.ViewManInsert((BaseObject)(this), true);
                            break;
                    }
                }
               
            }
            catch (System.Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
            // Runs even when the handling above failed, because the catch does not rethrow.
            base.UpdateModified(eventArgs);
        }

        /// <summary>
        /// Builds a group node holding one geometry node, in which each mesh surface becomes one
        /// face from its vertex indices. The material is a clone of the list's first entry, or of a
        /// fresh base material when the list is null or empty, recolored opaque and two-sided. With
        /// a scale other than 1, each face is scaled about its centroid within its own plane. On
        /// any exception, null is returned after logging.
        /// </summary>
        static internal ISceneNode CreateSurfaceSceneNode(IMaterialList materialList, MacroMesh mesh, List<MacroSolidSurface> surfaces, Color color, double scale, object tag)
        {
            try
            {
                if (materialList == null || materialList.Count <= 0)
                {
                    materialList = new MaterialList();
                    int index = materialList.Add(SceneManager.CreateBaseMaterial());
                }

                IMaterial material = materialList[0].Clone(false);
                material.Transparency = 0.0;
                material.TwoSided = true;
                material.DiffuseIntensity = 0.9;
                material.SpecularIntensity = 0.2;
                material.BaseTexture = null;
                material.SetBaseColor(color);
                material.SetSpecularColor(color);

                // Only one geometry node is made; every face goes into v_plates[0].
                IGeometryNode[] v_plates = new IGeometryNode[1];
                for (int i = 0; i < v_plates.Length; i++)
                {
                    v_plates[i] = SceneManager.CreateGeometryNode();
                    v_plates[i].Material = material;
                    v_plates[i].SolidMaterialIndex = 0;
                    v_plates[i].Tag = tag;
                    v_plates[i].Selectable = false;
                    v_plates[i].SnapTarget = false;
                    v_plates[i].SnapSource = false;
                }
                IGeometryNode geo = v_plates[0];
                int count = 0;
                foreach (var facesurface in surfaces)
                {
                    // The pre-increment stops the loop at the 100001st surface, so at most 100000
                    // faces are added.
                    if ((++count) > 100000) break;
                    if (scale != 1)
                    {
                        var p1 = facesurface.GetPlane(mesh);
                        if (p1 != null)
                        {
                            // This matrix maps global points into 2D coordinates of the face
                            // plane; inverted below, it maps the scaled 2D points back.
                            var matr = p1.CreateInverseMatrix().GetMatrix34();
                            
                            var poly1 = new Poly2();
                            foreach (var indP in facesurface.indexList)
                            {
                                var ind = poly1.Points.Add(matr.MultPointUV(mesh.coords[indP].coord));
                            }
                            // Scaling about the centroid keeps the face in place. A 10 by 10
                            // square from (0,0) with scale 0.9 has centroid (5,5) and ends up
                            // spanning (0.5,0.5) to (9.5,9.5).
                            var center = poly1.GetCentroid();
                            poly1.Translate(-center.x, -center.y);
                            poly1.Scale(scale, scale);
                            poly1.Translate(center.x, center.y);
                            matr.Invert();
                            foreach (var mp in poly1.Points)
                            {
                                // In this branch the texture coordinates are the face's scaled 2D
                                // plane coordinates.
                                geo.AddVertex(matr.MultPoint(mp.x , mp.y, 0), mp);
                            }
                            geo.AddFace();
                        }
                        else
                        {
                            // A surface without a plane is added unscaled, as in the scale 1
                            // branch.
                            foreach (var indP in facesurface.indexList)
                            {
                                var ms = mesh.coords[indP].coord;
                                // Vertices stay in global coordinates, with global x and y as
                                // texture coordinates.
                                geo.AddVertex(ms.x, ms.y, ms.z, ms.x, ms.y);
                            }
                            geo.AddFace();
                        }
                    }
                    else
                    {
                        foreach (var indP in facesurface.indexList)
                        {
                            var ms = mesh.coords[indP].coord;
                            geo.AddVertex(ms.x, ms.y, ms.z, ms.x, ms.y);
                        }
                        geo.AddFace();
                    }
                }
                
                IGroupNode sceneNode = SceneManager.CreateGroupNode();
                sceneNode.Tag = tag;
                int child_index = sceneNode.AddChild(geo);
                return sceneNode;
            }
            catch (System.Exception err)
            {
                Logging.Log(null, err.StackTrace, LoggingType.Error);
                return null;
            }
        }
        #endregion Construct geometry

        #region Visualization
        /// <summary>
        /// Prefers the parent detail and falls back to the active detail; returns null when neither
        /// is found.
        /// </summary>
        private PsiDetail3DProperties GetDetailProperties()
        {
            var t = ParentDetail;
            if (t == null)
            {
                t = (PsiDetail3DElement)PsiTherm3D.GetActivePsiDetail3DElement();
            }
            if (t != null)
            {
                return t.DetailProps;
            }
            return null;
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {

            // ViewManSection always also can rooted 3DDisplayFrame. 
            // Collision detection uses also viewMans inheited from ViewManSection 
            // and this will be errored here(if not this).
            if (viewMan is ViewManSection)
            {
                // Only the view manager with the perspective key is skipped; every other
                // ViewManSection gets the base 2D representation.
                if ((viewMan as ViewManSection).ViewManKey == PsiTherm3D.VIEMAN_PERSPECTIVE_GUID)
                    return;
            }
            base.Insert2DRep(viewMan);
        }
        public override void Insert3DRep(ViewMan3D viewMan)
        {

            base.Insert3DRep(viewMan);
        }
        /// <summary>
        /// A selected element gets the base scene node with redrawn outlines; if that throws, the
        /// normal path below runs instead. Wireframe drawing returns early. Otherwise the color is
        /// the color of the UValueTable item at TableIndex, or white when no item exists there, as
        /// for the default index -1.
        /// </summary>
        public override ISceneNode GetVisualizationObject()
        {
            if (IsSelected)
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

            var r = base.GetVisualizationObject();
            if (SceneDrawing.TryDrawWireframe(this, visualizationObject))
            {
                return visualizationObject;
            }
            var prop = AreaProps;
            if (prop != null)
            {
                var dp = GetDetailProperties();
                if (dp != null)
                {
                    Color color = System.Drawing.Color.White;
                    UValueItem U = dp.UValueTable.GetItem(prop.TableIndex);
                    if (U != null)
                    {
                        color = U.TheColor;
                    }
                    // Hidden elements keep the base material; only the first visualization
                    // material is recolored.
                    if (!this.IsHide)
                    {
                        var mat = VisualizationMaterials[0];
                        mat.BaseColor = new Color4(color);
                        mat.DiffuseIntensity = 1;
                        mat.SpecularIntensity = 0;
                        mat.BaseTexture = null;
                        SceneDrawing.SetTransparency(this, visualizationObject, color, System.Drawing.Color.Black, 1f, 0);
                    }
                }
            }
            return visualizationObject;
        }

        /// <summary>
        /// Builds a multi-line tooltip with the item's name, its value rounded to 3 decimals and
        /// the area rounded to 2; e.g. 0.28456 shows as 0.285 and 12.3456 as 12.35. An unassigned
        /// index shows placeholder lines with the area. A null detail or AreaProps throws, is
        /// logged, and the base tooltip is returned instead.
        /// </summary>
        public override string GetToolTipInfoObjectText()
        {
            try
            {
                string ttip = ResourceHelper.GetString("strUValue");

                var prop = AreaProps;
                var uv_item = GetDetailProperties().UValueTable.GetItem(prop.TableIndex);
                if (uv_item != null)
                {
                    ttip += "\n";
                    ttip += uv_item.Name;
                    ttip += "\n";
                    ttip += string.Format("U-wert={0}  W/(m\x00b2*K)", Math.Round(uv_item.Value, 3));
                    ttip += "\n";
                    ttip += string.Format("Fl\x00e4che={0}  m\x00b2", Math.Round(prop.Area, 2));
                }
                else
                {
                    ttip += "\n";
                    ttip += ResourceHelper.GetString("StrNotAssigned");
                    ttip += "\n";
                    ttip += "No U-wert";
                    ttip += "\n";
                    ttip += string.Format("Fl\x00e4che={0}  m\x00b2", Math.Round(prop.Area, 2));
                }

                return ttip;
            }
            catch (System.Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return base.GetToolTipInfoObjectText();
            }


        }

        /// <summary>
        /// Provides customized tooltip information.
        /// It is assumed that this is the top element.
        /// Overriden to allow in-place feature editing.
        /// </summary>
        public override ObjectToolTipInfo GetToolTipInfoCustomize(System.Drawing.Point point, ViewMapGeo viewMap)
        {
            return base.GetToolTipInfoCustomize(point, viewMap);
        }
        public override ObjectToolTipInfo GetToolTipInfo()
        {
            return base.GetToolTipInfo();

        }
        #endregion Visualization
    }

    /// <summary>
    /// Slab properties extended with TableIndex, the position of the assigned item in the detail's
    /// UValueTable, and Area, the computed surface area. Both are serialized under their own keys.
    /// </summary>
    [Serializable()]
    public class UValueAreaProperties : SlabNcBaseProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        public UValueAreaProperties(Type baseObjectType, int subType, bool createDefaultMaterials) : base(baseObjectType, subType, createDefaultMaterials)
        {
        }


        public UValueAreaProperties(UValueAreaProperties source) : base(source)
        {
        }

        public UValueAreaProperties(UValueAreaProperties source, NcNode ncNode) : base(source, ncNode)
        {
        }

        /// <summary>
        /// If a key is missing or has the wrong type, the exception is swallowed. Fields not yet
        /// read keep their initializer values, -1 and 0, which C# applies before this body runs.
        /// </summary>
        protected UValueAreaProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            try
            {
                tableIndex = (int)info.GetValue("TableIndex", typeof(int));
                area = (double)info.GetValue("Area", typeof(double));
            }
            catch
            {
            }
        }
        #region Properties



        /// <summary>
        /// -1 means no item assigned; UValueTable.GetItem returns null for any negative index.
        /// </summary>
        [NotObfuscate()]
        int tableIndex = -1;
        public int TableIndex
        {
            get { return tableIndex; }
            set { tableIndex = value; }
        }
        double area = 0;
        public double Area
        {
            get { return area; }
            set { area = value; }
        }
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue("TableIndex", tableIndex);
            info.AddValue("Area", area);
        }
        #endregion

        public override object Clone()
        {
            return new UValueAreaProperties(this);
        }
        /// <summary>
        /// Copies only the two fields declared here; base values are handled by the base
        /// CopyValuesTo and CopyValuesFrom calls that precede this.
        /// </summary>
        static void CopyValues(UValueAreaProperties target, UValueAreaProperties source)
        {
            target.area = source.area;
            target.tableIndex = source.tableIndex;
        }
        /// <summary>
        /// Writes this object's values into destination. Null throws, copying onto itself does
        /// nothing, and base values are copied before the two own fields.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }
            if (destination == this)
            {
                return;
            }
            // A destination of a different type yields null and is rejected by the null check.
            UValueAreaProperties Destination = destination as UValueAreaProperties;
            if (Destination == null)
            {
                throw new BaseArgumentException("Wrong type.", "destination");
            }
            base.CopyValuesTo(destination);
            CopyValues(Destination, this);
        }

        /// <summary>
        /// Mirror of CopyValuesTo that pulls values from source, with the same null, self and type
        /// rules.
        /// </summary>
        public override void CopyValuesFrom(CyDialogData source)
        {
            if (source == null)
            {
                throw new BaseArgumentNullException("source");
            }
            if (source == this)
            {
                return;
            }
            UValueAreaProperties SRC = source as UValueAreaProperties;
            if (SRC == null)
            {
                throw new BaseArgumentException("Wrong type.", "source");
            }
            base.CopyValuesFrom(source);

            CopyValues(this, SRC);
        }
        /// <summary>
        /// Raises the adding event and then the added event with the same arguments, and always
        /// reports success.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            var pageArg = new AddDialogPagesEventArgs(args);
            FireAddingDialogPages(pageArg);
            FireAddedDialogPages(pageArg);
            return true;
        }

        /// <summary>
        /// Ignores the requested thickness: it sets the sweep direction to downwards on this
        /// instance and always asks the base for a 5E-3 sweep.
        /// </summary>
        public override Vector3 GetSweepVector(Matrix34 refPlaneMatrix, double thickness)
        {
            SweepDirection = eSlabSweepDirection.SweepDownwards;
            return base.GetSweepVector(refPlaneMatrix, 5E-3);
        }
        /// <summary>
        /// Always the unit +Z vector, independent of any state.
        /// </summary>
        public Vector3 GetExpandVector()
        {
            return new Vector3(0, 0, 1);
        }
    }
}
