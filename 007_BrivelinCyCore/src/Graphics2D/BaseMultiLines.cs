namespace Brivelin.CyCore.Graphics2D {
	using System;
	using System.ComponentModel;
	using System.Collections;
	using System.Runtime.Serialization;
	using System.Runtime.Serialization.Formatters.Binary;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Collections;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Attributes;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.CyMath.Collections;
	using Brivelin.CyCore.V2D;
	using ResourceHelper = Brivelin.CyCore.ResourceHelper;
	
	/// <summary>
	/// BaseMultiLines inserts multiple lines into the 3D & 2D drawings.
	/// </summary>
	[Serializable]
	public class BaseMultiLines : BaseObject, IGrapics2DElement, IToggleOffsetProvider {
		/// <summary>
		/// The lines to insert.
		/// </summary>
		private Line3List lines;


		/// <summary>
		/// Constructor. Inserts multiple lines into 3D & 2D drawings.
		/// </summary>
		/// <param name="doc">Document the object belongs to.</param>
		/// <param name="viewSpecific">View specific flag.</param>
		/// <param name="lines">Lines to insert.</param>
		/// <param name="properties">Properties of the lines.</param>
		public BaseMultiLines(Document doc, bool viewSpecific, Line3List lines, Line2DProperties properties) : base(doc) {
			// Version 1 of the saved layout.
			ObjectVersion = 1;

			// An empty or missing line set would give no bounding box for the origin, so it is
			// rejected before anything is stored.
			if (lines == null) {
				throw new BaseArgumentNullException("lines");
			}
			if (lines.Count <= 0) {
				throw new BaseInvalidOperationException("Faint, degenerated, inane, iniquitous, peccant, wicked, wrong lines or what else.");
			}
			if (properties == null) {
				throw new BaseArgumentNullException("properties");
			}

			// The list is copied so that the caller's list and this object never share the lines.
			this.lines = lines.Copy();
			// The origin sits at the bounding box centre of all lines, the same centre the toggle
			// offsets use.
			this.transformation.Move(this.lines.GetBBox().GetCenter());

			// add properties 
			Line2DProperties lineProps = (Line2DProperties)properties.Clone();
			// A set of lines has no single length; zero here and in GetDataFromObject keeps the
			// length field empty, and OnAppliedData never applies it.
			lineProps.Length = 0;
			objectProps.Add(lineProps);

			// set view specific
			objectViewSpecific = viewSpecific;
		}

		/// <summary>
		/// Copy Constructor.
		/// </summary>
		/// <param name="source">Source.</param>
		public BaseMultiLines(BaseMultiLines source) : base(source) {
			// The lines are copied so that moving the copy leaves the source, and so the undo
			// state, untouched.
			this.lines = source.lines.Copy();
		}

		#region Serialization
		/// <summary>
		/// Serialization constructor.
		/// </summary>
		/// <param name="info">Serialization information.</param>
		/// <param name="context">Streaming context.</param>
		protected BaseMultiLines(SerializationInfo info, StreamingContext context) : base(info, context) {
			this.lines = (Line3List) info.GetValue("Lines", typeof(Line3List));
		}
		#endregion

		#region Common Graph Object members
		/// <summary>
		/// Returns whether the modification pass in can be applied to this object.
		/// </summary>
		/// <param name="modification">Modification.</param>
		/// <returns>Can this object be modified by the modification.</returns>
		public override bool IsMutableBy(Modifications modification) {
			// Rotation about a fixed axis is refused, as for a single line.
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
			// The base call moves the origin and raises the modified notice; each line is moved by
			// the same vector to stay aligned with it.
			base.Move(translation, createUndoEntry);	// includes modified notice

			// update geometry
			foreach (Line3 line in this.lines) {
				line.Translate(translation);
			}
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
			foreach (Line3 line in this.lines) {
				line.Rotate(center, axis, angle);
			}
		}

		/// <summary>
		/// Transforms the object with the transformation matrix.
		/// </summary>
		/// <param name="matrix">Transformation matrix.</param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry) {
			base.Transform(matrix, createUndoEntry);	// includes modified notice

			// update geometry
			foreach (Line3 line in this.lines) {
				line.Transform(matrix);
			}
		}

		/// <summary>
		/// Inserts the object using the 2D representation into the 2D view manager.
		/// </summary>
		/// <param name="viewMan">2D view manager.</param>
		public override void Insert2DRep(ViewMan2D viewMan) {
			// A shared object is drawn only in the top view; other views show only objects created
			// for them.
			if (!IsViewSpecific && !(viewMan is ViewManTopView)) {
				return;
			}
			
			Line2List line2List = new Line2List();
			foreach (Line3 line in this.lines) {

				// Each line is converted to the view manager's coordinates before it is added, and
				// all lines are inserted as one V2D object so they are selected and snapped
				// together.
				Line2 line2d = new Line2(viewMan.WCtoViewManC(line));
				line2List.Add(line2d);
			}
			// multilines
			V2DMultiLines v2dMl = new V2DMultiLines(line2List, LineProps.LineProps,
				V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
			viewMan.InsertV2DObject(this, v2dMl);
		}

		/// <summary>
		/// Insert's the object using the 3D represntation into the 3D view manager.
		/// </summary>
		/// <param name="viewMan">3D view manager.</param>
		public override void Insert3DRep(ViewMan3D viewMan) {
		}

		/// <summary>
		/// Gets the Poly2 representation of this object for a view manager.
		/// </summary>
		/// <param name="viewMan">ViewMan.</param>
		/// <returns>2D Representation.</returns>
		public override Poly2 GetPoly2D(ViewMan2D viewMan) {
			return base.GetPoly2D(viewMan);
		}

		/// <summary>
		/// Clones this object.
		/// </summary>
		/// <returns>Cloned object.</returns>
		public override object Clone() {
			BaseMultiLines newObj = new BaseMultiLines(this);
			// A clone gets a fresh GUID; the undo copy keeps the original identity.
			newObj.objectGuid = System.Guid.NewGuid();
			return newObj;
		}

		/// <summary>
		/// Clones this object (for undo).
		/// </summary>
		/// <returns>Cloned object</returns>
		public override object CloneUndo() {
			BaseMultiLines newObj = new BaseMultiLines(this);
			return newObj;
		}

		/// <summary>
		/// Returns the name of the object type.
		/// </summary>
		/// <param name="nameCase">Name case.</param>
		/// <returns>Type name string.</returns>
		public override string GetTypeName(TypeNameCase nameCase) {
			switch(nameCase) {
			case TypeNameCase.Singular:
				return ResourceHelper.GetString("strBaseMultiLinesSingular");
			case TypeNameCase.Plural:
				return ResourceHelper.GetString("strBaseMultiLinesPlural");
			case TypeNameCase.Genitive:
				return ResourceHelper.GetString("strBaseMultiLinesSingularUppercase");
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
					lineProps.Length = 0;
				}

			}
			return res;
		}

		/// <summary>
		/// Called after the data has been applied.
		/// </summary>
		/// <param name="eventArgs">event args</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs) {
			// No geometry follows from the dialog: only the line properties are taken over.
			base.OnAppliedData(eventArgs);
		}


		/// <summary>
		/// Adds all possible toggle offsets. The offsets are added with regard to an origin which will be drawn at the position specified by the object's attribute ObjectLocation.
		/// </summary>
		/// <param name="toggleOffsets">List to which toggle offsets will be added.</param>
		/// <param name="modification">Type of modification.</param>
		/// <returns>Whether it's permitted to use toggle offset for translation.</returns>
		public bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification) {
			Vector3 p1, p2, p3, p4, p5, p6, p7, p8;

			// Eight offsets, one per bounding box corner, measured from the centre; in a flat set
			// several corners coincide and appear more than once.
			BBox3 bbox = lines.GetBBox();
			Vector3 c = bbox.GetCenter();
			p1 = new Vector3(bbox.min);
			p2 = new Vector3(bbox.min.x, bbox.max.y, bbox.min.z);
			p3 = new Vector3(bbox.max.x, bbox.max.y, bbox.min.z);
			p4 = new Vector3(bbox.max.x, bbox.min.y, bbox.min.z);
			p5 = new Vector3(bbox.min.x, bbox.min.y, bbox.max.z);
			p6 = new Vector3(bbox.min.x, bbox.max.y, bbox.max.z);
			p7 = new Vector3(bbox.max.x, bbox.min.y, bbox.max.z);
			p8 = new Vector3(bbox.max);
			int index = toggleOffsets.Add(c - p1);
			index = toggleOffsets.Add(c - p2);
			index = toggleOffsets.Add(c - p3);
			index = toggleOffsets.Add(c - p4);
			index = toggleOffsets.Add(c - p5);
			index = toggleOffsets.Add(c - p6);
			index = toggleOffsets.Add(c - p7);
			index = toggleOffsets.Add(c - p8);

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
			info.AddValue("Lines", this.lines);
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
		/// Gets a read only set of the lines.
		/// </summary>
		public Line3List Lines {
			// The read-only wrapper stops callers changing the lines without going through the
			// Move, Rotate or Transform methods.
			get { return Line3List.ReadOnly(this.lines); }
		}

		/// <summary>
		/// Gets the properties of the line.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strLineProperties")]
		public Line2DProperties LineProps {
			get { return objectProps.GetTypedObject(typeof(Line2DProperties)) as Line2DProperties; }
		}
		#endregion
	}
}
