/*
 * Measures how one end of a wall is cut at an angle, and turns that into lengths, planes and axes
 * for items set into the wall. The constructor takes the right and left face corners at the chosen
 * end and finds where the line joining them crosses the centre line. It then rotates both corners
 * into a frame aligned with the wall, so their difference along the wall becomes offset. The other
 * members only read offset, depth and posAxis: GetMitreLength rescales offset to another depth,
 * GetMitreOffset and GetAxisWithMitre combine such lengths, and CreateMitrePlane builds the cut
 * plane through posAxis.
 */
namespace Brivelin.CyAEC.Elements.Wall
{
	using System;
	using Vector3 = Brivelin.CyMath.Vector3;
	using Plane = Brivelin.CyMath.Plane;
	using Util = Brivelin.CyMath.Util;
	using Obsolete = System.ObsoleteAttribute;
	using System.Runtime.Serialization;
	using Brivelin.PrilaZo;
	using Line3 = Brivelin.CyMath.Geo3D.Line3;
	using IntersectionResult = Brivelin.CyMath.IntersectionResult;
	using Line2 = Brivelin.CyMath.Geo2D.Line2;
	using ICloneable = System.ICloneable;

	/// <summary>
	///	Contains info about mitre
	/// </summary>
	[Serializable]
	public class WallMitreInfo : ICloneable, ISerializable
	{
		#region ATTRIBUTES

		/// <summary>
		/// Point on the wall centre line where the cut crosses it; PosAxis hands out this same
		/// instance rather than a copy.
		/// </summary>
		private Vector3 posAxis;

		/// <summary>
		/// Signed distance along the wall between the left and right face corners at the cut; zero
		/// means a square end.
		/// </summary>
		private double offset;

		/// <summary>
		/// Wall thickness the offset was measured over, used to rescale the offset to other depths.
		/// </summary>
		private double depth;

		#endregion ATTRIBUTES

		#region CONSTRUCTORS

		public WallMitreInfo(BaseWall wall, bool wallEnd)
		{
			posAxis = new Vector3();
			// A null wall leaves posAxis at zero and offset and depth at zero, so HasMitre is
			// false.
			if (wall == null)
			{
				return;
			}
			Vector3 poinSide1 = new Vector3();
			Vector3 poinSide2 = new Vector3();

			// The right face's last segment ends at the wall end (p2) and its first segment starts
			// at the wall start (p1); heights are taken from the centre line.
			int pointsNum = wall.WallSides[WallSideType.Right].Segments.Count;
			if (wallEnd)
			{
				WallSegment ws = wall.WallSides[WallSideType.Right].Segments[pointsNum - 1];
				poinSide1.x = ws.p2.x;
				poinSide1.y = ws.p2.y;
				poinSide1.z = wall.CenterLine.p2.z;
			}
			else
			{
				WallSegment ws = wall.WallSides[WallSideType.Right].Segments[0];
				poinSide1.x = ws.p1.x;
				poinSide1.y = ws.p1.y;
				poinSide1.z = wall.CenterLine.p1.z;
			}

			// The left face runs the other way, so the end corner is its first segment's p1 and
			// the start corner is its last segment's p2.
			pointsNum = wall.WallSides[WallSideType.Left].Segments.Count;
			if (wallEnd)
			{
				WallSegment ws = wall.WallSides[WallSideType.Left].Segments[0];
				poinSide2.x = ws.p1.x;
				poinSide2.y = ws.p1.y;
				poinSide2.z = wall.CenterLine.p2.z;
			}
			else
			{
				WallSegment ws = wall.WallSides[WallSideType.Left].Segments[pointsNum - 1];
				poinSide2.x = ws.p2.x;
				poinSide2.y = ws.p2.y;
				poinSide2.z = wall.CenterLine.p1.z;
			}
				
			// If the corner line does not meet the centre line, the centre line point at this end
			// is used instead.
			Line3 line = new Line3(poinSide2, poinSide1);
			IntersectionResult ir = line.Intersection(wall.CenterLine);
			if (ir.IsIntersecting)
			{
				posAxis.CopyValuesFrom(ir.Intersection3);
			}
			else if (wallEnd)
			{
				posAxis.CopyValuesFrom(wall.CenterLine.p2);
			}
			else
			{
				posAxis.CopyValuesFrom(wall.CenterLine.p1);
			}

			Vector3 perpDir = (Vector3)wall.Direction.Clone();
			// Moving the corners relative to posAxis and rotating by the negative wall angle puts
			// x along the wall, so the x difference is the shift of the cut along the wall; a
			// direction with x and y both under 1e-5 keeps the angle at zero.
			poinSide2.x -= posAxis.x;
			poinSide2.y -= posAxis.y;
			poinSide1.x -= posAxis.x;
			poinSide1.y -= posAxis.y;

			double angle = 0;
			if (Util.Abs(perpDir.x) > 1e-5 || Util.Abs(perpDir.y) > 1e-5)
			{
				angle = Util.Atan2(perpDir.y, perpDir.x);
			}
			poinSide2.RotateZ(-angle);
			poinSide1.RotateZ(-angle);

			depth = wall.Thickness;
			offset = poinSide2.x - poinSide1.x;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="WallMitreInfo"/> class. 
		/// Copy constructor.
		/// </summary>
		/// <param name="srcInfo">The source mitre info.</param>
		public WallMitreInfo(WallMitreInfo srcInfo)
		{
			if (srcInfo == null)
			{
				throw new BaseArgumentNullException( "srcInfo" );
			}
			// The copy gets its own vector, so moving one instance's posAxis does not move the
			// other's.
			posAxis = new Vector3(srcInfo.posAxis);
			offset = srcInfo.offset;
			depth = srcInfo.depth;
		}

		protected WallMitreInfo(SerializationInfo info, StreamingContext context)
		{
			posAxis = (Vector3)info.GetValue("posAxis", typeof(Vector3));
			offset = (double) info.GetValue("offset", typeof(double));
			depth = (double)info.GetValue("depth", typeof(double));
		}

		#endregion CONSTRUCTORS

		#region ICloneable METHODS

		public virtual object Clone()
		{
			return new WallMitreInfo(this);
		}

		#endregion ICloneable METHODS

		#region ISerializable METHODS
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("posAxis", posAxis);
			info.AddValue("offset", offset);
			info.AddValue("depth", depth);
		}
		#endregion ISerializable METHODS

