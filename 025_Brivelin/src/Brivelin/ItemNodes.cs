/*
 * Defines scene-node types and the factories that build them, each factory returning its node
 * class from CreateNode under a fixed Name. GroupNode passes visibility down to its children and
 * can hand them up to its own parent. MaterialPreviewNode is a group that builds a textured
 * three-wall corner, a swappable preview shape and two lights, and routes material and texture
 * transform to that shape. CachedGeometryNode ignores outside geometry edits and rebuilds its mesh
 * lazily through GenerateGeometry when its pending flag is set and Drawable or DisplayList is
 * read.
 */
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using SceneNode = A.SceneNode;
using GeometryNode = Brivelin.MeltaBex.SceneGraph.ExplicitGeometry;
using SceneNodeFactory = A.SceneNodeFactory;

namespace Brivelin
{
	namespace MeltaBex
	{
		/// <summary>
		/// Registers under the name "BallNode" but builds a plain explicit-geometry node rather
		/// than a dedicated ball type.
		/// </summary>
		internal class BallNodeFactory : SceneNodeFactory
		{
			public BallNodeFactory()
				: base()
			{
			}

			public override string Name
			{
				get
				{
					return "BallNode";
				}
			}

			public override ISceneNode CreateNode()
			{
				return new GeometryNode(this);
			}
		}

		internal class GroupNode : SceneNode, IGroupNode
		{
			public GroupNode(ISceneNodeFactory OriginFactory)
				: base(OriginFactory)
			{
			}

            public override bool Visible
            {
                get { return base.Visible; }
                // Sets this node first, then each direct child; a child that is itself a GroupNode
                // repeats this, so the value reaches the whole subtree.
                set
                {
                    base.Visible = value;
                    for (int i = 0; i < ChildCount; i++)
                    {
                        ISceneNode child = GetChild(i);
                        // Null children are skipped rather than stopping the loop.
                        if (child != null) child.Visible = value;
                    }
                }
            }

			public override void CopyFrom(ISceneNode sourceNode, bool cloneMaterials, bool cloneTextures)
			{
				// Copying is only allowed between group nodes; any other source is rejected before
				// the base copy touches this node.
				if (!(sourceNode is IGroupNode)) throw new BaseInvalidOperationException("解析器类型不匹配.");
				base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);
			}

			/// <summary>
			/// Moves every child up to this node's parent, last child first, leaving this node
			/// empty. The loop ends only if assigning Parent takes the child out of this node's
			/// child list.
			/// </summary>
			public virtual void Explode()
			{
				while (this.ChildCount > 0) this.GetChild(ChildCount - 1).Parent = this.Parent;
			}
		}

		internal class GroupNodeFactory : SceneNodeFactory
		{
			public GroupNodeFactory()
				: base()
			{
			}

			public override string Name
			{
				get
				{
					return "GroupNode";
				}
			}

			public override ISceneNode CreateNode()
			{
				return new GroupNode(this);
			}
		}

		internal class MaterialPreviewNode : GroupNode, IMaterialPreviewNode
		{
			/// <summary>
			/// Holds the corner backdrop (floor and two walls); the shape being previewed is held
			/// separately in fObject.
			/// </summary>
			private IGeometryNode fModel;
			private ISceneNode fObject;
			private ILightNode fPositionalLight;
			private ILightNode fAmbientLight;
			private PreviewObjectType fObjectType;

			public MaterialPreviewNode(ISceneNodeFactory OriginFactory)
				: base(OriginFactory)
			{
				CreateMPN();
			}

			public override IMaterial Material
			{
				get
				{
					// Material and texture transform belong to the preview shape, not to the group
					// or the backdrop, so the backdrop keeps its own checker material.
					return fObject.Material;
				}
				set
				{
					fObject.Material = value;
				}
			}

			public override Transform3D TextureTransform
			{
				get
				{
					return fObject.TextureTransform;
				}
			}

			public PreviewObjectType ObjectType
			{
				get
				{
					return fObjectType;
				}
				set
				{
					// Setting the same type again does nothing, so the current shape and its
					// settings stay untouched.
					if (value != fObjectType)
					{
						ISceneNode newObject = null;
						switch (value)
						{
							case PreviewObjectType.Sphere:
								newObject = SceneManager.CreateSceneNode("SphereNode");
								break;
							case PreviewObjectType.Cylinder:
								newObject = SceneManager.CreateSceneNode("CylinderNode");
								break;
							case PreviewObjectType.Box:
								newObject = SceneManager.CreateSceneNode("BoxNode");
								break;
							case PreviewObjectType.Torus:
								newObject = SceneManager.CreateSceneNode("TorusNode");
								break;
						}

						// The new shape is attached and given the old shape's material and texture
						// transform before the old one is detached and disposed, so nothing is
						// read from a disposed node.
						newObject.Parent = this;
						newObject.Material = fObject.Material;
						newObject.TextureTransform.CopyValuesFrom(fObject.TextureTransform);

						fObject.Parent = null;
						SceneManager.DisposeSceneNode(fObject);
						fObject = newObject;
						fObjectType = value;
					}
				}
			}

