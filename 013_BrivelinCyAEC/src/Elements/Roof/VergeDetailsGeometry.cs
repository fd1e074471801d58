using System;
using System.Collections;
using System.Diagnostics;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using DoubleCollection = Brivelin.CyMath.Collections.DoubleList;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.Lib3D;
using GarmeZo;

namespace Brivelin.CyAEC.Elements.Roof
{
	#region Verge_CreaseNodesInfo
	/// <summary>
	/// Builds the reference ray of a roof edge and the two surface planes on either side of it.
	/// </summary>
	class Verge_CreaseNodesInfo
	{
		public Vector2 direction;

		public Verge_CreaseNodesInfo(Vector2 direction)
		{
			this.direction = direction;
		}

		public bool ComputeFrom(GarmeZoEdge refEdge, ref RayXYZ refline, ref PlanePN surfacePlane, ref PlanePN neighbourSurfacePlane)
		{
			try
			{
				surfacePlane = null;
				neighbourSurfacePlane = null;

				GarmeZoEdgeInfo parentEdgeInfo = refEdge.Info;
				// ComputeFrom always sets refline, surfacePlane and neighbourSurfacePlane on
				// success; on an exception false is returned and the planes may be null.
				refline = new RayXYZ(true, (Vector3)refEdge, refEdge.P2, refEdge);
				// Turns the ray so that it always points upward; the surface roles are swapped at
				// the same time so that each plane stays on the same side of the turned ray.
				if (refline.Dir.z < 0.0)
				{
					refline = RayXYZ.Turn180(refline);

					neighbourSurfacePlane = new PlanePN( refline.Org, parentEdgeInfo.ParentSurface.GetPolygonPlane().Normal, null );
					surfacePlane = new PlanePN( refline.Org, parentEdgeInfo.NeighbourSurface.GetPolygonPlane().Normal, null );
				}
				else
				{
					surfacePlane = new PlanePN( refline.Org, parentEdgeInfo.ParentSurface.GetPolygonPlane().Normal, null );
					neighbourSurfacePlane = new PlanePN( refline.Org, parentEdgeInfo.NeighbourSurface.GetPolygonPlane().Normal, null );
				}

				// Uses Dir unnormalised, so this is the midpoint of the edge only if Dir spans the
				// full edge.
				Vector3 midPoint = refline.Org + refline.Dir * 0.5;
				// Horizontal unit normal of the ray, scaled to 0.01, so each test point sits 0.02
				// to one side of the midpoint.
				Vector3 perpendicularVectorPlus = Vector3.Normalize( new Vector3( -refline.Dir.y, refline.Dir.x, 0 ) ) * 0.01;
				Vector3 perpendicularVectorMinus = perpendicularVectorPlus * -1d;
				Vector3 ptOffsetPlus = midPoint + perpendicularVectorPlus * 2.0;
				Vector3 ptOffsetMinus = midPoint + perpendicularVectorMinus * 2.0;

				Vector3 intersectPointForSurface = Vector3.PiercingVertialWidthPlane( ptOffsetPlus, surfacePlane.Point, surfacePlane.Normal );
				Vector3 intersectPointForNbrSurface = Vector3.PiercingVertialWidthPlane( ptOffsetMinus, neighbourSurfacePlane.Point, neighbourSurfacePlane.Normal );
				// If either piercing fails, both planes keep their origin at refline.Org.
				if ( intersectPointForSurface != null && intersectPointForNbrSurface != null )
				{
					// Moves the plane points only when each test point lies on its own surface.
					if ( parentEdgeInfo.ParentSurface.IsPointInside( intersectPointForSurface ) &&
						parentEdgeInfo.NeighbourSurface.IsPointInside( intersectPointForNbrSurface ) )
					{
						surfacePlane.Point = intersectPointForSurface;
						neighbourSurfacePlane.Point = intersectPointForNbrSurface;
					}
					else
					{
						// The offsets are swapped here, so each plane is tried on the opposite
						// side of the ray.
						ptOffsetPlus = midPoint + perpendicularVectorMinus * 2.0;
						ptOffsetMinus = midPoint + perpendicularVectorPlus * 2.0;
						surfacePlane.Point = Vector3.PiercingVertialWidthPlane( ptOffsetPlus, surfacePlane.Point, surfacePlane.Normal );
						neighbourSurfacePlane.Point = Vector3.PiercingVertialWidthPlane( ptOffsetMinus, neighbourSurfacePlane.Point, neighbourSurfacePlane.Normal );
					}
				}
				return true;
			}
			catch (Exception ex)
			{
				Logging.Log(refEdge, ex.StackTrace, LoggingType.ExceptionCaught);
			}
			return false;
		}
	}
	#endregion

