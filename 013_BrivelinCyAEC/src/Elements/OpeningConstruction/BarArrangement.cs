namespace Brivelin.CyAEC.Elements.OpeningConstruction {
   using System;
   using System.Collections.Generic;
   using System.Runtime.Serialization;
   using Brivelin.PrilaZo;
   using Brivelin.PrilaZo.Collections;
   using Brivelin.CyMath;
   using Brivelin.CyMath.Collections;
   using Brivelin.CyMath.Geo2D;
   using Brivelin.CyMath.Geo3D;
   using Brivelin.CySolid;
   using Brivelin.CySolid.Collections;

   //*********************************************************
   /// <summary>
   /// Class holds a number of bar elements that constitute the decorative bars of a generic filling element.
   /// A barArrangement describes the exact geometric layout, dimensions and profile of the bars. Bar arrangements 
   /// are usually stored in and loaded from a specific file format (*.cyBarArrangement) but can also be directly 
   /// defined within the filling element. The referenced profile of this barArrangement may be overruled by the profile 
   /// used in a specific filling element.
   /// </summary>
   /// <version major="6", minor="0", revision="0" date="2006-08-08" />
   //*********************************************************

	[Serializable]
	public class BarArrangement : ICloneable, ICopyable<BarArrangement>, ISerializable, IDeserializationCallback {
		#region Ctor
		//------------------------------------------------------------
		/// <summary>Constructor.
		/// <param name="parentFilling">parentFilling</param>
		/// </summary>
		//------------------------------------------------------------
		public BarArrangement(Filling parentFilling, Profile defaultProfile) {
			parent = parentFilling;
			refWidth = 1.0;
			refHeight = 1.0;
			depthOffset = 0.0;
			profile = defaultProfile;
			if (parent != null) {
				profileID = parent.Parent.Parent.Profiles.IndexOfReference(profile);
			}
			else {
				profileID = -1;
			}
			bars = new BaseList<BarBase>();
		}

		//------------------------------------------------------------
		/// <summary>Copy Constructor. Creates a fully independent copy of the given bar arrangement. It is import that the
		/// copy constructor uses the internal bar list <code>bars</code> to create independent copies of the added bars. 
		/// The already given profile will be simply referenced.
		/// <param name="source">source</param>
		/// </summary>
		/// <exception cref="BaseArgumentNullException" />
		//------------------------------------------------------------
		public BarArrangement(BarArrangement source) {
			// safety
			if (source == null) {
				throw new BaseArgumentNullException("source");
			}
			// use base class clone method to get independent copy of contained bars:
			bars = (BaseList<BarBase>)source.bars.Copy();
			source.CopyFieldsTo(this);
		}
		#endregion

		#region Deserialization Ctor
		//------------------------------------------------------------
		/// <summary>Deserialization Constructor.</summary>
		//------------------------------------------------------------
		protected BarArrangement(
			SerializationInfo info,
			StreamingContext context) {

			refWidth          = info.GetDouble("refWidth");
			refHeight         = info.GetDouble("refHeight");
			depthOffset       = info.GetDouble("depthOffset");
			profileID         = info.GetInt32("profile");
			bars              = (BaseList<BarBase>)info.GetValue("bars", typeof(BaseList<BarBase>));
		}
		#endregion

		#region Clone/Copy
		//============================================================
		// Clone / Copy methods
		//============================================================
		//------------------------------------------------------------
		/// <summary>Creates a fully independent copy of this bar arrangement.</summary>
		/// <returns>The copy of a bar arrangement object.</returns>
		/// <seealso cref="CyBase.Brivelin.CyUtil.ICloneable"/>	
		//------------------------------------------------------------			
		public virtual object Clone() {		
			return new BarArrangement(this);
		}
		
		//------------------------------------------------------------
		/// <summary>Copies the values of this bar arrangement to a another existing bar arrangement.
		/// This copy method performs a fully independent copy operation, i.e.the data objects will be 
		/// copied independently from the original object.
		/// The referenced NcProfile may be replaced with a new reference of the original value because it 
		/// could be considered immutable.</summary>
		/// <param name="destination">The destination object.</param>
		/// <exception cref="BaseArgumentNullException" />
		/// <seealso cref="CyBase.Brivelin.CyUtil.ICopyable"/>
		//------------------------------------------------------------
		public virtual void CopyValuesTo(BarArrangement destination) {
			// safety
			if (destination == null) {
				throw new BaseArgumentNullException("destination");
			}
			if (destination == this) {
				return;
			}

			destination.CopyValuesFrom(this);
		}

		//------------------------------------------------------------
		/// <summary>Copies the values of an existing bar arrangement to this bar arrangement.
		/// This copy method performs a fully independent copy operation, i.e.the data objects will be 
		/// copied independently from the original object.
		/// The referenced NcProfile may be replaced with a new reference of the original value because it 
		/// could be considered immutable.</summary>
		/// <param name="source">The source object.</param>
		/// <exception cref="BaseArgumentNullException" />
		/// <seealso cref="CyBase.Brivelin.CyUtil.ICopyable"/>
		//------------------------------------------------------------
		public virtual void CopyValuesFrom(BarArrangement source) {
			// safety
			if (source == null) {
				throw new BaseArgumentNullException("source");
			}
			if (source == this) {
				return;
			}

			source.CopyFieldsTo(this);
			bars.CopyValuesFrom(source.bars);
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
		public virtual void GetObjectData(
			SerializationInfo info,
			StreamingContext context) {

			info.AddValue("refWidth"   , refWidth);
			info.AddValue("refHeight"  , refHeight);
			info.AddValue("depthOffset", depthOffset);
			info.AddValue("profile"    , profileID);
			info.AddValue("bars"       , bars); // recursive multi reference object
		}
		#endregion

		#region IDeserializationCallback Members
		//------------------------------------------------------------
		/// <summary>This method is called when the object has been deserialized.
		/// </summary>
		/// <param name="sender">Sender object.</param>
		//------------------------------------------------------------
		public void OnDeserialization(object sender) {
			ReconstructReferences(null);
		}
		#endregion
	
		#region Public Properties
		//============================================================
		// Public Properties
		//============================================================
		//------------------------------------------------------------
		/// <summary>Reference to the parent Filling. By using the properties System.Width and System.Height of the parent, 
		/// the default value of the reference width and the reference height will be defined at rendering system geometry.
		/// The default profile of this filling will be referenced in case that this barArrangement does not specify a valid
		/// profile.</summary>
		//------------------------------------------------------------
		public Filling Parent {
			get { return parent; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>The overall reference Width of the arrangement. This can be required in cases where parent 
		/// Filling is null.</summary>
		//------------------------------------------------------------
		public double RefWidth {
			get { return refWidth; }
			set { 
				refWidth = value; 
			} 
		} //---------------------

		//------------------------------------------------------------
		/// <summary>The overall reference Height of the arrangement. This can be required in cases where parent Filling
		/// is null.</summary>
		//------------------------------------------------------------
		public double RefHeight {
			get { return refHeight; }
			set { 
				refHeight = value; 
			} 
		} //---------------------

		//------------------------------------------------------------
		/// <summary>An additional offset in the depth direction (e.g. for 3D-Representations). A depth offset
		/// of 0.0 means that the bar is centered in depth direction of the parent filling where as a negative 
		/// offset moves the bar towards the inner surface and a positive offset moves the bar towards the 
		/// outer surface of the Filling.</summary>
		//------------------------------------------------------------
		public double DepthOffset {
			get { return depthOffset; }
			set { 
				depthOffset = value; 
			} 
		} //---------------------

		//------------------------------------------------------------
		/// <summary>The reference to the stored profile. This is the same profile as referenced by the parent filling or 
		/// an optional overriding pofile used by this filling.</summary>
		//------------------------------------------------------------
		public Profile Profile {
			get { return profile; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>The default profile used when no profile is referenced.</summary>
		//------------------------------------------------------------
		public Profile DefaultProfile {
			get { return defaultProfile; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>The internal bar List object.</summary>
		//------------------------------------------------------------
		public BaseList<BarBase> Bars {
			get { return bars; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>Flags if the entire barArrangement has been computed.
		/// </summary>
		//------------------------------------------------------------
		public bool IsComputed {
			get { return areaContour == null ? false : areaContour.IsValid; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>The shape of the area of the entire barArrangement.</summary>
		//------------------------------------------------------------
		public Poly2 AreaContour {
			get { return areaContour; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>The contours of all bars of the barArrangement.</summary>
		//------------------------------------------------------------
		public Poly2List BarContours {
			get { return barContours; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>The shape of the innermost edge lines of the area of the entire barArrangement.</summary>
		//------------------------------------------------------------
		public Line2List BarEdges {
			get { return barEdges; }
		} //---------------------

		private double DepthOffsetResolved {
			get {
				if (parent != null && parent.Parent != null) {
					return depthOffset + parent.DepthOffset + parent.Parent.DepthOffset + 0.5 * parent.Parent.Profile.Depth;
				}
				else if (parent != null) {
					return depthOffset + parent.DepthOffset;
				}
				return depthOffset;
			}
		}
		#endregion

		#region Structural methods
		//============================================================
		// Structural methods
		//============================================================
		//------------------------------------------------------------
		/// <summary>Creates Solids for all bars and adds them to the given solids List.</summary>
		/// <param name="solids">The targeted list of solids.</param>
		/// <exception cref="BaseArgumentNullException" />
		//------------------------------------------------------------
		public void CreateSolids(SolidCollList solids) {
			// safety
			if (solids == null) {
				throw new BaseArgumentNullException("solids");
			}

			//-----------------------------
			// use explicit profile of this instance in case it is set
			//-----------------------------
			Profile profile = this.profile ?? defaultProfile;

			int insideTx = profile.MaterialIndexInside;
			int outsideTx = profile.MaterialIndexOutside;
			foreach (Poly2 contour in barContours) {
				contour.Winding = Util.WindingRule.Clockwise;
				Poly3 poly = contour.Raise(Util.AxisType.AxisXZ, Plane.planeXZ);
				Vector3 sweep;
				if (insideTx != outsideTx) {
					sweep = Vector3.unitY * (0.5 * profile.Depth);
				}
				else {
					sweep = Vector3.unitY * profile.Depth;
				}

				if (insideTx != outsideTx) {
					Solid solidOut = new Solid();
					solidOut.Sweep(poly, sweep, insideTx, insideTx, insideTx);
					solidOut.Translate(0.0, this.DepthOffsetResolved - 0.5 * profile.Depth, 0.0);
					solidOut.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(poly.Points[0], poly.Points[1]);
					int idxOut = solids.Add(solidOut);

					Solid solidIn = new Solid();
					solidIn.Sweep(poly, sweep, outsideTx, outsideTx, outsideTx);
					solidIn.Translate(0.0, this.DepthOffsetResolved, 0.0);
					solidIn.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(poly.Points[0], poly.Points[1]);
					int idxIn = solids.Add(solidIn);
				}
				else {
					Solid solid = new Solid();
					solid.Sweep(poly, sweep, outsideTx, outsideTx, outsideTx);
					solid.Translate(0.0, this.DepthOffsetResolved - 0.5 * profile.Depth, 0.0);
					solid.TextureMatrixInverted = Matrix34.FromTwoPointsInvers(poly.Points[0], poly.Points[1]);
					int idx = solids.Add(solid);
				}
			}
		}
		#endregion

		#region Public computation methods
		//============================================================
		// Public computation methods
		//============================================================
		//------------------------------------------------------------
		/// <summary>Set the profile object to specified values of width and depth. Analogous function to ConstructionBase.SetProfile.
		/// <param name="width">The targeted profile width.</param>
		/// <param name="depth">The targeted profile depth.</param>
		/// </summary>
		/// <seealso cref="CyAEC.FassadenSystem.ConstructionBase.SetProfile"/>
		//------------------------------------------------------------
		public void SetProfile(double width, double depth) {
			if ((parent == null) || (parent.Parent == null) || (parent.Parent.Parent == null)) {
				return;
			}
			profile = parent.Parent.Parent.SetProfile(width, depth, ref profileID);
		}
		//------------------------------------------------------------
		/// <summary>Set the profile object to specified newProfile object.
		/// Analogous function to ConstructionBase.SetProfile.
		/// <param name="newProfile">The targeted profile.</param>
		/// </summary>
		/// <seealso cref="CyAEC.FassadenSystem.ConstructionBase.SetProfile"/>
		//------------------------------------------------------------
		public void SetProfile(Profile newProfile) {
			if ((parent == null) || (parent.Parent == null) || (parent.Parent.Parent == null)) {
				return;
			}
			profile = parent.Parent.Parent.SetProfile(newProfile, ref profileID);
		}
		#endregion

		#region Protected internal methods
		//============================================================
		// Protected internal methods
		//============================================================
		//------------------------------------------------------------
		/// <summary>Reconstructs all internally reference objects. This method is also called automatically after valid
		/// deserialization.
		/// <param name="parentFilling">The new parentFilling.</param>
		/// </summary>
		//------------------------------------------------------------
		protected internal virtual void ReconstructReferences(Filling parentFilling) {

			parent = parentFilling;

			//-----------------------------
			// first, get the correct profile object
			//-----------------------------
			if (parent != null) {
				if (profileID < 0 || profileID >= parent.Parent.Parent.Profiles.Count) {
					// fallback: add first profiel    
					profile = parent.Parent.Parent.Profiles[0];
				}
				else {
					profile = parent.Parent.Parent.Profiles[profileID];
				}
			}
			else {
				profile = null;
			}
		
			//-----------------------------
			// now insert parent references into all sub members
			//-----------------------------
			foreach (BarBase bar in bars) {
				bar.ReconstructReferences(this);
			}
		}
		#endregion
	
		#region Protected internal and private geometry methods
		//============================================================
		// Protected internal and private geometry methods
		//============================================================
		//------------------------------------------------------------
		/// <summary>Lets all child objects compute their geometry.
		/// </summary>
		//------------------------------------------------------------
		protected internal virtual void ComputeGeometry() {

			BBox2 areaBBox = null;
			
			// compute Area shape first
			if (parent != null) {
				//-----------------------------
				// first, create area shape from parent filling
				//-----------------------------
				if (areaContour != null) {
					areaContour.CopyValuesFrom(parent.Shape.Contour);
				}
				else {
					areaContour = new Poly2(parent.Shape.Contour);
				}
			}
			else {
				//-----------------------------
				// if there is no parent filling: 
				// use already defined area contour if it is valid
				// but use refWith and refHeight to compute the areaBbox
				//-----------------------------
				if (areaContour != null && areaContour.IsValid) {
					areaBBox = areaContour.GetBBox();
					refHeight = areaBBox.Height;
					refWidth = areaBBox.Width;
				}
				else {
					// fallback: use refWidth and refHeight
					areaContour = Poly2.CreateShapeRectangular(refWidth, refHeight);
				}
			}

			//-----------------------------
			// perfrom two things:
			// 1.) compute areaBbox (if necessary)
			// 2.) translate area to zero-point, compute bars and re-translate area afterwards
			//-----------------------------
			if (areaBBox == null) {
				areaBBox = areaContour.GetBBox();
			}

			Vector2 center = areaContour.GetCenter();
			areaContour.Translate(-center);

			//-----------------------------
			// now compute all contained bars and add its contours
			//-----------------------------
			Poly2List barList = new Poly2List(bars.Count);
			foreach (BarBase bar in bars) {
				bar.ComputeGeometry(areaBBox);
				if (bar.IsComputed) {
					int idx = barList.Add(new Poly2(bar.Contour));
				}
			}
			if (barList.Count > 1) {
				barContours = Poly2Clipper.UnifyPolygons(barList);
			}
			else {
				barContours = new Poly2List(barList);
			}

			//-----------------------------
			// now compute the total bar edges from the bar contours
			//-----------------------------
			barEdges = new Line2List();
			foreach (Poly2 shaft in barContours) {
				barEdges.AddRange(shaft.GetEdges());
			}

			Line2List eraseBarEdges = new Line2List();
			Line2List areaEdges = areaContour.GetEdges();
			foreach (Line2 edge in barEdges) {
				bool brk = false;
				foreach (Line2 border in areaEdges) {
					if (edge.p1.OnLineSegment(border.p1, border.p2)) {
						if (edge.p2.OnLineSegment(border.p1, border.p2)) {
							eraseBarEdges.Add(edge);
							brk = true;
							break;
						}
					}
				}
				if (brk)
					continue;
				
				// if the edge laying outside and very near the other edge
				// erase this edge
				double thickness = profile != null ? profile.Width : defaultProfile.Width;
				if (edge.Length < 2.0 * thickness)
				{
					double d1 = double.MaxValue;
					double d2 = double.MaxValue;
					foreach (Line2 border in areaEdges) {
						double d = border.GetDistanceTo(edge.p1);
						if (d < d1) {
							d1 = d;
						}
						d = border.GetDistanceTo(edge.p2);
						if (d < d2) {
							d2 = d;
						}
					}
					if (d1 < 0.01 && d2 < 0.01) {
						eraseBarEdges.Add(edge);
					}
				}
			}

			foreach (Line2 edge in eraseBarEdges) {
				barEdges.Remove(edge);
			}

			barContours.Clear();
			barContours.AddRange(barList);
			areaContour.Translate(center);
			barContours.Translate(center);
			barEdges.Transform(Matrix4.Translation(center.x, center.y, 0.0));
		}
		#endregion

		#region Cloning/Copying members
		//============================================================
		// Cloning / Copying members
		//============================================================
		//------------------------------------------------------------
		/// <summary>Copy values to destination object.</summary>
		/// <param name="destination">Destination object.</param>
		//------------------------------------------------------------
		private void CopyFieldsTo(BarArrangement destination) {
			destination.parent      = this.parent;
			destination.refWidth     = this.refWidth;
			destination.refHeight    = this.refHeight;
			destination.depthOffset  = this.depthOffset;
			destination.profile      = this.profile;
			if (profile == null || destination.parent == null) {
				destination.profileID = this.profileID;
			}
			else {
				destination.profileID    = destination.parent.Parent.Parent.Profiles.IndexOfReference(destination.profile);
			}
		}

		//------------------------------------------------------------
		/// <summary>Creates default profile object.
		/// </summary>
		//------------------------------------------------------------
		private static Profile CreateDefaultProfile() {
			Profile profile = new Profile();
			profile.Width = 0.03;
			profile.Depth = 0.02;
			return profile;
		}
		#endregion
	
	
		#region Private fields members
		/// <summary>Reference to parent Filling.</summary>
		protected Filling parent;
		/// <summary>The total reference width of the entire barArangement.</summary>
		protected double refWidth;
		/// <summary>The total reference height of the entire barArangement.</summary>
		protected double refHeight;
		/// <summary>The offset of the barArangement in the depth direction.</summary>
		protected double depthOffset;
		/// <summary>Reference to profile of this barArrangement.</summary>
		protected Profile profile;
		private int profileID;
		/// <summary>Default profile used when there is no profile.</summary>
		private readonly Profile defaultProfile = CreateDefaultProfile();

		/// <summary>
		/// Internal list of sub bars.
		/// </summary>
		private readonly BaseList<BarBase> bars;

		/// <summary>The contour of the area of the barArangement with center point translated to zeroPoint. The
		/// actual area is defined by the System.Width and the System.Height of parent Filling or by refWidth and refHeight.
		/// </summary>
		private Poly2 areaContour;
		/// <summary>The list of all bar contours.</summary>
		private Poly2List barContours;
		/// <summary>The total list of barEdges.</summary>
		private Line2List barEdges;
		#endregion
	}
}
