/*
 * Models a roof tie piece, either a collar beam or a ridge strap, that spans a roof section
 * between a crease and its opposite crease, and turns its settings into 2D section geometry. Its
 * settings start from type-dependent constructor values. They can be replaced from a
 * dialog-defaults config category, and they travel through binary serialization and copying.
 * Compute derives SupportHeight from a purlin. CreateTiePiecePoly then builds the four-corner
 * outline from the crease lines and the horizontal band SupportHeight to SupportHeight+Height, and
 * appends rafter and purlin drill polygons to lists the caller passes in. A parent crease must be
 * set through the constructor, Init or ParentCrease before Compute or the geometry methods run,
 * and for ridge straps those calls rebind it to the section's last crease.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyNcStruct;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;

namespace Brivelin.AECPlus.BatiRoof
{
#pragma warning disable 1591	

	/// <summary>
	/// TiePiece
	/// </summary>
	[Serializable()]
	public class TiePiece : ICloneable, ISerializable, ICyDialogDefaultsProvider
	{
	#region Members
	
		/// <summary>
		/// Chosen at construction and never changed by a setter; it selects the default values, the
		/// config category name and the ridge-strap code paths.
		/// </summary>
		private eTiePieceType mType; // Collar beam, ridge straps
		private eTiePieceAlignment mAlignment; // Align: top, middle, bottom
		private eTiePieceLocation mLocation; // Align: between, above, below

		private double mWidth;			// z
		private double mHeight;			// y
		/// <summary>
		/// Overlap applied in Compute: it raises a below-purlin support height and lowers an
		/// above-purlin one.
		/// </summary>
		private double mLapDepth;
		/// <summary>
		/// Lower edge of the tie piece; with mHeight it forms the vertical band that every
		/// intersection, overlap test and purlin search uses. Compute overwrites it when the piece
		/// is bound to a purlin.
		/// </summary>
		private double mSupportHeight;
		/// <summary>
		/// Also the default sideways offset of both crease lines in CreateTiePiecePoly and of the
		/// rafter bottom line in CreateRafterDrill.
		/// </summary>
		private double mCutProjection;	// Projection on the edge of the tie piece
		/// <summary>
		/// Subtracted from the crease top cut point in Compute for ridge straps on a rotated-local
		/// ridge purlin.
		/// </summary>
		private double mRidgeOffset;	// Offset of the ridge strap
		/// <summary>
		/// Read from and written to the config defaults only for ridge straps.
		/// </summary>
		private bool mCreate;
		/// <summary>
		/// Index into the parent crease's Purlins; -1 marks a free collar beam with no purlin.
		/// </summary>
		private int mPurlinIndex;

		/// <summary>
		/// CreateRafterDrill and CreatePurlinDrill return false at once when their flag is off.
		/// </summary>
		private bool mCreateDrillRafter;
		private bool mCreateDrillPurlin;
		private double mDrillDiameterRafter;	// Drill diameter for rafters
		private double mDrillDiameterPurlin;    // Drilll diameter for purlins

		/// <summary>
		/// Not serialized, so it must be supplied again through Init or ParentCrease after
		/// deserialization; ridge straps replace it with the section's last crease.
		/// </summary>
		private Crease mParentCrease;

		/// <summary>
		/// Copied by reference. The drill methods cast it to CyDialogPage and stamp the dialog page
		/// of its first page node onto drill points.
		/// </summary>
		private object mTag;
		
	#endregion Members

	#region Constructors

		/// <summary>
		/// Sets type-dependent defaults. A collar beam starts free with purlin index -1 and a size
		/// of 0.06 by 0.2. A ridge strap starts below purlin 0 with a size of 0.03 by 0.12. Both
		/// share support height 2.55, double-sided alignment, ridge offset 0.5 and drill diameters
		/// 0.014.
		/// </summary>
		public TiePiece(Crease parentCrease, eTiePieceType type)
		{
			mType = type;
			mSupportHeight = 2.55;
			mLapDepth = 0.0;
			mAlignment = eTiePieceAlignment.eDoubleSided;
			mRidgeOffset = 0.5;

			if(type == eTiePieceType.eCollarBeam)
			{
				mLocation = eTiePieceLocation.eFree;
				mPurlinIndex = -1;

				mWidth = 0.06;
				mHeight = 0.2;
				mCutProjection = 0.003;
			}
			else
			{
				mLocation = eTiePieceLocation.eBelow;
				mPurlinIndex = 0;

				mWidth = 0.03;
				mHeight = 0.12;
				mCutProjection = 0.003;
			}

			mCreate = false;

			mCreateDrillRafter = false;
			mCreateDrillPurlin = false;
			mDrillDiameterRafter = 0.014;
			mDrillDiameterPurlin = 0.014;
			mParentCrease = parentCrease;
		}
		
		/// <summary>
		/// Delegates to CopyValues, so the new piece shares the source's parent crease and tag
		/// objects.
		/// </summary>
		public TiePiece(TiePiece source)
		{
			CopyValues(source);
		}

	#endregion Constructors

	#region Serializing

		/// <summary>
		/// Restores every persisted field by its Token key. The parent crease and the tag are not
		/// in the stream and stay null until Init or the ParentCrease setter supplies a crease.
		/// </summary>
		protected TiePiece(SerializationInfo info, StreamingContext context)
		{
			mType = (eTiePieceType)info.GetValue(Token.TiePieceType, typeof(eTiePieceType));
			mAlignment = (eTiePieceAlignment)info.GetValue(Token.TiePieceAlignment, typeof(eTiePieceAlignment));
			mLocation = (eTiePieceLocation)info.GetValue(Token.TiePieceLocation, typeof(eTiePieceLocation));
			
			mWidth = (double)info.GetValue(Token.Width, typeof(double));
			mHeight = (double)info.GetValue(Token.Height, typeof(double));
			mLapDepth = (double)info.GetValue(Token.LapDepth, typeof(double));
			mSupportHeight = (double)info.GetValue(Token.SupportHeight, typeof(double));
			mCutProjection = (double)info.GetValue(Token.CutProjection, typeof(double));
			mRidgeOffset = (double)info.GetValue(Token.RidgeOffset, typeof(double));
			mCreate = (bool)info.GetValue(Token.Create, typeof(bool));
			mPurlinIndex = (int)info.GetValue(Token.PurlinIndex, typeof(int));

			mCreateDrillRafter = (bool)info.GetValue(Token.CreateTiePieceDrillRafter, typeof(bool));
			mCreateDrillPurlin = (bool)info.GetValue(Token.CreateTiePieceDrillPurlin, typeof(bool));
			mDrillDiameterRafter = (double)info.GetValue(Token.TiePieceDrillDiameterRafter, typeof(double));
			mDrillDiameterPurlin = (double)info.GetValue(Token.TiePieceDrillDiameterPurlin, typeof(double));
		}


		#region ICloneable Members

		/// <summary>
		/// Returns a field-by-field copy made through the copy constructor.
		/// </summary>
		public object Clone()
		{
			return new TiePiece(this);
		}

		#endregion

		/// <summary>
		/// Loads fields from the config subcategory named after the type and returns false only
		/// when the event carries no root category. If that subcategory is absent, it still returns
		/// true and leaves every field unchanged.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory rootCategory = eventArgs.ConfigCategory;
			if(rootCategory != null)
			{
				string sTieType = "";
				switch(mType)
				{
				case eTiePieceType.eCollarBeam: sTieType = "Collar beams"; break;
				case eTiePieceType.eRidgeStraps: sTieType = "Ridge Straps"; break;
				}

				CyConfigCategory category = rootCategory.FindCategory(sTieType);
				if(category != null)
				{
					CyConfigOption currentOption;

					// Every option follows the same pattern: a present, non-null value is cast to
					// the field's type, and otherwise the field is reset to a fixed fallback
					// rather than kept. A stored value of another type makes the cast throw.
					currentOption = category.Options["SupportHeight"];
					if(currentOption != null && currentOption.Value != null)
						mSupportHeight = (double)currentOption.Value;
					else
						mSupportHeight = 1.2;

					currentOption = category.Options["LapDepth"];
					if(currentOption != null && currentOption.Value != null)
						mLapDepth = (double)currentOption.Value;
					else
						mLapDepth = 0.0;

					currentOption = category.Options["Alignment"];
					if(currentOption != null && currentOption.Value != null)
						mAlignment = (eTiePieceAlignment)currentOption.Value;
					else
						mAlignment = eTiePieceAlignment.eDoubleSided;

					currentOption = category.Options["Width"];
					// Width and Height fall back by type, to 0.06 and 0.2 for collar beams and
					// 0.03 and 0.12 for ridge straps; the cut projection fallback is 0.003 for
					// both types.
					if(currentOption != null && currentOption.Value != null)
						mWidth = (double)currentOption.Value;
					else
					{
						mWidth = 0.06;
						if (mType == eTiePieceType.eRidgeStraps)
							mWidth = 0.03;
					}

					currentOption = category.Options["Height"];
					if(currentOption != null && currentOption.Value != null)
						mHeight = (double)currentOption.Value;
					else
					{
						mHeight = 0.2;
						if (mType == eTiePieceType.eRidgeStraps)
							mHeight = 0.12;
					}

					currentOption = category.Options["CutProjection"];
					if(currentOption != null && currentOption.Value != null)
						mCutProjection = (double)currentOption.Value;
					else
					{
						mCutProjection = 0.003;
						if (mType == eTiePieceType.eRidgeStraps)
							mCutProjection = 0.003;
					}

					currentOption = category.Options["CreateDrillRafter"];
					if(currentOption != null && currentOption.Value != null)
						mCreateDrillRafter = (bool)currentOption.Value;
					else
						mCreateDrillRafter = false;

					currentOption = category.Options["DrillDiameterRafter"];
					if(currentOption != null && currentOption.Value != null)
						mDrillDiameterRafter = (double)currentOption.Value;
					else
						mDrillDiameterRafter = 0.012;

					currentOption = category.Options["DrillDiameterPurlin"];
					if(currentOption != null && currentOption.Value != null)
						mDrillDiameterPurlin = (double)currentOption.Value;
					else
						mDrillDiameterPurlin = 0.012;

					// Only ridge straps read the Create flag.
					if(mType == eTiePieceType.eRidgeStraps)
					{
						currentOption = category.Options["Create"];
						if(currentOption != null && currentOption.Value != null)
							mCreate = (bool)currentOption.Value;
						else
							mCreate = false;
					}
				}
			}
			else
				return false;
			
			return true;
		}

		/// <summary>
		/// Writes the fields into the type-named subcategory, adding a new subcategory to the root
		/// when none is found. Returns false only when there is no root category.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool res = true;

			CyConfigCategory rootCategory = eventArgs.ConfigCategory;
			if(rootCategory != null)
			{
				string sTieType = "";
				switch(mType)
				{
				case eTiePieceType.eCollarBeam: sTieType = "Collar beams"; break;
				case eTiePieceType.eRidgeStraps: sTieType = "Ridge Straps"; break;
				}

				CyConfigCategory category = rootCategory.FindCategory(sTieType);

				if (category == null)
				{
					category = new CyConfigCategory(sTieType);
					rootCategory.Categories.Add(category);
				}

				CyConfigOption currentOption;

				// Options are requested with a second argument of true; any returned option that
				// is still null is skipped silently.
				currentOption = category.Options["SupportHeight", true];
				if(currentOption != null)
					currentOption.Value = mSupportHeight;

				currentOption = category.Options["LapDepth", true];
				if(currentOption != null)
					currentOption.Value = mLapDepth;

				currentOption = category.Options["Alignment", true];
				if(currentOption != null)
					currentOption.Value = mAlignment;

				currentOption = category.Options["Width", true];
				if(currentOption != null)
					currentOption.Value = mWidth;

				currentOption = category.Options["Height", true];
				if(currentOption != null)
					currentOption.Value = mHeight;

				currentOption = category.Options["CutProjection", true];
				if(currentOption != null)
					currentOption.Value = mCutProjection;

				currentOption = category.Options["CreateDrillRafter", true];
				if(currentOption != null)
					currentOption.Value = mCreateDrillRafter;

				currentOption = category.Options["DrillDiameterRafter", true];
				if(currentOption != null)
					currentOption.Value = mDrillDiameterRafter;

				currentOption = category.Options["DrillDiameterPurlin", true];
				if(currentOption != null)
					currentOption.Value = mDrillDiameterPurlin;

				if(mType == eTiePieceType.eRidgeStraps)
				{
					currentOption = category.Options["Create", true];
					if(currentOption != null)
						currentOption.Value = mCreate;
				}
			}
			else
				res = false;

			return res;
		}

		/// <summary>
		/// Writes the same Token keys that the deserializing constructor reads, so both lists must
		/// stay in step; otherwise reading a key that was never written throws.
		/// </summary>
		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue(Token.TiePieceType, mType);
			info.AddValue(Token.TiePieceAlignment, mAlignment);
			info.AddValue(Token.TiePieceLocation, mLocation);

			info.AddValue(Token.Width, mWidth);
			info.AddValue(Token.Height, mHeight);
			info.AddValue(Token.LapDepth, mLapDepth);
			info.AddValue(Token.SupportHeight, mSupportHeight);
			info.AddValue(Token.CutProjection, mCutProjection);
			info.AddValue(Token.RidgeOffset, mRidgeOffset);
			info.AddValue(Token.Create, mCreate);
			info.AddValue(Token.PurlinIndex, mPurlinIndex);
			
			info.AddValue(Token.CreateTiePieceDrillRafter, mCreateDrillRafter);
			info.AddValue(Token.CreateTiePieceDrillPurlin, mCreateDrillPurlin);
			info.AddValue(Token.TiePieceDrillDiameterRafter, mDrillDiameterRafter);
			info.AddValue(Token.TiePieceDrillDiameterPurlin, mDrillDiameterPurlin);
		}
	#endregion Serializing

	#region Copying

		/// <summary>
		/// Copies every field, including the parent crease and tag references, so the copy and the
		/// source share those objects.
		/// </summary>
		public void CopyValues(TiePiece source)
		{
			mAlignment  = source.mAlignment;
			mCreateDrillPurlin  = source.mCreateDrillPurlin;
			mCreate  = source.mCreate;
			mCreateDrillRafter  = source.mCreateDrillRafter;
			mCutProjection  = source.mCutProjection;
			mDrillDiameterPurlin  = source.mDrillDiameterPurlin;
			mDrillDiameterRafter  = source.mDrillDiameterRafter;
			mHeight  = source.mHeight;
			mLapDepth  = source.mLapDepth;
			mLocation  = source.mLocation;
			mPurlinIndex  = source.mPurlinIndex;
			mRidgeOffset  = source.mRidgeOffset;
			mSupportHeight  = source.mSupportHeight;
			mType  = source.mType;
			mWidth  = source.mWidth;
			mParentCrease = source.mParentCrease;
			mTag  = source.mTag;
		}

	#endregion Copying

		/// <summary>
		/// Initilize
		/// </summary>
		/// <param name="parentCrease"></param>
		public void Init(Crease parentCrease)
		{
			// Apart from the ParentCrease setter, this is the only way to attach a crease, which
			// deserialization leaves null.
			mParentCrease = parentCrease;
		}
		
		
		/// <summary>
		/// Create tie piece poly
		/// </summary>
		/// <param name="mirrorPos">Mirror position</param>
		/// <param name="mirroring">Mirroring</param>
		/// <returns>Created tie piece polygon</returns>
		public Poly2 CreateTiePiecePoly(double mirrorPos, bool mirroring, Poly2List polyRafterDrillLeft, Poly2List polyRafterDrillRight, Poly2List polyPurlinDrill)
		{
			// Returns the four-corner outline, or null when the crease lines do not meet or any
			// step throws. Drill polygons are appended to the three caller lists and are mirrored
			// together with the outline.
			try
			{
				// Must run first: for ridge straps it swaps mParentCrease to the last crease,
				// which every later crease and purlin lookup here uses.
				CheckIfRidgeStrap();

				Poly2 polyTiePiece = new Poly2();
				
				// parent crease
				Crease oppositeCrease = mParentCrease;

				// opposite crease
				Crease otherSideCrease = null;

				double sup = mCutProjection;
				double inf = -mCutProjection;

				double ceilingWidth = (mParentCrease.ParentSection as Section).CeilingWidth;

				// The parent line starts at x 0 on the layer height and runs 100 units along the
				// pitch. For example, with pitch 45° and layer height 0, it meets the support line
				// y = 2.55 at x = 2.55 before any offset.
				Line2 lineParent = new Line2();
				lineParent.p1.y = mParentCrease.LayerHeight;
				lineParent.p1.x = 0.0;
				lineParent.p2.x = lineParent.p1.x + 100 * Util.Cos(mParentCrease.Pitch);
				lineParent.p2.y = lineParent.p1.y + 100 * Util.Sin(mParentCrease.Pitch);

				Line2 lineOpposite = new Line2();

				// The opposite line starts at x = ceilingWidth and runs back toward the parent.
				// Without an opposite crease, it is a vertical line at ceilingWidth, so the
				// outline ends at the section edge.
				int creaseIndex = FindOppositeCreaseIndex();
				if(creaseIndex > -1)
				{
					otherSideCrease = (mParentCrease.ParentSection as Section).OppoSection.RoofCreases[creaseIndex] as Crease;

					lineOpposite.p1.y = otherSideCrease.LayerHeight;
					lineOpposite.p1.x = ceilingWidth;
					lineOpposite.p2.x = lineOpposite.p1.x - 100 * Util.Cos(otherSideCrease.Pitch);
					lineOpposite.p2.y = lineOpposite.p1.y + 100 * Util.Sin(otherSideCrease.Pitch);
				}
				else
				{
					lineOpposite.p1.y = -100;
					lineOpposite.p1.x = ceilingWidth;
					lineOpposite.p2.x = ceilingWidth;
					lineOpposite.p2.y = 100;
				}

				if(lineParent.IntersectLine(lineOpposite, new Vector2()) == Line2.IntersectLineResult.None)
					return null;

				// These are the bottom and top lines of the tie band; the outline corners are
				// their intersections with the two shifted crease lines.
				Line2 lineSection = new Line2(0.0, mSupportHeight, 100.0, mSupportHeight);
				Line2 lineSectionToHeight = new Line2(0.0, mSupportHeight + mHeight, 100.0, mSupportHeight + mHeight);

				if(mLocation != eTiePieceLocation.eFree)
				{
                    // Applies to purlin-bound collar beams only; a PurlinIndex outside Purlins
                    // throws here and ends in the catch.
                    if (mPurlinIndex >= 0 && mType != eTiePieceType.eRidgeStraps)
                    {
                        // parent purlin
                        TemplatePurlin parentPurlin = mParentCrease.Purlins[mPurlinIndex];

                        // oppo purlin
                        TemplatePurlin oppositePurlin = null;

                        int oppositePurlinIndex = FindOppositePurlinIndex(otherSideCrease);
                        if (oppositePurlinIndex != -1)
                            oppositePurlin = otherSideCrease.Purlins[oppositePurlinIndex];

                        // For a between location, a vertical purlin replaces the parent line with
                        // a vertical line at its face (GroundDist + Size.x) and sets the offset to
                        // zero. Other purlins widen the offset to Size.x + PlumbDis. The opposite
                        // side does the same measured from ceilingWidth, with a negated offset.
                        if (mLocation == eTiePieceLocation.eBetween)
                        {
                            if (parentPurlin.LocationType == ePurlinLocationType.eVertical) // Absolut position
                            {
                                lineParent = new Line2(parentPurlin.GroundDist + parentPurlin.Size.x, 0, parentPurlin.GroundDist + parentPurlin.Size.x, 200);
                                sup = 0.0;
                            }
                            else
                                sup = parentPurlin.Size.x + parentPurlin.PlumbDis;

                            if (oppositePurlinIndex != -1)
                            {
                                if (oppositePurlin.LocationType == ePurlinLocationType.eVertical) // Absolut position
                                {
                                    lineOpposite = new Line2(ceilingWidth - oppositePurlin.GroundDist - oppositePurlin.Size.x, 0.0,
                                                          ceilingWidth - oppositePurlin.GroundDist - oppositePurlin.Size.x, 200.0);
                                    inf = 0.0;
                                }
                                else
                                    inf = -(oppositePurlin.Size.x + oppositePurlin.PlumbDis);
                            }
                        }

                        // Purlin drills are made for above and between locations. The opposite
                        // drill needs both an opposite crease and an opposite purlin, and gets
                        // ceilingWidth as its mirror position with mirroring on.
                        if (mLocation == eTiePieceLocation.eAbove || mLocation == eTiePieceLocation.eBetween)
                        {
                            // Create purlin drill hole
                            bool bRes = CreatePurlinDrill(mParentCrease, parentPurlin, polyPurlinDrill, 0, false);

                            if (oppositePurlinIndex != -1 && creaseIndex != -1)
                                bRes = CreatePurlinDrill(otherSideCrease, oppositePurlin, polyPurlinDrill, ceilingWidth, true);
                        }
                    }
				}

				// Middle alignment, unless the location is between purlins, shifts each crease
				// line by its own rafter height. Without an opposite crease, inf keeps its earlier
				// value.
				if(mLocation != eTiePieceLocation.eBetween && mAlignment == eTiePieceAlignment.eMiddle)
				{
					sup = mParentCrease.Rafter.Height;
					if (otherSideCrease != null)
						inf = -otherSideCrease.Rafter.Height;
				}

				// sup and inf are the final offsets, and inf carries the opposite sign to sup.
				lineParent = lineParent.CreateParallel(sup);
				lineOpposite = lineOpposite.CreateParallel(inf);

				Vector2 a = new Vector2(), b = new Vector2(), c = new Vector2(), d = new Vector2();
				// Corners a and b lie on the bottom line and c and d on the top line, added in
				// that order so the outline runs a, b, c, d. The first point is tagged with this
				// piece and the second with Tag.
				Line2.IntersectLineResult res1 = lineSection.IntersectLine(lineParent, a);
				Line2.IntersectLineResult res2 = lineSection.IntersectLine(lineOpposite, b);
				Line2.IntersectLineResult res3 = lineSectionToHeight.IntersectLine(lineOpposite, c);
				Line2.IntersectLineResult res4 = lineSectionToHeight.IntersectLine(lineParent, d);

				Poly2 pl = new Poly2();
				int n;

				n = pl.Points.Add(a);
				pl.Points.Add(b);
				pl.Points.Add(c);
				pl.Points.Add(d);

				pl.Points[0].Tag = this;
				pl.Points[1].Tag = Tag;

				// Rafter drills are made for collar beams only: the left one on the parent crease
				// at x 0, and the right one on the opposite crease with ceilingWidth as mirror
				// position.
				if(mType != eTiePieceType.eRidgeStraps)
				{
					// left rafter drill
					bool bRes = CreateRafterDrill(mParentCrease, polyRafterDrillLeft, 0, false);

					if (otherSideCrease != null)
						bRes = CreateRafterDrill(otherSideCrease, polyRafterDrillRight, ceilingWidth, true);
				}

				// Mirror
				SectionPair.PairMath.MirroringHor(mirroring, mirrorPos, pl);
				// left and right
				SectionPair.PairMath.MirroringHor(mirroring, mirrorPos, polyRafterDrillLeft);
				// The outline and all three drill lists are mirrored with the same position and
				// flag, so they stay aligned with each other.
				SectionPair.PairMath.MirroringHor(mirroring, mirrorPos, polyRafterDrillRight);
				SectionPair.PairMath.MirroringHor(mirroring, mirrorPos, polyPurlinDrill);

				return pl;
			}
			catch(Exception ex)
			{
				// The exception is reported through Globals.ShowError, and the method falls
				// through to return null.
				Globals.ShowError(ex);
			}
			return null;
		}

		#region Drill holes

		/// <summary>
		/// Create rafter drill
		/// </summary>
		/// <param name="cr">Crease</param>
		/// <param name="polyDrill">Drill polygon</param>
		/// <param name="mirrorPos">Mirror position</param>
		/// <param name="mirroring">Mirroring</param>
		/// <returns>Returns true if Drill has been created</returns>
		public bool CreateRafterDrill(Crease cr, Poly2List polyDrill, double mirrorPos, bool mirroring)
		{
			// Finds where the tie band crosses the rafter strip and appends a drill circle centred
			// there. Returns false when drilling is off, the pitch is near vertical, any
			// intersection fails or an exception occurs.
			try
			{
				if(!mCreateDrillRafter)
					return false;

				// A pitch whose cosine is below 1e-5, about 90°, is rejected before any lines are
				// built.
				double pitch = cr.Pitch;

				// Horizontal rafter
				if(Util.Abs(Util.Cos(pitch)) < 0.00001)
					return false;				
				
				// The crease line starts at the crease's height above the wall. The rafter strip
				// lies between this line shifted by the rafter height and the same line shifted by
				// the cut projection.
				Line2 lineCrease = new Line2();
				lineCrease.p1.x = 0.0;
				lineCrease.p1.y = cr.GetHeightAboutWall();
				lineCrease.p2.x = lineCrease.p1.x + 100 * Util.Cos(pitch);
				lineCrease.p2.y = lineCrease.p1.y + 100 * Util.Sin(pitch);

				Line2 lineRafterTop = new Line2(lineCrease);
				// Parallel by crease's rafter height
				lineRafterTop = lineRafterTop.CreateParallel(cr.Rafter.Height);

				Line2 lineRafterBottom = new Line2(lineCrease);
				// Parallel by cut approach of the tie piece
				lineRafterBottom = lineRafterBottom.CreateParallel(mCutProjection);
                double ceilingWidth = (cr.ParentSection as Section).CeilingWidth;

                // A ceiling width below 0.01 is replaced by 1.0 so that the two horizontal band
                // lines keep a nonzero length.
                if (ceilingWidth < 1e-2)
                    ceilingWidth = 1.0;

                Line2 lineSection = new Line2(0.0, mSupportHeight, ceilingWidth, mSupportHeight);
                Line2 lineSectionToHeight = new Line2(0.0, mSupportHeight + mHeight, ceilingWidth, mSupportHeight + mHeight);
				
				Vector2 a = new Vector2();
				Vector2 b = new Vector2();
				Vector2 c = new Vector2();
				Vector2 d = new Vector2();

				// Intersection with rafter top
				if(lineSection.IntersectLine(lineRafterTop, a) == Line2.IntersectLineResult.None)
					return false;
				// Intersection with rafter bottom
				if(lineSection.IntersectLine(lineRafterBottom, b) == Line2.IntersectLineResult.None)
					return false;
				// Intersection with rafter top
				if(lineSectionToHeight.IntersectLine(lineRafterTop, c) == Line2.IntersectLineResult.None)
					return false;
				// Intersection with rafter bottom
				if(lineSectionToHeight.IntersectLine(lineRafterBottom, d) == Line2.IntersectLineResult.None)
					return false;				

				// a and c lie on the rafter top line, b and d on the bottom line, so a–d and b–c
				// are the diagonals of the crossing quadrilateral and e is where they cross.
				Line2 lineLeft = new Line2(a.x, a.y, d.x, d.y);
				Line2 lineRight = new Line2(b.x, b.y, c.x, c.y);
				Vector2 e = new Vector2();

				if(lineLeft.IntersectLine(lineRight, e) == Line2.IntersectLineResult.None)
					return false;

				// The circle diameter is the literal 0.025. Translate moves the whole list, so any
				// polygons already in polyDrill are also shifted by e.
				double diam = 0.025;
				polyDrill.AddRange(SectionPair.PairMath.CreateDrillCircle(diam));
				polyDrill.Translate(e);
				// Mirror
				SectionPair.PairMath.MirroringHor(mirroring, mirrorPos, polyDrill);

				// The second point of each drill gets the dialog page of Tag's first page node. A
				// Tag that is not a CyDialogPage, or that has no page node, throws and ends in the
				// catch.
				if(Tag != null)
				{
					CyDialogPage dialogPage = (Tag as CyDialogPage).PageNodes[0].DialogPage;
					foreach(Poly2 p in polyDrill)
						p.Points[1].Tag = dialogPage;
				}
				
				return true;
			}
			catch(Exception ex)
			{
				Globals.ShowError(ex);
				return false;
			}
		}

		/// <summary>
		/// Create purlin drill
		/// </summary>
		/// <param name="cr">Crease</param>
		/// <param name="purlin">Purlin</param>
		/// <param name="polyDrill">Drill polygon</param>
		/// <param name="mirrorPos">Mirroring position</param>
		/// <param name="mirroring">Mirroring</param>
		/// <returns>Returns true if Drill has been created</returns>
		private bool CreatePurlinDrill(Crease cr, TemplatePurlin purlin, Poly2List polyDrill, double mirrorPos, bool mirroring)
		{
			// Builds a vertical side-view drill through the purlin and the tie band. Example: a
			// purlin at SuppHeight 2.4 with Size.y 0.2 and a tie at 2.55 with height 0.2 give top
			// = max(2.6, 2.75) = 2.75 and bottom = min(2.4, 2.55) = 2.4, so the drill has length
			// 0.35 starting at y 2.4.
			try
			{
				if(!mCreateDrillPurlin)
					return false;
				
				Vector2 drillCenter = new Vector2();
				// The x position is the purlin's centre: its ground distance plus half its width.
				drillCenter.x = purlin.GroundDist + purlin.Size.x / 2;
				double top = Util.Max(purlin.SuppHeight + purlin.Size.y, mSupportHeight + mHeight);
				double bottom = Util.Min(purlin.SuppHeight, mSupportHeight);

				double width = top - bottom;

				drillCenter.y = bottom;

				Poly2 drill = new Poly2(SectionPair.PairMath.CreateDrillSideView(width, 0));
				drill.Translate(drillCenter);
				// Mirror
				SectionPair.PairMath.MirroringHor(mirroring, mirrorPos, drill);
				// Only this new drill is mirrored before it is added; polygons already in the list
				// are not touched.
				int n = polyDrill.Add(drill);

				// Tagging loops over every polygon in the list, including polygons added earlier.
				if(Tag != null)
				{
					CyDialogPage cdp = (Tag as CyDialogPage).PageNodes[0].DialogPage;
					foreach(Poly2 p in polyDrill)
						p.Points[1].Tag = cdp;
				}

				return true;
			}
			catch(Exception ex)
			{
				Globals.ShowError(ex);
				return false;
			}
		}

		#endregion Drill holes
		
		/// <summary>
		/// Check if it is ridge strap
		/// </summary>
		private void CheckIfRidgeStrap()
		{
			// Ridge straps attach to the section's last crease. The field is overwritten, so the
			// previous crease is no longer held after the first call.
			if(mType == eTiePieceType.eRidgeStraps)
				mParentCrease = (mParentCrease.ParentSection as Section).LastCrease;
		}
		
		public int FindOppositeCreaseIndex()
		{
			try
			{
				// Returns the first opposite crease whose top cut point is at or above the band
				// top; for example, a band top of 2.75 picks the first crease reaching 2.75 or
				// higher. If none is found, ridge straps fall back to the last index (-1 for an
				// empty list) and collar beams get -1. A missing opposite section or an exception
				// also yields -1.
				Section oppositeSection = (mParentCrease.ParentSection as Section).OppoSection;

				if(oppositeSection == null)
					return -1;

				double compareValue = mSupportHeight + mHeight; 

				// Look for opposite support crease (with higher height)
				for(int i = 0; i < oppositeSection.RoofCreases.Count; i++)
				{
					Crease crease = oppositeSection.RoofCreases[i] as Crease;

					if(compareValue <= crease.GetTopCutPoint())
					{
						return i;
					}
				} 

				if(mType == eTiePieceType.eRidgeStraps)
					return oppositeSection.RoofCreases.Count - 1;
			}
			catch(Exception ex)
			{
				Globals.ShowError(ex);
			}
			return -1;
		}

		public int FindOppositePurlinIndex(Crease oppCrease)
		{
			try
			{
				if(oppCrease == null)
					return -1;

				// Returns the first opposite purlin whose vertical range overlaps the band: the
				// band top lies inside the purlin, the band bottom lies inside it, or the band
				// encloses it, with touching ends counting. For example, a band of 2.55 to 2.75
				// and a purlin of 2.4 to 2.6 match on the bottom test.
				double topValue = mSupportHeight + mHeight;
				double botValue = mSupportHeight;

				// Look for opposite purlin overlapping the tie piece
				for (int i = 0; i < oppCrease.Purlins.Count; i++)
				{
					TemplatePurlin purlin = oppCrease.Purlins[i];

					double topPurlin = purlin.SuppHeight + purlin.Size.y;
					double botPurlin = purlin.SuppHeight;

					if ((topValue <= topPurlin && topValue >= botPurlin)
						|| ((botValue <= topPurlin && botValue >= botPurlin))
						|| ((topValue > topPurlin && botValue < botPurlin)))
					{
						return i;
					}
				}
			}
			catch(Exception ex)
			{
				Globals.ShowError(ex);
			}
			return -1;
		}

		/// <summary>
		/// Compute
		/// </summary>
		public void Compute()
		{
			// Derives SupportHeight from the purlin the piece sits on; free pieces and negative
			// indexes are left unchanged.
			CheckIfRidgeStrap();

			if(mLocation != eTiePieceLocation.eFree)
			{
				if(mPurlinIndex >= 0)
				{
					TemplatePurlin purlin = null;
					// A collar beam on a crease without purlins becomes a free piece, and the
					// method stops.
					if(mParentCrease.Purlins.Count <= 0 && mType == eTiePieceType.eCollarBeam)
					{
						mLocation = eTiePieceLocation.eFree;
						mPurlinIndex = -1;
						return;
					}

					switch(mType)
					{
					case eTiePieceType.eCollarBeam:
						purlin = mParentCrease.Purlins[mPurlinIndex];
						break;
					case eTiePieceType.eRidgeStraps:
						// Ridge straps use the section's ridge purlin and ignore PurlinIndex. For
						// a rotated-local ridge purlin, the strap sits RidgeOffset plus its own
						// height below the crease top cut point: top 5.0, offset 0.5 and height
						// 0.12 give 4.38.
						purlin = mParentCrease.ParentSection.RidgePurlin;
						if(purlin.LocationType == ePurlinLocationType.eRotatedLocal)
						{
							mSupportHeight = mParentCrease.GetTopCutPoint() - mRidgeOffset - mHeight;
							return;
						}
						break;
					}

					// ss is the purlin bottom, top its top, and mid the result for a between
					// location. Rotated-local purlins are projected with sin(pitch), and mid
					// centres the tie on that projected extent; for other purlins, mid is simply
					// the purlin bottom.
					double ss, width, top, mid;

					// Plumb purlins
					if(purlin.LocationType == ePurlinLocationType.eRotatedLocal)
					{
						ss = purlin.SuppHeight - purlin.Size.x * Util.Sin(mParentCrease.Pitch);
						width = purlin.Size.y * Util.Sin(mParentCrease.Pitch);
						top = purlin.SuppHeight + width;
						mid = ss + width * 0.5 - mHeight * 0.5;
					}
					else
					{
						ss = purlin.SuppHeight;
						width = purlin.Size.y;
						top = purlin.SuppHeight + width;
						mid = ss;
					}

					// Example with a non-rotated purlin at SuppHeight 2.4 and Size.y 0.2, a tie
					// height of 0.2 and a lap of 0.02: below gives 2.4 − 0.2 + 0.02 = 2.22, above
					// gives 2.6 − 0.02 = 2.58, and between gives 2.4.
					switch(mLocation)
					{
					case eTiePieceLocation.eBelow:
						mSupportHeight = ss - mHeight;
						mSupportHeight += mLapDepth;
						break;
					case eTiePieceLocation.eAbove:
						mSupportHeight = top;
						mSupportHeight -= mLapDepth;
						break;
					case eTiePieceLocation.eBetween:
						mSupportHeight = mid;
						break;
					}
				}
			}
		}

		/// <summary>
		/// Check if tie pieces overlay each over
		/// </summary>
		/// <param name="tp1">Tie piece 1</param>
		/// <param name="tp2">Tie piece 2</param>
		/// <returns>Returns true if overlayed</returns>
		public static bool IsOverlayed(TiePiece tp1, TiePiece tp2)
		{
			// Treats each piece as the range SupportHeight to SupportHeight+Height. Returns true
			// when tp1's lower end lies in tp2's range, its upper end does, or tp1 encloses tp2,
			// with touching ends counting; for example, 2.0–2.2 against 2.2–2.4 gives true.
			double top1 = tp1.SupportHeight;
			double bot1 = tp1.SupportHeight + tp1.Height;

			double top2 = tp2.SupportHeight;
			double bot2 = tp2.SupportHeight + tp2.Height;

			if(top1 >= top2)
				if(top1 <= bot2)
					return true;

			if(bot1 >= top2 && bot1 <= bot2)
				return true;

			if(bot1 >= bot2 && top1 <= top2)
				return true;

			return false;
		}

	#region Base Member Get and Set

		/// <summary>
		/// Replaces the crease that the geometry is built from; for ridge straps, Compute and
		/// CreateTiePiecePoly override it again.
		/// </summary>
		public Crease ParentCrease
		{
			get { return mParentCrease; }
			set { mParentCrease = value; }
		}

		/// <summary>
		/// Read-only; the type is fixed by the constructor, deserialization or CopyValues.
		/// </summary>
		public eTiePieceType Type
		{
			get { return mType; }
		}

		public eTiePieceAlignment Alignment
		{
			get { return mAlignment; }
			set { mAlignment = value; }
		}

		/// <summary>
		/// Setting Location does not recompute SupportHeight; Compute must run again.
		/// </summary>
		public eTiePieceLocation Location
		{
			get { return mLocation; }
			set { mLocation = value; }
		}

		public bool Create
		{
			get { return mCreate; }
			set { mCreate = value; }
		}

		public bool CreateDrillRafter
		{
			get { return mCreateDrillRafter; }
			set { mCreateDrillRafter = value; }
		}

		public bool CreateDrillPurlin
		{
			get { return mCreateDrillPurlin; }
			set { mCreateDrillPurlin = value; }
		}

		/// <summary>
		/// Compute may reset this to -1 when a collar beam has no purlins to sit on.
		/// </summary>
		public int PurlinIndex
		{
			get { return mPurlinIndex; }
			set { mPurlinIndex = value; }
		}

		public double Width
		{
			get { return mWidth; }
			set { mWidth = value; }
		}
		
		public double Height
		{
			get { return mHeight; }
			set { mHeight = value; }
		}

		public double LapDepth
		{
			get { return mLapDepth; }
			set { mLapDepth = value; }
		}

		/// <summary>
		/// Compute overwrites this value whenever the piece is bound to a purlin.
		/// </summary>
		public double SupportHeight
		{
			get { return mSupportHeight; }
			set { mSupportHeight = value; }
		}

		public double CutProjection
		{
			get { return mCutProjection; }
			set { mCutProjection = value; }
		}

		public double RidgeOffset
		{
			get { return mRidgeOffset; }
			set { mRidgeOffset = value; }
		}

		public double DrillDiameterRafter
		{
			get { return mDrillDiameterRafter; }
			set { mDrillDiameterRafter = value; }
		}

		public double DrillDiameterPurlin
		{
			get { return mDrillDiameterPurlin; }
			set { mDrillDiameterPurlin = value; }
		}

		/// <summary>
		/// Must hold a CyDialogPage with at least one page node when drills are created, or the
		/// drill methods fail.
		/// </summary>
		public object Tag
		{
			get { return mTag; }
			set { mTag = value; }
		}

	#endregion Base Member Get and Set
	
	}

#pragma warning restore 1591

}
