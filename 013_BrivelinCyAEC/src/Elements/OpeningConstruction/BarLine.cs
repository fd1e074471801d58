namespace Brivelin.CyAEC.Elements.OpeningConstruction {
	using System;
	using System.Runtime.Serialization;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Collections;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CySolid;
	using Brivelin.CySolid.Collections;

	//*********************************************************
	/// <summary>
	/// Straight bar element defined by an axis line.
	/// </summary>
	//*********************************************************
	[Serializable]
	public class BarLine : BarBase {
		#region Construction / Destruction
		//============================================================
		// Construction / Destruction
		//============================================================
		//------------------------------------------------------------
		/// <summary>Constructor.
		/// <param name="parentArrangement">Reference to parent arrangement.</param>
		/// <param name="axis">Input axis.</param>
		/// </summary>
		//------------------------------------------------------------
		public BarLine(BarArrangement parentArrangement, Line2 axis)
			: base(parentArrangement) {
			this.axis = axis;
			this.directional = false;
			this.angle = 0;
			this.length = 0;
			this.infiniteLength = false;
		}

		//------------------------------------------------------------
		/// <summary>Copy Constructor. Creates a fully independent copy of the given line. It is import that the
		/// copy constructor uses the Clone() methods of the internal members to create an independent copy
		/// rather than using copy constructors of internal members.</summary>
		/// <param name="source">source</param>
		/// <exception cref="BaseArgumentNullException" />
		//------------------------------------------------------------
		public BarLine(BarLine source) : base(source) {
			if (source == null) {
				throw new BaseArgumentNullException("source");
			}

			this.axis = new Line2(source.axis);

			source.CopyValuesTo(this);
		}
		#endregion

		#region Deserialization Ctor
		//------------------------------------------------------------
		/// <summary>Deserialization Constructor.</summary>
		//------------------------------------------------------------
		protected BarLine(SerializationInfo info, StreamingContext context)
			: base(info, context) {
			this.axis = (Line2)info.GetValue("axis", typeof(Line2));
			this.directional = info.GetBoolean("directional");
			this.angle = info.GetDouble("angle");
			this.length = info.GetDouble("length");
			this.infiniteLength = info.GetBoolean("infiniteLength");
		}
		#endregion

		#region Clone/Copy
		//============================================================
		// Clone / Copy methods
		//============================================================

		//------------------------------------------------------------
		/// <summary>Creates a fully independent copy of this object.</summary>
		/// <returns>The copy of a bar arrangement object.</returns>
		/// <seealso cref="CyBase.Brivelin.CyUtil.ICloneable"/>	
		//------------------------------------------------------------
		public override object Clone() {
			return new BarLine(this);
		}

		//------------------------------------------------------------
		/// <summary>Copies the values of an existing object to this object.
		/// This copy method performs a fully independent copy operation, i.e.the data objects will be 
		/// copied independently from the original object.</summary>
		/// <param name="source">The source object.</param>
		/// <exception cref="BaseArgumentNullException" />
		/// <exception cref="BaseArgumentException" />
		/// <seealso cref="CyBase.Brivelin.CyUtil.ICopyable"/>
		//------------------------------------------------------------
		public override void CopyValuesFrom(BarBase source) {
			// safety
			if (source == null) {
				throw new BaseArgumentNullException("source");
			}
			if (source == this) {
				return;
			}
			base.CopyValuesFrom(source);

			BarLine bar = source as BarLine;
			if (bar == null) {
				throw new BaseArgumentException("source", "source");
			}

			bar.CopyValuesTo(this);
		}
		#endregion

		#region ISerializable Members
		//============================================================
		// ISerializable Members
		//============================================================
		//------------------------------------------------------------
		/// <summary>Populates a <see cref="SerializationInfo"/>with the data
		/// needed to serialize the target object.</summary>
		/// <param name="info"><see cref="SerializationInfo"/> to populate with data.</param>
		/// <param name="context">Streaming context.</param>
		//------------------------------------------------------------
		public override void GetObjectData(
			SerializationInfo info,
			StreamingContext context) {

			base.GetObjectData(info, context);

			info.AddValue("axis", this.axis);
			info.AddValue("directional", this.directional);
			info.AddValue("angle", this.angle);
			info.AddValue("length", this.length);
			info.AddValue("infiniteLength", this.infiniteLength);
		}
		#endregion

		#region Public Properties
		//============================================================
		// Public Properties
		//============================================================
		public Line2 Axis {
			get { return this.axis; }
		}
		public override Vector2 StartPos {
			get { return this.axis.p1; }
		}
		public override Vector2 EndPos {
			get { return this.axis.p2; }
		}
		#endregion

		#region Protected internal methods
		//============================================================
		// Protected internal methods
		//============================================================

		//------------------------------------------------------------
		/// <summary>Computes the geometry.
		/// <param name="preCalcAreaBox">Pre calculated area bounding box. Set to null if unknown.</param>
		/// </summary>
		//------------------------------------------------------------
		protected internal override void ComputeGeometry(BBox2 preCalcAreaBox) {
			if (this.parent == null || Util.NearZero(this.axis.Length)) {
				this.contour = null;
				return;
			}

			//-----------------------------
			// first, resolve the profile to use
			//-----------------------------
			Profile profile = null;
			if (this.parent != null) {
				profile = this.parent.DefaultProfile;
				if (this.parent.Profile != null) {
					profile = this.parent.Profile;
				}
			}

			if (profile == null) {
				this.contour = null;
				return;
			}

			BBox2 areaBBox = preCalcAreaBox;
			if (areaBBox == null) {
				areaBBox = parent.AreaContour.GetBBox();
			}
			double scaleX = areaBBox.Width / parent.RefWidth;
			double scaleY = areaBBox.Height / parent.RefHeight;
			Line2 line = new Line2(this.axis);
			line.Scale(scaleX, scaleY);

			if (this.directional == true) {
				line.p2.x = line.p1.x + ((Math.Cos(this.angle)) * this.length);
				line.p2.y = line.p1.y + ((Math.Sin(this.angle)) * this.length);
			}
			Line2 lineLeft = line.CreateParallel(-0.5 * profile.Width);
			Line2 lineRight = line.CreateParallel(0.5 * profile.Width);
			bool clippedL = parent.AreaContour.ClipLine(lineLeft);
			bool clippedR = parent.AreaContour.ClipLine(lineRight);
			
			Vector2 dirLeft = lineLeft.p2 - lineLeft.p1;
			dirLeft.Normalize();
			Vector2 dirRight = lineRight.p2 - lineRight.p1;
			double length = dirRight.Normalize();
			this.contour = new Poly2();
			this.contour.Closed = true;
			this.contour.Points.Add(new Vector2(lineLeft.p1.x, lineLeft.p1.y));
			this.contour.Points.Add(new Vector2(lineLeft.p2.x, lineLeft.p2.y));
			if (dirLeft.NearEqual(dirRight)) {
				this.contour.Points.Add(new Vector2(lineRight.p2.x, lineRight.p2.y));
				this.contour.Points.Add(new Vector2(lineRight.p1.x, lineRight.p1.y));
			} else {
				this.contour.Points.Add(new Vector2(lineRight.p1.x, lineRight.p1.y));
				this.contour.Points.Add(new Vector2(lineRight.p2.x, lineRight.p2.y));
			}
			this.contour.Winding = Util.WindingRule.Positive;
		}
		#endregion

		#region Copy Members
		//------------------------------------------------------------
		/// <summary>Copies the values of this object to a given destination object.
		/// Use this method rather than the Copy constructor, since the Copy constructor uses virtual methods. </summary>
		/// <param name="destination">The destination object.</param>
		//------------------------------------------------------------
		private void CopyValuesTo(BarLine destination) {
			//-----------------------------
			// Already existing objects will be copied explicitly using the appropriate CopyValuesFrom() functions 
			// of the objetct in order to keep references that have been set up.
			//
			// New created objects, e.g. because the destination axis was null before copying,  
			// will be created by the standard copy constructor. 
			// This is because of objects like NcPoint2d can simply be considered as immutable.
			//-----------------------------
			if (destination.axis != null) {
				destination.axis.CopyValuesFrom(this.axis);
			} else {
				destination.axis = new Line2(this.axis);
			}
			destination.directional = this.directional;
			destination.angle = this.angle;
			destination.length = this.length;
			destination.infiniteLength = this.infiniteLength;
		}

		#endregion

		#region Protected fields
		/// <summary>The axis of the bar.</summary>
		protected Line2 axis;
		/// <summary>Flags if the bar is defined by start point, angle and length.</summary>
		protected bool directional;
		/// <summary>The angle of a directional bar.</summary>
		protected double angle;
		/// <summary>The length of a directional bar.</summary>
		protected double length;
		/// <summary>Flags if the bar has infinite length.</summary>
		protected bool infiniteLength;
		#endregion
	}
}