			/// <summary>
			/// Can be called again: the model, texture, shape and lights are created only when
			/// still null, while the backdrop mesh is cleared and rebuilt on every call.
			/// </summary>
			protected void CreateMPN()
			{
				double l, m, x, y;
				if (fModel == null)
				{
					fModel = SceneManager.CreateGeometryNode();
					fModel.Parent = this;
					fModel.Material = SceneManager.CreateBaseMaterial();
					fModel.Material.BaseColor = new Color4(1, 1, 1);
					fModel.Material.DiffuseIntensity = 1.0;
					fModel.Material.SpecularIntensity = 0.0;
					fModel.Material.TwoSided = true;
					// 创建网格纹理
					ITexture lNewTex = SceneManager.CreateBaseTexture();
					// Fills a 256x256 checkerboard of 16-pixel cells in the two values 0 and
					// 0xFFFFFF. Row colours swap every 16 rows and, within a row, every 16
					// columns. For row 20, col 40: one row swap at row 16, then column swaps at 16
					// and 32, so the pixel gets 0xFFFFFF.
					lNewTex.CreateNew(256, 256);
					uint backcol = 0, textcol = 0xFFFFFF;
					int yc = 0;
					for (int row = 0; row < 256; row++)
					{
						if (yc >= 16)
						{
							uint c = backcol; backcol = textcol; textcol = c;
							yc = 0;
						}
						uint backtemp = backcol, texttemp = textcol; int xct = 0;
						for (int col = 0; col < 256; col++)
						{
							if (xct >= 16)
							{
								uint c = backtemp; backtemp = texttemp; texttemp = c;
								xct = 0;
							}
							lNewTex.Pixels[row * 256 + col] = backtemp;
							xct++;
						}
						yc++;
					}
					fModel.Material.BaseTexture = lNewTex;
				}
				// 创建网格
				fModel.ClearGeometry();
				x = 2.0;    // 长
				y = 2.0;    // 宽
				// With x = y = 2, l = m = 1, so each face is a 2x2 square at distance 1 from the
				// origin.
				l = x / 2.0;
				m = y / 2.0;
				// 地板
				fModel.AddVertex(l, -m, -m, 0.0, 0.0, 1.0, 1.0, 1.0);
				fModel.AddVertex(l, m, -m, 0.0, 0.0, 1.0, 0.0, 1.0);
				fModel.AddVertex(-l, m, -m, 0.0, 0.0, 1.0, 0.0, 0.0);
				fModel.AddVertex(-l, -m, -m, 0.0, 0.0, 1.0, 1.0, 0.0);
				fModel.AddFace();
				// 水平墙
				fModel.AddVertex(l, m, m, 0.0, -1.0, 0.0, 0.0, 0.0);
				fModel.AddVertex(-l, m, m, 0.0, -1.0, 0.0, 1.0, 0.0);
				fModel.AddVertex(-l, m, -m, 0.0, -1.0, 0.0, 1.0, 1.0);
				fModel.AddVertex(l, m, -m, 0.0, -1.0, 0.0, 0.0, 1.0);
				fModel.AddFace();
				// 垂直墙
				fModel.AddVertex(-l, m, m, 1.0, 0.0, 0.0, 0.0, 0.0);
				fModel.AddVertex(-l, -m, m, 1.0, 0.0, 0.0, 1.0, 0.0);
				fModel.AddVertex(-l, -m, -m, 1.0, 0.0, 0.0, 1.0, 1.0);
				fModel.AddVertex(-l, m, -m, 1.0, 0.0, 0.0, 0.0, 1.0);
				fModel.AddFace();

				// 创建中间物体
				if (fObject == null)
				{
					switch (fObjectType)
					{
						case PreviewObjectType.Sphere:
							fObject = SceneManager.CreateSceneNode("SphereNode");
							break;
						case PreviewObjectType.Cylinder:
							fObject = SceneManager.CreateSceneNode("CylinderNode");
							break;
						case PreviewObjectType.Box:
							fObject = SceneManager.CreateSceneNode("BoxNode");
							break;
						case PreviewObjectType.Torus:
							fObject = SceneManager.CreateSceneNode("TorusNode");
							break;
					}
					fObject.Parent = this;
				}

				// 创建点光源
				if (fPositionalLight == null)
				{
					fPositionalLight = SceneManager.CreatePositionalLight();
					fPositionalLight.Parent = this;
					// With x = 2 and m = 1 the light sits at (2, -1, 2), on the open side of the
					// corner and above it.
					fPositionalLight.Position = new Vector3(x, -m, x);
					fPositionalLight.Enabled = true;
					fPositionalLight.LightColor = new Color4(1, 1, 1, 0);
					fPositionalLight.CastsShadows = true;
				}

				// 环境光
				if (fAmbientLight == null)
				{
					fAmbientLight = SceneManager.CreateAmbientLight();
					fAmbientLight.Parent = this;
					fAmbientLight.Enabled = true;
					// A grey ambient term lights the sides the positional light does not reach.
					fAmbientLight.LightColor = new Color4(0.8, 0.8, 0.8, 0);
					fAmbientLight.Intensity = 1.0;
					fAmbientLight.AmbientIntensity = 0.75;
				}
			}
		}