	#region Verge_Crease_NodeRef
	/// <summary>
	/// Crease_NodeRef.<br></br>
	/// </summary>
	class VergeDetailsCrease_NodeRef
	{
		/// <summary>
		/// the edge.<br></br>
		/// </summary>
		public GarmeZoEdge parentEdge;

		/// <summary>
		/// the edge.<br></br>
		/// </summary>
		public GarmeZoEdge neighbourEdge;

		/// <summary>Initializes a new instance of the <see cref="VergeDetailsCrease_NodeRef"/> class.</summary>
		/// <param name="parentEdge">The parent edge.</param>
		/// <param name="neighbourEdge">The neighbour edge.</param>
		public VergeDetailsCrease_NodeRef(GarmeZoEdge parentEdge, GarmeZoEdge neighbourEdge)
		{
			this.parentEdge = parentEdge;
			this.neighbourEdge = neighbourEdge;
		}

		/// <summary>Gets the Crease_NodeRef from a NcNode.</summary>
		/// <param name="n">The NcNode.</param>
		/// <returns></returns>
		public static VergeDetailsCrease_NodeRef GetRef(NcNode n)
		{
			try
			{
				// A tag that is not a RayXYZ causes an exception that is logged, and the method
				// returns null.
				return ((n.Tag as RayXYZ).Tag) as VergeDetailsCrease_NodeRef;
			}
			catch (Exception ex)
			{
				Logging.Log(n, ex.StackTrace, LoggingType.ExceptionCaught);
			}
			return null;
		}

		/// <summary>Gets a value indicating whether this instance is ref line.</summary>
		/// <param name="n"></param>
		/// <param name="refLine">The ref line.</param>
		/// <param name="firlow">The firlow.</param>
		/// <returns>
		/// 	<c>true</c> if this instance is valid ref line else, <c>false</c>.
		/// </returns>
		public static bool GetRef(NcNode n, out RayXYZ refLine, out VergeDetailsCrease_NodeRef firlow)
		{
			// Both out values start as null, so a failed lookup never leaves stale references.
			refLine = null;
			firlow = null;
			try
			{
				refLine = n.Tag as RayXYZ;
				firlow = refLine.Tag as VergeDetailsCrease_NodeRef;
				// The result is true only when the ray's tag holds a VergeDetailsCrease_NodeRef;
				// refLine can be set even if the result is false.
				return (firlow != null);
			}
			catch (Exception ex)
			{
				Logging.Log(n, ex.StackTrace, LoggingType.ExceptionCaught);
			}
			return false;
		}
	}
	#endregion


	#region VergeDetailsPlanePair
	/// <summary>
	/// Holds a pair of planes.<br></br>
	/// </summary>
	class VergeDetailsPlanePair
	{
		public PlanePN surfacePlane;
		public PlanePN neighbourSurfacePlane;

		public VergeDetailsPlanePair(PlanePN surfacePlane, PlanePN neighbourSurfacePlane)
		{
			this.surfacePlane = surfacePlane;
			this.neighbourSurfacePlane = neighbourSurfacePlane;
		}
	}
	#endregion


	#region VergeDetails_ParamBase
	/// <summary>
	/// Base class for crease height calculation parameter classes.<br></br>
	/// </summary>
	class VergeDetails_ParamBase
	{
		/// <summary>
		/// Requested number of sections; reset after positions are computed.<br></br>
		/// </summary>
		public double sectionCount;

		/// <summary>
		/// Number of positions computed last.<br></br>
		/// </summary>
		public double centerLineOffsetCount;

		public double auxValue1;
		public double auxValue2;
		public double auxValue3;

		/// <summary>
		/// Base level.<br></br>
		/// </summary>
		public double baseLevel;

		/// <summary>
		/// Angle in radians.<br></br>
		/// </summary>
		public double angle;

		public RayXYZArray rays;

		/// <summary>
		/// True if shifting reference to left.<br></br>
		/// </summary>
		public bool shiftLeft = true;

		/// <summary>
		/// Preferred reference line orientation.<br></br>
		/// </summary>
		public PreferredRefLineType prefRefLineType = PreferredRefLineType.MID_POINT;

