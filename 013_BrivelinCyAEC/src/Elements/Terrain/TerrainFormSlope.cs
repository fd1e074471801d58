/*
 * Builds a square grid of height points that raises a smooth ridge or slope over a rectangle,
 * which the terrain combines with its own grid. Every constructor fills the same seven-point
 * profile. ConstructSolidGeometry samples that profile along one axis into heightPoints, holds the
 * border at the terrain top level, and sums and normalizes per-cell normals. HeightPoints and
 * CombineMode pass the grid and the combine operation to the terrain. GetVisualizationObject turns
 * the same grid into a triangulated surface plus a flat ground layer. Move,
 * OnReconstructSolidGeometry and dialog Insert events rebuild the grid from the current Props.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;
using System.Windows.Forms;
using static Brivelin.CyAEC.Model.BTerrain;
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
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;


namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// An AEC ground surface.
	/// </summary>

	[Serializable]
	public class TerrainFormSlope : BaseTerrainShaper
	{
		// members ================================================================================

		private Vertex3List heightPoints;
		/// <summary>
		/// Fixed slope profile as (x, y) pairs, where y is the relative height from 0 to 1; it is
		/// filled by CreateControlPointList and sampled by TerrainMath.LagrangeInterpolate in
		/// ConstructSolidGeometry.
		/// </summary>
		private Vector2[] controlPoints;

		// constructors ===========================================================================

		public TerrainFormSlope (Document doc, TerrainFormSlopeProperties defaultProperties) : base (doc) {
			// Works on a clone of the passed defaults, so later edits to this element are made on
			// its own copy rather than on defaultProperties.
			TerrainFormSlopeProperties localProps = (TerrainFormSlopeProperties)defaultProperties.Clone();
			objectProps.Add (localProps);
			localProps.Materials.CloneOrInstantiateVisuMaterials();
			CreateControlPointList();

			ConstructSolidGeometry();
		}

		/// <summary>
		/// Registers the given properties instance itself, without cloning and without a document.
		/// CreatePreviewObject and UpdatePreviewObject use this path, so the preview element reads
		/// the dialog's own values.
		/// </summary>
		internal TerrainFormSlope (TerrainFormSlopeProperties localProps) : base((Brivelin.CyCore.Document)null) {
			int propsId = objectProps.Add (localProps);
			localProps.Materials.InstantiateVisuMaterials (true);
			CreateControlPointList();

			ConstructSolidGeometry();
		}

		/// <summary>
		/// Copy constructor; initializes ALL fields
		/// </summary>

		public TerrainFormSlope (TerrainFormSlope source)
			: base ((BaseTerrainShaper) source) {
			// The profile is rebuilt here instead of being copied from source; its contents are
			// the same for every instance.
			CreateControlPointList();
		}

		/// <summary>
		/// Serialization support
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected TerrainFormSlope (SerializationInfo info, StreamingContext context)
			: base (info, context) {
			// GetObjectData writes nothing of its own, so controlPoints is not in the stream and
			// has to be rebuilt after deserialization.
			CreateControlPointList();
		}



		/// <summary>
		/// 
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert2DRep (ViewMan2D viewMan) {
			// The top view draws only the closed rectangle outline of Props.Rect, with grips.
			// Every other 2D view falls back to the base representation.
			if (viewMan is ViewManTopView) {
				Poly2 outline = new Poly2();
				outline.Closed = true;
				outline.Points.Add (new Vector2(Props.Rect.leftTop));
				int i1 = outline.Points.Add (new Vector2(Props.Rect.rightTop));
				int i2 = outline.Points.Add (new Vector2(Props.Rect.RightBottom));
				int i3 = outline.Points.Add (new Vector2(Props.Rect.leftBottom));
				viewMan.InsertPoly2 (this, outline, Props.LineProps, Props.FillProps,
					(V2DObjectBehaviorFlags.Frame | V2DObjectBehaviorFlags.Line | V2DObjectBehaviorFlags.GripPoints));
			} else {
				base.Insert2DRep (viewMan);
			}
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert3DRep(ViewMan3D viewMan) {
			// do nothing
		}

		/// <summary>
		/// Clone this object. We return a TerrainFormSlope with a new guid
		/// </summary>
		public override object Clone() {
			// The object initializer runs after the copy constructor, so the copy gets a fresh
			// guid in place of the one taken from this object.
			return new TerrainFormSlope (this) {
				objectGuid = Guid.NewGuid(),
			};
		}

		/// <summary>
		/// Clone this object. We return a TerrainFormSlope with the same guid! To be used for undo operations only.
		/// </summary>
		public override object CloneUndo() {
			// Keeps objectGuid, so an undo copy still identifies the same element.
			return new TerrainFormSlope (this);
		}


	
		// functions ==============================================================================



		/// <summary>
		/// 
		/// </summary>
		/// <param name="eventArgs"></param>
        protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
        {
            // With no dialog event data, the grid is built and a new visualization object is
            // created, as on first generation.
            if (eventArgs == null || eventArgs.EventArgs == null)
			{
                // this will be called when the object is started to generate for the first time
				ConstructSolidGeometry();
				visualizationObject = CreateVisualizationObject ();
				return;
			}

			CyDialogChangeEventArgs de = eventArgs.EventArgs;
			switch (de.Reason)
			{
				// Insert rebuilds both the grid and the scene node. Initialize only updates the
				// existing node. All other reasons change nothing.
				case DialogChangeReason.Insert:
					ConstructSolidGeometry();
					visualizationObject = CreateVisualizationObject ();
					break;
				case DialogChangeReason.Initialize:
					UpdateVisualizationObject ();
					break;
				default:
					break;
			}

		}

		/// <summary>
		/// Return a respective type name for display in a ListBox, etc.
		/// </summary>
		public override string GetTypeName (TypeNameCase nameCase) {
			// Only the lower-case name comes from this class's resource string; other cases use
			// the base name.
			if (nameCase == TypeNameCase.Lower)
				return ResourceHelper.GetString ("AECTerrainFormSlopeNameLower");
			else
				return base.GetTypeName (nameCase);
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="args"></param>
		/// <returns></returns>
		public override IList PreparePageDialog (CyDialogPageArgs args) {
			// With no args, no pages are built and null is returned; otherwise the dialog title is
			// set before the pages are added.
			if (args == null)
                return null;

			args.PageDialog.Text = ResourceHelper.GetString ("AECTerrainFormSlopeNameLower");
			IList pages = AddDialogPages (args);
			args.PageDialog.DataEventHandling = PageEventHandlingType.Object;
			return pages;
		}


		/// <summary>
		/// The profile x values run from -0.25 to 1.25 in steps of 0.25. The heights go 0, 0, 0.5,
		/// 1, 0.5, 0, 0, so the peak of 1 sits at x 0.5, and x 0 and x 1 are both at 0.
		/// </summary>
		private void CreateControlPointList () {
			int numPoints = 7;
			double fRadius = 0.25;
			controlPoints = new Vector2[numPoints];
			controlPoints[0] = new Vector2(-fRadius*1.0, 0.0);
			controlPoints[1] = new Vector2(0.0, 0.0);
			controlPoints[2] = new Vector2(fRadius*1.0, 0.5);
			controlPoints[3] = new Vector2(fRadius*2.0, 1.0);
			controlPoints[4] = new Vector2(fRadius*3.0, 0.5);
			controlPoints[5] = new Vector2(fRadius*4, fRadius*0);
			controlPoints[6] = new Vector2(fRadius*5.0, 0.0);
		}


		/// <summary>
		/// 
		/// </summary>
		/// <returns></returns>
		public override ISceneNode GetVisualizationObject () {
			// A null node is returned when there are no properties or when EditInDialog is false.
			TerrainFormSlopeProperties localProps = Props;
			if (localProps == null)
				return null;
            if (!localProps.EditInDialog)
                return null;

			// The node is created once and reused. Child 0 always receives the frame-material
			// surface and child 1 the ground-material layer; the code below depends on that order.
			if (visualizationObject == null)
			{
				visualizationObject = SceneManager.CreateGroupNode();
                visualizationObject.AddChild (SceneManager.CreateGeometryNode ());
                int tempId = visualizationObject.AddChild(SceneManager.CreateGeometryNode());
                visualizationObject.GetChild(0).Material = SceneManager.LoadMaterial ("FrameMaterial");
                visualizationObject.GetChild(1).Material = SceneManager.LoadMaterial ("GroundMaterial");
			}


            IGeometryNode surfaceNode = visualizationObject.GetChild (0) as IGeometryNode;
            IGeometryNode groundNode = visualizationObject.GetChild(1) as IGeometryNode;

            // Both children are emptied first, so repeated calls replace the geometry rather than
            // append to it.
            surfaceNode.ClearGeometry();
            groundNode.ClearGeometry();

            int segments = localProps.Segments;
            double topLevel = TerrainTopLevel;

            // The sloped surface comes from a Delaunay triangulation of all height points, with
            // one face per triangle.
            foreach (VertexTriangle3 tri in  TerrainMath.DelauneyTriangulate(heightPoints)) {
                surfaceNode.AddVertex (tri.p1);
                surfaceNode.AddVertex (tri.p2);
                surfaceNode.AddVertex (tri.p3);
			    surfaceNode.AddFace();
            }

            // Each grid cell adds one quad at topLevel, with vertices in the order p1, p4, p3, p2,
            // the reverse of the cell's p1, p2, p3, p4 order. The indexing assumes heightPoints
            // was built with the current Segments value, giving Segments times Segments entries.
            for (int cx = 0; cx < segments - 1; cx++)
            {
                for (int cy = 0; cy < segments - 1; cy++)
                {
                    Vector3 p1 = heightPoints[(cx) * segments + (cy)].Position;
                    Vector3 p2 = heightPoints[(cx + 1) * segments + (cy)].Position;
                    Vector3 p3 = heightPoints[(cx + 1) * segments + (cy + 1)].Position;
                    Vector3 p4 = heightPoints[(cx) * segments + (cy + 1)].Position;
                    groundNode.AddVertex(p1.x, p1.y, topLevel, 0, 0, -1, p1.x, p1.y);
                    groundNode.AddVertex(p4.x, p4.y, topLevel, 0, 0, -1, p4.x, p4.y);
                    groundNode.AddVertex(p3.x, p3.y, topLevel, 0, 0, -1, p3.x, p3.y);
                    groundNode.AddVertex(p2.x, p2.y, topLevel, 0, 0, -1, p2.x, p2.y);
                    groundNode.AddFace();
                }
            }

			return visualizationObject;
		}


		/// <summary>
		/// 
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			// only local properties
			ClearSolidGeometry ();
			// The cached node was built from the old heightPoints, so it is disposed before the
			// grid is rebuilt.
			if (visualizationObject != null)
				DisposeVisualizationObject (true);

			Solid s = new Solid();
			if (s == null)
                return;

			TerrainFormSlopeProperties localProps = Props;
			if (localProps == null)
                return;

            double topLevel = TerrainTopLevel;

			double height = localProps.Height;
			int segments = localProps.Segments;
			// The signs of Direction pick a half of the profile, and the larger absolute component
			// picks the axis. The default (1, 0) gives both flags true: the height varies along x
			// (index i) and uses the first half. A direction of (0, -1) gives both false: the
			// height varies along y and uses the second half.
			bool isVertical = (localProps.Direction.x > 0 || localProps.Direction.y > 0) ;
			bool isHorizontal = Math.Abs (localProps.Direction.x) > Math.Abs (localProps.Direction.y);
			double[] cps = new double[segments];
			// With 20 segments, i runs from 0 to 18 and t = i / 18 runs from 0 to 1. That fills
			// cps[1] to cps[19] with profile samples at 0 to 0.5 (or 0.5 to 1).
			for (int i = 0; i < localProps.Segments -1; i++)
			{
				double t = ((double) i) / ((double) (localProps.Segments-2));
				if (isVertical)
				{
					cps[i+1] = TerrainMath.LagrangeInterpolate(controlPoints, t * 0.5);
				}
				else
				{
					cps[i+1] = TerrainMath.LagrangeInterpolate(controlPoints, t * 0.5 + 0.5);
				}
			}
			// special handling for first and last points
			cps[0] = 0.0;
			// The loop's last pass, at i = segments - 2, wrote this index; it is overwritten with
			// 0 so that both ends of the profile stay flat.
			cps[localProps.Segments - 1] = 0.0;

			heightPoints = new Vertex3List(segments*segments);
			double startX = localProps.Rect.leftBottom.x;
			double startY = localProps.Rect.leftBottom.y;
			// The step is the size divided by segments-1. With a width of 6 and 21 segments, points
			// sit every 0.3, from startX to startX+6.
			double sx = localProps.Rect.Width/(segments - 1);
			// The default 6-wide rectangle with 20 segments gives a step of 6 / 19, about 0.316.
			double sy = localProps.Rect.Height/(segments - 1);
			for (int i = 0; i < segments; i++)
			{
				for (int j = 0; j < segments; j++)
				{
					// points
					double x = startX + i * sx;
					double y = startY + j * sy;
					// With height 1 and a cps value of 0.5, the point sits 0.5 above topLevel. A
					// negative height would lower it instead.
					double z = (height * cps[isHorizontal?i:j] + topLevel);

					// Border points are held at topLevel whatever the profile gives, so the shape
					// meets the surrounding terrain without a step.
					if (i == 0 || i == segments-1 || j == 0 || j == segments-1)
						z = topLevel;

					heightPoints.Add(new Vertex3(x, y, z, x, y, 0, 0, 0));
				}
			}

			// normals ( x/y orientation is not always CCW
			for (int i = 0; i < segments - 1; i++)
			{
				for (int j = 0; j < segments - 1; j++)
				{
					// The cell normal is the cross product of its edge along i (p2 - p1) and its
					// edge along j (p3 - p1).
					Vector3 p1 = heightPoints[(i) * segments + (j)].Position;
					Vector3 p2 = heightPoints[(i + 1) * segments + (j)].Position;
					Vector3 p3 = heightPoints[(i) * segments + (j + 1)].Position;
					Vector3 dis = p2-p1;
					Vector3 dja = p3 - p1;
					Vector3 n = Vector3.CrossProduct(dis, dja);
					double _d = n.Normalize();

					// The normalized cell normal is added to all four corners of the cell, so an
					// inner vertex collects up to four contributions before the final
					// normalization.
					heightPoints[(i) * segments + (j)].Normal.Translate(n);
					heightPoints[(i + 1) * segments + (j)].Normal.Translate(n);
					heightPoints[(i + 1) * segments + (j+1)].Normal.Translate(n);
					heightPoints[(i) * segments + (j + 1)].Normal.Translate(n);
				}
			}

			for (int i = 0; i < segments; i++)
			{
				for (int j = 0; j < segments; j++)
				{
					// Border normals are reset to straight up, matching the flat border heights
					// set earlier.
					if (i == 0 || i == segments - 1 || j == 0 || j == segments - 1) {
						heightPoints[i * segments + j].Normal.SetValues (0, 0, 1);
					}
					double _d = heightPoints[i * segments + j].Normal.Normalize();
				}
			}
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="translation"></param>
		/// <param name="createUndoEntry"></param>
		public override void Move (Vector3 translation, bool createUndoEntry) {
            // The rectangle moves first, in x and y only, so the rebuilt grid already uses the new
            // position when base.Move runs.
            Props.Rect.Translate (translation.x, translation.y);
            ConstructSolidGeometry ();

            base.Move (translation, createUndoEntry);
		}

		/// <summary>
		/// 
		/// </summary>
		public override void OnReconstructReferences () {
			base.OnReconstructReferences();
		}

		/// <summary>
		/// 
		/// </summary>
		public override void OnReconstructSolidGeometry () {
			// After the base reconstruction, the height grid is rebuilt from the current
			// properties.
			base.OnReconstructSolidGeometry();
			ConstructSolidGeometry();
		}



		/// <summary>
		/// Return a list of heights of an object at the respective coordinates for use in ground calculations.
		/// Return null if no heights change.
		/// </summary>
		public override Vertex3List HeightPoints { get { return heightPoints; } }

		/// <summary>
		/// Return the actual method how the height points should be combined in the terrain grid.
		/// </summary>
		public override TerrainOp CombineMode {
			// The combine operation is read live from Props, so a change in the dialog takes
			// effect without rebuilding the grid.
			get { return Props.CombineMode; }
		}



		/// <summary>
		/// The corners are listed leftTop, leftBottom, RightBottom, rightTop, the opposite
		/// direction to the top-view outline in Insert2DRep.
		/// </summary>
		public override Poly2 GetClipPoly ()
		{
			Poly2 poly = new Poly2 ();
			int i0 = poly.Points.Add (new Vector2 (Props.Rect.leftTop));
			int i1 = poly.Points.Add (new Vector2 (Props.Rect.leftBottom));
			int i2 = poly.Points.Add (new Vector2 (Props.Rect.RightBottom));
			int i3 = poly.Points.Add (new Vector2 (Props.Rect.rightTop));

			return poly;
		}

		// properties =============================================================================

		/// <summary>
		/// Return the global TerrainFormSlope properties
		/// </summary>
		public TerrainFormSlopeProperties Props {
            get {
				// Looks the properties up by type in objectProps; the as-cast gives null when none
				// is registered, which callers check for.
				return objectProps.GetTypedObject (typeof(TerrainFormSlopeProperties)) as TerrainFormSlopeProperties;
            }
		}

		/// <summary>
		/// Serialization support
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData (SerializationInfo info, StreamingContext context) {
			base.GetObjectData (info, context);
		}
	}
}
