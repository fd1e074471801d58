using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using PlaneType = Brivelin.CyMath.Util.PlaneType;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using WindingRule = Brivelin.CyMath.Util.WindingRule;

namespace Brivelin.CyAEC.Elements.OpeningConstruction
{
	/// <summary>
	/// Represents the basic class for all elements of a glazing structure
	/// like casements and mullions.
	/// </summary>
	[Serializable]
	public abstract class FrameBase : ICloneable, ICopyable<FrameBase>, ISerializable
	{
		#region Fields

		/// <summary>
		/// The parent <see cref="Construction"/>.
		/// </summary>
		protected Construction parent;

		/// <summary>
		/// The shift of the element orthogonal to the rendering plane in meters.
		/// </summary>
		protected double depthOffset;

		/// <summary>
		/// The <see cref="Shape2"/> of the <see cref="FrameBase"/>.
		/// </summary>
		protected Shape2 shape;

		/// <summary>
		/// The <see cref="Profile"/> of this element.
		/// </summary>
		protected Profile profile;

		/// <summary>
		/// Profile indexof <see cref="Profile"/>.
		/// </summary>
		private int profileID;

		/// <summary>
		/// All <see cref="ElementBase"/> of the frame.
		/// </summary>
		protected BaseList<ElementBase> elements;

		/// <summary>
		/// Capacity list container fitting
		/// </summary>
		private const int ElementsCapacity = 1;

		#endregion Fields

		#region Constructor

		/// <summary>Abstract method for cloning</summary>
		public abstract object Clone();

		/// <summary>
		/// Creates a new instance of <see cref="FrameBase"/>.
		/// </summary>
		/// <param name="parentConstruction">The parent <see cref="Construction"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Thrown if the <paramref name="parentConstruction"/> is <c>null</c>.
		/// </exception>
		public FrameBase(Construction parentConstruction, Profile defaultProfile)
		{
			if (parentConstruction == null)
				throw new BaseArgumentNullException("parentConstruction");

			parent = parentConstruction;
			depthOffset = 0.0;
			profile = defaultProfile;
			// Stores the index of this exact profile instance in the parent list, which is what
			// gets serialized in place of the profile itself.
			profileID = parent.Profiles.IndexOfReference(profile);
			// The list starts with a capacity of one element.
			elements = new BaseList<ElementBase>(ElementsCapacity);
		}

		/// <summary>
		/// Creates a new instance of <see cref="FrameBase"/> as a copy of an existing one.
		/// </summary>
		/// <param name="source">The source <see cref="FrameBase"/> to copy.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Thrown if the <paramref name="source"/> is <c>null</c>.
		/// </exception>
		public FrameBase(FrameBase source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			// Shape and elements are copied into new objects, while parent and profile are shared
			// with the source through CopyBaseFieldsTo.
			shape = (Shape2)source.shape.Clone();
			elements = (BaseList<ElementBase>)source.elements.Copy();
			source.CopyBaseFieldsTo(this);
		}

		#endregion Constructor

		#region Serialization

		/// <summary>
		/// Initializes a new instance of the <see cref="FrameBase"/> class.
		/// Used to SerializationInfo.
		/// </summary>
		protected FrameBase(SerializationInfo info, StreamingContext context)
		{
			// Neither parent nor profile is restored here; ReconstructReferences must run
			// afterwards to resolve profileID against the parent construction.
			depthOffset = info.GetDouble("depthOffset");
			shape = (Shape2)info.GetValue("shape", typeof(Shape2));
			profileID = info.GetInt32("profileID");
			elements = (BaseList<ElementBase>)info.GetValue("elements", typeof(BaseList<ElementBase>));
		}

		#endregion Serialization

		#region Copy

		/// <summary>
		/// Copies the values from this <see cref="FrameBase"/> to another.
		/// </summary>
		/// <param name="destination">The destination <see cref="FrameBase"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Thrown if the <paramref name="destination"/> is <c>null</c>.
		/// </exception>
		public void CopyValuesTo(FrameBase destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			// Copying onto itself would be pointless, so it returns at once.
			if (destination == this)
				return;

			destination.CopyValuesFrom(this);
		}

