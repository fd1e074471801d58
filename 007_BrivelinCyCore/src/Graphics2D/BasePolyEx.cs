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
	#region ***** BasePolyEx *****

	/// <summary>
	/// 3D graphics element that represents a flat polygon object.
	/// </summary>
	[Serializable]
	public class BasePolyEx : BaseObject, IGrapics2DElement, IToggleOffsetProvider
	{
		#region ***** std *****

		#region ***** members *****

		/// <summary>
		/// Polygon geometry in its current position. Move, Rotate, Transform and the property panel
		/// change it in place, and Width, Height, Angle and the toggle offsets read it through
		/// Contours[0].
		/// </summary>
		protected Poly3Ex poly;

		#endregion ***** members *****

		/// <summary>
		/// Initializes a new instance of the <see cref="Brivelin.CyCore.Graphics2D.BasePolyEx"/> class.
		/// </summary>
		/// <param name="doc">The document this element is stored in.</param>
		/// <param name="viewSpecific">True if the object is view specific.</param>
		/// <param name="poly">The polygon to be shown.</param>
		/// <param name="properties">The 2d properties object.</param>
		public BasePolyEx(Document doc,
			bool viewSpecific,
			Poly3Ex poly,
			Filled2DProperties properties)
			: base(doc)
		{
			// The passed polygon must hold at least one contour, because the center, width, height
			// and angle are all read from Contours[0].
			this.ObjectVersion = 1;

			// just be on the safe side... 
			this.poly = (Poly3Ex)poly.Clone();

			// set the transformation...
			this.transformation.Move(poly.Contours[0].GetCenter());

			// A clone, so that one properties object handed to several constructors is not shared
			// between elements.
			Filled2DProperties localProperties = (Filled2DProperties)properties.Clone();
			// initialize the angle, width and height properties by the actual
			// values of the polygon
			localProperties.Angle = this.Angle;
			// Width, Height and Angle read this.poly, so the polygon field has to be assigned
			// before this point.
			localProperties.Width = this.Width;
			localProperties.Height = this.Height;

			// The stored properties become the object's Props2D, which OnAppliedData later
			// compares against the live geometry.
			int iIndexProps = this.objectProps.Add(localProperties);

			this.objectViewSpecific = viewSpecific;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="Brivelin.CyCore.Graphics2D.BasePolyEx"/> class.
		/// </summary>
		/// <param name="source">Another instance to be used as a source.</param>
		public BasePolyEx(BasePolyEx source)
			: base(source)
		{
			// A separate polygon copy, so that moving the copy or undoing a change never moves the
			// source element.
			this.poly = (Poly3Ex)source.poly.Clone();
		}

		/// <summary>
		/// Serialization constructor
		/// </summary>
		/// <param name="info">The serialization informations.</param>
		/// <param name="context">The serialization context.</param>
		protected BasePolyEx(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Reads the key written by GetObjectData. Both sides must keep the name "Poly" or
			// saved projects will not load.
			this.poly = (Poly3Ex)info.GetValue("Poly", typeof(Poly3Ex));
		}

		#endregion ***** std *****

		#region ***** overridables *****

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
			// The base transformation and the polygon points move by the same vector, so both stay
			// aligned.
			base.Move(translation, createUndoEntry);
			poly.Translate(translation);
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
			poly.Rotate(center, axis, angle);
		}

		/// <summary>
		/// Applies a transformation to the object.
		/// </summary>
		/// <param name="matrix">The affine transformation matrix.</param>
		/// <param name="createUndoEntry">True, if an undo entry should be carried out.</param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);
			// The points are transformed with the same matrix as the base transformation, so the
			// stored geometry keeps matching it.
			poly.Transform(matrix);
		}

		/// <summary>
		/// Returns true if the object can be modified by the supplied operation, if not
		/// false. E.g. a Poly3Ex must not be modified by any rotation directions. This
		/// is for disabling the rotation cube for this object type.
		/// </summary>
		/// <param name="modification">The modification to check for.</param>
		/// <returns>True if the object can be modified by the supplied operation.</returns>
		public override bool IsMutableBy(Modifications modification)
		{
			// Free rotation about X, Y or Z is refused. The angle is changed only in the polygon
			// plane through OnAppliedData.
			if (Brivelin.PrilaZo.FlagSet.AnyFlagsSet(modification,
				Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ))
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Inserts the 2d representation of the graphic object.
		/// </summary>
		/// <param name="viewMan">The view manager the object is to be added to.</param>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// Elements that are not view specific are drawn only in the plan view. View specific
			// ones are drawn in whatever view manager calls this.
			if (!this.IsViewSpecific && ! (viewMan is ViewManTopView))
			{
				return;
			}

			// insert the object
			ViewManSection viewManSection = viewMan as ViewManSection;
			if (viewManSection != null)
			{
				// Section views take the unclipped insert. All other 2D views use the normal
				// insert.
				viewManSection.InsertPoly3ExNoClip((BaseObject)this,
					this.poly, this.Props2D.LineProps, this.Props2D.FillProps,
					V2DObjectBehaviorFlags.Visible
					| V2DObjectBehaviorFlags.Selectable
					| V2DObjectBehaviorFlags.Snapable);
			}
			else
			{
				viewMan.InsertPoly3Ex((BaseObject)this,
					this.poly, this.Props2D.LineProps, this.Props2D.FillProps,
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
			// The polygon is not projected here, so the 2D outline comes from the base class.
			return base.GetPoly2D (viewMan);
		}

		/// <summary>
		/// Creates a copy of this element.
		/// </summary>
		/// <returns>A copy of this element.</returns>
		public override object Clone()
		{
			BasePolyEx polyClone = new BasePolyEx(this);

			// A clone is a new document object and gets its own identity. CloneUndo keeps the
			// identity so that the snapshot replaces the same object.
			polyClone.objectGuid = Guid.NewGuid();

			return polyClone;
		}

		/// <summary>
		/// Clones this object with the intend of storing a snapshot of this
		/// particular state.
		/// </summary>
		/// <returns>A deep copy of the object in a state that was valid right
		/// before the decision to clone had been made.</returns>
		public override object CloneUndo()
		{
			return new BasePolyEx(this);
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
					return ResourceHelper.GetString ("strPolygon_x");
				}
				case TypeNameCase.Plural:
				{
					return ResourceHelper.GetString ("strPolygon");
				}
				case TypeNameCase.Genitive:
				{
					return ResourceHelper.GetString ("strPolygon_");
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
		/// <returns>An ArrayList containing at least one object</returns>
		public override IList GetDataFromObject(bool deepCopyDataObjects)
		{
			IList list = base.GetDataFromObject (deepCopyDataObjects);

			BasePropertiesCollList bpl = list as BasePropertiesCollList;

			if (bpl != null)
			{
				Filled2DProperties props = bpl.GetTypedObject (typeof (Filled2DProperties))
					as Filled2DProperties;
				if (props != null)
				{
					// The panel shows values measured from the current geometry, not the stored
					// values, so it reflects earlier moves and rotations.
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

				// The geometry is rescaled only when an entered size is non-zero and differs from
				// the current size. A zero entry is treated as "unchanged" and never collapses the
				// polygon.
				if((!Util.NearZero (props2D.Width) && !Util.NearEqual (currentWidth, props2D.Width))
					|| (!Util.NearZero (props2D.Height) && !Util.NearEqual (currentHeight, props2D.Height)))
				{
					// Scale factors are the entered size over the current size. For example, a
					// width of 4 entered for a current width of 2 gives scaleX = 2. A current size
					// of zero divides by zero.
					double scaleX = Util.NearZero (props2D.Width) ? 1 : props2D.Width / currentWidth;
					double scaleY = Util.NearZero (props2D.Height) ? 1 : props2D.Height / currentHeight;

					// check for section views
					BView2D bView = objectFoil as BView2D;
					if(bView != null
						&& bView.IsSectionView)
					{
						ViewMan2D viewMan2D = bView.View.ViewMap.ViewMan as ViewMan2D;
						if(viewMan2D != null)
						{
							BBox3 bbox = this.poly.GetBBox ();
							// In a section view the width runs along a horizontal direction set by
							// the view plane normal. It is split between the world X and Y scales
							// using the normal's y and x parts, and the height scales the world Z.
							double scaleWidth = Util.NearZero (props2D.Width) ? 1 : props2D.Width
								* Util.Abs(viewMan2D.ViewPlane.Normal.y)
								/ bbox.Width;
							double scaleDepth = Util.NearZero (props2D.Width) ? 1 : props2D.Width
								* Util.Abs(viewMan2D.ViewPlane.Normal.x)
								/ bbox.Depth;

							foreach(Poly3 contour in this.poly.Contours)
							{
								contour.Scale(scaleWidth, scaleDepth, scaleY);
							}
						}
					}
					else
					{
						foreach(Poly3 contour in this.poly.Contours)
						{
							contour.Scale(scaleX, scaleY, 1);
						}
					}

					// adjust the transformation
					this.transformation.MoveTo(poly.Contours[0].GetCenter());
				}

				// check if we have a new angle value
				double currentAngle = this.Angle;
				if(!Util.NearEqual (currentAngle, props2D.Angle))
				{
					// The rotation is only the difference to the current angle. For example,
					// changing the angle from 0.5 to 0.8 rotates by 0.3.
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
					Plane polyPlane = poly.GetPolygonPlane ();
					// The rotation is around the first contour's center and the polygon's own
					// normal, so the polygon stays in its plane.
					poly.Rotate (poly.Contours[0].GetCenter(), polyPlane.Normal, deltaAngle);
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
			// Offsets run from each point of the first contour to its center. Other contours add
			// no offsets.
			Vector3 center = this.poly.Contours[0].GetCenter();

			foreach (Vector3 vector3 in this.poly.Contours[0].Points)
			{
				toggleOffsets.Add (center - vector3);
			}

			return true;
		}

		/// <summary>
		/// Transforms the toggle offset.
		/// </summary>
		/// <param name="toggleOffset">The toggle offset.</param>
		public void TransformToggleOffset(Vector3 toggleOffset)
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
			base.GetObjectData (info, context);

			// Saved under the key that the serialization constructor reads back.
			info.AddValue("Poly", this.poly);
		}

		#endregion ***** Serialization *****

		public void RotateInViewPlane (Vector3 center, double angle)
		{
		}

		#region ***** Properties *****


		/// <summary>
		/// Gets the 2D graphics properties.
		/// </summary>
		[AssignableProperty(typeof (ResourceHelper), "strProps2D", AssignablePropertyType.Static)]
		public Filled2DProperties Props2D
		{
			get
			{
				return this.objectProps.GetTypedObject (typeof (Filled2DProperties))
					as Filled2DProperties;
			}
		}

		/// <summary>
		/// Gets the polygon object.
		/// </summary>
		public Poly3Ex Polygon
		{
			get
			{
				return this.poly;
			}
		}

		/// <summary>
		/// Gets the polygon's width.
		/// </summary>
		public double Width
		{
			get
			{
				return this.poly.Contours[0].FlatWidth;
			}
		}

		/// <summary>
		/// Gets the polygon's height.
		/// </summary>
		public double Height
		{
			get
			{
				return this.poly.Contours[0].FlatHeight;
			}
		}

		/// <summary>
		/// Gets the polygon's angle.
		/// </summary>
		public double Angle
		{
			get
			{
				return this.poly.Contours[0].FlatAngle;
			}
		}

		#endregion ***** Properties *****
	}
	#endregion ***** BasePolyEx *****
}
