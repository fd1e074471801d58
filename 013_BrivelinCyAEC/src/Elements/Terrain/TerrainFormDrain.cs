/*
 * Builds a grid of height points that cuts a tunnel-shaped depression along a 2D line into the
 * terrain, and shows it as a convex-hull outline in the top view and as a 3D scene node for dialog
 * editing. ConstructSolidGeometry fills heightPoints from the properties' Line, Height, Slope and
 * Segments, using the seven-point profile set by InitializeControlPoints. Every constructor sets
 * that profile first, and the rebuild has to run again after a property change or a move.
 * GetVisualizationObject, Insert2DRep and GetClipPoly all read heightPoints, so they depend on an
 * earlier rebuild. The property set lives in objectProps and is fetched through Props.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;

namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// Form drain. Forms form tunnels.
	/// </summary>
	[Serializable]
	public class TerrainFormDrain : BaseTerrainShaper
	{
		
		#region Fields

		/// <summary>
		/// Square row-major grid of Segments*3 by Segments*3 vertices: row i runs along the line,
		/// column j runs across it, and entry i*rowLength+j holds the position and the accumulated
		/// normal. Null until ConstructSolidGeometry assigns it.
		/// </summary>
		Vertex3List heightPoints;
		/// <summary>
		/// Seven (parameter, factor) pairs sampled through TerrainMath.LagrangeInterpolate to shape
		/// the depth both along and across the line.
		/// </summary>
		Vector2[] controlPoints;

		#endregion

		#region Constructors

		/// <summary>
		/// Works on a clone of the defaults so that editing this drain leaves the shared default
		/// set unchanged, then builds the geometry at once.
		/// </summary>
		public TerrainFormDrain(Document doc, TerrainFormDrainProperties defaultProperties) : base(doc)
		{
			TerrainFormDrainProperties myTerrainProps = (TerrainFormDrainProperties)defaultProperties.Clone();
			this.objectProps.Add(myTerrainProps);
			myTerrainProps.Materials.CloneOrInstantiateVisuMaterials();
			InitializeControlPoints();
			ConstructSolidGeometry();
		}

		/// <summary>
		/// Used by the properties class for its dialog preview: the passed instance is stored as it
		/// is, so the preview reads the very values the dialog edits, and no document is attached.
		/// </summary>
		internal TerrainFormDrain(TerrainFormDrainProperties properties) : base((Brivelin.CyCore.Document)null) 
		{
			int n=this.objectProps.Add(properties);
			properties.Materials.InstantiateVisuMaterials(true);	
			InitializeControlPoints();
			ConstructSolidGeometry();	
		}

		/// <summary>
		/// Only restores the profile; heightPoints, a private field of this class, stays unset
		/// until ConstructSolidGeometry runs.
		/// </summary>
		public TerrainFormDrain(TerrainFormDrain source) : base(source)
		{
			InitializeControlPoints();
		}

		/// <summary>
		/// Height points are not read from the stream, so they must be rebuilt with
		/// ConstructSolidGeometry, which OnReconstructSolidGeometry calls.
		/// </summary>
		protected TerrainFormDrain(
			SerializationInfo info,
			StreamingContext context) : base(info, context)
		{
			InitializeControlPoints();
		}

		#endregion
		
		#region BaseObject methods
		
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// In the top view, the outline is the convex hull of all height points projected to
			// XY, so the footprint includes the sloped ends; other view managers fall back to the
			// base representation.
			ViewManTopView tViewMan=viewMan as ViewManTopView;
			if(tViewMan!=null)
			{
				Vector2List w2p=new Vector2List();
				int n;
				foreach(Vertex3 v in heightPoints)
					n=w2p.Add(new Brivelin.CyMath.Vector2(v.Position.x, v.Position.y));
				viewMan.InsertPoly2(this, Poly2.ConvexHull(w2p), this.Props.LineProps, this.Props.FillProps,
					V2DObjectBehaviorFlags.ExtentsFather | V2DObjectBehaviorFlags.Hilightable | V2DObjectBehaviorFlags.Selectable);
				return;
			}
			base.Insert2DRep(viewMan);
		}

		/// <summary>
		/// Adds nothing to the 3D view manager; the scene node for the dialog preview comes from
		/// GetVisualizationObject.
		/// </summary>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		/// <summary>
		/// The clone gets a fresh Guid so it counts as a distinct object; CloneUndo below skips
		/// this step for its undo copy.
		/// </summary>
		public override object Clone()
		{
			TerrainFormDrain o = new TerrainFormDrain(this);
			o.objectGuid=Guid.NewGuid();
			return o;
		}

		/// <summary>
		/// TerrainFormDrain must clone undo objects (geometry references are
		/// kept even if geometry is deleted and undo objects have to save these).
		/// </summary>
		/// <returns>Object.</returns>
		public override object CloneUndo()
		{
			return new TerrainFormDrain(this);
		}

		/// <summary>
		/// Null event data counts as a full change. Data property changes rebuild the height points
		/// and the visualization, configuration changes only refresh the visualization, and any
		/// other reason does nothing after the base call.
		/// </summary>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData (eventArgs);
			
			if( eventArgs == null || eventArgs.EventArgs == null )
			{
				ConstructSolidGeometry();
				this.visualizationObject=this.CreateVisualizationObject();
				return;
			}
			
			switch( eventArgs.EventArgs.Reason )
			{
				case DialogChangeReason.DataPropertyValueChanged:
					break;
				case DialogChangeReason.ConfigPropertyValueChanged:
					UpdateVisualizationObject();
					return;
				default:
					return;
			}
			
			ConstructSolidGeometry();
			this.visualizationObject=this.CreateVisualizationObject();
		}
		
		/// <summary>
		/// Only X and Y of the translation move the line, and Z is dropped here; the geometry is
		/// rebuilt before the base move runs.
		/// </summary>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// Map translation to line
			this.Props.Line.Translate(new Vector2(translation.x, translation.y));
			// Make changes visible
			ConstructSolidGeometry();
			base.Move (translation, createUndoEntry);
		}

		#endregion		

		#region Visualization

		public override string GetTypeName(TypeNameCase nameCase)
		{
			if( nameCase == TypeNameCase.Complete )
				return ResourceHelper.GetString("TerrainFormDrain_Tunnel.Text AEC");
			return base.GetTypeName(nameCase);
		}

		#endregion

		#region ICyDialogPageProvider and ICyPageEventHandler implementation

		/// <summary>
		/// Prepare dialog applications for tab dialogs.
		/// </summary>
		/// <param name="args">Tab dialog arguments.</param>
		/// <returns>List of dialog pages.</returns>
		public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
		{
			// Without arguments no dialog is prepared and null is returned.
			if( args == null )
				return null;
				
			args.PageDialog.Text = ResourceHelper.GetString("TerrainFormDrain_Large tunnel AEC");
					
			System.Collections.IList dialogPages = this.AddDialogPages(args);

			// Let dialog page prepare events.
			args.PageDialog.DataEventHandling = PageEventHandlingType.Application | PageEventHandlingType.OnApply;
			
			return dialogPages;
		}

		#endregion

		#region Implement TerrainShaper methods

		private void InitializeControlPoints()
		{
			// Profile factors are 0 at parameters 0 and 1, 0.5 at 0.25 and 0.75, and 1.0 at 0.5;
			// the points at -0.25 and 1.25 add zero samples outside the range 0 to 1.
			int n = 7;
			
			this.controlPoints = new Vector2[n];

			this.controlPoints[0] = new Vector2(-0.25, 0.0);
			this.controlPoints[1] = new Vector2( 0.00, 0.0);
			this.controlPoints[2] = new Vector2( 0.25, 0.5);
			this.controlPoints[3] = new Vector2( 0.50, 1.0);
			this.controlPoints[4] = new Vector2( 0.75, 0.5);
			this.controlPoints[5] = new Vector2( 1.00, 0.0);
			this.controlPoints[6] = new Vector2( 1.25, 0.0);

		}

		/// <summary>
		/// Returns an CyObjectDef3D object that defines the visualization
		/// of this object in the 3D view.
		/// </summary>
		public override MeltaBex.Public.ISceneNode GetVisualizationObject()
		{
			// Returns null unless the properties exist and EditInDialog is set, so outside dialog
			// editing no scene node is built.
			TerrainFormDrainProperties TFDProps=Props;
			if( TFDProps == null || !TFDProps.EditInDialog )
			{
				// There is no visualization object, keep it that way.
				return null;
			}

			// The nodes are created once, with child 0 as the terrain surface and child 1 as the
			// box under it; later calls reuse them and only refill their geometry.
			if( visualizationObject == null )
			{
				visualizationObject=SceneManager.CreateGroupNode();
				
				// Graphical representation 
				int topIndex=visualizationObject.AddChild(SceneManager.CreateGeometryNode());
				int bottomIndex=visualizationObject.AddChild(SceneManager.CreateGeometryNode());
				
				((IGeometryNode)visualizationObject.GetChild(0)).Material=(SceneManager.LoadMaterial("CyAEC.MaterialHPGASonnenschutz.Yellow Diffuse Only"));
				((IGeometryNode)visualizationObject.GetChild(1)).Material=(SceneManager.LoadMaterial("CyAEC.MaterialScreen.Light Gray Semi Transparent"));
			}

			IGeometryNode tIGeometry=visualizationObject.GetChild(0) as IGeometryNode;
			IGeometryNode bIGeometry=visualizationObject.GetChild(1) as IGeometryNode;

			// Old vertices and faces are cleared so that repeated calls do not stack geometry.
			tIGeometry.ClearGeometry();
			bIGeometry.ClearGeometry();

			int heightPointsPerRow = TFDProps.Segments * 3;
			double topLevel=TerrainTopLevel;
			
			// The surface is made of Delaunay triangles over all height points, with three
			// vertices per face.
			foreach(VertexTriangle3 t in TerrainMath.DelauneyTriangulate(this.heightPoints))
			{
				tIGeometry.AddVertex(t.p1);
				tIGeometry.AddVertex(t.p2);
				tIGeometry.AddVertex(t.p3);
				tIGeometry.AddFace();
			}
			
			// The box floor lies 10% below the full depth: with Height 1 and top level 0 it sits
			// at -1.1, under a grid point whose profile factors are both 1.
			double d2=topLevel-(TFDProps.Height*1.1);

			// The floor has one quad per grid cell, each corner dropped to d2, with a downward
			// normal (0,0,-1) and texture coordinates taken from X and Y.
			for(int i=0; i<heightPointsPerRow-1; i++)
			{
				for(int j=0; j<heightPointsPerRow-1; j++)
				{
					Vector3 p;
					
					p=this.heightPoints[i*heightPointsPerRow+j].Position;
					bIGeometry.AddVertex(p.x, p.y, d2, 0.0, 0.0, -1.0, p.x, p.y);
					
					p=this.heightPoints[i*heightPointsPerRow+j+1].Position;
					bIGeometry.AddVertex(p.x, p.y, d2, 0.0, 0.0, -1.0, p.x, p.y);
					
					p=this.heightPoints[(i+1)*heightPointsPerRow+j+1].Position;
					bIGeometry.AddVertex(p.x, p.y, d2, 0.0, 0.0, -1.0, p.x, p.y);
					
					p=this.heightPoints[(i+1)*heightPointsPerRow+j].Position;
					bIGeometry.AddVertex(p.x, p.y, d2, 0.0, 0.0, -1.0, p.x, p.y);
					
					bIGeometry.AddFace();
				}
			}

			// Side walls run along the first column (index i*row) and the last column (index
			// (i+1)*row-1); each quad spans from d2 up to topLevel, with a zero normal and texture
			// U taken from X.
			for(int i=0; i<heightPointsPerRow-1; i++)
			{
				int n;
				Vector3 p1=this.heightPoints[i*heightPointsPerRow].Position;

				bIGeometry.AddVertex(p1.x, p1.y, d2, 0.0, 0.0, 0.0, p1.x, d2);
				
				Vector3 p2=this.heightPoints[(i+1)*heightPointsPerRow].Position;
				bIGeometry.AddVertex(p2.x, p2.y, d2, 0.0, 0.0, 0.0, p2.x, d2);
				
				bIGeometry.AddVertex(p2.x, p2.y, topLevel, 0.0, 0.0, 0.0, p2.x, topLevel);
				
				bIGeometry.AddVertex(p1.x, p1.y, topLevel, 0.0, 0.0, 0.0, p1.x, topLevel);
				
				bIGeometry.AddFace();
				
				Vector3 p3=this.heightPoints[(i+1)*heightPointsPerRow-1].Position;
				bIGeometry.AddVertex(p3.x, p3.y, topLevel, 0.0, 0.0, 0.0, p3.x, topLevel);
				
				Vector3 p4=this.heightPoints[(i+2)*heightPointsPerRow-1].Position;
				bIGeometry.AddVertex(p4.x, p4.y, topLevel, 0.0, 0.0, 0.0, p4.x, topLevel);
				
				bIGeometry.AddVertex(p4.x, p4.y, d2, 0.0, 0.0, 0.0, p4.x, d2);
				
				bIGeometry.AddVertex(p3.x, p3.y, d2, 0.0, 0.0, 0.0, p3.x, d2);

				bIGeometry.AddFace();
			}

			// End walls run along the first row (indices 0 to row-1) and the last row (starting at
			// row*(row-1)), with texture U taken from Y.
			for(int i=0; i<heightPointsPerRow-1; i++)
			{
				int n;
				Vector3 p1=this.heightPoints[i].Position;

				bIGeometry.AddVertex(p1.x, p1.y, topLevel, 0.0, 0.0, 0.0, p1.y, topLevel);
				
				Vector3 p2=this.heightPoints[i+1].Position;
				bIGeometry.AddVertex(p2.x, p2.y, topLevel, 0.0, 0.0, 0.0, p2.y, topLevel);
				
				bIGeometry.AddVertex(p2.x, p2.y, d2, 0.0, 0.0, 0.0, p2.y, d2);
				
				bIGeometry.AddVertex(p1.x, p1.y, d2, 0.0, 0.0, 0.0, p1.y, d2);
				
				bIGeometry.AddFace();
				
				Vector3 p3=this.heightPoints[heightPointsPerRow*(heightPointsPerRow-1)+i].Position;
				bIGeometry.AddVertex(p3.x, p3.y, d2, 0.0, 0.0, 0.0, p3.y, d2);
				
				Vector3 p4=this.heightPoints[heightPointsPerRow*(heightPointsPerRow-1)+i+1].Position;
				bIGeometry.AddVertex(p4.x, p4.y, d2, 0.0, 0.0, 0.0, p4.y, d2);
				
				bIGeometry.AddVertex(p4.x, p4.y, topLevel, 0.0, 0.0, 0.0, p4.y, topLevel);
				
				bIGeometry.AddVertex(p3.x, p3.y, topLevel, 0.0, 0.0, 0.0, p3.y, topLevel);

				bIGeometry.AddFace();
			}
		
			return visualizationObject;
		}

		/// <summary>
		/// This method is called whenever the solid geometry of the terrain takes place needs to be built.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			// The existing solid geometry and visualization are dropped first, since both derive
			// from the heightPoints about to be replaced.
			base.ClearSolidGeometry();
			
			if( visualizationObject != null )
				DisposeVisualizationObject(true);

			if( new Brivelin.CySolid.Solid() == null )
				return;

			TerrainFormDrainProperties TFDProps=this.Props;
			if( TFDProps == null )
				return;

			double topLevel = TerrainTopLevel;

			// The depth is negative, so z = topLevel - Height * alongFactor * acrossFactor, and
			// the grid dips below the terrain top by Height where both factors are 1.
			double bottomLevel = -TFDProps.Height;
			
			// Each row has three runs of Segments points (entry slope, level middle, exit slope),
			// and the grid is square: the default 13 segments give 39 by 39 = 1521 points.
			int heightPointsPerRow = TFDProps.Segments * 3;

			/* ---------------------
				Height points
				--------------------- */

			int i = 0;
			
			// dx is the horizontal run of the slope, Height*tan(Slope): with Height 1 and Slope
			// pi/3 it is about 1.732. dy is the line length, 5 for the default line from (-2.5,0)
			// to (2.5,0).
			double dx = TFDProps.Height * Math.Tan(TFDProps.Slope);
			double dy = TFDProps.Line.Length;
			
			double[] xCoords = new double[heightPointsPerRow];
			double[] yCoords = new double[heightPointsPerRow];

			double l = -dx;
			double w = dx / TFDProps.Segments;

			// -dx to 0
			for(int j=0; j<TFDProps.Segments; j++)
			{
				// In the entry run, X steps from -dx by dx/Segments and stops one step short of 0;
				// the factor samples profile parameters 0 to 0.5.
				double param = (double)j / (double)(TFDProps.Segments - 1);
				xCoords[i] = l + j * w;
				yCoords[i] = TerrainMath.LagrangeInterpolate(this.controlPoints, param * 0.5);
				i++;
			}

			l = 0.0;
			w = dy / TFDProps.Segments;
			
			// 0 to dy
			for(int j=0; j<TFDProps.Segments; j++)
			{
				// The middle run is at full factor 1, with X at 0, dy/Segments, and so on up to
				// (Segments-1)*dy/Segments; with the defaults the step is about 0.385.
				xCoords[i] = l + j * w;
				yCoords[i] = 1.0;
				i++;
			}

			l = dy;
			w = dx / TFDProps.Segments;

			// dy to dx+dy
			for(int j=0; j<TFDProps.Segments; j++)
			{
				double param = (double)j / (double)(TFDProps.Segments - 1);
				xCoords[i] = l + j * w;
				// The exit run starts at dy and samples profile parameters 0.5 to 1, the mirror of
				// the entry run.
				yCoords[i] = TerrainMath.LagrangeInterpolate(this.controlPoints, param * 0.5 + 0.5);
				i++;
			}

			double[] heights=new double[heightPointsPerRow];
			double[] normals=new double[heightPointsPerRow];
			
			l = -dx;
			w = 2.0 * dx / heightPointsPerRow;
			for(int j=0; j<heightPointsPerRow; j++)
			{
				// Across the line, offsets start at -dx with a step of 2*dx/row and end just under
				// dx, while the cross factor samples the whole profile from 0 to 1.
				double param = (double)j / (double)(heightPointsPerRow - 1);
				heights[j] = l + j * w;
				normals[j] = TerrainMath.LagrangeInterpolate(this.controlPoints, param);
			}
			
			this.heightPoints=new Brivelin.CyMath.Collections.Vertex3List(heightPointsPerRow*heightPointsPerRow);
			
			double angle=TFDProps.Line.Angle;
			Vector2 v=new Vector2();

			for(i=0; i<heightPointsPerRow; i++)
			{
				for(int j=0; j<heightPointsPerRow; j++)
				{
					// Each point is formed in line-local coordinates (X along the line, offset
					// across it), then rotated by the line's angle and moved to its start point p1
					// to give world XY.
					v.x=xCoords[i];
					v.y=heights[j];
					
					v.Rotate(angle);
					v.Translate(TFDProps.Line.p1);

					double l2;
					// Example: in the middle run (factor 1), with a cross factor of 1 and Height
					// 1, z = topLevel - 1.
					l2=bottomLevel*yCoords[i]*normals[j]+topLevel;
					int n=this.heightPoints.Add(new Vertex3(v.x, v.y, l2, v.x, v.y, 0.0, 0.0, 0.0));
					// Points are appended in row order, so index i*row+j is the entry just added,
					// and the object's transformation matrix is applied to its stored position.
					this.heightPoints[i*heightPointsPerRow+j].Position.Transform(this.transformation.Matrix);

				}
			}

			// For smooth normals, each cell's face normal (the cross product of its along-row and
			// along-column edges) is accumulated into all four corners, so an inner point sums
			// four faces.
			for(i=0; i<heightPointsPerRow-1; i++)
			{
				for(int j=0; j<heightPointsPerRow-1; j++)
				{
					Vector3 a=heightPoints[i*heightPointsPerRow+j].Position;
					Vector3 b=heightPoints[(i+1)*heightPointsPerRow+j].Position;
					Vector3 c=heightPoints[i*heightPointsPerRow+j+1].Position;
					
					Vector3 v1=b-a;
					Vector3 v2=c-a;
					Vector3 v3=Vector3.CrossProduct(v1, v2);
					double length=v3.Normalize();

					heightPoints[i*heightPointsPerRow+j].Normal.Translate(v3);
					heightPoints[(i+1)*heightPointsPerRow+j].Normal.Translate(v3);
					heightPoints[(i+1)*heightPointsPerRow+j+1].Normal.Translate(v3);
					heightPoints[i*heightPointsPerRow+j+1].Normal.Translate(v3);
				}
			}

			// Border points get a straight-up normal that replaces their sums, then every normal
			// is normalized.
			for(i=0; i<heightPointsPerRow; i++)
			{
				for(int j=0; j<heightPointsPerRow; j++)
				{
					if( i == 0 || i == heightPointsPerRow - 1 || j == 0 || j == heightPointsPerRow - 1 )
						heightPoints[i*heightPointsPerRow+j].Normal.SetValues(0.0, 0.0, 1.0);
					
					double length=heightPoints[i*heightPointsPerRow+j].Normal.Normalize();
				}
			}
		}

		public override void OnReconstructReferences()
		{
			base.OnReconstructReferences ();
			
		}

		/// <summary>
		/// Runs the base reconstruction first, then rebuilds the height points from the restored
		/// properties.
		/// </summary>
		public override void OnReconstructSolidGeometry()
		{
			// first do the basic things of the base implementation
			base.OnReconstructSolidGeometry();
			// now we are ready to construct the actual solid geometry
			ConstructSolidGeometry();
		}

		#endregion
		
		#region Properties

		/// <summary>
		/// Null until the first ConstructSolidGeometry call.
		/// </summary>
		public override Brivelin.CyMath.Collections.Vertex3List HeightPoints
		{
			get
			{
				return this.heightPoints;
			}
		}

		public override BTerrain.TerrainOp CombineMode
		{
			get
			{
				return Props.CombineMode;
			}
		}
		
		/// <summary>
		/// The clip outline equals the top-view outline: the convex hull of the height points in
		/// XY.
		/// </summary>
		public override Poly2 GetClipPoly()
		{
			Vector2List v2l=new Vector2List();
			
			foreach(Vertex3 v in heightPoints)
				v2l.Add(new Brivelin.CyMath.Vector2(v.Position.x, v.Position.y));
			
			return Poly2.ConvexHull(v2l);
		}

		/// <summary>
		/// Looks up the property set by type in objectProps; the result is null if none is
		/// registered, which GetVisualizationObject and ConstructSolidGeometry check for.
		/// </summary>
		public TerrainFormDrainProperties Props
		{
			get
			{
				return this.objectProps.GetTypedObject(typeof(TerrainFormDrainProperties)) as TerrainFormDrainProperties;
			}
		}
		
		#endregion
		
		#region ISerializable member
		
		/// <summary>
		/// This member needs to be overridden to handle references to BaseObjects
		/// during the serialization/deserialization process.
		/// </summary>
		/// <param name="info">Serialization parameters.</param>
		/// <param name="context">Context for streaming.</param>
		public override void GetObjectData(
			SerializationInfo info,
			StreamingContext context)
		{
			// Only base data is written; heightPoints and controlPoints are rebuilt after loading
			// rather than stored.
			base.GetObjectData (info, context);
		}

		#endregion
	}
}
