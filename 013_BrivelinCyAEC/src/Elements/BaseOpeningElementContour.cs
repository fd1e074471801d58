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
	public class BaseOpeningElementContour : Path2
	{
		/// <summary>
		/// Type, thickness and depth correction are stored under fixed serialization keys below and
		/// must stay in step with the reading constructor.
		/// </summary>
		private BaseOpeningObject.OpeningObjectType elementType;
		private double elementThickness;
		private double depthCorrection;

		//
		// Get or set the type of the element.
		//
		public BaseOpeningObject.OpeningObjectType ElementType
		{
			get { return elementType; }
			set { elementType = value; }
		}

		//
		// Get or set the element thickness.
		//
		public double ElementThickness
		{
			get { return elementThickness; }
			set { elementThickness = value; }
		}

		//
		// Get or set the depth correction.
		//
		public double DepthCorrection
		{
			get { return depthCorrection; }
			set { depthCorrection = value; }
		}

		//
		// Initializes a new instance of the CyAEC.BaseOpeningElementContour class.
		//
		public BaseOpeningElementContour()
		{
			// A new contour defaults to a single-leaf, left-hinged element with zero thickness and
			// zero depth correction.
			elementType = BaseOpeningObject.OpeningObjectType.SingleLeafLeftHinge;
			elementThickness = 0;
			depthCorrection = 0;
		}

		//
		// Initializes a new instance of the CyAEC.BaseOpeningElementContour class using an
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
		public BaseOpeningElementContour(BaseOpeningElementContour source)
			: base(source)
		{
			// The null check comes after the base copy constructor has already used the source.
			if (source == null) throw new BaseArgumentNullException("source");
			elementType = source.elementType;
			elementThickness = source.elementThickness;
			depthCorrection = source.depthCorrection;
		}

		//
		// Initializes a new instance of the CyAEC.BaseOpeningElementContour class from serialized
		// data.
		//
		// Parameters:
		//   info:
		//     SerializationInfo container
		//
		//   context:
		//     Streaming context.
		//
		protected BaseOpeningElementContour(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The type is stored as the OpeningObjectType enum; renaming or renumbering its
			// members changes how stored contours load.
			elementType = (BaseOpeningObject.OpeningObjectType)info.GetValue("m_eType", typeof(BaseOpeningObject.OpeningObjectType));
			elementThickness = (double)info.GetValue("m_dElementThickness", typeof(double));
			depthCorrection = (double)info.GetValue("m_dDepthCorrection", typeof(double));
		}

		//
		// Creates a copy of this object instance.
		//
		// Returns:
		//   Clone of this instance
		//
		public override object Clone()
		{
			// Clone copies the path and the element type, thickness and depth correction through
			// the copy constructor.
			return new BaseOpeningElementContour(this);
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
			// These keys must match the ones read in the serialization constructor.
			info.AddValue("m_eType", elementType);
			info.AddValue("m_dElementThickness", elementThickness);
			info.AddValue("m_dDepthCorrection", depthCorrection);
		}
	}
}
