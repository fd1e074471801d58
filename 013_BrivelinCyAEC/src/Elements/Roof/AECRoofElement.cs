/*
 * Abstract base for roof elements that turns roof section and crease data, reached through
 * RoofProps and the Roof layer, into solids, scene nodes and timber trees. CreateSolids is the
 * main build path. It clears old geometry, adds control panels for previews, then adds cladding,
 * cornice and timber solids to the element's solid list and lifts them by the parent story's
 * level. Before a timber tree is built, the roof runs RoofsectionsSetParent, then
 * RoofProps.CopyValuesTo into Roof, then ComputeRoof, in that order. Inverse solids that lie above
 * or below a layer are built per surface, united per section and then across sections, and
 * levelled by the story. GetRoofSolid caches them per kind in RoofSolidHelpElement fields and
 * hands out clones. TransformRoof moves those caches together with the section data when the roof
 * is rotated.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using GarmeZo;

namespace Brivelin.CyAEC.Elements.Roof
{
    /// <summary>
    /// The deserialization constructor sets none of the fields below and GetObjectData adds nothing
    /// beyond the base, so after loading the fields keep their initializer values: material indices
    /// -1, both With flags true, preview flag false and no cached solids.
    /// </summary>
    [Serializable]
    public abstract class AECRoofElement : AECElement, ISerializable
    {
        /// <summary>
        /// Indices into visualizationMaterials, one per roof material kind, resolved by
        /// InitMaterials through GetVisuMaterialIndex; -1 marks a material that is absent or not
        /// yet resolved. CreateSolids passes mMatRidgeTile to the ridge tile rebuild and
        /// CreateControlPlaneSolids uses mMatWallDiffSolid for its panels.
        /// </summary>
        internal int mMatRafter = -1;
        internal int mMatRoofCladding = -1;
        internal int mMatInternalCladding = -1;
        internal int mMatRoofBoarding = -1;
        internal int mMatRainGutter = -1;
        internal int mMatRidgeTile = -1;
        internal int mMatVergeTile = -1;
        internal int mMatValleyBoard = -1;
        internal int mMatPrincipalCornice = -1;
        internal int mMatRidgePurlin = -1;
        internal int mMatCentrePurlin = -1;
        internal int mMatInfPurlin = -1;
        internal int mMatWallDiffSolid = -1;

        /// <summary>
        /// Section index stored by PreviewSetCurrentMaterial; it stays -1 until that is called.
        /// </summary>
        internal int mCurrentRoofSectionIndex = -1;
        internal CyMath.Collections.IntegerCollection mMatWallIDs = new Brivelin.CyMath.Collections.IntegerCollection();
        internal CyMath.Collections.IntegerCollection mMatRoofCladdingIDs = new Brivelin.CyMath.Collections.IntegerCollection();

        /// <summary>
        /// Read by CreateSolids: mWithRoofStructure gates the timber construction and
        /// mWithCladdingDetails gates the cladding component tree and the ridge cut-outs; both
        /// start as true.
        /// </summary>
        internal bool mWithRoofStructure = true;
        internal bool mWithCladdingDetails = true;

        /// <summary>
        /// Fixed at construction and copied by the copy constructor; it selects the preview
        /// branches of CreateSolids and the material used by CreateLevelledInverseSolid.
        /// </summary>
        bool mIsPreviewObject;

        /// <summary>
        /// Cached inverse solids, each paired with the distance, layer properties and dormer flag
        /// it was built from. GetRoofSolid rebuilds one only when RoofSolidHelpElement.TestCreate
        /// reports a change, TransformRoof moves them with the roof, and InitRoofSolids drops them
        /// all. mSolidInvers also serves as a scratch slot inside CreateControlPlaneSolids, which
        /// sets it back to null.
        /// </summary>
        internal RoofSolidHelpElement mSolidInvers;
        internal RoofSolidHelpElement mSolidAboveRaftersCladding;
        internal RoofSolidHelpElement mRoofSolidAboveTop;
        internal RoofSolidHelpElement mRoofSolidAboveTopNoDormers;
        internal RoofSolidHelpElement mRoofSolidAboveRoofStructureBottom;
        internal RoofSolidHelpElement mRoofSolidAboveInternalCladding;
        internal RoofSolidHelpElement mRoofSolidBelowTopSideOfIntenalCladdingLayer;

        /// <summary>
        /// Margin added beyond the roof's z range when CreateRoofsurfaceInvertSolid extrudes
        /// surface solids; a roof spanning z 3 to 9 gives an extrusion from -17 up to 29.
        /// </summary>
        public const double ROOFSOLID_HEIGHT = 20.0;

        public AECRoofElement(CyCore.Document doc, bool isPreviewObject)
            : base(doc)
        {
            this.mIsPreviewObject = isPreviewObject;
        }

        /// <summary>
        /// Copies only the preview flag from source; material indices, With flags and cached solids
        /// are not taken from source here.
        /// </summary>
        public AECRoofElement(AECRoofElement source)
            : base(source)
        {
            this.mIsPreviewObject = source.mIsPreviewObject;
        }

        /// <summary>
        /// Reads nothing itself, so mIsPreviewObject keeps its default false and a deserialized
        /// roof takes the non-preview paths.
        /// </summary>
        protected AECRoofElement(SerializationInfo info, StreamingContext context)
            : base(info, context)
        { }


        public abstract override object Clone();


        public abstract override object CloneUndo();


        /// <summary>
        /// Does nothing when RoofProps is null. Otherwise it first clones or instantiates the
        /// visualization materials held by the roof properties, then writes that set into this
        /// element's visualizationMaterials list.
        /// </summary>
        protected void CloneAndUpdateVisuMaterials()
        {
            RoofStyleBaseProperties roofProps = this.RoofProps;
            if (roofProps != null)
            {
                roofProps.Materials.CloneOrInstantiateVisuMaterials();
                roofProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);
            }
        }

        /// <summary>
        /// Hook for derived roofs to move attached elements; TransformRoof calls it after the
        /// sections and before the cached solids.
        /// </summary>
        internal virtual void TransformSubElements(Matrix4 m)
        {
        }


        /// <summary>
        /// Applies m in place to section reference edges and creases, then to sub-elements, then to
        /// every cached helper solid that exists. The caches must move too: TestCreate compares
        /// only distance and layer properties, not position, so an untransformed cache would be
        /// handed out again at the old location.
        /// </summary>
        internal virtual void TransformRoof(Matrix4 m)
        {
            this.TransformSections(m);

            this.TransformSubElements(m);

            if (this.mSolidInvers != null)
                this.mSolidInvers.theSolid.Transform(m);


            if (this.mSolidAboveRaftersCladding != null)
                this.mSolidAboveRaftersCladding.theSolid.Transform(m);


            if (this.mRoofSolidAboveTop != null)
                this.mRoofSolidAboveTop.theSolid.Transform(m);


            if (this.mRoofSolidAboveTopNoDormers != null)
                this.mRoofSolidAboveTopNoDormers.theSolid.Transform(m);


            if (this.mRoofSolidAboveRoofStructureBottom != null)
                this.mRoofSolidAboveRoofStructureBottom.theSolid.Transform(m);


            if (this.mRoofSolidAboveInternalCladding != null)
                this.mRoofSolidAboveInternalCladding.theSolid.Transform(m);


            if (this.mRoofSolidBelowTopSideOfIntenalCladdingLayer != null)
                this.mRoofSolidBelowTopSideOfIntenalCladdingLayer.theSolid.Transform(m);
        }


        /// <summary>
        /// Only forwards to the base; unlike Rotate it does not call TransformRoof, so sections and
        /// cached solids stay where they are here.
        /// </summary>
        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);
        }

        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            base.Rotate(center, axis, angle, createUndoEntry);

            // The same rotation is rebuilt as a matrix about center and axis and applied through
            // TransformRoof to the roof's own section data and cached solids.
            Matrix4 m = Matrix4.Rotation(center, axis, angle);

            TransformRoof(m);
        }

        public override bool TransferToNewStory()
        {
            // Roofs do not move to another story through this call.
            return false;
        }

        /// <summary>
        /// Looks up the properties object of type RoofStyleBaseProperties; the as-cast yields null
        /// when it is missing or of another type. CloneAndUpdateVisuMaterials and
        /// ApplyPropertiesToSceneNode check for null, but many other members here dereference it
        /// directly and need it to be present.
        /// </summary>
        public virtual RoofStyleBaseProperties RoofProps
        {
            get
            {
                return this.objectProps.GetTypedObject(typeof(RoofStyleBaseProperties)) as RoofStyleBaseProperties;
            }
        }

        public abstract Brivelin.CyAEC.Model.BStory ParentStory
        {
            get;
            set;
        }

        public override void OnNewStoryInserted(Brivelin.CyAEC.Model.BStory story, double offset)
        {
            // ParentStory is assigned before the base handler runs, so GetLevelZ already returns
            // the new story's level while the base handler runs.
            this.ParentStory = story;
            base.OnNewStoryInserted(story, offset);
        }

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            // Refreshes visualizationMaterials from the roof properties after the base has applied
            // the new data; RoofProps must not be null here.
            this.RoofProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);
        }

        public abstract AECRoofElement NewRoof(RoofStyleBaseProperties props, bool createVisuMats);

        public override void Insert3DRep(CyCore.ViewMan3D viewMan)
        {
            base.Insert3DRep(viewMan); 
        }


        public override void OnReconstructReferences()
        {
            // Re-links the back references after loading: each section's ParentObject becomes this
            // roof and each crease's ParentSection becomes its section. GetRoofPolygons keeps a
            // surface only when its crease's ParentSection.ParentObject equals this roof, so
            // without these links the element's own surfaces would be filtered out.
            base.OnReconstructReferences();

            this.RoofProps.Materials.UpdateVisuMaterials(this.visualizationMaterials);

            foreach (RoofSection section in this.RoofProps.RoofSections)
            {
                section.ParentObject = this;
                foreach (RoofCrease crease in section.RoofCreases)
                {
                    // set the parent section!
                    crease.ParentSection = section;

                    // ParentSection is assigned first, so it is already in place when the crease's
                    // own reconstruction runs.
                    crease.OnReconstructReferences();                            
                }
            }
        }

        /// <summary>
        /// Return the human readable name of current roof type
        /// </summary>
        /// <param name="nameCase"></param>
        /// <returns></returns>
        public override string GetTypeName(TypeNameCase nameCase)
        {
            // Three casings map to resource strings for a single roof; any other casing falls back
            // to the base name.
            switch (nameCase)
            {
                case TypeNameCase.Capitalize:
                    return ResourceHelper.GetString("IDS_AEC_ROOF_SINGLE_UC");
                case TypeNameCase.FirstCharCapital:
                    return ResourceHelper.GetString("IDS_AEC_ROOF_SINGLE");
                case TypeNameCase.AllLower:
                    return ResourceHelper.GetString("IDS_AEC_ROOF_SINGLE_LC");
                default:
                    return base.GetTypeName(nameCase);
            }
        }

        /// <summary>
        /// Return the visualization Object
        /// </summary>
        /// <returns></returns>
        public override ISceneNode GetVisualizationObject()
        {
            try
            {

            // Recording whether the node existed before the base call lets UpdateVisuObject run
            // only when the base had to create it, so materials and texture transforms are pushed
            // once for each new node.
            bool update = this.visualizationObject == null;
            ISceneNode node = base.GetVisualizationObject();

            if (update)
                this.UpdateVisuObject();

            return node;



            }
            catch (Exception ex)
            {
                // Any failure is logged with its stack trace and the caller gets null instead of
                // an exception.
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Returns all surfaces of this <see cref="AECRoofElement" />.
        /// </summary>
        /// <returns>The roof surfaces.</returns>
        /// <remarks>
        /// The returned polygons normal's point outwards if the roof.
        /// </remarks>
        public Brivelin.CyMath.Collections.Poly3List GetSurfaces()
        {
            // Shorthand for all surface kinds; with the base overload this yields null unless a
            // derived roof overrides it.
            return this.GetSurfaces(RoofStyleBaseProperties.RoofSurfaceFlags.All);
        }

        /// <summary>
        /// Returns the surfaces of this <see cref="AECRoofElement" /> that are matched by the given flags.
        /// </summary>
        /// <param name="surfaceFlags">The surface flags to match.</param>
        /// <returns>The roof suraces matching the the given flags.</returns>
        public virtual Brivelin.CyMath.Collections.Poly3List GetSurfaces(RoofStyleBaseProperties.RoofSurfaceFlags surfaceFlags)
        {
            // Base roofs report no surfaces; derived roofs override this.
            return null;
        }


        /// <summary>
        /// Return the RoofCrease at given position in 3d world
        /// </summary>
        /// <param name="pos"></param>
        /// <returns></returns>
        public virtual RoofCrease GetRoofCreaseAtPos(Vector3 pos)
        {
            // Base roofs find no crease; derived roofs override this.
            return null;
        }

        public double GetLevelZ()
        {
            // Level of the parent story, or 0 when there is none. CreateLevelledInverseSolid and
            // CreateSolids add it to z, so a story at level 2.8 lifts every solid by 2.8.
            if (this.ParentStory != null)
                return this.ParentStory.Level;

            return 0.0;

        }

        /// <summary>
        /// Recursive walk over node and its children. A node is affected only when its Tag is a
        /// SolidObj whose Tag is a RoofSection. With a section given, matching nodes become
        /// transparent and all others are left as they were, so marking section A and then B leaves
        /// both transparent; passing null resets every section node to opaque. Returns false for a
        /// null node or on an exception; the results from children are ignored.
        /// </summary>
        bool SetTransparent(RoofSection section, ISceneNode node)
        {
            try
            {

            if (node == null)
                return false;

            SolidObj me = node.Tag as SolidObj;
            if (me != null)
            {
                RoofSection tagSection = me.Tag as RoofSection;
                if (tagSection != null)
                {
                    if (section != null)
                    {
                        if (section.Equals(tagSection))
                        {
                            node.Transparent = true;
                        }
                    }
                    else
                    {
                        node.Transparent = false;
                    }
                }
            }


            // Recurse child elements                  
            int childCount = node.ChildCount;
            // Children are visited whether or not this node matched.
            for (int childIndex = 0; childIndex < childCount; ++childIndex)
                this.SetTransparent (section, node.GetChild (childIndex));

            return true;



            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Roof surface control
        /// </summary>
        /// <param name="section"></param>
        public bool SetTransparent(RoofSection section)
        {
            try
            {

            // Starts at the element's root visualization node; if that has not been created yet,
            // the helper returns false and nothing changes.
            return SetTransparent(section, this.visualizationObject);



            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return false;
            }

        }

        /// <summary>
        /// Calculate all needed solids and create visu objects 
        /// </summary>
        public virtual bool RebuildSurfaces()
        {
            // Rebuilds with every layer; the base overload returns false.
            return RebuildSurfaces(true);
        }

        public virtual bool RebuildSurfaces(bool allLayers)
        {
            // Base roofs build nothing and report failure; GetRoofSolid and CreateLayer call this
            // to recalculate layers, so derived roofs must override it.
            return false;
        }

        public virtual bool Rebuild()
        {
            // Base roofs report failure; derived roofs override this.
            return false;
        }

        /// <summary>
        /// replace a RoofSection data, don't change parents
        /// </summary>
        /// <param name="section"></param>
        /// <param name="newData"></param>
        public virtual bool ChangeRoofSection(RoofSection section, RoofSection newData)
        {
            try
            {

            // Replaces only the crease list: the old creases are dropped and a clone of each
            // crease in newData is appended, while section's other data and parents stay as they
            // were. section and newData must be different objects, because the list is cleared
            // before newData's creases are read.
            section.RoofCreases.Clear();

            foreach (RoofCrease crease in newData.RoofCreases)
            {
                section.RoofCreases.Add(crease.Clone() as RoofCrease);
            }



            return true;
            }

            catch (Exception ex)
            {
                // Errors are logged and reported as false; any creases already appended stay in
                // section.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return false;
            }
        }


        /// <summary>----------------------------------------------------------
        /// ShowTimberPartsList
        /// </summary>
        public virtual void ShowTimberPartsList()
        {
            try
            {

            // Order matters here. Parents are linked first, the properties are then copied into
            // the Roof layer, and ComputeRoof derives surfaces, opposite sections and crease parts
            // from that layer; only after that is the timber tree built.
            this.RoofsectionsSetParent();

            this.RoofProps.CopyValuesTo(Roof);

            if (this.ComputeRoof())
            {
                // The dialog appears only when computing succeeds and both the tree and its solids
                // are non-null; otherwise nothing is shown or reported.
                var Ncroof = new A.RoofTimberBuilder(this);
                NcTree nctree = Ncroof.BuildTree();

                if (nctree != null)
                {
                    if (nctree.CreateSolids(null) != null)
                    {
                        var appview = new FormTimberPartsListExample(nctree);
                        // ShowDialog blocks until the parts list window is closed.
                        appview.ShowDialog();
                    }
                }
            }



            }
            catch (Exception ex)
            {
                Logging.Log (this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Create a solid tree to be exported.
        /// </summary>
        /// <remarks>
        /// The solid contains solids of the roof surface.
        /// </remarks>
        /// <returns></returns>
        public virtual Brivelin.CyNcStruct.NcTree CreateRoofStructureTree()
        {
            try
            {

                // Same preparation as ShowTimberPartsList, but the tree is returned instead of
                // shown; null means the roof could not be computed, no tree was built, or an
                // exception was logged.
                this.RoofsectionsSetParent();

                this.RoofProps.CopyValuesTo(this.Roof);

                if (this.ComputeRoof())
                {                    
                    var Ncroof = new A.RoofTimberBuilder(this);
                    NcTree nctree = Ncroof.BuildTree();

                    if (nctree != null)
                    {
                        return nctree;
                    }
                }

                return null;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// create surface polygon list of inner or outer layers as parts of roof
        /// </summary>
        /// <param name="layerType"></param>
        /// <returns></returns>
        public CyMath.Collections.Poly3List GetRoofPolygons(RoofLayerType layerType, bool includeSubElements)
        {
            // With includeSubElements set, the chosen layer goes through the overload that keeps
            // only surfaces whose crease belongs to one of this roof's sections; without it, the
            // layer's full polygon list is returned unfiltered. Unknown layer types fall into the
            // RoofConstruction case.
            if (includeSubElements)
            {
                switch (layerType)
                {
                    case RoofLayerType.RoofConstruction:
                    default:
                        return this.GetRoofPolygons(this.Roof);
                    case RoofLayerType.RoofCladdingTop:
                        return this.GetRoofPolygons(this.RoofCladdingTop);
                    case RoofLayerType.RoofConstructionBottom:
                        // The bottom of the construction is a new layer derived from Roof and
                        // offset by the default crease's rafter height; it is built anew on each
                        // call and not cached.
                        GarmeZo.GarmeZoStyle rl = GarmeZo.GarmeZoStyle.CreateLayer(this.Roof, this.RoofProps.DefaultCrease.Rafter.Height);
                        return this.GetRoofPolygons(rl);
                }
            }
            else
            {
                switch (layerType)
                {
                    case RoofLayerType.RoofConstruction:
                    default:
                        return this.Roof.GetRoofPolygons();
                    case RoofLayerType.RoofCladdingTop:
                        return this.RoofCladdingTop.GetRoofPolygons();
                    case RoofLayerType.RoofConstructionBottom:
                        GarmeZo.GarmeZoStyle rl = GarmeZo.GarmeZoStyle.CreateLayer(this.Roof, this.RoofProps.DefaultCrease.Rafter.Height);
                        return rl.GetRoofPolygons();
                }
            }
        }

        /// <summary>
        /// Base roofs have no chimneys: both outputs are null and the result is false.
        /// </summary>
        public virtual bool GetAssignedChimneys(bool newAssign, out List<BaseChimney> chimList, out SolidCollList solidsToClipp)
        {
            chimList = null;
            solidsToClipp = null;
            return false;
        }

        /// <summary>
        /// Hook for derived roofs; the base leaves collars unchanged.
        /// </summary>
        public virtual void ClearOutsideCollars(ref RayXYZArray collars)
        {
        }

        /// <summary>
        /// Hook for derived roofs; the base leaves the purlins unchanged. The overload that also
        /// takes edges does the actual clipping.
        /// </summary>
        public virtual void ClippPurlins(RayXYZArray purlins)
        {
        }

        /// <summary>
        /// create surface polygon list of roof 
        /// </summary>
        /// <param name="roofLayer"></param>
        /// <returns></returns>
        public Brivelin.CyMath.Collections.Poly3List GetRoofPolygons(GarmeZoStyle roofLayer)
        {
            // Keeps a layer surface only when its crease data is a RoofCrease whose section has
            // this roof as ParentObject. Surfaces without crease data, without a parent section or
            // owned by another element are dropped, so an element with no linked sections yields
            // an empty list.
            Poly3List l = new  Brivelin.CyMath.Collections.Poly3List();
            foreach (GarmeZoSurface rs in roofLayer.GetRoofPolygons())
            {
                RoofCrease rc = rs.Crease.CreaseDataReference as RoofCrease;
                if (rc != null)
                {
                    if (rc.ParentSection != null)
                    {
                        if (this.Equals(rc.ParentSection.ParentObject))
                        {
                            l.Add(rs);
                        }
                    }
                }
            }

            return l;
        }

        /// <summary>
        /// create surface polygon list of crease 
        /// </summary>
        public Brivelin.CyMath.Collections.Poly3List GetRoofPolygons(GarmeZoCreaseBase crease)
        {
            // Same filter as the layer overload, applied to one crease's surfaces by index;
            // CreateInverseRoofSolid uses it so each inverse solid is built only from this
            // element's surfaces.
            Brivelin.CyMath.Collections.Poly3List l = new Brivelin.CyMath.Collections.Poly3List();
            for (int i = 0; i < crease.GetSurfaceCount(); i++)
            {
                GarmeZoSurface rs = crease.GetSurface(i);
                RoofCrease rc = rs.Crease.CreaseDataReference as RoofCrease;
                if (rc != null)
                {

                    // rc.ParentSection is checked before its parent object is read, so an rc
                    // with no parent section is skipped.
                    if (rc.ParentSection != null)
                    {
                        if (this.Equals(rc.ParentSection.ParentObject))
                        {
                            l.Add(rs);
                        }
                    }

                }

            }
            return l;
        }


        internal virtual CyMath.Collections.Poly3List CalcRoofPlane(double Z)
        {
            // generate a simple plane for initial positioning of dormers
            Poly3 pl = new Poly3();
            // One polygon with one vertex per section, taken from the first end of each reference
            // edge and set to height Z, in RoofSections order; with fewer than three sections the
            // polygon has fewer than three points.
            foreach (RoofSection section in this.RoofProps.RoofSections)
            {
                Vector3 p = new Vector3 (section.ReferenceEdge.p1.x, section.ReferenceEdge.p1.y, Z);
                pl.Points.Add (p);
            }

            var res = new Brivelin.CyMath.Collections.Poly3List ();
            res.Add (pl);

            return res;
        }

        /// <summary>
        /// eliminates null references of parent section and roof
        /// </summary>
        public virtual void RoofsectionsSetParent()
        {
            try
            {

            // Each section gets this roof as ParentObject and links its own children through
            // SetParents. Each dormer gets its section as ParentSection and then links its own
            // sections the same way.
            foreach (RoofSection section in this.RoofProps.RoofSections)
            {
                section.ParentObject = this;
                section.SetParents ();

                if (section.mTheDormers != null)
                {
                    foreach (BaseDormer dormer in section.mTheDormers)
                    {
                        dormer.ParentSection = section;
                        dormer.RoofsectionsSetParent ();
                    }
                }
            }



            }
            catch (Exception ex)
            {
                // An exception stops the loop at the failing section; earlier sections stay
                // linked.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }


        }

        /// <summary>----------------------------------------------------------
        /// Returns the plane interpolated between two rays
        /// </summary>
        internal CyMath.PlanePN GetInterpolatedPlane(RayXYZ first, RayXYZ second)
        {
            try
            {

            // A missing ray, non-intersecting rays or a degenerate direction each give null
            // instead of a plane.
            if (first == null || second == null) {
                return null;
            }
                

            double dDist = 0.0d;
            // The common point of both rays becomes the point on the result plane; dDist only
            // receives an output and is reused later.
            CyMath.Vector3 vPlaneMainPnt = RayXYZ.InterSectionTwoRays(first, second, ref dDist);
                
            if (vPlaneMainPnt == null) 
                return null;

            Vector3 vDirL = Vector3.Normalize(first.Dir);
            Vector3 vDirM = Vector3.Normalize(second.Dir);

            // Normal of the plane spanned by both directions; if its length is below 1e-8, the
            // result is null.
            Vector3 vNorm = Vector3.Normalize(Vector3.CrossProduct(vDirL, vDirM));
            if (vNorm.Length < 0.00000001)
                return null;

            // Each ray is shifted one unit within that plane, perpendicular to its own direction.
            // Where the shifted lines meet, the point lies one unit from both rays, and this sets
            // the in-plane direction of the result. Example: rays from the origin along +x and +y
            // give normal +z and shifted lines y = -1 and x = 1, which cross at (1,-1,0). The
            // final plane then passes through the origin with normal (1,1,0)/√2.
            Vector3 vAux0 = Vector3.Normalize(Vector3.CrossProduct(vDirL, vNorm));
            Vector3 vAux1 = Vector3.Normalize(Vector3.CrossProduct(vDirM, vNorm));

            RayXYZ rAux0 = new RayXYZ(false, first.Org + vAux0, vDirL);
            RayXYZ rAux1 = new RayXYZ(false, second.Org + vAux1, vDirM);

            Vector3 vAux2 = RayXYZ.InterSectionTwoRays(rAux0, rAux1, ref dDist);
            if (vAux2 == null)
                return null;

            Vector3 vNorm2 = Vector3.Normalize(vAux2 - vPlaneMainPnt);
            // The final normal is perpendicular both to the rays' plane normal and to the
            // direction toward the shifted crossing point; a near-zero result gives null.
            Vector3 vFinalPlaneNormal = Vector3.Normalize(Vector3.CrossProduct(vNorm, vNorm2));

            if (vFinalPlaneNormal.Length < 0.00000001) 
                return null;

            return new PlanePN(vPlaneMainPnt, vFinalPlaneNormal);



            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }

        }

        protected bool IsPreviewObject
        {
            get 
            { 
                return this.mIsPreviewObject;
            }
        }



        /// <summary>
        /// Empty hook for derived roofs.
        /// </summary>
        protected virtual void InitRoofLayers()
        {            
        }


        /// <summary>
        /// Base roofs have no parent roof; CreateControlPlaneSolids reads it through BaseDormer
        /// when building a dormer's inverse solid.
        /// </summary>
        public virtual AECRoofElement ParentRoof
        {
            get 
            {
                return null;
            }
        }

        public bool WithRoofStructure
        {
            get 
            {
                return this.mWithRoofStructure;
            }

            set 
            { 
                this.mWithRoofStructure = value;
            }
        }


        public bool WithCladdingDetails
        {
            get
            {
                return this.mWithCladdingDetails;
            }

            set
            {
                this.mWithCladdingDetails = value;
            }
        }

        /// <summary>
        /// Replaced by a new empty list at the start of every CreateSolids run and exposed
        /// read-only.
        /// </summary>
        internal SolidCollList tempChimneyClippSolidList;
        public SolidCollList TempChimneyClippSolidList
        {
            get { return tempChimneyClippSolidList; }
        }

        /// <summary>
        /// Main roof layer. The base returns null, so ComputeRoof, CreateLayer,
        /// CreateControlPlaneSolids and the layer-based GetRoofPolygons need a derived roof that
        /// supplies it.
        /// </summary>
        public virtual GarmeZoStyle Roof
        {
            get
                {
                return null;
            }
        }


        /// <summary>
        /// Read-only views of resolved material indices; each is -1 until InitMaterials finds the
        /// material.
        /// </summary>
        public int MatRafter
        {
            get
            {
                return this.mMatRafter;
            }
        }

        public int MatValleyBoard
        {
            get
            {
                return this.mMatValleyBoard;
            }
        }

        public int MatInfPurlin
        {
            get
            {
                return this.mMatInfPurlin;
            }
        }

        public int MatCentrePurlin
        {
            get
            {
                return this.mMatCentrePurlin;
            }
        }

        public int MatRidgePurlin
        {
            get
            {
                return this.mMatRidgePurlin;
            }
        }


        /// <summary>
        /// Top of the cladding; the base returns null and ignores assignments. GetRoofSolid uses it
        /// directly when it already has sections.
        /// </summary>
        public virtual GarmeZoStyle RoofCladdingTop
        {
            get
                {
                return null;
            }

            set
                {
            }
        }

        /// <summary>
        /// Bottom of the cladding; the base returns null and ignores assignments.
        /// CreateInverseSolid builds from this layer.
        /// </summary>
        public virtual GarmeZoStyle RoofCladdingBottom
        {
            get
                {
                return null;
            }

            set
                {
            }
        }

        /// <summary>
        /// The base returns null and ignores assignments; derived roofs supply the layer.
        /// </summary>
        internal virtual GarmeZoStyle InternalCladdingTopSide
        {
            get
            {
                return null;
            }

            set
            {
            }
        }

        /// <summary>
        /// Copy the Properties/Values of this RoofElement in the given GarmeZoStyle 
        /// </summary>
        /// <param name="destination">GarmeZoStyle instance</param>
        public virtual void CopyValuesTo(GarmeZoStyle destination)
        {

            try
            {
            // Clearing first leaves destination with only this roof's values rather than a mix
            // with earlier content. On an exception it is left cleared or partly filled, and the
            // error is logged.
            destination.Clear();
            this.RoofProps.CopyValuesTo(destination);

            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }


        }

        protected void InitRoofSolids()
        {
            // Dropping every cache makes the next GetRoofSolid of each kind rebuild it, since
            // TestCreate asks for a rebuild when there is no cache and the requested distance is
            // not negative.
            this.mSolidInvers = null;
            this.mSolidAboveRaftersCladding = null;

            this.mRoofSolidAboveTop = null;
            this.mRoofSolidAboveTopNoDormers = null;
            this.mRoofSolidAboveRoofStructureBottom = null;
            this.mRoofSolidAboveInternalCladding = null;
            this.mRoofSolidBelowTopSideOfIntenalCladdingLayer = null;
        }

        protected void UpdateVisuObject()
        {
            // Does nothing before the node exists. Properties are applied to each direct child
            // and, through recursion, to every deeper node; the root node itself is not passed to
            // ApplyPropertiesToSceneNode.
            if (this.visualizationObject == null)
                return;

            for (int i = 0; i < this.visualizationObject.ChildCount; ++i)
            {
                ISceneNode node = this.visualizationObject.GetChild(i);
                this.ApplyPropertiesToSceneNode(node);
            }
        }

        protected void ApplyPropertiesToSceneNode(ISceneNode sceneNode)
        {
            // A node is styled by its SolidMaterialIndex, which selects both the material copied
            // from visualizationMaterials and the texture transform in the roof properties. An
            // index outside either list leaves that part unchanged; for example, index 3 with two
            // visualization materials keeps the node's material. A negative index skips the node,
            // but its children are still visited. Nothing is styled when the node or RoofProps is
            // null.
            if (sceneNode == null)
                return;

            RoofStyleBaseProperties roofProps = this.RoofProps;
            if (roofProps == null)
                return;

            if (sceneNode.SolidMaterialIndex >= 0)
            {
                if (sceneNode.SolidMaterialIndex < this.visualizationMaterials.Count)
                    sceneNode.Material.CopyFrom(this.visualizationMaterials[sceneNode.SolidMaterialIndex], false);
            }

            if (sceneNode.SolidMaterialIndex >= 0)
            {
                // An empty texture transform list is filled by _checkMaterialSize before the range
                // check.
                if (roofProps.TextureTransformList.Count < 1)
                    roofProps._checkMaterialSize();

                if (sceneNode.SolidMaterialIndex < roofProps.TextureTransformList.Count)
                    sceneNode.TextureTransform.CopyValuesFrom(roofProps.TextureTransformList[sceneNode.SolidMaterialIndex]);
            }

            for (int i = 0; i < sceneNode.ChildCount; ++i)
                this.ApplyPropertiesToSceneNode(sceneNode.GetChild(i));
        }


        /// <summary>
        /// Gets the visualization-material index for a certain <see cref="RoofMaterial"/>.
        /// </summary>
        /// <param name="typ">The <see cref="RoofMaterial"/> to return the index for.</param>
        /// <returns>The material index or -1 of there is no material present with the given <see cref="RoofMaterial"/>.</returns>
        public int GetVisuMaterialIndex(RoofMaterial typ)
        {
            try
            {

           // The RoofMaterial value is used directly as a position in the roof's material list;
           // values outside it, and any exception such as a missing RoofProps, give -1.
           if ((int)typ < 0 || (int)typ >= this.RoofProps.Materials.Count)
                return -1;

            return this.RoofProps.Materials[(int)typ].VisuMaterialIndex;


            }
            catch
            {
                return -1;
            }

        }


        protected void InitMaterials()
        {
            // Without visualization materials, every index keeps its current value.
            if (this.visualizationMaterials == null)
                return;

            this.mMatRafter = this.GetVisuMaterialIndex(RoofMaterial.Rafter);
            this.mMatRoofCladding = this.GetVisuMaterialIndex(RoofMaterial.Cladding);
            this.mMatInternalCladding = this.GetVisuMaterialIndex(RoofMaterial.InternalCladding);
            this.mMatRoofBoarding = this.GetVisuMaterialIndex(RoofMaterial.Boarding);
            this.mMatPrincipalCornice = this.GetVisuMaterialIndex(RoofMaterial.PrincipalCornice);
            this.mMatRainGutter = this.GetVisuMaterialIndex(RoofMaterial.RainGutter);
            this.mMatValleyBoard = this.GetVisuMaterialIndex(RoofMaterial.ValleyBoard);
            this.mMatRidgeTile = this.GetVisuMaterialIndex(RoofMaterial.RidgeTile);
            this.mMatVergeTile = this.GetVisuMaterialIndex(RoofMaterial.VergeTile);
            this.mMatRidgePurlin = this.GetVisuMaterialIndex(RoofMaterial.RidgePurlin);
            this.mMatCentrePurlin = this.GetVisuMaterialIndex(RoofMaterial.CentrePurlin);
            this.mMatInfPurlin = this.GetVisuMaterialIndex(RoofMaterial.InfPurlin);

            // When the WallDiffSolid material is present and there are more than 12 visualization
            // materials, the one at position 12 loses its texture and becomes green at
            // transparency 0.4. This changes the object held in visualizationMaterials itself.
            this.mMatWallDiffSolid = this.GetVisuMaterialIndex(RoofMaterial.WallDiffSolid);
            if (this.mMatWallDiffSolid >= 0)
            {
                if (this.visualizationMaterials.Count > 12)
                {
                    IMaterial diffMat = this.visualizationMaterials[12];
                    diffMat.BaseTexture = null;
                    diffMat.BaseColor = new Color4(0.0, 1.0, 0.0);
                    diffMat.Transparency = 0.4;
                }
            }
        }

        void CalculateCreases()
        {
            // For every section from GetSections(true), each crease computes its polygons and then
            // its parts, in that order.
            foreach (RoofSection section in this.RoofProps.GetSections(true))
            {
                foreach (RoofCrease crease in section.RoofCreases)
                {
                    crease.CalculatePolygons();
                    crease.CalculateCreaseParts();
                }
            }
        }

        protected virtual void SetOppositeSections()
        {
            // All links are cleared first, so a section without a neighbour does not keep a link
            // from an earlier computation.
            var sectionList = this.RoofProps.GetSections(true);
            foreach (RoofSection section in sectionList)
            {
                section.OppositeSection = null;
            }
            foreach (RoofSection section in sectionList)
            {
                foreach (RoofCrease crease in section.RoofCreases)
                {
                    foreach (Poly3 surface in crease.GetSurfaces())
                    {
                        GarmeZoSurface surf = surface as GarmeZoSurface;
                        if (surf != null)
                        {
                            // Each surface looks up the edge FindEdge returns for 2. When the
                            // neighbouring surface across that edge belongs to a RoofCrease, that
                            // crease's section becomes the opposite section. Later matches
                            // overwrite earlier ones, so the last one found wins.
                            GarmeZoEdge edge = surf.FindEdge(2);
                            if (edge != null)
                            {
                                if (edge.Info.NeighbourSurface != null)
                                {
                                    GarmeZoCreaseBase crease2 = edge.Info.NeighbourSurface.Crease;
                                    if (crease2 != null)
                                    {
                                        RoofCrease crease3 = crease2.CreaseDataReference as RoofCrease;
                                        if (crease3 != null)
                                            section.OppositeSection = crease3.ParentSection;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        protected bool ComputeRoof()
        {
            // Opposite sections and crease parts are derived only when the Roof layer computes
            // successfully, and opposite sections are set before creases are calculated; on
            // failure neither runs and the result is false.
            if (this.Roof.ComputeRoof()) 
            {
                SetOppositeSections();
                this.CalculateCreases();
                return true;
            }
            return false;
        }
        public static void AddFacePoly(Brivelin.CyMath.Collections.Poly3List faceList, Brivelin.CyMath.Geo3D.Poly3 face)
        {
            try
            {

            // A face whose points all lie within 1e-7 of the plane through its first point is
            // added unchanged. Otherwise the face is moved so its first point sits at the origin,
            // rotated so its plane normal points along +z, and tessellated there. Each triangle is
            // mapped back with the inverse matrix, so faceList receives triangles instead of the
            // face. When no plane is found, nothing is added; exceptions are logged.
            bool projected = true;
            Plane plane = face.GetPolygonPlane();
            if (plane == null) 
                return;

            double t = 0.0000001;
            PlanePN projPlane = new PlanePN(face.Points[0], plane.Normal, null);
            foreach (Vector3 p in face.Points)
            {
                if (Util.Abs(projPlane.DistanceToPoint(p)) > t)
                {
                    projected = false;
                    break;
                }
            }
            if (projected)
            {
                faceList.Add(face);
                return;
            }
            // must be transformed to xy plane
            Poly3 f = face;
            Vector3 p0 = f.Points[0];
            Vector3 n = projPlane.Normal;
            // now transform the polygon to be planar in xy plane
            Matrix34 m = Matrix34.Translation(-p0.x, -p0.y, -p0.z);
            // let n face upwards
            double l = System.Math.Sqrt(n.x * n.x + n.y * n.y);
            // For a normal whose horizontal length l exceeds 1e-8, two rotations built from its
            // components turn it toward +z; for a vertical normal, only a downward one is flipped
            // with RotationX(-1, 0).
            if (l > 0.00000001)
            {
                double m2 = System.Math.Sqrt(l * l + n.z * n.z);
                double cosT = -l / m2;
                double sinT = n.z / m2;

                Matrix34 m2a = Matrix34.RotationZ(n.y / l, -n.x / l);
                m *= m2a;
                m2a = Matrix34.RotationX(sinT, cosT);
                m *= m2a;
            }
            else
            {
                if (n.z < -0.00000001)
                    m *= Matrix34.RotationX(-1, 0);
            }
            if (n.y < -0.00000001)
                m *= Matrix34.RotationZ(-1, 0);
            Poly3 proj = new Poly3();
            foreach (Vector3 pp in f.Points)
            {
                proj.Points.Add(m.MultPoint(pp));
            }
            // now tesselate and transform back 
            Matrix34 m2i = Matrix34.Invert(m);
            // Tessellation runs on the transformed points; only the triangles, mapped back through
            // m2i, reach faceList.
            foreach (Triangle3 t3 in Tesselator.Tesselate(proj))
            {
                Poly3 pp = new Poly3();
                pp.Points.Add(m2i.MultPoint(t3.p1));
                pp.Points.Add(m2i.MultPoint(t3.p2));
                pp.Points.Add(m2i.MultPoint(t3.p3));

                faceList.Add(pp);
            }



            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }

        public static void DiffHoleSolids(Brivelin.CyMath.Geo3D.Poly3 surPolyTop, int matID, ref Brivelin.CySolid.Solid solid)
        {
            // A surface that is not a GarmeZoSurface or has no holes leaves solid untouched; holes
            // with fewer than three points are skipped.
            GarmeZoSurface rs = surPolyTop as GarmeZoSurface;
            if (rs == null || rs.Holes == null)
                return;

            foreach (GarmeZoSurface hl in rs.Holes)
            {
                if (((Poly3)hl).Points.Count >= 3)
                {
                    Poly3List sweepPoly = new Poly3List();

                    // Each hole becomes a prism from 2 above to 2 below the hole; for example, a
                    // hole vertex at z 5 gives top 7 and bottom 3, so the cut passes through a
                    // slab around the hole.
                    double topOfs = 2.0;
                    double botOfs = topOfs * 2.0;

                    Poly3 topPoly = new Poly3();
                    for (int i = 0; i < ((Poly3)hl).Points.Count; i++)
                    {
                        Vector3 p = ((Poly3)hl).Points[i];
                        topPoly.Points.Add(new Vector3(p.x, p.y, p.z + topOfs));
                    }

                    // The bottom ring is built in reverse order, so its face points the opposite
                    // way from the top.
                    Poly3 botPoly = new Poly3();
                    for (int i = topPoly.Points.Count - 1; i >= 0; i--)
                    {
                        Vector3 p = topPoly.Points[i];
                        botPoly.Points.Add(new Vector3(p.x, p.y, p.z - botOfs));
                    }
                    sweepPoly.Add(topPoly);
                    sweepPoly.Add(botPoly);

                    int count = topPoly.Points.Count;

                    // One side quad per top edge, wrapping from the last point back to the first,
                    // each running from the edge down by botOfs.
                    for (int i = 0; i < count; i++)
                    {
                        int iNext = i + 1;
                        if (iNext >= count)
                            iNext = 0;

                        Vector3 tl = topPoly.Points[i];
                        Vector3 tr = topPoly.Points[iNext];

                        Poly3 sPoly = new Poly3();
                        sPoly.Points.Add(new Vector3(tr.x, tr.y, tr.z));
                        sPoly.Points.Add(new Vector3(tl.x, tl.y, tl.z));
                        sPoly.Points.Add(new Vector3(tl.x, tl.y, tl.z - botOfs));
                        sPoly.Points.Add(new Vector3(tr.x, tr.y, tr.z - botOfs));

                        sweepPoly.Add(sPoly);
                    }

                    Solid hSolid = new Solid();
                    hSolid.Construct(sweepPoly, matID);                        
                    solid.Difference(hSolid);
                }
            }
        }


        public static void AddSolid(SolidCollList slist, Solid s)
        {
            try
            {

            // A failure, such as a null list, is logged rather than thrown.
            slist.Add(s);


            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
            }
        }

        internal void AddSolid(Solid s)
        {
            // Adds to this element's own solid list.
            AddSolid(this.Solids, s);
        }

        static Solid CreateSurfaceSolid(bool toTop, double bottom, double top, GarmeZoSurface surfacePoly, int matID, int latID)
        {
            try
            {

            // Builds a vertical prism over the surface's xy outline, from bottom to top, and keeps
            // the part above (toTop) or below the surface plane. Returns null when fewer than
            // three points remain, when no split piece qualifies, or when an exception is logged.
            Solid res = new Solid();
            double offsetsHeight = top - bottom;

            Poly2 sourcePoly = new Poly2();
            foreach (Vector3 p in ((Poly3)surfacePoly).Points)
            {
                Vector2 v = new Vector2(p.x, p.y);
                sourcePoly.Points.Add(v);
            }

            // detect self-intersections & clean up
            sourcePoly.RemoveUnnecessaryPoints();
            // After unnecessary points are removed, an outline with fewer than three points
            // encloses no area, so null is returned.
            if (sourcePoly.Points.Count < 3)
                return null;
            const double intersectEpsilon = 1E-8;
            // The outline is split at self-intersections with tolerance 1e-8, and only the largest
            // piece with more than two points is kept; pieces of area 4 and 10 leave the 10 piece.
            // An empty split keeps the cleaned outline.
            List<Poly2> sourcePolyList = Poly2.Split(sourcePoly, intersectEpsilon);
            if (sourcePolyList.Count > 0)
            {
                double maxArea = -1E99;
                Brivelin.CyMath.Geo2D.Poly2 surPolyWithBiggestArea = null;
                foreach (Brivelin.CyMath.Geo2D.Poly2 spl in sourcePolyList)
                {
                    if (spl.Points.Count <= 2)
                        continue;
                    // The absolute area is used, so pieces of either winding compete equally.
                    double thisArea = System.Math.Abs(spl.Area);
                    if (thisArea > maxArea)
                    {
                        surPolyWithBiggestArea = spl;
                        maxArea = thisArea;
                    }
                }
                if (surPolyWithBiggestArea == null)
                    return null;
                sourcePoly = surPolyWithBiggestArea;
            }

            // The winding is set to Positive before the outline is placed at height bottom and
            // swept upward by top - bottom.
            sourcePoly.Winding = Util.WindingRule.Positive;
            Poly3 extrudePoly = new Poly3(sourcePoly, bottom);
            Vector3 sweepVec = new Vector3(0.0, 0.0, offsetsHeight);

            // the lateral material index is used for all faces of the sweep
            res.Sweep(extrudePoly, sweepVec, latID, latID, latID);

            // do the split for the needed part (inner or outer from roof)
            Plane p2 = ((Poly3)surfacePoly).GetPolygonPlane();
            Solid solidAbove = new Solid();
            Solid solidBelow = new Solid();
            // The prism is cut by the surface's own plane with matID passed to the split; toTop
            // picks which half is returned.
            res.Split(p2, solidAbove, solidBelow, matID);

            if (toTop)            
                return solidAbove;
            
            return solidBelow;
            }

            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// returns the solid from polygon from the upper (toTop true) or lower part of roof
        /// </summary>
        /// <param name="toTop"></param>
        /// <param name="roof"></param>
        /// <param name="surface"></param>
        /// <returns></returns>

        public static Solid CreateRoofsurfaceInvertSolid(bool toTop, GarmeZoStyle roof, GarmeZoSurface surface, int matID)
        {
            // Uses one material id for both the surface and the lateral faces.
            return CreateRoofsurfaceInvertSolid(toTop, roof, surface, matID, matID);
        }

        public static Solid CreateRoofsurfaceInvertSolid(bool toTop, GarmeZoStyle roof, GarmeZoSurface surface, int matIDsurface, int matIDlaterial)
        {
            try
            {

            // The extrusion reaches ROOFSOLID_HEIGHT beyond the roof's z range at both ends.
            // CreateSurfaceSolid receives Min.z - 20 as its bottom and Max.z + 20 as its top, so a
            // roof from z 3 to 9 gives a prism from -17 to 29, which is then cut at each surface.
            double surfaceBottom = roof.Max.z + ROOFSOLID_HEIGHT;
            double surfaceTop = roof.Min.z - ROOFSOLID_HEIGHT;

            // Curved surfaces are handled rung by rung: each rung's solid is united into one
            // result, rungs that yield null are skipped, and if all fail the empty solid is
            // returned.
            if (surface.IsCurved)
            {
                Solid res = new Solid();
                foreach (GarmeZoSurface spl in surface.Rungs)
                {
                    Solid s = AECRoofElement.CreateSurfaceSolid(toTop, surfaceTop, surfaceBottom, spl, matIDsurface, matIDlaterial);
                    if (s != null)
                    {
                        res.Union(s);
                    }
                }

                return res;
            }
            else
            {
                // A flat surface gives a single solid directly.
                return AECRoofElement.CreateSurfaceSolid(toTop, surfaceTop, surfaceBottom, surface, matIDsurface, matIDlaterial);
            }

            }

            catch (Exception ex)
            {
                // An exception is logged and gives null, which CreateInverseRoofSolid skips when
                // collecting solids.
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        /// <summary>
        /// create solid regarding to roof
        /// </summary>
        /// <param name="toTop"></param>
        /// <returns></returns>
        internal Solid CreateInverseSolid (bool toTop) 
        {
            // Stores the solid in mSolidInvers and returns that same object, so a later
            // TransformRoof moves it as well.
            mSolidInvers = new RoofSolidHelpElement (eRoofSolidTyp.AboveRafters, CreateInverseSolid (toTop, true), null, 0, true);
            return mSolidInvers.theSolid;
        }

        /// <summary>
        /// create solid regarding to roof and dormers
        /// </summary>
        /// <param name="toTop"></param>
        /// <returns></returns>
        internal Solid CreateInverseSolid(bool toTop, bool withDormers) 
        {     
            // Builds from the RoofCladdingBottom layer; the levelled helper adds the story level.
            return CreateLevelledInverseSolid(RoofCladdingBottom , toTop, true, withDormers);
        }

        internal Solid CreateLevelledInverseSolid(GarmeZoStyle roofLayer, bool layerFlag, bool toTop, bool withDormers)
        {
            // Preview roofs use the WallDiffSolid material index, which is -1 if that material is
            // absent; other roofs use material 0.
            int matID = this.mMatWallDiffSolid;
            if (!this.IsPreviewObject)
            {
                matID = 0;   // use first Material
            }

            Solid solid = CreateInverseRoofSolid(withDormers, toTop, roofLayer, matID);
            if (solid != null)
            {
                // The result is lifted by the story level when the level differs from 0 by more
                // than 1e-8; level 2.8 raises it by 2.8. A null solid is returned as is.
                double lvlZ = this.GetLevelZ ();
                if (Util.Abs (lvlZ) > 0.00000001)
                {
                    solid.Translate (0, 0, lvlZ);
                }
            }

            return solid;
        }

        /// <summary>
        /// shared unification
        /// </summary>
        /// <param name="toUnion"></param>
        /// <returns></returns>
        public static Solid SolidUnion(SolidCollList toUnion)
        {
            // Starts from Solid.Union over the whole list, and a single result is returned
            // directly. Several results are folded pairwise, and a union that fails IntegrityTest
            // is skipped so res keeps its previous value; for [A, B, C] with A∪B failing, the
            // result is A∪C. An empty or null result, or an exception while folding, gives an
            // empty Solid rather than null.
            SolidCollList list = Solid.Union(toUnion);
            if (list != null)
            {
                if (list.Count > 0)
                {
                    if (list.Count == 1)
                        return list[0];

                    try
                    {
                        Solid res = list[0];

                        for (int i = 1; i < list.Count; i++)
                        {
                            Solid compSolid = Solid.Union(res, list[i]);
                            if (compSolid.IntegrityTest)
                                res = compSolid;
                        }
                        return res;
                    }
                    catch { return new Solid(); }
                }
            }
            return new Solid();
        }

        /// <summary>
        /// create function for all roof parts
        /// </summary>
        /// <param name="toTop"></param>
        /// <param name="roofLayer"></param>
        /// <param name="dormerType"></param>
        /// <returns></returns>
        public Solid CreateInverseRoofSolid(
            bool toTop, 
            GarmeZoStyle roofLayer, 
            eRoofSolidDormerType dormerType, 
            int matIDsurface, 
            int matIDlaterial)
        {
            try
            {
            //create seperat solids


            SolidCollList solidList = new SolidCollList();

            // For each section that passes the dormer filter, the solids of this element's
            // surfaces in every crease are collected and united into one solid per section; the
            // section solids are united at the end. Surfaces of other elements are already left
            // out by GetRoofPolygons. An exception gives null.
            for (int j = 0; j < roofLayer.GetSectionCount(); j++)
            {
                SolidCollList solidGroup = new SolidCollList();

                GarmeZoSection section = roofLayer.GetSection(j);

                // onlyDormers keeps dormer sections, onlyRoofSurfaces drops them, and any other
                // value keeps every section.
                if (dormerType == eRoofSolidDormerType.onlyDormers)
                {
                    if (!section.IsDormer)
                        continue;  // ! not a dormer                 
                }
                else if (dormerType == eRoofSolidDormerType.onlyRoofSurfaces)
                {
                    if (section.IsDormer)
                        continue;  // dont use it                  
                }

                // normal roof surfaces
                for (int i = 0; i < section.GetCreaseCount(); i++)
                {
                    GarmeZoCreaseBase crease = section.GetCrease(i);
                    Poly3List rooPolyList = GetRoofPolygons(crease);

                    if (rooPolyList.Count > 0)
                    {
                        foreach (GarmeZoSurface surface in rooPolyList)
                        {
                            Solid sol = AECRoofElement.CreateRoofsurfaceInvertSolid(toTop, roofLayer, surface, matIDsurface, matIDlaterial);
                            if (sol != null)
                            {
                                solidGroup.Add(sol);
                            }
                        }
                    }
                }

                // A section without usable surfaces adds nothing, so a roof with none yields an
                // empty Solid from SolidUnion.
                if (solidGroup.Count > 0)
                {
                    solidList.Add (AECRoofElement.SolidUnion (solidGroup));
                }

            }
            return AECRoofElement.SolidUnion (solidList);
            } 
            catch (Exception ex)
            {
                Logging.Log (this, ex.StackTrace, LoggingType.Error);
                return null;
            }

        }

        /// <summary>
        /// Same section filter and surface selection as CreateInverseRoofSolid, but each solid is
        /// united as soon as it is made, without the integrity check used by SolidUnion.
        /// </summary>
        Solid CreateInverseRoofSolidByUnion(bool toTop, GarmeZoStyle roofLayer, eRoofSolidDormerType dormerType, int matIDsurface, int matIDlaterial)
        {
            try
            {

            //create seperat solids
            Solid retSolid = new Solid();

            for (int j = 0; j < roofLayer.GetSectionCount(); j++)
            {
                Solid sectionSolid = new Solid();

                GarmeZoSection section = roofLayer.GetSection(j);

                if (dormerType == eRoofSolidDormerType.onlyDormers)
                {
                    if (!section.IsDormer)
                        continue;  // ! not a dormer                 
                }
                else if (dormerType == eRoofSolidDormerType.onlyRoofSurfaces)
                {
                    if (section.IsDormer)
                        continue;  // dont use it                  
                }

                // normal roof surfaces
                for (int i = 0; i < section.GetCreaseCount(); i++)
                {
                    Solid crSol = new Solid();
                    GarmeZoCreaseBase crease = section.GetCrease(i);
                    Poly3List rooPolyList = GetRoofPolygons(crease);

                    if (rooPolyList.Count > 0)
                    {
                        foreach (GarmeZoSurface surface in rooPolyList)
                        {
                            Solid sol = AECRoofElement.CreateRoofsurfaceInvertSolid(toTop, roofLayer, surface, matIDsurface, matIDlaterial);
                            if (sol != null)
                            {
                                crSol = Solid.Union(crSol, sol);
                            }
                        }
                        sectionSolid = Solid.Union(sectionSolid, crSol);
                    }
                }
                retSolid.Union(sectionSolid);
            }
            return retSolid;

            }

            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        public virtual Solid CreateInverseRoofSolid(bool withDormers, bool toTop, GarmeZoStyle roofLayer, int matID)
        {
            try
            {

            // Starts from the main roof surfaces only and takes the part chosen by toTop; dormers
            // are folded in afterwards, and only when withDormers is set.
            Solid retSolid = this.CreateInverseRoofSolid(toTop, roofLayer, eRoofSolidDormerType.onlyRoofSurfaces, matID, matID);

            if (withDormers)
            {
                foreach (RoofSection section in this.RoofProps.RoofSections)
                {
                    if (section.mTheDormers != null)
                    {
                        foreach (BaseDormer dormer in section.mTheDormers)
                        {
                            // Each dormer's base outline is taken on the layer one unit below its
                            // lowest point; when the dormer yields an inverse solid from that
                            // outline, the solid is cut away from the result.
                            Poly3List dPolys = dormer.GetBasePolygon(roofLayer, roofLayer.Min.z - 1);
                            Solid dormerSolid = dormer.CreateInverseDormerSolid(dPolys, roofLayer, matID);
                            if (dormerSolid != null)
                                retSolid.Difference(dormerSolid);
                            else
                            {
                                // Fallback: the dormer's own inverse roof solid, built without
                                // dormers and taking the upper part, is merged with UnionSplitt.
                                // The merge is accepted only when exactly one solid comes back;
                                // otherwise retSolid stays as it was.
                                dormerSolid = dormer.CreateInverseRoofSolid(false, true, roofLayer, matID);
                                if (dormerSolid != null)
                                {
                                    SolidCollList sl = Solid.UnionSplitt(retSolid, dormerSolid);
                                    if (sl != null)
                                        if (sl.Count == 1)
                                            retSolid = sl[0];
                                }
                            }
                        }
                    }
                }
            }
            return retSolid;

            }

            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        public Solid GetRoofSolid()
        {
            // Default request: construction layer, offset 0, with dormers.
            return GetRoofSolid(eRoofSolidTyp.AboveConstructionLayer, 0.0);
        }

        public Solid GetRoofSolid(eRoofSolidTyp typ, double distance)
        {
            return GetRoofSolid(typ, distance, true);
        }

        public virtual GarmeZoStyle CreateLayer(RoofSolidHelpElement helpEle)
        {
            // A Roof layer without sections is rebuilt across all layers first, so the offset
            // layer has something to derive from; the new layer is offset by the element's
            // distance and layer properties.
            if (this.Roof.GetSectionCount() < 1)
            {
                this.RebuildSurfaces(true);
            }

            return GarmeZoStyle.CreateLayer(this.Roof, helpEle.distance, helpEle.layerProps);
        }


        public Solid GetRoofSolid(eRoofSolidTyp typ, double distance, bool withDormers)
        {
            try
            {

            switch (typ)
            {
                // Not cached: the existing cladding top is used when it has sections; otherwise
                // all surfaces are rebuilt first, and the result is null when rebuilding fails.
                case eRoofSolidTyp.AboveCladding:
                    // if already present, return it directly
                    if (this.RoofCladdingTop != null)                    
                        if (this.RoofCladdingTop.GetSectionCount() > 0)                        
                            return CreateLevelledInverseSolid(this.RoofCladdingTop, true, true, withDormers);



                    // recalculate everything
                    if (this.RebuildSurfaces(true))                    
                        return CreateLevelledInverseSolid(this.RoofCladdingTop, true, true, withDormers);
                    

                    return null;

                // Each cached kind builds a request element and compares it with its cache through
                // TestCreate; only on a change is a new layer derived and its levelled inverse
                // solid stored. The caller gets Clone() of the cached solid, not the cached
                // object. A negative distance makes TestCreate refuse a rebuild, so an existing
                // cache is returned as is and a missing one ends in the catch with null.
                case eRoofSolidTyp.AboveRaftersCladding:
                    GarmeZoLayerProperties inLayerPropsRC = new GarmeZoLayerProperties();
                    inLayerPropsRC.claddingLayer = true;
                    inLayerPropsRC.withWallDistances = false;
                    RoofSolidHelpElement helpElementRC = new RoofSolidHelpElement(typ, null, inLayerPropsRC, distance, withDormers);
                    if (RoofSolidHelpElement.TestCreate(this.mSolidAboveRaftersCladding, helpElementRC))
                    {
                        GarmeZoStyle newLayerRC = this.CreateLayer(helpElementRC);
                        helpElementRC.theSolid = CreateLevelledInverseSolid(newLayerRC, true, true, withDormers);
                        this.mSolidAboveRaftersCladding = helpElementRC;

                    }
                    return this.mSolidAboveRaftersCladding.theSolid.Clone() as Solid;

                case eRoofSolidTyp.AboveConstructionLayer:
                    // With dormers, the solid comes straight from the Roof layer and is cached in
                    // mRoofSolidAboveTop. Without dormers, a layer without eaves breaks and
                    // dormers is derived and cached separately. layerProps is still null when
                    // TestCreate runs, so either cache is rebuilt only when it is missing or the
                    // distance changes.
                    RoofSolidHelpElement helpElementCL = new RoofSolidHelpElement(typ, null, null, distance, withDormers);

                    if (withDormers)
                    {
                        if (RoofSolidHelpElement.TestCreate(this.mRoofSolidAboveTop, helpElementCL))
                        {
                            this.mRoofSolidAboveTop = new RoofSolidHelpElement(typ, CreateLevelledInverseSolid(this.Roof, true, true, true), null, distance, withDormers);
                        }

                        return this.mRoofSolidAboveTop.theSolid.Clone() as Solid;
                    }
                    if (RoofSolidHelpElement.TestCreate(this.mRoofSolidAboveTopNoDormers, helpElementCL))
                    {
                        if (helpElementCL.layerProps == null)
                            helpElementCL.layerProps = new GarmeZoLayerProperties();
                        helpElementCL.layerProps.withoutEavesbreaks = true;
                        helpElementCL.layerProps.withoutDormers = true;
                        GarmeZoStyle newLayerAT = this.CreateLayer(helpElementCL);
                        helpElementCL.theSolid = CreateLevelledInverseSolid(newLayerAT, true, true, withDormers);
                        this.mRoofSolidAboveTopNoDormers = helpElementCL;
                    }
                    return this.mRoofSolidAboveTopNoDormers.theSolid.Clone() as Solid;


                case eRoofSolidTyp.AboveRoofStructureBottom:
                    // The default offset is the default crease's rafter height, and any distance
                    // whose absolute value exceeds 1e-6 replaces it; distance 0 with rafter height
                    // 0.2 uses 0.2. No layer properties are set, so only a distance change
                    // triggers a rebuild.
                    double h1 = this.RoofProps.DefaultCrease.Rafter.Height;
                    if (Util.Abs(distance) > 0.000001)
                        h1 = distance;
                    RoofSolidHelpElement helpElementRSB = new RoofSolidHelpElement(typ, null, null, h1, withDormers);
                    if (RoofSolidHelpElement.TestCreate(this.mRoofSolidAboveRoofStructureBottom, helpElementRSB))
                    {
                        GarmeZoStyle newLayerRSB = this.CreateLayer(helpElementRSB);
                        helpElementRSB.theSolid = CreateLevelledInverseSolid(newLayerRSB, true, true, withDormers);
                        this.mRoofSolidAboveRoofStructureBottom = helpElementRSB;

                    }
                    return this.mRoofSolidAboveRoofStructureBottom.theSolid.Clone() as Solid;

                case eRoofSolidTyp.AboveInternalCladding:
                    GarmeZoLayerProperties inLayerPropsAIC = new GarmeZoLayerProperties();
                    inLayerPropsAIC.claddingLayer = false;
                    inLayerPropsAIC.withWallDistances = true;
                    // The default offset is the construction thickness, replaced by a non-zero
                    // distance as above; the layer is a non-cladding layer with wall distances.
                    double h = this.RoofProps.DefaultCrease.ConstructionThickness;
                    if (Util.Abs(distance) > 0.000001)
                        h = distance;
                    RoofSolidHelpElement helpElementAIC = new RoofSolidHelpElement(typ, null, inLayerPropsAIC, h, withDormers);
                    if (RoofSolidHelpElement.TestCreate(this.mRoofSolidAboveInternalCladding, helpElementAIC))
                    {
                        GarmeZoStyle newLayerAIC = this.CreateLayer(helpElementAIC);
                        helpElementAIC.theSolid = CreateLevelledInverseSolid(newLayerAIC, true, true, withDormers);
                        this.mRoofSolidAboveInternalCladding = helpElementAIC;
                    }
                    return this.mRoofSolidAboveInternalCladding.theSolid.Clone() as Solid;

                case eRoofSolidTyp.BelowTopSideOfIntenalCladdingLayer:
                    GarmeZoLayerProperties inLayerPropsBTS = new GarmeZoLayerProperties();
                    inLayerPropsBTS.claddingLayer = false;
                    inLayerPropsBTS.withWallDistances = true;
                    // The default offset is the internal distance minus the internal thickness, so
                    // 0.1 - 0.025 gives 0.075. Unlike the other cached kinds, this one takes the
                    // part below the layer (toTop false).
                    double h2 = this.RoofProps.CladdingProps.InternalDistance - this.RoofProps.CladdingProps.InternalThickness;
                    if (Util.Abs(distance) > 0.000001)
                        h2 = distance;
                    RoofSolidHelpElement helpElementBTS = new RoofSolidHelpElement(typ, null, inLayerPropsBTS, h2, withDormers);
                    if (RoofSolidHelpElement.TestCreate(this.mRoofSolidBelowTopSideOfIntenalCladdingLayer, helpElementBTS))
                    {
                        GarmeZoStyle newLayerBTS = this.CreateLayer(helpElementBTS);
                        helpElementBTS.theSolid = CreateLevelledInverseSolid(newLayerBTS, true, false, withDormers);
                        this.mRoofSolidBelowTopSideOfIntenalCladdingLayer = helpElementBTS;
                    }
                    return this.mRoofSolidBelowTopSideOfIntenalCladdingLayer.theSolid.Clone() as Solid;

                default:
                    return null;

            }


            }

            catch (Exception ex)
            {
                // Any failure, including a missing cache after a refused rebuild, is logged and
                // gives null.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return null;
            }
        }

        ///<summary>
        /// renew solids after modifiing the roof
        /// </summary>
        internal void CreateControlPlaneSolids()
        {
            try
            {
            // node Tree with control surface solids
            NcTree nctree = new NcTree();
            // Builds one vertical control panel per section along its reference edge, trims each
            // panel by the roof's inverse solid, and adds the result to this element's solids.
            // Each added solid is tagged with its SolidObj, whose Tag is the section, so the chain
            // runs solid, then SolidObj, then RoofSection.
            NcNode ncroot = nctree.Root;

            //create a vertical plane with the outline of eaves breaks and transfer it to NCTree
            double zLow = this.Roof.Min.z - 0.5;
            double h = this.Roof.Max.z + DefaultOpeningExtrudeFaces - zLow;

            RoofSectionList sectionList = this.RoofProps.RoofSections;
            for (int i = 0; i < sectionList.Count; i++)
            {
                RoofSection section = sectionList[i];

                // Sections whose WallInfo says not to create are skipped; sections without
                // WallInfo still get a panel.
                if (section.WallInfo != null)
                {
                    if (section.WallInfo.Create == false)
                            continue;
                }

                Line3 l = (Line3)section.ReferenceEdge.Clone();
                l.p1.z = zLow;
                l.p2.z = zLow;

                // Panel thickness 0.1, height h, material mMatWallDiffSolid; the section is kept
                // in the node's Tag for the tagging below.
                var beam = ncroot.CreateBeamNode(true, ResourceHelper.GetString("IDS_AEC_ROOF_CONTR_PLANE"),
                                                                                l.p1, l.p2, eAxisPosture.At_offset_global_axisYZ, 0.1, h, this.mMatWallDiffSolid);

                beam.Tag = sectionList[i];
            }

            // for removing dormer-roofs properly
            if (this is BaseDormer)
            {
                // A dormer takes its inverse solid from its parent roof rather than from itself.
                this.mSolidInvers = new RoofSolidHelpElement(eRoofSolidTyp.AboveRafters, (this as BaseDormer).ParentRoof.CreateInverseSolid(false, true), null, 0, false);
            }
            else
                this.mSolidInvers = new RoofSolidHelpElement(eRoofSolidTyp.AboveRafters, CreateInverseSolid(false, true), null, 0, false);

            // get all Solids from NcTree
            foreach (SolidObj obj in nctree.CreateSolids(null))
            {
                NcNode node = obj.mNcRef as NcNode;
                if (node != null)
                {
                    // With an inverse solid, only what remains of the panel after subtracting it
                    // is added; otherwise the whole panel solid is added.
                    if (this.mSolidInvers != null)
                    {
                        // cutt the roof part out of the roof solid
                        Solid splitted = Solid.Difference(obj.mCySolid, this.mSolidInvers.theSolid);
                        // put reference data in SolidTag
                        obj.Tag = node.Tag;
                        splitted.Tag = obj;
                        this.AddSolid(splitted);
                    }
                    else
                    {
                        // put reference that this solid is not used as carrier for texture
                        obj.Tag = node.Tag;
                        obj.mCySolid.Tag = obj;
                        this.AddSolid(obj.mCySolid);
                    }
                }
            }

            // The scratch slot is cleared, so TransformRoof and later calls do not reuse this
            // solid.
            this.mSolidInvers = null;



            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// get all intersections of the vertical upwards plane with the surface edges,
        ///  and remove the part from the edge above its intersection 
        /// </summary>
        void ClippPurlin(Line2List polyEdges, RayXYZ purlin, double visibleLength)
        {
            try
            {

            // The purlin is projected onto xy, and that line is intersected with every edge. Each
            // hit is recorded with z set to its distance along the purlin from Org and Tag set to
            // the crossing edge. Hits are sorted by that distance, and the first and last decide
            // the cuts at the start and end.
            int i = 0, j = 0, l = 0, size = 0;
            size = polyEdges.Count;

            Vector2 interSectionPoint = new Vector2();
            Vector2 p1Line = new Vector2();
            p1Line = new Vector2(purlin.Org);
            Vector2 p2Line = new Vector2();
            p2Line = new Vector2(purlin.End);
            Line2 lineP1P2 = new Line2(p1Line, p2Line);
            // Unit direction of the purlin in xy, used to measure each hit's distance from the
            // start.
            Vector2 lineDir = (p2Line - p1Line) * (1.0 / lineP1P2.Length);


            Vector3List interSects = new Vector3List();
            foreach (Line2 hl in polyEdges)
            {
                if (Line2.IntersectLineResult.IsSolution == hl.IntersectLine(lineP1P2, interSectionPoint))
                {
                    Vector3 aux = new Vector3(interSectionPoint);
                    Vector2 aux2 = interSectionPoint - p1Line;
                    // z holds the signed distance of the hit from the purlin start along its
                    // direction and serves as the sort key.
                    aux.z = lineDir.x * aux2.x + lineDir.y * aux2.y;
                    aux.Tag = hl;
                    interSects.Add(aux);
                }
            }

            if (interSects.Count < 1)
                return;


            size = interSects.Count;
            // Shell sort on z with gaps size/2, size/4 and so on down to 1, swapping by copying
            // values; afterwards index 0 is the hit nearest the start and size - 1 the farthest.
            int gap = 0;
            int k = 0;
            Vector3 temp = new Vector3();
            gap = size / 2;
            while (gap > 0)
            {
                for (k = gap; k < size; k++)
                {

                    for (j = k - gap; j >= 0 && interSects[j].z > interSects[j + gap].z; j -= gap)
                    {
                        temp.CopyValuesFrom(interSects[j]);
                        interSects[j].CopyValuesFrom(interSects[j + gap]);
                        interSects[j + gap].CopyValuesFrom(temp);
                    }

                }
                gap = gap / 2;
            }

            // The beam node travels in the Tag of the purlin's origin point; without it no cut can
            // be placed.
            NcNode ray = purlin.Org.Tag as NcNode;
            if (ray == null)
                return;

            Vector3 v = new Vector3(interSects[0]);
            // Start overhang: a hit more than 0.0001 past Org. If the overhang is shorter than
            // visibleLength, the beam is sawn along a vertical plane through the hit at the
            // purlin's height, perpendicular in xy to the crossing edge; otherwise the head
            // profile is cut at Org. Example: purlin length 10 with hits at 1.5 and 8.7. With
            // visible length 0.5, both overhangs (1.5 and 1.3) exceed it and both ends get head
            // cuts; with visible length 2.0, both ends are sawn at the edges.
            if (v.z > 0.0001)
            {
                if (v.z < visibleLength)
                {
                    // cut at begin
                    Line2 lowestedgeLeft = v.Tag as Line2;
                    if (lowestedgeLeft != null)
                    {
                        Vector2 dirLeftEdge = lowestedgeLeft.p2 - lowestedgeLeft.p1;
                        Vector3 vA = Vector3.Normalize(new Vector3(-dirLeftEdge.y, dirLeftEdge.x, 0));
                        v.z = purlin.Org.z;

                        PlanePN ppn = new PlanePN(v, vA);

                        NcNode cuttedBeam = Brivelin.CyNcStruct.CAM.CncSaws.CNC_PlaceSaw(ray, purlin.Org, ppn, null, -0.1d, false);
                    }
                }
                else
                    this.CutPurlinHead(ray, purlin.Org);

            }
            v = new Vector3(interSects[size - 1]);
            double len2 = v.z;
            // The end overhang is the purlin length minus the last hit's distance and is handled
            // like the start, with purlin.End as the reference point.
            double len = purlin.Dir.Length - len2;
            if (len > 0.0001)
            {
                if (len < visibleLength)
                {
                    // cut at end
                    Line2 edgeHigh = v.Tag as Line2;
                    if (edgeHigh != null)
                    {
                        Vector2 dirEdge = edgeHigh.p2 - edgeHigh.p1;
                        Vector3 vA = Vector3.Normalize(new Vector3(-dirEdge.y, dirEdge.x, 0));
                        v.z = purlin.Org.z;

                        PlanePN ppn = new PlanePN(v, vA);

                        NcNode cuttedBeam = Brivelin.CyNcStruct.CAM.CncSaws.CNC_PlaceSaw(ray, purlin.End, ppn, null, -0.1d, false);
                    }

                }
                else
                    this.CutPurlinHead(ray, purlin.End);

            }

            


            }
            catch (Exception ex)
            {
                Logging.Log (this, ex.StackTrace, LoggingType.Error);
            }
        }

        void CutPurlinHead(NcNode beam, Vector3 point)
        {
            //type of cut at the verge purlins
            PurlinHeadType type = this.RoofProps.DefaultVergeProps.HeadType;
            // The head type comes from the default verge properties; types other than AngledCut
            // and Circle1 leave the beam uncut.
            if (type == PurlinHeadType.AngledCut)
            {
                // angled cut from above
                NcPage page = new NcPage(beam, eRefPageTyp.BeamY_Z);
                Matrix34 m = page.matrix;
                bool atBegin = beam.BeamIsPointOnBegin(point);
                double offset = page.sizeZ * 0.25;
                if (atBegin)
                {
                    Vector3 v = page.matrixInvers.MultPoint(point);
                    Vector3 nparr = new Vector3(-1, 0, 0);

                    // first finding a plane facing to the -x global axes
                    PlanePN planeA = new PlanePN(m.MultPoint(v), m.MultNormalNotNormalize(nparr));

                    Vector3 dirRight = new Vector3(offset, 0, -page.sizeZ);
                    Vector3 nparrTop = new Vector3(-1, 0, -1);

                    // now finding a plane facing to the top
                    PlanePN planeB = new PlanePN(m.MultPoint(v + dirRight), m.MultNormal(nparrTop));
                    NcNode ncS = Brivelin.CyNcStruct.CAM.CncSaws.CNC_PlaceSaw(beam, point, planeA, planeB, 0.0, false);
                }
                else
                {
                    Vector3 v = page.matrixInvers.MultPoint(point);
                    Vector3 nparr = new Vector3(1, 0, 0);

                    PlanePN planeA = new PlanePN(m.MultPoint(v), m.MultNormalNotNormalize(nparr));

                    Vector3 dirLeft = new Vector3(-offset, 0, -page.sizeZ);
                    Vector3 nparlTop = new Vector3(1, 0, -1);

                    PlanePN planeB = new PlanePN(m.MultPoint(v + dirLeft), m.MultNormal(nparlTop));
                    NcNode ncS = Brivelin.CyNcStruct.CAM.CncSaws.CNC_PlaceSaw(beam, point, planeA, planeB, 0.0, false);
                }
            }
            else if (type == PurlinHeadType.Circle1)
            {
                // cut a circle at the begin of the purlin
                NcPage page = new NcPage(beam, eRefPageTyp.BeamY_Z);
                Matrix34 m = page.matrix;
                bool atBegin = beam.BeamIsPointOnBegin(point);

                // Profile sizes depend on the section height h. Above 0.22, depth and back cut are
                // min(0.03, h/8) and the radius is h - 4·depth; above 0.159 they are min(0.02,
                // h/6) and h - 4·depth; otherwise min(0.02, h/5) and h - 2.5·depth. For example, h
                // 0.24 gives depth 0.03 and radius 0.12, h 0.18 gives 0.02 and 0.10, and h 0.12
                // gives 0.02 and 0.07.
                CncSaws.ParaSawConvexProfile sp = new CncSaws.ParaSawConvexProfile();
                // minus 2*depth from max height
                if (page.sizeZ > 0.22)
                {
                    sp.dDepth = Util.Min(0.03, page.sizeZ / 8.0);

                    sp.dRadius = page.sizeZ - 4.0 * sp.dDepth;

                    sp.dBackCut = Util.Min(0.03, page.sizeZ / 8.0);

                    sp.refPage = eRefPageTyp.BeamY_Z;
                }
                else if (page.sizeZ > 0.159)
                {
                    sp.dDepth = Util.Min(0.02, page.sizeZ / 6.0);

                    sp.dRadius = page.sizeZ - 4.0 * sp.dDepth;

                    sp.dBackCut = Util.Min(0.02, page.sizeZ / 6.0);

                    sp.refPage = eRefPageTyp.BeamY_Z;
                }
                else
                {
                    sp.dDepth = Util.Min(0.02, page.sizeZ / 5.0);

                    sp.dRadius = page.sizeZ - 2.5 * sp.dDepth;

                    sp.dBackCut = Util.Min(0.02, page.sizeZ / 5.0);

                    sp.refPage = eRefPageTyp.BeamY_Z;
                }


                
                // At the start, the profile sits at the page origin with RL 1; at the end, it sits
                // at page.sizeX with RL 0.
                if (atBegin)
                {
                    sp.RL = 1;
                    sp.locPt = new Vector3(0, 0, 0);                    
                }
                else
                {
                    sp.RL = 0;
                    sp.locPt = new Vector3(page.sizeX, 0, 0);
                }

                NcNode ncS = sp.New_CNC();
                // The operation is placed only when the profile produced a node.
                if (ncS != null)
                {
                    beam.CNC_PlaceMachineOperation(ncS, sp.locPt);
                }
            }
        }

        /// <summary>
        /// 1. get all intersections of the vertical upwards plane with the surface edges,
        /// 2. and remove the part from the edge above its intersection
        /// </summary>
        public void ClippPurlins(Line2List polyEdges, RayXYZArray purlins)
        {
            try
            {

            // A visible length below -0.0001 is clamped to 0; small negatives down to that bound
            // are passed on unchanged.
            double fVisibleLength = this.RoofProps.DefaultVergeProps.VisibleLength;
            if (fVisibleLength < -0.0001)
                fVisibleLength = 0;

            // Each purlin is clipped independently against the same edge list.
            foreach (RayXYZ rItem in purlins.Rays)
            {
                this.ClippPurlin(polyEdges, rItem, fVisibleLength);
            }

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }

        }

        internal void UpdatePreviewMaterial()
        {
            try
            {

            if (this.IsPreviewObject)
            {
                int sectionIndex = this.mCurrentRoofSectionIndex;
            }

            }

            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        public void PreviewSetCurrentMaterial(int roofSectionIndex)
        {
            // The index is stored before UpdatePreviewMaterial runs, so that call sees the new
            // value.
            this.mCurrentRoofSectionIndex = roofSectionIndex;
            this.UpdatePreviewMaterial();
        }

        internal void TransformSections(Matrix4 m)
        {
            // Moves section reference edges point by point in place and transforms each crease;
            // cached solids are handled by TransformRoof, not here.
            foreach (RoofSection section in this.RoofProps.RoofSections)
            {
                section.ReferenceEdge.p1.Transform(m);
                section.ReferenceEdge.p2.Transform(m);

                foreach (RoofCrease crease in section.RoofCreases)
                    crease.Transform(m);                        
            }
        }

        protected virtual bool CreateSolids()
        {
            // Previous solids, the chimney clip list and any existing visualization node are
            // discarded before anything is rebuilt.
            base.ClearSolidGeometry();
            tempChimneyClippSolidList = new SolidCollList();

            if (this.visualizationObject != null)
            {
                this.DisposeVisualizationObject(false);
            }

            // Previews get their control panels first; other roofs only clear the scratch inverse
            // solid.
            if (this.mIsPreviewObject)
            {
                this.CreateControlPlaneSolids();
            }
            else
            {
                this.mSolidInvers = null;
            }

            A.RoofCladdingBuilder roofCreator = new A.RoofCladdingBuilder(this);

            // A schematic preview builds roof surface solids only and skips cladding, cornice and
            // timber.
            if (this.mIsPreviewObject && this.RoofProps.ShowSchematically)
            {
                #region ::: schematic roof only :::

                bool ok = roofCreator.BuildRoofSurfaceSolids();

                #endregion
            }
            else
            {
                // Cladding is built for non-preview roofs and for previews that show cladding
                // details; the component tree also requires BuildCladdingSolids to succeed and
                // mWithCladdingDetails to be set.
                if (!this.mIsPreviewObject || this.RoofProps.ShowCladdingDetails)
                {
                    #region ::: creates cladding and ridge-tiles :::

                    if (roofCreator.BuildCladdingSolids() && this.mWithCladdingDetails)
                    {
                        // Cladding components get their own tree, and its solids are added here,
                        // apart from the builder's CladdingTree used for the ridge cut-outs below.
                        NcTree claddingTree = new NcTree();
                        roofCreator.BuildCladdingComponents(claddingTree.Root);

                        foreach (SolidObj so in claddingTree.CreateSolids(null))
                        {
                            // Nodes with type code 10302 have their solid rebuilt from the
                            // placement matrix and its inverse with the ridge tile material, and
                            // their inverted texture matrix is cleared; every other solid gets the
                            // inverse of its placement matrix as its texture matrix.
                            if (so.mNcRef != null && so.mNcRef.Typ == 10302)
                            {
                                Solid newSolid = A.RoofCladdingBuilder.RebuildTransformedSolid(
                                                    Matrix34.Invert(so.mMatrix),
                                                    so.mMatrix, 
                                                    so.mCySolid, 
                                                    this.mMatRidgeTile);
                                if (newSolid != null)
                                {
                                    so.mCySolid = newSolid;
                                    so.mCySolid.TextureMatrixInverted = null;
                                }
                            }
                            else
                            {
                                so.mCySolid.TextureMatrixInverted = Matrix34.Invert (so.mMatrix);
                            }
                            // Each solid is tagged with its SolidObj before it is added.
                            so.mCySolid.Tag = so;
                            this.AddSolid (so.mCySolid);
                        }

                        if (roofCreator.CladdingTree != null)
                        {
                            SolidObjCollection roofRidgeSolids = roofCreator.CladdingTree.CreateSolids (null);
                            // All ridge solids are united once, and the union is subtracted from
                            // every cladding solid, using a new Clone() of the union for each
                            // subtraction.
                            if (roofRidgeSolids.Count > 0) 
                            {
                                Solid rrSolid = new Solid ();
                                foreach (SolidObj so in roofRidgeSolids)
                                {
                                    rrSolid.Union (so.mCySolid);
                                }
                                foreach (Solid c in roofCreator.CladdingSolids)
                                {
                                    Solid cOffen = rrSolid.Clone () as Solid;
                                    c.Difference (cOffen);
                                }
                            }
                        }
                    }

                    #endregion
                }

                #region ::: create head of roof-elements that are seen from overway :::

                // Eave boards are built for non-preview roofs and for previews with
                // ShowPrincipalCornice; like the cladding components, their solids get the inverse
                // placement matrix for texturing.
                if (this.RoofProps.ShowPrincipalCornice || !this.mIsPreviewObject)
                {
                    // create head of roof-elements that are seen from overway
                    NcTree claddingTree = new NcTree();


                    RoofPrincipalCorniceDetails cornice = new RoofPrincipalCorniceDetails(this);
                    bool ok = cornice.CreateEaveBoardNodes(claddingTree.Root);

                    foreach (SolidObj so in claddingTree.CreateSolids(null))
                    {
                        so.mCySolid.TextureMatrixInverted = Matrix34.Invert(so.mMatrix);
                        so.mCySolid.Tag = so;
                        this.AddSolid(so.mCySolid);
                    }
                }

                #endregion

                #region ::: create roof construction :::

                // Timber construction needs mWithRoofStructure, and previews also need
                // ShowRoofStructure; the builder writes into the solids list directly.
                if (this.mWithRoofStructure)
                {
                    if (!this.mIsPreviewObject || this.RoofProps.ShowRoofStructure)
                    {
                        A.RoofTimberBuilder roofStructCreator = new A.RoofTimberBuilder(this);

                        bool ok = roofStructCreator.BuildSolids(solids);
                    }
                }

                #endregion
            }


            double lvlZ = this.GetLevelZ();
            // Everything in Solids at this point, control panels included, is lifted by the story
            // level when the level differs from 0 by more than 1e-8.
            if (Util.Abs(lvlZ) > 0.00000001)
            {
                foreach (Solid s in this.Solids)
                {
                    s.Translate(0, 0, lvlZ);
                }
            }

			// True when at least one solid was produced.
			return this.solids.Count > 0;
		}
	}
}