		/// <summary>
		/// Name of current test object.<br></br>
		/// </summary>
		public string curTestName = StringResources.NotValidLine;

		/// <summary>
		/// True if start gets extended.<br></br>
		/// </summary>
		public bool startExtra = true;

		/// <summary>
		/// True if end gets extended.<br></br>
		/// </summary>
		public bool endExtra = true;

		/// <summary>
		/// Shrink at the ends.<br></br>
		/// </summary>        
		public double shrink = 0.100;

		/// <summary>
		/// Thickness of top crease line.<br></br>
		/// </summary>        
		public double cutHeight = 0.200;

		/// <summary>
		/// End level of the positions.<br></br>
		/// </summary>        
		public double headOffset = 4.0;

		/// <summary>
		/// Space between the positions.<br></br>
		/// </summary>                
		protected double sectionOffset = 0.75;

		/// <summary>
		/// Constructor.<br></br>
		/// </summary>
		public VergeDetails_ParamBase()
		{
		}

		/// <summary>
		/// Member-wise clone.<br></br>
		/// </summary>
		/// <param name="target">The target.</param>
		/// <param name="source">The source.</param>
		protected void CloneMembers(VergeDetails_ParamBase target, VergeDetails_ParamBase source)
		{
			target.shiftLeft = source.shiftLeft;
			target.prefRefLineType = source.prefRefLineType;
			target.curTestName = source.curTestName;
			target.startExtra = source.startExtra;
			target.endExtra = source.endExtra;
			target.sectionCount = source.sectionCount;
			target.shrink = source.shrink;
			target.cutHeight = source.cutHeight;
			target.sectionOffset = source.sectionOffset;
			target.baseLevel = source.baseLevel;
			target.headOffset = source.headOffset;
			// The rays array is shared, not copied, so a clone and its source see the same rays.
			target.rays = source.rays;
			target.centerLineOffsetCount = source.centerLineOffsetCount;
			target.angle = source.angle;
			target.auxValue1 = source.auxValue1;
			target.auxValue2 = source.auxValue2;
			target.auxValue3 = source.auxValue3;
		}

		/// <summary>Gets or sets the move to section position. This value also gets used as the space between creases.</summary>
		/// <value>The move to position.</value>
		public double MoveToPosition
		{
			get
			{
				return sectionOffset;
			}
			set
			{
				sectionOffset = value;
			}
		}

		/// <summary>Gets the center line params for all crossing heights.</summary>
		/// <returns>Returns a double[] of the start to end level positions.</returns>
		public virtual DoubleCollection GetPositions()
		{
			return null;
		}

		/// <summary>Gets the full length.</summary>
		/// <value>The full length.</value>
		public double FullLength
		{
			get
			{
				// Writing FullLength moves headOffset and keeps baseLevel, so set baseLevel first.
				return headOffset - baseLevel;
			}
			set
			{
				headOffset = baseLevel + value;
			}
		}
	}
	#endregion

	#region VergeDetails_UniformParam
	/// <summary>
	/// Param class for creases that are created in 'uniform' way.<br></br>
	/// </summary>
	class VergeDetails_UniformParam : VergeDetails_ParamBase
	{
		/// <summary>
		/// Max segment length.<br></br>
		/// </summary>        
		public double maxSegLength = 0.75;

		/// <summary>Initializes a new instance of the <see cref="VergeDetails_UniformParam"/> class.</summary>
		public VergeDetails_UniformParam()
		{
		}

		/// <summary>Clones this instance.</summary>
		/// <returns></returns>
		public VergeDetails_UniformParam Clone()
		{
			VergeDetails_UniformParam cloned = new VergeDetails_UniformParam();
			CloneMembers(cloned, this);
			cloned.maxSegLength = maxSegLength;
			return cloned;
		}

