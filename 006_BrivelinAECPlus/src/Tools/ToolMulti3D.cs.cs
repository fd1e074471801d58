#region Using directives

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Diagnostics;

using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Views;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.AECPlus.Elements.Beams;
using Brivelin.CyAEC;
using Brivelin.AECPlus;

using GarmeZo;

using Brivelin.AECPlus.SteelWork;

using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.Elements.Roof;

using Brivelin.CyNcStruct.Lib3D;

using Brivelin.CySolid;

#endregion

namespace Brivelin.AECPlus.Tools
{
	/// <summary>
	/// ToolMulti3D
	/// </summary>
	public class ToolMulti3D : ToolPolygon
	{
		/// <summary>
		/// The length of the last axis used for a beam matrix
		/// </summary>
		protected double	axisLenght            = 0;
		
		/// <summary>
		/// the view Manager on start
		/// </summary>
		protected ViewMan3D startViewMan = null;
		
		/// <summary>
		/// The reference Plane 
		/// </summary>
		protected PlanePN referencePlane = null;

		/// <summary>
		/// The Reference Plane Matrix for transform oparation from tool to referencePlane
		/// </summary>
		protected Matrix34 referencePlaneMatrix = null;

		/// <summary>
		/// The Reference Plane Matrix Inverse for transform oparation from referencePlane to tool
		/// </summary>
		protected Matrix34 referencePlaneMatrixInvers = null;

		/// <summary>
		/// the target point in world coordinates 
		/// </summary>
		protected Vector3 targetPoint;

		/// <summary>
		/// use from snap info line
		/// </summary>
		protected Vector3 interPoint;
		
		/// <summary>
		/// The List of AECElement types to be searched on GlobalRoofSurfaces
		/// </summary>
		private ArrayList	typeList = null;

		/// <summary>
		/// The refence Edge of the roofShape to be used for alignment of element to top side of the roof
		/// </summary>
		protected Line3 refEdge = null;


		/// <summary>
		/// the Point1 for precise Input
		/// </summary>
		private Vector3	p1 = new Vector3();

		/// <summary>
		/// the Point2 for precise Input
		/// </summary>
		private Vector3	p2 = new Vector3();

	
		/// <summary>
		/// the Point3 for precise Input
		/// </summary>
		private Vector3	p3 = new Vector3();
		
		/// <summary>
		/// Crossection width and height
		/// </summary>
		protected Vector2 crossSectionSize = new Vector2( 0.1, 0.2);

		/// <summary>
		/// AxisList
		/// </summary>
		protected Line3List axisList = new Line3List();

		/// <summary>
		/// The global roof surfaces to be rectificated
		/// </summary>
		private List<GarmeZoSurface> globalRoofSurfaces = null;

		/// <summary>
		/// The last current roof surface
		/// </summary>
		private GarmeZoSurface currRoofSurface = null;

		/// <summary>
		/// The last current AEC Element
		/// </summary>
		protected AECElement currAecElement = null;

		/// <summary>
		/// CursorCirle Color
		/// </summary>
		private Color cursorLineColor = Color.Red;

		/// <summary>
		/// CursorCirle size
		/// </summary>
		private int cursorLineWidth = 3;
    
		/// <summary>
		/// List of element Edges
		/// </summary>
		protected List<RayXYZ> tempElementEdgeList = new List<RayXYZ>();

		/// <summary>
		/// List of guide rays
		/// </summary>
		protected List<RayXYZ> tempGuideList = new List<RayXYZ>();
		

		/// <summary>
		/// Constructor of the class ToolMulti3D 
		/// </summary>
		/// <param name="doc">Document</param>
		/// <param name="foil">Foil</param>
		/// <param name="undoText">string</param>
		/// <param name="cursor">Cursor</param>
		/// <param name="exclusiveMode">ExclusiveMode</param>
		/// <param name="polyType">PolyType</param>
		public ToolMulti3D(Document doc, BFoil foil, string undoText, Cursor cursor, 
			Tool.ExclusiveMode exclusiveMode, PolyType polyType)  : base(doc, foil, undoText, cursor, exclusiveMode, polyType)
		{
			// Points may leave the working plane; depth comes from the reference plane or a roof
			// surface instead.
			this.restrictToWorkingPlane = false;
			// set start view maner 
			this.startViewMan = this.StartViewMap.ViewMan as ViewMan3D;
			// The cursor is built last, so CursorMulti3D sees a tool whose start view manager is
			// already set.
			this.CreateCursor();
		}
		
