/*
 * Represents a slab-shaped boundary element inside a 3D thermal detail and turns its boundary
 * faces into scene nodes for display. The element keeps three face groups, horizontal, down and
 * up, which are always paired by index 0, 1 and 2 with the entries returned by the boundary
 * properties' GetData. The scene-node builders read vertex coordinates from the parent detail's
 * macro mesh and can shrink each face about its in-plane centroid so it sits inside its outline.
 * Boundary and slab properties are found by scanning objectProps for the first object of the
 * wanted type, and several accessors swallow exceptions to return defaults. Property changes
 * rebuild the solid geometry and re-register the element with the view manager, while destruction
 * marks the parent's macro mesh dirty.
 */
using System;
using A;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Collections;

using Brivelin.CyGUI.Base;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;

using Brivelin.CyCore.Collections;

using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;


using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Collections;

using Brivelin.AECPlus.Elements.Common;

using Brivelin.CyNcStruct;
using DortaRo.Elements.SlabElements;


using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
    [Serializable]
    [NineRays.Obfuscator.NotObfuscate]
    internal class BoundarySlabElement : SlabNcBaseElement, IBoundaryFacesElement
    {
        /// <summary>
        /// Macro-mesh surfaces drawn by the instance VisualizationObject(IMaterialList); when this
        /// list is null or empty that method returns null instead of a node.
        /// </summary>
        private BaseList<MacroSolidSurface> meshBoundaryList;
        #region Properties
        public BaseList<MacroSolidSurface> MeshBoundaryList
        {
            get { return (meshBoundaryList); }
            set { meshBoundaryList = value; }
        }

        #endregion
        /// <summary>
        /// Face group for index 0. facesDown is index 1 and facesUp__ is index 2, in GetFaces,
        /// GetAdiabatVisualizationObject and GetBoundaryFaces alike. The groups are only set
        /// through the properties below, so each reader must handle null.
        /// </summary>
        private GeoNodeSurface facesHori;
        private GeoNodeSurface facesDown;
        private GeoNodeSurface facesUp__;

        internal GeoNodeSurface FacesHori
        {
            get { return (facesHori); }
            set { facesHori = value; }
        }
        internal GeoNodeSurface FacesDown
        {
            get { return (facesDown); }
            set { facesDown = value; }
        }
        internal GeoNodeSurface FacesUp__
        {
            get { return (facesUp__); }
            set { facesUp__ = value; }
        }

        #region Constructor
        /// <summary>
        /// Passes createUndo as true and builds the solid geometry at once; the overload that takes
        /// createUndo leaves ConstructSolidGeometry to the caller.
        /// </summary>
        public BoundarySlabElement(Document paramDocument, BoundarySlabProperties paramProperties)
            : base(paramDocument, paramProperties, true)
        {
            this.ConstructSolidGeometry();
        }
        public BoundarySlabElement(Document paramDocument, BoundarySlabProperties paramProperties, bool createUndo)
            : base(paramDocument, paramProperties, createUndo)
        {
        }
        /// <summary>
        /// Creates the element with null properties, so BoundProps and SlabProps find nothing until
        /// objectProps is filled.
        /// </summary>
        public BoundarySlabElement(Document paramDocument)
            : base(paramDocument, null, true)
        {
        }
        /// <summary>
        /// Copy constructor shared by Clone and CloneUndo.
        /// </summary>
        public BoundarySlabElement(BoundarySlabElement element)
            : base(element)
        {
        }
        /// <summary>
        /// Builds a fresh NcTree and makes a slab node from the given matrix and outline, extruded
        /// along +Z by slabProperties.Thickness; slabProperties must not be null because Thickness
        /// is read. Unlike the first constructor, this one does not call ConstructSolidGeometry.
        /// </summary>
        public BoundarySlabElement(Document paramDocument, Matrix34 matrix, Poly2 outline, BoundarySlabProperties slabProperties)
            : base(paramDocument, slabProperties, true)
        {
            NcTree bough = new NcTree();
            Bough = bough.Root.CreateSlabNode(true, "", matrix, outline, new Vector3(0, 0, 1), slabProperties.Thickness, 1);
        }

        #endregion

        #region Seriablisierung / De-Seriablisierung
        /// <summary>
        /// GetObjectData below writes only what the base writes, so the face groups and
        /// meshBoundaryList are not stored by this class.
        /// </summary>
        public BoundarySlabElement(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context) { }
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
        #endregion

        #region Property
        /// <summary>
        /// Returns the first BoundaryPropertries3D in objectProps, or null when there is none.
        /// Several members below dereference this inside try/catch, so a missing property object
        /// turns into their fallback value.
        /// </summary>
        [AssignableProperty(typeof(ResourceHelper), "strBoundaryPlural", AssignablePropertyType.ReadOnly)]
        public BoundaryPropertries3D BoundProps
        {
            get
            {
                foreach (object objectProp in objectProps)
                {
                    if (objectProp is BoundaryPropertries3D)
                        return objectProp as BoundaryPropertries3D;
                }
                return (null);
            }
        }
        /// <summary>
        /// Same scan as BoundProps but for BoundarySlabProperties; the first match wins if several
        /// are present.
        /// </summary>
        public BoundarySlabProperties SlabProps
        {
            get
            {
                foreach (object objectProp in objectProps)
                {
                    if (objectProp is BoundarySlabProperties)
                        return objectProp as BoundarySlabProperties;
                }
                return (null);
            }
        }
        /// <summary>
        /// Reads the base SlabProperties member, not the SlabProps scan above.
        /// </summary>
        public override Transform3D TextureTransform
        {
            get { return (SlabProperties.TextureTransform); }
        }
        /// <summary>
        /// Null when the parent is not a PsiDetail3DElement; DirtyMacroMesh and DataMacroMesh calls
        /// on it then throw.
        /// </summary>
        public PsiDetail3DElement ParentDetail
        {
            get
            {
                return (Parent as PsiDetail3DElement);
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// A fresh objectGuid makes the copy a separate object, while CloneUndo keeps the guid so
        /// the undo copy still identifies this element.
        /// </summary>
        public override object Clone()
        {
            BoundarySlabElement entElement = new BoundarySlabElement(this);
            entElement.objectGuid = Guid.NewGuid();
            return entElement;
        }

        public override object CloneUndo()
        {
            return new BoundarySlabElement(this);
        }
        #endregion

        /// <summary>
        /// Maps each name case to a resource key; any case value not listed falls through to the
        /// singular name.
        /// </summary>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Singular:
                    {
                        return (ResourceHelper.GetString("strBoundarySlab"));
                    }
                case TypeNameCase.Plural:
                    {
                        return (ResourceHelper.GetString("strBoundaryPlural"));
                    }
                case TypeNameCase.FirstCapital:
                    {
                        return (ResourceHelper.GetString("strBoundarySlabPlural"));
                    }
            }
            return (ResourceHelper.GetString("strBoundarySlab"));
        }

        #region Methodik - Physikalische Kenngrößen
        /// <summary>
        /// Any exception, including a null BoundProps, yields a one-element array holding a default
        /// entry, so callers get at least one entry on that path.
        /// </summary>
        public Boundary4108Entry[] GetBoundaryEntries()
        {
            try
            {
                return BoundProps.GetData();
            }
            catch
            {
                return new Boundary4108Entry[] { new Boundary4108Entry() };
            }
        }
        /// <summary>
        /// Falls back to adiabat when the boundary properties are missing or throw.
        /// </summary>
        public BoundaryType BoundType
        {
            get
            {
                try
                {
                    return BoundProps.BoundType;
                }
                catch
                {
                    return (BoundaryType.adiabat);
                }

            }
        }
        /// <summary>
        /// Falls back to white when the boundary properties are missing or throw.
        /// </summary>
        public Color BoundColor
        {
            get
            {
                try
                {
                    return BoundProps.BoundColor;
                }
                catch
                {
                    return (Color.White);
                }

            }
        }
        /// <summary>
        /// Three directions, matching the face groups returned by GetFaces for indices 0 to 2.
        /// </summary>
        public int CntFacesDirections { get { return (3); } }
        /// <summary>
        /// Index 0 gives the horizontal group and 1 the down group; any other value, including
        /// negatives and values above 2, gives the up group.
        /// </summary>
        public object GetFaces(int paramIdx)
        {
            if (paramIdx == 0) return (facesHori);
            if (paramIdx == 1) return (facesDown);
            return (facesUp__);
        }
        /// <summary>
        /// Unlike GetBoundaryEntries there is no catch here, so a null BoundProps throws to the
        /// caller.
        /// </summary>
        public Boundary4108Entry GetBoundaryEntry(int paramIdx)
        {
            return (BoundProps.GetData(paramIdx));
        }

        /// <summary>
        /// Returns true as soon as the modification carries selection, a dimension move or resize,
        /// or a referenced-element change; any other flag combination is refused.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.Selected))
            {
                return true;
            }
            if (FlagSet.AnyFlagsSet(modification, Modifications.DimensionMoved | Modifications.DimensionResized))
            {
                return true;
            }
            if (FlagSet.AnyFlagsSet(modification, Modifications.ReferenceElementModfied))
            {
                return true;
            }
            return false;
        }
        #endregion

        #region Methodik - The Essence of OOS
        /// <summary>
        /// The old visualization is disposed first so the base builds a new one. Exceptions are
        /// logged with their stack trace and not rethrown, so a failure after disposal can leave
        /// the element with no visualization.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
            try
            {
                if (visualizationObject != null)
                {
                    // Alte Darstellung entfernen
                    DisposeVisualizationObject(false);
                }
                base.ConstructSolidGeometry();
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
        }
        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);
        }
        public override bool SaveToSymbolFile
        {
            get { return (false); }
        }
        /// <summary>
        /// Reacts only when the sender is a BoundarySlabElement, not necessarily this one. Errors
        /// are logged, and base.UpdateModified runs afterwards in every case.
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                if (eventArgs.Sender is BoundarySlabElement)
                {
                    switch (eventArgs.Description)
                    {
                        case BaseObjectEventDescription.Destroy:
                            {
                                if (visualizationObject != null)
                                    // Alte Darstellung entfernen
                                    DisposeVisualizationObject(false);
                                // A parent that is not a PsiDetail3DElement makes this throw, and
                                // the surrounding catch logs it.
                                ParentDetail.DirtyMacroMesh(false);
                            }
                            break;
                        case BaseObjectEventDescription.PropertyChanged:
                            {
                                if (visualizationObject != null)
                                    // Alte Darstellung entfernen
                                    DisposeVisualizationObject(false);
                                // The geometry is rebuilt before the view manager update so that
                                // reinsertion picks up the new node; removal must precede
                                // insertion.
                                this.ConstructSolidGeometry();
                                Document.ViewManRemove(this, true);
                                Document.ViewManInsert(this, true);
                                break;
                            }
                    }
                }
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
            }
            base.UpdateModified(eventArgs);
        }

        #region GetVisualizationObject
        /// <summary>
        /// Builds one group node holding a single geometry node, with every surface added as a face
        /// in paramColor. paramOffset scales each face about its in-plane centroid; exactly 1 takes
        /// the unscaled path. With 0.9, a face whose in-plane corners are (0,0), (2,0), (2,2) and
        /// (0,2) has centroid (1,1), so (0,0) becomes (-1,-1), then (-0.9,-0.9), then (0.1,0.1).
        /// Any exception is logged and null is returned.
        /// </summary>
        internal static ISceneNode VisualizationObject(IMaterialList paramMaterialList, MacroMesh tmpPsiDetail3dMesh, List<MacroSolidSurface> paramMeshSolidSurfaces, Color paramColor, double paramOffset, Object paramTag)
        {
            try
            {
                // A null or empty list is replaced by one base material so index 0 exists; the
                // settings below go onto the result of Clone(false), not onto paramMaterialList[0]
                // itself.
                if ((paramMaterialList == null) || (paramMaterialList.Count <= 0))
                {
                    paramMaterialList = new MaterialList();
                    paramMaterialList.Add(SceneManager.CreateBaseMaterial());
                }
                IMaterial faceMaterial = paramMaterialList[0].Clone(false);
                faceMaterial.Transparency = 0;
                faceMaterial.TwoSided = true;
                faceMaterial.DiffuseIntensity = 0.9;
                faceMaterial.SpecularIntensity = 0.2;
                faceMaterial.BaseTexture = null;
                faceMaterial.SetBaseColor(paramColor);
                faceMaterial.SetSpecularColor(paramColor);

                // Only one geometry node is made and used; the tag links it to paramTag, and it
                // cannot be selected or take part in snapping.
                IGeometryNode[] geoFaceN = new IGeometryNode[1];
                for (int i = 0; i <1; i++)
                {
                    geoFaceN[i] = SceneManager.CreateGeometryNode();
                    geoFaceN[i].Material = faceMaterial;
                    geoFaceN[i].SolidMaterialIndex = i;
                    geoFaceN[i].Tag = paramTag;
                    geoFaceN[i].Selectable = false;
                    geoFaceN[i].SnapTarget = false;
                    geoFaceN[i].SnapSource = false;
                }
                IGeometryNode tmpGoemetryNode = geoFaceN[0];
                int cntSurface = 0;
                foreach (MacroSolidSurface tmpPsiDetail3dMeshSolidSurface in paramMeshSolidSurfaces)
                {
                    // Stops after 100000 surfaces, and any surfaces after that are not drawn.
                    if (++cntSurface > 1e5) break;
                    if (paramOffset != 1)
                    {
                        // Surfaces without a plane are drawn unscaled from raw mesh coordinates,
                        // using x and y as texture coordinates.
                        Plane surfacePlane = tmpPsiDetail3dMeshSolidSurface.GetPlane(tmpPsiDetail3dMesh);
                        if (surfacePlane != null)
                        {
                            // The inverse plane matrix maps world points to 2D plane coordinates,
                            // so the polygon can be scaled in the face's own plane.
                            Matrix34 inverseMatrix = surfacePlane.CreateInverseMatrix().GetMatrix34();
                            Poly2 tmpPoly2 = new Poly2();
                            foreach (int surfaceCoordIndex in tmpPsiDetail3dMeshSolidSurface.indexList)
                            {
                                int pntId = tmpPoly2.Points.Add(inverseMatrix.MultPointUV(tmpPsiDetail3dMesh.coords[surfaceCoordIndex].coord));
                            }
                            Vector2 surfaceCentroid = tmpPoly2.GetCentroid();
                            tmpPoly2.Translate(-surfaceCentroid.x, -surfaceCentroid.y);
                            tmpPoly2.Scale(paramOffset, paramOffset);
                            tmpPoly2.Translate(surfaceCentroid.x, surfaceCentroid.y);
                            // Invert changes inverseMatrix in place, turning it back into a
                            // plane-to-world matrix, so it must come after all points are
                            // projected. The 2D point also serves as the texture coordinate.
                            inverseMatrix.Invert();
                            foreach (Vector2 pnt2 in tmpPoly2.Points)
                            {
                                tmpGoemetryNode.AddVertex(inverseMatrix.MultPoint(pnt2.x, pnt2.y, 0.0), pnt2);
                            }
                            tmpGoemetryNode.AddFace();
                        }
                        else
                        {
                            foreach (int surfaceCoordIndex in tmpPsiDetail3dMeshSolidSurface.indexList)
                            {
                                Vector3 nodeCoord = tmpPsiDetail3dMesh.coords[surfaceCoordIndex].coord;
                                tmpGoemetryNode.AddVertex(nodeCoord.x, nodeCoord.y, nodeCoord.z, nodeCoord.x, nodeCoord.y);
                            }
                            tmpGoemetryNode.AddFace();
                        }
                    }
                    else
                    {
                        foreach (int surfaceCoordIndex in tmpPsiDetail3dMeshSolidSurface.indexList)
                        {
                            Vector3 nodeCoord = tmpPsiDetail3dMesh.coords[surfaceCoordIndex].coord;
                            tmpGoemetryNode.AddVertex(nodeCoord.x, nodeCoord.y, nodeCoord.z, nodeCoord.x, nodeCoord.y);
                        }
                        tmpGoemetryNode.AddFace();
                    }
                }
                IGroupNode geoVisScene = SceneManager.CreateGroupNode();
                geoVisScene.Tag = paramTag;
                int childIdx = geoVisScene.AddChild(tmpGoemetryNode);
                return geoVisScene;
            }
            catch (Exception exc)
            {
                Logging.Log(null, exc.StackTrace, LoggingType.Error);
                return (null);
            }
        }
        /// <summary>
        /// Returns null for a missing or empty face group. It also filters by type: with adiabat
        /// true only adiabatic entries pass, and with false only non-adiabatic ones, so one call of
        /// each kind splits the faces between them. The entry's color colors the face and the entry
        /// itself becomes the node tag.
        /// </summary>
        ISceneNode GeoNodeVisualizationObject(bool adiabat, IMaterialList paramMaterialList, GeoNodeSurface paramFaces, Boundary4108Entry paramBoundProps, Double paramOffset)
        {
            if (paramFaces == null) return (null);
            if (paramFaces.Surfaces == null) return (null);
            if (paramFaces.Surfaces.Count < 1) return (null);
            if ((adiabat) && (paramBoundProps.type != BoundaryType.adiabat)) return (null);
            if ((!adiabat) && (paramBoundProps.type == BoundaryType.adiabat)) return (null);
            return (VisualizationObject(paramMaterialList, ParentDetail.DataMacroMesh, paramFaces.Surfaces, paramBoundProps.color, paramOffset, paramBoundProps));
        }
        /// <summary>
        /// Tries the three face groups in the fixed order 0, 1, 2 with their matching entries and
        /// drops nulls, so the list holds zero to three nodes. There is no catch, so a null
        /// BoundProps throws.
        /// </summary>
        public List<ISceneNode> GetAdiabatVisualizationObject(bool adiabat, IMaterialList paramMaterialList, double paramOffset)
        {
            List<ISceneNode> visualizationObjectList = new List<ISceneNode>();
            ISceneNode generatedNode;
            generatedNode = GeoNodeVisualizationObject(adiabat, paramMaterialList, FacesHori, this.BoundProps.GetData(0), paramOffset);
            if (generatedNode != null)
                visualizationObjectList.Add(generatedNode);
            generatedNode = GeoNodeVisualizationObject(adiabat, paramMaterialList, FacesDown, this.BoundProps.GetData(1), paramOffset);
            if (generatedNode != null)
                visualizationObjectList.Add(generatedNode);
            generatedNode = GeoNodeVisualizationObject(adiabat, paramMaterialList, FacesUp__, this.BoundProps.GetData(2), paramOffset);
            if (generatedNode != null)
                visualizationObjectList.Add(generatedNode);
            return (visualizationObjectList);
        }
        /// <summary>
        /// Draws meshBoundaryList shrunk to 0.9 about each face centroid and lifted along the plane
        /// normal. Any exception returns a fresh geometry node rather than null.
        /// </summary>
        internal ISceneNode VisualizationObject(IMaterialList paramMaterialList)
        {
            ISceneNode tmpISceneNode;
            try
            {
                if ((meshBoundaryList == null) || (meshBoundaryList.Count < 1))
                {
                    tmpISceneNode = null;
                }
                else
                {
                    tmpISceneNode = SceneManager.CreateGeometryNode();
                    if ((paramMaterialList == null) || (paramMaterialList.Count <= 0))
                    {
                        paramMaterialList = new MaterialList();
                        paramMaterialList.Add(SceneManager.CreateBaseMaterial());
                    }
                    IMaterial faceMaterial = paramMaterialList[0].Clone(false);
                    faceMaterial.Transparency = 0;
                    faceMaterial.TwoSided = true;
                    faceMaterial.DiffuseIntensity = 1; ;
                    faceMaterial.SpecularIntensity = 0;
                    faceMaterial.BaseTexture = null;

                    // One geometry node is made per material with SolidMaterialIndex i, all
                    // sharing faceMaterial, but faces are only added to the first.
                    IGeometryNode[] geoFaceN = new IGeometryNode[paramMaterialList.Count];
                    for (int i = 0; i < paramMaterialList.Count; i++)
                    {
                        geoFaceN[i] = SceneManager.CreateGeometryNode();
                        geoFaceN[i].Material = faceMaterial;
                        geoFaceN[i].SolidMaterialIndex = i;
                    }
                    IGeometryNode tmpGoemetryNode = geoFaceN[0];
                    MacroMesh tmpPsiDetail3dMesh = ParentDetail.DataMacroMesh;
                    int cntSurface = 0;
                    foreach (MacroSolidSurface tmpPsiDetail3dMeshSolidSurface in MeshBoundaryList)
                    {
                        if (++cntSurface > 1e5) break;
                        Plane surfacePlane = tmpPsiDetail3dMeshSolidSurface.GetPlane(tmpPsiDetail3dMesh);
                        if (surfacePlane != null)
                        {
                            Matrix34 inverseMatrix = surfacePlane.CreateInverseMatrix().GetMatrix34();
                            Poly2 tmpPoly2 = new Poly2();
                            foreach (int surfaceCoordIndex in tmpPsiDetail3dMeshSolidSurface.indexList)
                            {
                                int pntId = tmpPoly2.Points.Add(inverseMatrix.MultPointUV(tmpPsiDetail3dMesh.coords[surfaceCoordIndex].coord));
                            }
                            Vector2 surfaceCentroid = tmpPoly2.GetCentroid();
                            tmpPoly2.Translate(-surfaceCentroid.x, -surfaceCentroid.y);
                            tmpPoly2.Scale(0.9, 0.9);
                            tmpPoly2.Translate(surfaceCentroid.x, surfaceCentroid.y);
                            // Lifts the face by 0.002 along the plane normal; with a normal of
                            // (0,0,1), a vertex at z 1.0 lands at z 1.002. The no-plane branch
                            // below gets neither the lift nor the shrink.
                            Vector3 normalOffset = surfacePlane.Normal * 2e-3;
                            inverseMatrix.Invert();
                            foreach (Vector2 pnt2 in tmpPoly2.Points)
                            {
                                tmpGoemetryNode.AddVertex(inverseMatrix.MultPoint(pnt2.x, pnt2.y, 0.0) + normalOffset, pnt2);
                            }
                            tmpGoemetryNode.AddFace();
                        }
                        else
                        {
                            foreach (int surfaceCoordIndex in tmpPsiDetail3dMeshSolidSurface.indexList)
                            {
                                Vector3 nodeCoord = tmpPsiDetail3dMesh.coords[surfaceCoordIndex].coord;
                                tmpGoemetryNode.AddVertex(nodeCoord.x, nodeCoord.y, nodeCoord.z, nodeCoord.x, nodeCoord.y);
                            }
                            tmpGoemetryNode.AddFace();
                        }
                    }
                    // wenn nur ein Material
                    if (geoFaceN.Length == 1)
                    {
                        tmpISceneNode = geoFaceN[0];
                    }
                    else
                    {
                        tmpISceneNode = SceneManager.CreateGroupNode();
                        for (int i = 0; i < paramMaterialList.Count; i++)
                        {
                            if (geoFaceN[i] != null)
                            {
                                tmpISceneNode.AddChild(geoFaceN[i]);
                            }
                        }
                    }
                }
            }
            catch
            {
                tmpISceneNode = SceneManager.CreateGeometryNode();
            }
            return (tmpISceneNode);
        }
        /// <summary>
        /// When selected, the base builds the node and outlines are redrawn; if that throws, it
        /// falls through to the normal path and the base builder runs a second time. In wireframe
        /// mode the base node is returned unchanged. Otherwise the first visualization material
        /// takes the boundary color with 0.75 transparency, unless the element is hidden or has no
        /// boundary properties.
        /// </summary>
        public override ISceneNode GetVisualizationObject()
        {
            if (IsSelected)
            {
                try
                {
                    // The method returns the visualizationObject field rather than the base call's
                    // return value.
                    ISceneNode baseNode = base.GetVisualizationObject();
                    SceneDrawing.RedrawOutlines(this, visualizationObject);
                    return visualizationObject;
                }
                catch { }
            }
            base.GetVisualizationObject();
            if ((SceneDrawing.TryDrawWireframe(this, visualizationObject)))
            {
                // Eigenschaftsbehandlung
                return visualizationObject;
            }
            // die Property aus dem Bauteil nehmen
            BoundaryPropertries3D boundProps = BoundProps;
            if (boundProps != null)
            {
                if (!IsHide)
                {
                    // Vorbelegung des Materials
                    IMaterial faceMaterial = VisualizationMaterials[0];
                    faceMaterial.BaseColor = new Color4(boundProps.BoundColor);
                    faceMaterial.DiffuseIntensity = 0.9;
                    faceMaterial.SpecularIntensity = 0;
                    faceMaterial.BaseTexture = null;
                    SceneDrawing.SetTransparency(this, visualizationObject, boundProps.BoundColor, 0.75);
                }
            }
            return visualizationObject;
        }

        #endregion
        #endregion

        #region ToolTipInfo
        /// <summary>
        /// Builds the singular name, then one block per entry index 0, 1 and 2, each a header line
        /// followed by its four values at two decimals, so a psiTemp of 0.126 prints as 0.13.
        /// Missing boundary properties throw here; the error is logged and the base tooltip text is
        /// returned instead.
        /// </summary>
        public override String GetToolTipInfoObjectText()
        {
            try
            {
                BoundaryPropertries3D tmpBoundaryPropertries = BoundProps;
                String objStr = ResourceHelper.GetString("strBoundarySlab");
                Boundary4108Entry tmpBoundData = tmpBoundaryPropertries.GetData(0);
                objStr += "\n";
                objStr += ResourceHelper.GetString("propBounadaryTypHori") + ")";
                objStr += "\n";
                objStr += string.Format("psi-T.: {0:0.00} W/m²K | psi-R[m²K/W]: {1:0.00} | f-T.: {2:0.00} °C | f-R: {3:0.00} m²K/W", tmpBoundData.psiTemp, tmpBoundData.psiRs, tmpBoundData.fTemp, tmpBoundData.fRs);
                Boundary4108Entry tmpBoundDataDown = tmpBoundaryPropertries.GetData(1);
                objStr += "\n";
                objStr += ResourceHelper.GetString("propBounadaryTypDown") + ")";
                objStr += "\n";
                objStr += string.Format("psi-T.: {0:0.00} W/m²K | psi-R[m²K/W]: {1:0.00} | f-T.: {2:0.00} °C | f-R: {3:0.00} m²K/W", tmpBoundDataDown.psiTemp, tmpBoundDataDown.psiRs, tmpBoundDataDown.fTemp, tmpBoundDataDown.fRs);
                Boundary4108Entry tmpBoundataUp_ = tmpBoundaryPropertries.GetData(2);
                objStr += "\n";
                objStr += ResourceHelper.GetString("propBounadaryTypUp") + ")";
                objStr += "\n";
                objStr += string.Format("psi-T.: {0:0.00} W/m²K | psi-R[m²K/W]: {1:0.00} | f-T.: {2:0.00} °C | f-R: {3:0.00} m²K/W", tmpBoundataUp_.psiTemp, tmpBoundataUp_.psiRs, tmpBoundataUp_.fTemp, tmpBoundataUp_.fRs);
                objStr += "\n";
                return (objStr);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return (base.GetToolTipInfoObjectText());
            }
        }
        public override ObjectToolTipInfo GetToolTipInfoCustomize(Point point, ViewMapGeo viewMap)
        {
            return (base.GetToolTipInfoCustomize(point, viewMap));
        }
        public override ObjectToolTipInfo GetToolTipInfo()
        {
            return (base.GetToolTipInfo());
        }
        #endregion

        /// <summary>
        /// Before adding each non-null group, it stamps the group's BoundaryEntry with the current
        /// entry of the same index, changing the shared face objects. Null groups are skipped, so
        /// list positions do not match the indices 0 to 2 when a group is missing.
        /// </summary>
        public List<GeoNodeSurface> GetBoundaryFaces()
        {
            List<GeoNodeSurface> tmpGeoNodeSurfaceList = new List<GeoNodeSurface>();

            if (facesHori != null)
            {
                FacesHori.BoundaryEntry = this.BoundProps.GetData(0);
                tmpGeoNodeSurfaceList.Add(facesHori);

            }
            if (facesDown != null)
            {
                FacesDown.BoundaryEntry = this.BoundProps.GetData(1);
                tmpGeoNodeSurfaceList.Add(facesDown);
            }
            if (facesUp__ != null)
            {
                FacesUp__.BoundaryEntry = this.BoundProps.GetData(2);
                tmpGeoNodeSurfaceList.Add(facesUp__);
            }
            return (tmpGeoNodeSurfaceList);
        }
    }
}
