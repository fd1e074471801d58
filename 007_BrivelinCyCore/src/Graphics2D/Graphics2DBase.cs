/*
 * Defines four serializable 2D drawing objects: arcs, circles and ellipses built on 3D geometry
 * values, and images built on BaseRect. Move, Rotate and Transform first update the base
 * transformation and then the geometry field, so the two stay in step. Each object draws itself
 * into 2D views and keeps a properties entry in objectProps. GetDataFromObject fills that entry's
 * Width, Height and Angle from the live geometry, and OnAppliedData writes edited values back into
 * the geometry. The serialization constructor must read the geometry under the same key that
 * GetObjectData writes.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

using Brivelin.MeltaBex;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore.Graphics2D
{
    /// <summary>
    /// Elliptical arc object. Its Arc3 supplies the radii, angle, and start and end points used for
    /// drawing, for the editable sizes and for the toggle offsets.
    /// </summary>
    [Serializable]
	public class BaseArc : BaseObject, IGrapics2DElement, IToggleOffsetProvider
	{
		/// <summary>
		/// Keeps the given Arc3 as the geometry and places the object transformation at its center.
		/// The passed properties are cloned before the size fields are written into the clone.
		/// </summary>
		public BaseArc(Document doc, bool viewSpecific, Arc3 arc, Filled2DProperties properties) :
            base(doc)
        {
            // 1 == Toggle Modify Offsets
            this.ObjectVersion = 1;

			arc3 = arc;
			transformation.MoveTo(arc.Center);

            Filled2DProperties props = (Filled2DProperties)properties.Clone();

            // These reads go through arc3, so they must come after the assignment above. For
            // example, radii 2 and 3 show up as Width 4 and Height 6.
            props.Angle = this.Angle;
            props.Width = this.Width;
            props.Height = this.Height;

			// Props2D later finds this entry by its type.
			objectProps.Add(props);

            // Insert2DRep uses this flag to decide whether views other than the top view may draw
            // the arc.
            objectViewSpecific = viewSpecific;
        }

		public BaseArc(BaseArc source) :
			base(source)
		{
			// The geometry is cloned so that moving or editing the copy does not change the
			// source's arc through a shared object.
			arc3 = (Arc3)source.arc3.Clone();
		}

		protected BaseArc(SerializationInfo info, StreamingContext context) :
			base(info, context)
		{
			// Reads the arc under the same key that GetObjectData writes; if the two keys differ,
			// saved documents no longer load their arc.
			arc3 = (Arc3)info.GetValue(A.UA.L(125718), typeof(Arc3));
		}

		public override bool IsMutableBy(Modifications modification)
		{
			// Refuses any request that carries a RotateX, RotateY or RotateZ flag, even when other
			// flags are combined with it. Every other modification is allowed.
			if (FlagSet.AnyFlagsSet(modification, Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ))
			{
				return false;
			}

			return true;
		}

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			// BaseObject moves the transformation first, then the same translation is applied to
			// arc3. Leaving out either step would let the drawn arc and the object's position
			// drift apart.
			base.Move(translation, createUndoEntry);
			arc3.Translate(translation);
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			// Same pairing as Move: the base rotation and the geometry rotation share the same
			// center, axis and angle.
			base.Rotate(center, axis, angle, createUndoEntry);
			arc3.Rotate(center, axis, angle);
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			// The matrix is applied to both the base transformation and the geometry, for the same
			// reason as in Move.
			base.Transform(matrix, createUndoEntry);
			arc3.Transform(matrix);
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// Objects that are not view-specific are drawn only in the top view. View-specific
			// ones are drawn in any 2D view that asks.
			if ((!this.IsViewSpecific) && (!(viewMan is ViewManTopView)))
			{
				return;
			}

			// Inserted as a true arc rather than a polygon, and made visible, selectable and
			// snappable.
			viewMan.InsertArc3(this, arc3, Props2D.LineProps, Props2D.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			// In the top view the outline is rebuilt as a 2D arc from the center, radii, start and
			// end points and angle, then turned into a polygon. Other views use the base outline.
			if (viewMan is ViewManTopView)
			{
				Arc2 circ = new Arc2(new Vector2(Center), this.RadiusX, this.RadiusY, new Vector2(StartPoint), new Vector2(EndPoint), this.Angle);

				return circ.Discretize(true);
			}

			return base.GetPoly2D(viewMan);
		}

		public override object Clone()
		{
			BaseArc returnObject = new BaseArc(this);

			// A fresh guid lets the copy exist as a separate object. CloneUndo below does not
			// assign one, so an undo snapshot keeps the guid from the copy constructor.
			returnObject.objectGuid = System.Guid.NewGuid();

			return returnObject;
		}

		public override object CloneUndo()
		{
			return new BaseArc(this);
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			// Plural, Singular and Genitive names come from resources. Any other case is left to
			// BaseObject.
			switch (nameCase)
			{
				case TypeNameCase.Plural:
					return ResourceHelper.GetString(A.UA.L(68022));
				case TypeNameCase.Singular:
					return ResourceHelper.GetString(A.UA.L(1410));
				case TypeNameCase.Genitive:
					return ResourceHelper.GetString(A.UA.L(67993));
				default:
					return base.GetTypeName(nameCase);
			}
		}

		public override System.Collections.IList GetDataFromObject(bool deepCopyDataObjects)
		{
			// The data handed out for editing gets its size fields refreshed from the current
			// geometry. An editor then starts from the live width, height and angle, not from
			// values stored at creation.
			System.Collections.IList returnValue = base.GetDataFromObject(deepCopyDataObjects);

			// Nothing is refreshed when the list is not a BasePropertiesCollList or holds no
			// Filled2DProperties.
			if ((returnValue as BasePropertiesCollList) != null)
			{
				BasePropertiesCollList basePropsList = (BasePropertiesCollList)returnValue;

				Filled2DProperties props = basePropsList.GetTypedObject(typeof(Filled2DProperties)) as Filled2DProperties;

				if ((props != null))
				{
					props.Width = this.Width;
					props.Height = this.Height;

					props.Angle = this.Angle;
				}
			}

			return returnValue;
		}
		
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			// Base applies the edited data first, so Props2D already holds the new values when
			// they are copied into the geometry.
			base.OnAppliedData(eventArgs);

			Filled2DProperties props = this.Props2D;

			if (props != null)
			{
				double oldWidth = Width;
				double oldHeight = Height;

				// && binds tighter than ||, so the test is (width non-zero and changed) or (height
				// non-zero and changed). For example, a current 4 by 4 arc edited to 4 by 6 passes
				// through the height half.
				if ((!Util.NearZero(props.Width)) && (!Util.NearEqual(oldWidth, props.Width)) ||
					(!Util.NearZero(props.Height)) && (!Util.NearEqual(oldHeight, props.Height)))
				{
					// Both radii are set together, so a changed width also applies the stored
					// height; for example Width 4 and Height 6 give RadiusX 2 and RadiusY 3.
					arc3.RadiusX = 0.5 * props.Width;
					arc3.RadiusY = 0.5 * props.Height;
				}

				// The angle is copied on every apply, whether or not the size test passed.
				arc3.Angle = props.Angle;
			}
		}
		
		public bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{
			// Discretized with false here, while GetPoly2D passes true to the 2D arc.
			Poly3 poly = arc3.Discretize(false);

			// With fewer than two points no offsets are added and false is returned.
			if (poly.PointCount < 2)
			{
				return false;
			}

			// The offsets run from the first and last discretized points to the center. With
			// center (0,0,0) and first point (2,0,0), the first offset is (-2,0,0).
			int index = toggleOffsets.Add(arc3.Center - poly[0]);

			int indexCP = toggleOffsets.Add(arc3.Center - poly[poly.PointCount - 1]);

			return true;
		}

		public void TransformToggleOffset(Vector3 toggleOffset)
		{
		}
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			
			// Writes arc3 under the key that the serialization constructor reads.
			info.AddValue(A.UA.L(125718), arc3);
		}
		
		public void RotateInViewPlane(Vector3 center, double angle)
		{
		}

		#region Properties

		[AssignableProperty(typeof(ResourceHelper), "strProps2D", AssignablePropertyType.Edit)]
		public Filled2DProperties Props2D
		{
		  // Looked up by type in objectProps on every access. Returns null if no
		  // Filled2DProperties entry is stored.
		  get { return objectProps.GetTypedObject(typeof(Filled2DProperties)) as Filled2DProperties; }
		}

		public Arc3 Arc
		{
			get { return arc3; }
		}

		public Vector3 Center
		{
			get { return arc3.Center; }
		}

		public double RadiusX
		{
			get { return arc3.RadiusX; }
		}

		public double RadiusY
		{
			get { return arc3.RadiusY; }
		}

		public Vector3 StartPoint
		{
			get { return arc3.StartPoint; }
		}

		public Vector3 EndPoint
		{
			get { return arc3.EndPoint; }
		}

		public double Angle
		{
			get { return arc3.Angle; }
		}

		public double Width
		{
			// Full extent along the first radius: RadiusX 2.5 gives Width 5. OnAppliedData
			// reverses this by halving.
			get { return (arc3.RadiusX * 2.0); }
		}

		public double Height
		{
			get { return (arc3.RadiusY * 2.0); }
		}

		#endregion

		#region Definition Variables

		/// <summary>
		/// Assigned only in constructors. Move, Rotate, Transform and OnAppliedData change it
		/// through its own methods and setters.
		/// </summary>
		private readonly Arc3 arc3;

		#endregion
	}

    /// <summary>
    /// Circle object around a Circle3. Only one size is tracked, and Height is made to match Width.
    /// </summary>
    [Serializable]
    public class BaseCircle : BaseObject, IGrapics2DElement, IToggleOffsetProvider
    {
        public BaseCircle(Document doc, bool viewSpecific, Circle3 circle, Filled2DProperties properties) :
            base(doc)
        {
            // 1 == Toggle Modify Offsets
            this.ObjectVersion = 1;

            circle3 = circle;
            // The transformation is moved by the circle's center vector here, whereas BaseArc
            // calls MoveTo.
            transformation.Move(circle.Center);

            Filled2DProperties props = (Filled2DProperties)properties.Clone();

            // Only Width, twice the radius, is written, because a circle has a single size.
            props.Width = this.Width;

            int idx = objectProps.Add(props);

            objectViewSpecific = viewSpecific;
        }

        public BaseCircle(BaseCircle source) :
            base(source)
        {
            circle3 = (Circle3)source.circle3.Clone();
        }

        protected BaseCircle(SerializationInfo info, StreamingContext context) :
            base(info, context)
        {
            circle3 = (Circle3)info.GetValue(A.UA.L(125727), typeof(Circle3));
        }

        public override bool IsMutableBy(Modifications modification)
        {
            if (FlagSet.AnyFlagsSet(modification, Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ))
            {
                return false;
            }

            return true;
        }

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }

        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);
            circle3.Translate(translation);
        }

        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            base.Rotate(center, axis, angle, createUndoEntry);
            circle3.Rotate(center, axis, angle);
        }

        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);
            circle3.Transform(matrix);
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            if ((!this.IsViewSpecific) && (!(viewMan is ViewManTopView)))
            {
                return;
            }

			// Section views get the polygon through InsertPoly3ExNoClip. Every other 2D view uses
			// InsertPoly3Ex.
			ViewManSection viewManSection = viewMan as ViewManSection;

			// The circle is discretized first, so unlike the arc it is drawn as straight segments.
			Poly3 poly = circle3.Discretize();

			if (viewManSection != null)
			{
				viewManSection.InsertPoly3ExNoClip(this, new Poly3Ex(poly), Props2D.LineProps, Props2D.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
			}
			else
			{
				viewMan.InsertPoly3Ex(this, new Poly3Ex(poly), Props2D.LineProps, Props2D.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
			}
        }

		public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            if (viewMan is ViewManTopView)
            {
                // The top-view outline is a 2D circle built from the center and radius.
                Circle2 circle = new Circle2( new Vector2(Center), this.Radius);

                return circle.Discretize();
            }

            return base.GetPoly2D(viewMan);
        }

        public override object Clone()
        {
            BaseCircle returnObject = new BaseCircle(this);

            // New guid for a separate copy; CloneUndo keeps the guid from the copy constructor.
            returnObject.objectGuid = System.Guid.NewGuid();

            return returnObject;
        }

        public override object CloneUndo()
        {
            return new BaseCircle(this);
        }

        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Plural:
                    return ResourceHelper.GetString(A.UA.L(68558));
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString(A.UA.L(1435));
                case TypeNameCase.Genitive:
                    return ResourceHelper.GetString(A.UA.L(68523));
                default:
                    return base.GetTypeName(nameCase);
            }
        }

		public override System.Collections.IList GetDataFromObject(bool deepCopyDataObjects)
		{
			System.Collections.IList returnValue = base.GetDataFromObject(deepCopyDataObjects);

			if ((returnValue as BasePropertiesCollList) != null)
			{
				BasePropertiesCollList basePropsList = (BasePropertiesCollList)returnValue;

				Filled2DProperties props = basePropsList.GetTypedObject(typeof(Filled2DProperties)) as Filled2DProperties;

				if ((props != null))
				{
					props.Width = this.Width;
					// Both fields get the diameter, so a circle of radius 3 shows as 6 by 6.
					props.Height = this.Width;
				}
			}

			return returnValue;
		}
		
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			Filled2DProperties props = this.Props2D;

			if (props != null)
			{
				double oldWidth = Width;

				// Only Width drives the radius: Width 10 sets Radius 5. A Height edit alone has no
				// effect. A near-zero width is skipped, so this path never sets the radius to 0.
				if (!Util.NearZero(props.Width))
				{
					if (!Util.NearEqual(oldWidth, props.Width))
					{
						circle3.Radius = (0.5 * props.Width);
					}
				}
			}
		}
		
		public bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{
			// Four offsets are added from the polygon's extreme points to the center. The order
			// is: minimum on the first axis, minimum on the second axis, maximum on the first
			// axis, maximum on the second axis.
			Poly3 poly = circle3.Discretize();

			if (poly.PointCount < 2)
			{
				return false;
			}

			// The axes depend on the application's active view, not on a view passed in. The
			// result can therefore change with whichever view is active at call time.
			ViewMan activeViewMan = Application.ActiveViewMan;
			
			bool bSectionView = ((activeViewMan != null) && (activeViewMan is ViewManSection));

			bool bYZPlane = (false);

			if (bSectionView)
			{	
				// A non-zero x component in the plane normal makes this circle count as lying in
				// the YZ plane, so Y replaces X as the first axis.
				double dist = poly.GetPolygonPlane().Normal.x;
					
				if (!Util.NearZero(dist))
				{
					bYZPlane = (true);
				}
			}
			
            // Example for a top view: center (0,0,0), radius 2. If the discretized points include
            // (-2,0,0) and (0,-2,0), pMin and cMin are those points, giving offsets (2,0,0) and
            // (0,2,0).
            Vector3 pMin = poly.GetPointMin((bYZPlane) ? (Util.AxisType.Y) : (Util.AxisType.X));
            Vector3 pMax = poly.GetPointMax((bYZPlane) ? (Util.AxisType.Y) : (Util.AxisType.X));

            // Section views use Z as the second axis, where plan views use Y.
            Vector3 cMin = poly.GetPointMin((bSectionView) ? (Util.AxisType.Z) : (Util.AxisType.Y));
            Vector3 cMax = poly.GetPointMax((bSectionView) ? (Util.AxisType.Z) : (Util.AxisType.Y));

            int idx1 = toggleOffsets.Add(circle3.Center - pMin);
            int idx2 = toggleOffsets.Add(circle3.Center - cMin);

            int idx3 = toggleOffsets.Add(circle3.Center - pMax);
            int idx4 = toggleOffsets.Add(circle3.Center - cMax);

            return true;
		}

		public void TransformToggleOffset(Vector3 toggleOffset)
		{
		}
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			
			// Uses the same key as the serialization constructor above.
			info.AddValue(A.UA.L(125727), circle3);
		}
		
		public void RotateInViewPlane(Vector3 center, double angle)
		{
		}

        #region Properties

        [AssignableProperty(typeof(ResourceHelper), "strProps2D", AssignablePropertyType.Edit)]
        public Filled2DProperties Props2D
        {
            get { return objectProps.GetTypedObject(typeof(Filled2DProperties)) as Filled2DProperties; }
        }

        public Circle3 Circle
        {
            get { return circle3; }
        }

        public Vector3 Center
        {
            get { return circle3.Center; }
        }

        public double Radius
        {
            get { return circle3.Radius; }
        }

        public double Width
        {
            get { return circle3.Radius * 2.0; }
        }
        #endregion

        #region Definition Variables

        private readonly Circle3 circle3;

		#endregion
    }

    /// <summary>
    /// Ellipse object around an Ellipse3. Its two radii and its angle are mirrored into
    /// Filled2DProperties as Width, Height and Angle.
    /// </summary>
    [Serializable]
    public class BaseEllipse : BaseObject, IGrapics2DElement, IToggleOffsetProvider
    {
        public BaseEllipse(Document doc, bool viewSpecific, Ellipse3 ellipse, Filled2DProperties properties) :
            base(doc)
        {
			// 1 == Toggle Modify Offsets
			this.ObjectVersion = 1;

            ellipse3 = ellipse;
            // As in BaseCircle, the transformation is moved by the center vector.
            transformation.Move(ellipse.Center);

            Filled2DProperties props = (Filled2DProperties)properties.Clone();

            // These reads use ellipse3, so they must follow the assignment above.
            props.Angle = this.Angle;
            props.Width = this.Width;
            props.Height = this.Height;

            objectProps.Add(props);

            objectViewSpecific = viewSpecific;
        }

        public BaseEllipse(BaseEllipse source) :
            base(source)
        {
            // The geometry is cloned through the Ellipse property, which returns the source's
            // field.
            ellipse3 = (Ellipse3)source.Ellipse.Clone();
        }

        protected BaseEllipse(SerializationInfo info, StreamingContext context) :
            base(info, context)
        {
            ellipse3 = (Ellipse3)info.GetValue(A.UA.L(125742), typeof(Ellipse3));
        }

        public override bool IsMutableBy(Modifications modification)
        {
            // Same rule as the other shapes: any X, Y or Z rotation flag makes the request
            // refused.
            if (FlagSet.AnyFlagsSet(modification, Modifications.RotateX | Modifications.RotateY | Modifications.RotateZ))
            {
                return false;
            }

            return true;
        }

        public override void UpdateModified(BaseObjectEventArgs eventArgs)
        {
        }

        public override void Move(Vector3 translation, bool createUndoEntry)
        {
            base.Move(translation, createUndoEntry);
            ellipse3.Translate(translation);
        }

        public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
        {
            base.Rotate(center, axis, angle, createUndoEntry);
            ellipse3.Rotate(center, axis, angle);

			// After the base and geometry rotations, the stored Angle is lowered by the rotation
			// angle, on top of any change ellipse3.Rotate made. With Angle 30, angle 10, and
			// Rotate leaving Angle alone, it ends at 20.
			ellipse3.Angle += -angle;
        }

        public override void Transform(Matrix4 matrix, bool createUndoEntry)
        {
            base.Transform(matrix, createUndoEntry);
            ellipse3.Transform(matrix);
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
			// Same rule as the arc: only view-specific ellipses appear outside the top view.
			if (!this.IsViewSpecific)
			{
				if (!(viewMan is ViewManTopView))
				{
					return;
				}
			}

			ViewManSection viewManSection = viewMan as ViewManSection;

			Poly3 poly = ellipse3.Discretize();

			// Section views take the discretized ellipse unclipped; other views use the normal
			// insert.
			if (viewManSection != null)
			{
				viewManSection.InsertPoly3ExNoClip(this, new Poly3Ex(poly), Props2D.LineProps, Props2D.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
			}
			else
			{
				viewMan.InsertPoly3Ex(this, new Poly3Ex(poly), Props2D.LineProps, Props2D.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
			}
        }

		public override void Insert3DRep(ViewMan3D viewMan)
        {
        }

        public override Poly2 GetPoly2D(ViewMan2D viewMan)
        {
            if (viewMan is ViewManTopView)
            {
                // The top-view outline uses the center, both radii and the angle.
                Ellipse2 elli = new Ellipse2(new Vector2(Center), this.RadiusX, this.RadiusY, this.Angle);

                return elli.Discretize();
            }

            return base.GetPoly2D(viewMan);
        }

        public override object Clone()
        {
            BaseEllipse returnObject = new BaseEllipse(this);

            // New guid for a separate copy; CloneUndo keeps the original one.
            returnObject.objectGuid = System.Guid.NewGuid();

            return returnObject;
        }

        public override object CloneUndo()
        {
            return new BaseEllipse(this);
        }

        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Plural:
                    return ResourceHelper.GetString(A.UA.L(69311));
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString(A.UA.L(1466));
                case TypeNameCase.Genitive:
                    return ResourceHelper.GetString(A.UA.L(69274));
                default:
                    return base.GetTypeName(nameCase);
            }
        }

        public override System.Collections.IList GetDataFromObject(bool deepCopyDataObjects)
        {
            System.Collections.IList returnValue = base.GetDataFromObject(deepCopyDataObjects);

            if ((returnValue as BasePropertiesCollList) != null)
            {
                BasePropertiesCollList basePropsList = (BasePropertiesCollList)returnValue;

                Filled2DProperties props = basePropsList.GetTypedObject(typeof(Filled2DProperties)) as Filled2DProperties;

                if ((props != null))
                {
                    // Mirrors the current radii as full extents, plus the angle, so the editor
                    // starts from the live shape.
                    props.Width = this.Width;
                    props.Height = this.Height;
                    props.Angle = this.Angle;
                }
            }

            return returnValue;
        }

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);

			Filled2DProperties props = this.Props2D;

			if (props != null)
			{
				double oldWidth = Width;
				double oldHeight = Height;

				// Same test as BaseArc: both radii are replaced together when either non-zero size
				// changed, and Width 8 with Height 2 gives RadiusX 4 and RadiusY 1.
				if ((!Util.NearZero(props.Width)) && (!Util.NearEqual(oldWidth, props.Width)) ||
					(!Util.NearZero(props.Height)) && (!Util.NearEqual(oldHeight, props.Height)))
				{
					ellipse3.RadiusX = 0.5 * props.Width;
					ellipse3.RadiusY = 0.5 * props.Height;
				}

				// Copied on every apply, independent of the size test.
				ellipse3.Angle = props.Angle;
			}
		}
		
		public bool AddToggleOffsets(Vector3List toggleOffsets, Modifications modification)
		{
			// Same four-point scheme as BaseCircle. On a rotated ellipse the extremes are the
			// points furthest along each axis, not the ends of its radii.
			Poly3 poly = ellipse3.Discretize();

			if (poly.PointCount < 2)
			{
				return false;
			}
			
			ViewMan activeViewMan = Application.ActiveViewMan;
			
			bool bSectionView = ((activeViewMan != null) && (activeViewMan is ViewManSection));

			bool bYZPlane = (false);

			if (bSectionView)
			{	
				double dist = poly.GetPolygonPlane().Normal.x;
					
				if (!Util.NearZero(dist))
				{
					bYZPlane = (true);
				}
			}
			
            Vector3 pMin = poly.GetPointMin((bYZPlane) ? (Util.AxisType.Y) : (Util.AxisType.X));
            Vector3 pMax = poly.GetPointMax((bYZPlane) ? (Util.AxisType.Y) : (Util.AxisType.X));

            Vector3 cMin = poly.GetPointMin((bSectionView) ? (Util.AxisType.Z) : (Util.AxisType.Y));
            Vector3 cMax = poly.GetPointMax((bSectionView) ? (Util.AxisType.Z) : (Util.AxisType.Y));

            int idx1 = toggleOffsets.Add(ellipse3.Center - pMin);
            int idx2 = toggleOffsets.Add(ellipse3.Center - cMin);

            int idx3 = toggleOffsets.Add(ellipse3.Center - pMax);
            int idx4 = toggleOffsets.Add(ellipse3.Center - cMax);

            return true;
		}

		public void TransformToggleOffset(Vector3 toggleOffset)
		{
		}
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			
			// Uses the same key as the serialization constructor.
			info.AddValue(A.UA.L(125742), ellipse3);
		}
		
		public void RotateInViewPlane(Vector3 center, double angle)
		{
		}

        #region Properties

        [AssignableProperty(typeof(ResourceHelper), "strProps2D", AssignablePropertyType.Edit)]
        public Filled2DProperties Props2D
        {
            get { return objectProps.GetTypedObject(typeof(Filled2DProperties)) as Filled2DProperties; }
        }

        public Ellipse3 Ellipse
        {
            get { return ellipse3; }
        }

        public Vector3 Center
        {
            get { return ellipse3.Center; }
        }

        public double RadiusX
        {
            get { return ellipse3.RadiusX; }
        }

        public double RadiusY
        {
            get { return ellipse3.RadiusY; }
        }

        public double Angle
        {
            get { return ellipse3.Angle; }
        }

        public double Width
        {
            // Twice RadiusX; OnAppliedData halves it back.
            get { return (ellipse3.RadiusX * 2.0); }
        }

        public double Height
        {
            get { return (ellipse3.RadiusY * 2.0); }
        }

        #endregion

        #region Definition Variables

        private readonly Ellipse3 ellipse3;

        #endregion
    }

    /// <summary>
    /// Image drawn over the four corners handled by BaseRect. It stores Image2DProperties instead
    /// of a plain Filled2DProperties entry.
    /// </summary>
    [Serializable]
    public class BaseImage : BaseRect, IGrapics2DElement
    {
		/// <summary>
		/// Three adjustment modes, numbered 0 to 2.
		/// </summary>
		public enum Adjustment
		{
			Nothing = 0,
			ImageToRect = 1,
			RectToImage = 2
		}

        public BaseImage(Document doc, bool viewSpecific, Vector3 pt1, Vector3 pt2, Vector3 pt3, Vector3 pt4, Image2DProperties properties) :
            base(doc, viewSpecific, pt1, pt2, pt3, pt4, null)
        {
            this.ObjectVersion = 1;

            // Without properties no Image2DProperties entry is added, so Props2D returns null and
            // Insert2DRep draws nothing.
            if (properties != null)
			{
                Image2DProperties props = (Image2DProperties)properties.Clone();
                objectProps.Add(props);
            }
        }

        public BaseImage(BaseImage source) :
            base(source)
        {
        }

        protected BaseImage(SerializationInfo info, StreamingContext context) :
            base(info, context)
        {
        }

        public override void Insert2DRep(ViewMan2D viewMan)
        {
            if (!this.IsViewSpecific)
            {
                if (!(viewMan is ViewManTopView))
                {
                    return;
                }
            }			
			Filled2DProperties props = this.Props2D;
			
			// Returns before drawing when no usable properties entry exists.
			if (props == null)
			{
				return;
			}
			
            // p1 to p4 are the rectangle corners from BaseRect, passed with the image's line and
            // fill settings.
            viewMan.InsertImage(this, p1, p2, p3, p4, props.LineProps, props.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable);
        }

        public override object Clone()
        {
            BaseImage returnObject = new BaseImage(this);

            // New guid for a separate copy; CloneUndo keeps the original one.
            returnObject.objectGuid = System.Guid.NewGuid();

            return returnObject;
        }

        public override object CloneUndo()
        {
            return new BaseImage(this);
        }

        public override string GetTypeName(TypeNameCase nameCase)
        {
            switch (nameCase)
            {
                case TypeNameCase.Plural:
                    return ResourceHelper.GetString(A.UA.L(69952));
                case TypeNameCase.Singular:
                    return ResourceHelper.GetString(A.UA.L(69896));
                case TypeNameCase.Genitive:
                    return ResourceHelper.GetString(A.UA.L(69863));
                default:
                    return base.GetTypeName(nameCase);
            }
        }

        public override System.Collections.IList GetDataFromObject(bool deepCopyDataObjects)
        {
            // Same refresh as the other shapes, applied to the Image2DProperties entry. Width,
            // Height and Angle here come from BaseRect.
            System.Collections.IList returnValue = base.GetDataFromObject(deepCopyDataObjects);

            if ((returnValue as BasePropertiesCollList) != null)
            {
                BasePropertiesCollList basePropsList = (BasePropertiesCollList)returnValue;

                Image2DProperties props = basePropsList.GetTypedObject(typeof(Image2DProperties)) as Image2DProperties;

                if ((props != null))
                {
                    props.Width = this.Width;
                    props.Height = this.Height;

                    props.Angle = this.Angle;
                }
            }

            return returnValue;
        }

		#region Properties

		[AssignableProperty(typeof(ResourceHelper), "strProps2D", AssignablePropertyType.Edit)]
		public override Filled2DProperties Props2D
		{
			// Finds the Image2DProperties entry and returns it as Filled2DProperties. The as cast
			// gives null when the entry is missing or is not a Filled2DProperties.
			get { return objectProps.GetTypedObject(typeof(Image2DProperties)) as Filled2DProperties; }
		}

		[AssignableProperty(typeof(ResourceHelper), "strImageProps", AssignablePropertyType.Edit)]
		public Image2DProperties ImageProps
		{
			// Same entry as Props2D, returned as its own type so that image-specific settings can
			// be edited.
			get { return objectProps.GetTypedObject(typeof(Image2DProperties)) as Image2DProperties; }
		}

		#endregion
    }
}
