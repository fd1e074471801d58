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
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.CyMath.Collections;
	using ResourceHelper = Brivelin.CyCore.ResourceHelper;

	/// <summary>
	/// BasePoly inserts a poly with one or more points into the 3D & 2D drawings.
	/// </summary>
	[Serializable]
	public class BasePoly : BaseObject, IGrapics2DElement, IToggleOffsetProvider {
		/// <summary>
		/// The polygon to insert.
		/// </summary>
		protected Poly3 poly;


		/// <summary>
		/// Constructor. Inserts a 3D poly into 3D & 2D drawings. Minimum 1 point.
		/// </summary>
		/// <param name="doc">Document the object belongs to.</param>
		/// <param name="viewSpecific">View specific flag.</param>
		/// <param name="poly">Polygon to insert.</param>
		/// <param name="properties">Properties of the vertex.</param>
		public BasePoly(Document doc, bool viewSpecific, Poly3 poly, Filled2DProperties properties) : base(doc) {
			// Version 1 of the saved layout.
			ObjectVersion = 1;

			// The polygon is cloned, so later changes by the caller do not reach the object.
			this.poly = (Poly3)poly.Clone();
			// The origin is the polygon centre; OnAppliedData moves it back there after scaling.
			this.transformation.Move(poly.GetCenter());

			// add properties 
			Filled2DProperties lineProps = (Filled2DProperties) properties.Clone();
			// Angle, width and height start from the geometry, so the dialog shows the current
			// values and only real edits differ.
			lineProps.Angle = this.Angle;
			lineProps.Width = this.Width;
			lineProps.Height = this.Height;
			objectProps.Add(lineProps);

			// set view specific
			objectViewSpecific = viewSpecific;
		}

		/// <summary>
		/// Copy Constructor.
		/// </summary>
		/// <param name="source">Source.</param>
		public BasePoly(BasePoly source) : base(source) {
			// A deep copy keeps the undo copy and any clone from sharing vertices with the source.
			poly = (Poly3) source.poly.Clone();
		}

		#region Serialization
		/// <summary>
		/// Serialization constructor.
		/// </summary>
		/// <param name="info">Serialization information.</param>
		/// <param name="context">Streaming context.</param>
		protected BasePoly(SerializationInfo info, StreamingContext context) : base(info, context) {
			this.poly = (Poly3) info.GetValue("Poly", typeof(Poly3));
		}
		#endregion

		#region Common Graph Object members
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
			// The base call moves the origin and raises the modified notice; the polygon is moved
			// by the same vector.
			base.Move(translation, createUndoEntry);	// includes modified notice

			// update geometry
			poly.Translate(translation);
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
			poly.Rotate(center, axis, angle);
		}

		/// <summary>
		/// Transforms the object with the transformation matrix.
		/// </summary>
		/// <param name="matrix">Transformation matrix.</param>
		public override void Transform(Matrix4 matrix, bool createUndoEntry) {
			base.Transform(matrix, createUndoEntry);	// includes modified notice

			// update geometry
			poly.Transform(matrix);
		}

		/// <summary>
		/// Returns whether the modification pass in can be applied to this object.
		/// </summary>
		/// <param name="modification">Modification.</param>
		/// <returns>Can this object be modified by the modification.</returns>
		public override bool IsMutableBy(Modifications modification) {
			// Rotation about a fixed axis is refused; a turn is made through the Angle property.
			if (FlagSet.AnyFlagsSet(modification,
				Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ)) {
				return false;
			}
			return true;
		}

		/// <summary>
		/// Insert's the object using the 2D represntation into the 2D view manager.
		/// </summary>
		/// <param name="viewMan">2D view manager.</param>
		public override void Insert2DRep(ViewMan2D viewMan) {
			// A shared object is drawn only in the top view.
			if (!IsViewSpecific && !(viewMan is ViewManTopView)) {
				return;
			}
			
			ViewManSection secViewMan = viewMan as ViewManSection;

			// Inserts the line without any clipping
			if (secViewMan != null) {
				secViewMan.InsertPoly3NoClip(this, poly, Props2D.LineProps, Props2D.FillProps,
					V2D.V2DObjectBehaviorFlags.Visible | 
					V2D.V2DObjectBehaviorFlags.Selectable | 
					V2D.V2DObjectBehaviorFlags.Snapable);
			} else {

				viewMan.InsertPoly3(this, poly, Props2D.LineProps, Props2D.FillProps,
					V2D.V2DObjectBehaviorFlags.Visible | 
					V2D.V2DObjectBehaviorFlags.Selectable | 
					V2D.V2DObjectBehaviorFlags.Snapable);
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
			// In the top view the polygon is simply projected to 2D; other views use the generic
			// projection.
			if (viewMan is ViewManTopView) {		// calculate Poly2 specially for 2D VM
				return new Poly2(this.poly);

			} else {
				return base.GetPoly2D(viewMan);
			}
		}

		/// <summary>
		/// Clones this object.
		/// </summary>
		/// <returns>Cloned object.</returns>
		public override object Clone() {
			BasePoly newObj = new BasePoly(this);
			newObj.objectGuid = System.Guid.NewGuid();
			return newObj;
		}

		/// <summary>
		/// Clones this object (for undo).
		/// </summary>
		/// <returns>Cloned object</returns>
		public override object CloneUndo() {
			BasePoly newObj = new BasePoly(this);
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
				return ResourceHelper.GetString("strBasePolySingular");
			case TypeNameCase.Plural:
				return ResourceHelper.GetString("strBasePolyPlural");
			case TypeNameCase.Genitive:
				return ResourceHelper.GetString("strBasePolySingularUppercase");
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
				Filled2DProperties props = bplist.GetTypedObject(typeof(Filled2DProperties)) as Filled2DProperties;

				if (props != null) {
					props.Width = this.Width;
					props.Height = this.Height;
					props.Angle = this.Angle;
				}
			}
			return res;
		}

		/// <summary>
		/// Called after the data out of the collections has been put into the object.
		/// </summary>
		/// <param name="eventArgs">Event args.</param>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs) {
			base.OnAppliedData(eventArgs);

			Filled2DProperties fillProps = this.Props2D;
			if (fillProps != null) {
				// Width and height are read before scaling and give the ratio. Example: width 2
				// edited to 3 gives scaleWidth 1.5.
				double oldWidth = this.Width;
				double oldHeight = this.Height;
				

				// modify if settings differ
				if ((!Util.NearZero(fillProps.Width) && !Util.NearEqual(oldWidth, fillProps.Width)) 
					|| (!Util.NearZero(fillProps.Height) && !Util.NearEqual(oldHeight, fillProps.Height))) {
					double scaleWidth = Util.NearZero(oldWidth) || Util.NearZero(fillProps.Width) ? 1d : fillProps.Width / oldWidth;
					double scaleHeight = Util.NearZero(oldHeight) || Util.NearZero(fillProps.Height) ? 1d : fillProps.Height / oldHeight;

					var view2d = this.objectFoil as BView2D;
					if (view2d != null) {
						// In a section view the entered width lies along the view plane, so it is
						// split onto x and y by the size of the plane normal's components, and the
						// height becomes z.
						if (view2d.IsSectionView) {
							var vm = view2d.View.ViewMap.ViewMan as ViewMan2D;
							if (vm != null) {
								var bb = poly.GetBBox();
								double newScaleWidth  = Util.NearZero(fillProps.Width) ? 1d : fillProps.Width * Util.Abs(vm.ViewPlane.Normal.y) / bb.Width;
								double newScaleDepth  = Util.NearZero(fillProps.Width) ? 1d : fillProps.Width * Util.Abs(vm.ViewPlane.Normal.x) / bb.Depth;

								poly.Scale(newScaleWidth, newScaleDepth, scaleHeight);
							}
						} else {
							// In other views width and height map to x and y, and z is left as it
							// is.
							poly.Scale(scaleWidth, scaleHeight, 1d);
						}
					} else {
						poly.Scale(scaleWidth, scaleHeight, 1d);
					}

					// Scaling can shift the centre, so the origin is moved back to it and stays
					// consistent with the toggle offsets.
					transformation.MoveTo(poly.GetCenter());
				}

				// rotate the polygon
				double oldAngle = Angle;
				// Angle is read after scaling, so any angle change caused by the scaling is not
				// counted as an edit.
				if (!Util.NearEqual(oldAngle, fillProps.Angle)) {
					double angleDelta = fillProps.Angle - oldAngle;

					// Shared top view objects turn the other way round, so the delta is negated
					// for them.
					if (!this.IsViewSpecific) {
						angleDelta *= -1;
					}

					// Polygon plane can only be calculated,
					// if it has 3 or more vertices. Rotation
					// for picks and bellipses can't be done
					// yet.
					if (poly.PointCount > 1) {
						Plane plane = null;
						// Two points define no plane, so the view plane is used for view specific
						// objects and the XY plane otherwise; a single point is never rotated.
						if (poly.PointCount == 2) {
							// view specific view
							// x-y plane: for front, back, left, right, bottom, top views
							// y-z plane: for section views

							if (IsViewSpecific) {
								var b2d = this.Foil as BView;
								if (b2d != null) {
									var vm2d = b2d.View.ViewMap.ViewMan as ViewMan2D;
									if (vm2d != null) {
										plane = vm2d.ViewPlane;
									}
								}
							} else {
								plane = new Plane(Vector3.unitZ, 0.0);
							}
						} else {
							plane = poly.GetPolygonPlane();
						}

						// If no view manager is found, the plane stays null and the rotation is
						// skipped without error.
						if (plane != null) {
							poly.Rotate(poly.GetCenter(), plane.Normal, angleDelta);
						}
					}
				}
				
			}
		}

		/// <summary>
		/// Adds all possible toggle offsets. The offsets are added with regard to an origin which will be drawn at the position specified by the object's attribute ObjectLocation.
		/// </summary>
		/// <param name="toggleOffsets">List to which toggle offsets will be added.</param>
		/// <param name="modification">Type of modification.</param>
		/// <returns>Whether it's permitted to use toggle offset for translation.</returns>
		public bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification) {
			// One offset per vertex from the centre, so any corner can serve as reference;
			// duplicate vertices give duplicate offsets.
			Vector3 center = poly.GetCenter();
			foreach (Vector3 p in poly.Points) {
				int index = toggleOffsets.Add(center - p);
			}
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
			info.AddValue("Poly", this.poly);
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
		/// Gets the poly2D properties.
		/// </summary>
		[AssignableProperty(typeof(ResourceHelper), "strProps2D")]
		public Filled2DProperties Props2D {
			get { return objectProps.GetTypedObject(typeof(Filled2DProperties)) as Filled2DProperties; }
		}

		/// <summary>
		/// Gets the polygon as a whole.
		/// </summary>
		public Poly3 Polygon {
			// The live polygon is returned, not a copy; changing it bypasses the modified notice.
			get { return this.poly; }
		}

		/// <summary>
		/// Gets the width of the polygon.
		/// </summary>
		public double Width {
			get { return this.poly.FlatWidth; }
		}

		/// <summary>
		/// Gets the height of the polygon.
		/// </summary>
		public double Height {
			get { return this.poly.FlatHeight; }
		}

		/// <summary>
		/// Gets the angle of the polygon.
		/// </summary>
		public double Angle {
			get { return this.poly.FlatAngle; }
		}
		#endregion
	}
}