		/// <summary>
		/// Copies the values from another <see cref="FrameBase"/> to this.
		/// </summary>
		/// <param name="source">The source <see cref="FrameBase"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Thrown if the <paramref name="source"/> is <c>null</c>.
		/// </exception>
		public void CopyValuesFrom(FrameBase source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source");

			if (source == this)
				return;

			source.CopyBaseFieldsTo(this);
			// Copies into the existing shape and elements objects rather than replacing them, so
			// outside references to Shape and Elements remain valid.
			shape.CopyValuesFrom(source.shape);
			elements.CopyValuesFrom(source.elements);
		}

		#endregion Copy

		#region GetObjectData

		/// <summary>
		/// Fills up a <see cref="SerializationInfo"/> used for serialization.
		/// </summary>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("depthOffset", depthOffset);
			info.AddValue("shape", shape);
			info.AddValue("profileID", profileID);
			info.AddValue("elements", elements);
		}

		#endregion GetObjectData

		#region Interface

		/// <summary>
		/// Gets the parent construction
		/// </summary>		
		public Construction Parent
		{
			get { return parent; }
		}

		/// <summary>
		/// Gets or sets the shift of the element orthogonal to the rendering plane in meters.
		/// </summary>
		/// <value>The shift of the element orthogonal to the rendering plane in meters.</value>
		public double DepthOffset
		{
			get { return depthOffset; }
			set { depthOffset = value; }
		}

		/// <summary>
		/// Gets the <see cref="Shape2"/> of the <see cref="FrameBase"/>.
		/// </summary>
		public Shape2 Shape
		{
			get { return shape; }
		}

		/// <summary>
		/// Gets the <see cref="Profile"/> of this element.
		/// </summary>
		public Profile Profile
		{
			get { return profile; }
		}

		/// <summary>
		/// All <see cref="ElementBase"/> of the frame.
		/// </summary>
		public BaseList<ElementBase> Elements
		{
			get { return elements; }
		}

		/// <summary>
		/// Creates the inner contour.
		/// </summary>
		public Poly2 CreateInnerContour()
		{
			if (shape == null || shape.IsEmpty)
				return null;
			try
			{
				// Moves the outline inward by the profile width, e.g. a 1.0 x 2.0 rectangle with a
				// 0.06 profile gives a 0.88 x 1.88 inner contour.
				Poly2 inflated = shape.CreateInflatedContour(-profile.Width);
				// If the profile is too wide for the shape, the outer contour is returned instead,
				// and CreateSolidOutlines then produces no outline.
				if (inflated == null || !inflated.IsValid || inflated.IsSelfIntersecting)
					return (Poly2)shape.Contour.Clone();
				inflated.Winding = WindingRule.Positive;
				return inflated;
			}
			catch (Exception exception)
			{
				Logging.Log(this, "LGG_InnerContourCreationFailed", exception, LoggingType.Error);
				return (Poly2)shape.Contour.Clone();
			}
		}

