/*
 * Stores the dimensions of a projection edge on a crease and builds its side-view outline together
 * with two bolt drill outlines. Values start at the constructor defaults, can be loaded from or
 * saved to a "ProjectionEdge" config category, and can be serialized or copied. Create works out
 * an origin from the parent crease's inferior purlin and rafter, rotates by the crease pitch, and
 * appends the outline corners. It then hands the same origin to CreateDrillTarget for the bolts.
 * The parent crease and tag are not serialized, so Init must set the crease after deserialization
 * before Create is called.
 */
using System;
using System.Runtime.Serialization;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Geo2D = Brivelin.CyMath.Geo2D;
using Brivelin.CyNcStruct;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.AECPlus.BatiRoof.SectionPair;



namespace Brivelin.AECPlus.BatiRoof
{
	/// <summary>
	///  Projection edge of a crease with its two bolts.
	/// </summary>
	[Serializable]
	public class ProjectionEdge : ICloneable, ISerializable, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// Length runs along the edge in the pitched frame; it sets the x of the right-hand corners
		/// and bolt positions.
		/// </summary>
		private double mLength;
		private double mDistanceTop, mDistanceBottom;
		/// <summary>
		/// Vertical offsets of the outline's bottom (left) end and top (right) end.
		/// </summary>
		private double mOffsetTop, mOffsetBottom;
		private double mWidth, mHeight;
		/// <summary>
		/// Nothing is built unless this is true. When ReadDefaults leaves it true, the inferior
		/// purlin's location type is switched as well.
		/// </summary>
		private bool mCreate;
		/// <summary>
		/// Bolt diameter, stored under "BoltDi" and exposed as BoltThickness.
		/// </summary>
		private double mBDi;
		/// <summary>
		/// Not serialized. It is set by the first constructor, CopyValues, Init or the ParentCrease
		/// property.
		/// </summary>
		private Crease mParentCrease;
		/// <summary>
		/// Copied by CopyValues but not serialized. Create writes it onto the second outline point.
		/// </summary>
		private object mTag;

		//-------------------------------------------------------------------------------->	
		public ProjectionEdge(Crease parentCr)
		{
			// These defaults are the same values ReadDefaults falls back to for a missing option.
			mLength = 0.4;
			mDistanceTop = 0.1;
			mDistanceBottom = 0.1;
			mOffsetTop = 0.025;
			mOffsetBottom = 0;
			mWidth = 0.08;
			mHeight = 0.12;
			mBDi = 0.012;
			mCreate = false;
			mParentCrease = parentCr;
		}//------------------------------------------------------------------------------);

		///<summary>Copy constructor.</summary>
		public ProjectionEdge(ProjectionEdge source) { this.CopyValues(source); }
		///<summary>Snapshot constructor.</summary>
		protected ProjectionEdge(SerializationInfo info, StreamingContext context)
		{
			// The keys must match those written in GetObjectData. mParentCrease and mTag stay null
			// here.
			mLength = (double)info.GetValue(@"Length", typeof(double));
			mDistanceTop = (double)info.GetValue(@"DistanceTop", typeof(double));
			mDistanceBottom = (double)info.GetValue(@"DistanceBottom", typeof(double));
			mOffsetTop = (double)info.GetValue(@"OffsetTop", typeof(double));
			mOffsetBottom = (double)info.GetValue(@"OffsetBottom", typeof(double));
			mWidth = (double)info.GetValue(@"Width", typeof(double));
			mHeight = (double)info.GetValue(@"Height", typeof(double));
			mCreate = (bool)info.GetValue(@"Create", typeof(bool));
			mBDi = (double)info.GetValue(@"BoltDi", typeof(double));
		}
		///<summary>ICloneable implementation.</summary>
		public object Clone() { return new ProjectionEdge(this); }

		//-------------------------------------------------------------------------------->
		//From ICyDialogDefaultsProvider Interface
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// An option that is missing or has a null value resets its field to the constructor
			// default, not to the current value. A missing "ProjectionEdge" category leaves every
			// field unchanged and still returns true; only a null category returns false. Stored
			// values must unbox to double, or bool for Create.
			CyConfigCategory Category = eventArgs.ConfigCategory;
			bool RetValue = true;

