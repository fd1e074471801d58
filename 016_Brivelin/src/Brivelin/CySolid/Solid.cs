/*
 * Wraps a native solid, held as an IntPtr handle from the CyOpenSolid adapter, behind a managed
 * API for building, combining, cutting, transforming, measuring and drawing it. Creation methods
 * such as Box, PolyBox, Sphere, Sweep and Construct fill the handle. Boolean operations, Split and
 * the transforms either change it in place or work on a copy made by the copy constructor.
 * FacesPolys and FacePoly turn the adapter's Face/Loop/Vertex data into Poly3Ex polygons.
 * Serialization, primitive classification, VisualizationObject and the recursive
 * Dissect/SliceSolids/AdjustPrimitives pipeline all read those polygons. Most adapter calls are
 * wrapped so that an exception is only logged, which means a failure usually shows up as an
 * unchanged, empty or zero-valued result rather than as an exception. A zero handle is rejected by
 * nearly every member with InvalidSolidException.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyOpenSolid;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using OpenSolidAdapter = Brivelin.CyOpenSolid.Adapter;


namespace Brivelin.CySolid
{
	/// <summary>
	/// Summary description for Solid.
	/// </summary>
	[Serializable]
	public class Solid
		: IDisposable
		, ICloneable
		, ISerializable
		, System.Runtime.Serialization.IDeserializationCallback
	{
		/// <summary>
		/// Segment count used by the short overloads of Sphere, Cylinder, Torus and Frustrum, which
		/// also set every material id to 0.
		/// </summary>
		public const int DefaultNumberOfSegments = 32;

		/// <summary>
		/// Handle to underlying Solid implementation 
		/// </summary>
		protected IntPtr solid = System.IntPtr.Zero;

		/// <summary>
		/// Set at the end of Dispose(bool) whether or not the native release succeeded, so the
		/// release path runs at most once per instance.
		/// </summary>
		private bool disposed;

		/// <summary>
		/// Opaque per-solid value. The copy constructor passes the same reference on, so the
		/// original and its copy share the object.
		/// </summary>
		private object materialInfo;
		/// <summary>
		/// User tag. It is copied by reference in the copy constructor and handed to the scene node
		/// built by VisualizationObject. During dissection, AdjustPrimitives overwrites it with a
		/// FaceInfo.
		/// </summary>
		private object tag;
		/// <summary>
		/// Set by PolyBox and deep-cloned by the copy constructor. When it is non-null,
		/// VisualizationObject computes UVs per face through CalcUVMatrix instead of using the u,v
		/// stored on the vertices.
		/// </summary>
		private Matrix34 textureMatrixInverted;

		/// <summary>
		/// Only the deserialization constructor assigns this; it holds the face polygons read from
		/// the stream until OnDeserialization rebuilds the native solid from them.
		/// </summary>
		private readonly Poly3ExList faces;

		const double epsilon = 0.001;

		/// <summary>
		/// Margin for hole tools in PolyBoxWithHoles and the default thickness in
		/// ValidateDifferenceSolid. With level 0 and height 3, a hole prism spans z -0.01 to 3.01,
		/// so it passes through both caps of the outer prism.
		/// </summary>
		const double cntrMvDistance = 0.01; // move cnt items (inner poly) by this

		#region Construction

		/// <summary>
		/// Creates an empty native solid. An adapter exception is only logged, and the zero check
		/// after it turns both an exception and a zero result into InvalidSolidException, so a
		/// constructed instance always has a non-zero handle.
		/// </summary>
		public Solid()
		{
			try
			{
				solid = OpenSolidAdapter.CreateSolid();
			}
			catch ( Exception ex ) 
			{
				Logging.Log(this,"Error in Solid.Ctor",ex.Message,LoggingType.Error);
			}
			if ( solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException("Failed to create empty solid.");
			}
		}

		/// <summary>
		/// Deep-copies the native geometry through CopySolid and clones the texture matrix, while
		/// materialInfo and tag are shared by reference. A null or uninitialised source is rejected
		/// before anything is allocated.
		/// </summary>
		public Solid( Solid source )
		{
			if ( source == null )
			{
				throw new BaseArgumentNullException( "source" );
			}
			if ( source.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( ""+this.GetType()+" was not intialised" );
			}
			this.textureMatrixInverted = null;
			// The matrix is cloned, so later changes to the matrix object of one solid do not show
			// in the other.
			if(source.TextureMatrixInverted != null)
			{
				this.textureMatrixInverted = (Matrix34)source.TextureMatrixInverted.Clone();
			}

			try
			{
				solid = OpenSolidAdapter.CopySolid( source.solid );
			}
			catch ( Exception ex ) 
			{
				Logging.Log(this,"Error in Solid.Ctor",ex.Message,LoggingType.Error);
			}
			// CopySolid either threw (logged) or returned zero; both cases end here as an
			// exception, so a half-built copy is not returned.
			if ( solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException("Copying Solid failed.");
			}
			materialInfo = source.materialInfo;
			tag = source.tag;
		}

		/// <summary>
		/// Adopts an existing native handle directly instead of copying it, so the new instance
		/// becomes the one that releases it; a zero handle is rejected.
		/// </summary>
		private Solid( IntPtr handle )
		{
			if ( handle == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Passed handle is null." );
			}
			solid = handle;
		}

		#endregion

		#region Serialisation

		/// <summary>
		/// Chains to the default constructor so a fresh empty native handle exists first. The faces
		/// read here are turned into geometry later, in OnDeserialization, after the formatter has
		/// finished the object graph.
		/// </summary>
		protected Solid(SerializationInfo info, StreamingContext context)
			: this()
		{
			faces = (Poly3ExList)info.GetValue("Faces",typeof(Poly3ExList));
		}

		#endregion

		#region Destruction

		/// <summary>
		/// The finalizer goes through the same release path as Dispose(); the disposing flag does
		/// not change what Dispose(bool) does.
		/// </summary>
		~Solid()
		{
			this.Dispose(false);
		}

		/// <summary>
		/// Releases the native solid once: it empties it with Clear, then passes the handle to
		/// DisposeSolid. The guard matters because Clear throws on a zero handle.
		/// </summary>
		private void Dispose(bool disposing)
		{
			if( !this.disposed ) // If disposed already return
			{
				if (solid != System.IntPtr.Zero)
				{
					Clear();
					try
					{
						// The field takes whatever DisposeSolid returns; if that is zero, every
						// later call on this instance fails the zero-handle checks with
						// InvalidSolidException.
						solid = OpenSolidAdapter.DisposeSolid( solid );
					}
					catch (Exception e )
					{
						Logging.Log(this,"Error in Solid.Dispose",e.Message,LoggingType.Error);
					}
				}
			}
			// Set outside the guard, so a solid whose handle was already zero is still marked as
			// disposed.
			disposed = true;
		}

		#endregion 

		#region IDisposable
		
		/// <summary>
		/// Releases the native solid now and removes the object from finalization, so the finalizer
		/// does not repeat the release.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	
		#endregion 

		#region ICloneable
	
		/// <summary>
		/// Deep copy through the copy constructor, with its own native handle and cloned texture
		/// matrix.
		/// </summary>
		public object Clone()
		{
			return new Solid( this );
		}

		#endregion

		#region ISerializable Members

		/// <summary>
		/// Only the face polygons produced by FacesPolys are written under "Faces"; materialInfo,
		/// tag, textureMatrixInverted and per-face material ids are not part of the stream.
		/// </summary>
		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue( "Faces", FacesPolys() );
		}

		#endregion

		#region IDeserializationCallback Members

		/// <summary>
		/// Rebuilds the native solid from the outer contour (Contours[0]) of each deserialized
		/// face. Holes are not used, and Construct(Poly3List) gives every face material 0. With a
		/// null or empty face list the solid stays empty.
		/// </summary>
		public virtual void OnDeserialization(object sender)
		{
			if(faces != null)
			{
				if(faces.Count > 0)
				{
					var contours = new Poly3List( faces.Count );
					foreach ( Poly3Ex face in faces )
					{
						contours.Add( face.Contours[0] );
					}
					Construct( contours );
				}
			}
		}

		#endregion

		#region Operators

		/// <summary>
		/// The three operators go through the static Union, Intersection and Difference, which call
		/// the virtual Boolean* helpers on copies, so neither operand's native solid changes. A
		/// null left operand fails with NullReferenceException.
		/// </summary>
		public static Solid operator+( Solid lhs, Solid rhs )
		{
			return Union( lhs, rhs );
		}

		public static Solid operator*( Solid lhs, Solid rhs )
		{
			return Intersection( lhs, rhs );
		}

		public static Solid operator-( Solid lhs, Solid rhs )
		{
			return Difference( lhs, rhs );
		}

		#endregion

		#region Creation

		/// <summary>
		/// 	Constructs a parallelepiped.
		/// </summary>
		/// <param name="boxDiagonal">Box diagonal.</param>
		/// <param name="bottomMaterialID">Bottom material Id</param>
		/// <param name="topMaterialID">Top material Id</param>
		/// <param name="lateralMaterialID">Lateral material Id</param>
		public void Box( Vector3 boxDiagonal, int topMaterialID, int bottomMaterialID, int lateralMaterialID )
		{
			// The three material ids are passed in the order top, bottom, lateral, which differs
			// from the order of the param tags above. An adapter exception is only logged, so the
			// caller is not told when the box was not built.
			if ( solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if (boxDiagonal == null )
			{
				throw new BaseArgumentNullException( "boxDiagonal" );
			}
			try
			{
				OpenSolidAdapter.SolidBox( solid, boxDiagonal, topMaterialID, bottomMaterialID, lateralMaterialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Box",e.Message,LoggingType.Error);
			}
		}

		/// <summary>
		/// 	Constructs a parallelepiped.
		/// </summary>
		/// <param name="boxDiagonal">Box diagonal.</param>
		public static Solid CreateBox( Vector3 boxDiagonal )
		{
			// Returns a new solid with material 0 on every face. A null diagonal makes Box throw,
			// and the new native solid is then left undisposed for the finalizer.
			Solid solid = new Solid();
			solid.Box( boxDiagonal );
			return solid;
		}

		/// <summary>
		/// Virtual so derived solids can change how a plain box is built; this base version uses
		/// material 0 for top, bottom and lateral faces.
		/// </summary>
		public virtual void Box( Vector3 boxDiagonal )
		{
			Box( boxDiagonal, 0, 0, 0 );
		}

		/// <summary>
		/// Builds a closed solid between two polygons that match vertex by vertex. It creates one
		/// quad per edge pair, adds the bottom and top polygons themselves as caps, then orients
		/// every face so its normal points away from the solid. The caller's two polygons are
		/// changed: they are closed, may be reversed, and become faces of the solid.
		/// </summary>
		public void PolyBox(
			Poly3 bottomPoly,
			Poly3 topPoly,
			PolyBoxAutoFaceOrientation autoFaceOrientation,
			int topMaterialID,
			int bottomMaterialID,
			int lateralMaterialID )
		{
			if ( this.solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( bottomPoly == null )
			{
				throw new BaseArgumentNullException( "bottomPoly" );
			}
			if ( topPoly == null )
			{
				throw new BaseArgumentNullException( "topPoly" );
			}
			// Both polygons need the same point count and at least 3 points. For example, two
			// 4-point squares give 4 lateral quads plus 2 caps, so 6 faces.
			if ( bottomPoly.PointCount != topPoly.PointCount || bottomPoly.PointCount < 3 )
			{
				throw new BaseInvalidOperationException("bad bottomPoly and/or topPoly");
			}

			// Sets Closed on the caller's objects, not on copies. The lateral loop indexes
			// topPolyEdges with the same index as bottomPolyEdges, so both edge lists must have
			// the same length.
			bottomPoly.Closed = true;
			topPoly.Closed = true;

			var lateralPolys = new Poly3List();
			var materialIDList = new ArrayList();

			// calculate orientation of the outer faces of the polybox
			// product of the unit polynomial normal and 
			// the unit direction vector of the edge lines of outer poly
			Vector3 polyNormal = null;
			// The cap normal is only computed for the two winding modes; for CenterOnly and
			// RightHandUpwardFaceNormals it stays null, and the centre test alone decides
			// orientation.
			if ( autoFaceOrientation == PolyBoxAutoFaceOrientation.CenterAndBottomPolyWinding )
			{
				polyNormal = bottomPoly.GetPolygonPlane().Normal;
			}
			else if ( autoFaceOrientation == PolyBoxAutoFaceOrientation.CenterAndTopPolyWinding )
			{
				polyNormal = topPoly.GetPolygonPlane().Normal;
			}
			var bottomPolyEdges = bottomPoly.GetEdges();
			var topPolyEdges = topPoly.GetEdges();

			for ( int i = 0; i < bottomPolyEdges.Count; ++i )
			{
				// Goes forward along the bottom edge (p1 to p2), then backward along the matching
				// top edge (p2 to p1). With bottom edge (0,0,0)-(1,0,0) and top edge
				// (0,0,1)-(1,0,1) this gives the quad (0,0,0),(1,0,0),(1,0,1),(0,0,1).
				var poly3 = new Poly3();
				poly3.Closed = true;
				poly3.Points.Add( bottomPolyEdges[ i ].p1 );
				poly3.Points.Add( bottomPolyEdges[ i ].p2 );
				poly3.Points.Add( topPolyEdges[ i ].p2 );
				poly3.Points.Add( topPolyEdges[ i ].p1 );
				if ( polyNormal != null )
				{
					if ( autoFaceOrientation == PolyBoxAutoFaceOrientation.CenterAndBottomPolyWinding )
					{
						// Stores the cross product of the cap normal and the unit edge direction
						// in the quad's Tag; the orientation loop compares it with the quad's own
						// plane normal.
						var a = polyNormal.CrossProduct( bottomPolyEdges[ i ].GetDirection( true ) );
						poly3.Tag = a;
					}
					else if ( autoFaceOrientation == PolyBoxAutoFaceOrientation.CenterAndTopPolyWinding )
					{
						var b = polyNormal.CrossProduct( topPolyEdges[ i ].GetDirection( true ) );
						poly3.Tag = b;
					}
				}
				int index = lateralPolys.Add( poly3 );
				int materialIndex = materialIDList.Add( lateralMaterialID );
			}

			// The caps are appended after the n lateral quads, so in materialIDList indices 0..n-1
			// are lateral, n is bottom and n+1 is top, matching the polygon order.
			int index2 = lateralPolys.Add( bottomPoly );
			int materialIndex2 = materialIDList.Add( bottomMaterialID );

			int index3 = lateralPolys.Add( topPoly );
			int materialIndex3 = materialIDList.Add( topMaterialID );

			Vector3 bcenter = bottomPoly.GetCenter();
			// Reference point inside the solid: the midpoint (parameter 0.5) of the line between
			// the two cap centres.
			Vector3 center = new Line3( topPoly.GetCenter(), bcenter ).CreateCollinearPointEx( 0.5d );

			foreach ( Poly3 poly in lateralPolys )
			{
				Plane plane = poly.GetPolygonPlane();
				Util.PlaneSide side = plane.GetPlaneSide( center );

				// In CenterOnly mode (and any value other than the two winding modes), a face is
				// reversed when the centre lies on its positive side, so afterwards the centre is
				// on the non-positive side of every face plane.
				if ( autoFaceOrientation != PolyBoxAutoFaceOrientation.CenterAndBottomPolyWinding
					&& autoFaceOrientation != PolyBoxAutoFaceOrientation.CenterAndTopPolyWinding )
				{
					if ( side == Util.PlaneSide.Positive )
					{
						poly.Revert();
					}
				}
				else
				{
					// Reference comparison picks out the two cap objects added above. Caps are
					// oriented by the centre test even in the winding modes.
					if ( (object)poly == (object)bottomPoly || (object)poly == (object)topPoly )
					{
						if ( side == Util.PlaneSide.Positive )
						{
							poly.Revert();
						}
					}
					else
					{
						// In the winding modes a lateral quad is reversed when its current plane
						// normal matches the stored cross product within 1e-5. If Tag holds no
						// Vector3, the quad is left as built.
						Vector3 lateralNormal = poly.Tag as Vector3;
						if ( lateralNormal != null )
						{
							if ( plane.Normal.NearEqual( lateralNormal, 0.00001 ) )
							{
								poly.Revert();
							}
						}
					}
				}
			}

			// Construct requires one id per polygon, so the boxed ints collected in parallel with
			// lateralPolys are copied into an int array.
			int[] materialIDs = new int[materialIDList.Count];
			materialIDList.CopyTo( materialIDs );

			Construct( lateralPolys, materialIDs );

			// Built from the first two points of bottomPoly after any reversal in the orientation
			// loop, because Revert acts on that same object.
			textureMatrixInverted = new Matrix34( bottomPoly.Points[0], bottomPoly.Points[1], true );
		}

		/// <summary>
		/// Uses CenterOnly orientation, so only the centre test orients the faces.
		/// </summary>
		public void PolyBox( Poly3 bottomPoly,	Poly3 topPoly, int topMaterialID,	int bottomMaterialID, int lateralMaterialID)
		{
			PolyBox( bottomPoly, topPoly, PolyBoxAutoFaceOrientation.CenterOnly, topMaterialID, bottomMaterialID, lateralMaterialID );
		}

		public void PolyBox( Poly3 bottomPoly,	Poly3 topPoly)
		{
			this.PolyBox( bottomPoly, topPoly, 0, 0, 0 );
		}

		/// <summary>
		/// Create a box with custom contours and solid holes
		/// holes MUST be clockwise !!!
		/// </summary>
		public void PolyBoxWithHoles( Poly2List contours, double level, double height, int topMaterialID, int bottomMaterialID, int lateralMaterialID )
		{
			// Extrudes each 2D contour from level to level + height as its own PolyBox solid.
			// Positive-winding contours are unioned into the first positive solid, and every other
			// contour, lengthened by cntrMvDistance at both ends, is subtracted from it. The
			// result is copied into this handle. At least one contour must have positive winding,
			// or indexing positiveContours[0] throws.
			if ( this.solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( contours == null )
			{
				throw new BaseArgumentNullException( "contours" );
			}
			if ( contours.Count == 0 )
			{
				throw new BaseArgumentException( "contours does not contain any polygon" );
			}

			SolidCollList positiveContours = new SolidCollList();
			SolidCollList negativeContours = new SolidCollList();

			for ( int idx = 0; idx < contours.Count; ++idx )
			{
				Solid tempSolid = new Solid();
				// The Winding of each contour alone decides whether it adds material or cuts a
				// hole; the order of the contours in the list does not matter.
				if ( contours[ idx ].Winding == Util.WindingRule.Positive )
				{
					tempSolid.PolyBox( new Poly3( contours[ idx ], level ), new Poly3( contours[ idx ], level + height ),
						PolyBoxAutoFaceOrientation.CenterAndTopPolyWinding, topMaterialID, bottomMaterialID, lateralMaterialID );
					int element = positiveContours.Add( tempSolid );
				}
				else
				{
					tempSolid.PolyBox( new Poly3( contours[ idx ], level - cntrMvDistance ), new Poly3( contours[ idx ], level + height + cntrMvDistance ),
						PolyBoxAutoFaceOrientation.CenterAndTopPolyWinding, topMaterialID, bottomMaterialID, lateralMaterialID );
					int element = negativeContours.Add( tempSolid );
				}
			}

			// Accumulates all positive solids into positiveContours[0] in place; Union only keeps
			// a result that passes the integrity test, otherwise that solid is left as it was.
			for ( int idx = 1; idx < positiveContours.Count; ++idx )
			{
				var pos0 = positiveContours[ 0 ];
				var posidx = positiveContours[ idx ];
				pos0.Union( posidx );
			}

			// Each non-positive prism is subtracted from the accumulated first positive solid,
			// again keeping only results that pass the integrity test.
			for ( int idx = 0; idx < negativeContours.Count; ++idx )
			{
				var neg0 = positiveContours[ 0 ];
				var negidx = negativeContours[idx];
				neg0.Difference( negidx );
			}

			try
			{
				// Copies rather than adopts the result, so positiveContours[0] keeps its own
				// handle; the handle this instance held before is replaced by the copy.
				this.solid = OpenSolidAdapter.CopySolid( positiveContours[ 0 ].solid );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.PolyBoxWithHoles",e.Message,LoggingType.Error);
			}
			if ( this.solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Construction from contours failed." );
			}
		}

		public void PolyBoxWithHoles( Poly2List contours, double level, double height )
		{
			this.PolyBoxWithHoles( contours, level, height, 0, 0, 0 );
		}

		public void Sphere( double radius, int verticalSegments, int horizontalSegments, int materialID )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// Radius and segment counts go to the adapter unchecked; failures are only logged,
				// and the solid keeps whatever state the adapter left.
				OpenSolidAdapter.SolidSphere( solid, radius, verticalSegments, horizontalSegments, materialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Sphere",e.Message,LoggingType.Error);
			}
		}


		public void Sphere( double radius )
		{
			// Uses DefaultNumberOfSegments both vertically and horizontally, with material 0.
			this.Sphere( radius, DefaultNumberOfSegments, DefaultNumberOfSegments, 0 );
		}

		public void Cylinder( double radius, double height, int segments, int topMaterialID, int bottomMaterialID, int lateralMaterialID )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// Radius, height and segment count go to the adapter unchecked; material ids are
				// passed in the order top, bottom, lateral, the same as Box.
				OpenSolidAdapter.SolidCylinder( solid, radius, height, segments, topMaterialID, bottomMaterialID, lateralMaterialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Cylinder",e.Message,LoggingType.Error);
			}
		}

		public void Cylinder( double radius, double height )
		{
			// Uses DefaultNumberOfSegments around the axis and material 0 on every face.
			this.Cylinder( radius, height, DefaultNumberOfSegments, 0, 0, 0 );
		}

		/// <summary>
		/// Create a torus centered on Z=0 plane
		/// </summary>
		/// <param name="radius1">
		///  Inner radius
		/// </param>
		/// <param name="radius2">
		///  Outer radius
		/// </param>
		public void Torus( double radius1, double radius2, int segmentsRadius1, int segmentsRadius2, int materialID )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// Only the zero handle is checked; an adapter exception is logged and swallowed.
				OpenSolidAdapter.SolidTorus( solid, radius1, radius2, segmentsRadius1, segmentsRadius2, materialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Torus",e.Message,LoggingType.Error);
			}
		}

		/// <summary>
		/// Create a torus centered on the Z=0 plane
		/// </summary>
		/// <param name="radius1">
		///  Inner radius
		/// </param>
		/// <param name="radius2">
		///  Outer radius
		/// </param>
		public void Torus( double radius1, double radius2 )
		{
			// Uses DefaultNumberOfSegments for both radii and material 0.
			this.Torus( radius1, radius2, DefaultNumberOfSegments, DefaultNumberOfSegments, 0 );
		}

		public void Frustrum( double bottomRadius,
		                      double topRadius,
		                      double height,
		                      int segments,
		                      int topMaterialID,
		                      int bottomMaterialID,
		                      int lateralMaterialID )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// Bottom and top radii are passed unchecked, so equal values ask the adapter for a
				// cylinder-shaped frustum.
				OpenSolidAdapter.SolidFrustrum( solid, bottomRadius, topRadius, height, segments,
				                                topMaterialID, bottomMaterialID, lateralMaterialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Frustrum",e.Message,LoggingType.Error);
			}
		}

		public void Frustrum( double bottomRadius, double topRadius, double height )
		{
			// Uses DefaultNumberOfSegments and material 0 on every face.
			this.Frustrum( bottomRadius, topRadius, height, DefaultNumberOfSegments, 0, 0, 0 );
		}

		public virtual void Sweep( Poly3 basePolygon, Vector3 sweepVector, 
			int topMaterialID, int bottomMaterialID, int lateralMaterialID )
		{
			// Extrudes basePolygon along sweepVector into this handle; virtual so derived solids
			// can replace the straight extrusion.
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( basePolygon == null )
			{
				throw new BaseArgumentNullException( "basePolygon" );
			}
			if ( sweepVector == null )
			{
				throw new BaseArgumentNullException( "sweepVector" );
			}
			try
			{
				OpenSolidAdapter.SolidSweep( solid, basePolygon, sweepVector, topMaterialID, bottomMaterialID, lateralMaterialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Sweep",e.Message,LoggingType.Error);
			}
		}

		public void Sweep( Poly3 basePolygon, Vector3 sweepVector )
		{
			// Uses material 0 for top, bottom and lateral faces.
			this.Sweep( basePolygon, sweepVector, 0, 0, 0 );
		}

		public virtual void Sweep( Poly3Ex basePolygon, Vector3 sweepVector, 
			int topMaterialID, int bottomMaterialID, int lateralMaterialID )
		{
			// Same straight extrusion for a Poly3Ex, the polygon type that carries holes as extra
			// contours.
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( basePolygon == null )
			{
				throw new BaseArgumentNullException( "basePolygon" );
			}
			if ( sweepVector == null )
			{
				throw new BaseArgumentNullException( "sweepVector" );
			}
			try
			{
				OpenSolidAdapter.SolidSweep( solid, basePolygon, sweepVector, topMaterialID, bottomMaterialID, lateralMaterialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Sweep",e.Message,LoggingType.Error);
			}
		}

		public void Sweep( Poly3Ex basePolygon, Vector3 sweepVector )
		{
			// Uses material 0 for top, bottom and lateral faces.
			this.Sweep( basePolygon, sweepVector, 0, 0, 0 );
		}

		public void Sweep( Poly3 basePolygon, 
			Poly3 sweepPolygon, 
			int topMaterialID, int bottomMaterialID, int lateralMaterialID, int sectionMaterialID )
		{
			// Sweeps basePolygon along the polyline sweepPolygon. For each path edge it extrudes
			// the base along +Z by the edge length, places that prism on the edge with a fixed
			// matrix, trims it with mitre planes at its corners, and finally unions all pieces
			// into this solid.
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( basePolygon == null )
			{
				throw new BaseArgumentNullException( "basePolygon" );
			}
			if ( sweepPolygon == null )
			{
				throw new BaseArgumentNullException( "sweepPolygon" );
			}

			// For an open path the later loops expect one edge fewer than points; for a closed
			// path the counts match and the last edge ends at point 0.
			int pointCount = sweepPolygon.PointCount;
			int edgeCount = sweepPolygon.EdgeCount;

			// A path with no edges leaves the solid untouched.
			if(edgeCount < 1)
			{
				return;
			}

			// single edge
			if(edgeCount == 1)
			{
				// A single edge needs no mitre: the prism is extruded by the edge length, and the
				// Y rotation composed with the frame from the edge's two points maps the local Z
				// extrusion onto the edge.
				Line3 edge = sweepPolygon.GetEdge(0);
				try
				{
					OpenSolidAdapter.SolidSweep( solid, basePolygon, new Vector3( 0.0d, 0.0d, edge.Length ), 
                        topMaterialID, bottomMaterialID, lateralMaterialID );
				}
				catch (Exception e )
				{
					Logging.Log(this,"Error in Solid.Sweep",e.Message,LoggingType.Error);
				}

				Matrix34 matrix = Matrix34.RotationY(0.0d, -1.0d) * Matrix34.FromTwoPoints( edge.p1, edge.p2 );				
				Transform( new Matrix4( matrix ) );
				return;
			}

			// calculate cutting planes
			Plane[] separationPlanes = new Plane[pointCount];

			// first pass
			for(int i=0; i<pointCount; ++i)
			{
				// One cutting plane per path point. Interior corners get a mitre plane from
				// CreatePlane(previous, corner, next). The open ends get a plane perpendicular to
				// the first or last edge. For a closed path the first and last points use the
				// wrap-around neighbours.
				if(i == 0)
				{
					if ( sweepPolygon.Closed )
					{
						separationPlanes[i] = CreatePlane(	sweepPolygon.Points[pointCount-1],
															sweepPolygon.Points[0],
															sweepPolygon.Points[1] );
					}
					else
					{
						// Open start: the plane passes through point 0 with its normal pointing
						// towards point 1, that is, forward along the path.
						separationPlanes[i] = CreatePlane( sweepPolygon.Points[0], sweepPolygon.Points[1] );
					}
				}
				else if(i == pointCount - 1)
				{
					if ( sweepPolygon.Closed )
					{
						separationPlanes[i] = CreatePlane(	sweepPolygon.Points[i-1],
															sweepPolygon.Points[i],
															sweepPolygon.Points[0] );
					}
					else
					{
						// Open end: the plane is built with its normal from the last point back
						// towards the previous one, and Invert is then applied to that normal
						// before the plane is used.
						separationPlanes[i] = CreatePlane( sweepPolygon.Points[i], sweepPolygon.Points[i-1] );
                        separationPlanes[i].Normal.Invert();
					}
				}
				else
				{
					separationPlanes[i] = CreatePlane( sweepPolygon.Points[i-1],
														sweepPolygon.Points[i],
														sweepPolygon.Points[i+1] );
				}
			}

			// extend edges
			Line3[] extendedEdges = new Line3[edgeCount];
			// Each edge is lengthened by the larger side of the base polygon's bounding box at
			// every end that meets a mitre, so the prism overshoots the corner and the split trims
			// it back. For example, a 2 by 4 base extends inner ends by 4.
			BBox3 bbox = basePolygon.GetBBox();
			double extendFactor = Util.Max( bbox.Width, bbox.Height );
			for(int i=0; i<edgeCount; ++i)
			{
				extendedEdges[i] = sweepPolygon.GetEdge(i);
				if(i == 0 && !sweepPolygon.Closed)
				{
					// The first edge of an open path keeps its start, which is cut later by the
					// perpendicular end plane only if it is an end, and is lengthened only at the
					// end that meets the next corner.
					extendedEdges[i].Extend( 0.0d, extendFactor );
				}
				else if(i == edgeCount - 1 && !sweepPolygon.Closed)
				{
					extendedEdges[i].Extend( extendFactor, 0.0d );
				}
				else
				{
					extendedEdges[i].Extend( extendFactor, extendFactor );
				}
			}

			// Each piece is built in its own new Solid so it can be split and swapped for its
			// trimmed part before the final union.
			Solid[] pieceSolids = new Solid[edgeCount];
			for(int i=0; i<edgeCount; ++i)
			{
				Line3 edge = extendedEdges[i];
				pieceSolids[i] = new Solid();
				try
				{
					OpenSolidAdapter.SolidSweep( pieceSolids[i].solid, basePolygon, new Vector3(0.0d, 0.0d, edge.Length), 
						topMaterialID, bottomMaterialID,  lateralMaterialID );
				}
				catch (Exception e )
				{
					Logging.Log(this,"Error in Solid.Sweep",e.Message,LoggingType.Error);
				}

				Matrix34 matrix = Matrix34.RotationY(0.0d, -1.0d) * Matrix34.FromTwoPoints( edge.p1, edge.p2 );				
				pieceSolids[i].Transform( new Matrix4( matrix ) );

				int edgeIndex_1 = i;
				// For a closed path the last edge's far corner wraps to plane 0.
				int edgeIndex_2 = ( i + 1 >= pointCount ) ? 0 : i + 1;

				// The corner plane normals point forward along the path, so the part of a piece
				// beyond its start plane is the "above" result and the part short of its end plane
				// is the "below" result. Each step keeps one half and disposes the other half and
				// the untrimmed piece.
				if(i == 0 && !sweepPolygon.Closed)
				{
					Solid tempAboveCP2 = new Solid();
					Solid tempBelowCP2 = new Solid();
					pieceSolids[i].Split( separationPlanes[edgeIndex_2], tempAboveCP2, tempBelowCP2, sectionMaterialID );
					pieceSolids[i].Dispose();
					tempAboveCP2.Dispose();
					pieceSolids[i] = tempBelowCP2;
				}
				else if(i == edgeCount - 1 && !sweepPolygon.Closed)
				{
					Solid tempAboveCP1 = new Solid();
					Solid tempBelowCP1 = new Solid();
					pieceSolids[i].Split( separationPlanes[edgeIndex_1], tempAboveCP1, tempBelowCP1, sectionMaterialID );
					pieceSolids[i].Dispose();
					tempBelowCP1.Dispose();
					pieceSolids[i] = tempAboveCP1;
				}
				else
				{
					Solid tempAboveCP1 = new Solid();
					Solid tempBelowCP1 = new Solid();
					pieceSolids[i].Split( separationPlanes[edgeIndex_1], tempAboveCP1, tempBelowCP1, sectionMaterialID );
					pieceSolids[i].Dispose();
					tempBelowCP1.Dispose();
					pieceSolids[i] = tempAboveCP1;

					Solid tempAboveCP2 = new Solid();
					Solid tempBelowCP2 = new Solid();
					pieceSolids[i].Split( separationPlanes[edgeIndex_2], tempAboveCP2, tempBelowCP2, sectionMaterialID );
					pieceSolids[i].Dispose();
					tempAboveCP2.Dispose();
					pieceSolids[i] = tempBelowCP2;
				}
			}

			// The solid is emptied and then rebuilt as the union of the trimmed pieces; each Union
			// keeps its result only if the integrity test passes.
			Clear();
			for(int i=0; i<edgeCount; ++i)
			{
				this.Union( pieceSolids[i] );
			}
			
		}

		#endregion

		#region Spliting

		/// <summary>
		/// Split this solid along the specified plane
		/// </summary>
		/// <param name="plane"> The splitting tool</param>
		/// <param name="solidAbove">
		/// This portion contains the part of the solid which lies above the plane
		/// and the ones positioned directly on the plane
		/// </param>
		/// <param name="solidBelow">
		/// This portion conatins the part of the solid which lies below the plane
		/// </param>
		public void Split( Plane plane, Solid solidAbove, Solid solidBelow, int sectionMaterialID )
		{
			// Writes the two parts into the native handles of solidAbove and solidBelow, which the
			// caller must create beforehand. Those handles are not checked for zero here.
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( plane == null )
			{
				throw new BaseArgumentNullException( "plane" );
			}
			if ( solidAbove == null )
			{
				throw new BaseArgumentNullException( "solidAbove" );
			}
			if ( solidBelow == null )
			{
				throw new BaseArgumentNullException( "solidBelow" );
			}
			// The adapter receives the plane with D negated; the sign is flipped back afterwards,
			// and because adapter exceptions are caught, the caller's plane is always restored on
			// return.
			plane.D *= -1.0d;
			try
			{
				OpenSolidAdapter.SolidSplit( solid, plane, solidAbove.solid, solidBelow.solid, sectionMaterialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Split",e.Message,LoggingType.Error);
			}
			plane.D *= -1.0d;
		}

		#endregion

		#region Construction from polygons

		public void Construct( Poly3List polygons, int materialID )
		{
			// Builds the solid from a polygon soup with one material id; a failure is only logged.
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( polygons == null )
			{
				throw new BaseArgumentNullException( "polygons" );
			}
			try
			{
				OpenSolidAdapter.SolidConstruct( solid, polygons, materialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Construct",e.Message,LoggingType.Error);
			}
		}

		public void Construct( Poly3List polygons, int[] materialIDs )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( polygons == null )
			{
				throw new BaseArgumentNullException( "polygons" );
			}
			if ( materialIDs == null )
			{
				throw new BaseArgumentNullException( "materialIDs" );
			}
			// One id per polygon is required, matched by index; extra ids are allowed. For
			// example, 6 polygons with 8 ids pass the check, while 6 with 5 are rejected.
			if ( materialIDs.Length < polygons.Count )
			{
                throw new BaseArgumentException("materialIDs must have enough elements for each polygon");
			}
			try
			{
				OpenSolidAdapter.SolidConstruct( solid, polygons, materialIDs );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Construct",e.Message,LoggingType.Error);
			}
		}

		public void Construct( Poly3List polygons )
		{
			// Material 0 for every polygon; OnDeserialization uses this overload.
			this.Construct( polygons, 0 );
		}

		public void ConstructEx( VertexPoly3List polygons, int materialID )
		{
			// Same as Construct, but takes a VertexPoly3List.
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( polygons == null )
			{
				throw new BaseArgumentNullException( "polygons" );
			}
			try
			{
				OpenSolidAdapter.SolidConstructEx( solid, polygons, materialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.ConstructEx",e.Message,LoggingType.Error);
			}
		}

		public void ConstructEx( VertexPoly3List polygons, int[] materialIDs )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( polygons == null )
			{
				throw new BaseArgumentNullException( "polygons" );
			}
			if ( materialIDs == null )
			{
				throw new BaseArgumentNullException( "materialIDs" );
			}
			// Same one-id-per-polygon rule as the Poly3List overload.
			if ( materialIDs.Length < polygons.Count )
			{
				throw new BaseArgumentException( "materialIDs must have enough elements for each polygon" );
			}
			try
			{
				OpenSolidAdapter.SolidConstructEx( solid, polygons, materialIDs );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.ConstructEx",e.Message,LoggingType.Error);
			}
		}

		public void ConstructEx( VertexPoly3List polygons )
		{
			// Material 0 for every polygon.
			this.ConstructEx( polygons, 0 );
		}

		#endregion

		#region Boolean operations

		/// <summary>
		/// Union runs on a copy; this solid's handle is replaced by a copy of the result only when
		/// the result passes IntegrityTest, otherwise the solid keeps its old geometry. An adapter
		/// exception is logged and likewise leaves the geometry unchanged.
		/// </summary>
		public virtual void Union( Solid operand )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( operand == null )
			{
				throw new BaseArgumentNullException( "operand" );
			}
			if ( operand.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Member solid of" + operand + "was not intialised" );
			}
			try
			{
				Solid tempSolid = new Solid(this);
				OpenSolidAdapter.Union( tempSolid.solid, operand.solid );
				if(tempSolid.IntegrityTest)
				{
					this.solid = OpenSolidAdapter.CopySolid( tempSolid.solid );
				}
			}
			catch ( Exception ex )
			{
				Logging.Log(this,"Error in Solid.Union",ex.Message,LoggingType.Error);
			}
			if ( solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Union operation failed." );
			}
		}

		/// <summary>
		/// Returns the union as a new solid and leaves this one unchanged. Unlike Union, the result
		/// is not checked with IntegrityTest.
		/// </summary>
		public Solid Unioned( Solid operand )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( operand == null )
			{
				throw new BaseArgumentNullException( "operand" );
			}
			if ( operand.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Member solid of" + operand + "was not intialised" );
			}
			Solid tempSolid = new Solid( this );
			try
			{
				OpenSolidAdapter.Union( tempSolid.solid, operand.solid );
			}
			catch ( Exception ex ) 
			{
				Logging.Log(this,"Error in Solid.Unioned",ex.Message,LoggingType.Error);
			}
			if ( tempSolid.solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Union operation failed." );
			}
			return tempSolid;
		}

		/// <summary>
		/// Changes this solid in place with no copy and no integrity test, so a failed intersection
		/// leaves whatever state the adapter produced.
		/// </summary>
		public virtual void Intersection( Solid operand )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( operand == null )
			{
				throw new BaseArgumentNullException( "operand" );
			}
			if ( operand.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Member solid of" + operand + "was not intialised" );
			}
			try
			{
				OpenSolidAdapter.Intersection( solid, operand.solid );
			}
			catch ( Exception ex ) 
			{
				Logging.Log(this,"Error in Solid.Intersection",ex.Message,LoggingType.Error);
			}
			if ( solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Intersection operation failed." );
			}
		}

		/// <summary>
		/// Returns the intersection as a new solid without an integrity check; this solid is not
		/// changed.
		/// </summary>
		public Solid Intersectioned( Solid operand )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( operand == null )
			{
				throw new BaseArgumentNullException( "operand" );
			}
			if ( operand.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Member solid of" + operand + "was not intialised" );
			}
			var tempSolid = new Solid( this );
			try
			{
				OpenSolidAdapter.Intersection( tempSolid.solid, operand.solid );
			}
			catch ( Exception ex )
			{
				Logging.Log(this,"Error in Solid.Intersectioned",ex.Message,LoggingType.Error);
			}
			if ( tempSolid.solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Intersection operation failed." );
			}
			return tempSolid;
		}

		/// <summary>
		/// Same copy, test and replace pattern as Union: a difference that fails IntegrityTest
		/// leaves this solid unchanged.
		/// </summary>
		public virtual void Difference( Solid operand )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( operand == null )
			{
				throw new BaseArgumentNullException( "operand" );
			}
			if ( operand.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Member solid of" + operand + "was not intialised" );
			}
			try
			{
				Solid tempSolid = new Solid(this);
				OpenSolidAdapter.Difference( tempSolid.solid, operand.solid );
				if(tempSolid.IntegrityTest)
				{
					this.solid = OpenSolidAdapter.CopySolid( tempSolid.solid );
				}
			}
			catch ( Exception ex ) 
			{
				Logging.Log(this,"Error in Solid.Difference",ex.Message,LoggingType.Error);
			}
			if ( solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Difference operation failed." );
			}
		}

		/// <summary>
		/// With withIntegrityTest true this behaves like Difference(Solid); with false the adapter
		/// works directly on this handle and its result is kept unchecked.
		/// </summary>
		public void Difference( Solid operand, bool withIntegrityTest )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( operand == null )
			{
				throw new BaseArgumentNullException( "operand" );
			}
			if ( operand.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Member solid of" + operand + "was not intialised" );
			}
			try
			{
				if ( withIntegrityTest )
				{
					Solid tempSolid = new Solid( this );
					OpenSolidAdapter.Difference( tempSolid.solid, operand.solid );
					if ( tempSolid.IntegrityTest )
					{
						this.solid = OpenSolidAdapter.CopySolid( tempSolid.solid );
					}
				}
				else
				{
					OpenSolidAdapter.Difference( solid, operand.solid );
				}
			}
			catch ( Exception ex )
			{
				Logging.Log( this, "Error in Solid.Difference", ex.Message, LoggingType.Error );
			}
			if ( solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Difference operation failed." );
			}
		}

		/// <summary>
		/// 	Return difference between two solids.
		/// </summary>
		/// <param name="lhs">Left side operand.</param>
		/// <param name="rhs">Right side operand.</param>
		/// <returns>Difference between two operands.</returns>
		public static Solid Difference( Solid lhs, Solid rhs )
		{
			// A null lhs fails with NullReferenceException; both operands stay unchanged because
			// the helper copies them.
			return lhs.BooleanDifferenced( rhs );
		}

		/// <summary>
		/// Works on copies of both operands and goes through the virtual Difference, so an override
		/// in a derived class applies; the operand copy is disposed when the using block ends.
		/// </summary>
		protected virtual Solid BooleanDifferenced( Solid diffSolid )
		{
			if ( solid == IntPtr.Zero || diffSolid.solid == IntPtr.Zero )
			{
				throw new BaseException("Solid is not initialized.");
			}
			Solid retSolid = new Solid( this );
			using ( Solid diffSolid2 = new Solid( diffSolid ) )
			{
				retSolid.Difference( diffSolid2 );
			}
			if ( retSolid.solid == IntPtr.Zero )
			{
				throw new BaseException("Difference operation failed.");
			}
			return retSolid;
		}

		/// <summary>
		/// If the difference fails IntegrityTest, the method returns a fresh unmodified copy of
		/// this solid, so the caller cannot tell from the result whether anything was subtracted.
		/// </summary>
		public Solid Differenced( Solid operand )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( operand == null )
			{
				throw new BaseArgumentNullException( "operand" );
			}
			if ( operand.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Member solid of" + operand + "was not intialised" );
			}
			Solid retSolid = new Solid( this );
			try
			{
				OpenSolidAdapter.Difference( retSolid.solid, operand.solid );
				if ( !retSolid.IntegrityTest )
				{
					retSolid = new Solid(this);
				}
			}
			catch ( Exception ex ) 
			{
				Logging.Log(this,"Error in Solid.Differenced",ex.Message,LoggingType.Error);
			}
			if ( retSolid.solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Difference operation failed." );
			}
			return retSolid;
		}

		/// <summary>
		/// Changes this solid in place without an integrity check.
		/// </summary>
		public void Merge( Solid operand )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( operand == null )
			{
				throw new BaseArgumentNullException( "operand" );
			}
			if ( operand.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Member solid of" + operand + "was not intialised" );
			}
			try
			{
				OpenSolidAdapter.Merge( solid, operand.solid );
			}
			catch ( Exception ex ) 
			{
				Logging.Log(this,"Error in Solid.Merge",ex.Message,LoggingType.Error);
			}
			if ( solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Merge operation failed." );
			}
		}

		/// <summary>
		/// Returns the merge as a new solid without an integrity check; this solid is not changed.
		/// </summary>
		public Solid Merged( Solid operand )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			if ( operand == null )
			{
				throw new BaseArgumentNullException( "operand" );
			}
			if ( operand.solid == System.IntPtr.Zero )
			{
				throw new BaseArgumentException( "Member solid of" + operand + "was not intialised" );
			}
			Solid retSolid = new Solid( this );
			try
			{
				OpenSolidAdapter.Merge( retSolid.solid, operand.solid );
			}
			catch ( Exception ex ) 
			{
				Logging.Log(this,"Error in Solid.Merged",ex.Message,LoggingType.Error);
			}
			if ( retSolid.solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "Merge operation failed." );
			}
			return retSolid;
		}

		/// <summary>
		/// Returns either a one-element list holding the union or a two-element list holding s1 and
		/// s2 themselves, not copies. Surface area decides: two unit cubes sharing a face have 6 +
		/// 6 = 12, their union 2x1x1 has 10, so they fuse. Two separate cubes give a union area of
		/// 12, which is not smaller, so both come back. Any exception yields null.
		/// </summary>
		public static SolidCollList UnionSplitt( Solid s1, Solid s2 )
		{
			try
			{
				var retList = new SolidCollList();
				var ret = Union( s1, s2 );
				// A union that fails IntegrityTest counts as "no fusion"; the inputs are returned
				// unchanged.
				if ( !ret.IntegrityTest )
				{
					var s1I = s1.IntegrityTest;
					var s2I = s2.IntegrityTest;

					int tt = retList.Add( s1 );
					retList.Add( s2 );
					var a1 = s1.Area();
					var a2 = s2.Area();
					return retList;
				}

				var unionOfVol = s1.Area() + s2.Area();
				var unionVol = ret.Area();

				// Fusion needs the area to shrink by more than 1e-4 and a union with
				// non-negligible area.
				if ( Math.Abs( unionOfVol ) > Math.Abs( unionVol ) + 0.0001
					&& Math.Abs( unionVol ) > 0.0001 )
				{
					int tt = retList.Add( ret );
				}
				else
				{
					retList.Add( s1 );
					retList.Add( s2 );
				}
				return retList;
			}
			catch ( Exception ex )
			{
				Logging.Log( null, "solid error !", ex.Message, LoggingType.Error );
				return null;
			}
		}

		/// <summary>
		/// Fuses the solids of a list greedily and returns the pieces that remain. Empty solids are
		/// removed from the caller's list itself before work starts. Any exception yields an empty
		/// list.
		/// </summary>
		public static SolidCollList Union( SolidCollList toUnion )
		{
			try
			{
				var retList = new SolidCollList() ;

				if ( toUnion.Count < 1 ) return retList;

				var emptys = new SolidCollList() ;

				foreach ( Solid solid in toUnion )
				{
					if ( solid.IsEmpty )
					{
						int tt = emptys.Add( solid );
					}
				}
				if ( emptys.Count > 0 )
					foreach ( Solid solid in emptys )
					{
						toUnion.Remove( solid );
					}
				// After removing empties, one solid is returned as is, and two go through
				// UnionSplitt, falling back to the input list when that returns null.
				if ( toUnion.Count == 1 )
				{
					retList.Add( toUnion[ 0 ] );
					return retList;
				}
				if ( toUnion.Count == 2 )
				{
					retList = UnionSplitt( toUnion[ 0 ], toUnion[ 1 ] );
					return retList == null 
						? toUnion 
						: retList;
				}

				var baseSolidColl = new SolidCollList() ;

				for ( int i = 0; i < toUnion.Count; i++ )
				{
					baseSolidColl.Add( toUnion[ i ] );
				}

				int fused = 0;
				// Each pass shrinks baseSolidColl by one, because it either removes the head
				// (moved to the result) or removes the head's partner, so the loop ends. For A, B,
				// C where A fuses with C: [AC, B], then AC is tried against B.
				while ( baseSolidColl.Count > 0 )
				{
					var s1 = baseSolidColl[ 0 ];
					Solid s2 = null;
					SolidCollList ret2 = null;
					for ( int i = 1; i < baseSolidColl.Count; i++ )
					{
						Solid nextSolid = baseSolidColl[ i ];
						ret2 = UnionSplitt( s1, nextSolid );
						if ( ret2 != null && ret2.Count == 1 )
						{
							s1 = baseSolidColl[ 0 ];
							s2 = baseSolidColl[ i ];
							++fused;
							break;
						}
					}
					if ( s2 == null )
					{
						int indToAdd = retList.Add( s1 );
						baseSolidColl.Remove( s1 );
					}
					else
					{
						baseSolidColl.Remove( s2 );
						// The fused result replaces the head, so it is tried again against the
						// remaining solids on the next pass.
						baseSolidColl[ 0 ] = ret2[ 0 ];
					}
				}
				return retList;
			}
			catch
			{
				return new SolidCollList();
			}
		}

		/// <summary>
		/// 	Return union of two solids.
		/// </summary>
		/// <param name="lhs">Left side operand.</param>
		/// <param name="rhs">Right side operand.</param>
		/// <returns>Union of two operands.</returns>
		public static Solid Union( Solid lhs, Solid rhs )
		{
			return lhs.BooleanUnion( rhs );
		}

		/// <summary>
		/// Copies both operands and calls the virtual Union on the copy, which keeps the unchanged
		/// copy of this when the union fails its integrity test; the rhs copy is disposed by the
		/// using block.
		/// </summary>
		protected virtual Solid BooleanUnion( Solid rhs )
		{
			if ( solid == IntPtr.Zero || rhs.solid == IntPtr.Zero )
			{
				throw new BaseException("Solid is not initialized.");
			}
			Solid retSolid = new Solid( this );
			using ( Solid rhsHandle = new Solid( rhs ) )
			{
				retSolid.Union( rhsHandle );
			}
			if ( retSolid.solid == IntPtr.Zero )
			{
				throw new BaseException("Union operation failed.");
			}
			return retSolid;
		}

		/// <summary>
		/// 	Return intersection of two solids.
		/// </summary>
		/// <param name="lhs">Left side operand.</param>
		/// <param name="rhs">Right side operand.</param>
		/// <returns>Intersection of two operands.</returns>
		public static Solid Intersection( Solid lhs, Solid rhs )
		{
			return lhs.BooleanIntersection( rhs );
		}

		/// <summary>
		/// Same copy-then-operate pattern as BooleanUnion, with the rhs copy disposed in a finally
		/// block; Intersection itself does no integrity check.
		/// </summary>
		protected virtual Solid BooleanIntersection( Solid rhs )
		{
			if ( solid == IntPtr.Zero || rhs.solid == IntPtr.Zero )
			{
				throw new BaseException("Solid is not initialized.");
			}
			Solid retSolid = new Solid( this );
			Solid rhsHandle = new Solid( rhs );
			try
			{
				retSolid.Intersection( rhsHandle );
			}
			finally
			{
				(rhsHandle)?.Dispose();
			}
			if ( retSolid.solid == IntPtr.Zero )
			{
				throw new BaseException("Intersection operation failed.");
			}
			return retSolid;
		}

		/// <summary>
		/// 	Return merge (or fusion) of two solids.
		/// </summary>
		/// <param name="lhs">Left side operand.</param>
		/// <param name="rhs">Right side operand.</param>
		/// <returns>Merge of two operands. result param is equal to one of the operand. </returns>
		public static Solid Merge( Solid lhs, Solid rhs )
		{
			// Both operands are checked for a zero handle before any copy is made; the rhs copy is
			// disposed when the using block ends.
			if ( lhs.solid == IntPtr.Zero || rhs.solid == IntPtr.Zero )
			{
				throw new BaseException("Solid is not initialized.");
			}
			Solid retSolid = new Solid( lhs );
			using ( Solid rhsHandle = new Solid( rhs ) )
			{
				retSolid.Merged( rhsHandle );
			}
			if ( retSolid.solid == IntPtr.Zero )
			{
				throw new BaseException("Merge operation failed.");
			}
			return retSolid;
		}

		#endregion

		#region Affine transformations

		public void Rotate( Vector3 center, Vector3 axis, double angle )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			// Builds a rotation about the axis through center and applies it through the virtual
			// Transform, so a derived override also sees rotations.
			Brivelin.CyMath.Matrix4 m = Matrix4.Rotation( center, axis, angle );
			Transform( m );
		}

		/// <summary>
		/// Rotate on three angle
		/// </summary>
		/// <param name="rotationX">rotation about the x axis</param>
		/// <param name="rotationY">rotation about the y axis</param>
		/// <param name="rotationZ">rotation about the z axis</param>		
		public void Rotate( double rotationX,
		                    double rotationY,
		                    double rotationZ )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// The three angles go straight to the adapter; failures are only logged.
				OpenSolidAdapter.Rotate( solid, rotationX, rotationY, rotationZ );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Rotate",e.Message,LoggingType.Error);
			}
		}

		/// <summary>
		/// Returns rotated copy of a solid
		/// </summary>
		/// <param name="rotationX">rotation about the x axis</param>
		/// <param name="rotationY">rotation about the y axis</param>
		/// <param name="rotationZ">rotation about the z axis</param>
		/// <returns>Rotated copy.</returns>
		public Solid Rotated( double rotationX, double rotationY, double rotationZ )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			// Rotates a copy; if the adapter fails, the unrotated copy is returned.
			Solid cSolid = new Solid( this );
			try
			{
				OpenSolidAdapter.Rotate( cSolid.solid, rotationX, rotationY, rotationZ );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Rotate",e.Message,LoggingType.Error);
			}
			return cSolid;
		}

		/// <summary>
		/// 	Scalls an object in place.
		/// </summary>
		/// <param name="scaleFactor">Scalling factor.</param>
		public void Scale( double scaleFactor )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// Uniform scale applied by the adapter in place; the factor is not checked.
				OpenSolidAdapter.Scale( solid, scaleFactor );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Scale",e.Message,LoggingType.Error);
			}
		}

		/// <summary>
		/// 	Returns scaled copy of an Object.
		/// </summary>
		/// <param name="scaleFactor">Scalling factor.</param>
		/// <returns>Scaled object.</returns>
		public Solid Scaled( double scaleFactor )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			// Scales a copy; on adapter failure the unscaled copy is returned.
			var cSolid = new Solid( this );
			try
			{
				OpenSolidAdapter.Scale( cSolid.solid, scaleFactor );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Scale",e.Message,LoggingType.Error);
			}
			return cSolid;
		}

		/// <summary>
		/// 	Translates an object.
		/// </summary>
		/// <param name="translateX">Translation in x axes.</param>
		/// <param name="translateY">Translation in y axes.</param>
		/// <param name="translateZ">Translation in z axes.</param>
		public virtual void Translate( double translateX, double translateY, double translateZ )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// Virtual so derived solids can track translations; the base version moves the
				// native geometry in place.
				OpenSolidAdapter.Translate( solid, translateX, translateY, translateZ );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Translate",e.Message,LoggingType.Error);
			}
		}

		/// <summary>
		/// 	Returns translated copy of an Object.
		/// </summary>
		/// <param name="translateX">Translation in x axes.</param>
		/// <param name="translateY">Translation in y axes.</param>
		/// <param name="translateZ">Translation in z axes.</param>
		/// <returns>Translated Object.</returns>
		public virtual Solid Translated( double translateX, double translateY, double translateZ )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			// Translates a copy; on adapter failure the untranslated copy is returned.
			Solid cSolid = new Solid( this );
			try
			{
				OpenSolidAdapter.Translate( cSolid.solid, translateX, translateY, translateZ );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Translate",e.Message,LoggingType.Error);
			}
			return cSolid;
		}

		/// <summary>
		/// 	Translates an object.
		/// </summary>
		/// <param name="translationVector">Translation v.</param>
		public virtual void Translate( Vector3 translationVector )
		{
			// A null vector fails with NullReferenceException; the components are passed to the
			// virtual overload.
			this.Translate( translationVector.x, translationVector.y, translationVector.z );
		}

		/// <summary>
		/// 	Returns translated copy of an Object.
		/// </summary>
		/// <param name="translationVector">Translation v.</param>
		/// <returns>Translated Object.</returns>
		public Solid Translated( Vector3 translationVector )
		{
			// Goes through the virtual component overload, so a derived override also handles this
			// form.
			return this.Translated( translationVector.x, translationVector.y, translationVector.z );
		}

		/// <summary>
		/// 	Transforms an object.
		/// </summary>
		/// <param name="transformation">Transformation matrix.</param>
		public virtual void Transform( Matrix4 transformation )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// Applies the 4x4 matrix in place; Sweep and Rotate(center, axis, angle) both
				// depend on this method.
				OpenSolidAdapter.Transform( solid, transformation );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Transform",e.Message,LoggingType.Error);
			}
		}

		/// <summary>
		/// 	Returns transformed copy of an Object.
		/// </summary>
		/// <param name="transformation">Transformation matrix.</param>
		/// <returns>Transformed Object.</returns>
		public virtual Solid Transformed( Matrix4 transformation )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			// Transforms a copy; on adapter failure the untransformed copy is returned.
			Solid cSolid = new Solid( this );
			try
			{
				OpenSolidAdapter.Transform( cSolid.solid, transformation );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Transform",e.Message,LoggingType.Error);
			}
			return cSolid;
		}

		#endregion

		#region Properties

		public object MaterialInfo
		{
			get
			{
				return this.materialInfo;
			}
			set
			{
				this.materialInfo = value;
			}
		}

		/// <summary>
		/// User tag
		/// </summary>
		public object Tag
		{
			get
			{
				return this.tag;
			}
			set
			{
				this.tag = value;
			}
		}

		public Matrix34 TextureMatrixInverted
		{
			get
			{
				return this.textureMatrixInverted;
			}
			set
			{
				// Stores the reference as given, without cloning; VisualizationObject uses it for
				// UV generation whenever it is non-null.
				this.textureMatrixInverted = value;
			}
		}

		/// <summary>
		/// 	Holds true whenever solid is empty. True if empty;
		/// </summary>
		public bool IsEmpty
		{
			get
			{
				// Throws for a zero handle; otherwise asks the adapter.
				if ( solid == IntPtr.Zero )
				{
					throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
				}
				// Defaults to true, so an adapter failure makes the solid read as empty;
				// Union(SolidCollList) then drops it from its input.
				bool result = true;
				try
				{
					result = OpenSolidAdapter.IsEmpty( solid );
				}
				catch (Exception e )
				{
					Logging.Log(this,"Error in Solid.IsEmpty",e.Message,LoggingType.Error);
				}
				return result;
			}
		}

		/// <summary>
		/// 	Holds true whenever solid is valid. True if valid;
		/// </summary>
		public bool IntegrityTest
		{
			get
			{
				if ( solid == IntPtr.Zero )
				{
					throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
				}
				// An adapter exception returns false, so the Union and Difference variants that
				// test integrity treat a failing check as an invalid result and keep the old
				// geometry.
				bool retvalue = true;
				try
				{
					retvalue = OpenSolidAdapter.IntegrityTest( solid );
				}
				catch (Exception e )
				{
					Logging.Log(this,"Error in Solid.IntegrityTest",e.Message,LoggingType.Error);
					retvalue = false;
				}
				return retvalue;
			}
		}

		public bool IsPrimitve
		{
			get
			{
				// True when BooleanOperation classifies the solid as any kind other than Other.
				// Each call extracts all faces again through FacesPolys.
				return this.BooleanOperation( null ) != PrimitiveKind.Other;
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// 	Clears solid eg. make it empty.
		/// </summary>
		public void Clear()
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// Empties the native geometry but keeps the handle, so the solid can be rebuilt
				// afterwards, as Sweep and Dispose both do.
				OpenSolidAdapter.ClearSolid( solid );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Clear",e.Message,LoggingType.Error);
			}
		}

		/// <summary>
		/// 	Reverts solid.
		/// </summary>
		public void Revert()
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// Passes the handle to the adapter's Revert; failures are only logged.
				OpenSolidAdapter.Revert( solid );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Revert",e.Message,LoggingType.Error);
			}
		}

		/// <summary>
		/// Converts every native face with FacePoly and skips faces that have no valid outer
		/// contour. An adapter failure gives an empty list.
		/// </summary>
		public Poly3ExList FacesPolys()
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}

			Face[] faces = null;
			try
			{
				faces = OpenSolidAdapter.GetGeometry( solid );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.FacesPolys",e.Message,LoggingType.Error);
			}

			var retVal = new Poly3ExList();
			if ( faces == null || faces.Length == 0 )
			{
				return retVal;
			}

			foreach ( Face faceData in faces )
			{
				var face = this.FacePoly( faceData );
				if(face != null) retVal.Add( face );
			}
			return retVal;
		}

		/// <summary>
		/// With only true, the list keeps faces whose SurfaceNb equals materialID; with false, it
		/// keeps every other face. For example, id 2 with only false returns all faces not on
		/// material 2.
		/// </summary>
		public Poly3ExList GetFacesPolysMaterialSpecific( int materialID, bool only )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}

			Face[] faces = null;
			try
			{
				faces = OpenSolidAdapter.GetGeometry( solid );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.GetFacesPolysMaterialSpecific",e.Message,LoggingType.Error);
			}

			Poly3ExList retVal = new Poly3ExList();
			if ( faces == null || faces.Length == 0 )
			{
				return retVal;
			}

			foreach ( Face faceData in faces )
			{
				if ( only )
				{
					if ( faceData.SurfaceNb != materialID ) continue;
				}
				else
				{
					if ( faceData.SurfaceNb == materialID ) continue;
				}
				var face = this.FacePoly( faceData );
				if(face != null) retVal.Add( face );
			}
			return retVal;
		}

		/// <summary>
		/// Keeps faces whose outer-contour plane matches the given plane within 1e-5, through
		/// Plane.EqualsEx. A null plane fails with NullReferenceException once the first face is
		/// compared.
		/// </summary>
		public Poly3ExList GetFacesPolysPlaneSpecific( Plane plane )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}

			Face[] faces = null;
			try
			{
				faces = OpenSolidAdapter.GetGeometry( solid );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.GetFacesPolysPlaneSpecific",e.Message,LoggingType.Error);
			}

			var retVal = new Poly3ExList();
			if ( faces == null || faces.Length == 0 ) return retVal;
			foreach ( Face faceData in faces )
			{
				var face = this.FacePoly( faceData );
				if ( face != null && face.Contours.Count > 0 )
				{
					Plane tempPlane = face.Contours[ 0 ].GetPolygonPlane();
					if ( plane.EqualsEx( tempPlane, 0.00001 ) )
					{
						// The face added here comes from a second FacePoly call on the same Face
						// data rather than from the polygon just tested.
						int index = retVal.Add( this.FacePoly( faceData ) );
					}
				}
			}
			return retVal;
		}

		/// <summary>
		/// Builds a scene node with one geometry node per material slot, indexed by the face's
		/// SurfaceNb. Ids out of range fall back to slot 0. Vertex order is reversed and normals
		/// are negated for every loop. When textureMatrixInverted is set, UVs come from
		/// CalcUVMatrix. One used slot returns its node directly; several are grouped.
		/// </summary>
		public virtual ISceneNode VisualizationObject( IMaterialList materials )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}

			Face[] faces = null;
			try
			{
				faces = OpenSolidAdapter.GetGeometry( solid );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.VisualizationObject",e.Message,LoggingType.Error);
			}

			if ( faces == null || faces.Length == 0 )
			{
				return SceneManager.CreateGeometryNode();
			}
			// With no materials supplied, a single base material is created, so every face ends up
			// in slot 0.
			if ( materials == null || materials.Count <= 0 )
			{
				materials = new MaterialList();
				int tt = materials.Add( SceneManager.CreateBaseMaterial() );
			}

			int materialsUsedCount = 0;
			// Indexed by material slot; an entry stays null until a face uses that slot.
			IGeometryNode[] tempNodes = new IGeometryNode[materials.Count];

			// The first pass only creates nodes, so each slot that any face uses has a node before
			// vertices are added below.
			foreach ( Face faceData in faces )
			{
				int index = faceData.SurfaceNb;
				if ( index < 0 || index >= materials.Count )
					index = 0;
				if ( tempNodes[ index ] == null )
				{
					tempNodes[ index ] = SceneManager.CreateGeometryNode();
					tempNodes[ index ].Material = materials[ index ];
					tempNodes[ index ].SolidMaterialIndex = index;
					materialsUsedCount++;
				}
			}

			if ( textureMatrixInverted != null )
			{
				// texMatrix, the inverse of the stored matrix, is only used by CalcUVMatrix when
				// the transformed face normal is parallel to Z.
				Matrix34 texMatrix = Matrix34.Invert( textureMatrixInverted );
				foreach ( Face faceData in faces )
				{
					// Faces with no loops or an outer loop under 3 vertices add no geometry,
					// although they may already have created a node in the first pass.
					if ( faceData.loops == null || faceData.loops.Length < 1 || faceData.loops[ 0 ].vertexCount < 3 )
					{
						continue;
					}

					int index = faceData.SurfaceNb;
					if ( index < 0 || index >= materials.Count )
					{
						index = 0;
					}
					// A null UV matrix (degenerate face or a failure in CalcUVMatrix) makes this
					// face fall back to the u,v stored on the vertices.
					Matrix34 UVMatrix = this.CalcUVMatrix( faceData, texMatrix );

					Loop loop = faceData.loops[ 0 ];
					Array.Reverse( loop.vertices );
					foreach ( Vertex vertex in loop.vertices )
					{
						if ( UVMatrix != null )
						{
							Vector2 UV = UVMatrix.MultPointUV( vertex.x, vertex.y, vertex.z );
							tempNodes[ index ].AddVertex( vertex.x, vertex.y, vertex.z, -vertex.nx, -vertex.ny, -vertex.nz, UV.x, UV.y );
						}
						else
						{
							tempNodes[ index ].AddVertex( vertex.x, vertex.y, vertex.z, -vertex.nx, -vertex.ny, -vertex.nz, vertex.u, vertex.v );
						}
					}
					// Loops after the first are holes of the face, numbered from 0 for
					// AddHoleVertex.
					if ( faceData.loopCount > 1 )
					{
						for ( int i = 1; i < faceData.loopCount; ++i )
						{
							Loop loop2 = faceData.loops[ i ];
							Array.Reverse( loop2.vertices );
							foreach ( Vertex vertex in loop2.vertices )
							{
								if ( UVMatrix != null )
								{
									Vector2 UV = UVMatrix.MultPointUV( vertex.x, vertex.y, vertex.z );
									tempNodes[ index ].AddHoleVertex( i - 1, vertex.x, vertex.y, vertex.z, -vertex.nx, -vertex.ny, -vertex.nz, UV.x, UV.y );
								}
								else
								{
									tempNodes[ index ].AddHoleVertex( i - 1, vertex.x, vertex.y, vertex.z, -vertex.nx, -vertex.ny, -vertex.nz, vertex.u, vertex.v );
								}
							}
						}
					}

					// Closes the face in its node after the outer loop and all hole loops have
					// been added.
					tempNodes[ index ].AddFace();
				}
			}
			else
			{
				foreach ( Face faceData in faces )
				{
					if ( faceData.loops == null || faceData.loops.Length < 1 || faceData.loops[ 0 ].vertexCount < 3 )
					{
						continue;
					}

					int index = faceData.SurfaceNb;
					if ( index < 0 || index >= materials.Count )
					{
						index = 0;
					}

					// Without a texture matrix the stored vertex u,v are used as they are; the
					// one-loop and multi-loop branches differ only in also adding hole loops.
					if ( faceData.loopCount == 1 )
					{
						Array.Reverse( faceData.loops[ 0 ].vertices );
						foreach ( Vertex vertex in faceData.loops[ 0 ].vertices )
						{
							tempNodes[ index ].AddVertex( vertex.x, vertex.y, vertex.z, -vertex.nx, -vertex.ny, -vertex.nz, vertex.u, vertex.v );
						}
					}
					else
					{
						Loop loop = faceData.loops[ 0 ];
						Array.Reverse( loop.vertices );
						foreach ( Vertex vertex in loop.vertices )
						{
							tempNodes[ index ].AddVertex( vertex.x, vertex.y, vertex.z, -vertex.nx, -vertex.ny, -vertex.nz, vertex.u, vertex.v );
						}
						for ( int i = 1; i < faceData.loopCount; ++i )
						{
							Loop loop2 = faceData.loops[ i ];
							Array.Reverse( loop2.vertices );
							foreach ( Vertex vertex in loop2.vertices )
							{
								tempNodes[ index ].AddHoleVertex( i - 1, vertex.x, vertex.y, vertex.z, -vertex.nx, -vertex.ny, -vertex.nz, vertex.u, vertex.v );
							}
						}
					}

					tempNodes[ index ].AddFace();
				}
			}

			ISceneNode retObj = null;
			// The face list is non-empty at this point, so at least one node exists; with exactly
			// one used slot that node is returned without a group.
			if ( materialsUsedCount == 1 )
			{
				int index = 0;
				while ( index < materials.Count )
				{
					if ( tempNodes[ index ] != null )
					{
						retObj = tempNodes[ index ];
						break;
					}
					++index;
				}
			}
			else
			{
				retObj = SceneManager.CreateGroupNode();
				int index = 0;
				while ( index < materials.Count )
				{
					if ( tempNodes[ index ] != null )
					{
						int element = retObj.AddChild( tempNodes[ index ] );
					}
					++index;
				}
			}

			if ( retObj != null )
			{
				// The solid's tag is handed to the returned node by reference.
				retObj.Tag = this.tag;
			}
			return retObj;
		}

		public void SetMaterialID( int materialID )
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			try
			{
				// One material id for the whole solid, passed to the adapter's SetSurfaceNb;
				// failures are only logged.
				OpenSolidAdapter.SetSurfaceNb( solid, materialID );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.SetMaterialID",e.Message,LoggingType.Error);
			}
		}

		#endregion

		#region Inquiry

		/// <summary>
		/// 	Volume of solid.
		/// </summary>
		/// <returns>Volume of solid</returns>
		public double Volume()
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			// Returns 0 when the adapter throws, which looks the same as an empty solid.
			double volume = 0.0d;
			try
			{
				volume = OpenSolidAdapter.Volume( solid );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Volume",e.Message,LoggingType.Error);
			}
			return volume;
		}

		/// <summary>
		/// 	Center of mass of solid.
		/// </summary>
		public Vector3 CenterOfMass()
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			// The adapter writes into this vector; on failure null is returned instead.
			Vector3 center = new Vector3();
			try
			{
				OpenSolidAdapter.CenterOfMass( solid, center );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Volume",e.Message,LoggingType.Error);
				center = null;
			}
			return center;
		}

		/// <summary>
		/// Surface area of solid.
		/// </summary>
		public double Area()
		{
			if ( solid == IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			// Returns 0 when the adapter throws. UnionSplitt compares these areas to decide
			// whether two solids fuse.
			double area = 0.0d;
			try
			{
				area = OpenSolidAdapter.Area( solid );
			}
			catch (Exception e )
			{
				Logging.Log(this,"Error in Solid.Area",e.Message,LoggingType.Error);
			}
			return area;
		}
		#endregion

		#region Difference methods

		public bool ValidateDifferenceSolid( Solid parentSolid )
		{
			// Uses cntrMvDistance (0.01) as the extrusion depth.
			return ValidateDifferenceSolid( parentSolid, cntrMvDistance );
		}

		/// <returns>true if it maches else false</returns>
		public bool ValidateDifferenceSolid( Solid parentSolid, double extrudeFaces )
		{
			// For every face of this solid whose plane matches a face plane of parentSolid within
			// 1e-5, the outer contour is swept along that plane's normal by extrudeFaces, and the
			// slabs are unioned into this solid. Returns true if any face matched; a null parent
			// returns false.
			if ( parentSolid == null ) return false;
			var plyss = parentSolid.FacesPolys();
			var plyrs = FacesPolys();

			var sds = new SolidCollList();

			foreach ( Poly3Ex face in plyrs )
			{
				Poly3 cntr = face.Contours[ 0 ];
				var plyr = new Plane( cntr );
				foreach ( Poly3Ex face2 in plyss )
				{
					Plane plys = new Plane( face2.Contours[ 0 ] );
					// Only the first matching parent face counts per face of this solid, so each
					// face adds at most one slab.
					if ( plyr.EqualsEx( plys, 0.00001 ) )
					{
						var a = new Solid();
						a.Sweep( cntr, plyr.Normal * extrudeFaces );
						int tt = sds.Add( a );
						break;
					}
				}
			}

			if ( sds.Count > 0 )
			{
				foreach ( Solid sd in sds )
				{
					this.Union( sd );
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// dissects a solid and returns his dissected parts. 
		/// </summary>
		/// <param name="settings">settings controlling the dissection</param>
		/// <returns>list of disected parts</returns>
		public SolidCollList Dissect( DissectionSettings settings )
		{
			// When dissection is disabled the result is a one-element list with a clone. Otherwise
			// recursion starts with location optimisation on. A null settings object fails with
			// NullReferenceException.
			if ( !settings.Enabled )
			{
				SolidCollList retSc = new SolidCollList( 1 );
				int tt = retSc.Add( (Solid)this.Clone() );
				return retSc;
			}
			return DissectR( this, settings, new DissectionData( true ) );
		}

		/// <summary>
		/// Per-call recursion state passed by value, so changes made in one call reach only the
		/// calls it starts.
		/// </summary>
		public struct DissectionData
		{
			public bool OptimizeLocation;
			public int RecursionDepth;
			public bool SwapXY;
			public DissectionData( bool optimizeLocation )
			{
				this.OptimizeLocation = optimizeLocation;
				this.RecursionDepth = 0;
				this.SwapXY = false;
			}
			/// <summary>
			/// Child state: depth plus one, location optimisation off, SwapXY inherited. DissectR
			/// still re-aligns at depth 2.
			/// </summary>
			public DissectionData( DissectionData source )
			{
				this.OptimizeLocation = false;
				this.RecursionDepth = source.RecursionDepth + 1;
				this.SwapXY = source.SwapXY;
			}
			public override string ToString()
			{
				return string.Format( "{0} | {1} | {2}", this.OptimizeLocation, this.RecursionDepth, this.SwapXY );
			}
		}

		/// <summary>
		/// Cuts a solid into pieces along planes through its own vertex coordinates. Primitive
		/// pieces are kept; the others are dissected further. Adjacent prisms and cuboids are then
		/// fused back together. All cutting happens in a frame aligned to the largest downward
		/// face, and the result is moved back at the end.
		/// </summary>
		private static SolidCollList DissectR( Solid obj, DissectionSettings settings, DissectionData data )
		{
			SolidCollList solids = new SolidCollList();

			// A solid that already classifies as a primitive is returned as a clone before any
			// volume or depth check.
			if ( obj.IsPrimitve )
			{
				int ratrck = solids.Add( (Solid)obj.Clone() );
				return solids;
			}

			// A null return here or at the depth limit tells the calling DissectR to keep the
			// piece whole; at top level Dissect returns this null to its caller.
			if ( obj.Volume() < settings.MinDissectionVolume )
			{
				Logging.Log( null, "[Solid.Dissect]", "Skipped Dissection because Depth is too low", LoggingType.Warning );
				return null;
			}

			if ( data.RecursionDepth > 100 )
			{
				Logging.Log( null, "[Solid.Dissect]", "Maximum reursion depth reached, aborting ", LoggingType.Warning );
				return null;
			}

			Poly3ExList faces_temp = obj.FacesPolys();
			var facesBottomPolys = new Poly3ExList();

			foreach ( Poly3Ex face in faces_temp )
			{
				// Only faces whose normal is near -Z are alignment candidates; without any, an
				// empty list (not null) is returned.
				if ( face.GetPolygonPlane().Normal.NearEqual( Vector3.negativeUnitZ ) )
				{
					int ret = facesBottomPolys.Add( face );
				}
			}

			if ( facesBottomPolys.Count == 0 )
			{
				Logging.Log( null, "[Solid.Dissect]", "no large enaugh polys found", LoggingType.Warning );
				return solids;
			}
			Poly3Ex facesPoly;
			if ( facesBottomPolys.Count > 1 )
			{
				facesPoly = facesBottomPolys.GetLargestPoly();
			}
			else
			{
				facesPoly = facesBottomPolys[ 0 ];
			}

			double zrotAngle = 0;
			var scaleVec = new Vector3();
			var translVector = new Vector3();

			// Alignment happens at the top call and again at depth 2. The polygon copies are moved
			// so the chosen edge's p1 is the origin, rotated about Z by that edge's angle, then
			// shifted so their bounding-box minimum is the origin. Otherwise the three offsets
			// stay zero and the transforms below change nothing.
			if ( data.OptimizeLocation || data.RecursionDepth == 2 )
			{
				var optiEdge = facesPoly.Contours[ 0 ].GetRightAngleEdge();
				if ( optiEdge == null ) optiEdge = facesPoly.Contours[ 0 ].GetLongestEdge();

				scaleVec.CopyValuesFrom( optiEdge.p1 );
				zrotAngle = -optiEdge.Angle;

				faces_temp.Translate( -scaleVec );
				faces_temp.Rotate( Vector3.zeroVector, Vector3.unitZ, -zrotAngle );


				var bbox = faces_temp.GetBBox();
				translVector.CopyValuesFrom( bbox.min );
				faces_temp.Translate( -translVector );
			}

			// create line3s from the the PolysExes
			var xs = new DoubleList();
			var ys = new DoubleList();
			var zs = new DoubleList();

			foreach ( Poly3Ex facePoly in faces_temp )
			{
				foreach ( Poly3 poly in facePoly.Contours )
				{
					// Collinear points are removed first so that vertices in the middle of
					// straight edges do not create extra cut planes.
					poly.Points.RemoveColinearPoints( poly.Closed );// remove colinear points at poly
					foreach ( Vector3 vec in poly.Points )
					{
						int x = xs.Add( vec.x );
						int y = ys.Add( vec.y );
						zs.Add( vec.z );
					}
				}
			}

			// Values within SplitMarkTolerance count as one, and each list is sorted ascending,
			// which SliceSolids relies on.
			xs.RemoveDuplicates( settings.SplitMarkTolerance );
			ys.RemoveDuplicates( settings.SplitMarkTolerance );
			zs.RemoveDuplicates( settings.SplitMarkTolerance );
			xs.Sort();
			ys.Sort();
			zs.Sort();

			// remove the first and last elemts because absulute max distance == solid start and end
			if ( xs.Count > 1 )
			{
				xs.RemoveAt( xs.Count - 1 );
				xs.RemoveAt( 0 );
			}
			if ( ys.Count > 1 )
			{
				ys.RemoveAt( ys.Count - 1 );
				ys.RemoveAt( 0 );
			}
			if ( zs.Count > 1 )
			{
				zs.RemoveAt( zs.Count - 1 );
				zs.RemoveAt( 0 );
			}

			bool dontSplit = false;
			// With no interior coordinate on any axis there is nothing to cut, and later recursion
			// is suppressed.
			if ( xs.Count == 0 && ys.Count == 0 && zs.Count == 0 ) dontSplit = true;

			// A clone of the solid is moved into the aligned frame with the same three steps
			// applied to the polygon copies above.
			int newIndex = solids.Add( (Solid)obj.Clone() );
			//transform back return
			solids.Translate( -scaleVec );
			solids.Rotate( Vector3.zeroVector, Vector3.unitZ, -zrotAngle );
			solids.Translate( -translVector );

			SolidCollList dissectedSolids, dissectedSolidsTemp, dissectedSolidsTemp2;
			// Y is sliced before X when SwapXY is set or when there are more Y cut positions; Z is
			// always sliced last. Lists consumed by SliceSolids are cleared with disposal, and
			// lists passed through unchanged are cleared without it, so solids still in use are
			// not disposed.
			if ( data.SwapXY || ys.Count > xs.Count )
			{
				dissectedSolidsTemp = new SolidCollList();
				if ( ys.Count > 0 )
				{
					SliceSolids( solids, ys, Util.AxisType.Y, dissectedSolidsTemp );
					solids.ClearAndDispose();
				}
				else
				{
					dissectedSolidsTemp.AddRange( solids );
					solids.Clear();
				}

				dissectedSolidsTemp2 = new SolidCollList();
				if ( xs.Count > 0 )
				{
					SliceSolids( dissectedSolidsTemp, xs, Util.AxisType.X, dissectedSolidsTemp2 );
					dissectedSolidsTemp.ClearAndDispose();
				}
				else
				{
					dissectedSolidsTemp2.AddRange( dissectedSolidsTemp );
					dissectedSolidsTemp.Clear();
				}
				dissectedSolids = dissectedSolidsTemp2;
			}
			else
			{
				dissectedSolidsTemp = new SolidCollList();
				if ( xs.Count > 0 )
				{
					SliceSolids( solids, xs, Util.AxisType.X, dissectedSolidsTemp );
					solids.ClearAndDispose();
				}
				else
				{
					dissectedSolidsTemp.AddRange( solids );
					solids.Clear();
				}

				dissectedSolidsTemp2 = new SolidCollList();
				if ( ys.Count > 0 )
				{
					SliceSolids( dissectedSolidsTemp, ys, Util.AxisType.Y, dissectedSolidsTemp2 );
					dissectedSolidsTemp.ClearAndDispose();
				}
				else
				{
					dissectedSolidsTemp2.AddRange( dissectedSolidsTemp );
					dissectedSolidsTemp.Clear();
				}
				dissectedSolids = dissectedSolidsTemp2;
			}

			// z axis
			var dissSolidResult = new SolidCollList();
			if ( zs.Count > 0 )
			{
				SliceSolids( dissectedSolids, zs, Util.AxisType.Z, dissSolidResult );
				dissectedSolids.ClearAndDispose();
			}
			else
			{
				dissSolidResult.AddRange( dissectedSolids );
				dissectedSolids.Clear();
			}

			foreach ( Solid newSolid in dissSolidResult )
			{
				// Primitive slices are kept. If slicing left only one non-primitive piece, the
				// first time sets SwapXY so the recursion tries the other axis order, and the
				// second time stops further recursion.
				if ( newSolid.IsPrimitve )
				{
					int ret = solids.Add( newSolid );
				}
				else
				{
					if ( dissSolidResult.Count == 1 )
					{
						if ( !data.SwapXY )
						{
							data.SwapXY = true;
						}
						else
						{
							dontSplit = true;
						}
					}
					SolidCollList cutSolidList = null;
					if ( !dontSplit )
						cutSolidList = DissectR( newSolid, settings, new DissectionData( data ) );

					// A null or empty result from the recursion keeps the unsplit piece instead.
					if ( cutSolidList != null && cutSolidList.Count > 0 )
						solids.AddRange( cutSolidList );
					else
					{
						int ret = solids.Add( newSolid );
					}
				}
			}

			dissSolidResult.Clear();
			// Fusion happens in the aligned frame; the three transforms after it undo the
			// alignment in reverse order with opposite signs.
			AdjustPrimitives( solids, settings );

			solids.Translate( translVector );
			solids.Rotate( Vector3.zeroVector, Vector3.unitZ, zrotAngle );
			solids.Translate( scaleVec );

			return solids;
		}

		/// <summary>
		/// Skipped when there are more solids than OptimzationMaxElements. Each solid's tag is
		/// replaced by a FaceInfo snapshot, then AdjustPrimitivesRaw runs repeatedly, fusing at
		/// most one pair per run, until a run fuses nothing or OptimzationMaxIterations runs have
		/// been made.
		/// </summary>
		private static void AdjustPrimitives( SolidCollList solids, DissectionSettings settings )
		{
			if ( solids.Count > settings.OptimzationMaxElements ) return;

			foreach ( Solid sol in solids )
			{
				sol.tag = new FaceInfo( sol );
			}

			bool ret;
			int count = 0;
			do
			{
				ret = AdjustPrimitivesRaw( solids );
				++count;
				if ( !ret ) break;
			}
			while ( count < settings.OptimzationMaxIterations );
			if ( count >= settings.OptimzationMaxIterations )
			{
				Logging.Log( null, "[Solid.AdjustPrimMats]", "Prim opt not finished caused rec depth", LoggingType.Warning );
			}
		}

		/// <summary>
		/// Fasst gleiche Primitves zusammen so das die anzahl geringer wird.
		/// </summary>
		/// <param name="solids"></param>
		private static bool AdjustPrimitivesRaw( SolidCollList solids )
		{
			// Finds the first prism or cuboid that shares a face with another solid of the same
			// kind and whose union is non-empty, valid and, after ChkVtcs, still of that kind.
			// Both originals are disposed and removed, and the union is appended with its own
			// FaceInfo tag. Returns true when such a fusion was made.
			SolidCollList fusionSolids = null;
			SolidCollList toFusACoords = null;
			SolidCollList toFusBCoords = null;

			foreach ( Solid sol in solids )
			{
				FaceInfo vs = sol.tag as FaceInfo;
				if ( vs == null ) continue;

				#region plane specific part

				if ( vs.Kind == PrimitiveKind.Prism || vs.Kind == PrimitiveKind.Cuboid )
				{
					foreach ( Solid solCheck in solids )
					{
						if ( sol == solCheck ) continue;
						FaceInfo vSCheck = solCheck.tag as FaceInfo;
						if ( vSCheck == null || vs.Kind != vSCheck.Kind ) continue;
						bool fuse = false;

						foreach ( Poly3Ex pl2 in vs.Faces )
						{
							foreach ( Poly3Ex pc2 in vSCheck.Faces )
							{
								// A shared face means opposite normals, read from the FaceInfo
								// tags, and equal outer-contour points. For two unit cubes side by
								// side along X, the first cube's +X face and the second's -X face
								// both qualify.
								if ( FaceInfo.Normal( pl2 ).NearEqual( FaceInfo.InvertedNormal( pc2 ) )
									&& pl2.Contours[ 0 ].AllPointsEqual( pc2.Contours[ 0 ],true ) )
								{
									// Neighbours with the same bottom z go into the first list,
									// and the combined list tries them before the others.
									if ( Util.NearEqual( vs.Bounds.min.z, vSCheck.Bounds.min.z ) )
									{
										if ( toFusACoords == null ) toFusACoords = new SolidCollList();
										int ret = toFusACoords.Add( solCheck );
									}
									else
									{
										if ( toFusBCoords == null ) toFusBCoords = new SolidCollList();
										int ret = toFusBCoords.Add( solCheck );
									}
									fuse = true;
								}
								if ( fuse ) break;
							}
							if ( fuse ) break;
						}
					}

					SolidCollList toFus = null;

					if ( toFusACoords != null && toFusBCoords != null )
					{
						toFusACoords.AddRange( toFusBCoords );
						toFus = toFusACoords;
					}
					else if ( toFusACoords != null ) toFus = toFusACoords;
					else if ( toFusBCoords != null ) toFus = toFusBCoords;

					if ( toFus != null )
					{
						foreach ( Solid solToFus in toFus )
						{
							Solid unify = Union( sol, solToFus );

							// An empty or invalid union is disposed and the next candidate is
							// tried.
							if ( unify.IsEmpty || !unify.IntegrityTest )
							{
								unify.Dispose(); // dieser kann disposed werden weal wir überschreiben würden
								continue;
							}

							// Merges coplanar faces of the union so it can classify as the same
							// kind. Two unit cubes give a top face split into two squares; after
							// merging, the six faces of a 2x1x1 box remain, so it is a Cuboid
							// again.
							ChkVtcs( ref unify );
							FaceInfo vsUnif = new FaceInfo( unify );

							if ( vsUnif.Kind != vs.Kind )
							{
								unify.Dispose();
								continue;
							}

							unify.tag = vsUnif;
							// Records the solid, its partner and their union, and stops at the
							// first accepted fusion.
							fusionSolids = new SolidCollList( 3 );
							fusionSolids.Add( sol );
							int ret = fusionSolids.Add( solToFus );
							int ret2 = fusionSolids.Add( unify );
							break;
						}
					}
					if ( fusionSolids != null ) break;
				}

				#endregion
			}

			if ( fusionSolids != null )
			{
				// Both originals are disposed and removed and the union is added, so the list
				// shrinks by one per successful run.
				if ( fusionSolids.Count == 3 )
				{
					if ( fusionSolids[ 0 ] != null )
					{
						fusionSolids[ 0 ].Dispose();
						solids.Remove( fusionSolids[ 0 ] );
					}
					if ( fusionSolids[ 1 ] != null )
					{
						fusionSolids[ 1 ].Dispose();
						solids.Remove( fusionSolids[ 1 ] );
					}
					if ( fusionSolids[ 2 ] != null )
					{
						int ret = solids.Add( fusionSolids[ 2 ] );
					}
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Merges pairs of faces with equal normals that share an edge into one polygon, then
		/// rebuilds the solid from the merged polygons plus the outer contours of all untouched
		/// faces. The caller's reference is replaced only if the rebuilt solid is non-empty and
		/// valid. Face holes are not carried over, since only Contours[0] is used.
		/// </summary>
		private static void ChkVtcs( ref Solid solid )
		{
			FaceInfo temp = new FaceInfo( solid );
			Poly3ExList toRepl = null;
			Poly3List polysNew = null;

			foreach ( Poly3Ex poly3_1 in temp.Faces )
			{
				foreach ( Poly3Ex poly3_2 in temp.Faces )
				{
					if ( (object)poly3_1 == (object)poly3_2 ) continue;

					if ( FaceInfo.Normal( poly3_1 ).NearEqual( FaceInfo.Normal( poly3_2 ) ) )
					{
						if ( toRepl != null )
						{
							// A face already consumed as the second partner of an earlier merge is
							// not merged again.
							if ( toRepl.Contains( poly3_2 ) ) continue;
						}

						Line3List l1 = poly3_1.Contours[ 0 ].GetEdges();
						Line3List l2 = poly3_2.Contours[ 0 ].GetEdges();
						Line3 cline = null;
						foreach ( Line3 edge in l1 )
						{
							foreach ( Line3 edge2 in l2 )
							{
								if ( edge.NearEqual( edge2, true ) )
								{
									cline = edge;
									break;
								}
							}
							if ( cline != null ) break;
						}

						if ( cline != null )
						{
							//merge the polys
							var newpoly = new Poly3();
							newpoly.Closed = true;

							var p1Index = poly3_1.Contours[ 0 ].Points.IndexOf( cline.p1, true );
							var p2Index = poly3_1.Contours[ 0 ].Points.IndexOf( cline.p2, true );
							var p12Index = poly3_2.Contours[ 0 ].Points.IndexOf( cline.p1, true );
							var p22Index = poly3_2.Contours[ 0 ].Points.IndexOf( cline.p2, true );

							// Each polygon's points are appended from an index chosen from where
							// the shared edge's endpoints lie. For example, in square [A,B,C,D]
							// with shared edge C to B (indices 2 and 1), appending starts at index
							// 2; the wrap-around edge (index 0 with the last index) also starts at
							// p1's index.
							if ( p1Index > p2Index || ( p1Index == 0 && p2Index == poly3_1.Contours[ 0 ].Points.Count - 1 ) )
							{
								newpoly.Points.AddRange( poly3_1.Contours[ 0 ].Points, p1Index );
							}
							else
							{
								newpoly.Points.AddRange( poly3_1.Contours[ 0 ].Points, p2Index );
							}

							if ( p12Index > p22Index || ( p12Index == 0 && p22Index == poly3_2.Contours[ 0 ].Points.Count - 1 ) )
							{
								newpoly.Points.AddRange( poly3_2.Contours[ 0 ].Points, p12Index );
							}
							else
							{
								newpoly.Points.AddRange( poly3_2.Contours[ 0 ].Points, p22Index );
							}

							newpoly.RemoveUnnecessaryPoints();

							// The merged polygon must have the same normal as the first face, or
							// the opposite normal (then it is reversed); otherwise the pair is not
							// merged.
							Plane newP = newpoly.GetPolygonPlane();
							bool success = false;
							if ( newP.Normal.NearEqual( FaceInfo.Normal( poly3_1 ) ) )
							{
								success = true;
							}
							else if ( newP.Normal.NearEqual( FaceInfo.InvertedNormal( poly3_1 ) ) )
							{
								newpoly.Revert();
								success = true;
							}
							if ( success )
							{
								if ( polysNew == null ) polysNew = new Poly3List();
								polysNew.Add( newpoly );

								if ( toRepl == null ) toRepl = new Poly3ExList();
								int ret = toRepl.Add( poly3_1 );
								int ret2 = toRepl.Add( poly3_2 );
								break;
							}
						}
					}
				}
			}

			if ( toRepl != null && polysNew != null )
			{
				foreach ( Poly3Ex poly3 in temp.Faces )
				{
					if ( !toRepl.Contains( poly3 ) )
					{
						Poly3 tpoly = poly3.Contours[ 0 ];
						tpoly.Points.RemoveColinearPoints( tpoly.Closed );
						int ret = polysNew.Add( tpoly );
					}
				}
				Solid useless = new Solid();
				useless.Construct( polysNew );

				// A rebuilt solid that is empty or fails the integrity test is not used, and the
				// original solid stays in place.
				if ( useless.IsEmpty || !useless.IntegrityTest ) return;
				solid.Dispose();
				solid = useless;
			}
		}

		private static void SliceSolids( SolidCollList origSolids, DoubleList slicesAlongAxis, Util.AxisType axis, SolidCollList slicedResult )
		{
			// Does nothing when the inputs, the positions or the output list are null or empty.
			if ( origSolids == null || origSolids.Count == 0 ) return;
			if ( slicesAlongAxis == null || slicesAlongAxis.Count == 0 ) return;
			if ( slicedResult == null ) return;

			// One axis-aligned plane per position, built from the unit axis and the position
			// value.
			var slicePlanes = new System.Collections.Generic.List<Plane>( slicesAlongAxis.Count );

			foreach ( double separation in slicesAlongAxis )
			{
				Plane slicePlane = null;
				switch ( axis )
				{
				case Util.AxisType.X:
					slicePlane = new Plane( Vector3.unitX, separation );
					break;
				case Util.AxisType.Y:
					slicePlane = new Plane( Vector3.unitY, separation );
					break;
				case Util.AxisType.Z:
					slicePlane = new Plane( Vector3.unitZ, separation );
					break;
				}
				if ( slicePlane != null ) slicePlanes.Add( slicePlane );
			}

			// Cuts each solid with the planes in ascending order. Each time the lower part becomes
			// a finished piece, and cutting continues on the upper part. For example, a box from x
			// 0 to 6 cut at 2 and 4 gives the pieces 0..2, 2..4 and 4..6.
			foreach ( Solid origSolid in origSolids )
			{
				// Works on a clone, so the input solids stay intact for the caller to dispose.
				Solid toSplit = (Solid)origSolid.Clone();

				bool origSucced = true;
				double vol = toSplit.Volume();
				for ( int i = 0; i < slicePlanes.Count; ++i )
				{
					var slicePlane = slicePlanes[ i ];
					var uppr = new Solid();
					var unde = new Solid();
					// Splits a copy so toSplit stays usable when a cut fails.
					var toSplitForBounds = new Solid( toSplit );
					toSplitForBounds.Split( slicePlane, uppr, unde, -1 );
					toSplitForBounds.Dispose();

					double uppV = uppr.Volume();
					double undV = unde.Volume();
					// A cut counts only if at least one part is non-empty and the part volumes add
					// up to the volume before the cut within Util.NearEqual; otherwise that plane
					// is skipped.
					if ( ( uppr.IsEmpty && unde.IsEmpty )
							|| !Util.NearEqual( vol, uppV + undV )  )
					{
						uppr.Dispose();
						unde.Dispose();
						// If the last plane fails, the remaining piece goes into the result whole,
						// and origSucced keeps it from being disposed because the result list now
						// owns it.
						if ( i == slicePlanes.Count - 1 )
						{
							origSucced = false;
							int ret = slicedResult.Add( toSplit );
						}
					}
					else
					{
						if ( !unde.IsEmpty ) slicedResult.Add( unde );
						else unde.Dispose();

						if ( i == slicePlanes.Count - 1 )
						{
							if ( !uppr.IsEmpty ) slicedResult.Add( uppr );
							else uppr.Dispose();
						}
						else
						{
							if ( !uppr.IsEmpty )
							{
								toSplit.Dispose();
								toSplit = (Solid)uppr.Clone();
								vol = uppV;
							}
							else
							{
								// Nothing lies above this plane, so none of the higher planes can
								// cut anything.
								uppr.Dispose();
								break;
							}
						}
					}
				}

				// The working piece is disposed only when it was not handed to the result.
				if ( origSucced )
					toSplit.Dispose();
			}
		}

		#endregion

		#region Private stuff

		/// <summary>
		/// Creates the plane through p1 with the direction from p1 to p2 as normal
		/// </summary>
		private static Plane CreatePlane( Vector3 p1, Vector3 p2 )
		{
			// The plane's normal is the unit vector from p1 to p2. For p1 (0,0,0) and p2 (5,0,0)
			// that is (1,0,0) through the origin.
			Vector3 normal = p2 - p1;
			normal.Normalize();
			return new Plane( normal, p1 );
		}

		/// <summary>
		/// Creates the separation plane at the corner point between two edges
		/// </summary>
		private static Plane CreatePlane( Vector3 previous, Vector3 corner, Vector3 next )
		{
			// Takes the unit point towards the previous vertex and the unit point towards the next
			// vertex and uses their normalized difference as the normal through the corner. For
			// corner (0,0,0), previous (-2,0,0) and next (0,3,0): (0,1,0) - (-1,0,0) = (1,1,0),
			// about (0.707,0.707,0), the 45 degree mitre of a right angle.
			Line3 toPrevious = new Line3( corner, previous );
			Line3 toNext = new Line3( corner, next );
			Vector3 previousPoint = toPrevious.CreateCollinearPoint( 1.0d );
			Vector3 normal = toNext.CreateCollinearPoint( 1.0d ) - previousPoint;
			normal.Normalize();
			return new Plane( normal, corner );
		}

		/// <summary>
		/// Calculates the UV matrix of a face; returns null if there is any error
		/// </summary>
		/// <param name="Face"></param>
		/// <param name="texMatInv"></param>
		private Matrix34 CalcUVMatrix( Face Face, Matrix34 texMatInv )
		{
			// Finds the face normal from the first triple of consecutive outer-loop vertices with
			// a non-zero cross product. It maps that normal through textureMatrixInverted and
			// builds rotations taking the mapped normal onto Z, then returns textureMatrixInverted
			// times that rotation. Any exception returns null, and VisualizationObject then uses
			// the stored u,v.
			try
			{
				Vector3 normal = null;
				Loop loop = Face.loops[ 0 ];
				int len = loop.vertexCount - 2;
				for ( int i = 0; i < len && normal == null; ++i )
				{
					int next = i + 2;
					if ( next >= loop.vertexCount )
						next = 0;
					Vertex p1 = loop.vertices[ i ];
					Vertex p2 = loop.vertices[ i + 1 ];
					Vertex p3 = loop.vertices[ next ];

					Vector3 p1p2 = new Vector3( p2.x - p1.x, p2.y - p1.y, p2.z - p1.z );
					Vector3 p2p3 = new Vector3( p3.x - p2.x, p3.y - p2.y, p3.z - p2.z );
					normal = Vector3.Normalize( Vector3.CrossProduct( p1p2, p2p3 ) );
					// A near-zero cross product means the three points are collinear, so the next
					// triple is tried.
					if ( normal.Length < 1e-8 )
						normal = null;
				}
				if ( normal == null )
				{
					return null;
				}

				Vector3 normalTexCor = new Vector3( normal );
				if ( textureMatrixInverted != null )
				{
					normalTexCor = textureMatrixInverted.MultNormalNotNormalize( normal );
				}

				Matrix34 rotMatrix = new Matrix34();
				double lengthNormalTexCorQ = Math.Sqrt( normalTexCor.x * normalTexCor.x + normalTexCor.y * normalTexCor.y );
				// Uses the length in XY, q, and the full length L of the mapped normal. For
				// (1,0,0): q = 1 and L = 1, so the Z rotation gets sin 0, cos -1 and the X
				// rotation gets sin 0, cos -1.
				if ( lengthNormalTexCorQ > 1e-8 )
				{
					// transform normal to (0,0,1)
					// ry
					double lengthNormalTexCor = Math.Sqrt( lengthNormalTexCorQ * lengthNormalTexCorQ + normalTexCor.z * normalTexCor.z );
					double cos_1 = -lengthNormalTexCorQ / lengthNormalTexCor;
					double sin_1 = normalTexCor.z / lengthNormalTexCor;
					// rz
					double cos_2 = -normalTexCor.x / lengthNormalTexCorQ;
					double sin_2 = normalTexCor.y / lengthNormalTexCorQ;
					Matrix34 RZ = Matrix34.RotationZ( sin_2, cos_2 );
					rotMatrix *= RZ;
					RZ = Matrix34.RotationX( sin_1, cos_1 );
					rotMatrix *= RZ;
				}
				else
				{
					// When the mapped normal is already along Z, a parity test decides whether an
					// X rotation is added. The count starts at 1 and goes up by one for a negative
					// lambda and by one for a negative z. It is odd, so the rotation is added,
					// when both or neither condition holds: 1 or 3 rotate, 2 does not.
					Vector3 normalN = texMatInv.MultNormalNotNormalize( new Vector3( 0, 0, 1 ) );
					double test = Vector3.GetLambdaPlumb( new Vector3(), normalN, normal );
					int i = 1;
					if ( test < 0 )
					{
						i++;
					}
					if ( normalTexCor.z < 0 )
					{
						i++;
					}
					if ( i % 2 != 0 )
					{
						Matrix34 rotY = Matrix34.RotationX( -1, 0 );
						rotMatrix *= rotY;
					}
				}
				if ( textureMatrixInverted != null )
				{
					return textureMatrixInverted * rotMatrix;
				}
				else
				{
					return rotMatrix;
				}
			}
			catch
			{
			}
			return null;
		}

		/// <summary>
		/// Turns one native face into a Poly3Ex. The first loop, with its vertex order reversed,
		/// becomes the outer contour. Each later loop becomes a hole only when the outer contour is
		/// valid. Invalid loops are dropped, and null is returned when no valid outer contour
		/// exists.
		/// </summary>
		private Poly3Ex FacePoly( Face face )
		{
			Poly3Ex retPoly = new Poly3Ex();

			if ( face.loopCount == 1 )
			{
				Array.Reverse( face.loops[ 0 ].vertices );
				Poly3 cntr = new Poly3();
				foreach ( Vertex lp in face.loops[ 0 ].vertices )
				{
					var ret = cntr.Points.Add( new Vector3( lp.x, lp.y, lp.z ) );
				}
				cntr.Closed = true;

				if ( cntr.IsValid )
				{
					retPoly.AddContour( cntr );
				}
			}
			else
			{
				// With several loops, holes are only read when the outer loop gives a valid
				// contour, so a face with an invalid outer loop yields null even if its holes are
				// valid.
				Loop mLoop = face.loops[ 0 ];
				Array.Reverse( mLoop.vertices );
				Poly3 cntr = new Poly3();
				foreach ( Vertex lp in mLoop.vertices )
				{
					cntr.Points.Add( new Vector3( lp.x, lp.y, lp.z ) );
				}
				cntr.Closed = true;

				if ( cntr.IsValid )
				{
					retPoly.AddContour( cntr );

					for ( int i = 1; i < face.loopCount; ++i )
					{
						Loop loop = face.loops[ i ];
						Array.Reverse( loop.vertices );
						cntr = new Poly3();
						foreach ( Vertex lp in loop.vertices )
						{
							var ret = cntr.Points.Add( new Vector3( lp.x, lp.y, lp.z ) );
						}
						cntr.Closed = true;

						if ( cntr.IsValid )
						{
							retPoly.AddHole( cntr );
						}
					}
				}
			}
			if ( retPoly.ContourCount > 0 ) return retPoly;
			return null;
		}

		/// <summary>
		/// Classifies small polyhedra by face count, by the number of faces whose outer contour has
		/// three points, by the number of normals that have an opposite normal, and by a face with
		/// normal -Z. An empty or invalid solid and any solid with more than 7 faces is Other. A
		/// plane stored in a face's Tag by FaceInfo is used instead of recomputing it.
		/// </summary>
		private PrimitiveKind BooleanOperation( Poly3ExList faces )
		{
			if ( solid == System.IntPtr.Zero )
			{
				throw new InvalidSolidException( "" + this.GetType() + " was not intialised" );
			}
			PrimitiveKind retbo = PrimitiveKind.Other;
			if ( IsEmpty || !IntegrityTest )
			{
				return retbo;
			}

			try
			{
				if ( faces == null ) faces = this.FacesPolys();
				if ( faces.Count > 7 ) // max poss facces for a rect solid
				{
					return PrimitiveKind.Other;
				}
				int rect4Points4Sides = 0;
				Poly3 bottom = null;

				// The counter named rect4Points4Sides counts triangular outer contours; bottom
				// ends up as the last face whose normal is near -Z.
				Vector3List normals = new Vector3List( faces.Count );
				foreach ( Poly3Ex polz in faces )
				{
					Plane plane = polz.Tag as Plane;
					if ( plane == null ) plane = polz.GetPolygonPlane();
					int ret = normals.Add( plane.Normal );
					if ( polz.Contours[ 0 ].PointCount == 3 )
					{
						rect4Points4Sides += 1;
					}
					if ( plane.Normal.NearEqual( Vector3.negativeUnitZ ) )
					{
						bottom = polz.Contours[ 0 ];
					}
				}
				// Each normal is counted at most once, when some other normal is its opposite. A
				// cube counts 6. A triangular prism with caps on plus and minus Z counts 2,
				// because its three side normals have no opposite.
				int faceNotParalel = 0;
				foreach ( Vector3 v1 in normals )
				{
					foreach ( Vector3 v2 in normals )
					{
						if ( (object)v1 == (object)v2 ) continue;
						if ( v1.NearEqual( v2.Inverted() ) )
						{
							faceNotParalel += 1;
							break;
						}
					}
				}

				// Prism: 5 faces, one opposite pair, two triangles. Cuboid: 6 faces, all paired.
				// Pyramid: 5 faces, 4 triangles, a rectangular downward face. Heptahedron: 7
				// faces, 4 triangles, a rectangular downward face. Tetrahedron: 4 triangles with
				// one face pointing down.
				if ( faces.Count == 5 && faceNotParalel == 2 && rect4Points4Sides == 2 )
				{
					retbo = PrimitiveKind.Prism;
				}
				else if ( faces.Count == 6 && faceNotParalel == 6 )
				{
					retbo = PrimitiveKind.Cuboid;
				}
				else if ( faces.Count == 5 && rect4Points4Sides == 4 && bottom != null )
				{
					if ( bottom.IsRectangle )
						retbo = PrimitiveKind.Pyramid;
				}
				else if ( faces.Count == 7 && rect4Points4Sides == 4 && bottom != null )
				{
					if ( bottom.IsRectangle ) retbo = PrimitiveKind.Heptahedron;
				}
				else if ( faces.Count == 4 && rect4Points4Sides == 4 && bottom != null )
				{
					retbo = PrimitiveKind.Tetrahedron;
				}
			}
			catch (Exception e)
			{
				Logging.Log(this,"Error in Solid.BooleanOperation",e.Message,LoggingType.Error);
			}

			return retbo;
		}

		private enum PrimitiveKind
		{
			Other,
			Prism,
			Cuboid,
			Pyramid,
			Heptahedron,
			Tetrahedron
		}

		/// <summary>
		/// PolyBox treats CenterAndBottomPolyWinding and CenterAndTopPolyWinding specially;
		/// CenterOnly and RightHandUpwardFaceNormals both take its centre-only orientation branch.
		/// </summary>
		public enum PolyBoxAutoFaceOrientation
		{
			CenterOnly = 0,
			CenterAndBottomPolyWinding = 1,
			CenterAndTopPolyWinding = 2,
			// names of other versions the 013 files use: same-meaning values, the rest added at the end.
			RightHandUpwardFaceNormals
		}

		/// <summary>
		/// Snapshot of a solid's faces, bounding box and primitive kind, stored in Solid.tag during
		/// AdjustPrimitives. Each face's Tag is set to its plane, and that plane's Tag to the
		/// inverted normal, so Normal and InvertedNormal read them without recomputing.
		/// </summary>
		private class FaceInfo
		{
			public readonly Poly3ExList Faces;
			public readonly BBox3 Bounds;
			public readonly PrimitiveKind Kind;
			public FaceInfo( Solid solid )
			{
				Faces = solid.FacesPolys();
				// The bounding box's min.z is what AdjustPrimitivesRaw compares to prefer
				// neighbours on the same base level.
				Bounds = Faces.GetBBox();

				foreach ( Poly3Ex pl in Faces )
				{
					var pln = pl.GetPolygonPlane();
					pln.Tag = pln.Normal.Inverted();
					pl.Tag = pln;
				}

				// Runs after the tags are set, so BooleanOperation uses the tagged planes instead
				// of computing them again.
				Kind = solid.BooleanOperation( Faces );
			}

			/// <summary>
			/// Returns the normal of the plane stored in the tag of the face
			/// </summary>
			/// <param name="l"></param>
			/// <returns></returns>
			public static Vector3 Normal( Poly3Ex l )
			{
				// Returns null when the face is null or its Tag is not a Plane, which is the case
				// for faces not produced by a FaceInfo.
				if ( l != null )
				{
					Plane rp = l.Tag as Plane;
					if ( rp != null ) return rp.Normal;
				}
				return null;
			}

			/// <summary>
			/// Returns the inverted normal stored in the tag of the plane of the face
			/// </summary>
			/// <param name="l"></param>
			/// <returns></returns>
			public static Vector3 InvertedNormal( Poly3Ex l )
			{
				// Returns null unless the face was tagged by a FaceInfo, whose plane Tag holds the
				// inverted normal.
				if ( l != null )
				{
					Plane rp = l.Tag as Plane;
					if ( rp != null ) return rp.Tag as Vector3;
				}
				return null;
			}
		}

		#endregion
	}
}