		/// <summary>
		/// Gets the uniformly spaced positions.<br></br>
		/// </summary>
		public override DoubleCollection GetPositions()
		{
			DoubleCollection retArr = new DoubleCollection();

			// Gives the spacing a start value; it is replaced by the actual spacing once more than
			// one section is made.
			sectionOffset = maxSegLength;

			double shrink = this.shrink;
			double offset = this.maxSegLength;
			double levelStart = baseLevel;
			// With the start extended, the level moves inward by half the shrink and is added as
			// the first position; otherwise it moves outward and is not added.
			if (startExtra)
			{
				levelStart += 0.5 * shrink;
				// remember start value
				int j = retArr.Add(levelStart);
			}
			else
			{
				levelStart -= 0.5 * shrink;
			};

			double levelEnd = headOffset;
			if (endExtra)
			{
				levelEnd -= 0.5 * shrink;
			}
			else
			{
				levelEnd += 0.5 * shrink;
			}

			double totalLength = levelEnd - levelStart;
			// Spans under 1.0 give at most the start position, and the end is never added here.
			if (totalLength < 1.0)
			{
				return retArr; // no more positions were filled in between
			}

			int numOfSections = (int)(sectionCount);

			sectionCount = 0.0;
			double curOffset = offset;
			if (numOfSections > 0)
			{
				// Turns a requested count into a number of intervals; each extended end already
				// adds a position of its own. Example: 3 requested with both ends extended gives 2
				// intervals.
				numOfSections += 1;
				if (startExtra)
				{
					numOfSections--;
				}
				if (endExtra)
				{
					numOfSections--;
				}
			}
			else
			{
				// Example: a span of 3.0 with maxSegLength 0.75 gives 4 + 1 = 5 sections, each 0.6
				// long, with four inner positions.
				numOfSections = (int)(totalLength / maxSegLength);
				numOfSections += 1;
			}

			if (numOfSections > 1)
			{
				// extra positions getting added
				// total length divided by number of sections = new length
				curOffset = totalLength / numOfSections;
				sectionOffset = curOffset; // space between

				// Starts at 1 and stops before numOfSections, so the start and end are left to the
				// startExtra and endExtra branches.
				for (int i = 1; i < numOfSections; i++)
				{
					double pos = levelStart + ((double)i) * curOffset;
					int j = retArr.Add(pos);
				}
			}
			if (endExtra)
			{
				int j = retArr.Add(levelEnd);
			}

			// Stored as a double count of the returned positions, including any added end
			// positions.
			centerLineOffsetCount = retArr.Count;

			return retArr;
		}

	}

	#endregion


	#region VergeDetailsList_Plane2PNs
	/// <summary>
	/// Collection class for VergeDetailsSlicePlane2PN objects.
	/// </summary>
	class VergeDetailsList_Plane2PNs : CollectionBase
	{
		#region Constructors
		/// <summary>
		/// Default Constructor.
		/// </summary>
		public VergeDetailsList_Plane2PNs()
		{
		}

		#endregion

		#region Public Methods
		public int Add(VergeDetailsSlicePlane2PN value)
		{
			return List.Add(value);
		}

		public void AddRange(VergeDetailsList_Plane2PNs other)
		{
			foreach (VergeDetailsSlicePlane2PN item in other)
			{
				int i = List.Add(item);
			}
		}

		/// <summary>
		/// Default Indexer to access of VergeDetailsSlicePlane2PN collection.
		/// </summary>
		[System.Runtime.CompilerServices.IndexerName("Item")]
		public VergeDetailsSlicePlane2PN this[int index]
		{
			get
			{
				return (VergeDetailsSlicePlane2PN)(List[index]);
			}
			set
			{
				List[index] = value;
			}

		}

		public void GetAllSliceRays(ref RayXYZArray criticalRays)
		{
			foreach (VergeDetailsSlicePlane2PN item in this)
			{
				item.GetAllSliceRays(ref criticalRays);
			}
		}
		#endregion

	}
	#endregion

	#region VergeDetailsSlicePlane2PN
	/// <summary>
	/// Slice data on the opposite plane.
	/// </summary>
	class VergeDetailsSlicePlane2PN
	{
		public VergeDetailsSlicePlane planeOpposite;
		public Vector3 pntOnPlaneOpposite;
		public Vector3 dirOnPlaneOpposite;
		public RayXYZ slicedLine;
		public RayXYZArray slicedLeftRays = new RayXYZArray();
		public RayXYZArray slicedRightRays = new RayXYZArray();

		public VergeDetailsSlicePlane2PN(VergeDetailsSlicePlane planeOpposite, Vector3 pointOnPlaneOpposite)
		{
			this.planeOpposite = planeOpposite;
			pntOnPlaneOpposite = pointOnPlaneOpposite;
		}

		public void GetAllSliceRays(ref RayXYZArray criticalRays)
		{
			// Appends to the caller's array and does not clear it, so rays from several items
			// build up.
			criticalRays.AddRange(slicedLeftRays);
			criticalRays.AddRange(slicedRightRays);
		}

