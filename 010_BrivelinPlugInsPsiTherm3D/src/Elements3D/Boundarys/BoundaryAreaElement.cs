/*
 * Represents a boundary area in a 3D thermal detail as a slab element whose settings come from a
 * BoundaryAreaProperties entry (type, colour, temperatures). The boundary queries fall back to an
 * adiabatic, white, default entry when no area properties are attached. Scene nodes are built from
 * mesh surfaces of the parent detail's macro mesh, and each surface polygon can be shrunk about
 * its centroid. UpdateModified drops the visualization and dirties the parent mesh when data
 * changes. It rebuilds geometry and re-registers the element with the view manager when the parent
 * changes.
 */
using System;
using A;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Collections;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using DortaRo.Elements.SlabElements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys
{
	[Serializable]
	[NineRays.Obfuscator.NotObfuscateAttribute]
	internal class BoundaryAreaElement : SlabNcBaseElement, Boundary3D
	{
		/// <summary>
		/// Passes true for geometry construction to the base and then runs ConstructSolidGeometry,
		/// which first disposes any existing visualization object.
		/// </summary>
		public BoundaryAreaElement(Document document, BoundaryAreaProperties properties)
			: base(document, properties, true)
		{
			ConstructSolidGeometry();
		}

		/// <summary>
		/// Passing false lets a caller create the element without building geometry yet.
		/// </summary>
		public BoundaryAreaElement(Document document, BoundaryAreaProperties properties, bool constructGeometrie)
			: base(document, properties, constructGeometrie)
		{
		}

		public BoundaryAreaElement(Document document)
			: base(document, null, true)
		{
		}

		/// <summary>
		/// Used by Clone and CloneUndo.
		/// </summary>
		public BoundaryAreaElement(BoundaryAreaElement source)
			: base(source)
		{
		}

		public BoundaryAreaElement(Document document, Matrix34 refMatrix, Poly2 refPoly, BoundaryAreaProperties props)
			: base(document, props, true)
		{
			// A fresh tree is created so the root's slab node can be built from the reference
			// polygon and matrix, extruded along +Z by props.Thickness. The resulting node becomes
			// Bough.
			NcTree bough = new NcTree();
			this.Bough = bough.Root.CreateSlabNode(true, "boundarySlab", refMatrix, refPoly, new Vector3(0, 0, 1), props.Thickness, 1);
		}

		public BoundaryAreaElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		/// <summary>
		/// Input for the instance MeshToISceneNode(materials). A null or empty list makes that
		/// method return null.
		/// </summary>
		private BaseList<MacroSolidSurface> meshBoundaryList;
	    public BaseList<MacroSolidSurface> MeshBoundaryList
		{
			get { return meshBoundaryList; }
			set { meshBoundaryList = value; }
		}

		/// <summary>
		/// The only face set this element has. GetFaces returns it for any direction, and
		/// GetFacesList returns an empty list while it is null.
		/// </summary>
		private Cross3DFaces facesHori;
	    internal Cross3DFaces FacesHori
		{
			get { return facesHori; }
			set { facesHori = value; }
		}

		/// <summary>
		/// Only base data is written, so meshBoundaryList and facesHori are null after
		/// deserialization until they are assigned again.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		[AssignableProperty(typeof(ResourceHelper), "strBoundaryPlural", AssignablePropertyType.Table)]
		public BoundaryPropertries3D BoundProps
		{
			get
			{
				// Returns the first BoundaryPropertries3D found in objectProps, or null if there
				// is none.
				foreach (object op in objectProps)
				{
					if (op is BoundaryPropertries3D) return op as BoundaryPropertries3D;
				}
				return null;
			}
		}
		public BoundaryAreaProperties AreaProps
		{
			get
			{
				// Returns the first BoundaryAreaProperties found in objectProps, or null. The
				// boundary getters below depend on this.
				foreach (object op in objectProps)
				{
					if (op is BoundaryAreaProperties) return op as BoundaryAreaProperties;
				}
				return null;
			}
		}

		#region General functions

		#region Text ow BaseObject

		public override Transform3D TextureTransform
		{
			get
			{
				return SlabProperties.TextureTransform;
			}
		}

		public PsiDetail3DElement ParentDetail
		{
			get { return this.Parent as PsiDetail3DElement; }
		}

		public override object Clone()
		{
			BoundaryAreaElement newEle = new BoundaryAreaElement(this);
			// Clone gets a fresh GUID, while CloneUndo does not reassign objectGuid.
			newEle.objectGuid = Guid.NewGuid();
			return newEle;
		}

		public override object CloneUndo()
		{
			return new BoundaryAreaElement(this);
		}

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
			CyDialogData dataObj = null;
			// Keeps the first BoundaryAreaProperties among the applied objects. Objects of other
			// types become null through the as cast and are skipped.
			foreach (object obj in eventArgs.DataObjects)
			{
				dataObj = obj as BoundaryAreaProperties;
				if (dataObj != null) break;
			}
            // Values are copied into the attached properties only when both the element and the
            // applied data carry area properties. Otherwise nothing changes.
            if (AreaProps != null && dataObj != null)
			{
                AreaProps.Data.CopyValuesFrom(((BoundaryAreaProperties)dataObj).Data);
			}
		}

		#endregion //Text ow BaseObject

		#region Text ow CyParameterPageData

		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.Singular:
					return ResourceHelper.GetString("strBound");

				case TypeNameCase.Plural:
					return ResourceHelper.GetString("strBoundPlural");

				// Any case other than Singular and Plural uses the area-boundary plural text.
				default:
					return ResourceHelper.GetString("strAreaBoundaryPlural");
			}
		}

	    #endregion //Text ow CyParameterPageData

		#region BoundaryPropertries3D

		public Boundary4108Entry[] GetBoundaryEntries()
		{
			// A null AreaProps throws inside the try, and the catch returns one default entry.
			// Either way the array has exactly one element, which GetBoundaryEntry relies on when
			// it reads index 0.
			try
			{
				return new[] { AreaProps.Data };
			}
			catch
			{
				return new[] { new Boundary4108Entry() };
			}
		}

		public BoundaryType BoundType
		{
			get
			{
				// Without area properties, the boundary reports itself as adiabatic.
				try
				{
					return AreaProps.Data.type;
				}
				catch
				{
					return BoundaryType.adiabat;
				}
			}
		}

		public Color BoundColor
		{
			get
			{
				// Without area properties, the colour falls back to white.
				try
				{
					return AreaProps.BoundColor;
				}
				catch
				{
					return Color.White;
				}
			}
		}
		#endregion
		#region Boundary3D
		/// <summary>
		/// One direction only, so the dir arguments of GetFaces and GetBoundaryEntry are ignored.
		/// </summary>
		public int CntFacesDirections
		{
			get { return 1; }
		}

		public object GetFaces(int dir)
		{
			return this.facesHori;
		}

		public Boundary4108Entry GetBoundaryEntry(int dir)
		{
			Boundary4108Entry entry = this.GetBoundaryEntries()[0];
			return entry;
		}

		public List<Cross3DFaces> GetFacesList()
		{
			List<Cross3DFaces> list = new List<Cross3DFaces>();
			if (facesHori != null) list.Add(facesHori);
			return list;
		}

		#endregion //Boundary3D
		#region IMobileCAD-Implementation

        public override bool IsMutableBy(Modifications modification)
        {
            // True as soon as any of the listed flags is present. A modification carrying none of
            // them returns false.
            if (FlagSet.AnyFlagsSet(modification, Modifications.AffectsSelf |
                                               Modifications.KeepChildrenUnchangedButNotify))
                return true;
            if (FlagSet.AnyFlagsSet(modification, Modifications.InvolveChildren | Modifications.AffectsTopology))
                return true;
            if (FlagSet.AnyFlagsSet(modification, Modifications.ConstructSolidGeometry))
                return true;
            return false;
        }

		#endregion
		#region BaseObject

		public override void ConstructSolidGeometry()
		{
			try
			{
				// The old visualization is disposed before the base rebuild. Exceptions are logged
				// with their stack trace and not rethrown.
				if (visualizationObject != null)
				{
					DisposeVisualizationObject(false);
				}
				base.ConstructSolidGeometry();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification(eventArgs);
		}

		public override bool SaveToSymbolFile
		{
			get { return false; }
		}

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
            try
            {
                // Only notifications whose sender is a BoundaryAreaElement are handled here. A
                // null ParentDetail throws, and the exception is logged by the catch.
                if (eventArgs.Sender is BoundaryAreaElement)
                {
                    switch (eventArgs.Description)
                    {
                        case BaseObjectEventDescription.DataChanged:
                            {
                                if (visualizationObject != null) 
                                    DisposeVisualizationObject(false);
                                // Marks the parent's macro mesh as stale so it is rebuilt with the
                                // changed boundary data.
                                ParentDetail.DirtyMacroMesh(false);
                            }
                            break;
                        
						case BaseObjectEventDescription.ParentChanged:
							{
								if (visualizationObject != null)
								{
									DisposeVisualizationObject(false);
								}
								// After rebuilding geometry, the element is removed from the view
								// manager and inserted again so views show the new geometry.
								ConstructSolidGeometry();
								Document.ViewManRemove(this, true);
								Document.ViewManInsert(this, true);
							}
							break;

						default:
                            break;
					}
                }

            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
            // Runs after the local handling, even when that handling threw.
            base.UpdateModified(eventArgs);
        }
			#endregion
		#endregion //General functions


        #region Visualization

        #region Stuff

        /// <summary>
        /// Builds one geometry node from the given surfaces using a cloned, two-sided, untextured
        /// material in the given colour. Each surface becomes one face. The node is wrapped in a
        /// group tagged with assignTag. Any exception is logged and yields null.
        /// </summary>
        internal static ISceneNode MeshToISceneNode(IMaterialList materials, MacroMesh meshRef, List<MacroSolidSurface> meshSurfList, Color color, double offsetFactor, object assignTag)
        {
            try
            {
                #region prepare
                // An empty or missing material list is replaced by one holding a base material, so
                // materials[0] exists for the clone below.
                if (materials == null || materials.Count < 1)
                {
                    materials = new MaterialList();
                    int id = materials.Add(SceneManager.CreateBaseMaterial());
                }

                IMaterial boundaryMaterial = (IMaterial) materials[0].Clone(false);
                boundaryMaterial.Transparency = 0;
                boundaryMaterial.TwoSided = true; 
                boundaryMaterial.DiffuseIntensity = 0.9; boundaryMaterial.SpecularIntensity = 0.2;
				boundaryMaterial.BaseTexture = null;

                boundaryMaterial.SetBaseColor(color);
                boundaryMaterial.SetSpecularColor(color);
                #endregion
                #region Create geometrie

                IGeometryNode[] boundaryFaceNodes = new IGeometryNode[1];
                for (int i = 0; i < 1; i++)
                {
                    boundaryFaceNodes[i] = SceneManager.CreateGeometryNode();
                    boundaryFaceNodes[i].Material = boundaryMaterial;
                    boundaryFaceNodes[i].SolidMaterialIndex = 0;
                    boundaryFaceNodes[i].Tag = assignTag;
                    boundaryFaceNodes[i].Selectable = false;
                    boundaryFaceNodes[i].SnapTarget = false;
                    boundaryFaceNodes[i].SnapSource = false;
                }
                IGeometryNode bAreaGeo = boundaryFaceNodes[0];
                #endregion
                #region exchange vertice
                int cnt = 0;
                foreach (MacroSolidSurface msurf in meshSurfList)
                {
                    // Processing stops after 100000 surfaces, and any further surfaces are
                    // dropped.
                    if (++cnt > 100000) break;

					#region Find offset factor
					// With offsetFactor equal to 1, vertices are copied unchanged and their x and
					// y serve as texture coordinates.
					if (offsetFactor != 1)
					{
						Plane plane = msurf.GetPlane(meshRef);
						if (plane != null)
						{
							// Each surface is mapped into the 2D coordinates of its own plane so
							// it can be scaled about its centroid. For example, factor 0.9 with
							// centroid (1,0) moves a point at (2,0) to (1.9,0).
							Matrix34 mi = plane.CreateInverseMatrix().GetMatrix34();

							Poly2 poly = new Poly2();
							foreach (int i in msurf.indexList)
							{
								poly.Points.Add(mi.MultPointUV(meshRef.coords[i].coord));
							}

							Vector2 c = poly.GetCentroid();
							poly.Translate(-c.x, -c.y);

							poly.Scale(offsetFactor, offsetFactor);
							poly.Translate(c.x, c.y);

							// The inverted matrix maps the scaled 2D points back to 3D at plane
							// height 0. The 2D points are reused as texture coordinates.
							mi.Invert();
							foreach (Vector2 v in poly.Points)
							{
								bAreaGeo.AddVertex(mi.MultPoint(v.x, v.y, 0), v);
							}
							bAreaGeo.AddFace();
						}
						else
						{
							// A surface without a plane is added unscaled.
							foreach (int i in msurf.indexList)
							{
								Vector3 c = meshRef.coords[i].coord;
								bAreaGeo.AddVertex(c.x, c.y, c.z, c.x, c.y);
							}
							bAreaGeo.AddFace();
						}
					}
					#endregion
					else
					{
						foreach (int i in msurf.indexList)
						{
							Vector3 c = meshRef.coords[i].coord;
							bAreaGeo.AddVertex(c.x, c.y, c.z, c.x, c.y);
						}
						bAreaGeo.AddFace();
					}

					

                }
                #endregion
                IGroupNode grpNode = SceneManager.CreateGroupNode();
                grpNode.Tag = assignTag;
                int ix = grpNode.AddChild(bAreaGeo);
                return grpNode;
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                return null;
            }

        }

		/// <summary>
		/// With reverseNormalDir set, only adiabatic entries produce a node. Without it, only
		/// non-adiabatic entries do. Null or empty faces give null. The entry's colour is used, and
		/// the entry itself becomes the tag.
		/// </summary>
		private ISceneNode MeshToISceneNode(bool reverseNormalDir, IMaterialList materials, Cross3DFaces faces, Boundary4108Entry entry, double offsetFactor)
        {
            if (faces == null) return null;
            if (faces.L == null || faces.L.Count < 1) return null;

            if (reverseNormalDir)
            {
                if (entry.type != BoundaryType.adiabat) return null;
            }
            else
            {
                if (entry.type == BoundaryType.adiabat) return null;
            }
            return MeshToISceneNode(materials, ParentDetail.DataMacroMesh, faces.L, entry.color, offsetFactor, entry);
        }
        #endregion//Visualization stuff
        
			#region Visualization
		public override ISceneNode GetVisualizationObject()
		{
			// When the element is selected, outlines are redrawn on the base visualization. An
			// exception there is swallowed, and the normal path below runs instead.
			if (IsSelected)
			{
				try
				{
					ISceneNode node = base.GetVisualizationObject();
					SceneDrawing.RedrawOutlines(this, this.visualizationObject);
					return this.visualizationObject;
				}
				catch
				{
				}
			}
			ISceneNode newNode = base.GetVisualizationObject();
			// In wireframe drawing the base node is returned without recolouring.
			if (SceneDrawing.TryDrawWireframe(this, this.visualizationObject))
			{
				return this.visualizationObject;
			}
			
			BoundaryAreaProperties props = this.AreaProps;
			if (props != null)
			{
				// Visible elements get the boundary colour on their first material, with full
				// diffuse, no specular and no texture. Hidden elements keep the base material.
				if (!base.IsHide)
				{
					IMaterial material = base.VisualizationMaterials[0];
					material.BaseColor = new Color4(props.BoundColor);
					material.DiffuseIntensity = 1;
					material.SpecularIntensity = 0;	
					material.BaseTexture = null;

					SceneDrawing.SetTransparency(this, this.visualizationObject, props.BoundColor, Color.Black, 1f, 0d);
				}
			}
			return this.visualizationObject;
		}

		/// <summary>
		/// Returns zero or one node, depending on the face and type filter in the private overload.
		/// </summary>
		public List<ISceneNode> GetSceneNodes(bool reverseNormalDir, IMaterialList materials, double offsetFactor)
		{
			
			List<ISceneNode> list = new List<ISceneNode>();
			ISceneNode item = this.MeshToISceneNode(reverseNormalDir, materials, this.FacesHori, this.GetBoundaryEntry(0), offsetFactor);
			if (item != null)
			{
				list.Add(item);
			}
			return list;
		}

		/// <summary>
		/// Unlike the static overload, this shrinks every planar surface by a fixed 0.9 and lifts
		/// it along the plane normal. It creates one geometry node per material but fills only the
		/// first. Any exception returns an empty geometry node instead of null.
		/// </summary>
		internal ISceneNode MeshToISceneNode(IMaterialList materials)
		{
			try
			{
				if (this.meshBoundaryList == null || ((List<MacroSolidSurface>)this.meshBoundaryList).Count < 1) return null;


				#region prepare

				ISceneNode boundAreaNode = SceneManager.CreateGeometryNode();
				IGeometryNode[] boundaryFaceNodes = null;
				IMaterial boundaryMaterial = null;
				if (materials == null || materials.Count < 1)
				{
					materials = new MaterialList();
					int id = materials.Add(SceneManager.CreateBaseMaterial());
				}

				boundaryMaterial = (IMaterial)materials[0].Clone(false);
				boundaryMaterial.Transparency = 0;
				boundaryMaterial.TwoSided = true;
				boundaryMaterial.DiffuseIntensity = 1; boundaryMaterial.SpecularIntensity = 0;
				boundaryMaterial.BaseTexture = null;

				boundaryFaceNodes = new IGeometryNode[materials.Count];
				for (int i = 0; i < materials.Count; i++)
				{
					boundaryFaceNodes[i] = SceneManager.CreateGeometryNode();
					boundaryFaceNodes[i].Material = boundaryMaterial;
					boundaryFaceNodes[i].SolidMaterialIndex = i;
				}

				#endregion
				#region Create geometrie

				IGeometryNode bAreaGeo = boundaryFaceNodes[0];

				MacroMesh meshRef = ParentDetail.DataMacroMesh;
				int cnt = 0;
				foreach (MacroSolidSurface msurf in this.MeshBoundaryList)
				{
					if (++cnt > 100000) break;

					#region Find offset factor

					Plane plane = msurf.GetPlane(meshRef);
					if (plane != null)
					{
						Matrix34 mi = plane.CreateInverseMatrix().GetMatrix34();

                        Poly2 poly = new Poly2();
						foreach (int i in msurf.indexList)
						{
                            poly.Points.Add(mi.MultPointUV(meshRef.coords[i].coord));
						}

                        Vector2 c = poly.GetCentroid();
                        poly.Translate(-c.x, -c.y);

                        // A square with side 1 becomes a square with side 0.9 centred on the same
                        // point.
                        poly.Scale(0.9, 0.9);
                        poly.Translate(c.x, c.y);

						// Shifts the face 0.002 along the plane normal so it lies just off the
						// mesh surface.
						Vector3 nAreaOffset = plane.Normal * 0.002;
						
						mi.Invert();
						foreach (Vector2 v in poly.Points)
						{
							bAreaGeo.AddVertex(mi.MultPoint(v.x, v.y, 0) + nAreaOffset, v);
						}
						bAreaGeo.AddFace();
					}
					else
					{
						foreach (int i in msurf.indexList)
						{
							Vector3 c = meshRef.coords[i].coord;
							bAreaGeo.AddVertex(c.x, c.y, c.z, c.x, c.y);
						}
						bAreaGeo.AddFace();
					}
					#endregion
				}
				#endregion

				// With a single material the filled node is returned directly. Otherwise a group
				// holds all the nodes, and only the first of them has faces.
				if (boundaryFaceNodes.Length == 1)
				{
					boundAreaNode = boundaryFaceNodes[0];
				}
				else
				{
					boundAreaNode = SceneManager.CreateGroupNode();
					for (int i = 0; i < materials.Count; i++)
					{
						if (boundaryFaceNodes[i] != null) boundAreaNode.AddChild(boundaryFaceNodes[i]);
					}
				}

				return boundAreaNode;
			}
			catch
			{
				return SceneManager.CreateGeometryNode();
			}
		}
			#endregion // Visualization

			#region Visualization tooltips


		/// <summary>
		/// Appends the formatted psiTemp, psiRs, unit, fTemp and fRs to a heading. A null AreaProps
		/// throws, is logged, and falls back to the base tooltip text.
		/// </summary>
		public override string GetToolTipInfoObjectText()
		{
			try
			{
				BoundaryAreaProperties props = this.AreaProps;
                string strRetVal = ResourceHelper.GetString("strBoundaryDet");
                string[] divStr = new string[] { ResourceHelper.GetString("strUnitW") };
                Boundary4108Entry entry = props.Data;
                strRetVal += string.Format(ResourceHelper.GetString("sfBoundaryTT"), new object[] { entry.psiTemp, entry.psiRs, divStr[0], entry.fTemp, entry.fRs});
				return strRetVal;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return base.GetToolTipInfoObjectText();
			}
		}
		public override ObjectToolTipInfo GetToolTipInfoCustomize(Point point, ViewMapGeo viewMap)
		{
			return base.GetToolTipInfoCustomize(point, viewMap);
		}
		public override ObjectToolTipInfo GetToolTipInfo()
		{
			return base.GetToolTipInfo();
		}

		#endregion //Visualization tooltips
			

		#endregion //Visualization

	}
}