		internal class MaterialPreviewNodeFactory : SceneNodeFactory
		{
			public MaterialPreviewNodeFactory()
				: base()
			{
			}

			public override string Name
			{
				get
				{
					return "MaterialPreviewNode";
				}
			}

			public override ISceneNode CreateNode()
			{
				return new MaterialPreviewNode(this);
			}
		}

		internal class CachedGeometryNode : GeometryNode
		{
			/// <summary>
			/// While true, a rebuild is pending: the next read of Drawable or DisplayList
			/// regenerates the mesh and clears it.
			/// </summary>
			bool FGeometryCorrect = true;
			/// <summary>
			/// Opens the geometry mutators below; outside the Begin/End pair they return without
			/// effect.
			/// </summary>
			bool FModifyingGeometry = false;

			public CachedGeometryNode(ISceneNodeFactory OriginFactory)
				: base(OriginFactory)
			{
				UpdateCachedGeometry();
			}

			public override bool Drawable
			{
				get
				{
					// Regenerates lazily before reporting, so drawing never sees stale geometry.
					if (this.FGeometryCorrect) this.UpdateCachedGeometry();
					return base.Drawable;
				}
			}

			public override IDisplayList DisplayList
			{
				get
				{
					if (FGeometryCorrect) this.UpdateCachedGeometry();
					return base.DisplayList;
				}
			}

			public override void CopyFrom(ISceneNode sourceNode, bool cloneMaterials, bool cloneTextures)
			{
				if (!(sourceNode is CachedGeometryNode)) throw new BaseInvalidOperationException("解析器类型不匹配.");
				base.CopyFrom(sourceNode, cloneMaterials, cloneTextures);
				// After copying, a rebuild is marked pending so this node regenerates its own
				// mesh, and edits are closed again.
				FGeometryCorrect = true;
				FModifyingGeometry = false;
			}

			public override void ClearGeometry()
			{
				// Outside a rebuild, external calls that try to clear or add geometry are ignored.
				if (!this.FModifyingGeometry) return;
				base.ClearGeometry();
			}

			public override void AddVertex(double x, double y, double z, double nx, double ny, double nz, double u, double v)
			{
				if (!this.FModifyingGeometry) return;
				base.AddVertex(x, y, z, nx, ny, nz, u, v);
			}

			public override void AddHoleVertex(int HoleIdx, double x, double y, double z, double nx, double ny, double nz, double u, double v)
			{
				if (!this.FModifyingGeometry) return;
				base.AddHoleVertex(HoleIdx, x, y, z, nx, ny, nz, u, v);
			}

			public override void AddFace()
			{
				if (!this.FModifyingGeometry) return;
				base.AddFace();
			}

			protected virtual bool GeometryCorrect
			{
				get
				{
					return this.FGeometryCorrect;
				}
				set
				{
					this.FGeometryCorrect = value;
				}
			}

			protected virtual void BeginModifyingGeometry()
			{
				this.FModifyingGeometry = true;
			}

			protected virtual void EndModifyingGeometry()
			{
				this.FModifyingGeometry = false;
			}

			protected virtual void UpdateCachedGeometry()
			{
				// Does nothing unless a rebuild is pending. Otherwise it opens editing, clears,
				// calls GenerateGeometry, closes editing, clears the pending flag and invalidates
				// the bounds so they match the new mesh.
				if (!this.GeometryCorrect) return;
				this.BeginModifyingGeometry();
				this.ClearGeometry();
				this.GenerateGeometry();
				this.EndModifyingGeometry();
				this.GeometryCorrect = false;
				this.InvalidateBounds(true);
			}

			/// <summary>
			/// Empty here, so a plain CachedGeometryNode ends up with no geometry; subclasses add
			/// vertices and faces in an override, which runs while editing is open.
			/// </summary>
			protected virtual void GenerateGeometry()
			{
			}
		}

		internal class CachedGeometryNodeFactory : SceneNodeFactory
		{
			public CachedGeometryNodeFactory()
				: base()
			{
			}

			public override string Name
			{
				get
				{
					return "CachedGeometryNode";
				}
			}

			public override ISceneNode CreateNode()
			{
				return new CachedGeometryNode(this);
			}
		}
	}
}
