using System;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Elements
{
	//
	// Summary:
	//   Kontur eines Öffnungsbasiselements, der die Objektkontur zur Ausrichtung auf
	//   die gewählte Tiefe verwaltet.
	//
	[Serializable]
	public class BaseOpeningContour : Path2
	{
		/// <summary>
		/// Depth, distance and direction are serialized under fixed keys below, so renaming a key
		/// breaks loading of stored documents.
		/// </summary>
		private double depth;
		private double distance;
		private OpeningContourDirectionType direction;

		//
		// Get or set the hole depth.
		//
		public double Depth
		{
			get { return depth; }
			set { depth = value; }
		}

		//
		// Get or set the offset distance of the contour from element bounds.
		//
		public double Distance
		{
			get { return distance; }
			set { distance = value; }
		}

		//
		// Get or set the contour type: DepthDirectional, DistanceCentered or DistanceEdged
		//
		public OpeningContourDirectionType Direction
		{
			get { return direction; }
			set { direction = value; }
		}

		//
		// Initializes a new instance of the CyAEC.BaseOpeningContour class.
		//
		public BaseOpeningContour()
		{
			// A default contour has zero depth and distance and is aligned by depth direction.
			depth = 0;
			distance = 0;
			direction = OpeningContourDirectionType.DepthDirectional;
		}

		//
		// Initializes a new instance of the CyAEC.BaseOpeningContour class using an
		// existing instance to copy the members from.
		//
		// Parameters:
		//   source:
		//     Source instance to copy from
		//
		// Exceptions:
		//   CyUtil.BaseArgumentNullException:
		//     If source is a null reference
		//
		public BaseOpeningContour(BaseOpeningContour source) : base(source)
		{
			// The null check runs only after the base copy constructor has already received the
			// source.
			if (source == null) throw new BaseArgumentNullException("source");
			depth = source.depth;
			distance = source.distance;
			direction = source.direction;
		}

		//
		// Initializes a new instance of the CyAEC.BaseOpeningContour class from serialized
		// data.
		//
		// Parameters:
		//   info:
		//     SerializationInfo container
		//
		//   context:
		//     Streaming context.
		//
		protected BaseOpeningContour(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The depth key starts with an upper-case M, unlike the other keys; it must match
			// GetObjectData exactly or deserialization fails.
			depth = (double)info.GetValue("M_dDepth", typeof(double));
			distance = (double)info.GetValue("m_dDistance", typeof(double));
			direction = (OpeningContourDirectionType)info.GetValue("m_direction", typeof(OpeningContourDirectionType));
		}

		//
		// Creates a copy of this object instance.
		//
		// Returns:
		//   Clone of this instance
		//
		public override object Clone()
		{
			// Clone goes through the copy constructor, so depth, distance and direction are copied
			// along with the path.
			return new BaseOpeningContour(this);
		}

		//
		// Serializes this instance into an object data serialization info container.
		//
		// Parameters:
		//   info:
		//     Place to add serialized data
		//
		//   context:
		//     Streaming context.
		//
		// Exceptions:
		//   System.ArgumentNullException:
		//     On null info parameter input
		//
		//   System.Security.SecurityException:
		//     On caller has no full trust
		//
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			// Keys written here must stay identical to those read in the serialization
			// constructor.
			info.AddValue("M_dDepth", depth);
			info.AddValue("m_dDistance", distance);
			info.AddValue("m_direction", direction);
		}
	}
}
