/*
 * Abstract base for DortaRo elements that keeps hide and wireframe flags and a list of GUIDs of
 * other elements whose changes make it rebuild its solid geometry. Document notifications from
 * other NcElement instances add or remove those GUIDs, then run a fixed refresh sequence: remove
 * the element from the view manager, drop its visualization object, call ConstructSolidGeometry,
 * and insert it again. Move, Rotate and Transform pass their matrix on to the Bough node, which
 * subclasses supply by overriding the Bough property. Serialization writes object version 4, and
 * loading reads the GUID list from version 3 and the hide flag from version 4. Material and
 * property lookups take the first matching entry in Properties.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;

using Brivelin.CySolid.Collections;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;

using Brivelin.PrilaZo;
using Brivelin.CyNcStruct;


namespace DortaRo.Elements
{
    [Brivelin.PrilaZo.SerializableObject(Brivelin.PrilaZo.SerializableFlags.None)]
    public abstract class NcElement : Brivelin.CyAEC.Elements.AECElement, Brivelin.CyAEC.Elements.IAECTreeElement, System.Runtime.Serialization.ISerializable, INcElement, ICloneable
    {
        /// <summary>
        /// Saved since object version 4, so data of earlier versions loads with false.
        /// </summary>
        private bool isHide = false;
        /// <summary>
        /// GetObjectData doesn't write this field, so it is false after loading. Deselect clears it
        /// and rebuilds the visualization object.
        /// </summary>
        private bool isWireFrame;
        /// <summary>
        /// GUIDs of other elements tied to this one. An ObjectChanged notification from an unlisted
        /// NcElement adds its GUID, and deletion of a listed element removes it.
        /// NcElementUtils.DifferenceSolids subtracts the first solid of each listed element. It is
        /// read back as "guidElDiff" when the stored version is above 2.
        /// </summary>
        private Brivelin.CyCore.Collections.GuidCollList guidElementCollDiffs = new Brivelin.CyCore.Collections.GuidCollList();

        #region ICloneable Members
        public abstract override object Clone();
        public abstract override object CloneUndo();
        #endregion ICloneable Members

        #region Konstruktoren
        // Konstruktionsparameter
        /// <summary> Initializes a new instance of the <see cref="NcElement" /> class.
        /// </summary>
        /// <param name="doc"></param>
        public NcElement(Brivelin.CyCore.Document doc): base(doc) { }

        /// <summary>
        /// Copies both flags and adds the GUID entries to this instance's own list, so later edits
        /// to either element's list don't affect the other.
        /// </summary>
        public NcElement(NcElement src): base(src)
        {
            this.isHide = src.isHide;
            this.isWireFrame = src.isWireFrame;
            this.guidElementCollDiffs.AddRange(src.guidElementCollDiffs);
        }
        #endregion Konstruktoren

        public NcElement(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // These version checks keep older data loadable: the GUID list exists from version 3
            // and the hide flag from version 4. Below those versions the field initializers stay
            // in effect.
            if (this.ObjectVersion > 2)
            {
                this.guidElementCollDiffs = (GuidCollList)info.GetValue("guidElDiff", typeof(GuidCollList));
            }
            if(this.ObjectVersion > 3)
            {
                this.isHide = (bool)info.GetValue("IsHide", typeof(bool));
            }
        }

        public Brivelin.CyCore.Collections.GuidCollList DiffElementGuids
        {
            get { return this.guidElementCollDiffs; }
        }
        #region INcElement Members
        public bool IsHide
        {
            get { return this.isHide; }
            set { this.isHide = value; }
        }
        public bool IsWireFrame
        {
            get { return this.isWireFrame; }
            set { this.isWireFrame = value; }
        }
        #endregion INcElement Members
        /// <summary> Gibt serialisierte Daten im angegebenen SerializationInfo-Container aus.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The version is set to 4 before the base writes its data. This matches the two
            // entries added below, which the deserialization constructor reads only for versions
            // above 2 and above 3.
            this.ObjectVersion = 4;
            base.GetObjectData(info, context);
            info.AddValue("guidElDiff", this.guidElementCollDiffs);
            info.AddValue("IsHide", this.isHide);
        }


        /// <summary>
        /// Removes this element's references to every listed element that doc still resolves to an
        /// AECElement, then empties the list. GUIDs that resolve to nothing are skipped but still
        /// cleared. An empty list leaves everything as it is.
        /// </summary>
        public void RemoveDiffElementReferences(Brivelin.CyCore.Document doc)
        {
            try
            {
                 if (this.DiffElementGuids.Count > 0)
                {
                    Brivelin.CyCore.Collections.IGuidEnumerator gEnum = this.DiffElementGuids.GetEnumerator();
                    Brivelin.CyAEC.Elements.AECElement ele;
                    while (gEnum.MoveNext())
                    {
                        ele = doc.FindBaseObjectByGuid(gEnum.Current) as Brivelin.CyAEC.Elements.AECElement;
                        if (ele != null)
                        {
                            if (base.HasReferenceTo(ele))
                            {
                                base.RemoveReferenceTo(ele);
                            }
                        }
                    }
                    this.guidElementCollDiffs.Clear();
                }

            }
            catch (System.Exception)
            {
            }
        }


        /// <summary>
        /// Adds a reference only when none exists yet. Returns true when one was added and false
        /// when it was already present, so callers can tell whether anything changed.
        /// </summary>
        public bool SetReferenceTo(Brivelin.CyAEC.Elements.AECElement ele)
        {
            if (!base.HasReferenceTo(ele))
            {
                base.AddReferenceTo(ele);
                return true;
            }
            return false;
        }


        /// <summary>
        /// Sets the flag on the first ComponentBaseProperties entry in Properties. When there is no
        /// such entry, nothing changes.
        /// </summary>
        public void SetManuel(Brivelin.AECPlus.Elements.Common.ComponentManuelFlags flag)
        {
            try
            {
                Brivelin.AECPlus.Elements.Common.ComponentBaseProperties cbp = null;
                foreach (Brivelin.CyCore.BaseProperties prop in this.Properties)
                {
                    cbp = prop as Brivelin.AECPlus.Elements.Common.ComponentBaseProperties;
                    if (cbp != null)
                    {
                        break;
                    }
                }
                if (cbp != null)
                {
                    cbp.SetManuelFlag(flag);
                }
            }
            catch (System.Exception)
            {
            }
        }


        public override void InitDelegates(Brivelin.CyAEC.Elements.TreeMutationReason reason)
        {
            base.InitDelegates(reason);
        }

        /// <summary>
        /// Returns null for Inserted and the element itself for every other reason.
        /// </summary>
        public override object GetUpdateData(Brivelin.CyAEC.Elements.TreeMutationReason reason)
        {
            if (reason == Brivelin.CyAEC.Elements.TreeMutationReason.Inserted)
            {
                return null;
            }
            return this;
        }

        /// <summary>
        /// Ignores sender and data and rebuilds this element's solids. Subclasses may override it.
        /// </summary>
        public virtual void RebuildTree(Brivelin.CyAEC.Elements.AECElement sender, object data)
        {
            ConstructSolidGeometry();
        }


        /// <summary>
        /// In wireframe mode the flag is cleared and the visualization object is rebuilt while the
        /// element is out of the view manager. Otherwise the 3D lines are cleared on the
        /// visualization object and on its direct children only, one level deep. The base
        /// deselection runs last on both paths.
        /// </summary>
        public override void Deselect(Brivelin.CyCore.ViewMan viewMan)
        {
            if (this.isWireFrame)
            {
                this.isWireFrame = false;
                this.Document.ViewManRemove(this, false);
                this.DisposeVisualizationObject(false);
                this.GetVisualizationObject();
                this.Document.ViewManInsert(this, false);
            }
            else if (this.visualizationObject != null)
            {
                this.visualizationObject.Lines3D.Clear();
                for (int i = 0; i < this.visualizationObject.ChildCount; i++)
                {
                    this.visualizationObject.GetChild(i).Lines3D.Clear();
                }
            }
            base.Deselect(viewMan);
        }

        protected override void OnAppliedData(Brivelin.CyCore.AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);
            // Visualization materials are refreshed from the first AECProperties before any
            // branch, so both rebuild paths and the material-only path see current materials.
            Brivelin.CyAEC.Elements.AECProperties aecProps = this.GetAECProperties;
            if(aecProps != null)
            {
                aecProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);
            }
            // Missing event data is handled like VisualParamChanged: both the solids and the
            // visualization object are rebuilt.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                ConstructSolidGeometry();
                this.visualizationObject = this.CreateVisualizationObject();
                return;
            }
            // VisualSubParamChanged only copies materials onto the existing scene nodes. Any
            // reason not listed here does nothing more.
            switch (eventArgs.EventArgs.Reason)
            {
                case Brivelin.CyGUI.Base.DialogChangeReason.VisualSubParamChanged:
                    {
                        ApplyVisualizationMaterials();
                        return;
                    }
                case Brivelin.CyGUI.Base.DialogChangeReason.VisualParamChanged:
                    {
                        ConstructSolidGeometry();
                        this.visualizationObject = this.CreateVisualizationObject();
                        return;
                    }
                default:
                    return;
            } 
        }





        /// <summary>
        /// Handles only notifications whose sender is an NcElement. The base handler runs after the
        /// switch in every case, including after a logged exception.
        /// </summary>
        protected override void OnBaseObjectNotification(Brivelin.CyCore.BaseObjectEventArgs eventArgs)
        {
            try
            {
                NcElement ele = eventArgs.Sender as NcElement;
                if (ele != null)
                {

                    switch (eventArgs.Description)
                    {
                        // Adding or removing a reference triggers no rebuild.
                        case Brivelin.CyCore.BaseObjectEventDescription.ObjectReferenceAdded:
                        case Brivelin.CyCore.BaseObjectEventDescription.ObjectReferenceRemoved:
                            {
                                break;
                            }
                        case Brivelin.CyCore.BaseObjectEventDescription.ObjectChanged:
                            {
                                NcElement nele = ele;
                                // The first change from a given element registers it in the diff
                                // list and rebuilds. Later changes from an element that is already
                                // listed do nothing here. Example: elements A and B each report a
                                // change, so the list grows to [A, B] with one rebuild per
                                // addition.
                                int eleIndex = this.guidElementCollDiffs.IndexOf(nele.ObjectGuid);
                                if (eleIndex < 0)
                                {
                                    int ri = this.DiffElementGuids.Add(nele.ObjectGuid);
                                    this.Document.ViewManRemove(this, true);
                                    if (this.visualizationObject != null)
                                    {
                                        this.DisposeVisualizationObject(false);
                                    }
                                    this.ConstructSolidGeometry();
                                    this.Document.ViewManInsert(this, true);
                                }
                                break;
                            }
                        case Brivelin.CyCore.BaseObjectEventDescription.ObjectReferenceDetached:
                        case Brivelin.CyCore.BaseObjectEventDescription.ClearReferences:
                            {
                                // Skipped when the diff list is empty.
                                if (this.DiffElementGuids.Count > 0)
                                {
                                    this.Document.ViewManRemove(this, true);
                                    if (this.visualizationObject != null)
                                    {
                                        this.DisposeVisualizationObject(false);
                                    }
                                    this.ConstructSolidGeometry();
                                    this.Document.ViewManInsert(this, true);
                                }
                                break;
                            }
                        case Brivelin.CyCore.BaseObjectEventDescription.ObjectDeleted:
                        case Brivelin.CyCore.BaseObjectEventDescription.ObjectDocRemoved:
                            {
                                if (this.DiffElementGuids.Count > 0)
                                {
                                    NcElement nele = ele;
                                    // The sender's GUID is removed and the geometry rebuilt only
                                    // when that GUID is listed. Deletions of unlisted elements are
                                    // ignored.
                                    int eleIndex = this.guidElementCollDiffs.IndexOf(nele.ObjectGuid);
                                    if (eleIndex >= 0)
                                    {
                                        this.DiffElementGuids.RemoveAt(eleIndex);
                                        this.Document.ViewManRemove(this, true);
                                        if (this.visualizationObject != null)
                                        {
                                            this.DisposeVisualizationObject(false);
                                        }
                                        this.ConstructSolidGeometry();
                                        this.Document.ViewManInsert(this, true);
                                    }
                                }
                                break;
                            }
                    }
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            base.OnBaseObjectNotification(eventArgs);
        }


        /// <summary>
        /// Unlike OnBaseObjectNotification, ObjectChanged here always rebuilds and leaves the diff
        /// list untouched. ObjectReferenceDetached rebuilds only when the list has entries. The
        /// base update runs afterwards in every case.
        /// </summary>
        public override void UpdateModified(Brivelin.CyCore.BaseObjectEventArgs eventArgs)
        {
            
            try
            {
                if (eventArgs.Sender is NcElement)
                {
                    switch (eventArgs.Description)
                    {
                        case Brivelin.CyCore.BaseObjectEventDescription.ObjectReferenceDetached:
                            if (this.DiffElementGuids.Count > 0)
                            {
                                this.Document.ViewManRemove(this, true);
                                if (this.visualizationObject != null)
                                {
                                    this.DisposeVisualizationObject(false);
                                }
                                this.ConstructSolidGeometry();
                                this.Document.ViewManInsert(this, true);
                            }
                            break;
                        case Brivelin.CyCore.BaseObjectEventDescription.ObjectChanged:
                            this.Document.ViewManRemove(this, true);
                            if (this.visualizationObject != null)
                            {
                                this.DisposeVisualizationObject(false);
                            }
                            this.ConstructSolidGeometry();
                            this.Document.ViewManInsert(this, true);
                            break;
                    }
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            base.UpdateModified(eventArgs);
        }

        /// <summary>
        /// True when the diff list has entries or the node returned by Bough has clients. It reads
        /// Bough.Clients directly, so Bough must return a node here.
        /// </summary>
        public bool HasEdits()
        {
            if (this.guidElementCollDiffs.Count > 0)
                return true;
            if (this.Bough.Clients.Count > 0)
                return true;
            return false;
        }

        /// <summary>
        /// Returns false and changes nothing when HasEdits is false. Otherwise it drops the diff
        /// references and clears the clients of the node passed in, which need not be this
        /// element's own Bough. A null bough leaves all clients as they are.
        /// </summary>
        public bool RemoveEdits(NcNode bough)
        {
            if(!HasEdits())
                return false;
            if (this.guidElementCollDiffs.Count > 0)
            {
                RemoveDiffElementReferences(this.Document);
            }
            if (bough != null)
            {
                if (bough.Clients.Count > 0)
                    bough.Clients.Clear();
            }
            return true;
        }

        /// <summary>
        /// Multiplies the current Bough matrix by the relative transform and sends the product to
        /// the node as its new global matrix, then raises the box-element event carrying relTrans.
        /// Example: moving by (1,0,0) with an identity Bough matrix gives a new matrix whose origin
        /// is (1,0,0). Nothing happens when Bough.Matrix is null.
        /// </summary>
        public virtual void TransformCoordinates(Matrix4 relTrans)
        {
            if (((INcElement)this).Bough.Matrix != null)
            {
                Matrix34 newGlobMat = Bough.Matrix * relTrans.GetMatrix34();
                bool success = Bough.TransformCoordinates(true, newGlobMat);
                Brivelin.AECPlus.AECEvents.FireOnCreateBoxElement(this, new Brivelin.AECPlus.AECEventArgs(relTrans));
            }
        }
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            // The base move runs first, and the same translation is then applied to the Bough
            // node.
            base.Move(translation, createUndoEntry);
            Matrix4 relTrans = Matrix4.Translation(translation.x, translation.y, translation.z);
            this.TransformCoordinates(relTrans);
        }

        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            base.Rotate(center, axis, angle, createUndoEntry);
            // Same order as Move: the base rotation runs first, then the node receives the
            // matching rotation matrix.
            Matrix4 relTrans = Matrix4.Rotation(center, axis, angle);
            this.TransformCoordinates(relTrans);
        }

        public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
        {
        }
        public override void Mirror(Plane plane, bool createUndoEntry)
        {
        }

        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);
            // Applies the matrix to the Bough node directly. Unlike TransformCoordinates, no
            // box-element event is raised here.
            Matrix34 newGlobMat = this.Bough.Matrix * matrix.GetMatrix34();
            bool success = this.Bough.TransformCoordinates(true, newGlobMat);
        }

        public override void OnReconstructReferences()
        {
            try
            {
                // Materials are refreshed after the base has rebuilt the references.
                base.OnReconstructReferences();
                Brivelin.CyAEC.Elements.AECProperties aecProps = this.GetAECProperties;
                if (aecProps != null)
                {
                    aecProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);
                }
                // An existing Bough is inserted under the root of a fresh NcTree, and the node
                // that InsertBough returns replaces it.
                if (this.Bough != null)
                {
                    NcTree tree = new NcTree();
                    this.Bough = tree.Root.InsertBough(this.Bough);
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        public override void OnReconstructSolidGeometry()
        {
            DortaRo.Initialize();
            base.OnReconstructSolidGeometry();
            ConstructSolidGeometry();
        }


        public virtual void OnInitClonedElement(Brivelin.CyCore.BaseObject srcObj)
        {
        }


        /// <summary>
        /// Sends ObjectChanged with this element as sender. Because the sender is an NcElement,
        /// UpdateModified takes its full rebuild path.
        /// </summary>
        public void CallUpdateModifiedObjectChanged()
        {
            UpdateModified(new BaseObjectEventArgs(this, BaseObjectEventDescription.ObjectChanged, null));
        }

        /// <summary> This method is for halfwall and slab selected to rebuild the tree.
        /// </summary>
        public void CreateNcElementViewObject()
        {
            try
            {
                // Uses the same remove, rebuild, insert order as the notification handlers, but
                // doesn't dispose the visualization object first.
                this.Document.ViewManRemove(this, true);
                this.ConstructSolidGeometry();
                this.Document.ViewManInsert(this, true);
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Copies the values into the element's first material, resets its visualization index and
        /// refills visualizationMaterials from it. A null argument returns at once.
        /// </summary>
        public void CopyMaterialFrom(AECMaterial material)
        {
            if (material == null)
                return;

            try
            {
                if (material != null)
                {
                    AECMaterial appmat = this.Material as AECMaterial;
                    appmat.CopyValuesFrom(material);
                    appmat.ResetVisuMaterialIndex();
                    this.visualizationMaterials.Clear();
                    appmat.UpdateVisuMaterials(this.visualizationMaterials);
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        #region INcElement Members

        /// <summary>
        /// The base returns null and ignores assignments, so derived elements that own a tree node
        /// override it. HasEdits, TransformCoordinates and Transform read it.
        /// </summary>
        public virtual NcNode Bough
        {
            get { return null; }
            set { }
        }

        /// <summary>
        /// Same null default as Bough.
        /// </summary>
        public virtual Line3 EdgeCoords
        {
            get { return null; }
            set { }
        }

        #endregion INcElement Members


        /// <summary>
        /// The first AECProperties in Properties, or null when there is none. Properties is scanned
        /// again on each access.
        /// </summary>
        public Brivelin.CyAEC.Elements.AECProperties GetAECProperties
        {
            get
            {
                Brivelin.CyCore.Collections.IBasePropertiesEnumerator propsEnum = this.Properties.GetEnumerator();
                while (propsEnum.MoveNext())
                {
                    Brivelin.CyAEC.Elements.AECProperties aecProps = propsEnum.Current as Brivelin.CyAEC.Elements.AECProperties;
                    if (aecProps != null)
                    {
                        return aecProps;
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// Same scan as GetAECProperties, but for ComponentBaseProperties.
        /// </summary>
        public Brivelin.AECPlus.Elements.Common.ComponentBaseProperties GetComponentBaseProperties
        {
            get
            {
                Brivelin.CyCore.Collections.IBasePropertiesEnumerator propsEnum = this.Properties.GetEnumerator();
                while (propsEnum.MoveNext())
                {
                    Brivelin.AECPlus.Elements.Common.ComponentBaseProperties aecProps = propsEnum.Current as Brivelin.AECPlus.Elements.Common.ComponentBaseProperties;
                    if (aecProps != null)
                    {
                        return aecProps;
                    }
                }
                return null;
            }
        }

        private void ApplyVisualizationMaterials()
        {
            if (this.visualizationObject == null)
                return;


            ApplyVisualizationMaterials(this.visualizationObject);
        }

        /// <summary>
        /// Walks the scene node tree depth-first. Each node's SolidMaterialIndex picks an entry in
        /// visualizationMaterials, and an out-of-range index skips that node while its children are
        /// still visited. Example: with 3 materials, index 2 is applied while 3 or -1 is skipped.
        /// The texture transform comes from the first ComponentBaseProperties.
        /// </summary>
        private void ApplyVisualizationMaterials(ISceneNode obj)
        {
            try
            {
                if (obj == null)
                    return;

                if (obj.SolidMaterialIndex >= 0 && obj.SolidMaterialIndex < this.visualizationMaterials.Count)
                {
                    obj.Material.CopyFrom(this.visualizationMaterials[obj.SolidMaterialIndex], false);
                    obj.TextureTransform.CopyValuesFrom(this.GetComponentBaseProperties.TextureTransform);

                }

                for (int loop = 0; loop < obj.ChildCount; loop++)
                {
                    ApplyVisualizationMaterials(obj.GetChild(loop));
                }
            }
            catch (System.Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// The first material of the first AECProperties, or null when the element has no
        /// AECProperties.
        /// </summary>
        public IAECMaterial Material
        {
            get
            {
                AECProperties aecProp = this.GetAECProperties;
                if(aecProp == null)
                {
                    return null;
                }
                return aecProp.Materials[0];
            }
        }



        public abstract Transform3D TextureTransform { get; }
    }
}