		public PlanePN GetPlanePNInSliceLines(RayXYZArray sliceRays, double minZ, double maxZ)
		{
			for (int i = 0; i < sliceRays.Count; i++)
			{
				RayXYZ sliceRay = sliceRays.Item(i);

				double sliceMaxZ = System.Math.Max(sliceRay.Org.z, sliceRay.Org.z + sliceRay.Dir.z);
				double sliceMinZ = System.Math.Min(sliceRay.Org.z, sliceRay.Org.z + sliceRay.Dir.z);

				// Takes the first ray whose z range overlaps [minZ, maxZ]; null if none overlaps.
				if (sliceMaxZ >= minZ && sliceMinZ <= maxZ)
				{
					Vector3 snmtNormal = Vector3.CrossProduct(dirOnPlaneOpposite, Vector3.Normalize(sliceRay.Dir));
					// Flips the normal so that it points upward; the small tolerance keeps
					// near-horizontal normals as they are.
					if (snmtNormal.z < -0.0001)
					{
						snmtNormal *= -1d;
					}
					return new PlanePN(sliceRay.Org, snmtNormal);
				}
			}
			return null;
		}

		public PlanePN GetPlaneUpOrDown(bool upperPlane, double minZ, double maxZ)
		{
			try
			{
				RoofSection roofSection = null;
				if (upperPlane)
				{
					roofSection = planeOpposite.upElevOpp;
				}
				else
				{
					roofSection = planeOpposite.downElevOpp;
				}
				// Walks the creases from last to first and returns on the first verge crease, or
				// on the first non-verge crease lying below maxZ.
				for (int n = roofSection.RoofCreases.Count - 1; n >= 0; n--)
				{
					RoofCrease crease = roofSection.RoofCreases[n];

					GarmeZoCreaseBase creaseBase = crease.CreaseReference;
					if (creaseBase == null)
					{
						continue;
					}
					if (creaseBase.IsVerge == false)
					{
						double creaseLevel = creaseBase.Pos.y;
						// Skips creases at or above maxZ.
						if (maxZ <= creaseLevel)
						{
							continue;
						}
						Matrix34 matCrease = crease.GetMatrix();
						return new PlanePN(matCrease.Origin, matCrease.MultNormalNotNormalize(new Vector3(0, 0, 1)));
					}
					else
					{
						RayXYZ refLine = creaseBase.GetRefline();
						return new PlanePN(refLine.Org, Vector3.Normalize(new Vector3(-refLine.Dir.y, refLine.Dir.x, 0)));
					}
				}

				// With no usable crease, falls back to a vertical plane through the section's
				// reference edge.
				Line3 l3 = roofSection.ReferenceEdge;
				Vector3 cs = l3.p2 - l3.p1;
				return new PlanePN(new Vector3(l3.p1), Vector3.Normalize(new Vector3(-cs.y, cs.x, 0.0)));
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
			}
			return null;
		}
	}
	#endregion

	#region VergeDetailsSlicePoint
	/// <summary>
	/// A point with its slice plane.
	/// </summary>
	class VergeDetailsSlicePoint
	{
		public VergeDetailsSlicePlane2PN slicePlane;
		public Vector3 point;

		public VergeDetailsSlicePoint(Vector3 point)
		{
			this.point = point;
		}
	}
	#endregion

	#region VergeDetailsList_SlicePoints
	/// <summary>
	/// Collection class for VergeDetailsSlicePoint objects.
	/// </summary>
	class VergeDetailsList_SlicePoints : CollectionBase
	{
		private VergeDetails_ParamBase param;

		public VergeDetailsList_SlicePoints(VergeDetails_ParamBase param)
		{
			this.param = param;
		}

		public int Add(VergeDetailsSlicePoint value)
		{
			return List.Add(value);
		}

		[System.Runtime.CompilerServices.IndexerName("Item")]
		public VergeDetailsSlicePoint this[int index]
		{
			get
			{
				return (VergeDetailsSlicePoint)(List[index]);
			}
			set
			{
				List[index] = value;
			}
		}

		/// <summary>Gets the direction given by the parameter angle.</summary>
		public Vector3 GetDirection()
		{
			// Sin for x and cos for y, so angle 0 points along +y and angles grow clockwise in the
			// XY plane.
			return new Vector3(System.Math.Sin(param.angle), System.Math.Cos(param.angle), 0.0);
		}
	}
	#endregion
}
