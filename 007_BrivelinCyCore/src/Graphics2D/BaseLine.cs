namespace Brivelin.CyCore.Graphics2D {
	using System;
	using System.Collections;
	using System.Runtime.Serialization;
	using System.Runtime.Serialization.Formatters.Binary;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Collections;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Attributes;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.CyMath.Collections;
	using Brivelin.CyCore.V2D;
	using ResourceHelper = Brivelin.CyCore.ResourceHelper;
	
	/// <summary>
	/// BaseLine inserts a single line into the 3D & 2D drawings.
	/// </summary>
	[Serializable]
	public class BaseLine : BaseObject, IGrapics2DElement, IToggleOffsetProvider, IReshapeable {
		/// <summary>
		/// startPoint of line.
		/// </summary>
		protected Vector3 startPoint;

		/// <summary>
		/// endPoint of line.
		/// </summary>
		protected Vector3 endPoint;

		/// <summary>
		/// Stores the clip style of the line.
		/// In section views, we have to create a special deviation line segment.
		/// </summary>
		protected GDIDeviationLineStyle deviationStyle;


		/// <summary>
		/// Constructor. Inserts a single line into 3D & 2D drawings.
		/// </summary>
		/// <param name="doc">Document the object belongs to.</param>
		/// <param name="viewSpecific">View specific flag.</param>
		/// <param name="p1">Start vertex.</param>
		/// <param name="p2">End vertex.</param>
		/// <param name="properties">Properties of the vertex.</param>
		public BaseLine(Document doc, bool viewSpecific, Vector3 p1, Vector3 p2, Line2DProperties properties) : base(doc) {
			// Version 1 of the saved layout; the serialization constructor tolerates a missing or
			// unreadable deviation style from older data.
			ObjectVersion = 1;

			startPoint = p1;
			endPoint = p2;
			// The object origin sits at the midpoint of the two vertices, so the origin marker and
			// the toggle offsets are measured from the same point.
			transformation.Move(p1.MidPoint(p2));

			// add properties 
			Line2DProperties lineProps = (Line2DProperties)properties.Clone();
			// The length shown in the property dialog is taken from the geometry, not from the
			// passed properties, so OnAppliedData sees no difference until the user edits it.
			lineProps.Length = this.Length;
			objectProps.Add(lineProps);

			// set view specific
			objectViewSpecific = viewSpecific;


			// Only deviation lines carry a deviation style; for every other style the field stays
			// null and ComputeScaleDeviation returns at once.
			if (lineProps.LineProps.LineStyle == LineStyle.CustomTemplateExcursion) {
				// get the relevant dev style
				deviationStyle = (GDIDeviationLineStyle)DrawUtil.GdiDeviationLineStyleList.GetGDIDeviationStyle(lineProps.LineProps.PenStyle).Clone() as GDIDeviationLineStyle;
			}

			// scale all measurements based on the screen dpi for that sections dev height
			this.ComputeScaleDeviation();

		}

		/// <summary>
		/// Copy Constructor.
		/// </summary>
		/// <param name="source">Source.</param>
		public BaseLine(BaseLine source) : base(source) {
			// Vertices are cloned so that moving the copy never shifts the source, which matters
			// for undo copies.
			startPoint = (Vector3) source.startPoint.Clone();
			endPoint = (Vector3) source.endPoint.Clone();

			if (source.deviationStyle != null) {
				deviationStyle = new GDIDeviationLineStyle(source.deviationStyle);
			}
		}

		#region Serialization
		/// <summary>
		/// Serialization constructor.
		/// </summary>
		/// <param name="info">Serialization information.</param>
		/// <param name="context">Streaming context.</param>
		protected BaseLine(SerializationInfo info, StreamingContext context) : base(info, context) {
			startPoint = (Vector3) info.GetValue("startPoint", typeof(Vector3));
			endPoint = (Vector3) info.GetValue("endPoint", typeof(Vector3));

			// Data saved without a deviation style, or with one that no longer reads back, loads
			// as a plain line style instead of failing the whole load.
			try {
				deviationStyle = info.GetValue("deviationStyle", typeof(GDIDeviationLineStyle)) as GDIDeviationLineStyle;

			} catch {
				deviationStyle = null;
			}
		}
		#endregion

		#region Common Graph Object members
		/// <summary>
		/// Returns whether the modification pass in can be applied to this object.
		/// </summary>
		/// <param name="modification">Modification.</param>
		/// <returns>Can this object be modified by the modification.</returns>
		public override bool IsMutableBy(Modifications modification) {
			// Rotation about a fixed axis is refused; the line is only turned through the angle
			// handling of the generic modification code.
			if (FlagSet.AnyFlagsSet(modification,
				Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ)) {
				return false;
			}
			return true;
		}

		/// <summary>
		/// Called whenever an object has been modified.
		/// </summary>
		public override void UpdateModified(BaseObjectEventArgs eventArgs) {
		}

		/// <summary>
		/// Moves the object the direction of the translation vector.
		/// </summary>
		/// <param name="translation">Translation.</param>
		public override void Move(Vector3 translation, bool createUndoEntry) {
			// The base call updates the transformation and raises the modified notice; the
			// vertices must follow by the same vector or the origin and the geometry drift apart.
			base.Move(translation, createUndoEntry);	// includes modified notice

			// update geometry
			startPoint.Translate (translation);
			endPoint.Translate (translation);
		}

		/// <summary>
		/// Rotates the object around an axis specified by an orientation and a position.
		/// </summary>
		/// <param name="center">Position on axis.</param>
		/// <param name="axis">Rotation axis.</param>
		/// <param name="angle">Rotation angle in degrees.</param>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry) {
			base.Rotate(center, axis, angle, createUndoEntry);	// includes modified notice

			// update geometry
			startPoint.Rotate(center, axis, angle);
			endPoint.Rotate(center, axis, angle);
		}

		/// <summary>
		/// Transforms the object with the transformation matrix.
		/// </summary>
		/// <param name="matrix">Transformation matrix.</param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry) {
			base.Transform(matrix, createUndoEntry);	// includes modified notice

			// update geometry
			startPoint.Transform(matrix);
			endPoint.Transform(matrix);
		}

		/// <summary>
		/// Insert's the object using the 2D represntation into the 2D view manager.
		/// </summary>
		/// <param name="viewMan">2D view manager.</param>
		public override void Insert2DRep(ViewMan2D viewMan) {
			// A shared object appears only in the top view; section and elevation views show only
			// objects created specifically for them.
			if (!IsViewSpecific && !(viewMan is ViewManTopView)) {
				return;
			}

			// Deviation lines go to the section view manager when there is one, so the segment can
			// follow the surface it is clipped to; plain lines in a section are inserted
			// unclipped.
			if (LineProps.LineProps.LineStyle == LineStyle.CustomTemplateExcursion) {
				ViewManSection secViewMan = viewMan as ViewManSection;

				// if we're in a section, get the line on the surface to clip to.
				if (secViewMan != null) {
					secViewMan.InsertDeviationLineSegment(this,
						startPoint, endPoint,
						this.LineProps.LineProps,
						this.deviationStyle,
						V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable,
						drawingPriority);

				} else {

					viewMan.InsertDeviationLineSegment(this,
						startPoint, endPoint,
						this.LineProps.LineProps,
						this.deviationStyle,
						V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable,
						drawingPriority);
				}

			} else {
				ViewManSection secViewMan = viewMan as ViewManSection;

				// Inserts the line without any clipping
				if (secViewMan != null) {
					secViewMan.InsertLineSegmentNoClip(this,
						startPoint, endPoint,
						this.LineProps.LineProps,
						V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
				} else {

					viewMan.InsertLineSegment(this,
						startPoint, endPoint,
						this.LineProps.LineProps,
						V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
				}
			}
		}

		/// <summary>
		/// Insert's the object using the 3D represntation into the 3D view manager.
		/// </summary>
		/// <param name="viewMan">3D view manager.</param>
		public override void Insert3DRep(ViewMan3D viewMan) {
			return;
		}

		/// <summary>
		/// Gets the Poly2 representation of this object for a view manager.
		/// </summary>
		/// <param name="viewMan">ViewMan.</param>
		/// <returns>2D Representation.</returns>
		public override Poly2 GetPoly2D(ViewMan2D viewMan) {
			// In the top view the outline is simply the two vertices projected to 2D; other views
			// use the generic projection of the base class.
			if (viewMan is ViewManTopView) {		// calculate Poly2 specially for 2D VM
				Poly2 poly2d = new Poly2();
				poly2d.Points.Add(new Vector2(startPoint));
				poly2d.Points.Add(new Vector2(endPoint));
				return poly2d;

			} else {
				return base.GetPoly2D(viewMan);
			}
		}

		/// <summary>
		/// Clones this object.
		/// </summary>
		/// <returns>Cloned object.</returns>
		public override object Clone() {
			BaseLine newObj = new BaseLine(this);
			// A clone is a new object and needs its own identity; CloneUndo keeps the GUID so the
			// undo copy replaces the same object.
			newObj.objectGuid = System.Guid.NewGuid();
			return newObj;
		}

		/// <summary>
		/// Clones this object (for undo).
		/// </summary>
		/// <returns>Cloned object</returns>
		public override object CloneUndo() {
			BaseLine newObj = new BaseLine(this);
			return newObj;
		}

		/// <summary>
		/// Returns the name of the object type.
		/// </summary>
		/// <param name="nameCase">Name case.</param>
		/// <returns>Type name string.</returns>
		public override string GetTypeName(TypeNameCase nameCase) {
			// Subtype 1 uses one resource string for all three cases, including the plural.
			if (LineProps.BaseObjectSubType == 1) {
				switch(nameCase) {
				case TypeNameCase.Singular:
					return ResourceHelper.GetString("strBaseLineSingular");
				case TypeNameCase.Plural:
					return ResourceHelper.GetString("strBaseLineSingular");
				case TypeNameCase.Genitive:
					return ResourceHelper.GetString("strBaseLineSingular");
				default:
					return base.GetTypeName(nameCase);
				}
			}
			switch(nameCase) {
			case TypeNameCase.Singular:
				return ResourceHelper.GetString("strBaseLineSingularFirstLetterUppercase");
			case TypeNameCase.Plural:
				return ResourceHelper.GetString("strBaseLinePluralFirstLetterUppercase");
			case TypeNameCase.Genitive:
				return ResourceHelper.GetString("strBaseLineSingularUppercase");
			default:
				return base.GetTypeName(nameCase);
			}
		}

		/// <summary>
		/// Retreives the objects custom properties as a collection.
		/// </summary>
		/// <param name="deepCopyDataObjects">Deep copy data objects.</param>
		/// <returns>Properties.</returns>
		public override IList GetDataFromObject(bool deepCopyDataObjects) {
			IList res = base.GetDataFromObject(deepCopyDataObjects);
			BasePropertiesCollList bplist = res as BasePropertiesCollList;

			if (bplist != null) {
				Line2DProperties lineProps = bplist.GetTypedObject(typeof(Line2DProperties)) as Line2DProperties;

				if (lineProps != null) {
					// The dialog always starts from the current geometric length, so a length only
					// counts as edited when the user changes it.
					lineProps.Length = this.Length;
				}

			}
			return res;
		}

		/// <summary>
		/// Called after the data has been applied.
		/// </summary>
		/// <param name="eventArgs">event args</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs) {
			base.OnAppliedData(eventArgs);

			// Length is read before the vertices change and is the reference for the adjustment.
			double oldLength = this.Length;

			Line2DProperties lineProps = this.LineProps;
			// A length of zero or near zero is ignored, as is an unchanged length; a line is
			// therefore never shrunk to a point through the dialog.
			if(lineProps != null && !Util.NearZero(lineProps.Length) && !Util.NearEqual(oldLength, lineProps.Length)) {
				// The difference is split evenly between both ends so the midpoint stays fixed.
				// Example: length 4 edited to 6 gives adjustBy 2, and each end moves out by 1.
				double adjustBy = (lineProps.Length - oldLength);

				Line3 editLine = new Line3(startPoint, endPoint);
				editLine.Extend(1d/2d * adjustBy, 1d/2d * adjustBy);

				// Values are copied into the existing vectors so that any holder of StartPoint or
				// EndPoint sees the new position.
				startPoint.CopyValuesFrom(editLine.p1);
				endPoint.CopyValuesFrom(editLine.p2);
			}

			// The pen style may have changed in the dialog, so the deviation style is fetched
			// again before scaling.
			if (LineProps.LineProps.LineStyle == LineStyle.CustomTemplateExcursion) {
				// get the relevant dev style
				deviationStyle = (GDIDeviationLineStyle)DrawUtil.GdiDeviationLineStyleList.GetGDIDeviationStyle(LineProps.LineProps.PenStyle).Clone() as GDIDeviationLineStyle;
			}
			
			// scale all measurements based on the screen dpi for that sections dev height
			this.ComputeScaleDeviation();
		}

		/// <summary>
		/// Returns whether the modification passed in can be applied to this object.
		/// </summary>
		/// <param name="modification">Modification.</param>
		/// <returns>Can this object be modified by the modification.</returns>
		public bool IsModifiableBy(ReshapeModifications modification) {
			// Of the reshape operations, only resizing is offered for a single line.
			if ((modification & ReshapeModifications.Resize) == ReshapeModifications.Resize) {
				return true;
			} else {
				return false;
			}
		}

		/// <summary>
		/// Returns a new geometric 3D object representing this object.
		/// </summary>
		public IGeo3D GeometricData {
			get {
				return new Line3(startPoint, endPoint);
			}
		}

		/// <summary>
		/// Returns a plane which will be used to reshape this three-dimensional object to another plane.
		/// </summary>
		public Plane ReshapePlane {
			get {
				return null;
			}
		}

		/// <summary>
		/// Adds all possible toggle offsets. The offsets are added with regard to an origin which will be drawn at the position specified by the object's attribute ObjectLocation.
		/// </summary>
		/// <param name="toggleOffsets">List to which toggle offsets will be added.</param>
		/// <param name="modification">Type of modification.</param>
		/// <returns>Whether it's permitted to use toggle offset for translation.</returns>
		public bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification) {
			// Two offsets, from the midpoint to each end, so either end can be picked as the
			// reference point.
			Vector3 mp = startPoint.MidPoint(endPoint);
			int index = toggleOffsets.Add(mp - endPoint);
			index = toggleOffsets.Add(mp - startPoint);
			return true;
		}

		/// <summary>
		/// Tells the object to transform (i.e. rotate, translate, mirror, ...) a single toggle offset, which is provided by the object.
		/// </summary>
		/// <param name="toggleOffset">Toggle offset to be transformed.</param>
		public void TransformToggleOffset(Vector3 toggleOffset) {
			return;
		}



		/// <summary>
		/// Gets the object data.
		/// </summary>
		/// <param name="info">Serialization information.</param>
		/// <param name="context">Streaming context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context) {
			base.GetObjectData(info, context);
			info.AddValue("startPoint", startPoint);
			info.AddValue("endPoint", endPoint);
			info.AddValue("deviationStyle", deviationStyle);
		}
		#endregion

		#region IGrapics2DElement Members
		/// <summary>
		/// Rotates the object in the plane of projection around a center. Only required for 2D objects.
		/// </summary>
		/// <param name="center">Center.</param>
		/// <param name="angle">Rotation angle in degrees.</param>
		public void RotateInViewPlane(Vector3 center, double angle) {
		}
		#endregion


		#region Query Methods.
		/// <summary>
		/// Gets or sets the start point.
		/// </summary>
		public Vector3 StartPoint {
			get { return this.startPoint; }
			set { this.startPoint = value; }
		}

		/// <summary>
		/// Gets or sets the end point.
		/// </summary>
		public Vector3 EndPoint {
			get { return this.endPoint; }
			set { this.endPoint = value; }
		}

		/// <summary>
		/// Gets the properties of the line.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strLineProperties")]
		public Line2DProperties LineProps {
			get { return objectProps.GetTypedObject(typeof(Line2DProperties)) as Line2DProperties; }
		}

		/// <summary>
		/// Gets the length of the line.
		/// </summary>
		public double Length {
			get { return startPoint.GetDistanceTo(endPoint); }
		}
		#endregion

		/// <summary>
		/// Calculates the scaling of the deviation line style, based on the current screen resolution.
		/// </summary>
		protected void ComputeScaleDeviation() {
			// Lines that are not deviation lines have no style to scale.
			if (this.deviationStyle == null) {
				return;
			}
			this.deviationStyle.CalculateScale(this.LineProps.DeviationHeight);
		}
	}
}
