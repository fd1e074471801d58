/*
 * Represents one world-space point as a document object and keeps its own Vector3 in step with the
 * inherited transformation. Move, Rotate and Transform each call the base version first and then
 * apply the same change to the stored point. The point is drawn as a marker in 2D views using the
 * Point2DProperties held in objectProps, and it adds nothing to 3D views. It is persisted under
 * the key "point", which the serialization constructor reads back.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;

using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore.Graphics2D
{
	/// <summary>
	///  A point in the two dimensional plane. This point is
	///  defined in the world coordinate space (wcs).
	/// </summary>
	[Serializable]
	public class BasePoint : BaseObject, IGrapics2DElement
	{
		#region Constructor

		public BasePoint(Document doc, bool viewSpecific, Vector3 p, 
			Point2DProperties properties) : base(doc)
		{
			point = p;
			// The inherited transformation is offset to p, so it starts at the point's position
			// and later moves shift both by the same translation.
			transformation.Move(p);
			// Stores a clone, so later edits to the caller's properties object do not reach this
			// point.
			objectProps.Add((Point2DProperties) properties.Clone());
			objectViewSpecific = viewSpecific;
		}

		public BasePoint(BasePoint source) : base(source)
		{
			// Clones the vector, so moving or rotating the copy cannot change the source's point.
			point = (Vector3) source.point.Clone();
		}

		#endregion Constructor

		#region ISerializable Members

		protected BasePoint(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			point = (Vector3) info.GetValue("point", typeof(Vector3));
		}

		#endregion ISerializable Members
		
		#region Public Methods

		public override bool IsMutableBy(Modifications modification)
		{
			// Rotation about any axis is rejected for a point, and every other modification is
			// allowed.
			if (FlagSet.AnyFlagsSet(modification, Modifications.RotateX |
				Modifications.RotateY | Modifications.RotateZ))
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
			point.Translate(translation);
		}

		public override void Rotate(Vector3 center, Vector3 axis, double angle, 
			bool createUndoEntry)
		{
			base.Rotate(center, axis, angle, createUndoEntry);
			point.Rotate(center, axis, angle);
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
			base.Transform(matrix, createUndoEntry);
			point.Transform(matrix);
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			if (!IsViewSpecific)
			{
				// Points not tied to a view appear only in the top view, while view-specific
				// points are inserted into whichever 2D view manager asks.
				if (!(viewMan is ViewManTopView))
				{
					return;
				}
			}

			viewMan.InsertPoint(this, point, PointProps.MarkerProps,
				V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable |
				V2DObjectBehaviorFlags.Snapable);
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			Poly2 p2 = new Poly2();
			// The result holds exactly one vertex: the point converted from world coordinates into
			// the view manager's coordinates.
			p2.Points.Add(new Vector2(viewMan.WCtoViewManC(point)));
			return p2;
		}

		#endregion Public Methods

		#region Public Methods From BaseObject

		public override object Clone()
		{
			BasePoint temp = new BasePoint(this);
			// The clone gets a fresh Guid so it is a distinct object, whereas CloneUndo below
			// leaves out this step.
			temp.objectGuid = Guid.NewGuid();
			return temp;
		}

		public override object CloneUndo()
		{
			return new BasePoint(this);
		}

		public override string GetTypeName(Brivelin.CyGUI.Base.TypeNameCase nameCase) 
		{
			switch (nameCase) 
			{
				default:				
					return base.GetTypeName (nameCase);
					
				case Brivelin.CyGUI.Base.TypeNameCase.Singular:
					return ResourceHelper.GetString("strPoint");
					
				case Brivelin.CyGUI.Base.TypeNameCase.Plural:
					return ResourceHelper.GetString("strPointPlural");
					
				case Brivelin.CyGUI.Base.TypeNameCase.Genitive:
					return ResourceHelper.GetString("strPointOriginally");
			}
		}
		#endregion Public Methods From BaseObject

		#region ISerializable Members From BasePoint

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
			// This key must match the one read in the serialization constructor.
			info.AddValue("point", point);
		}

		#endregion  ISerializable Members From BasePoint

		#region Methods from IGrapics2DElement

		public void RotateInViewPlane(Vector3 center, double angle)
		{
		}

		#endregion Methods from IGrapics2DElement
		
		#region Properties

		public Vector3 Point		{ get { return point; } }

		[AssignableProperty(typeof(ResourceHelper), "strCommonProps")]
		public Point2DProperties PointProps
		{
			// Returns null when objectProps holds no Point2DProperties entry.
			get { return objectProps.GetTypedObject(typeof(Point2DProperties)) as Point2DProperties; }
		}
		#endregion Properties

		#region Data Members

		protected Vector3 point;

		#endregion Data Members
	}
}