			if (Category != null)
			{
				CyConfigCategory catPitch = Category.FindCategory(@"ProjectionEdge");
				if (catPitch != null)
				{
					CyConfigOption PitchConfig;
					PitchConfig = catPitch.Options[@"Length"];
					if (PitchConfig != null && PitchConfig.Value != null)
						mLength = (double)PitchConfig.Value;
					else
						mLength = 0.4;

					PitchConfig = catPitch.Options[@"DistanceTop"];
					if (PitchConfig != null && PitchConfig.Value != null)
						mDistanceTop = (double)PitchConfig.Value;
					else
						mDistanceTop = 0.1;

					PitchConfig = catPitch.Options[@"DistanceBottom"];
					if (PitchConfig != null && PitchConfig.Value != null)
						mDistanceBottom = (double)PitchConfig.Value;
					else
						mDistanceBottom = 0.1;

					PitchConfig = catPitch.Options[@"OffsetTop"];
					if (PitchConfig != null && PitchConfig.Value != null)
						mOffsetTop = (double)PitchConfig.Value;
					else
						mOffsetTop = 0.025;

					PitchConfig = catPitch.Options[@"OffsetBottom"];
					if (PitchConfig != null && PitchConfig.Value != null)
						mOffsetBottom = (double)PitchConfig.Value;
					else
						mOffsetBottom = 0;

					PitchConfig = catPitch.Options[@"Width"];
					if (PitchConfig != null && PitchConfig.Value != null)
						mWidth = (double)PitchConfig.Value;
					else
						mWidth = 0.08;

					PitchConfig = catPitch.Options[@"Height"];
					if (PitchConfig != null && PitchConfig.Value != null)
						mHeight = (double)PitchConfig.Value;
					else
						mHeight = 0.12;
					PitchConfig = catPitch.Options[@"Create"];
					if (PitchConfig != null && PitchConfig.Value != null)
						mCreate = (bool)PitchConfig.Value;
					else mCreate = false;

					PitchConfig = catPitch.Options[@"BoltDi"];
					if (PitchConfig != null && PitchConfig.Value != null)
						mBDi = (double)PitchConfig.Value;
					else
						mBDi = 0.012;

				}
			}
			else
				RetValue = false;

