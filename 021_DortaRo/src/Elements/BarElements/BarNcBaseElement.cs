/*
 * Abstract base for bar-shaped NC elements whose geometry comes from an NC node (the Bough), held
 * by the first BarNcBaseProperties among the element's property objects. The constructor registers
 * AEC properties and syncs visualization materials. ConstructSolidGeometry then rebuilds the
 * solids list, either from external result objects or by writing the cross-section width and
 * height into the node and asking its tree for solids, optionally adding a section cylinder and
 * then applying cuts and openings. Box parameters (a matrix and a size), taken from the node's
 * first solid or from its matrix and parameters, feed the mutation origin, toggle offsets and the
 * section cylinder. Editing events set manual flags, which later choose the pen for 2D views, and
 * many members log caught exceptions and return a fallback value.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using DortaRo.Common.Tools;
using Brivelin.AECPlus;
using Brivelin.AECPlus.Elements.Common;

namespace DortaRo.Elements.BarElements
{
	/// <summary>
	/// Subclasses supply cloning and the cross-section width and height, which
	/// ConstructSolidGeometry writes into the node before solids are created.
	/// </summary>
	[Serializable]
    public abstract class BarNcBaseElement : NcElement, IAECTreeElement 
	{
        public CadTool3dUniversal universalTool3D;
        /// <summary>
        /// Bit flags read by ConstructSolidGeometry: with bit 1 set, the tree's solids are not
        /// added, and bit 4 adds the section cylinder; the constructor starts it at 0, so by
        /// default solids are added and no cylinder is built.
        /// </summary>
        public int viewTypeFlags;
        /// <summary>
        /// When non-null, ConstructSolidGeometry adds these solids and returns early, skipping the
        /// node tree, the cylinder, cut subtraction and openings.
        /// </summary>
        protected SolidObjCollection mExternResultObjs;
        /// <summary>
        /// Backing field for IsManualPossible; while false, the property answers from the
        /// geometrical manual flag instead.
        /// </summary>
        internal bool isManualPossible;

        public abstract override object Clone();

        public abstract override object CloneUndo();

        public abstract double CrossSectionHeight { get; }

        public abstract double CrossSectionWidth { get; }

        /// <summary>
        /// Properties are added to objectProps first so that later lookups through NcBaseProperties
        /// and GetAECProperties can find them; with a null properties argument no material work is
        /// done at all.
        /// </summary>
        public BarNcBaseElement(Document doc, AECProperties properties
			, bool cloneVisuMat) : base(doc)
		{
            isManualPossible = false;
			viewTypeFlags = 0;

			if (properties != null) 
			{
				var objectPropsIndex = objectProps.Add(properties);
				if (cloneVisuMat)
				{
					properties.Materials.CloneOrInstantiateVisuMaterials();
				}

				if (visualizationMaterials != null)
				{
					// Each material's visu index is reset only when the element's visualization
					// list exists but holds no entries; a null list skips the reset.
					if (visualizationMaterials.Count < 1)
					{
						// The cast throws InvalidCastException if the collection holds a material
						// that is not an AECMaterial.
						foreach (var material in properties.Materials)
						{
							((AECMaterial) material).ResetVisuMaterialIndex();
						}
					}
				}
				properties.Materials.UpdateVisuMaterials(visualizationMaterials);
			}
		}


		public BarNcBaseElement(BarNcBaseElement src) : base((NcElement) src)
		{ }

		public BarNcBaseElement(System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{ }


		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context)
		{
			// The version is set before the base writes its data, so the stored stream carries
			// version 3.
			ObjectVersion = 3;

			base.GetObjectData(info, context);
		}



		/// <summary>
		/// The node lives in NcBaseProperties, so reading or setting Bough can add a property
		/// object as a side effect of that getter.
		/// </summary>
		public override NcNode Bough
		{
			get
			{
				return NcBaseProperties.Bough;
			}
			set
			{
				NcBaseProperties.Bough = value;
			}
		}

		public override void InitDelegates(TreeMutationReason reason)
		{
			base.InitDelegates(reason);
		}

		/// <summary>
		/// Returns null for a plain Changed mutation and the element itself for every other reason.
		/// </summary>
		public override object GetUpdateData(TreeMutationReason reason)
		{
			if (reason == TreeMutationReason.Changed)
			{
				return null;
			}

			return this;
		}

		/// <summary>
		/// Returns the first BarNcBaseProperties in the list, or null when the list is null or
		/// holds none.
		/// </summary>
		private BarNcBaseProperties extractNcProperties(System.Collections.IList objs)
		{
			if (objs == null)
			{
				return null;
			}

			foreach (var obj in objs)
			{
				if (obj is BarNcBaseProperties)
				{
					return obj as BarNcBaseProperties;
				}
			}

			return null;
		}

        /// <summary>
        /// Only direct clients of the given node are visited, and per client only the attribute
        /// Find returns is removed; a client that is not an NcBaseNode makes the foreach cast
        /// throw.
        /// </summary>
        internal static void restoreAssemblyElementState(NcNode cloneAssemblyNode)
        {
            //find the hint attribute on each client node and remove it if it exists
            foreach (NcBaseNode cloneAssemblySubNode in cloneAssemblyNode.Clients)
            {
                NcAttribute attHint = cloneAssemblySubNode.Attributes.Find(A.VN.L(6162));
                if (null != attHint)
                    cloneAssemblySubNode.Attributes.Remove(attHint);
            }
        }
        
        /// <summary>
        /// The check only runs while there is no 3D preview. For example, if the current node has 3
        /// clients and the incoming dialog data has 4, both property sets are marked geometrical
        /// and Ghost.
        /// </summary>
        protected override void OnApplyingData(ApplyingDataCancelEventArgs cancelEventArgs)
		{
			base.OnApplyingData(cancelEventArgs);

			if (null == NcBaseProperties.Preview3D)
			{
				var sourceProps = extractNcProperties(cancelEventArgs.DataObjects);
				var targetProps = extractNcProperties(objectProps);
				if ((null == sourceProps) || (null == targetProps))
				{
					return;
				}

				if (sourceProps.Bough.Clients.Count != targetProps.Bough.Clients.Count)
				{
					sourceProps.SetManuelFlag(ComponentManuelFlags.geometrical);
					sourceProps.SetManuelFlag(ComponentManuelFlags.Ghost);
					targetProps.SetManuelFlag(ComponentManuelFlags.geometrical);
					targetProps.SetManuelFlag(ComponentManuelFlags.Ghost);
				}
			}
		}

        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            base.OnAppliedData(eventArgs);

            var aecProperties = GetAECProperties;
            if (aecProperties != null)
            {
                aecProperties.Materials.UpdateVisuMaterials(visualizationMaterials);
            }

            // Null event data means a full rebuild; PageReset only refreshes materials on the
            // existing scene nodes; ApplyData rebuilds; any other reason leaves only the material
            // list update above.
            if (eventArgs == null || eventArgs.EventArgs == null)
            {
                ConstructSolidGeometry();
                visualizationObject = CreateVisualizationObject();
            }
            else
            {
                switch (eventArgs.EventArgs.Reason)
                {
                    case Brivelin.CyGUI.Base.DialogChangeReason.PageReset:
                        updateVisuMaterial();
                        break;
                    case Brivelin.CyGUI.Base.DialogChangeReason.ApplyData:
                        ConstructSolidGeometry();
                        visualizationObject = CreateVisualizationObject();
                        break;
                }
            }
        }

		/// <summary>
		/// Any exception is logged and swallowed, so the steps after the failing call are skipped
		/// without notice to the caller.
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences();

				var aecProperties = GetAECProperties;
				if (aecProperties != null)
				{
					aecProperties.Materials.UpdateVisuMaterials(visualizationMaterials);
				}

				// Afterwards Bough refers to the node InsertBough returns, which sits under the
				// new tree's root.
				if (Bough != null)
				{
					//create a tree to get hand on methods
					NcTree tree = new NcTree();
					//make a clone of bough and insert it to the root
					Bough = tree.Root.InsertBough( Bough );

				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
			}
		}

        public override void OnReconstructSolidGeometry()
        {
            base.OnReconstructSolidGeometry();
            // Solids are rebuilt after the base reconstruction so they reflect the restored node.
            ConstructSolidGeometry();
        }

        /// <summary>
        /// The result is true when any of MoveX, MoveY, MoveZ, RotateX, RotateY, RotateZ or
        /// Transform is set, and false for every other combination.
        /// </summary>
        public override bool IsMutableBy(Modifications modification)
        {
            if (modification.AnyFlagsSet(Modifications.MoveZ))
                return true;

            if (modification.AnyFlagsSet((Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ)))
                return true;
            
            if (modification.AnyFlagsSet((Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ) | Modifications.Transform | Modifications.Transform))
                return true;
            
            if (modification.AnyFlagsSet((Modifications.MoveX | Modifications.MoveY) | (Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ)))
                return true;

            return false;
        }

        /// <summary>
        /// Uses the box matrix origin when box parameters are available, otherwise the node's
        /// matrix origin; on an exception it returns a new Vector3.
        /// </summary>
        public override Vector3 GetMutationOrigin(Modifications modification)
        {
            try
            {
                Matrix34 mat;
                Vector3 boxSize;
                if (GetBoxParameter(out mat, out boxSize))
                {
                    return mat.Origin;
                }

                return Bough.Matrix.Origin;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
                return new Vector3();
            }
        }

        /// <summary>
        /// Only with box parameters is the list replaced by a single zero offset; otherwise the
        /// caller's list is left as it was and false is returned.
        /// </summary>
        public override bool AddToggleOffsets(Brivelin.CyMath.Collections.Vector3List toggleOffsets, Modifications modification)
        {
            Matrix34 mat;
            Vector3 boxSize;
            if (GetBoxParameter(out mat, out boxSize))
            {
                toggleOffsets.Clear();
                toggleOffsets.Add(new Vector3());
                return true;
            }

            return false;
        }

        public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				// With no solids nothing is drawn in any view, not even through the base
				// implementation.
				if (solids == null) return;
				if (solids.Count < 1) return;

				// Top views draw each face polygon that has at least one contour; a geometrically
				// manual element gets a 0.25 royal blue pen and any other element the default pen.
				if (viewMan is ViewManTopView) 
				{
						bool NcManuel;
						NcManuel = NcBaseProperties.IsManuel(ComponentManuelFlags.geometrical);
						LineProperties pens = null;
						if (NcManuel)
						{
							pens = new LineProperties(0.25f, System.Drawing.Color.RoyalBlue);
						}
						else
						{
							pens = new LineProperties();
						}
						
					foreach (var solid in solids) 
					{
						foreach (Poly3Ex poly3ex in solid.FacesPolys())
						{
							if (poly3ex.Contours.Count < 1) continue;
							viewMan.InsertPoly3Ex(this, poly3ex, pens, new FillProperties(), V2DObjectBehaviorFlags.OnPlane |
								V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
						}
					}
				}
				else if (viewMan is ViewManSection)
				{
					bool IsManuel = NcBaseProperties.ManuelStatus.AnyFlagsSet((int)ComponentManuelFlags.geometrical);

					//get drawing style and draw class from the Node if exists
					Brivelin.AECPlus.AECEventArgs args = new Brivelin.AECPlus.AECEventArgs(viewMan, Brivelin.AECPlus.eAECEventArgsDescription.DrawingClass); 

                    // Event handlers may put a pen into args.returnedData; a null or any
                    // non-LineProperties result falls back to the same manual-flag pen rule used
                    // for the top view.
                    Brivelin.AECPlus.AECEvents.FireOnLineStyleChangeBaseObject(this, args);

					if (args.returnedData is LineProperties)
					{
						LineProperties drwPens = args.returnedData as LineProperties;
						
						this.InsertSolid2DRep(viewMan, drwPens, FillProperties.Default);

                    }
                    else
                    {
                        LineProperties drwPens = null;
                        if (IsManuel)
                        {
                            drwPens = new LineProperties(0.25f, System.Drawing.Color.RoyalBlue);
                        }
                        else
                        {
                            drwPens = new LineProperties();
                        }
                        
                        this.InsertSolid2DRep(viewMan, drwPens, FillProperties.Default);
                    }
				}
				else
				{
					// Views other than top and section are handled entirely by the base class.
					base.Insert2DRep(viewMan);
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
			}
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
			try
			{
				base.Insert3DRep(viewMan);

			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
			}
		}

        /// <summary>
        /// Removing the element from the views before rebuilding and inserting it afterwards makes
        /// the views pick up the new solids.
        /// </summary>
        public void CreateBarNcBaseElementViewObject()
        {
            try
            {
                Document.ViewManRemove(this, true);
                ConstructSolidGeometry();
                Document.ViewManInsert(this, true);

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
            }
        }

        public override object GetRebuildElement(object sender, Brivelin.CyAEC.Elements.TreeMutationReason reason)
        {
            return base.GetRebuildElement(sender, reason);
        }

		public override void OnPastedObject(CopyObjectsEventArgs eventArgs)
		{
			base.OnPastedObject(eventArgs);
			

			// The transformed flag is set after the base has handled the paste.
			SetManuel(ComponentManuelFlags.transformed);
		}

        public override void ConstructSolidGeometry()
        {
            try
            {
                // The old visualization object is disposed and the solids cleared first, so each
                // call starts from empty geometry.
                if (visualizationObject != null)
                {
                    DisposeVisualizationObject(false);
                }
                base.ClearSolidGeometry();

                var componentProperties = GetAECProperties;
                if (componentProperties == null) return;

                // -1 is kept when there are no materials; otherwise the first material's visu
                // index is used and written to the node's MaterialID.
                int materialIndex = -1;
                if (componentProperties.Materials.Count > 0)
                {
                    materialIndex = componentProperties.Materials[0].VisuMaterialIndex;
                }

                if (mExternResultObjs != null)
                {
                    foreach (SolidObj externObj in mExternResultObjs)
                    {
                        Brivelin.CySolid.Solid solid = externObj.mCySolid;
                        var i = solids.Add(solid);
                    }
                    return;
                }

                // A node without a parent NcTree gets a new tree, and Bough is replaced by the
                // node AddClient returns, so later code works on the attached node.
                NcTree tree = Bough.GetParentTree() as NcTree;
                if (null == tree)
                {
                    tree = new NcTree();
                    Bough = tree.Root.AddClient(Bough);
                }
                var gNode = Bough;

                gNode.MaterialID = materialIndex;

                // The cross-section size is set on the node before CreateSolids, so the created
                // solids use the current width and height.
                gNode.Parameter.Set(new NcPara(A.VN.L(1976), CrossSectionWidth));
                gNode.Parameter.Set(new NcPara(A.VN.L(1981), CrossSectionHeight));

                SolidObjCollection sols = tree.CreateSolids();
                if (!viewTypeFlags.AnyFlagsSet(1))
                {
                    if (sols != null)
                    {
                        foreach (SolidObj sol in sols)
                        {
                            Brivelin.CySolid.Solid solid = sol.mCySolid;

                            // Each solid's texture matrix is the inverse of its placement matrix,
                            // and the box-created event fires only when the tree returned a
                            // collection.
                            solid.TextureMatrixInverted = Matrix34.Invert(sol.mMatrix);
                            solids.Add(solid);
                        }
                        AECEvents.FireOnCreateBoxElement(this, new Brivelin.AECPlus.AECEventArgs(sols));
                    }
                }

                // Example: with width 0.2 and height 0.3, MinBoxSize is 0.2 and 0.2 / 3 is about
                // 0.067, so the radius is 0.01; with height 0.02 the radius is about 0.0067. The
                // cylinder is 0.02 longer than the box length and is turned about y into the box's
                // local x direction.
                if (viewTypeFlags.AnyFlagsSet(4)) //Section
                {
                    Matrix34 BoxMatrix = null;
                    Vector3 BoxParameter = null;
                    // The return value is not checked; if no box parameters exist, BoxParameter
                    // stays null and the outer catch logs the resulting exception, which skips the
                    // cylinder, cuts and openings.
                    GetBoxParameter(out BoxMatrix, out BoxParameter);
                    double MinBoxSize = Util.Min(CrossSectionWidth, CrossSectionHeight);
                    double MinRadius = Util.Min(0.01, MinBoxSize / 3.0);
                    Brivelin.CySolid.Solid Cylinder = new Brivelin.CySolid.Solid();
                    Cylinder.Cylinder(MinRadius, BoxParameter.x + 2 * 0.01);
                    Cylinder.Translate(0, 0, -0.01);
                    //Rot y-Axis
                    Cylinder.Rotate(0, -Math.PI / 2, 0);
                    Cylinder.Transform(new Matrix4(BoxMatrix));
                    int index = solids.Add(Cylinder);
                }

                // The listed cut elements are subtracted from the new solids.
                NcElementUtils.DifferenceSolids(this);
                // For Opening creation
                NcElementUtils.CreateOpeningArea(this);
            }
            catch (Exception ex)
            {
                // An exception here leaves the solids list holding whatever was added before the
                // failure.
                Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
            }
        }

        /// <summary>
        /// Looks only at the first ComponentBaseProperties among the properties, and answers false
        /// when there is none or when anything throws.
        /// </summary>
        public bool IsManuel(ComponentManuelFlags flag)
        {
            try
            {
                ComponentBaseProperties componentProperties = null;
                foreach (var it in Properties)
                {
                    componentProperties = it as ComponentBaseProperties;
                    if (componentProperties != null)
                        break;
                }
                return componentProperties != null && componentProperties.ManuelStatus.AnyFlagsSet((int)flag);
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Only the node's first solid is considered, and only a brick, ellipse or
        /// poly-along-spline qualifies; an empty solids list throws and is logged as a false
        /// result.
        /// </summary>
        private bool getBoxParameterFromSolid(ref Matrix34 matrix, ref Vector3 boxSize)
        {
            try
            {
                NcNode node = Bough;
                NcBaseSolid solid = node.Solids[0] as SolidBrick;
                if (solid == null)
                    solid = node.Solids[0] as SolidEllipse;
                if (solid == null)
                    solid = node.Solids[0] as SolidPolyAlongSpline;
                if (solid == null)
                    return false;

                // The page built on the node supplies both the matrix and the three box sizes.
                NcPage page = new NcPage(Bough, default(eRefPageTyp), true);
                matrix = page.matrix;
                boxSize = new Vector3(page.sizeX, page.sizeY, page.sizeZ);
                return true;
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
                return false;
            }
        }

        /// <summary>
        /// If no qualifying solid is found, the fallback uses a clone of the node's matrix, with x
        /// taken from a node parameter, y from CrossSectionWidth and z from CrossSectionHeight.
        /// </summary>
        public bool GetBoxParameter(out Matrix34 matrix, out Vector3 boxSize)
        {
            matrix = null;
            boxSize = null;
            try
            {
                if (getBoxParameterFromSolid(ref matrix, ref boxSize))
                    return true;

                matrix = Bough.Matrix.Clone() as Matrix34;
                boxSize = new Vector3(
                    Bough.GetParaDouble(A.VN.L(1971)),
                    CrossSectionWidth,
                    CrossSectionHeight
                    );

                return (matrix != null);
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
                return false;
            }
        }

        /// <summary>
        /// onBegin is true when refPoint is closer to the box origin than to the point boxSize.x
        /// along the local x axis. For example, a box of length 2 with refPoint 0.5 from the origin
        /// and 1.5 from the end gives true; equal distances give false, and on a false return
        /// onBegin is left unchanged.
        /// </summary>
        public bool GetBoxParameter(out Matrix34 matrix, out Vector3 boxSize, Vector3 refPoint, ref bool onBegin)
        {
            if (!GetBoxParameter(out matrix, out boxSize))
            {
                return false;
            }
            if (refPoint == null)
                return false;

            double dist1 = refPoint.GetDistanceTo(matrix.Origin);
            double dist2 = refPoint.GetDistanceTo(matrix.MultPointX(boxSize.x));

            onBegin = dist1 < dist2;

            return true;
        }

        /// <summary>
        /// Only nodes whose Typ lies between 10000 and 11000 inclusive yield a size, computed as
        /// upper-right minus lower-left of the local box; any other node, a failed box query or an
        /// exception returns null.
        /// </summary>
        public Vector3 GetBBoxSize()
        {
            try
            {
                NcNode node = Bough;
                if (node.Typ >= 10000 && node.Typ <= 11000)
                {
                    Vector3 localLowerLeft = null, localUpperRight = null;
                    Matrix34 mat = null;
                    bool bOK = node.BeamGetLocalBox(node.SolidObject == null, out localLowerLeft, out localUpperRight, out mat);   // get local rectangle
                    if (bOK)
                    {
                        return localUpperRight - localLowerLeft;
                    }
                }

                return null;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Only direct clients with Typ between 0 and 9999 inclusive are collected, and null is
        /// returned instead of a list if anything throws.
        /// </summary>
        public List<NcNode> GetCncOperationList()
        {
            try
            {
                List<NcNode> result = new List<NcNode>();
                //Iterates over all child elements and looks for anchor points
                foreach (NcNode n in Bough.Clients)
                {
                    if (n.Typ >= 0 && n.Typ <= 9999)
                    {
                        result.Add(n);
                    }
                }
                return result;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// The first solid is tried as brick, then poly-along-spline, then ellipse. Its movements
        /// are cleared and one translation is added for refPoint values 0 to 8, while any other
        /// value leaves no movement. The method returns true whenever a supported solid is found,
        /// whatever ComputeMovementsAndParameter reports.
        /// </summary>
        public static bool MoveAxis( NcNode node , int refPoint )
        {
            try
            {
                NcBaseSolid solid = node.Solids[0] as SolidBrick;

                if (solid == null)
                    solid = node.Solids[0] as SolidPolyAlongSpline;

                if (solid == null)
                    solid = node.Solids[0] as SolidEllipse;

                if (solid != null)
                {
                    solid.Movements.Clear(); //Delete old movements

                    switch (refPoint)
                    {
                        case 5:
                            int idx0 = solid.Movements.AddTranslation(A.VN.L(6177), A.VN.L(6192), A.VN.L(6195));
                            break;
                        case 1:
                            int idx1 = solid.Movements.AddTranslation(A.VN.L(6177), A.VN.L(6212), A.VN.L(6195));
                            break;
                        case 2:
                            int idx2 = solid.Movements.AddTranslation(A.VN.L(6177), A.VN.L(6227), A.VN.L(6195));
                            break;
                        case 7:
                            int idx3 = solid.Movements.AddTranslation(A.VN.L(6177), A.VN.L(6192), A.VN.L(6244));
                            break;
                        case 4:
                            int idx4 = solid.Movements.AddTranslation(A.VN.L(6177), A.VN.L(6212), A.VN.L(6244));
                            break;
                        case 3:
                            int idx5 = solid.Movements.AddTranslation(A.VN.L(6177), A.VN.L(6227), A.VN.L(6244));
                            break;
                        case 8:
                            int idx6 = solid.Movements.AddTranslation(A.VN.L(6177), A.VN.L(6212), A.VN.L(6192));
                            break;
                        case 6:
                            int idx7 = solid.Movements.AddTranslation(A.VN.L(6177), A.VN.L(6227), A.VN.L(6192));
                            break;
                        case 0:
                            int idx8 = solid.Movements.AddTranslation(A.VN.L(6177), A.VN.L(6192), A.VN.L(6192));
                            break;
                    }
                    bool Ret = node.ComputeMovementsAndParameter();
                    return true;
                }
                else
                    return false;
            }
            catch (Exception ex)
            {
                Brivelin.PrilaZo.Logging.Log(null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.ExceptionCaught);
                return false;
            }
        }

        /// <summary>
        /// Only after a successful move is the geometry rebuilt and the element marked
        /// geometrically manual.
        /// </summary>
        public bool MoveAxis( int refPoint )
        {
            if (MoveAxis(Bough, refPoint))
            {
                ConstructSolidGeometry();
                SetManuel(ComponentManuelFlags.geometrical);
                return true;
            }
            else
                return false;
        }

        public Matrix34 GetMatrixFromAxis(Vector3 axP1, Vector3 axP2)
        {
			return Matrix34.FromTwoPoints(axP1, axP2);
        }

        #region Properties
        /// <summary>
        /// True when the field was set to true or the element is geometrically manual, so assigning
        /// false cannot hide an existing manual flag.
        /// </summary>
        public virtual bool IsManualPossible
        {
            get
            {
                if (!isManualPossible)
                {
                    bool isManual = IsManuel(ComponentManuelFlags.geometrical);
                    if (isManual)
                        return true;
                    else
                        return false;
                }
                else
                    return isManualPossible;
            }
            set { isManualPossible = value; }
        }

		/// <summary>
		/// Checks index 0 first, then searches the whole list, and if nothing matches creates a
		/// BarBaseProperties and adds it, so even a read can change Properties.
		/// </summary>
		public BarNcBaseProperties NcBaseProperties
        {
            get
            {
				var properties = Properties[0] as BarNcBaseProperties;			
				if (properties != null)
				{
					return properties;
				}

				foreach (var it in Properties)
				{
					properties = it as BarNcBaseProperties;
					if (null != properties)
					{
						return properties;
					}
				}

				// Should never reach here
				Logging.Log(this, A.VN.L(6259), LoggingType.Warning);
				properties = new BarBaseProperties(GetType(), 0, true);
				var p = Properties.Add(properties);
				return properties;

			}
		}

		/// <summary>
		/// Returns the formatted File-Description.
		/// </summary>
		public override string ItemDescription
		{
			get
			{
				// Width and height are multiplied by 100 before formatting; a width of 0.24, for
				// instance, is formatted as 24.
				var data = NcBaseProperties.Name 
					+ A.VN.L(6268)
					+ String.Format(A.VN.L(6271), NcBaseProperties.Width * 100.0) 
					+ A.VN.L(6282) + String.Format(A.VN.L(6271), NcBaseProperties.Height * 100.0);
				return data;
			}
		}	

		#endregion

        #region Edit section of visualization materials

		private void updateVisuMaterial()
		{
			// Only an existing visualization object is refreshed, and the solids are not rebuilt
			// here.
			if (visualizationObject == null) return;

			updateSceneNodeMaterialsRecursively(visualizationObject);
		}

		/// <summary>
		/// Nodes with a negative or out-of-range material index keep their material, but their
		/// children are still visited. Each call has its own catch, so a failure in one child is
		/// logged and its siblings are still processed.
		/// </summary>
		private void updateSceneNodeMaterialsRecursively(ISceneNode node)
		{
			try
			{
				if (node == null) return;

				if (node.SolidMaterialIndex >= 0)
				{
					if (node.SolidMaterialIndex < visualizationMaterials.Count)
					{
						node.Material.CopyFrom(visualizationMaterials[node.SolidMaterialIndex], false);
						node.TextureTransform.CopyValuesFrom(NcBaseProperties.TextureTransform);
					}

				}
				for (int i = 0; i < node.ChildCount; i++)
				{
					updateSceneNodeMaterialsRecursively(node.GetChild(i));
				}
			}
			catch (Exception ex)
			{
				Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.ExceptionCaught);
			}
		}

        #endregion
		
    }
}
