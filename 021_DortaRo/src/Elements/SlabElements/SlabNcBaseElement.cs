/*
 * Base for slab NC elements whose geometry lives in an NcNode (Bough) held on their
 * SlabNcBaseProperties. ConstructSolidGeometry is the core step: it makes sure the bough is in an
 * NcTree and writes the local sweep vector onto the node as parameters. It then creates solids
 * from the tree, subtracts cut elements and builds calculation polygons. Applying data,
 * reconstructing solids and CreateSlabNcBaseElementViewObject all run that rebuild, and applying
 * data also recreates the visualization object. A selection change only recopies materials into
 * the existing scene nodes, and the visualization materials are resynced from the property
 * materials after data is applied and after references are rebuilt.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.AECPlus;
using Brivelin.AECPlus.Elements;
using Brivelin.AECPlus.Elements.Common;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.CyCore;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using DortaRo.Common.Tools;

namespace DortaRo.Elements.SlabElements
{
    [Serializable] 
    public abstract class SlabNcBaseElement : NcElement, IAECTreeElement, ISerializable, IToggleOffsetProvider, INcElement
    {
        public CadTool3dUniversal universalTool3D;
        public int viewTypeFlags;

        /// <summary>
        /// A null properties argument leaves the element without properties; otherwise they are
        /// registered first, so the Bough and NcBaseProperties lookups can find them later.
        /// </summary>
        public SlabNcBaseElement(Document doc, AECProperties properties, bool cloneVisuMat) : base(doc)
        {
            viewTypeFlags = 0;
            if (properties != null)
            {
                objectProps.Add(properties);
                
                if (cloneVisuMat)
                    properties.Materials.CloneOrInstantiateVisuMaterials();  
                
                // When the element's visualization material list exists but is empty, each
                // property material's visu index is reset before the sync below.
                if (visualizationMaterials != null)
                    if (visualizationMaterials.Count < 1)
                        foreach (AECMaterial material in properties.Materials)
                            material.ResetVisuMaterialIndex();

                properties.Materials.UpdateVisuMaterials(visualizationMaterials);
            }
        }


        #region Constructors, Clone, GetObjectData

        public SlabNcBaseElement(SlabNcBaseElement src) : base(src)
        {
        }

        public SlabNcBaseElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public override abstract object Clone();

        public override abstract object CloneUndo();

        /// <summary>
        /// Version 3 is written onto the element before the base class serializes it.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            this.ObjectVersion = 3;
            base.GetObjectData(info, context);
        }

        #endregion

        #region AECTreeElement

        /// <summary>
        /// The node is stored on the slab properties, not on the element, so both reading and
        /// writing need NcBaseProperties to be non-null.
        /// </summary>
        public override NcNode Bough { 
            get {
                return this.NcBaseProperties.Bough;
            } 
            set {
                this.NcBaseProperties.Bough = value;
            } 
        }
        #endregion

        #region Delegates, UpdateData, OnApplyData, OnReconstructReferences

        public override void InitDelegates(Brivelin.CyAEC.Elements.TreeMutationReason reason)
        {
            base.InitDelegates(reason);
        }

        public override object GetUpdateData(Brivelin.CyAEC.Elements.TreeMutationReason reason)
        {
            // ExChanged yields no update data; every other reason hands back the element itself.
            if (reason == Brivelin.CyAEC.Elements.TreeMutationReason.ExChanged)
                return null;
            return this;
        }

        /// <summary>
        /// Returns the first SlabNcBaseProperties in the list, or null for a null list or when none
        /// matches.
        /// </summary>
        private SlabNcBaseProperties FindSlabProperties(IList list)
        {
            if (list != null)
                foreach (Object obj in list)
                    if (obj is SlabNcBaseProperties)
                        return obj as SlabNcBaseProperties;
            return default(SlabNcBaseProperties);
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            AECProperties aecProperties = this.GetAECProperties;
            if (aecProperties != null)
            {
                // *** 140515 Call this method to resync visualizationMaterials from properties.Materials
                aecProperties.Materials.UpdateVisuMaterials(this.visualizationMaterials);
            }

            #region Switch DialogChangeReason

            // Without dialog event data the element is rebuilt fully, the same as for ApplyData.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                this.ConstructSolidGeometry();
                this.visualizationObject = this.CreateVisualizationObject();
            }
            else
            {
                switch (eventArgs.EventArgs.Reason)
                {
                    // A selection change keeps the geometry and only recopies materials into the
                    // current scene nodes; any other reason does nothing here.
                    case DialogChangeReason.Selection: 
                        UpdateVisualizationMaterials();
                        break;
                    case DialogChangeReason.ApplyData:
                        this.ConstructSolidGeometry();
                        this.visualizationObject = this.CreateVisualizationObject();
                        break;
                    default:
                        break;
                }
            }
            #endregion
        }

      
        /// <summary>
        /// After the base rebuild, materials are resynced and an existing bough is re-inserted into
        /// a fresh NcTree. A failure is logged with its stack trace only.
        /// </summary>
        public override void OnReconstructReferences()
        {
            try
            {
                base.OnReconstructReferences();
                AECProperties aecProperties = this.GetAECProperties;
                if (aecProperties != null)
                {
                    // *** 140515 Call this method to resync visualizationMaterials from properties.Materials
                    aecProperties.Materials.UpdateVisuMaterials(this.visualizationMaterials);
                }

                if (this.Bough != null)
                {
                    NcTree tree = new NcTree();
                    // The node returned by InsertBough replaces the stored bough, so later code
                    // works with the copy held in the new tree.
                    this.Bough = tree.Root.InsertBough(this.Bough);
                }
            }
            catch (Exception ex)
            {
                Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
            // The base handler runs first, then the slab solids are rebuilt from the node tree.
            this.ConstructSolidGeometry();
        }

        #endregion

        #region Methods; IsMutable, GetMutationOrigin, AddToggleOffsets

        /// <summary>
        /// Returns true if any move, rotate, transform, property-assignment or snapping flag is
        /// set, and false for any other modification.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, (Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ)))
                return true;
            if (FlagSet.AnyFlagsSet(modification, (Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ)))
                return true;
            if (FlagSet.AnyFlagsSet(modification, Modifications.Transform | Modifications.AssignProperties | Modifications.Transform))
                return true;
            if (FlagSet.AnyFlagsSet(modification, Modifications.Transform | Modifications.Transform | Modifications.Snapping))
                return true;
            return false;
        }

        public override Vector3 GetMutationOrigin(Brivelin.CyCore.Modifications modification)
        {
            try
            {
                // Mutations are centered on the bough's local matrix origin; if this throws, for
                // example with no bough, the error is logged and a default-constructed Vector3 is
                // returned.
                return this.Bough.Matrix.Origin;
            }
            catch (Exception ex)
            {
                Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            return new Vector3();
        }

        public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
        {
            // Always reports that no toggle offsets are added.
            return false;
        }

        #endregion

        #region Methods 2D, 3D
        /// <summary>
        /// Denna metoden anropas av CyViewManagerna för insert
        /// 2D-respresentation. 
        /// </summary>
        /// <param name="viewMan">Aktiv viewManager som behöver få 2D-representationen.</param>
        public override void Insert2DRep(ViewMan2D viewMan)
        {
            try
            {
                // Nothing is drawn in 2D until solids exist.
                if (this.solids == null)
                {
                    return;
                }
                if (this.solids.Count < 1)
                    return;
                if (viewMan is ViewManTopView)
                {
                    // Geometry flagged as manual is outlined with 0.25-width royal blue lines;
                    // otherwise default line properties are used.
                    bool isManuel = this.NcBaseProperties.IsManuel(ComponentManuelFlags.geometrical);

                    LineProperties lp = null;
                    if (isManuel)
                        lp = new LineProperties(0.25f, System.Drawing.Color.RoyalBlue);
                    else
                        lp = new LineProperties();


                    // Every face polygon with at least one contour is inserted as visible,
                    // selectable and filled.
                    foreach (Solid solid in this.solids)
                        foreach (Poly3Ex polyEx in solid.FacesPolys())
                            if (polyEx.Contours.Count >= 1)
                                viewMan.InsertPoly3Ex(this, polyEx, lp, new FillProperties(),
                                    V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable |
                                                    V2DObjectBehaviorFlags.UseFill);
                }
                else
                    if (viewMan is ViewManSection)
                    {
                        FlagSet.AnyFlagsSet(this.NcBaseProperties.ManuelStatus, ComponentManuelFlags.geometrical);
                        // Listeners of the event may put LineProperties into returnedData; when
                        // they do not, default line properties are used for the section.
                        AECEventArgs args = new AECEventArgs(viewMan, eAECEventArgsDescription.LineProperties);
                        AECEvents.FireOnLineStyleChangeBaseObject(this, args);
                        if (args.returnedData is LineProperties)
                        {
                            LineProperties lps = args.returnedData as LineProperties;
                            this.InsertSolid2DRep(viewMan, lps, FillProperties.Default);
                        }
                        else
                        {
                            LineProperties lps = null;
                            lps = new LineProperties();
                            this.InsertSolid2DRep(viewMan, lps, FillProperties.Default);
                        }
                    }
                    else
                    {
                        base.Insert2DRep(viewMan);
                    }               
                
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Denna metoden anropas av CyViewManagerna för insert
        /// 3D-respresentation. 
        /// </summary>
        /// <param name="viewMan">Aktiv viewManager som behöver få 3D-representationen.</param>
        public override void Insert3DRep(ViewMan3D viewMan)
        {
            try
            {
                // Only adds logging around the base 3D insert, so an exception there does not
                // propagate to the view manager.
                base.Insert3DRep(viewMan); 
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        #endregion

        /// <summary>
        /// Denna metode är framtagen med anledning av att flera dialogrutor utnyttjar 
        /// ViewManagers PrepareForModify för att visa geometrin. 
        /// Slabbdialogen måste således återskapa slabbgeometrin.
        /// </summary>

        public void CreateSlabNcBaseElementViewObject()
        {
            try
            {
                // Ta bort all tidigare geometri.
                this.Document.ViewManRemove(this, true);
                //Skapa slabbens tillhörande geometri.
                this.ConstructSolidGeometry();
                //Ladda den nya geometrin i aktiv viewmanager.
                this.Document.ViewManInsert(this, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        #region ConstructSolidGeometry

        public override void ConstructSolidGeometry()
        {
            try
            {
                // The visualization object is disposed and the solids are cleared before anything
                // is rebuilt; a missing AECProperties then leaves the element with no solids.
                if (this.visualizationObject != null)
                    this.DisposeVisualizationObject(false);


                base.ClearSolidGeometry();
                AECProperties blockProps = this.GetAECProperties;
                if (blockProps == null)
                    return;

                // The node takes the first material's visu index, or -1 when there are no
                // materials.
                int selectedMaterialID = -1;
                if (blockProps.Materials.Count > 0)
                    selectedMaterialID = blockProps.Materials[0].VisuMaterialIndex;
                
                // A bough that is not yet in an NcTree is added as a client of a new tree's root,
                // and the node returned by AddClient becomes the bough.
                NcTree tree = this.Bough.GetParentTree() as NcTree;
                if (tree == null)
                {
                    tree = new NcTree();
                    this.Bough = tree.Root.AddClient(this.Bough);
                }                
                NcNode norm = this.Bough;
                norm.MaterialID = selectedMaterialID;
                Matrix34 mat = norm.ComputeGlobalMatrix();
                Matrix34 iMat = Matrix34.Invert(mat);


                // The global sweep vector is turned into node-local coordinates without
                // normalizing, so its length is kept; with a translation-only global matrix it
                // passes through unchanged.
                Vector3 v2 = NcBaseProperties.GetSweepVector(mat, 1d); 
                v2 = iMat.MultNormalNotNormalize(v2);
                norm.SetParaDouble("SweepX", v2.x);
                norm.SetParaDouble("SweepY", v2.y);
                norm.SetParaDouble("SweepZ", v2.z);

                // Solids are created for the whole tree, and each solid's texture matrix is the
                // inverse of its own matrix.
                SolidObjCollection nodeSolids = tree.CreateSolids(null);
                if (nodeSolids != null)
                {
                    foreach (SolidObj collObj in nodeSolids)
                    {
                        Solid mySolid = collObj.mCySolid;
                        mySolid.TextureMatrixInverted = Matrix34.Invert(collObj.mMatrix);
                        this.solids.Add(mySolid);
                    }

                    // Calculation polygons and the create-box event happen only when the tree
                    // produced solids.
                    // The listed cut elements are subtracted from the new solids.
                    NcElementUtils.DifferenceSolids(this);
                    NcElementUtils.CreateCalculationPolys2(this);
                    AECEvents.FireOnCreateBoxElement(this, new AECEventArgs(nodeSolids));
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        #endregion

        #region MyRegion

        /// <summary>
        /// Looks the properties up by type in objectProps, giving null when none is registered.
        /// </summary>
        public virtual SlabNcBaseProperties SlabProperties
        {
            get
            {
                return this.objectProps.GetTypedObject(typeof(SlabNcBaseProperties)) as SlabNcBaseProperties;
            }
        }

        /// <summary>
        /// A convenience property to retrieve active AECProperties for this object based on its type. 
        /// Will also work for objects that are based on multiple AECProperties.
        /// </summary>
        public SlabNcBaseProperties NcBaseProperties
        {
            get
            {
                SlabNcBaseProperties aecProps = null;
                // The first entry is checked directly; otherwise the first SlabNcBaseProperties in
                // the list is returned, or null.
                if (this.Properties[0] is SlabNcBaseProperties)
                    return (SlabNcBaseProperties)this.Properties[0];
                foreach (BaseProperties baseProperties in this.Properties)
                    if (baseProperties is SlabNcBaseProperties)
                    {
                        aecProps = (SlabNcBaseProperties)baseProperties;
                        return aecProps;
                    }
                return null;
            }
        }
        #endregion
		private void UpdateVisualizationMaterials()
        {
            // Without a visualization object there are no scene nodes to update.
            if (this.visualizationObject == null)
                return;

            this.DisplayEdge(this.visualizationObject);
        }

        /// <summary>
        /// Update 3D-visuMaterials depending on the NC element properties and version.
        /// </summary>
        private void DisplayEdge(Brivelin.MeltaBex.Public.ISceneNode node)
        {
            // Walks the scene node tree depth-first. A node whose SolidMaterialIndex falls within
            // visualizationMaterials gets that material and the properties' texture transform,
            // while a negative or out-of-range index leaves the node as it is. An exception is
            // logged and stops the walk for the rest of that subtree.
            try
            {
                if (node == null)
                    return;

                if (node.SolidMaterialIndex >= 0)
                    if (node.SolidMaterialIndex < this.visualizationMaterials.Count)
                    {
                        node.Material.CopyFrom(this.visualizationMaterials[node.SolidMaterialIndex], false);
                        node.TextureTransform.CopyValuesFrom(NcBaseProperties.TextureTransform);
                    }
                for (int i = 0; i < node.ChildCount; i++)
                    this.DisplayEdge(node.GetChild(i));
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }
    }
}