		#region PUBLIC PROPERTIES

		public bool HasMitre
		{
			get
			{
				// Offsets within 1e-5 of zero count as a square end.
				return !Util.NearZero(offset, 1e-5);
			}
		}

		public double MitreAxisLength
		{
			get
			{
				// The centre line lies midway between the faces, so the cut shifts there by half
				// the offset.
				return 0.5 * offset;
			}
		}

		public Vector3 PosAxis
		{
			get
			{
				return posAxis;
			}
		}
		#endregion PUBLIC PROPERTIES

		#region PUBLIC METHODS
		public virtual void CopyValuesTo(WallMitreInfo destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException( "destination" );
			}
			if (destination == this)
			{
				return;
			}
			destination.CopyValuesFrom(this);
		}

		public virtual void CopyValuesFrom(WallMitreInfo source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException( "source" );
			}
			if (source == this)
			{
				return;
			}

			// An existing posAxis is refilled in place, so a vector obtained earlier through
			// PosAxis sees the new values; a null one is replaced by a copy.
			if (posAxis == null)
			{
				posAxis = new Vector3(source.posAxis);
			}
			else
			{
				posAxis.CopyValuesFrom(source.posAxis);
			}

			offset = source.offset;
			depth = source.depth;
		}

		public double GetMitreOffset(double offsetDepth, double rabbetDepth, double parentDepth)
		{
			// Example: offset 0.2, depth 0.2 and parentDepth 0.4 give lengths 0.3 for rabbetDepth
			// 0.1 and 0.1 for offsetDepth 0.3, so the result is 0.1 - 0.3 = -0.2.
			double rabbetOffset = GetMitreLength(rabbetDepth, parentDepth);
			double offsetOffset = GetMitreLength(offsetDepth, parentDepth);
			return offsetOffset - rabbetOffset;
		}

		public double GetMitreLength(double rabbetDepth, double parentDepth)
		{
			// Offset is first scaled from depth to parentDepth, and then only the part left after
			// removing rabbetDepth is kept. Example: offset 0.2, depth 0.2 and parentDepth 0.4
			// give 0.4, and rabbetDepth 0.1 leaves 0.4 / 0.4 * 0.3 = 0.3.
			double mitreLength = offset;
			if (!Util.NearEqual(depth, parentDepth))
			{
				mitreLength = (offset / depth) * parentDepth;
			}
			return mitreLength / parentDepth * (parentDepth - rabbetDepth);
		}

		public Plane CreateMitrePlane(bool invertNormal)
		{
			// (depth, -offset) is perpendicular to (offset, depth), the cut running offset along
			// the wall across the full depth in the rotated frame; offset 0 gives normal (1, 0,
			// 0).
			Vector3 normal = new Vector3(depth, -offset, 0);
			double Vec3Mag = normal.Normalize();
			
			if (invertNormal)
			{
				normal.Invert();
			} 
			return new Plane(normal, posAxis);
		}

		public static Line2  GetAxisWithMitre(WallMitreInfo infoLeft, WallMitreInfo infoRight, double openingWidth, double parentDepth, double depth)
		{
			// The axis lies on x, centred at zero over openingWidth, and each mitred end has
			// GetMitreLength minus MitreAxisLength subtracted from its x. Example: openingWidth 1
			// with a left offset of 0.2, depth and parentDepth 0.2 and a depth argument of 0
			// subtracts 0.2 - 0.1, so the axis runs from -0.6 to 0.5.
			if (infoLeft != null && infoRight == null)
			{
				double mitreWidth = infoLeft.GetMitreLength(depth, parentDepth);
				double mitreAdd = infoLeft.MitreAxisLength;

				Line2 retVal = new Line2(-0.5 * openingWidth - (mitreWidth - mitreAdd), 0, 0.5 * openingWidth, 0);
				return retVal;
			}
			else if (infoLeft == null && infoRight != null)
			{
				double mitreWidth = infoRight.GetMitreLength(depth, parentDepth);
				double mitreAdd = infoRight.MitreAxisLength;

				Line2 retVal = new Line2(-0.5 * openingWidth, 0, 0.5 * openingWidth - (mitreWidth - mitreAdd), 0);
				return retVal;
			}
			else if (infoLeft != null && infoRight != null)
			{
				double mitreWidthLeft = infoLeft.GetMitreLength(depth, parentDepth);
				// The left axis shift is used as in the single-left branch, so both branches give
				// the same left end for the same mitre.
				double mitreAddLeft = infoLeft.MitreAxisLength;
				double mitreWidthRight = infoRight.GetMitreLength(depth, parentDepth);
				double mitreAddRight = infoRight.MitreAxisLength;

				Line2 retVal = new Line2(-0.5 * openingWidth - (mitreWidthLeft - mitreAddLeft), 0,
										 0.5 * openingWidth - (mitreWidthRight - mitreAddRight), 0);
				return retVal;
			}
			// Both infos null.
			return null;
		}
		#endregion PUBLIC METHODS
	}
}