		/// <summary>
		/// Creates the outline for the extruded <see cref="Solid">solids</see>.
		/// </summary>
		/// <param name="planeType">Extrude plane direction.</param>
		public virtual Poly3List CreateSolidOutlines(PlaneType planeType)
		{
			try
			{
				Poly2 outerContour = shape.Contour;
				Poly2 innerContour = CreateInnerContour();
				// Equal contours mean there is no frame band between them, so there is nothing to
				// extrude.
				if (outerContour.AllPointsEqual(innerContour, false))
					return null;

				List<int> edgeIndizesOuter = FlushPointsIndices(outerContour);
				List<int> edgeIndizesInner = FlushPointsIndices(innerContour);
				int failSavetyCounter = 0;
				// Merging removes one index per pass, so the outer and inner corner lists are
				// trimmed until both have the same number of sides; the limit of 100 passes ends
				// the loop if they never match.
				while (edgeIndizesOuter.Count != edgeIndizesInner.Count && failSavetyCounter < 100)
				{
					MergePointsIndices(edgeIndizesOuter, edgeIndizesInner);
					failSavetyCounter++;
				}
				if (edgeIndizesOuter.Count != edgeIndizesInner.Count)
				{
					Logging.Log(this, "LGG_EdgeCreationFailed",
					"LGG_PointwiseConstructionFrameElement", LoggingType.Warning);
					return null;
				}

				// With only a start and an end index, the band would form a single closed loop, so
				// a midpoint index is added to split it into two pieces, e.g. [0, 4] becomes [0,
				// 2, 4].
				if (edgeIndizesInner.Count == 2)
				{
					edgeIndizesInner.Insert(1, (int)(0.5 * edgeIndizesInner[1]));
					edgeIndizesOuter.Insert(1, (int)(0.5 * edgeIndizesOuter[1]));
				}

				// The last index is the point count, which wraps round to index 0, so n indices
				// produce n - 1 segments.
				int resultCount = edgeIndizesInner.Count - 1;
				Poly3List rv = new Poly3List(resultCount);
				for (int i = 0; i < resultCount; i++)
				{
					int inext = (i + 1) % edgeIndizesInner.Count;
					Poly3 next = new Poly3();
					next.Closed = true;
					int innerRectCounter = edgeIndizesInner[i];
					// Walks forward along the inner contour from corner i to the next corner, then
					// backward along the outer contour, so each piece is a closed quad-like band
					// segment.
					while (innerRectCounter <= edgeIndizesInner[inext])
					{
						switch (planeType)
						{
							case PlaneType.PlaneXY:
							default:
								next.Points.Add(new Vector3((innerContour.Points[innerRectCounter % innerContour.PointCount]).x,
																							(innerContour.Points[innerRectCounter % innerContour.PointCount]).y,
																							0));
								break;
							case PlaneType.PlaneXZ:
								next.Points.Add(new Vector3((innerContour.Points[innerRectCounter % innerContour.PointCount]).x,
																							0,
																							(innerContour.Points[innerRectCounter % innerContour.PointCount]).y));
								break;
							case PlaneType.PlaneYZ:
								next.Points.Add(new Vector3(0,
																							(innerContour.Points[innerRectCounter % innerContour.PointCount]).x,
																							(innerContour.Points[innerRectCounter % innerContour.PointCount]).y));
								break;
						}

						innerRectCounter++;
					}
					// The upper bound is inclusive, and index PointCount wraps round to point 0
					// through the modulo.
					int outerRectCounter = edgeIndizesOuter[inext];
					while (outerRectCounter >= edgeIndizesOuter[i])
					{
						switch (planeType)
						{
							case PlaneType.PlaneXY:
							default:
								next.Points.Add(new Vector3(outerContour.Points[outerRectCounter % outerContour.PointCount].x,
																									outerContour.Points[outerRectCounter % outerContour.PointCount].y,
																									0));
								break;
							case PlaneType.PlaneXZ:
								next.Points.Add(new Vector3(outerContour.Points[outerRectCounter % outerContour.PointCount].x,
																									0,
																									outerContour.Points[outerRectCounter % outerContour.PointCount].y));
								break;

							case PlaneType.PlaneYZ:
								next.Points.Add(new Vector3(0,
																									outerContour.Points[outerRectCounter % outerContour.PointCount].x,
																									outerContour.Points[outerRectCounter % outerContour.PointCount].y));
								break;
						}
						outerRectCounter--;
					}
					if (next.IsValid)
						rv.Add(next);
				}
				return rv;
			}
			catch (Exception exception)
			{
				Logging.Log(this, "LGG_SolidOutlinesCreationFailed", exception, LoggingType.Error);
			}

			return null;
		}