			// This runs whatever the category outcome, so ParentCrease must be set whenever
			// mCreate is true.
			if (mCreate)
			{
				if (ParentCrease.InfPurlin != null) ParentCrease.InfPurlin.LocationType = ePurlinLocationType.eRotatedLocal;
			}
			return RetValue;
		}//----------------------------------------------------------------------------);

		//-------------------------------------------------------------------------------->
		//From ICyDialogDefaultsProvider Interface
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// The "ProjectionEdge" category is created and added when absent. Each option is
			// written through the indexer with true, and any option it does not return is skipped.
			bool RetValue = true;
			CyConfigCategory Category = eventArgs.ConfigCategory;
			if (Category != null)
			{
				CyConfigCategory catPitch = Category.FindCategory(@"ProjectionEdge");
				if (catPitch == null)
				{
					catPitch = new CyConfigCategory(@"ProjectionEdge");
					int index = Category.Categories.Add(catPitch);
				}
				CyConfigOption PitchConfig;

				PitchConfig = catPitch.Options[@"Length", true];
				if (PitchConfig != null) PitchConfig.Value = mLength;
				PitchConfig = catPitch.Options[@"DistanceTop", true];
				if (PitchConfig != null) PitchConfig.Value = mDistanceTop;
				PitchConfig = catPitch.Options[@"DistanceBottom", true];
				if (PitchConfig != null) PitchConfig.Value = mDistanceBottom;
				PitchConfig = catPitch.Options[@"OffsetTop", true];
				if (PitchConfig != null) PitchConfig.Value = mOffsetTop;
				PitchConfig = catPitch.Options[@"OffsetBottom", true];
				if (PitchConfig != null) PitchConfig.Value = mOffsetBottom;
				PitchConfig = catPitch.Options[@"Width", true];
				if (PitchConfig != null) PitchConfig.Value = mWidth;
				PitchConfig = catPitch.Options[@"Height", true];
				if (PitchConfig != null) PitchConfig.Value = mHeight;
				PitchConfig = catPitch.Options[@"Create", true];
				if (PitchConfig != null) PitchConfig.Value = mCreate;
				PitchConfig = catPitch.Options[@"BoltDi", true];
				if (PitchConfig != null) PitchConfig.Value = mBDi;
			}
			else
				RetValue = false;

			return RetValue;
		}//----------------------------------------------------------------------------);


		//-------------------------------------------------------------------------------->
		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Only the nine dimension and flag values are written; the parent crease and tag are
			// left out.
			info.AddValue(@"Length", mLength);
			info.AddValue(@"DistanceTop", mDistanceTop);
			info.AddValue(@"DistanceBottom", mDistanceBottom);
			info.AddValue(@"OffsetTop", mOffsetTop);
			info.AddValue(@"OffsetBottom", mOffsetBottom);
			info.AddValue(@"Width", mWidth);
			info.AddValue(@"Height", mHeight);
			info.AddValue(@"Create", mCreate);
			info.AddValue(@"BoltDi", mBDi);
		}//----------------------------------------------------------------------------)
		/// <summary>
		/// The parent crease and tag are shared by reference, not duplicated.
		/// </summary>
		public void CopyValues(ProjectionEdge source)
		{
			mLength = source.mLength;
			mDistanceTop = source.mDistanceTop;
			mDistanceBottom = source.mDistanceBottom;
			mOffsetTop = source.mOffsetTop;
			mOffsetBottom = source.mOffsetBottom;
			mWidth = source.mWidth;
			mHeight = source.mHeight;
			mBDi = source.mBDi;
			mCreate = source.mCreate;
			mParentCrease = source.mParentCrease;
			mTag = source.mTag;
		}//----------------------------------------------------------------------------)

		//-------------------------------------------------------------------------------->
		public void Init(Crease parentCrease)
		{
			mParentCrease = parentCrease;
		}//----------------------------------------------------------------------------)
		//-------------------------------------------------------------------------------->
		private bool CreateDrillTarget(Vector2 creasePoint, double roofHeight, double Pitch, bool mirrorring, double mirrorPos, ref Poly2 bolt1, ref Poly2 bolt2)
		{
			// A length below 1e-5 yields no bolts and returns false before either bolt poly is
			// touched.
			if (Util.Abs(mLength) < 1e-5)
				return false;

			// Edge line from (0, OffsetBottom) to (Length, OffsetTop), later shifted by the height
			// so that the bolts are measured from it.
			Geo2D.Line2 lineEdge = new Geo2D.Line2(0, mOffsetBottom, mLength, mOffsetTop);

			lineEdge = lineEdge.CreateParallel(mHeight); //Höhe vom Tragteil, von dessen Unterkante wir starten

			// The same pitch rotation and translation that Create applies to the outline, so the
			// bolts line up with it.
			Matrix34 hour = new Matrix34();
			hour *= Matrix34.RotationZ(Util.Cos(-Pitch), Util.Sin(-Pitch));
			hour *= Matrix34.Translation(creasePoint.x, creasePoint.y, 0);

			Vector2 p1, p2 = new Vector2();
			// The first bolt sits at x = DistanceBottom. Its length is the distance from (x,
			// roofHeight) to where a vertical line at that x meets the shifted edge line.
			p1 = new Vector2(mDistanceBottom, roofHeight);	// In Richtung der Hauptlast
			if (lineEdge.IntersectLine(new Geo2D.Line2(p1.x, 0, p1.x, 10),
				p2) == Geo2D.Line2.IntersectLineResult.None)
				return false;

			// The drill shape is built for that length, then moved to the intersection point and
			// into the pitched frame.
			bolt1 = PairMath.CreateDrillSideView(p1.GetDistanceTo(p2), 0);
			PairMath.TransformPoly3(Matrix34.Translation(p2.x, p2.y, 0) * hour, bolt1);

			// The second bolt sits at Length - DistanceTop; with the defaults that is 0.4 - 0.1 =
			// 0.3. If this intersection fails, bolt1 is already set when false is returned.
			p1 = new Vector2(mLength - mDistanceTop, roofHeight);	// In Richtung der Hauptlast
			if (lineEdge.IntersectLine(new Geo2D.Line2(p1.x, 0, p1.x, 10),
				p2) == Geo2D.Line2.IntersectLineResult.None)
				return false;

			bolt2 = PairMath.CreateDrillSideView(p1.GetDistanceTo(p2), 0);
			PairMath.TransformPoly3(Matrix34.Translation(p2.x, p2.y, 0) * hour, bolt2);

			// Mirroring comes after placement, matching the mirroring Create applies to the
			// outline.
			PairMath.MirroringHor(mirrorring, mirrorPos, bolt1);
			PairMath.MirroringHor(mirrorring, mirrorPos, bolt2);

			return true;
		}//----------------------------------------------------------------------------)
		//-------------------------------------------------------------------------------->
		public void Create(Poly2 edgePoly, ref Poly2 bolt1Poly, ref Poly2 bolt2Poly, bool mirroring, double mirrorPos)
		{
			// With mCreate false, all three polys are left as passed in. Otherwise the parent
			// crease, its section's InferiorPurlin and its Rafter must all be non-null.
			if (!mCreate)
				return;

			Crease parentCrease = mParentCrease;
			TemplatePurlin inf = mParentCrease.ParentSection.InferiorPurlin;

			// Zusätzlich muss noch die letzte Pfette, die sich schon über Sparren erhebt, beachtet werden.
			// Ist der Sparren tief verlegt, ist sie höher als die Sparren.
			double dh = parentCrease.Rafter.Height - inf.PlumbDis; // Höhe der Pfette über Sparrenunterkante

			// inf.SuppHeight ist die Höhe der Pfette von der Unterkante des Sparrens gemessen.
			// Mit den nächsten Zeilen wird die Höhe korrigiert, die Pfette also "von der Höhe der Sparrenunterkante
			// aus gemessen"
			double projZ = inf.Size.y * Util.Cos(parentCrease.Pitch) + dh * Util.Sin(parentCrease.Pitch);
			// The purlin depth inf.Size.y and the height difference dh are projected onto the
			// pitched frame. For example, at pitch 0 projZ = Size.y and projX = -dh.
			double projX = inf.Size.y * Util.Sin(parentCrease.Pitch) - dh * Util.Cos(parentCrease.Pitch);

			// Origin of the outline: purlin ground distance plus projZ horizontally, and support
			// height plus projX vertically.
			Vector2 p1 = new Vector2(inf.GroundDist + projZ, inf.SuppHeight + projX);

			//----------------------------------------
			Matrix34 hour = new Matrix34();
			// Rotation by minus the pitch, followed by translation to the origin, maps local edge
			// coordinates into the side view.
			hour *= Matrix34.RotationZ(Util.Cos(-parentCrease.Pitch), Util.Sin(-parentCrease.Pitch));
			hour *= Matrix34.Translation(p1.x, p1.y, 0);

			// The corners are appended, so only an empty edgePoly holds exactly these four. The
			// left side runs from OffsetBottom down to OffsetBottom - Height at x = 0, and the
			// right side from OffsetTop down to OffsetTop - Height at x = Length.
			edgePoly.Points.Add(new Vector2(hour.MultPoint(new Vector3(0, 0 + mOffsetBottom, 0)))); //OV links 
			edgePoly.Points.Add(new Vector2(hour.MultPoint(new Vector3(0, -(mHeight) + mOffsetBottom, 0)))); //UV links 

			//rechte Seite wird von BatiRoof verändert
			edgePoly.Points.Add(new Vector2(hour.MultPoint(new Vector3(mLength, -mHeight + mOffsetTop, 0)))); //UV rechts 
			edgePoly.Points.Add(new Vector2(hour.MultPoint(new Vector3(mLength, 0 + mOffsetTop, 0)))); //OV rechts

			// Indices 0 and 1 refer to the first points of edgePoly, which are the left corners
			// only when edgePoly started empty.
			edgePoly.Points[0].Tag = this;
			edgePoly.Points[1].Tag = Tag;

			PairMath.MirroringHor(mirroring, mirrorPos, edgePoly);
			bool erg;
			// The outline origin p1 and the rafter height are passed as the crease point and roof
			// height. The boolean result is not acted on, so on failure the bolt polys may be only
			// partly set.
			erg = CreateDrillTarget(p1, parentCrease.Rafter.Height, parentCrease.Pitch, mirroring, mirrorPos, ref bolt1Poly, ref bolt2Poly);

		}//----------------------------------------------------------------------------)


		#region Properties
		//------------------------------------------------------------>
		public Crease ParentCrease { get { return mParentCrease; } set { mParentCrease = value; } }
		//------------------------------------------------------------>
		public bool CreateProjectionEdge { get { return mCreate; } set { mCreate = value; } }
		//------------------------------------------------------------>
		public double Length { get { return mLength; } set { mLength = value; } }
		//------------------------------------------------------------>
		public double DistanceTop { get { return mDistanceTop; } set { mDistanceTop = value; } }
		//------------------------------------------------------------>
		public double DistanceBottom { get { return mDistanceBottom; } set { mDistanceBottom = value; } }
		//------------------------------------------------------------>
		public double Height { get { return mHeight; } set { mHeight = value; } }
		//------------------------------------------------------------>
		public double Width { get { return mWidth; } set { mWidth = value; } }
		//------------------------------------------------------------>
		public double OffsetBottom { get { return mOffsetBottom; } set { mOffsetBottom = value; } }
		//------------------------------------------------------------>
		public double OffsetTop { get { return mOffsetTop; } set { mOffsetTop = value; } }
		//------------------------------------------------------------>
		public double BoltThickness { get { return mBDi; } set { mBDi = value; } }
		//------------------------------------------------------------>
		public object Tag { get { return mTag; } set { mTag = value; } }
		//------------------------------------------------------------>
		#endregion
	}
}//------------------------------------------------------------>End Of Namespace