		/// <summary>
		/// Create a buffer with RoofSurfaces on every attendant roof element in foil
		/// </summary>
		public virtual void   CreateRoofSufaceBuffer( bool withDormers)
		{
			try
			{
				// The buffer is rebuilt from scratch on every call, so surfaces of removed roof
				// elements do not stay behind.
				this.globalRoofSurfaces = new List<GarmeZoSurface>();
				Type dormerCategory = typeof(AECPlus.Elements.Roof.BaseDormerShape);
				foreach( BaseObject obj in this.foil.BaseObjectList)
				{
					BaseRoofSurface roofSurface = obj as BaseRoofSurface;
					if( roofSurface != null)
					{
						// check if selected object is choosen to be saved in buffer
						if( this.IsElementTypOK( obj))
						{
							// skip surfaces of dormers unless dormers are wanted
							if( withDormers || roofSurface.FindParent( dormerCategory) == null)
							{
								// fill the buffer with cloned Polygons
								if( roofSurface.RoofSurface != null && roofSurface.ParentCreaseElement != null)
								{
									try
									{
										// The surface polygons are lifted by the level height of
										// their roof shape, so the clones sit at world height and
										// view rays can hit them.
										Matrix34 matrix = Matrix34.Translation(0, 0, (roofSurface.ParentCreaseElement.ParentRoofShape as AECRoofElement).GetLevelZ());
										GarmeZoSurface surf = AECRoofSurface.SurfacePolyCloneFrom( roofSurface.RoofSurface, matrix) as GarmeZoSurface;
										// Add to array list for the undo function
										surf.Tag = roofSurface;

										this.globalRoofSurfaces.Add( surf);
									}
									catch {}
								}
							}
						}
					}
				}
			}
			catch( Exception ex)
			{
				Logging.Log( this, ex.StackTrace, LoggingType.Error);
			}
		}
		
		/// <summary>
		/// Create the list of the edges of the given solid
		/// </summary>
		private List<RayXYZ> tempTmpList(Solid solidG)
		{
			List<RayXYZ> edgeList = new List<RayXYZ>();
			// Get all Poly3 objects from solid
			Poly3ExList polyList = solidG.FacesPolys();
			double distance = 0;
			foreach( Poly3Ex polyEx in polyList)
			{
				foreach( Poly3 poly in polyEx.Contours)
				{
					for( int indx = 0; indx < poly.Points.Count; ++indx)
					{
						// Wraps to index 0, so the closing edge from the last point back to the
						// first is included.
						int indx1 = indx + 1;
						if( indx1 >= poly.Points.Count)
							indx1 = 0;
						RayXYZ viewRay = new RayXYZ( true, poly.Points[indx], poly.Points[indx1]);
						bool collinear = false;
						foreach( RayXYZ edgeRay in edgeList)
						{
							// An edge that LineAboutLine matches to an edge already kept, within
							// 0.0001, is skipped, so an edge shared by two faces is listed once.
							if( RayXYZ.LineAboutLine( edgeRay, viewRay, 0.0001, ref distance))
							{
								collinear = true;
								break;
							}
						}
						if( !collinear)
							edgeList.Add( viewRay);
					}
				}
			}
			return edgeList;
		}

		/// <summary>
		/// Create the list of the edges of all solids of the given element
		/// </summary>
		private List<RayXYZ> tempTmpList( BConstructionalElement lintel)
		{
			try
			{
				// A null element yields null rather than an empty list; callers check for null.
				if( lintel == null)
					return null;
                
				List<RayXYZ> edgeList = new List<RayXYZ>();
				foreach( Solid solidG in lintel.Solids)
				{
					// Get all Poly3 objects from transformed solid
					List<RayXYZ> tmpList = this.tempTmpList( solidG);
					if( tmpList != null)
						edgeList.AddRange( tmpList);
				}
				return edgeList;
			}
			catch( Exception ex)
			{
				Logging.Log( this, ex.StackTrace, LoggingType.Error);
			}
			return null;
		}

		/// <summary>
		/// Create the ray of the given guide
		/// </summary>
		private RayXYZ tempTmpList( BGuide3D guide)
		{
			// An endless guide is stretched 200 units past each end so intersections far from its
			// defining points are still found. Example: P1 (0,0,0) and P2 (1,0,0) give a ray from
			// (-200,0,0) to (201,0,0).
			if( guide.Endless)
			{
				Vector3 dir = Vector3.Normalize( guide.P2 - guide.P1) * 200;
				return new RayXYZ( true, guide.P1 - dir, guide.P2 + dir);
			}
			else
				return new RayXYZ( true, guide.P1, guide.P2);
		}


