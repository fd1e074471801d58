#region ***** using *****
using System;
using System.Collections;
using System.Runtime.Serialization;

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo.Attributes;
#endregion ***** using *****

namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	/// 2D graphics element that represents a rectangle object.
	/// </summary>
	[Serializable]
	public class BaseRect : BaseObject, IGrapics2DElement, IToggleOffsetProvider
	{
		#region ***** Standard *****

		#region ***** members *****

		/// <summary>
		/// The corners are kept in a fixed order. Height is p1 to p2, width is p1 to p4, and the
		/// diagonals are p1 to p3 and p2 to p4. OnAppliedData and GetDiagonalIntersection depend on
		/// this order.
		/// </summary>
		protected Vector3 p1;
		protected Vector3 p2;
		protected Vector3 p3;
		protected Vector3 p4;

		#endregion ***** members *****

		/// <summary>
		/// Initializes a new instance of the <see cref="Brivelin.CyCore.Graphics2D.BaseRect"/> class.
		/// </summary>
		/// <param name="doc">The document this element is stored in.</param>
		/// <param name="viewSpecific">True if the object is view specific.</param>
		/// <param name="pt1">The rectangles first corner.</param>
		/// <param name="pt2">The rectangles second corner.</param>
		/// <param name="pt3">The rectangles third corner.</param>
		/// <param name="pt4">The rectangles fourth corner.</param>
		/// <param name="properties">The 2d properties object.</param>
		public BaseRect(Document doc,
			bool viewSpecific,
			Vector3 pt1,
			Vector3 pt2,
			Vector3 pt3,
			Vector3 pt4,
			Filled2DProperties properties)
			: base(doc)
		{
			this.ObjectVersion = 1;

			Vector3List oEncasedVectors = new Vector3List(4);
			int oEncidx = -1;

			oEncidx = oEncasedVectors.Add(pt1);
			oEncidx = oEncasedVectors.Add(pt2);
			oEncidx = oEncasedVectors.Add(pt3);
			oEncidx = oEncasedVectors.Add(pt4);

			// The bounding box of the four given points is used to sort them into the fixed corner
			// order, whatever order they were passed in.
			BBox3 bbox = oEncasedVectors.GetBBox();

			// The first three corners must not be collinear, because the plane normal decides
			// which axis-aligned layout is used.
			Plane hPlane = new Plane(pt1, pt2, pt3);

			switch (hPlane.Normal.GetNormalAxis ())
			{
				case Util.AxisType.X:
					// For each corner, the given point nearest a chosen box corner is taken. In a
					// tilted rectangle one given point can be nearest to two box corners, so a
					// corner can appear twice.
					this.p1 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.max.x, bbox.min.y, bbox.max.z));
					this.p2 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.max.x, bbox.min.y, bbox.min.z));
					this.p3 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.max.x, bbox.max.y, bbox.min.z));
					this.p4 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.max.x, bbox.max.y, bbox.max.z));
					break;
				case Util.AxisType.Y:
					this.p1 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.min.x, bbox.max.y, bbox.max.z));
					this.p2 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.min.x, bbox.max.y, bbox.min.z));
					this.p3 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.max.x, bbox.max.y, bbox.min.z));
					this.p4 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.max.x, bbox.max.y, bbox.max.z));
					break;
				// A Z normal, and any other result, falls through to the layout in the XY plane.
				case Util.AxisType.Z:

				default:
					this.p1 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.min.x, bbox.max.y, bbox.max.z));
					this.p2 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.min.x, bbox.min.y, bbox.max.z));
					this.p3 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.max.x, bbox.min.y, bbox.max.z));
					this.p4 = oEncasedVectors.GetNearestPoint (new Vector3 (bbox.max.x, bbox.max.y, bbox.max.z));
					break;
			}

			
			// The transformation starts at the rectangle center, which is where the two diagonals
			// cross.
			this.transformation.Move (this.GetDiagonalIntersection());

			// With no properties, nothing is added to the properties collection, Props2D stays
			// null, and Insert2DRep draws nothing.
			if (properties != null)
			{
				Filled2DProperties localProperties = (Filled2DProperties)properties.Clone();
				localProperties.Angle = Angle;
				localProperties.Width = Width;
				localProperties.Height = Height;

										int iIndexProps = this.objectProps.Add(localProperties);

			}
			this.objectViewSpecific = viewSpecific;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Brivelin.CyCore.Graphics2D.BaseRect"/> class.
		/// </summary>
		/// <param name="source">Another instance to be used as a source.</param>
		public BaseRect(BaseRect source)
			: base(source)
		{
			// The corners are cloned so that the copy and the source never share a corner object
			// that Translate or Rotate changes in place.
			this.p1 = (Vector3)source.p1.Clone();
			this.p2 = (Vector3)source.p2.Clone();
			this.p3 = (Vector3)source.p3.Clone();
			this.p4 = (Vector3)source.p4.Clone();
		}

		/// <summary>
		/// Serialization constructor
		/// </summary>
		/// <param name="info">The serialization informations.</param>
		/// <param name="context">The serialization context.</param>
		protected BaseRect(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The keys "FP1" to "FP4" must match GetObjectData.
			this.p1 = (Vector3)info.GetValue("FP1", typeof (Vector3));
			this.p2 = (Vector3)info.GetValue("FP2", typeof (Vector3));
			this.p3 = (Vector3)info.GetValue("FP3", typeof (Vector3));
			this.p4 = (Vector3)info.GetValue("FP4", typeof (Vector3));
		}

		#endregion ***** Standard *****

		#region ***** overridables *****

		/// <summary>
		/// Returns true if the object can be modified by the supplied operation, if not
		/// false. E.g. a Poly3Ex must not be modified by any rotation directions. This
		/// is for disabling the rotation cube for this object type.
		/// </summary>
		/// <param name="modification">The modification to check for.</param>
		/// <returns>True if the object can be modified by the supplied operation.</returns>
		public override bool IsMutableBy(Modifications modification)
		{
			// Free 3D rotation is refused. The in-plane angle is changed through the property
			// panel.
			if (Brivelin.PrilaZo.FlagSet.AnyFlagsSet(modification,
				Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Updates the graphic elements to reflect the current state of a modified object.
		/// </summary>
		/// <param name="eventArgs">The CyGraphics2D.BaseObjectEventArgs object..</param>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{

		}

		/// <summary>
		/// Moves the portion by the supplied vector.
		/// </summary>
		/// <param name="translation">The vector which is used to move the portion.</param>
		/// <param name="createUndoEntry">True, if an undo entry schould be carried out.</param>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			base.Move(translation, createUndoEntry);
			// Each corner moves along with the base transformation.
			p1.Translate(translation);
			p2.Translate(translation);
			p3.Translate(translation);
			p4.Translate(translation);
		}

		/// <summary>
		/// Rotates the 3D object the supplied vector.
		/// </summary>
		/// <param name="center">The base vector for the rotation.</param>
		/// <param name="axis">The axis vector.</param>
		/// <param name="angle">The rotation angle in rad.</param>
		/// <param name="createUndoEntry">True, if an undo entry schould be carried out.</param>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);
			p1.Rotate(center, axis, angle);
			p2.Rotate(center, axis, angle);
			p3.Rotate(center, axis, angle);
			p4.Rotate(center, axis, angle);
		}

		/// <summary>
		/// Applies a transformation to the object.
		/// </summary>
		/// <param name="matrix">The affine transformation matrix.</param>
		/// <param name="createUndoEntry">True, if an undo entry should be carried out.</param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);
			p1.Transform(matrix);
			p2.Transform(matrix);
			p3.Transform(matrix);
			p4.Transform(matrix);
		}

		/// <summary>
		/// Inserts the 2d representation of the graphic object.
		/// </summary>
		/// <param name="viewMan">The view manager the object is to be added to.</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// we insert the 2d rep only in case this object is a view specific object
			// or in case we are in top view mode
			if (!this.IsViewSpecific && ! (viewMan is ViewManTopView))
			{
				return;
			}

			ViewManSection viewManSection = viewMan as ViewManSection;

			// get the rectangle property (frame)
			Filled2DProperties rectProps = this.Props2D;

			// Without a properties object there is no line or fill style, so nothing is drawn.
			if (rectProps == null)
			{
				return;
			}

			// insert the object
			if (viewManSection != null)
			{
				viewManSection.InsertRectNoClip((BaseObject) this,
					this.p1, this.p2, this.p3, this.p4, rectProps.LineProps,
					rectProps.FillProps,
					V2DObjectBehaviorFlags.Visible
					| V2DObjectBehaviorFlags.Selectable
					| V2DObjectBehaviorFlags.Snapable);
			}
			else
			{
				viewMan.InsertRect((BaseObject) this,
					this.p1, this.p2, this.p3, this.p4, rectProps.LineProps,
					rectProps.FillProps,
					V2DObjectBehaviorFlags.Visible
					| V2DObjectBehaviorFlags.Selectable
					| V2DObjectBehaviorFlags.Snapable);
			}
		}

		/// <summary>
		/// Inserts the 3d representation of the graphic object.
		/// </summary>
		/// <param name="viewMan">The view manager the object is to be added to.</param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		/// <summary>
		/// Returns the objects 2d polygon.
		/// </summary>
		/// <param name="viewMan">The 2d view.</param>
		/// <returns></returns>
		public override Poly2 GetPoly2D (ViewMan2D viewMan)
		{
			// Only the plan view builds the outline from the corners. Dropping each Z gives a
			// closed four-point polygon in the order p1, p2, p3, p4.
			if (viewMan is ViewManTopView)
			{
				Poly2 poly = new Poly2();

				int iIndex1 = poly.Points.Add (new Vector2 (p1));
				int iIndex2 = poly.Points.Add (new Vector2 (p2));
				int iIndex3 = poly.Points.Add (new Vector2 (p3));
				int iIndex4 = poly.Points.Add (new Vector2 (p4));
				poly.Closed = true;

				return poly;
			}

			return base.GetPoly2D (viewMan);
		}

		/// <summary>
		/// Creates a copy of this element.
		/// </summary>
		/// <returns>A copy of this element.</returns>
		public override object Clone()
		{
			BaseRect rectClone = new BaseRect(this);

			// A clone gets a new identity. The undo snapshot below keeps the old one.
			rectClone.objectGuid = Guid.NewGuid();

			return rectClone;
		}

		/// <summary>
		/// Clones this object with the intend of storing a snapshot of this
		/// particular state.
		/// </summary>
		/// <returns>A deep copy of the object in a state that was valid right
		/// before the decision to clone had been made.</returns>
		public override object CloneUndo()
		{
			return new BaseRect(this);
		}

		/// <summary>Returns the type name of this element.</summary>
		/// <param name="nameCase"></param>
		/// <returns>The type name.</returns>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.Singular:
				{
					return ResourceHelper.GetString ("strRectangle_x");
				}
				case TypeNameCase.Plural:
				{
					return ResourceHelper.GetString ("strRectangle");
				}
				case TypeNameCase.Genitive:
				{
					return ResourceHelper.GetString ("strRectangle_");
				}
				default:
				{
					return base.GetTypeName (nameCase);
				}
			}
		}

		/// <summary>
		/// Retrieves an object for the data grid which can be used to present
		/// the user with data that can be modified using the "ApplyChangedData" method.
		/// </summary>
		/// <param name="deepCopyDataObjects">True to make a deep copy of the objects.</param>
		/// <returns>An ArrayList containing at least one object.</returns>
		public override IList GetDataFromObject(bool deepCopyDataObjects)
		{
			// get the proxy list
			IList list = base.GetDataFromObject(deepCopyDataObjects);

			BasePropertiesCollList bpl = list as BasePropertiesCollList;

			if (bpl != null)
			{
				Filled2DProperties props = bpl.GetTypedObject (typeof (Filled2DProperties))
					as Filled2DProperties;
				if (props != null)
				{
					// Width, height and angle are refreshed from the live corners before they are
					// shown.
					props.Width = this.Width;
					props.Height = this.Height;
					props.Angle = this.Angle;
				}
			}

			return list;
		}

		/// <summary>
		/// This method gets called by DataSet a connected document after
		/// receiving data from a specific DataGroup.
		/// </summary>
		/// <param name="eventArgs">Event args for this object.</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			Filled2DProperties props2D = this.Props2D;

			if (props2D != null)
			{
				// check if we should setup new width/height
				double currentWidth = this.Width;
				double currentHeight = this.Height;

				// A zero width entry leaves the width unchanged.
				if (!Util.NearZero (props2D.Width))
				{
					if(!Util.NearEqual (currentWidth, props2D.Width))
					{
						// Each side moves out by half the difference, so the center stays in
						// place. For example, going from width 2 to width 3 moves p3 and p4 by 0.5
						// along p1 to p4, and moves p1 and p2 by 0.5 the other way.
						double deltaWidth = props2D.Width - currentWidth;
						Vector3 directionVector = this.p4 - this.p1;
						// The direction is cut to unit length, so the offset equals half of the
						// width change.
						double distance = directionVector.Normalize();

						this.p4.Translate(directionVector * (0.5 * deltaWidth));
						this.p3.Translate(directionVector * (0.5 * deltaWidth));
						directionVector.Invert ();
						this.p2.Translate (directionVector * (0.5 * deltaWidth));
						this.p1.Translate (directionVector * (0.5 * deltaWidth));
					}
				}
				if (!Util.NearZero (props2D.Height))
				{
					if (!Util.NearEqual (currentHeight, props2D.Height))
					{
						double deltaHeight = props2D.Height - currentHeight;

						// The direction is taken again after the width step. Moving p1 and p2 by
						// the same vector keeps their difference.
						Vector3 directionVector = this.p2 - this.p1;
						double distance = directionVector.Normalize();

						this.p2.Translate(directionVector * (0.5 * deltaHeight));
						this.p3.Translate(directionVector * (0.5 * deltaHeight));
						directionVector.Invert ();
						this.p4.Translate (directionVector * (0.5 * deltaHeight));
						this.p1.Translate (directionVector * (0.5 * deltaHeight));
					}
				}

				// check if we have a new angle value
				double currentAngle = this.Angle;
				if (!Util.NearEqual (currentAngle, props2D.Angle))
				{
					// Only the difference from the current angle is applied.
					double deltaAngle = props2D.Angle - currentAngle; 

					if(!IsViewSpecific)
					{
						// If we are in a 3d environment, the polygon can potentially tilted.
						// In this case we must take the tilt normal into account, what is done
						// by reversing the angle here.
						deltaAngle *= -1;
					}

					// first calculate the normal vector of this polygon, then rotate the
					// whole polygon in this plane
					Plane rectPlane = new Plane (p1, p2, p3);
					// The rotation is around the diagonal crossing, in the rectangle's own plane,
					// so the center stays fixed.
					Vector3 rotationCenter = this.GetDiagonalIntersection();
					p1.Rotate (rotationCenter, rectPlane.Normal, deltaAngle);
					p2.Rotate (rotationCenter, rectPlane.Normal, deltaAngle);
					p3.Rotate (rotationCenter, rectPlane.Normal, deltaAngle);
					p4.Rotate (rotationCenter, rectPlane.Normal, deltaAngle);
				}
			}
		}
		#endregion ***** overridables *****

		#region ***** interface IToggleOffsetProvider *****

		/// <summary>
		/// Adds the toggle offsets.
		/// </summary>
		/// <param name="toggleOffsets">The toggle offsets.</param>
		/// <param name="modification">The modification.</param>
		/// <returns></returns>
		public bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{
			// Offsets run from the center to each corner, in the same order as the corners are
			// stored.
			Vector3 center = GetDiagonalIntersection();
			int idx = toggleOffsets.Add(center - p1);
			idx = toggleOffsets.Add(center - p2);
			idx = toggleOffsets.Add(center - p3);
			idx = toggleOffsets.Add(center - p4);

			return true;
		}

		/// <summary>
		/// Transforms the toggle offset.
		/// </summary>
		/// <param name="toggleOffset">The toggle offset.</param>
		public void TransformToggleOffset (Vector3 toggleOffset)
		{
		}

		#endregion ***** interface IToggleOffsetProvider *****

		#region ***** Serialization *****

		/// <summary>
		/// Gets the object data from this instance.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The serialization context.</param>
		public override void GetObjectData(SerializationInfo info,
			StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("FP1", this.p1);
			info.AddValue("FP2", this.p2);
			info.AddValue("FP3", this.p3);
			info.AddValue("FP4", this.p4);
		}

		#endregion ***** Serialization *****

		public void RotateInViewPlane (Vector3 center, double angle)
		{

		}

		#region ***** properties *****

		/// <summary>
		/// Gets the 2D graphics properties.
		/// </summary>
		[AssignableProperty(typeof (ResourceHelper), "strProps2D", AssignablePropertyType.Static)]
		public virtual Filled2DProperties Props2D
		{
			get
			{
				return this.objectProps.GetTypedObject(typeof (Filled2DProperties))
					as Filled2DProperties;
			}
		}

		/// <summary>
		/// Gets the rectangle's angle.
		/// </summary>
		public double Angle
		{
			get
			{
				// The angle comes from the height edge p1 to p2, projected onto the 2D plane
				// picked by the normal axis, plus a quarter turn.
				Vector3 vector = this.p2 - this.p1;

				Util.AxisType normalAxis = new Plane(p1, p2, p3).Normal.GetNormalAxis();

				return new Vector2(vector, normalAxis).Angle + Math.PI / 2.0;
			}
		}

		/// <summary>
		/// Gets the rectangle's width.
		/// </summary>
		public double Width
		{
			get
			{
				// The distance from p1 to p4. This relies on p1 to p4 being one side, not a
				// diagonal.
				return this.p1.GetDistanceTo(this.p4);
			}
		}

		/// <summary>
		/// Gets the rectengle's height.
		/// </summary>
		public double Height
		{
			get
			{
				return this.p1.GetDistanceTo(this.p2);
			}
		}

		#endregion ***** properties *****

		#region ***** internals *****

		private Vector3 GetDiagonalIntersection() {
			// The diagonals are p1 to p3 and p2 to p4.
			Line3 line = new Line3(this.p1, this.p3);
			Line3 line2 = new Line3(this.p2, this.p4);
			IntersectionResult result = line.Intersection(line2);
			if (result.IsIntersecting) {
				return result.Intersection3;
			}
			// If the diagonals do not cross, the midpoint of p1 to p3 is used as the center.
			return line.CreateCollinearPointEx(0.5);
		}
		#endregion ***** internals *****
	}
}
