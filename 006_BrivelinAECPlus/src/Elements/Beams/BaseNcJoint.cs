/*
 * Defines an abstract document element for joints whose shape and name live in a node, reached as
 * Bough through its first joint properties object. Whenever properties change, it keeps the
 * element's visualization materials in step with the material list of its first AECProperties.
 * This happens at construction, after dialog data is applied and after references are rebuilt.
 * When a referenced steel girder is added or removed, it rebuilds its solids and re-inserts
 * itself, and any girders that OnClipElement accepts, into the document's views.
 * ConstructSolidGeometry is empty here, so all solids come from an override. Both view insertions
 * do nothing while the solids collection is null or empty.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using Brivelin.AECPlus.Resources;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

namespace Brivelin.AECPlus.Elements.Beams
{
    [Serializable]
    public abstract class BaseNcJoint : AECElement, ISerializable
    {
        #region 생성자

        /// <summary>
        /// Adds the properties to the element and, when asked, gives them their own copies of the
        /// visualization materials before the materials are linked to this element. Null properties
        /// leave the element with no properties at all.
        /// </summary>
        public BaseNcJoint(Document doc, AECProperties properties, bool cloneVisuMat)
          : base(doc)
        {
            if (properties != null)
            {
                objectProps.Add(properties);

                if (cloneVisuMat)
                {
                    properties.Materials.CloneOrInstantiateVisuMaterials();
                }

                // If this element's visualization list exists but is still empty, each material's
                // old visualization index is cleared first. Without this, an index could point
                // into a list that has no entries yet; with it, UpdateVisuMaterials can assign
                // fresh indices.
                if (visualizationMaterials != null)
                {
                    if (visualizationMaterials.Count < 1)
                    {
                        foreach (AECMaterial material in properties.Materials)
                        {
                            material.ResetVisuMaterialIndex();
                        }
                    }
                }

                // Links the property materials to this element's visualization material list.
                // OnAppliedData, OnReconstructReferences and CopyMaterialFrom repeat this step
                // after their own changes.
                properties.Materials.UpdateVisuMaterials(visualizationMaterials);
            }
        }


        #region 복사 생성자

        /// <summary>
        /// Copies only what the base element copies; the joint itself adds no fields to copy.
        /// </summary>
        public BaseNcJoint(BaseNcJoint src)
          : base(src)
        {
        }

        #endregion

        #region 기타 객체를 인수로 하는 생성자

        #endregion

        #region 파일 읽기/쓰기,복사 생성자

        public BaseNcJoint(SerializationInfo info, StreamingContext context)
          : base(info, context)
        {
        }

        #endregion

        #region override 속성값 리턴

        #endregion

        #endregion

        #region 메모리 관련 함수

        #endregion

        #region 파일 읽기/쓰기,복사

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion

        #region 생성 복사

        /// <summary>
        /// Clone and CloneUndo are left to each concrete joint, which decides whether the copy gets
        /// a new guid.
        /// </summary>
        public abstract override object Clone();

        public abstract override object CloneUndo();

        #endregion

        #region 업데이트

        /// <summary>
        /// Re-syncs materials first, then acts on why the data was applied. Undo only refreshes the
        /// existing scene nodes and returns without rebuilding. Ok does nothing more. Apply
        /// rebuilds the solids and the visualization object. If the event, or its inner arguments,
        /// are null, it rebuilds as for Apply. Any other reason ends after the material sync.
        /// </summary>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            AECProperties props = GetAECProperties;

            if (props != null)
            {
                props.Materials.UpdateVisuMaterials(visualizationMaterials);
            }

            if (eventArgs != null && eventArgs.EventArgs != null)
            {
                switch (eventArgs.EventArgs.Reason)
                {
                    case DialogChangeReason.Undo:
                        {
                            // Undo restores data but reuses the current visualization object, so
                            // only its materials and texture transforms are pushed down again.
                            RefreshVisualizationMaterials();
                            return;
                        }
                    case DialogChangeReason.Ok:
                        {
                            break;
                        }

                    case DialogChangeReason.Apply:
                        {
                            ConstructSolidGeometry();
                            visualizationObject = CreateVisualizationObject();

                            break;
                        }
                }
            }

            else
            {
                ConstructSolidGeometry();
                visualizationObject = CreateVisualizationObject();
            }
        }

        /// <summary>
        /// Runs after references are rebuilt. It re-syncs materials, then moves the current Bough
        /// under the root of a new NcTree and stores the node that InsertBough returns. Any
        /// exception, including one from a missing joint properties object, is logged at Debug
        /// level with its stack trace and then swallowed.
        /// </summary>
        public override void OnReconstructReferences()
        {
            try
            {
                base.OnReconstructReferences();

                AECProperties props = GetAECProperties;

                if (props != null)
                {
                    props.Materials.UpdateVisuMaterials(visualizationMaterials);
                }

                if (Bough != null)
                {
                    NcTree tree = new NcTree();

                    Bough = (tree.Root as NcNode).InsertBough(Bough) as NcNode;
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// Rebuilds the solids after the base class has reconstructed its own geometry.
        /// </summary>
        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();

            ConstructSolidGeometry();
        }


        #endregion

        #region 커맨드(Undo,Redo)

        /// <summary>
        /// Returns true when any of the ObjectAltering flags is set in the modification; every
        /// other modification is refused.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.ObjectAltering) == true)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Decides whether a jointed girder must be redrawn after this joint changes. The default
        /// of false means no girder is re-inserted in OnBaseObjectNotification.
        /// </summary>
        public virtual bool OnClipElement(AECElement element)
        {
            return false;
        }

        #endregion

        #region 프로퍼티

        #endregion

        #region 연관

        #endregion

        #region 엔진 재명령

        #endregion

        #region 뷰

        /// <summary>
        /// Does nothing while there are no solids. In a top view, it draws every face polygon of
        /// every solid with default line and fill properties and all behaviour flags, and skips the
        /// base drawing. Other views fall through to the base representation.
        /// </summary>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                if (solids == null)
                {
                    return;
                }

                if (solids.Count < 1)
                {
                    return;
                }

                if (viewMan is ViewManTopView)
                {
                    foreach (Solid solid in solids)
                    {
                        foreach (Poly3Ex poly in solid.FacesPolys())
                        {

                            // Faces whose polygon has no contour are skipped, so empty outlines
                            // are never inserted.
                            if (poly.Contours.Count >= 1)
                            {
                                viewMan.InsertPoly3Ex(
                                    this,
                                    poly,
                                    new LineProperties(),
                                    new FillProperties(),
                                    V2DObjectBehaviorFlags.All);
                            }
                        }
                    }

                    return;
                }

                base.Insert2DRep(viewMan);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// Hands off to the base 3D representation only once at least one solid exists. Exceptions
        /// are logged and swallowed.
        /// </summary>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
            try
            {
                if (solids == null)
                {
                    return;
                }

                if (solids.Count < 1)
                {
                    return;
                }

                base.Insert3DRep(viewMan);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);
            }
        }


        #endregion

        #region 외부 인터페이스

        /// <summary>
        /// Only reacts when a BaseSteelGirder sends ReferencedAdded or ReferencedRemoved. Every
        /// other sender or description gets only the base handling.
        /// </summary>
        protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
        {
            base.OnBaseObjectNotification(eventArgs);
            if (eventArgs.Sender is BaseSteelGirder)
            {
                switch (eventArgs.Description)
                {
                    case BaseObjectEventDescription.ReferencedAdded:
                    case BaseObjectEventDescription.ReferencedRemoved:
                        {
                            ConstructSolidGeometry();

                            //view 에 의해 자동으로 빈공간이 잘라지지 않기위해 수동으로 처리
                            foreach (AECElement element in GetJointedElements())
                            {
                                // Jointed elements that are not BaseSteelGirder reach
                                // OnClipElement as null. Each element it accepts is removed from
                                // the views and inserted again.
                                if (OnClipElement(element as BaseSteelGirder))
                                {
                                    Document.ViewManRemove(element, true);
                                    Document.ViewManInsert(element, true);
                                }
                            }

                            // This joint is re-inserted last, so the views pick up the solids
                            // rebuilt above.
                            Document.ViewManRemove(this, true);
                            Document.ViewManInsert(this, true);

                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Takes the element out of the views, rebuilds its solids and inserts it again. If the
        /// rebuild throws, the error is logged and the insert step does not run.
        /// </summary>
        public void CreateBaseNcJointViewObject()
        {
            try
            {
                Document.ViewManRemove(this, true);
                ConstructSolidGeometry();
                Document.ViewManInsert(this, true);
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// Raises a TextChanged notification for this element. Since that case does no work here,
        /// the effect is whatever base.UpdateModified does.
        /// </summary>
        public void CallUpdateModifiedObjectChanged()
        {
            UpdateModified(new BaseObjectEventArgs(this, BaseObjectEventDescription.TextChanged, null));
        }

        /// <summary>
        /// Every case in the switch only breaks, so a BaseNcJoint sender gets no extra handling
        /// here. The base call at the end still runs every time, because exceptions inside the try
        /// are logged and not rethrown.
        /// </summary>
        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {

            try
            {
                if (eventArgs.Sender is BaseNcJoint)
                {

                    switch (eventArgs.Description)
                    {
                        #region TextChanged)

                        case BaseObjectEventDescription.TextChanged:

                            break;
                        #endregion

                        #region DescriptionChanged //

                        case BaseObjectEventDescription.DescriptionChanged://  Description Type Change

                            break;

                        #endregion

                        #region ColorChanged
                        case BaseObjectEventDescription.ColorChanged:

                            break;
                        #endregion

                        #region LengthChanged,WidthChanged,HeightChanged

                        case BaseObjectEventDescription.LengthChanged:
                        case BaseObjectEventDescription.WidthChanged:
                        case BaseObjectEventDescription.HeightChanged:

                            break;
                        #endregion

                        #region Bough -> NodeChanged
                        case BaseObjectEventDescription.NodeChanged:

                            break;
                        #endregion

                        #region MatrixChanged

                        case BaseObjectEventDescription.MatrixChanged:// Matrix Changed

                            break;
                        #endregion

                        #region GeometryChanged

                        case BaseObjectEventDescription.GeometryChanged:// Geometry Change

                            break;
                        #endregion

                        #region ReferencedAdded,ReferencedRemoved
                        case BaseObjectEventDescription.ReferencedAdded:
                        case BaseObjectEventDescription.ReferencedRemoved:
                            break;
                        #endregion
                    }

                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);

            }
            base.UpdateModified(eventArgs);
        }
        #endregion

        #region ElementRenderer

        /// <summary>
        /// Leaves the solids untouched; concrete joints build the geometry that Insert2DRep and
        /// Insert3DRep depend on.
        /// </summary>
        public override void ConstructSolidGeometry()
        {
        }

        #endregion

        #region 멤버 변수

        #endregion

        #region 메소드 오버라이딩





        #endregion

        #region 대변

        /// <summary>
        /// Ignores a null material. Otherwise it copies the values into the joint properties'
        /// material, clears that material's visualization index and re-links it, so it gets a
        /// current slot in visualizationMaterials.
        /// </summary>
        public void CopyMaterialFrom(AECMaterial material)
        {
            if (material == null)
            {
                return;
            }
            try
            {
                if (material != null)
                {
                    AECMaterial mat = NcJointProperties.Material as AECMaterial;

                    mat.CopyValuesFrom(material);

                    mat.ResetVisuMaterialIndex();
                    mat.UpdateVisuMaterials(visualizationMaterials);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);

            }
        }

        /// <summary>
        /// Maps the unit X vector through the matrix and subtracts the origin, which leaves the
        /// matrix's X direction without its translation. For example, with no rotation and origin
        /// (5,0,0), X maps to (6,0,0), giving direction (1,0,0). The plane is built from the origin
        /// and this direction; on any exception it returns null.
        /// </summary>
        public PlanePN GetPlaneFromMatrix(Matrix4 m4)
        {
            try
            {
                Vector3 dir = Matrix4.Multiply(m4, Vector3.unitX) - m4.Origin;

                return new PlanePN(m4.Origin, dir);

            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);

                return null;
            }
        }

        #endregion

        #region 외부 인터페이스

        /// <summary>
        /// Looks up each referenced guid in the document and keeps only the objects that are
        /// AECNcNodeElement. Guids that cannot be found, or that point to other types, are dropped.
        /// On an exception it returns an empty list, so callers never get null.
        /// </summary>
        public List<AECElement> GetJointedElements()
        {
            try
            {
                List<AECElement> jointElements = new List<AECElement>();

                if (ReferencedGuids != null)
                {
                    for (IGuidEnumerator enumerator = ReferencedGuids.GetEnumerator(); enumerator.MoveNext();)
                    {
                        Guid guid = enumerator.Current;
                        AECNcNodeElement element = Document.FindBaseObjectByGuid(guid) as AECNcNodeElement;

                        if (element != null)
                        {
                            jointElements.Add(element);
                        }
                    }
                }

                return jointElements;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);

                return new List<AECElement>();
            }
        }

        /// <summary>
        /// Returns the first AECProperties among the element's properties, or null if there is
        /// none.
        /// </summary>
        public AECProperties GetAECProperties
        {
            get
            {
                for (IBasePropertiesEnumerator enumerator = Properties.GetEnumerator(); enumerator.MoveNext();)
                {
                    AECProperties result = enumerator.Current as AECProperties;

                    if (result != null)
                    {
                        return result;
                    }
                }

                return null;
            }
        }

        /// <summary>
        /// Checks the first properties slot first, then scans the whole collection. If no
        /// BaseNcJointProperties is found, it logs a warning and returns null.
        /// </summary>
        public BaseNcJointProperties NcJointProperties
        {
            get
            {
                BaseNcJointProperties result = Properties[0] as BaseNcJointProperties;

                if (result != null)
                {
                    return result;
                }

                for (IBasePropertiesEnumerator enumerator = Properties.GetEnumerator(); enumerator.MoveNext();)
                {
                    result = enumerator.Current as BaseNcJointProperties;

                    if (result != null)
                    {
                        return result;
                    }
                }

                Logging.Log(this, "Properties is null", LoggingType.Warning);

                return result;
            }
        }

        /// <summary>
        /// Reads and writes the node on the joint properties. If NcJointProperties is null, any
        /// access throws.
        /// </summary>
        public NcNode Bough
        {
            get
            {
                return NcJointProperties.Bough;
            }
            set
            {
                NcJointProperties.Bough = value;
            }
        }

        #endregion

        #region 내부 인터페이스

        /// <summary>
        /// Starts the recursive refresh at the root visualization object; it does nothing before
        /// one exists.
        /// </summary>
        private void RefreshVisualizationMaterials()
        {
            if (visualizationObject == null) { return; }

            RefreshVisualizationMaterials(visualizationObject);

        }

        /// <summary>
        /// 비쥬얼 오브젝트와 그 하위 노드를 순환하며 재질과 텍스처 변환을 업데이트 한다.
        /// </summary>
        private void RefreshVisualizationMaterials(ISceneNode visu)
        {
            try
            {
                if (visu == null)
                {
                    return;
                }

                // A node is updated only when its material index falls inside
                // visualizationMaterials. Nodes with a negative or too-large index keep their
                // material, but their children are still visited.
                if (visu.SolidMaterialIndex >= 0 && visu.SolidMaterialIndex < visualizationMaterials.Count)
                {
                    visu.Material.CopyFrom(visualizationMaterials[visu.SolidMaterialIndex], false);
                    // Every refreshed node takes the same texture transform from the joint
                    // properties.
                    visu.TextureTransform.CopyValuesFrom(NcJointProperties.TextureTransform);
                }

                // Walks the children depth-first, so the whole scene subtree below the root is
                // covered.
                for (int i = 0; i < visu.ChildCount; ++i)
                {
                    RefreshVisualizationMaterials(visu.GetChild(i));
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Debug);
            }
        }

        /// <summary>
        /// Returns the first material of the first AECProperties, or null when the element has no
        /// AECProperties.
        /// </summary>
        public IAECMaterial Material
        {
            get
            {
                AECProperties properties = GetAECProperties;

                if (properties == null) { return null; }

                return properties.Materials[0];
            }
        }

        public abstract Transform3D TextureTransform
        {
            get;
        }

        #endregion

        #region 이벤트 프로시저

        #endregion
    }
}
