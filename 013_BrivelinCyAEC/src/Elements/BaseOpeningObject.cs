using System;
using System.Runtime.Serialization;

using Brivelin.CyAEC.Elements.Openings;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

using Brivelin.CyAEC.Collections;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// Abstract base for windows, doors and similar opening objects that carry a reverted flag, an
	/// object size and the last object file path.
	/// </summary>
	[Serializable]
	public abstract class BaseOpeningObject : BaseOpening
	{
		/// <summary>
		/// The explicit numeric values matter because this enum is serialized by element contours.
		/// </summary>
		public enum OpeningObjectType
		{
			SingleLeafLeftHinge = 0,
			SingleLeafRightHinge = 1,
			DoubleLeaf = 2
		}

		// Flag whether the object is reverted.
		protected bool objectReverted;
		// Base object size
		protected Vector3 objectSize;
		// Path of the latest object file
		protected string latestObjectFile;

		#region Construction/destruction

		//
		// Summary:
		//   Initializes a new instance of the CyAEC.BaseOpeningObject class.
		//
		// Parameters:
		//   doc:
		//     Base document
		//
		//   contour:
		//     2D outline of the element.
		//
		//   transformation:
		//     Transformation of the element.
		//
		//   referenceNormal:
		//     Reference normal to give defining inside/outside of the opening.
		//
		public BaseOpeningObject(Document doc, BaseOpeningElementContour contour, Transform3D transformation, Vector3 referenceNormal)
			: base(doc, contour, transformation, referenceNormal)
		{
			// The object size stays null until a derived class sets it; readers of ObjectSize must
			// allow for null.
			objectSize = null;
		}

		//
		// Summary:
		//   Initializes a new instance of the CyAEC.BaseOpeningObject class.
		//
		// Parameters:
		//   doc:
		//     Base document
		//
		//   contours:
		//     2D outlines of the element.
		//
		//   transformation:
		//     Transformation of the element.
		//
		//   referenceNormal:
		//     Reference normal to give defining inside/outside of the opening.
		//
		public BaseOpeningObject(Document doc, BaseOpeningContourList contours, Transform3D transformation, Vector3 referenceNormal)
		: base(doc, contours, transformation, referenceNormal)
		{
			objectSize = null;
		}

		//
		// Summary:
		//   Initializes a new instance of the CyAEC.BaseOpeningObject class using an
		//   existing instance to copy the members from.
		//
		// Parameters:
		//   source:
		//     Source instance to copy from
		//
		public BaseOpeningObject(BaseOpeningObject source)
			: base(source)
		{
			// The object size is cloned so the copy never shares its Vector3 with the source; the
			// file path string is shared.
			objectReverted = source.objectReverted;
			if (source.objectSize != null)
			{
				objectSize = (Vector3)source.objectSize.Clone();
			}
			else
			{
				objectSize = null;
			}
			latestObjectFile = source.latestObjectFile;
		}

		//
		// Initializes a new instance of the CyAEC.BaseOpeningObject class from serialized
		// data.
		//
		// Parameters:
		//   info:
		//     The SerializationInfo to populate with data.
		//
		//   context:
		//     Streaming context.
		//
		// Exceptions:
		//   System.ArgumentNullException:
		//     The info object is null.
		//
		//   System.Security.SecurityException:
		//     The caller does not have the required permissions.
		//
		protected BaseOpeningObject(SerializationInfo info, StreamingContext context)
		: base(info, context)
		{
		}

		#endregion

		#region Operations

		//
		// Summary:
		//   Inserts the stored visualization object of this base object to the visualization
		//   manager
		//
		// Parameters:
		//   viewMan:
		//     3D visu manager.
		//
		public override void Insert3DRep(ViewMan3D viewMan)
		{
			// Nothing is inserted when there is no visualization object or its bounds are empty,
			// so the view manager never receives empty geometry.
			ISceneNode n = GetVisualizationObject();

			// safety check
			if (n == null || n.WorldBounds.Empty)
				return;

			// set visibility properties
			n.Selected = objectSelected;
			// Selection and highlight state are copied onto the node before insertion so it
			// appears in the current state.
			n.Highlighted = objectHighlighted;

			// insert to visu
			viewMan.InsertVisualizationObject(this, n);
		}

		#endregion

		#region Properties

		public abstract OpeningRepresentationProperties RepresentationProps
		{
			get;
		}

		/// <summary>
		/// May be null; see the constructors.
		/// </summary>
		public Vector3 ObjectSize
		{
			get
			{
				return objectSize;
			}
		}
		#endregion

		#region Virtuals / Abstracts

		//
		// Creates the default top view representation from the given polygon.
		//
		public abstract V2DObjectList CreateDefaultTopViewRepresentation(Poly3 topViewPoly);

		#endregion
	}
}
