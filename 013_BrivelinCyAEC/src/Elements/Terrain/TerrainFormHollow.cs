using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CySolid;
using Brivelin.MeltaBex.Public;

using Brivelin.CyAEC;
using static Brivelin.CyAEC.Model.BTerrain;

namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// A terrain shaper that forms a hollow within a rectangular area of the terrain.
	/// </summary>
	[Serializable()]
	public class TerrainFormHollow : BaseTerrainShaper
	{
		/// <summary>
		/// Grid of segments*segments vertices, stored column by column: the vertex at grid column x
		/// and row y sits at index x*segments + y.
		/// </summary>
		private Vertex3List heightPoints;
		private Vector2[] controlPoints;

		/// <summary>
		/// Initializes a new instance of the <see cref="TerrainFormHollow"/> class.
		/// </summary>
		/// <param name="doc">The <see cref="Document"/> that is about to contain this instance.</param>
		/// <param name="defaultProperties">The <see cref="TerrainFormHollowProperties"/> to be used for initialization. The properties are cloned before they are used.</param>
		public TerrainFormHollow(Document doc, TerrainFormHollowProperties defaultProperties)
			: base(doc)
		{
			// We clone the provided properties to make sure that they will not be used by any other object.
			TerrainFormHollowProperties myProperties = (TerrainFormHollowProperties)defaultProperties.Clone();
			objectProps.Add(myProperties);
			myProperties.Materials.CloneOrInstantiateVisuMaterials();
			
			this.Init();
			this.ConstructSolidGeometry();
		}
        /// <summary>
        /// The properties passed in are used directly and not cloned, so later changes to them
        /// affect this instance.
        /// </summary>
        internal TerrainFormHollow(TerrainFormHollowProperties myProperties)
            : base((Brivelin.CyCore.Document)null)
        {

            // no need to clone; the ash3d Interpreter has already created a concrete instance
            int propsPos = objectProps.Add(myProperties);
            myProperties.Materials.InstantiateVisuMaterials(true);

            this.Init();
            this.ConstructSolidGeometry();
        }
		/// <summary>
		/// Initializes a new instance of the <see cref="TerrainFormHollow"/> class.
		/// </summary>
		/// <param name="source">The <see cref="TerrainFormHollow"/> instance to be cloned.</param>
		public TerrainFormHollow(TerrainFormHollow source): base(source)
		{
			// The control points are not serialized or copied, so every constructor must rebuild
			// them through Init.
			this.Init();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="TerrainFormHollow"/> class
		/// using serialized data.
		/// </summary>
		/// <param name="info">
		/// The <see cref="SerializationInfo"/> to be used for deserialization.
		/// </param>
		/// <param name="context">
		/// The <see cref="StreamingContext"/> to be used for deserialization.
		/// </param>
		protected TerrainFormHollow(SerializationInfo info, StreamingContext context) : base (info, context)
		{
			this.Init();
		}

		/// <summary>
		/// Inserts a 2D representation of the object using the specified view manager.
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			ViewManTopView topView = viewMan as ViewManTopView;
			if (topView != null)
			{
				Poly2 p = new Poly2();
				p.Closed = true;
				// The corners are added in order around the rectangle so that the closed polygon
				// does not cross itself.
				int first = p.Points.Add(new Vector2(this.Props.Rect.leftTop));
				int second = p.Points.Add(new Vector2(this.Props.Rect.rightTop));
				int third = p.Points.Add(new Vector2(this.Props.Rect.RightBottom));
				int fourth = p.Points.Add(new Vector2(this.Props.Rect.leftBottom));                

				viewMan.InsertPoly2(this, p, this.Props.LineProps, this.Props.FillProps, V2DObjectBehaviorFlags.VisibleMask | V2DObjectBehaviorFlags.BoundingBoxMask | V2DObjectBehaviorFlags.SelectMask);
			}
			else
			{
				base.Insert2DRep(viewMan);
			}
		}
		/// <summary>
		/// Inserts a 3D representation of the object using the specified view manager.
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}
		/// <summary>
		/// Clones the object, assigning a new object identifier to the clone.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			// Clone gets a fresh identifier. CloneUndo keeps the existing one so that undo can
			// match the copy to the original.
			return new TerrainFormHollow(this) {objectGuid = Guid.NewGuid()};
		}
		/// <summary>
		/// Clones the object and it is used especially for undo operations on the object.
		/// </summary>
		/// <returns></returns>
		public override object CloneUndo()
		{
			return new TerrainFormHollow(this);
		}

		/// <summary>
		/// Handles any postprocessing that may be needed when the specified property data has been applied to this instance.
		/// </summary>
		/// <param name="eventArgs">
		/// An <see cref="AppliedDataEventArgs"/> which contains event data or null if
		/// no event data is available (may happen if the property data has been applied without the use of a dialog,
		/// e.g. used for coordinate filtering).
		/// </param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			// When data is applied without dialog event data, for example through coordinate
			// filtering, the geometry and visual are fully rebuilt.
			if (eventArgs == null || eventArgs.EventArgs == null)
			{
				this.ConstructSolidGeometry();
				this.visualizationObject = CreateVisualizationObject();
			}
			else
			{
				switch (eventArgs.EventArgs.Reason)
				{
					case DialogChangeReason.PreviewChanged:
						ConstructSolidGeometry();
						visualizationObject = CreateVisualizationObject();
						break;

					// A value change only updates the existing visual. The grid is rebuilt only
					// when the preview changes.
					case DialogChangeReason.ValueChanged:
						UpdateVisualizationObject();
						break;
				}
			}
		}
		/// <summary>
		/// Gets the display name of the object, which shall normally be the type's name itself.
		/// </summary>
		/// <param name="nameCase">
		/// The case of the returned name to be used in the context of a common byLayer name specification.
		/// </param>
		/// <returns>The display name of the object.</returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			if (nameCase == TypeNameCase.Lower)
			{
				return ResourceHelper.GetString("CyStringTable_Resource.CyTerrainFormHollow");
			}
			else
			{
				return base.GetTypeName (nameCase);
			}
		}

		/// <summary>
		/// Reads the pages that can be used to edit the properties of this instance.
		/// </summary>
		/// <param name="args">A <see cref="CyDialogPageArgs"/> object which contains additional data for the dialog pages to be read.</param>
		/// <returns>A list of the pages that can be used to edit this instance, or null if no arguments are given.</returns>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args == null)
			{
				return null;
			}

			CyPageDialog cyDialog = args.PageDialog;
			cyDialog.Text = ResourceHelper.GetString("CyStringTable_Resource.Form_Hollow");
			IList pageList = this.AddDialogPages(args);

			// Enable the data event handling
			cyDialog.DataEventHandling = PageEventHandlingType.NotifyPageFinished | PageEventHandlingType.NotifyPageChanged;

			return pageList;
		}
		private void Init()
		{
			// Seven control points of a Lagrange curve. The curve is 0 at t=0 and t=1 and peaks at
			// 1 when t=0.5. The points at -0.25 and 1.25 keep the curve flat where it meets the
			// edge, so the hollow blends smoothly into the surrounding terrain.
			int numControlPoints = 7;
			this.controlPoints = new Vector2[numControlPoints];
			this.controlPoints[0] = new Vector2(-0.25,0);
			this.controlPoints[1] = new Vector2(0,0);
			this.controlPoints[2] = new Vector2(0.25,0.5);
			this.controlPoints[3] = new Vector2(0.5,1);
			this.controlPoints[4] = new Vector2(0.75,0.5);
			this.controlPoints[5] = new Vector2(1,0);
			this.controlPoints[6] = new Vector2(1.25,0);
		}
		/// <summary>
		/// Returns the visualization object that is used in 3D boolean operations
		/// </summary>
		/// <returns>The scene node holding the top and bottom geometry, or null if the object is not edited in the dialog.</returns>
		public override ISceneNode GetVisualizationObject()
		{
			TerrainFormHollowProperties myProps = this.Props;

			// A scene node is only supplied while EditInDialog is set. Otherwise callers receive
			// null.
			if (myProps == null	|| ! myProps.EditInDialog)
			{
				return null;
			}
			
			if (this.visualizationObject == null)
			{
				{
					this.visualizationObject = SceneManager.CreateGroupNode();

					int topIndex = this.visualizationObject.AddChild(SceneManager.CreateGeometryNode());
					int bottomIndex = this.visualizationObject.AddChild(SceneManager.CreateGeometryNode());

					
					this.visualizationObject.GetChild(0).Material = SceneManager.LoadMaterial(@"Utilities/Boxes/RedWithLighting");
					this.visualizationObject.GetChild(1).Material = SceneManager.LoadMaterial(@"Utilities/Boxes/YellowWithLighting");

				}
			}

			// These casts rely on children 0 and 1 both having been created as geometry nodes
			// above.
			IGeometryNode top = this.visualizationObject.GetChild(0) as IGeometryNode;
			IGeometryNode bottom = this.visualizationObject.GetChild(1) as IGeometryNode;
			top.ClearGeometry();
			bottom.ClearGeometry();
					
			int segments = myProps.Segments;

			// Update
			double topZ = TerrainTopLevel;

			// The top surface is triangulated from the same heightPoints. ConstructSolidGeometry
			// must have run first, or heightPoints is null.
			foreach (VertexTriangle3 triangle in TerrainMath.DelauneyTriangulate (this.heightPoints))
			{
				top.AddVertex(triangle.p1);
				top.AddVertex(triangle.p2);
				top.AddVertex(triangle.p3);
				top.AddFace();
			}

			// Bottom
			double ceilingHeight = topZ;
			// The floor lies 10% below the deepest point. For example, a Height of 1 with topZ 0
			// puts the floor at -1.1.
			double floorHeight = topZ - (myProps.Height * 1.1);

			// This loop indexes y*segments + x, the reverse of the construction order. Because the
			// grid is square, the same set of cells is covered.
			for (int y = 0; y < segments - 1; y++)
			{
				for (int x = 0; x < segments - 1; x++)
				{
					Vector3 pLower = this.heightPoints[y * segments + x].Position;
					Vector3 pUpper = this.heightPoints[(y + 1) * segments + x].Position;
					Vector3 pUpperNext = this.heightPoints[(y + 1) * segments + x + 1].Position;
					Vector3 pLowerNext = this.heightPoints[y * segments + x + 1].Position;
			
					bottom.AddVertex(pLower.x, pLower.y, floorHeight, 0, 0, -1, pLower.x, pLower.y);
					bottom.AddVertex(pLowerNext.x, pLowerNext.y, floorHeight, 0, 0, -1, pLowerNext.x, pLowerNext.y);
					bottom.AddVertex(pUpperNext.x, pUpperNext.y, floorHeight, 0, 0, -1, pUpperNext.x, pUpperNext.y);
					bottom.AddVertex(pUpper.x, pUpper.y, floorHeight, 0, 0, -1, pUpper.x, pUpper.y);
					bottom.AddFace();
				}
			}

			for (int y = 0; y < segments - 1; y++)
			{
				Vector3 pLowerLeft = this.heightPoints[y * segments].Position;
				Vector3 pUpperLeft = this.heightPoints[(y + 1) * segments].Position;
				Vector3 pUpperRight = this.heightPoints[(y + 1) * segments - 1].Position;
				// Vertical Left
				bottom.AddVertex(pLowerLeft.x, pLowerLeft.y, floorHeight, 0, 0, 0, pLowerLeft.x, floorHeight);
				bottom.AddVertex(pUpperLeft.x, pLowerLeft.y, floorHeight, 0, 0, 0, pUpperLeft.x, floorHeight);
				bottom.AddVertex(pUpperLeft.x, pLowerLeft.y, ceilingHeight, 0, 0, 0, pUpperLeft.x, ceilingHeight);
				bottom.AddVertex(pLowerLeft.x, pLowerLeft.y, ceilingHeight, 0, 0, 0, pLowerLeft.x, ceilingHeight);
				bottom.AddFace();

				// Vertical Right
				bottom.AddVertex(pLowerLeft.x, pUpperRight.y, ceilingHeight, 0, 0, 0, pLowerLeft.x, ceilingHeight);
				bottom.AddVertex(pUpperLeft.x, pUpperRight.y, ceilingHeight, 0, 0, 0, pUpperLeft.x, ceilingHeight);
				bottom.AddVertex(pUpperLeft.x, pUpperRight.y, floorHeight, 0, 0, 0, pUpperLeft.x, floorHeight);
				bottom.AddVertex(pLowerLeft.x, pUpperRight.y, floorHeight, 0, 0, 0, pLowerLeft.x, floorHeight);
				bottom.AddFace();
			}

			for (int x = 0; x < segments - 1; x++)
			{
				Vector3 pLowerLeft = this.heightPoints[x].Position;
				Vector3 pLowerRight = this.heightPoints[x + 1].Position;
				Vector3 pUpperRight = this.heightPoints[segments * segments - 1].Position;
				// Horizontal Left
				bottom.AddVertex(pLowerLeft.x, pLowerLeft.y, ceilingHeight, 0, 0, 0, pLowerLeft.y, ceilingHeight);
				bottom.AddVertex(pLowerLeft.x, pLowerRight.y, ceilingHeight, 0, 0, 0, pLowerRight.y, ceilingHeight);
				bottom.AddVertex(pLowerLeft.x, pLowerRight.y, floorHeight, 0, 0, 0, pLowerRight.y, floorHeight);
				bottom.AddVertex(pLowerLeft.x, pLowerLeft.y, floorHeight, 0, 0, 0, pLowerLeft.y, floorHeight);
				bottom.AddFace();

				//Horizontal Right
				bottom.AddVertex(pUpperRight.x, pLowerLeft.y, floorHeight, 0, 0, 0, pLowerLeft.y, floorHeight);
				bottom.AddVertex(pUpperRight.x, pLowerRight.y, floorHeight, 0, 0, 0, pLowerRight.y, floorHeight);
				bottom.AddVertex(pUpperRight.x, pLowerRight.y, ceilingHeight, 0, 0, 0, pLowerRight.y, ceilingHeight);
				bottom.AddVertex(pUpperRight.x, pLowerLeft.y, ceilingHeight, 0, 0, 0, pLowerLeft.y, ceilingHeight);
				bottom.AddFace();
			}
			return this.visualizationObject;
		}
		/// <summary>
		/// Constructs the solid geometry that is used for all internal operations (derives from <see cref="BaseObject"/>).
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			// The cached scene node is discarded here so that the next call to
			// GetVisualizationObject rebuilds it from the new heightPoints.
			base.ClearSolidGeometry();

			if (this.visualizationObject != null)
			{
				this.DisposeVisualizationObject(true);
			}

			TerrainFormHollowProperties myProps = this.Props;

			// Without properties, heightPoints keeps its previous value, which is null right after
			// construction.
			if (myProps == null)
			{
				return;
			}

			// With no document (the preview or the interpreter constructor), the terrain top is
			// taken as 0.
			double topZ = TerrainTopLevel;

			double depth = - myProps.Height;
			int segments = myProps.Segments;

			double[] heightInterpolation = new double[segments];
			for (int x = 0; x < segments; x++)
			{
				// segments must be at least 2, or this divides by zero. For example, with 13
				// segments, t = 0, 1/12, ..., 1.
				double t = ((double) x) / (double)(segments - 1);
				double value = TerrainMath.LagrangeInterpolate(controlPoints, t);
				heightInterpolation[x] = value;
			}

			// With the default of 13 segments this holds 169 vertices. Every index computed later
			// assumes exactly segments*segments entries.
			this.heightPoints = new Vertex3List (segments * segments);

			#region Compute the rough Terrain
			// The step divides by segments-1, like t. So the last column lies on the right and
			// top edges. For example, a width of 6 with 13 segments gives a step of 0.5, and the
			// last x is left + 6.
			double hStep = myProps.Rect.Width / (double) (segments - 1);
			double vStep = myProps.Rect.Height / (double) (segments - 1);
			for (int x = 0; x < segments; x++)
			{
				for (int y = 0; y < segments; y++)
				{
					double xPos = x * hStep + myProps.Rect.leftBottom.x;
					double yPos = y * vStep + myProps.Rect.leftBottom.y;
					// Depth is the product of two 1D profiles. The centre drops by the full
					// Height, and every rim vertex stays at topZ because the profile is 0 at t=0
					// and t=1.
					double zPos = depth * heightInterpolation[x] * heightInterpolation[y] + topZ;

					this.heightPoints.Add(new Vertex3(xPos, yPos, zPos, xPos, yPos, 0, 0, 0));
				}
			}
			// Each cell's face normal is added to all four of its corners, so interior vertices
			// end up with an averaged normal once they are normalized below.
			for (int x = 0; x < segments - 1; x++)
			{
				for (int y = 0; y < segments - 1; y++)
				{
					Vector3 p1 = this.heightPoints[x * segments + y].Position;
					Vector3 p2 = this.heightPoints[(x + 1) * segments + y].Position;
					Vector3 p3 = this.heightPoints[x * segments + y + 1].Position;
					Vector3 vec1 = p2 - p1;
					Vector3 vec2 = p3 - p1;

					Vector3 normal = Vector3.CrossProduct(vec1, vec2);
					// Normalize returns a length, but only the unit normal is used. If the grid
					// degenerates into a zero-size rectangle, the normal is zero.
					double squareLength = normal.Normalize();

					this.heightPoints[x * segments + y].Normal.Translate(normal);
					this.heightPoints[(x + 1) * segments + y].Normal.Translate(normal);
					this.heightPoints[(x + 1) * segments + y + 1].Normal.Translate(normal);
					this.heightPoints[x * segments + y + 1].Normal.Translate(normal);
				}
			}
			for (int x = 0; x < segments; x++)
			{
				for (int y = 0; y < segments; y++)
				{
					// Rim normals are forced to point straight up so that lighting matches the
					// flat terrain around the hollow.
					if (x == 0 || x == segments - 1 || y == 0 || y == segments - 1)
					{
						
						this.heightPoints[x * segments + y].Normal.SetValues (0, 0, 1);
					}
					
					heightPoints[x * segments + y].Normal.Normalize();
				}
			}
			#endregion
		}

		/// <summary>
		/// Moves the object (and all the object's sub-selections) in the specified direction, possibly creating an undo entry.
		/// </summary>
		/// <param name="translation">The vector of translation to be used.</param>
		/// <param name="createUndoEntry">
		/// A value indicating whether to create an undo entry for the specified operation.
		/// </param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// Alter the control data and reconstruct the geometry
			this.Props.Rect.Translate(translation.x, translation.y);
			// The rectangle must be moved before the rebuild so that the grid is regenerated at
			// the new position.
			this.ConstructSolidGeometry();
			base.Move(translation, createUndoEntry);
		}
		/// <summary>
		/// Reconstructs the object's reference within the object model (derives from <see cref="BaseObject"/>).
		/// </summary>
		/// <remarks>
		/// The object is expected to check for all its references and to reestablish them, because most likely
		/// this instance has been newly created (recently deserialized). If no references to other objects
		/// are used, this method can be inherited from BaseObject (does nothing).
		/// </remarks>
		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences();
		}
		/// <summary>
		/// Reconstructs the object's solid geometry (normally ignored in serialization operations) (derives from <see cref="BaseObject"/>).
		/// </summary>
		/// <remarks>
		/// If no solid geometry is used by the object, this method can be inherited from BaseObject (does nothing).
		/// </remarks>
		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry();
			// heightPoints is not serialized, so it is rebuilt after deserialization.
			this.ConstructSolidGeometry();
		}

		public override Vertex3List HeightPoints
		{
			get
			{
				return this.heightPoints;
			}
		}
		public override Brivelin.CyAEC.Model.BTerrain.TerrainOp CombineMode
		{
			get
			{
				return this.Props.CombineMode;
			}
		}
		/// <summary>
		/// A method to return a clip polygon to speedup the triangulation (param grid can be a 10th of the coarse grid)
		/// </summary>
		/// <returns></returns>
		public override Poly2 GetClipPoly()
		{
			// The clip polygon is not marked closed, unlike the one in Insert2DRep.
			Poly2 p = new Poly2();
			int first = p.Points.Add(new Vector2(this.Props.Rect.leftTop));
			int second = p.Points.Add(new Vector2(this.Props.Rect.leftBottom));
			int third = p.Points.Add(new Vector2(this.Props.Rect.RightBottom));
			int fourth = p.Points.Add(new Vector2(this.Props.Rect.rightTop));
			return p;

		}
		/// <summary>
		/// Gets the <see cref="TerrainFormHollowProperties"/> that contain all the object's properties.
		/// </summary>
		/// <value></value>
		public TerrainFormHollowProperties Props
		{
			get
			{
				// Returns null if no property object of this type has been added to objectProps.
				return objectProps.GetTypedObject(typeof(TerrainFormHollowProperties)) as TerrainFormHollowProperties;
			}
		}
		#region ISerializable Members

		/// <summary>
		/// Implements the <see cref="ISerializable"/> interface and returns the data needed to
		/// serialize the object instance.
		/// </summary>
		/// <param name="info">
		/// The <see cref="SerializationInfo"/> to be used for serialization.
		/// </param>
		/// <param name="context">
		/// The destination <see cref="StreamingContext"/> to be used for serialization.
		/// </param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
		}
		#endregion
	}
}
