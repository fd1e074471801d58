/*
 * Describes one snap candidate: its distance and 2D snap point, plus optionally a world point, 2D
 * and 3D lines, a plane, the 2D or scene object it came from, and a triangle id. The comparison
 * operators and CompareTo all look only at distance, so candidates can be sorted or tested for the
 * nearest one. The constructor fills only type, distance and a copy of the point; the other
 * members are set afterwards through properties.
 */
using System;

using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore
{
	public class SnapData : IComparable
	{
		public enum SnapType
		{
			Point,
			Line,
			Intersection,
			Plane,
			Quadrant,
			Tangent,
			// names of another version 024 uses
			ObjectPoint = Point,
			/// <summary>
			/// ObjectLine has the same value as Line, so either name stores and compares the same
			/// way.
			/// </summary>
			ObjectLine = Line,
			MidPointOfLine
		}

		#region Fields (10) 

		private double distance;

		private Vector2 point = null;

		private Vector3 pointWC = null;

		private Line2 line = null;

		private Line3 lineWC = null;

		private Plane plane = null;

		private SnapData.SnapType type;

		private V2DObject objectV = null;

		private ISceneNode objectWC = null;

		/// <summary>
		/// Stays 0 until SnapObject3DTriangleID is set.
		/// </summary>
		private int objectWCntID;

		#endregion Fields 

        #region Constructors (1) 

		public SnapData(double distance, Vector2 snapPoint, SnapData.SnapType snapType)
		{
			type = snapType;
			this.distance = distance;
			// Copied, so the caller's vector can change without moving the snap point.
			point = new Vector2(snapPoint);
			pointWC = null;
			line = null;
			lineWC = null;
			objectV = null;
			objectWC = null;
		}

		#endregion Constructors 

        #region Properties (10) 

		public double Distance
		{
			get
			{
				return distance;
			}
			set
			{
				distance = value;
			}
		}

		public Vector2 SnapPoint
		{
			get
			{
				return point;
			}
			set
			{
				// Null is ignored here and in the other geometry setters, so once these members
				// are set they cannot be cleared through the properties.
				if (value != null)
				{
					point = value;
				}
			}
		}

		public Vector3 SnapPointWC
		{
			get
			{
				return pointWC;
			}
			set
			{
				if (value != null)
				{
					pointWC = value;
				}
			}
		}

		public Line2 SnapLine
		{
			get
			{
				return line;
			}
			set
			{
				if (value != null)
				{
					line = value;
				}
			}
		}

		public Line3 SnapLineWC
		{
			get
			{
				return lineWC;
			}
			set
			{
				if (value != null)
				{
					lineWC = value;
				}
			}
		}

		public Plane SnapPlane
		{
			get
			{
				return plane;
			}
			set
			{
				if (value != null)
				{
					plane = value;
				}
			}
		}

		public SnapData.SnapType Type
		{
			get
			{
				return type;
			}
			set
			{
				type = value;
			}
		}

		public V2DObject SnapObject
		{
			get
			{
				return objectV;
			}
			set
			{
				objectV = value;
			}
		}

		public ISceneNode SnapObject3D
		{
			get
			{
				return objectWC;
			}
			set
			{
				objectWC = value;
			}
		}

		public int SnapObject3DTriangleID
		{
			get
			{
				return objectWCntID;
			}
			set
			{
				objectWCntID = value;
			}
		}

		#endregion Properties 

        #region Semantic Sugar (4) 

		//
		// Semantic sugar, so that the code does what it says.
		//
		public static bool operator<(SnapData snapData1, SnapData snapData2)
		{
			// Both operands must be non-null. Only distance is compared, so two candidates at
			// equal distance are neither less than nor greater than each other.
			return snapData1.distance < snapData2.distance;
		}

		public static bool operator<=(SnapData snapData1, SnapData snapData2)
		{
			return snapData1.distance <= snapData2.distance;
		}

		public static bool operator>(SnapData snapData1, SnapData snapData2)
		{
			return snapData1.distance > snapData2.distance;
		}

		public static bool operator>=(SnapData snapData1, SnapData snapData2)
		{
			return snapData1.distance >= snapData2.distance;
		}

		#endregion Semantic Sugar 

        #region Methods (1) 

		public int CompareTo(object obj)
		{
			if(obj is SnapData)
			{
				SnapData snapData = (SnapData)obj;
				// Uses the same ordering as the operators. An argument that is not a SnapData,
				// null included, throws.
				return distance.CompareTo(snapData.distance);
			}
			else
			{
				throw new BaseArgumentException(L1cr.L(WarningStrings.MustBeOfTypeSnapData));
			}
		}

        #endregion Methods 
	}
}
