using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyAEC.Materials;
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
	public class BaseTerrainArea : AECElement
	{
		#region Constructor/Destructor
		/// <summary>
		/// Constructor 
		/// </summary>
		/// <param name="doc">The document</param>
		public BaseTerrainArea(Document doc)
			: base(doc)
		{
		}
		/// <summary>
		/// Copy constructor 
		/// </summary>
		/// <param name="source">The source for the copy process</param>
		public BaseTerrainArea(BaseTerrainArea source)
			: base(source)
		{
		}
		/// <summary>
		/// Custom deserialization constructor 
		/// </summary>
		protected BaseTerrainArea(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
		#endregion

		#region Public members

		/// <summary>
		/// A clone gets a new object GUID so it is a distinct element in the document.
		/// </summary>
		public override object Clone()
		{
			BaseTerrainArea baseTerrainArea = new BaseTerrainArea(this);
			baseTerrainArea.objectGuid = Guid.NewGuid();
			return baseTerrainArea;
		}

		/// <summary>
		/// The undo copy keeps the same GUID so it can stand in for this element when restored.
		/// </summary>
		public override object CloneUndo()
		{
			return new BaseTerrainArea(this);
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
					return ResourceHelper.GetString("strTerrainArea");
				default:
					return (base.GetTypeName(nameCase));
			}
		}

		/// <summary>
		/// Returns the visualization object describing this AEC object
		/// </summary>
		/// <returns>The corresponding scene node</returns>
		public override ISceneNode GetVisualizationObject()
		{
			// The scene node is created once and reused; each call clears and refills its
			// geometry.
			if(visualizationObject == null)
			{
				visualizationObject = SceneManager.CreateGeometryNode();
			}

			IGeometryNode geoNode = visualizationObject as IGeometryNode;

			// Only the first visualization material is used, and only when one exists.
			if (visualizationMaterials.Count > 0)
				geoNode.Material.CopyFrom(visualizationMaterials[0], false);

			geoNode.SolidMaterialIndex = 0;

			// Old triangles are cleared first so repeated calls do not pile up geometry.
			geoNode.ClearGeometry();

			Poly2 poly = AreaPolygon;
			// The base class has no polygon, so it yields an empty node after the material is set.
			if (poly == null) return visualizationObject;

			Triangle2List tessPoly = Tesselator.Tesselate(poly);
			// Each triangle is emitted twice, once facing +Z and once facing -Z with reversed
			// winding, so the area shows from above and below. Texture coordinates equal the XY
			// position, so the texture repeats once per drawing unit.
			foreach (Triangle2 t in tessPoly)
			{
				geoNode.AddVertex(t.p1.x, t.p1.y, 0.0, 0.0, 0.0, 1.0, t.p1.x, t.p1.y);
				geoNode.AddVertex(t.p2.x, t.p2.y, 0.0, 0.0, 0.0, 1.0, t.p2.x, t.p2.y);
				geoNode.AddVertex(t.p3.x, t.p3.y, 0.0, 0.0, 0.0, 1.0, t.p3.x, t.p3.y);
				geoNode.AddFace();

				geoNode.AddVertex(t.p3.x, t.p3.y, 0.0, 0.0, 0.0, -1.0, t.p3.x, t.p3.y);
				geoNode.AddVertex(t.p2.x, t.p2.y, 0.0, 0.0, 0.0, -1.0, t.p2.x, t.p2.y);
				geoNode.AddVertex(t.p1.x, t.p1.y, 0.0, 0.0, 0.0, -1.0, t.p1.x, t.p1.y);
				geoNode.AddFace();
			}

			return visualizationObject;
		}

		/// <summary>
		/// returns whether the object is affected by a given modification
		/// </summary>
		/// <param name="modification">the modification</param>
		/// <returns></returns>
		public override bool IsMutableBy(Modifications modification)
		{
			// Only modifications that include the move flag can affect a terrain area.
			if (!((modification & Modifications.mMove) == Modifications.mMove))
				return false;

			return true;
		}

		#endregion

		#region Geometry related properties 

		/// <summary>
		/// Returns the 2d area polygon
		/// </summary>
		/// <value></value>
		public virtual Poly2 AreaPolygon
		{
			get
			{
				// Derived classes supply the polygon; null here means nothing is drawn.
				return null;
			}
		}
		#endregion
	}

	/// <summary>
	/// helper class for terrain areas
	/// </summary>
	public class BaseTerrainAreaList : System.Collections.Generic.List<BaseTerrainArea>
	{
		public BaseTerrainAreaList()
			: base()
		{
		}
		public BaseTerrainAreaList(int capacity)
			: base(capacity)
		{
		}

		/// <summary>
		/// Creat a copy of the list with all the elements
		/// </summary>
		/// <returns></returns>
		public BaseTerrainAreaList Copy()
		{
			// The capacity is preset to the source count, since every element is copied.
			BaseTerrainAreaList result = new BaseTerrainAreaList(this.Count);

			foreach (BaseTerrainArea aecElement in this)
			{
				// Each element is cloned, so the copies get new GUIDs and are independent of the
				// source list.
				result.Add((BaseTerrainArea)aecElement.Clone());
			}
			return result;

		}
	}
}
