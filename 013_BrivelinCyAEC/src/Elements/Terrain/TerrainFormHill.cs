/*
 * Generates a hill-shaped height field over a rectangle and exposes it as a terrain shaper.
 * ConstructSolidGeometry samples a fixed seven-point profile curve, multiplies the x and y samples
 * into a square grid of vertices kept in heightPoints, and accumulates per-cell normals;
 * GetVisualizationObject later triangulates that grid for the surface and lays a flat base under
 * it. Height, rectangle and grid density come from the TerrainFormHillProperties registered in
 * objectProps, so edits take effect only after a rebuild, which OnAppliedData, Move and
 * deserialization trigger. Each rebuild disposes the cached scene node, so the next visualization
 * request recreates it.
 */
namespace Brivelin.CyAEC.Elements.Terrain 
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Runtime.InteropServices;
	using System.Text;
	using System.Runtime.Serialization;
	using System.Security.Permissions;
	using System.Windows.Forms;

	using Brivelin.Preview;

	using Brivelin.CyCore;
	using Brivelin.CyCore.V2D;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Collections;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.CySolid;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Collections;
	using Brivelin.PrilaZo.Configuration;
	using Brivelin.PrilaZo.Serialization;
	using ResourceHelper = Brivelin.CyAEC.ResourceHelper;

	using static Brivelin.CyAEC.Model.BTerrain;

	[Serializable]
	public class TerrainFormHill : BaseTerrainShaper
	{		
		#region Constructor/Destructor (public and internal)

		public TerrainFormHill(Document doc, TerrainFormHillProperties defaultProperties) : base(doc)
		{
			// The defaults are cloned so the new element owns its own property set; the internal
			// constructor below registers the passed instance itself instead.
			TerrainFormHillProperties props = (TerrainFormHillProperties) defaultProperties.Clone();
			int index = this.objectProps.Add(props);
			props.Materials.CloneOrInstantiateVisuMaterials();

			// initialize
			this.InitializeData();
			// Geometry is built right away, after InitializeData, because ConstructSolidGeometry
			// reads controlPoints.
			this.ConstructSolidGeometry();
		}

		internal TerrainFormHill(TerrainFormHillProperties defaultProperties) : base((Brivelin.CyCore.Document)null)
		{
			// The given properties object is added without cloning, so this element keeps reading
			// that same instance; the dialog preview relies on this to follow live edits.
			int index = this.objectProps.Add(defaultProperties);
			defaultProperties.Materials.InstantiateVisuMaterials(true);

			// initialize
			this.InitializeData();
			this.ConstructSolidGeometry();
		}

		public TerrainFormHill(TerrainFormHill source) : base(source)
		{
			// Only the fixed control points are set here; heightPoints is not copied by this
			// constructor and stays unset until ConstructSolidGeometry runs.
			this.InitializeData();
		}								
		#endregion
		#region Constructor/Destructor (protected)
		protected TerrainFormHill(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// controlPoints is not serialized, so it is rebuilt here; heightPoints is recreated
			// later through OnReconstructSolidGeometry.
			this.InitializeData();			
		}	
		#endregion
		#region Public Methods

		#region 2D related

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// In the top view the hill appears as a closed, selectable and movable outline of its
			// rectangle; every other view falls back to the base representation.
			if (viewMan is ViewManTopView)
			{
				Poly2 poly = new Poly2();
				poly.Closed = true;
				int index0 = poly.Points.Add(new Vector2(this.Props.Rect.leftTop));
				int index1 = poly.Points.Add(new Vector2(this.Props.Rect.rightTop));
				int index2 = poly.Points.Add(new Vector2(this.Props.Rect.RightBottom));
				int index3 = poly.Points.Add(new Vector2(this.Props.Rect.leftBottom));
				viewMan.InsertPoly2(this, poly, this.Props.LineProps, this.Props.FillProps, 
					V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Moveable | V2DObjectBehaviorFlags.DisplayFlags);
				return;
			}
			base.Insert2DRep (viewMan);			
		}

		#endregion
		#region 3D Related

		public override void Insert3DRep(ViewMan3D viewMan)
		{

		}

		#endregion

		public override object Clone()
		{
			TerrainFormHill clone = new TerrainFormHill(this);
			// A clone is a new element and gets its own identity, whereas CloneUndo keeps the
			// copied guid.
			clone.objectGuid = System.Guid.NewGuid(); // generate new guid
			return clone;
		}

		public override object CloneUndo()
		{
			TerrainFormHill clone = new TerrainFormHill(this);
			return clone;
		}

		#region Data and Geometry Event Handling

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			// first the base handler
			base.OnAppliedData (eventArgs);
			// A missing change reason is handled like a full geometry change: the grid is rebuilt
			// and a fresh visualization object is created.
			if (eventArgs == null || eventArgs.EventArgs == null)
			{
				// construct new geometry
				this.ConstructSolidGeometry();
				this.visualizationObject = this.CreateVisualizationObject();
			}
			else
			{
				switch (eventArgs.EventArgs.Reason)
				{
					// Visualization-only changes update the existing scene node without
					// recomputing heightPoints; reasons other than these two cause no rebuild
					// here.
					case DialogChangeReason.Visualization:
						// ok we changed something minor so just rebuild the 3d model
						this.UpdateVisualizationObject();
						break;
					case DialogChangeReason.SolidGeometry:
						// construct new geometry
						this.ConstructSolidGeometry();
						this.visualizationObject = this.CreateVisualizationObject();
						break;
				}
			}
		}

		#endregion

		public override string GetTypeName(TypeNameCase nameCase)
		{
			if (nameCase == TypeNameCase.Sentence)
				return ResourceHelper.GetString("FormHill"); ;
			return base.GetTypeName (nameCase);
		}

		#region Editing Dialogs

		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Null args yield null instead of a page list; otherwise the title is set, pages are
			// added, and data events are routed to both default and object property pages.
			if (args == null)
				return null;			

			args.PageDialog.Text = ResourceHelper.GetString("PreviewInProperties");

			// replace the default  page
			IList allAddedPages = this.AddDialogPages(args);			
			args.PageDialog.DataEventHandling = PageEventHandlingType.DefaultPages | PageEventHandlingType.ObjectPopertyPages;

			return allAddedPages;
		}                


		#endregion

		#endregion
		#region Private Methods

		void InitializeData()
		{
			// data initialization					
			int numCPoints = 7;
			// Seven points spaced 0.25 apart from x = -0.25 to 1.25 give the profile values 0 at x
			// = 0 and 1, 0.5 at x = 0.25 and 0.75, and 1.0 at x = 0.5; ConstructSolidGeometry only
			// samples x within [0, 1].
			this.controlPoints = new Vector2[numCPoints];
			this.controlPoints[0] = new Vector2(-0.25, 0);
			this.controlPoints[1] = new Vector2(0.0, 0);
			this.controlPoints[2] = new Vector2(0.25, 0.5);
			this.controlPoints[3] = new Vector2(0.5, 1.0);
			this.controlPoints[4] = new Vector2(0.75, 0.5);
			this.controlPoints[5] = new Vector2(1.0, 0);
			this.controlPoints[6] = new Vector2(1.25, 0);
		}

		#endregion
		#region Private Methods

		#region Visualization

		public override Brivelin.MeltaBex.Public.ISceneNode GetVisualizationObject()
		{
			TerrainFormHillProperties props = this.Props;
			// Scene output is produced only while the properties are edited in a dialog; otherwise
			// this returns null.
			if (props == null || props.EditInDialog == false)
				return null;

			if (this.visualizationObject == null)
			{				
				// The node is built once and reused: child 0 holds the triangulated surface, child
				// 1 the flat base. ConstructSolidGeometry disposes it, so a rebuild leads back
				// here.
				this.visualizationObject = Brivelin.MeltaBex.Public.SceneManager.CreateGroupNode();
				int surfaceIndex = this.visualizationObject.AddChild(Brivelin.MeltaBex.Public.SceneManager.CreateGeometryNode());
				int baseIndex = this.visualizationObject.AddChild(Brivelin.MeltaBex.Public.SceneManager.CreateGeometryNode());		
				
				// assign some materials
				this.visualizationObject.GetChild(0).Material = Brivelin.MeltaBex.Public.SceneManager.LoadMaterial(CyAEC.AecConstants.MatControlPointSurface);
				this.visualizationObject.GetChild(1).Material = Brivelin.MeltaBex.Public.SceneManager.LoadMaterial(CyAEC.AecConstants.MatSurface);
			}
			Brivelin.MeltaBex.Public.IGeometryNode geometry = this.visualizationObject.GetChild(0) as Brivelin.MeltaBex.Public.IGeometryNode;
			Brivelin.MeltaBex.Public.IGeometryNode baseGeometry = this.visualizationObject.GetChild(1) as Brivelin.MeltaBex.Public.IGeometryNode;

            // Both geometries are emptied before refilling, so repeated calls do not stack
            // vertices.
            geometry.ClearGeometry();
            baseGeometry.ClearGeometry();

			// segments must still match the value used when heightPoints was built, since the
			// loops below index the grid as x * segments + y.
			int segments = props.Segments;			
			double base_altitude = TerrainTopLevel;

			VertexTriangle3List sols = TerrainMath.DelauneyTriangulate(this.heightPoints);
			foreach(VertexTriangle3 triangle in sols)
			{
				geometry.AddVertex(triangle.p1);
				geometry.AddVertex(triangle.p2);
				geometry.AddVertex(triangle.p3);
				geometry.AddFace();
			}

			for (int x = 0; x < segments - 1; ++x)
			{
				for (int y = 0; y < segments - 1; ++y)
				{
                    Vector3 p0 = this.heightPoints[x * segments + y].Position;
                    Vector3 p1 = this.heightPoints[(x + 1) * segments + y].Position;
                    Vector3 p2 = this.heightPoints[(x + 1) * segments + y + 1].Position;
                    Vector3 p3 = this.heightPoints[x * segments + y + 1].Position;

					// Each grid cell becomes one quad at the terrain top level with normal (0, 0,
					// -1); its corners are added as p0, p3, p2, p1, the reverse of the cell's
					// p0-p1-p2-p3 order.
					baseGeometry.AddVertex(p0.x, p0.y, base_altitude, 0, 0, -1, p0.x, p0.y);
					baseGeometry.AddVertex(p3.x, p3.y, base_altitude, 0, 0, -1, p3.x, p3.y);
					baseGeometry.AddVertex(p2.x, p2.y, base_altitude, 0, 0, -1, p2.x, p2.y); 
                    baseGeometry.AddVertex(p1.x, p1.y, base_altitude, 0, 0, -1, p1.x, p1.y);					
					baseGeometry.AddFace();
				}
			}            

			return this.visualizationObject;
		}


		#endregion

		public override void ConstructSolidGeometry()
		{			
			// The old visualization object is disposed so that GetVisualizationObject builds a new
			// one from the new grid.
			this.ClearSolidGeometry();

			if (this.visualizationObject != null)
				this.DisposeVisualizationObject(true);
			
			Solid solid = new Solid();
			if (solid == null)
				return;

			// first get the properties
			TerrainFormHillProperties props = this.Props;
			if (props == null)
				return;

			double baseAltitude = TerrainTopLevel;

			double height = props.Height;
			int segments = props.Segments;

			// create the hill curve vector
			double[] curveVector = new double[segments];
			for (int i = 0; i < segments; ++i)
			{ 
				// With the default 13 segments x runs 0, 1/12, ..., 1, so sample i = 6 lands on x
				// = 0.5, the control point with y = 1.0, and i = 0 and 12 land on points with y =
				// 0. Segments must be at least 2, since segments - 1 is the divisor here and
				// below.
				double x = (double) i / (double)(segments - 1);
				double y = TerrainMath.LagrangeInterpolate(this.controlPoints, x);				
				curveVector[i] = y;
			}

			// The grid is stored in one list with vertex (x, y) at index x * segments + y; the
			// normal loops and GetVisualizationObject depend on this layout.
			this.heightPoints = new Vertex3List(segments * segments);

			// now iterate all dimensions at fixed unit size
			double delta_x = props.Rect.Width / (segments - 1);
			double delta_y = props.Rect.Height / (segments - 1);

			for (int x = 0; x < segments; ++x)
			{
				for (int y = 0; y < segments; ++y)
				{
					double x_point = x * delta_x + props.Rect.leftBottom.x;
					double y_point = y * delta_y + props.Rect.leftBottom.y;
					// At grid centre (6, 6) with default segments this is height * curveVector[6]
					// * curveVector[6] + baseAltitude; wherever either sample is 0, the point sits
					// at baseAltitude.
					double z_point = height * curveVector[x] * curveVector[y] + baseAltitude;

					int index = this.heightPoints.Add(new Vertex3(x_point, y_point, z_point, x_point, y_point, 0, 0, 0));
				}
			}
			for (int x = 0; x < segments - 1; ++x)
			{
				for (int y = 0; y < segments - 1; ++y)
				{
                    Vector3 p0 = this.heightPoints[x * segments + y].Position;
                    Vector3 p1 = this.heightPoints[(x + 1) * segments + y].Position;				
					// e1 steps along x and e2 along y, so their cross product is the cell's face
					// normal; each of the four corners accumulates it, giving interior vertices
					// the sum of their adjacent cells' normals.
					Vector3 e1 = p1 - p0;					
					Vector3 p2 = this.heightPoints[x * segments + y + 1].Position;					
					Vector3 e2 = p2 - p0;
					// calculate normalized normal								
					Vector3 normal = Vector3.CrossProduct(e1, e2);
					double length = normal.Normalize();

					//construct normals for our geometry points
					this.heightPoints[x * segments + y].Normal.Translate(normal);
					this.heightPoints[(x + 1) * segments + y].Normal.Translate(normal);
					this.heightPoints[(x + 1) * segments + y + 1].Normal.Translate(normal);
					this.heightPoints[x * segments + y + 1].Normal.Translate(normal);								
				}
			}	
			
			for (int x = 0; x < segments; ++x)
			{
				for (int y = 0; y < segments; ++y)
				{
					// Border vertices get a straight-up normal instead of the accumulated sum,
					// then every normal is normalized to unit length.
					if (x == 0 || x == segments -1 || y == 0 || y == segments -1)
						this.heightPoints[x * segments + y].Normal.SetValues(0, 0, 1);
					this.heightPoints[x * segments + y].Normal.Normalize();
				}
			}			
		}

		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// The rectangle is shifted first so the grid is regenerated at the new position before
			// the base Move runs.
			this.Props.Rect.Translate(translation.x, translation.y);
			this.ConstructSolidGeometry();
			base.Move (translation, createUndoEntry);
		}

		#region Serialization event handling

		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences ();			
		}

		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry ();
			// heightPoints is not part of the serialized data, so it is regenerated once
			// references are restored.
			this.ConstructSolidGeometry();
		}

		#endregion
		#endregion
		#region Public Properties

		public override Vertex3List HeightPoints
		{
			get
			{
				// Returns the grid from the last ConstructSolidGeometry call, or null if none has
				// run on this instance.
				return this.heightPoints;
			}
		}

		public override TerrainOp CombineMode
		{
			get
			{
				return this.Props.CombineMode;
			}
		}

		public override Poly2 GetClipPoly()
		{
                        // Uses the same four rectangle corners as the top-view outline, but lists
                        // them in the opposite order and does not mark the polygon closed.
                        Poly2 poly = new Brivelin.CyMath.Geo2D.Poly2();
			int index0 = poly.Points.Add(new Vector2(this.Props.Rect.leftTop));
			int index1 = poly.Points.Add(new Vector2(this.Props.Rect.leftBottom));
			int index2 = poly.Points.Add(new Vector2(this.Props.Rect.RightBottom));
			int index3 = poly.Points.Add(new Vector2(this.Props.Rect.rightTop));
			return poly;
		}

		public TerrainFormHillProperties Props
		{
			get
			{
				// Yields null when no TerrainFormHillProperties is registered in objectProps.
				return this.objectProps.GetTypedObject(typeof(TerrainFormHillProperties)) as TerrainFormHillProperties;
			}
		}

		#endregion
		#region Serialization

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Nothing beyond the base data is written; heightPoints and controlPoints are rebuilt
			// after loading.
			base.GetObjectData (info, context);		
		}
		#endregion
		#region Private Variables			
		private Vertex3List heightPoints;		
		// contains the control points of the curve. the start is x = -0.25
		// all control points are equidistant and equal to a normalized hill shape
		private Vector2[] controlPoints;
		#endregion						
	}
}