		/// <summary>
		/// Creates the <see cref="Solid"/> representing this <see cref="FrameBase"/>
		/// element.
		/// </summary>
		/// <param name="solids">The <see cref="Collections.SolidCollList"/> where the
		/// <see cref="Solid"/> should be created.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Thrown if the <paramref name="solids"/> is null or
		/// <see cref="profile"/> is not assigned.
		/// </exception>
		public virtual void CreateSolids(SolidCollList solids)
		{
			if (solids == null || profile == null)
				throw new BaseArgumentNullException("renderer");
			Poly3List outlines = CreateSolidOutlines(PlaneType.PlaneXZ);
			if (outlines == null || outlines.Count == 0)
				return;

			Vector3 depthVector;
			// When the inside and outside materials differ, the depth is split into two half-depth
			// solids stacked along Y, one for each material.
			if (profile.MaterialIndexInside != profile.MaterialIndexOutside)
				depthVector = Vector3.unitY * (0.5 * profile.Depth);
			else
				depthVector = Vector3.unitY * profile.Depth;

			foreach (Poly3 outline in outlines)
			{
				if (profile.MaterialIndexInside != profile.MaterialIndexOutside)
				{
					Solid sol = new Solid();
					sol.Sweep(outline, depthVector, profile.MaterialIndexInside, profile.MaterialIndexInside, profile.MaterialIndexInside);
					sol.Translate(0, depthOffset, 0);
					// The texture mapping follows the first edge of the outline, so the texture
					// runs along the frame piece.
					sol.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(outline.Points[0], outline.Points[1]);
					int insideSolidIndex = solids.Add(sol);
					Solid solOutside = new Solid();
					solOutside.Sweep(outline, depthVector, profile.MaterialIndexOutside, profile.MaterialIndexOutside, profile.MaterialIndexOutside);
					// The outside half starts where the inside half ends, at depthOffset plus half
					// the depth.
					solOutside.Translate(0, depthOffset + 0.5 * profile.Depth, 0);
					solOutside.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(outline.Points[0], outline.Points[1]);
					int outsideSolidIndex = solids.Add(solOutside);
				}
				else
				{
					Solid sol = new Solid();
					sol.Sweep(outline, depthVector, profile.MaterialIndexOutside, profile.MaterialIndexOutside, profile.MaterialIndexOutside);
					sol.Translate(0, depthOffset, 0);
					sol.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(outline.Points[0], outline.Points[1]);
					solids.Add(sol);
				}
			}
			// Child elements that have not been computed are skipped.
			foreach (ElementBase ephermalElement in elements)
				if (ephermalElement.IsComputed)
					ephermalElement.CreateSolids(solids);
		}

		/// <summary>
		/// Set the used profile in the parent <see cref="Construction"/>.
		/// Updates that id of the profile in <see cref="FrameBase"/>.
		/// </summary>
		public void SetProfile(double width, double depth)
		{
			if (parent == null)
				return;
			profile = parent.SetProfile(width, depth, ref profileID);
		}

		/// <summary>
		/// Set the used profile in the parent <see cref="Construction"/>.
		/// Updates that id of the profile in <see cref="FrameBase"/>.
		/// </summary>
		public void SetProfile(Profile newProfile)
		{
			if (parent == null)
				return;
			profile = parent.SetProfile(newProfile, ref profileID);
		}

		/// <summary>
		/// Recontructs all internal references to the <see cref="Construction"/>.
		/// </summary>
		/// <param name="parentConstruction">The <see cref="Construction"/> to reference.</param>
		public virtual void ReconstructReferences(Construction parentConstruction)
		{
			parent = parentConstruction;
			// A profile index that is out of range, for example after the profile list has shrunk,
			// falls back to the first profile, so the parent must have at least one profile.
			if (profileID < 0 || profileID >= parent.Profiles.Count)
				profile = parent.Profiles[0];
			else
				profile = parent.Profiles[profileID];
			foreach (ElementBase el in elements)
			{
				el.ReconstructReferences(this);
			}
		}

		#endregion Interface

		#region Helpers

