using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Model;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// Base class for all terrain objects that represent a flat area within a 
	/// terrain (2D path or putty)
	/// </summary>
	[Serializable()]
	public class BaseTerrainElement : AECElement
	{
		#region Constructor/Destructor
		/// <summary>
		/// Constructor 
		/// </summary>
		/// <param name="doc">The document</param>
		public BaseTerrainElement(Document doc)
			: base(doc)
		{
		}
		/// <summary>
		/// Copy constructor 
		/// </summary>
		/// <param name="source">The source for the copy process</param>
		public BaseTerrainElement(BaseTerrainElement source)
			: base(source)
		{
		}
		/// <summary>
		/// Custom deserialization constructor 
		/// </summary>
		protected BaseTerrainElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
		#endregion

		#region Public members
		/// <summary>
		/// Clone method
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			// A clone gets a new object GUID so it is a distinct element in the document.
			BaseTerrainElement result = new BaseTerrainElement(this);
			result.objectGuid = Guid.NewGuid();
			return result;
		}

		/// <summary>
		/// CloneUndo method
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			// The undo copy keeps the same GUID so it can stand in for this element when restored.
			return new BaseTerrainElement(this);
		}
		/// <summary>
		/// Handled by aec manager intersection
		/// </summary>
		public override bool IsHandledByAECManagerIntersection()
		{
			return true;
		}

		/// <summary>
		/// Get a ui typename
		/// </summary>
		/// <param name="nameCase"></param>
		/// <returns></returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.CamelCase:
					return ResourceHelper.GetString("strTerrainElement");
				default:
					return (base.GetTypeName(nameCase));
			}
		}

		/// <summary>
		/// Get the mutation origin
		/// </summary>
		/// <returns></returns>
		public override Vector3 GetMutationOrigin(Modifications modification)
		{
			// ElementPolygon is used here without a null check, so subclasses that reach this
			// method are expected to supply a polygon.
			return new Vector3(ElementPolygon.GetCenter());
		}

		/// <summary>
		/// Add the toggle offsets
		/// </summary>
		/// <param name="toggleOffsets"></param>
		/// <returns></returns>
		public override bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{
			// No offsets are added for a missing or empty polygon, and false tells the caller
			// there are none.
			if (ElementPolygon != null)
			{
				if (ElementPolygon.PointCount > 0)
				{
					Vector3 mutationOrigin = GetMutationOrigin(modification);

					foreach (Vector3 offset in ElementPolygon.Points)
					{
						// The offsets run from each polygon point to the polygon centre.
						toggleOffsets.Add(mutationOrigin - offset);
					}
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Move method
		/// </summary>
		/// <param name="translation"></param>
		/// <param name="createUndoEntry"></param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// The base move runs first, then the polygon is shifted by the same translation so
			// both stay in step.
			base.Move(translation, createUndoEntry);
			if (ElementPolygon != null)
			{
				if (ElementPolygon.PointCount > 0)
				{
					ElementPolygon.Translate(translation);
				}
			}
			// The terrain is rebuilt only for a move longer than 1e-05, so near-zero moves skip
			// the costly rebuild.
			if (translation.Length > 1e-05)
			{
				AECManager.GetEnvironment(Document).Terrain.TerrainObject.Rebuild(false);
			}
		}

		/// <summary>
		/// Rotate method
		/// </summary>
		/// <param name="center"></param>
		/// <param name="axis"></param>
		/// <param name="angle"></param>
		/// <param name="createUndoEntry"></param>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);
			if (ElementPolygon != null)
			{
				if (ElementPolygon.PointCount > 0)
				{
					ElementPolygon.Rotate(center, axis, angle);
				}
			}
			// As with Move, a rotation of 1e-05 or less leaves the terrain unrebuilt.
			if (Math.Abs(angle) > 1e-05)
			{
				AECManager.GetEnvironment(Document).Terrain.TerrainObject.Rebuild(false);
			}
		}

		/// <summary>
		/// Returns the visualization object describing this AEC object
		/// </summary>
		/// <returns>The corresponding scene node</returns>
		public override ISceneNode GetVisualizationObject()
		{
			if(visualizationObject == null)
			{
				visualizationObject = SceneManager.CreateGeometryNode();
			}

			IGeometryNode geoNode = visualizationObject as IGeometryNode;

			if (visualizationMaterials.Count > 0)
				geoNode.Material.CopyFrom(visualizationMaterials[0], false);

			geoNode.TextureTransform.CopyValuesFrom(TextureTransform);
			geoNode.SolidMaterialIndex = 0;

			geoNode.ClearGeometry();
			// The node transform is reset, since the vertices below are already given in world
			// coordinates.
			geoNode.TransformControl.Reset();

			// The polygon is cloned so tessellation cannot alter the element's own geometry.
			Poly3 path2 = ElementPolygon != null ? (Poly3)ElementPolygon.Clone() : null;

			if (path2 == null) return visualizationObject;

			Triangle3List tessPath = Tesselator.Tesselate(path2);

			// Without an environment the element is drawn at height 0.
			double height = 0;
			BEnvironment environment = AECManager.GetEnvironment(Document);
			if (environment != null)
			{
				height = environment.Terrain.TopLevel;
			}

			// Vertices sit 0.05 above the terrain top so they do not fight with the terrain
			// surface. For example, a top level of 2.0 draws at 2.05. Only X and Y of the polygon
			// are used. Each triangle is added for both faces, as in the area class.
			foreach (Triangle3 t in tessPath)
			{
				geoNode.AddVertex(t.p1.x, t.p1.y, height + 0.05, 0.0, 0.0, 1.0, t.p1.x, t.p1.y);
				geoNode.AddVertex(t.p2.x, t.p2.y, height + 0.05, 0.0, 0.0, 1.0, t.p2.x, t.p2.y);
				geoNode.AddVertex(t.p3.x, t.p3.y, height + 0.05, 0.0, 0.0, 1.0, t.p3.x, t.p3.y);
				geoNode.AddFace();

				geoNode.AddVertex(t.p3.x, t.p3.y, height + 0.05, 0.0, 0.0, -1.0, t.p3.x, t.p3.y);
				geoNode.AddVertex(t.p2.x, t.p2.y, height + 0.05, 0.0, 0.0, -1.0, t.p2.x, t.p2.y);
				geoNode.AddVertex(t.p1.x, t.p1.y, height + 0.05, 0.0, 0.0, -1.0, t.p1.x, t.p1.y);
				geoNode.AddFace();
			}

			return visualizationObject;
		}

		public override bool IsMutableBy(Modifications modification)
		{
			// Stretch, truncate and extend are refused; every other modification, rotation
			// included, is allowed.
			if ((modification & Modifications.mStretch) == Modifications.mStretch)
				return false;

			if ((modification & Modifications.mTruncate) == Modifications.mTruncate)
				return false;
			
			if ((modification & Modifications.mExtend) == Modifications.mExtend)
				return false;

			return true;
		}

		#endregion

		#region Geometry related properties
		/// <summary>
		/// Returns the 3d element polygon
		/// </summary>
		/// <value></value>
		public virtual Poly3 ElementPolygon
		{
			get
			{
				// Derived classes supply the polygon; the base returns null, so drawing and moving
				// do nothing.
				return null;
			}
		}
		/// <summary>
		/// Returns the 3d texture transform
		/// </summary>
		/// <value></value>
		public virtual Transform3D TextureTransform
		{
			get
			{
				return null;
			}
		}

		#endregion
	}
}