		/// <summary>
		/// Create the buffers with the element edges and the guide rays of the foil
		/// </summary>
		public virtual void CreateElementEdgeBuffer()
		{
			try
			{
                // Element edges and guide rays are rebuilt on each call.
                this.tempElementEdgeList = new List<RayXYZ>();
                this.tempGuideList = new List<RayXYZ>();

				foreach( BaseObject obj in foil.BaseObjectList)
				{
					if( obj is AECNcNodeElement)
					{
						// get the edges from the element's solids
						BConstructionalElement ce = obj as BConstructionalElement;
						List<RayXYZ> edgeList = tempTmpList( ce);
						if( edgeList != null)
							this.tempElementEdgeList.AddRange( edgeList);
					}
					else if( obj is BGuide3D)
					{
						BGuide3D guide = obj as BGuide3D;
						this.tempGuideList.Add( tempTmpList( guide));
					}
				}
			}
			catch( Exception ex)
			{
				Logging.Log( this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Check if the type of given obj OK for elemnt type running of this tool
		/// </summary>
		public bool IsElementTypOK( object obj)
		{
			// A null type list accepts every object. Otherwise the runtime type must equal a
			// listed type exactly; subclasses of a listed type are rejected.
			if( this.typeList == null)
				return true;

			Type objType = obj.GetType();
			foreach( object tmp in this.typeList)
			{
				Type type = tmp as Type;
				if( type != null)
					if( type == objType)
						return true;
			}
			return false;
		}

		/// <summary>
		/// Check if the found parent type of transfered obj OK (if any defined)
		/// </summary>
		public bool IsElementTypOK()
		{
			// clear current element
			this.currAecElement = null;

			// With no type filter the snapped parent is not looked up, so currAecElement stays
			// null.
			if( this.typeList == null)
				return true;

			this.currAecElement = this.FindParent();
			// No snapped parent element counts as acceptable.
			if( this.currAecElement == null)
				return true;

			return IsElementTypOK( this.currAecElement);
		}
		
		/// <summary>
		/// Return the snap Edge from tip input view in world coordinates
		/// </summary>
		public Line3 GetSnapEdge()
		{
			return GetSnapEdge( true);
		}
        
		/// <summary>
		/// Return the snap Edge from tip input view in world coordinates
		/// </summary>
		public Line3 GetSnapEdge( bool doProjectToRefPlane)
		{
			Trace.WriteLine( "GetSnapEdge doProjectToRefPlane=");
			Line3 edge = null;
			SnapInfo si = this.snapInfo;
			if( si != null)
			{
				foreach( SnapData data in si)
				{
					Trace.WriteLine( "   data=" + data.ToString());
					// Only line snaps give an edge. The world-space line is preferred; the 2D snap
					// line is used only in a 2D view map, mapped to world coordinates through its
					// view manager.
					if( data.Type == SnapData.SnapType.Line)
					{
						if( data.SnapLineWC != null)
						{
							edge = new Line3( new Vector3(data.SnapLineWC.p1), new Vector3(data.SnapLineWC.p2));
						}
						// spezial case orthogonal projactive viewmap
						else if( si.ViewMap is ViewMap2D)
						{
							if( data.SnapLine != null)
							{
								ViewMan2D man = si.ViewMap.ViewMan as ViewMan2D;
								if( man == null)
									return null;
								Line3 line3 = new Line3( new Vector3( data.SnapLine.p1), new Vector3( data.SnapLine.p2));
								edge = man.ViewManCtoWC( line3);
							}
						}

						// project the edge to the current ref plane
						if( edge != null && doProjectToRefPlane)
						{
							Line3 projEdge = GetEdgeOnPlane( this, edge);
							// Whether or not the projection succeeds, the search stops at the
							// first line edge. If the projection fails, the unprojected edge is
							// returned.
							if( projEdge == null)
								break;

							edge = projEdge;
							break;
						}
					}
				}
			}

			return edge;
		}
		
		/// <summary>
		/// Get the edge projected onto the current referernce plane
		/// </summary>
		/// <param name="tool"></param>
		/// <param name="edge"></param>
		/// <returns></returns>
		public static Line3 GetEdgeOnPlane( ToolMulti3D tool, Line3 edge)
		{
			// project the edge to the current ref plane
			try
			{
				// Without a reference plane nothing can be projected, so null is returned.
				if( tool.Referenceplane == null)
					return null;

				// get the distance between current edge points and reference plane
				double dp1 = tool.Referenceplane.DistanceToPoint( edge.p1);
				double dp2 = tool.Referenceplane.DistanceToPoint( edge.p2);
				Vector3 up = tool.Referenceplane.Normal * 0.001;
				// c1 and c2 are the edge end points dropped along the plane normal onto the
				// reference plane.
				Vector3 c1 = edge.p1 - tool.Referenceplane.Normal * dp1;
				Vector3 c2 = edge.p2 - tool.Referenceplane.Normal * dp2;

				// get the distance between locatePoint and projected edge
				double dp = tool.Referenceplane.DistanceToPoint( tool.TargetPoint);
				// The target point is dropped onto the plane the same way. lamda is then used as a
				// length along the unit edge direction from c1 to find the foot p of the
				// perpendicular, and n is the in-plane offset from the edge to the target.
				Vector3 tp = tool.TargetPoint - tool.Referenceplane.Normal * dp;
				double lamda = Vector3.GetLambdaPlumb( c1, c2, tp);
				Vector3    p = c1 + Vector3.Normalize( c2 - c1) * lamda;
				Vector3    n = tp - p;

				// get the projected edge coordinates
				Vector3 p1 = c1 + n;
				Vector3 p2 = c2 + n;

				// correct the coordinates by a small delta value so that the coordinates
				// are shifted in the direction of the reference plane normal
				c1 += up;
				c2 += up;
				p1 += up;
				p2 += up;

				// If the target lies more than 0.001 from the projected edge, the projected edge
				// itself is returned. Otherwise the edge is moved by n so it passes exactly
				// through the target.
				if( n.Length > 0.001)
				{
					return new Line3( c1, c2);
				}
				return new Line3( p1, p2);
			}
			catch( Exception hr)
			{
				Logging.Log( null, hr.StackTrace, LoggingType.Error);
			}
			return null;
		}

		
		/// <summary>
		/// Re-Show the cursor in tip view and all cross-section views before redraw after SubQuit
		/// </summary>
		public virtual void   ShowCursorInAllViews()
		{
			// Update all views
			this.UpdateAllViews( ViewUpdateReason.ClearCursor);
			this.UpdateAllViews( ViewUpdateReason.DrawCursor);
		}


		/// <summary>
		/// Update DynLine on change Cursor's Style for Input tool - ToolPolygon in subclass
		/// </summary>
		public virtual bool ChangeCursorStyle( System.Windows.Forms.Keys keyCode)
		{
			return false;
		}

		/// <summary>
		/// Define a cursor
		/// </summary>
		public virtual void CreateCursor()
		{
			this.cursor = new CursorMulti3D( this);
		}

		/// <summary>
		/// Return the Matrix for given axis
		/// </summary>
		public virtual Matrix34 GetBeamMatrix( Line3 axis)
		{
			// The axis length is stored before either return, so AxisLength always matches the
			// last axis passed in.
			this.axisLenght = axis.Length;

			// transform profileUnitPoints buffer from supporting axis
			if( this.referencePlane == null)
				return Matrix34.FromTwoPoints( axis.p1, axis.p2);
			
			// transform the supported axis coordinates to the reference plane coordinatesystem
			Vector3 p1 = this.referencePlaneMatrixInvers.MultPoint( axis.p1);
			Vector3 p2 = this.referencePlaneMatrixInvers.MultPoint( axis.p2);

			// The plane-local z parts are cleared only when the axis has an in-plane length above
			// 1e-08. An axis along the plane normal keeps its z, so FromTwoPoints still gets two
			// distinct points.
			if( new Vector2( p2 - p1).Length > 1e-08)
			{
				// set the small values of the 3. part to null 
				p1.z = 0; p2.z = 0;
			}
		
			// transform the axis coordinates with given matrix
			return Matrix34.FromTwoPoints( p1, p2) * this.referencePlaneMatrix;
		}

		/// <summary>
		/// Returns the AEC element of the current snap data
		/// </summary>
		/// <returns></returns>
		public AECElement FindParent()
		{
			return FindParent( this);
		}

		/// <summary>
		/// Returns the AEC element of the current snap data of the given tool
		/// </summary>
		/// <param name="theTool">The tool</param>
		/// <returns></returns>
		public static AECElement FindParent( Tool theTool)
		{
			return FindParentObj( theTool) as AECElement;
		}
        
		/// <summary>
		/// Returns the object of the current snap data of the given tool
		/// </summary>
		/// <param name="theTool">The tool</param>
		/// <returns></returns>
		public static object FindParentObj( Tool theTool)
		{
			SnapInfo si = theTool.SnapInfo;
			if( si != null)
			{
				if( si.Count > 0)
				{
					// In a 3D view the snapped object is resolved through the document by the GUID
					// of its 3D root. In other views it is the owner of the snap object, accepted
					// only if that owner is an AECElement.
					if( theTool.CurrentViewMap is ViewMap3D)
					{
						foreach( SnapData data in si)
						{
							// The first snap entry that carries an object decides; later entries
							// are ignored.
							if( data.SnapObject3D != null)
								return theTool.Document.FindBaseObjectByGuid( data.SnapObject3D.Root.GUID) as BaseObject;
						}
					}
					else
					{
						foreach( SnapData data in si)
						{
							if( data.SnapObject != null)
							{
								if( data.SnapObject.Owner is AECElement)
									return data.SnapObject.Owner as AECElement;
							}
						}
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Get the distance
		/// </summary>
		public virtual bool GetDistance( out double dis)
		{
			dis = 0;
			return false;
		}
		
		/// <summary>
		/// Set the distance
		/// </summary>
		public virtual bool SetDistance( double dis)
		{
			return false;
		}

		/// <summary>
		/// Return the point perpendicular to point at given line
		/// </summary>
		/// <param name="lineP1"></param>
		/// <param name="lineP2"></param>
		/// <param name="point"></param>
		/// <returns></returns>
		public static Vector3 PerpendicularPoint( Vector3 lineP1, Vector3 lineP2, Vector3 point)
		{
			double dx = lineP2.x - lineP1.x;
			double dy = lineP2.y - lineP1.y;
			double dz = lineP2.z - lineP1.z;

			double div =  dx*dx + dy*dy + dz*dz;
			// A segment whose squared length is below 1e-10 has no direction, so null is returned.
			if( div < 1e-10)
				return null;
			
			// t is the projection parameter along the segment. Example: line (0,0,0)-(2,0,0) and
			// point (1,5,0) give t = 2/4 = 0.5, which yields (1,0,0). t outside 0..1 gives points
			// beyond the end points.
			double t = ((point.x - lineP1.x) * dx
											 + (point.y - lineP1.y) * dy
											 + (point.z - lineP1.z) * dz)/ div;

			return new Vector3(lineP1.x + t * dx,
												 lineP1.y + t * dy,
												 lineP1.z + t * dz);
		}
		/// <summary>
		/// Create the Cworks unit profile
		/// </summary>
		/// <param name="series">series</param>
		/// <param name="size">size</param>
		protected Solid CreateSteelGirderUnitBox( string series, string size)
		{
			// create the cross sections profiles as buffers and circle
			Poly2List profilePoly2List = SectionalGirder.CreateSectionalPoly( series, size, 1);
			if( profilePoly2List != null)
			{
				// The bounding box of the first profile polygon's list is measured before the
				// sweep, to normalise the solid.
				BBox2 bbox = profilePoly2List.GetBBox();
				Poly3 profilePly = new Poly3( profilePoly2List[0], 0);

				Solid unitBox = new Solid();
				// A sweep of length 1 gives a unit-length girder, which the beam matrix later
				// scales to the axis.
				unitBox.Sweep( profilePly, new Vector3( 0, 0, 1));
				// translate the girder UCS to the box unit UCS
				Matrix4 matPos = Matrix4.RotationY( Math.PI / 2) * Matrix4.RotationX( - Math.PI / 2) *
					Matrix4.Translation( 0, 0.5 * bbox.Width, bbox.Height) *
					Matrix4.Scaling( 1, 1 / bbox.Width, 1 / bbox.Height);
				unitBox.Transform( matPos);
				// The real section size is kept so the unit box can be scaled back to true size.
				this.crossSectionSize.x = bbox.Width;
				this.crossSectionSize.y = bbox.Height;
				return unitBox;
			}
			return null;
		}
		
		/// <summary>
		/// Set the Target WC point corresponding to actual screen DC point ( dependent on current view)
		/// </summary>
		public virtual void SetTargetPoint( IViewMapGeo viewMap)
		{
			// Snapping to a guide or edge crossing runs first and may move currentPoint, so the
			// target is derived from the snapped point.
			this.SetCurrentPointCoords( viewMap, this.currentPoint);
		
			this.targetPoint = new Vector3(this.currentPoint);

			// project the points of active Tool's current edge to Referenzplane
			if( referencePlane != null)
			{
				bool projected = false;
				SnapInfo si = this.SnapInfo;
				// With a 3D snap present, the snapped point is dropped along the plane normal onto
				// the reference plane, so the position of the snapped point in the plane is kept.
				if( viewMap is ViewMap3D && si != null)
				{
					if( si.Count > 0)
					{
						Point point = this.CurrentViewMap.WCtoDC( this.currentPoint);
						Ray viewRay = ( this.CurrentViewMap as ViewMapGeo).GetViewRay( point);

						// the target Point on the reference Plane
						this.targetPoint = new Vector3(this.currentPoint);

						// get the distance between current edge points and current Plane
						double delta0 = this.referencePlane.DistanceToPoint( this.targetPoint);
						this.targetPoint -= this.referencePlane.Normal * delta0;

						projected = true;
					}
				}
				// Without a 3D snap, the target is where the line through the current point along
				// the view direction meets the plane. If they do not meet, the target stays at the
				// current point.
				if( !projected)
				{
					Point point = this.CurrentViewMap.WCtoDC( this.currentPoint);
					Ray viewRay = ( this.CurrentViewMap as ViewMapGeo).GetViewRay( point);

					// the target Point on the reference Plane
					this.interPoint = this.referencePlane.Intersection( viewRay.origin, viewRay.origin + viewRay.direction);

					// get the Intersection Point of current Point view Ray and current Reference Plane
					Vector3 iPoint = this.referencePlane.Intersection( this.currentPoint, this.currentPoint + viewRay.direction);
					if( iPoint != null)
					{
						this.targetPoint = iPoint;
					}
				}

				// get the current roof surface 
				BaseRoofSurface roofElement = this.currAecElement as BaseRoofSurface;
				if( roofElement != null)
				{
					this.currRoofSurface = roofElement.RoofSurface;
					if( this.currRoofSurface != null)
						this.currRoofSurface.Tag = roofElement;
				}
				else if( viewMap is ViewMap2D)
				{
					if( this.globalRoofSurfaces != null)
					{
						if( this.globalRoofSurfaces.Count > 0)
						{
							Vector3 interPoint = new Vector3();
							Point point = this.CurrentViewMap.WCtoDC( this.currentPoint);
							Ray viewRay = ( this.CurrentViewMap as ViewMapGeo).GetViewRay( point);
							this.currRoofSurface = pickRoofSurface(viewRay, out interPoint);
						}
					}
				}
				Trace.WriteLine( "### SetTargetPoint viewMap=" + viewMap.ToString() + " targetPoint=" + this.targetPoint.ToString()); 
			}
			else
			{
				// Without a reference plane, a 2D view places the target on the roof surface hit
				// by the view ray, if any.
				if( viewMap is ViewMap2D)
				{
					if( this.globalRoofSurfaces != null)
					{
						if( this.globalRoofSurfaces.Count > 0)
						{
							Vector3 interPoint = new Vector3();
							Point point = this.CurrentViewMap.WCtoDC( this.currentPoint);
							Ray viewRay = ( this.CurrentViewMap as ViewMapGeo).GetViewRay( point);
							this.currRoofSurface = pickRoofSurface(viewRay, out interPoint);
							if( interPoint != null)
							{
								this.targetPoint.CopyValuesFrom( interPoint);
							}
						}
					}
					Trace.WriteLine( "### SetTargetPoint targetPoint=" + this.targetPoint.ToString()); 
				}
				else if( viewMap is ViewMap3D)
				{
					Trace.WriteLine( "### SetTargetPoint targetPoint=" + this.targetPoint.ToString()); 
				}
			}
		}

		/// <summary>
		/// Set the current roof surface under the cursor
		/// </summary>
		public void SetCurrentRoofSurfaceUnderCursor()
		{
			if( this.globalRoofSurfaces != null)
			{
				if( this.globalRoofSurfaces.Count > 0)
				{
					Vector3 interPoint = new Vector3();
					Point point = this.CurrentViewMap.WCtoDC( this.currentPoint);
					Ray viewRay = ( this.CurrentViewMap as ViewMapGeo).GetViewRay( point);
					this.currRoofSurface = pickRoofSurface(viewRay, out interPoint);
					if( this.currRoofSurface== null)
					{
						Trace.WriteLine( "currRoofSurface not found from view Ray.");
					}
				}
			}
		}

		/// <summary>
		/// Return the intersection point of the given ray with the edges of the list
		/// which is nearest to the given point
		/// </summary>
		private Vector3 GetNearestInterSection( List<RayXYZ> edgeList, RayXYZ win, Vector3 currentPoint, out double lowestDistance)
		{
			// 1e+99 stands for "no hit". With no intersection the result is null and the distance
			// stays at 1e+99, which no snap radius passes.
			lowestDistance = 1e+99;
			Vector3 resultPoint = null;
			// get the nearest intersection
			foreach( RayXYZ ray in edgeList)
			{                   
				// -----------------------------------------------------------
				// Test the ray intersection and get the Intersection points
				Vector3 interPoint = RayXYZ.InterSectionTwoLines( win, ray, 1e-4, 1e-5);
				if( interPoint != null)
				{
					double dist = currentPoint.GetDistanceTo(interPoint);
					if( dist < lowestDistance)
					{
						// The result is copied, not referenced, so it never aliases a point
						// returned by the intersection routine.
						if(resultPoint == null)
							resultPoint = new Vector3(interPoint);
						else
							resultPoint.CopyValuesFrom( interPoint);
						lowestDistance = dist;
					}
				}
			}
			return resultPoint;
		}

		/// <summary>
		/// Get the worldSnapRadius
		/// </summary>
		public double GetWourldSnapRadius()
		{
			try
			{
				// create the world radius from control setting and current view
				int snapRadius = Application.Settings.Snap.SnapRadius;
				double worldSnapRadius = 0;
				ViewMapGeo viewMap = this.CurrentViewMap as ViewMapGeo;
				if( base.CurrentViewMap is ViewMap3D)
				{
					Point snapPoint = base.CurrentViewMap.WCtoDC( this.currentPoint);
					Point snapPoint1 = new Point( snapPoint.X + snapRadius, snapPoint.Y);
					Ray snapViewRay = viewMap.GetViewRay( snapPoint);
					Ray snapViewRay1 = viewMap.GetViewRay( snapPoint1);
					double lambda = 0;
					// Two view rays one snap radius apart on screen are compared at the depth of
					// the current point. The distance between their plumb points is the world
					// radius there.
					Vector3 pPoint = Vector3.PlumbPoint( this.currentPoint, snapViewRay.origin, snapViewRay.origin + snapViewRay.direction, ref lambda);

					Vector3 pPoint1 = Vector3.PlumbPoint( pPoint, snapViewRay1.origin, snapViewRay1.origin + snapViewRay1.direction, ref lambda);
					if( pPoint1 != null)
					{
						// get the smallest distance
						worldSnapRadius = Math.Max( 0.0005, pPoint.GetDistanceTo( pPoint1));
					}
				}
				else if( viewMap != null)
				{
					// In 2D views the scale is uniform, so the world distance of the pixel offset
					// from the origin is enough.
					Vector3 p0 = viewMap.DCtoWC( new Point( 0, 0));
					worldSnapRadius = viewMap.DCtoWC( new Point( snapRadius, 0)).GetDistanceTo( p0);
				}
				return worldSnapRadius;
			}
			catch( Exception ex)
			{
				Logging.Log( this, ex.StackTrace, LoggingType.Error);
				return 0;
			}
		}

		/// <summary>
		/// Set the Target Point coordinates corresponding to actual screen point
		/// </summary>
		protected void SetCurrentPointCoords( Vector3 pt)
		{
			this.currentPoint.CopyValuesFrom( pt);
		}
		/// <summary>
		/// Set the Target PointEdge coordinates corresponding to actual screen point
		/// </summary>
		private void SetCurrentPointCoords( IViewMapGeo viewMap, Vector3 locatePoint)
		{
			try
			{
				if( this.MultiCursor3D == null)
					return;

				// reset the cross wire box
				this.MultiCursor3D.cursorFlags &= (~CursorMulti3DFlags.crossWireBox);
				
				// exit if buffer not ready
				if( this.tempElementEdgeList == null)
					return;

				// With no element edges buffered, no crossing snap is tried, not even with guides.
				if( this.tempElementEdgeList.Count < 1)
					return;

				SnapInfo si = this.SnapInfo;
				if( si != null)
				{
					if( si.Count > 0 && viewMap is ViewMap3D)
					{
						// On a guide the crossing with element edges is tried first and then with
						// other guides. On a snap edge guides come first and then element edges. A
						// crossing is taken only within the world snap radius.
						BGuide3D guide = FindParentObj( this) as BGuide3D;
						double wRadius = this.GetWourldSnapRadius();

						if( guide != null)
						{
							// try to get the intersection point on the guide in the environment of current mouse position
							double lowestDistance = 0;
							RayXYZ guideRay = tempTmpList( guide);
							Vector3 vec = GetNearestInterSection( tempElementEdgeList, guideRay, locatePoint, out lowestDistance);
							Trace.WriteLine( "### guide is lowestDistance ray=" + lowestDistance.ToString());
							if( vec != null && lowestDistance < wRadius)
							{
								SetCurrentPointCoords( vec);
								this.MultiCursor3D.cursorFlags |= CursorMulti3DFlags.crossWireBox;
							}
							else
							{
								// try the intersections with the guides
								vec = GetNearestInterSection( tempGuideList, guideRay, locatePoint, out lowestDistance);
								if( vec != null && lowestDistance < wRadius)
								{
									SetCurrentPointCoords( vec);
									this.MultiCursor3D.cursorFlags |= CursorMulti3DFlags.crossWireBox;
								}
							}
						}
						else
						{
							// try to get the intersection point on the snap edge in the environment of current mouse position
							Line3 snapEdge = GetSnapEdge( false);
							if( snapEdge != null)
							{
								double lowestDistance = 0;
								RayXYZ guideRay = new RayXYZ(
									true,
									snapEdge.p1,
									snapEdge.p2);
								Trace.WriteLine( "### snapEdge :" + snapEdge.ToString());
								Vector3 vec = GetNearestInterSection( tempGuideList, guideRay, locatePoint, out lowestDistance);
								Trace.WriteLine( "### guide lowestDistance ray=" + lowestDistance.ToString());
								if( vec != null && lowestDistance < wRadius)
								{
									SetCurrentPointCoords( vec);
									this.MultiCursor3D.cursorFlags |= CursorMulti3DFlags.crossWireBox;
								}
								else
								{
									// try the intersections with the element edges
									vec = GetNearestInterSection( tempElementEdgeList, guideRay, locatePoint, out lowestDistance);
									if( vec != null && lowestDistance < wRadius)
									{
										SetCurrentPointCoords( vec);
										this.MultiCursor3D.cursorFlags |= CursorMulti3DFlags.crossWireBox;
									}
								}
							}
						}
					}
				}
			}
			catch( Exception ex)
			{
				Logging.Log( this, ex.StackTrace, LoggingType.Error);
			}
		}
		
		/// <summary>
		/// ModifyCursorOnReplace
		/// </summary>
		public override void ModifyCursorOnReplace( IViewMapGeo viewMap)
		{
			base.ModifyCursorOnReplace( viewMap);

			// Normalize the DC point to 3D space
			this.SetTargetPoint( viewMap);
		}
		
		/// <summary>
		/// GetPlaneNextStep
		/// </summary>
		protected void GetPlaneNextStep( ref int stepCount)
		{
			if( this.CurrentViewMap is ViewMap2D)
			{
				// project current DC point to 3D
				this.SetTargetPoint( this.CurrentViewMap as ViewMapGeo);

				// we have now one point
				stepCount = 1;

				// In a 2D view the polygon restarts with the projected target as its only point.
				this.Poly.Points.Clear();
				int indx = this.Poly.Points.Add( this.targetPoint);

			}
			else
				stepCount = 0;
		}

		/// <summary>
		/// Set the reference plane from current locatet point in given view ( colled only in tip view)
		/// </summary>
		protected virtual bool SetReferencePlane( Vector3 point)
		{
			// only if no reference plane be defined
			if( this.referencePlane == null)
			{
				// fist check for cross-section inputs where snapPlane can be existed
				// but ignor the none visible to this tool snap datas
				SnapInfo si = this.snapInfo;
				if( si != null)
				{
					if( si.Count > 0)
					{
						for( int indx = 0; indx < si.Count; ++indx)
						{
							if(si[indx].SnapPlane != null)
							{
								// The first snap entry with a snap plane wins. Its normal is
								// reversed and the plane is anchored at the snapped world point.
								Plane plane = si[indx].SnapPlane;

								this.Poly.Points.Clear();
								// get the normal and 
								Vector3 normal = plane.Normal * -1;
								Vector3 p1 = si[indx].SnapPointWC.Clone() as Vector3;
								this.referencePlane = new PlanePN( p1, normal);
								this.referencePlaneMatrixInvers = PlanePN.CreateInverseMatrix( p1, normal);
								// The forward matrix is the inverse of the plane's inverse matrix,
								// so the two always stay consistent.
								this.referencePlaneMatrix = Matrix34.Invert(this.referencePlaneMatrixInvers);
								return true;
							}
						}
					}
				}

				// set the reference plane by referencing a snaplineWC
				if( si != null)
				{
					if( si.ViewMap is ViewMap2D)
					{
						// set the point into the working plane if in tip view
						if( si.ViewMap.ViewMan is ViewManTopView)
							point.z = this.foil.WorkingPlane.PlanePoint.z;

						// get default plane
						Point point2d = this.CurrentViewMap.WCtoDC( this.currentPoint);
						Ray viewRay =  (this.CurrentViewMap as ViewMapGeo).GetViewRay( point2d);
						this.Poly.Points.Clear();
						// The default plane runs through the current point and faces the view
						// direction.
						this.referencePlane = new PlanePN( this.currentPoint, Vector3.Normalize( viewRay.direction));
						if( this.globalRoofSurfaces != null)
						{
							if( this.globalRoofSurfaces.Count > 0)
							{
								Vector3 interPoint = new Vector3();
								GarmeZoSurface surf = this.pickRoofSurface(viewRay, out interPoint);
								if( surf != null)
								{
									Plane plane = surf.GetPolygonPlane();
									// A roof surface hit by the view ray replaces the default
									// plane with the roof plane at the hit point, and the caller's
									// point moves to that hit.
									this.referencePlane = new PlanePN( interPoint, plane.Normal);
									point.CopyValuesFrom( interPoint);
								}
							}
						}
						this.referencePlaneMatrixInvers = this.referencePlane.CreateInverseMatrix();
						this.referencePlaneMatrix = Matrix34.Invert(this.referencePlaneMatrixInvers);
						return true;
					}
				}

				// clear all
				this.Poly.Points.Clear();
			}
			return false;
		}

		/// <summary>
		/// find a GarmeZoSurface that ray has interception with
		/// if found then return the surface and the intersection point
		/// else return null
		/// </summary>
		private GarmeZoSurface pickRoofSurface(Ray ray, out Vector3 interPoint)
		{
			interPoint = null;
			AECRoofSurface aecRoofSurface = BaseRoofShape.PickRoofSurfaceGlobal( globalRoofSurfaces, ray, ref interPoint);
			if( aecRoofSurface != null)
			{
				GarmeZoSurface surf = aecRoofSurface.RoofSurface;
				// Tag links the surface to its element, as the buffered clones are linked.
				if( surf != null)
					surf.Tag = aecRoofSurface;

				return surf;
			}
			return null;
		}
		
		/// <summary>
		/// ToolMulti3DTransferPoint
		/// </summary>
		protected void ToolMulti3DTransferPoint( Vector3 point)
		{
			Tool.Result result = this.TransferPoint( point);
		}
		
#region Properties

		/// <summary>
		/// Get or set axis list
		/// </summary>
		public Line3List AxisList
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.axisList;}
			[System.Diagnostics.DebuggerStepThrough] set { this.axisList = value;}
		}

		/// <summary>
		/// Get or set reference Edge
		/// </summary>
		public Line3 RefEdge
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.refEdge;}
			[System.Diagnostics.DebuggerStepThrough] set { this.refEdge = value;}
		}

		/// <summary>
		/// Get axis length
		/// </summary>
		public double AxisLength
		{
			get { return this.axisLenght;}
		}

		/// <summary>
		/// Get the instance variable undoText
		/// </summary>
		public string UndoTextRef { [DebuggerStepThrough] get { return this.undoText; } }

		/// <summary>
		/// Get the instance variable foil
		/// </summary>
		public BFoil FoilRef { get { return this.foil; } }

		/// <summary>
		/// Get or set p1
		/// </summary>
		public Vector3 P1
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.p1; }
			[System.Diagnostics.DebuggerStepThrough] set { this.p1 = value; }
		}

		/// <summary>
		/// Get or set p2
		/// </summary>
		public Vector3 P2
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.p2; }
			[System.Diagnostics.DebuggerStepThrough] set { this.p2 = value; }
		}