		/// <summary>
		/// Copies the base fields to another <see cref="FrameBase"/>.
		/// </summary>
		private void CopyBaseFieldsTo(FrameBase destination)
		{
			destination.parent = parent;
			destination.depthOffset = depthOffset;
			destination.profile = profile;
			// When there is no profile, the raw index is kept so that ReconstructReferences can
			// still resolve it later.
			if (profile == null)
				destination.profileID = profileID;
			else
				destination.profileID = destination.parent.Profiles.IndexOfReference(destination.profile);
		}

		/// <summary>
		/// Flushes the points of a 2d rectangle so specific indices.
		/// </summary>
		/// <param name="toFlush">The <see cref="Poly2"/> to flush.</param>
		/// <returns>A <see cref="List{T}"/> of <see cref="System.Int32"/> containging the edge indizes</returns>
		private static List<int> FlushPointsIndices(Poly2 toFlush)
		{
			// The list always starts at index 0, and each later entry marks the end of a straight
			// side at a corner point.
			List<int> edgeIndizes = new List<int>(5) { 0 };
			bool edgePointBackup = false;
			for (int i = 0; i < toFlush.PointCount; ++i)
			{
				int inext = (i + 1) % toFlush.PointCount;
				// Despite its name, this is the point two steps ahead of i, and it is used to test
				// the turn at inext.
				int iprev = (inext + 1) % toFlush.PointCount;
				// Edges that are parallel to an axis always count as a side end.
				if (Util.NearZero(toFlush[inext].x - toFlush[i].x) || Util.NearZero(toFlush[inext].y - toFlush[i].y))
				{
					if (edgePointBackup)
						edgeIndizes.Add(i);
					edgeIndizes.Add((inext == 0) ? toFlush.PointCount : inext);
					edgePointBackup = false;
				}
				else
				{
					// The dot product of the two edges at inext is positive or zero when the turn
					// is 90 degrees or sharper, which marks a corner; blunter turns count as
					// points partway along a side.
					double angle = ((toFlush.Points[(i)] - toFlush.Points[(inext)]).DotProduct(toFlush.Points[(iprev)] - toFlush.Points[(inext)]));
					if (angle > 0 || Util.NearZero(angle, 1.0e-12))
					{
						edgeIndizes.Add((inext == 0) ? toFlush.PointCount : inext);
						edgePointBackup = false;
					}
					else
					{
						edgePointBackup = true;
					}
				}
			}
			// A pending point that was not a corner at the end of the loop still closes the
			// contour at PointCount.
			if (edgePointBackup)
				edgeIndizes.Add(toFlush.PointCount);

			return edgeIndizes;
		}

		/// <summary>
		/// Removes redundant indizes.
		/// </summary>
		/// <param name="List1">A <see cref="List{T}"/> of <see cref="System.Int32"/> containing edge indizes.</param>
		/// <param name="List2">A <see cref="List{T}"/> of <see cref="System.Int32"/> containing edge indizes.</param>
		private static void MergePointsIndices(List<int> List1, List<int> List2)
		{
			if (List1 == null || List2 == null || List1.Count == List2.Count)
				return;

			var result = List1.Count > List2.Count ? List1 : List2;
			var toCompare = List1.Count > List2.Count ? List2 : List1;

			// The loop looks for the first span where one list takes a single step while the other
			// skips points, and removes the index that starts that span in the longer list.
			for (int i = 0; i < toCompare.Count - 1; ++i)
			{
				int icircNextToCompare = (i + 1) % toCompare.Count;
				int diffToCompare = toCompare[icircNextToCompare] - toCompare[i];
				int diffToResult = result[icircNextToCompare] - result[i];

				if ((diffToCompare == 1 && diffToResult > 1) || (diffToCompare > 1 && diffToResult == 1))
				{
					result.RemoveAt(i);
					return;
				}
			}
			// This removal runs only when the loop found no mismatched span.
			result.RemoveAt(result.Count - 2);
		}

		#endregion Helpers
	}
}