		/// <summary>
		/// Get or set p3
		/// </summary>
		public Vector3 P3
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.p3; }
			[System.Diagnostics.DebuggerStepThrough] set { this.p3 = value; }
		}

		/// <summary>
		/// Get or set CrossSection width
		/// </summary>
		public double CrossSectionWidth
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.crossSectionSize.x; }
			[System.Diagnostics.DebuggerStepThrough] set { this.crossSectionSize.x = value; }
		}

		/// <summary>
		/// Get or set CrossSection height
		/// </summary>
		public double CrossSectionHeight
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.crossSectionSize.y; }
			[System.Diagnostics.DebuggerStepThrough] set { this.crossSectionSize.y = value; }
		}

		/// <summary>
		/// Get or set targetPoint
		/// </summary>
		public Vector3 TargetPoint
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.targetPoint; }
			[System.Diagnostics.DebuggerStepThrough] set { this.targetPoint = value; }
		}

		/// <summary>
		/// Get the StartMap ViewManager
		/// </summary>
		public ViewMan3D StartViewMan
		{
			[System.Diagnostics.DebuggerStepThrough] get{ return this.startViewMan; }
		}

		/// <summary>
		/// Get the referencePlane property
		/// </summary>
		public PlanePN Referenceplane { get { return referencePlane;} set { referencePlane = value;} }

		/// <summary>
		/// Get the  cursor3D property
		/// </summary>
		public CursorMulti3D MultiCursor3D { get { return this.cursor as CursorMulti3D;} }

		/// <summary>
		/// Get a Matrix for a Plane transformation
		/// </summary>
		public Matrix34 ReferenceplaneMatrix { get { return this.referencePlaneMatrix;} }

		/// <summary>
		/// Get the Matrix for a Plane transformation invers
		/// </summary>
		public Matrix34 ReferenceplaneMatrixInvers { get { return this.referencePlaneMatrixInvers;} }

		/// <summary>
		/// List of element types on GlobalRoof searching
		/// </summary>
		public ArrayList Typelist
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.typeList; }
			[System.Diagnostics.DebuggerStepThrough] set { this.typeList = value; }
		}

		/// <summary>
		/// Get or set globalRoofSurfaces
		/// </summary>
		public List<GarmeZoSurface> GlobalRoofSurfaces
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.globalRoofSurfaces; }
			[System.Diagnostics.DebuggerStepThrough] set { this.globalRoofSurfaces = value; }
		}

		/// <summary>
		/// Get currRoofSurface
		/// </summary>
		public GarmeZoSurface CurrRoofSurface
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.currRoofSurface; }
		}
		
		/// <summary>
		/// Get or set cursorLineColor
		/// </summary>
		public Color CursorLineColor
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.cursorLineColor; }
			[System.Diagnostics.DebuggerStepThrough] set { this.cursorLineColor = value; }
		}

		/// <summary>
		/// Get or set cursorLineWidth
		/// </summary>
		public int CursorLineWidth
		{
			[System.Diagnostics.DebuggerStepThrough] get { return this.cursorLineWidth; }
			[System.Diagnostics.DebuggerStepThrough] set { this.cursorLineWidth = value; }
		}

#endregion
	}
}
