/*
 * Models one roof section as an ordered list of creases, the pitch segments from the wall up to
 * the ridge, whose heights and distances are worked out in a 2D section plane. Three parts hang on
 * the creases: a projection edge on the first crease, ridge straps on the last crease, and an
 * eaves cap on the section itself. Init binds these parts after the creases exist. CalcCreases
 * then walks the creases from the wall upward: each later crease is fitted against the one below
 * it, and that lower crease's width is written back. ComputeRidgePurlin places the ridge purlin
 * from the last crease and, when one is set, the opposite section's last crease.
 */
using System;
using System.Xml.Serialization;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyGUI.Base;
using Brivelin.AECPlus.Elements.Roof;

namespace Brivelin.AECPlus.BatiRoof
{
	/// <summary>
	/// Creases of this section are Crease objects, because NewCrease hands them out to base-class
	/// code that creates creases.
	/// </summary>
	[Serializable()]
	public class Section : RoofSection, ICloneable, ISerializable, ICyDialogDefaultsProvider
	{
		#region Fields
		#region private
		/// <summary>
		/// Key passed to the parent roof's FindRoofSection in AddDormer and
		/// CreateClonedSectionWithOneSectionRoof; it is Guid.Empty until a constructor, a copy or
		/// deserialization sets it.
		/// </summary>
		private Guid mBaseObjectReference = Guid.Empty;
		/// <summary>
		/// Not serialized; after deserialization it is rebuilt on first access of EavesCapCrease,
		/// or by Init.
		/// </summary>
		private EavesCap mEavesCap = null;
		/// <summary>
		/// Bound to the first crease; serialized under the key "edge".
		/// </summary>
		private ProjectionEdge mEdge = null;
		/// <summary>
		/// Bound to the last crease; serialized under the key "ridgestraps".
		/// </summary>
		private TiePiece mRidgeStraps = null;
		/// <summary>private bool mMirroring - if the opposite Section up and the Section on which one mirrors are same or not.
		/// Written in the initialized object.</summary>
		private bool mMirroring = false;
		/// <summary>private object mTag - Section Tag (object).</summary>
		private object mTag = null;
		/// <summary>private double mDrawOffset - Variable for the beginning point in the roof plan.
		/// Value begins with the first Section.</summary>
		private double mDrawOffset = 0d;
		#endregion
		#endregion
		#region Construction
        /// <summary>
        /// Whatever creases the base constructor built are dropped, so a new section starts with
        /// exactly one Crease.
        /// </summary>
        public Section(Line3 refLine, bool mirroring)
			: base(refLine)
		{
			roofCreases.Clear();
			roofCreases.Add(NewCrease());
			mMirroring = mirroring;
		}

		/// <summary>
		/// Rebuilds the crease list as Crease objects copied from the source section's creases; rc
		/// holds the list RoofCreases returned before the field is replaced.
		/// </summary>
		public Section(RoofSection source, Guid baseObjectReference)
			: base(source)
		{
			RoofCreaseList rc = RoofCreases;
			roofCreases = new RoofCreaseList();
			foreach (RoofCrease cc in rc)
			{
				Crease crease = new Crease(this);
				crease.CopyValuesFrom(cc);
				crease.Overhang = cc.Overhang;
				// The eaves height is derived again from the copied height instead of being taken
				// over from the source crease.
				crease.EavesHeight = crease.GetEavesHeight(crease.Height);
				int hr = roofCreases.Add(crease);
			}
			// SetParents indexes roofCreases[0], so the source must supply at least one crease.
			SetParents();
			mBaseObjectReference = baseObjectReference;
		}

		/// <summary>
		/// Base copy first, then the edge, straps and cap are cloned and bound to this section's
		/// own creases.
		/// </summary>
		public Section(Section source)
			: base(source)
		{
			CopyValuesFrom(source);
			SetParents();
		}
		#endregion

		#region Serialization
		/// <summary>
		/// Reads only the three keys written by GetObjectData; the eaves cap, mirroring, tag and
		/// draw offset keep their field defaults. Init binds the edge and straps to the creases
		/// again.
		/// </summary>
		protected Section(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			mEdge=(ProjectionEdge)info.GetValue("edge",typeof(ProjectionEdge));
			mRidgeStraps=(TiePiece)info.GetValue("ridgestraps",typeof(TiePiece));
			mBaseObjectReference = (Guid)info.GetValue("base_object_reference", typeof(Guid));
		}

		/// <summary>
		/// Key names must match those read in the deserialization constructor.
		/// </summary>
		public override void GetObjectData(SerializationInfo info,StreamingContext context)
		{
			base.GetObjectData(info,context);
			info.AddValue("edge",mEdge);
			info.AddValue("ridgestraps",mRidgeStraps);
			info.AddValue("base_object_reference", mBaseObjectReference);
		}
		#endregion

		#region Methods RoofSection
		/// <summary>
		/// Each crease made here has this section as its parent.
		/// </summary>
		public override RoofCrease NewCrease()
		{
			return new Crease(this);
		}

		/// <summary>
		/// Needs at least one crease, since RoofCreases[0] is indexed. Parts that already exist are
		/// re-initialized rather than replaced, so their settings survive.
		/// </summary>
		public void Init()
		{
			if (mEdge == null)
				mEdge = new ProjectionEdge(RoofCreases[0] as Crease);
			else
				mEdge.Init(RoofCreases[0] as Crease);
			if (mRidgeStraps == null)
				mRidgeStraps = new TiePiece(LastCrease, eTiePieceType.eRidgeStraps);
			else
				mRidgeStraps.Init(LastCrease);
			if (mEavesCap == null)
				mEavesCap = new EavesCap(this);
			else
				mEavesCap.Init(this);
		}

		/// <summary>
		/// The opposite section must be assigned before Init runs, because the tie-piece check
		/// below and the ridge calculations read it.
		/// </summary>
		public void Init(Section oppositeSection)
		{
			OppoSection = oppositeSection;

			// When not mirroring, for every tie piece of this section, the first tie piece on each
			// opposite crease that overlays it is removed, so the shared piece stays only on this
			// side.
			if (!mMirroring)
			{
				if (OppoSection != null)
				{
					foreach (Crease d in RoofCreases)
					{
						foreach (TiePiece t in d.TiePieces)
						{
							foreach (Crease c in OppoSection.RoofCreases)
							{
								foreach (TiePiece opppoTiePiece in c.TiePieces)
								{
									if (TiePiece.IsOverlayed(t, opppoTiePiece))
									{
										c.TiePieces.Remove(opppoTiePiece);
										// Leaves the enumeration right after Remove instead of
										// continuing over the changed collection; at most one
										// piece per opposite crease is removed for each of this
										// section's tie pieces.
										break;
									}
								}
							}
						}
					}
				}
			}
			Init();
		}
		#endregion

		#region Methods RoofSection (overloaded)
		/// <summary>
		/// Builds a new roof that holds only a clone of this section's element and returns that
		/// clone's section data. It returns null when there is no parent roof, or when anything
		/// throws; the exception is logged.
		/// </summary>
		public override RoofSection CreateClonedSectionWithOneSectionRoof()
		{
			try
			{
				BaseRoofShape pRoof = this.ParentObject as BaseRoofShape;
				if (pRoof == null)
					return null;

				RoofStyleProperties roofStyleProperties = null;
				if (pRoof != null)
				{
					RoofStyleProperties roofStyleProperty = pRoof.Properties[0] as RoofStyleProperties;
					if (roofStyleProperty != null)
					{
						roofStyleProperties = roofStyleProperty.Clone() as RoofStyleProperties;
						// The copied style properties must not still list the source roof's
						// sections.
						roofStyleProperties.RoofSections.Clear();
					}
				}
				// Falls back to fresh properties when the parent's first property entry is not a
				// RoofStyleProperties.
				if (roofStyleProperties == null)
					roofStyleProperties = new RoofStyleProperties();

				// Create a new roof
				BaseRoofShape newRoof = pRoof.NewRoof(null, false) as BaseRoofShape;
				int hR = newRoof.Properties.Add(roofStyleProperties);

				newRoof.Document = pRoof.Document;
				// If no section matches BaseObjectReference, calling CloneWithChildren on null
				// throws, and the catch returns null.
				BaseRoofSection section = pRoof.FindRoofSection(this.BaseObjectReference).CloneWithChildren(null, true, typeof(AECPlus.Elements.Roof.BaseRoofSurface)) as BaseRoofSection;
				newRoof.AddChildElement(section, false);
				// The returned data points at the new roof, not at the source roof.
				section.SectionProperties.Data.ParentObject = newRoof;
				return section.SectionProperties.Data;
			}
			catch (Exception ex)
			{
				Brivelin.PrilaZo.Logging.Log(null, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Binds the first crease, the inferior purlin and both jamb props to the first crease. A
		/// non-hip first crease is reset to the wall height, and the first crease starts at
		/// distance 0, at the origin of the section plane.
		/// </summary>
		public override void SetParents()
		{
			roofCreases[0].ParentSection = this;
			InferiorPurlin.ParentCrease = roofCreases[0];
			JampSillProps.ParentCrease = roofCreases[0];
			JampPurlProps.ParentCrease = roofCreases[0];
			Crease c;
			if ((c = roofCreases[0] as Crease) != null)
			{
				if (c.Typ != eCreaseTyp.Hipp)
					c.Height = c.GetHeightAboutWall();
				c.LayerDistance = 0;
				c.LayerHeight = c.Height;
			}
			base.SetParents();
		}

        /// <summary>
        /// Adds the dormer to the parent roof's section element found by BaseObjectReference. A
        /// missing parent roof or section is logged, not thrown.
        /// </summary>
        public override void AddDormer(BaseDormer dormer)
        {
            try
            {
                int rh = (ParentObject as BaseRoofShape).FindRoofSection(mBaseObjectReference).AddChildElement(dormer, false);
            }
            catch (Exception ex)
            {
                Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
            }
        }

        /// <summary>
        /// Each crease's eaves height is recomputed from its own current height.
        /// </summary>
        public override void InitCreasesOfSection()
		{
			foreach (Crease crease in RoofCreases)
			{
				crease.EavesHeight = crease.GetEavesHeightRefHeight(crease.Height);
			}
		}
		#endregion

		#region Methodes not overloaded
		/// <summary>
		/// Kill the purlins if it is running in to the eavesheight or the rafterheight.
		/// </summary>
		internal void KillOverlayPurlins()
		{
			// Purlins are collected in toRemove and removed only after the scan, so crease.Purlins
			// is not changed while it is enumerated.
			foreach (Crease crease in RoofCreases)
			{
				TemplatePurlinCollection toRemove = new TemplatePurlinCollection();
				foreach (TemplatePurlin t in crease.Purlins)
				{
					// Creases with a section height of 0.00001 or less keep all their purlins.
					// Example: Height 3, SectionHeight 2, EavesHeight 2.5 gives lastPos 5. A
					// purlin at 4.8 with Size.y 0.3 (top at 5.1) is removed, and so is one at 2.0
					// (top at 2.3, below 2.5).
					if (crease.SectionHeight > 0.00001)
					{
						double lastPos = crease.Height + crease.SectionHeight;
						if (t.SuppHeight + t.Size.y > lastPos || t.SuppHeight + t.Size.y < crease.EavesHeight)
							toRemove.Add(t);
					}
				}
				foreach (TemplatePurlin t in toRemove)
				{
					crease.Purlins.Remove(t);
				}
			}
		}

        /// <summary>Find the crease whose rafter line intersects the given line.</summary>
        public Crease GetIntersectionPoint(Line2 topLine, Vector2 interPt)
		{
			// Creases are tried in order and the intersection point is written into interPt. The
			// last crease is accepted for any hit, even one beyond the segment ends; earlier
			// creases need a hit inside both lines.
			foreach (Crease L in roofCreases)
			{
				Line2 Lm = L.GetRafterLine();
				Line2.IntersectLineResult r = Lm.IntersectLine(topLine, interPt);
				if (r != Line2.IntersectLineResult.None)
				{
					if (L.Equals(LastCrease))
						return L;
					if (r == Line2.IntersectLineResult.InsideBoth || r == Line2.IntersectLineResult.None)
						return L;
				}
			}
			// Null for an empty crease list or when no crease qualifies.
			return null;
		}

		/// <summary>Recalculation of the parameters of the first crease.</summary>
		private void CalcFirstCrease(Crease crease)
		{
			// When the section width is fixed, a non-verge first crease with a near-zero width
			// gets width 1, so it still has an extent.
			if (!(crease.ParentSection as Section).AutoSectionWidth)
			{
				if (!crease.IsVerge)
					if (Util.Abs(crease.SectionWidth) < 0.00001)
						crease.SectionWidth = 1;
			}
			// The first crease sits at distance 0 at the wall height, and its eaves height follows
			// from that layer height.
			crease.LayerDistance = 0;
			crease.LayerHeight = crease.GetHeightAboutWall();
			crease.Height = crease.LayerHeight;
			crease.EavesHeight = crease.GetEavesHeight(crease.LayerHeight);
		}
        /// <summary>
        /// Fits once, then checks whether the lower crease point lies at or above the upper one.
        /// Example: p1.y 4.0 and p2.y 3.95 give h = 4.0 - 3.95 + 0.1 = 0.15, which is added to both
        /// of the upper crease's heights before a second fit. The second fit's width is returned.
        /// </summary>
        private double FitCrease(Crease lower, Crease upper)
		{
            double returnvalue = FitCrease(lower, upper, true);
            Vector2 p1 = lower.GetCreasePos();
            Vector2 p2 = upper.GetCreasePos();
			if (p1.y > p2.y - 0.0001)
			{
				// Raise the upper crease until the rafters do not cut the other
                double h = p1.y - p2.y + 0.1;
                upper.LayerHeight += h;
                upper.EavesHeight += h;
                returnvalue = FitCrease(lower, upper, false);
			}

            return returnvalue;
		}

        /// <summary>
        /// Returns the width of the lower crease, or 1.0 when an intersection fails. The branch for
        /// a flatter or equal upper pitch only sets the upper crease's layer values and returns
        /// 1.0; CalcCrease recomputes the width when the previous pitch is larger.
        /// </summary>
        private double FitCrease(Crease lower, Crease upper, bool firstPass)
		{
			double result = 1.0;
			if (lower.Pitch < upper.Pitch)
			{
                // e1 is where the lower crease line reaches the upper eaves height. ptt is e1
                // moved back by the upper overhang, and l2 is the upper rafter line through ptt.
                Line2 LLine = new Line2(lower.GetCreaseLine(eDirectionLineRefPoint.eWallPoint, false));

                Line2 lm = new Line2(0, upper.EavesHeight, 1, upper.EavesHeight);
				Vector2 e1 = new Vector2();
                Vector2 pt = new Vector2();
                Vector2 v = new Vector2();
                if (LLine.IntersectLine(lm, e1) != Line2.IntersectLineResult.None)
                {
					Vector2 ptt = new Vector2(e1.x - upper.Overhang, e1.y);
					Vector2 v2 = new Vector2(Util.Cos(upper.Pitch), Util.Sin(upper.Pitch));
					Line2 l2 = new Line2(ptt, ptt + v2);
					// pt lies on the vertical through e1, so pt.x equals e1.x. Example: e1 (2,3),
					// overhang 0.5 and pitch 45° give ptt (1.5,3). l2 meets x = 0 at y 1.5, so
					// LayerHeight is 1.5, LayerDistance is 2, and the result is 2 -
					// lower.LayerDistance.
					Line2 l4 = new Line2(e1, new Vector2(e1.x, e1.y + 1.0));

                    if (l2.IntersectLine(l4, pt) != Line2.IntersectLineResult.None)
                    {
                        Line2 n = new Line2(0,0, 0, 1);
                        if (l2.IntersectLine(n, v) != Line2.IntersectLineResult.None)
                        {
                            upper.LayerHeight = v.y;
                        }

                        upper.LayerDistance = pt.x;
                        result = pt.x - lower.LayerDistance;
                    }

				}
			}
            else
            {
                Line2 LLine = new Line2(lower.GetCreaseLine(eDirectionLineRefPoint.eWallPoint, false));

                Line2 lm = new Line2(0, upper.EavesHeight, 1, upper.EavesHeight);
				Vector2 e1 = new Vector2();
                Vector2 pt = new Vector2();
                Vector2 v = new Vector2();
                if (LLine.IntersectLine(lm, e1) != Line2.IntersectLineResult.None)
                {
					Vector2 ptt = new Vector2(e1.x - upper.Overhang, e1.y);
					Vector2 v2 = new Vector2(Util.Cos(upper.Pitch), Util.Sin(upper.Pitch));
					Line2 l2 = new Line2(ptt, ptt + v2);
                    // Here pt is where the upper rafter line crosses the lower crease line.
                    if (LLine.IntersectLine(l2, pt) != Line2.IntersectLineResult.None)
                    {
						Vector2 ptp = new Vector2(e1) ;

	                      // ptp starts at the foot of the perpendicular from e1 onto ptt-pt and is
	                      // moved toward e1 by the factor 1 - overhang/len2. When len2 is about 0
	                      // the factor stays 1, and ptp lands on e1.
	                      if ((ptt.GetDistanceTo(pt)) > 0.0001)
                        {
                            Line2 m = new Line2(ptt, pt);
							ptp = new Vector2(m.PerpendicularPoint(e1));
							// Vector out of the lower crease
							Vector2 v1 = new Vector2(e1 - ptp);
							double len2 = m.Length * v2.x;
							double mult = 1;
							if (Util.Abs(len2) > 0.00001)
								mult = 1.0 - upper.Overhang / len2;
							ptp = new Vector2(ptp + v1 * mult);
                        }

                        // The upper layer height is taken where the shifted rafter line crosses x
                        // = 0, and the layer distance where it crosses the lower crease line. Both
                        // are set only if both intersections exist.
                        Line2 n = new Line2(ptp, ptp + v2);
						Line2 l1 = new Line2(0,0, 0, 1);
                        Vector2 pt2 = new Vector2();
                        if (n.IntersectLine(l1, v) != Line2.IntersectLineResult.None && n.IntersectLine(LLine, pt2) != Line2.IntersectLineResult.None)
                        {
                            upper.LayerHeight = v.y;
							upper.LayerDistance = pt2.x;
                        }

                    }

                }

            }
			return result;
		}


		/// <summary>Recalculation of the parameters dependent on the crease widths.
		/// The crease is called with the index in roofCreases.
		/// </summary>
		private void CalcCrease(int index, Crease crease)
		{
			// index must be at least 1 because the previous crease is read; r defaults to 1 when
			// no case below sets it.
			double r=1;
			Crease previous = roofCreases[index - 1] as Crease;
			// For a verge, the horizontal at the crease's eaves height meets x = 0 at that same
			// height, so LayerHeight becomes EavesHeight once the intersections succeed.
			if (crease.IsVerge)
			{
				// This is the point, which is cut from the previous crease in section plan 
				Line2 L1 = new Line2(previous.GetCreaseLine(eDirectionLineRefPoint.eWallPoint, false));
				Line2 L2 = new Line2(0, crease.EavesHeight, 100, crease.EavesHeight);
				Vector2 e1 = new Vector2();
                Vector2 e2 = new Vector2();
				Vector2 e3 = new Vector2();
				if (L1.IntersectLine(L2, e1) != Line2.IntersectLineResult.None)
				{
					Vector2 ptt = new Vector2(e1.x - crease.Overhang, e1.y);
					Vector2 v2 = new Vector2(0, 100);
					Line2 l2 = new Line2(ptt, ptt + v2);
					if (L1.IntersectLine(l2, e2) != Line2.IntersectLineResult.None)
					{
						Line2 l1 = new Line2(0,0, 0, 100);
                        if (L2.IntersectLine(l1, e3) != Line2.IntersectLineResult.None)
                        {
                            crease.LayerHeight = e3.y;
                        }
					}
				}
			}
			else
			{
				// With a garret purlin, the layer height comes from the wall height; the width is
				// then set by the intersection branch below.
				if (crease.WithGarretRoofPurlin && previous.IsPurlinGarret)
				{
                    crease.LayerHeight = crease.GetHeightAboutWall();
                }
                else
                    r = FitCrease(previous, crease);
			}
			if (crease.IsVerge)
			{	
				// Example: eaves heights 4 and 3, previous pitch 45° and previous overhang 0.3
				// give r = 1/1 - 0.3 = 0.7, and the layer distance is 0.7 plus the previous
				// distance.
				r = (crease.EavesHeight - previous.EavesHeight) / Util.Tan(previous.Pitch) - previous.Overhang;
				crease.LayerDistance  = r + previous.LayerDistance;
			}
			else if  ( crease.WithGarretRoofPurlin || previous.Pitch > crease.Pitch)
			{
				// This is the point, which is cut from the previous crease in section plan 
				Line2 L1 = new Line2(crease.GetCreaseLine(eDirectionLineRefPoint.eWallPoint, false));
				Line2 L2 = new Line2(previous.GetCreaseLine(eDirectionLineRefPoint.eWallPoint, false));
				Vector2 e1 = new Vector2();
				if (L1.IntersectLine(L2, e1) != Line2.IntersectLineResult.None)
				{
					crease.LayerDistance = e1.x;
					r = e1.x - previous.LayerDistance;
				}
			}
			// The previous crease's width is only known now; a verge keeps its width, and
			// otherwise its height and battens are recomputed.
			if (!previous.IsVerge)
			{
				previous.SectionWidth = r;
				previous.ComputeHeight();
				bool done = previous.Battens.Compute();
			}
		}

		#region Implementation RoofSection
		/// <summary>
		/// Order matters: each crease reads the previous crease's finished layer values and sets
		/// its width, so this loop never writes the last crease's width. An exception is shown and
		/// stops the loop, leaving later creases uncomputed.
		/// </summary>
		public override void CalcCreases()
		{
			try
			{
				for (int i = 0; i < RoofCreases.Count; i++)
				{
					Crease crease = RoofCreases[i] as Crease;
					if (i == 0)
					{
						CalcFirstCrease(crease);
                    }
					else
						CalcCrease(i, crease);
					crease.ComputeCentrePurlins();
					crease.ComputeTiePieces();
					if (crease.Battens.CreateBattens)
					{
						bool done = crease.Battens.Compute();
					}
				}
            }
            catch (Exception e)
            {
                Globals.ShowError(e);
            }
        }
        #endregion

        /// <summary>
        /// Uses the last crease even though it is named firstCrease. Without an opposite section it
        /// returns false; with setStandards it first places the purlin under the top of the last
        /// crease, at the end of its width.
        /// </summary>
        public bool ComputeRidgePurlin(bool setStandards)
		{
            try
            {
                Crease firstCrease = LastCrease;
                Crease oppCrease=null;
                if (OppoSection == null)
                {
                    if (setStandards)
                    {
                        base.RidgePurlin.SuppHeight = LastCrease.LayerHeight + LastCrease.SectionHeight - base.RidgePurlin.Size.y - LastCrease.GetVertWood(base.RidgePurlin.PlumbDis);
                        base.RidgePurlin.GroundDist = LastCrease.LayerDistance + LastCrease.SectionWidth;
                        return false;
                    }
                    else
                        return false;
                }
                oppCrease = OppoSection.LastCrease;
                TemplatePurlin rp = RidgePurlin;
                if (rp.LocationType == ePurlinLocationType.eVertical)
                {
                    // A vertically placed purlin aligned to the middle is centred on the end of
                    // the last crease.
                    if (rp.Alignment == ePurlinAlignment.eMiddle)
                    {
                        rp.GroundDist = firstCrease.LayerDistance + firstCrease.SectionWidth - rp.Size.x / 2;
                        firstCrease.GetSuppHeight(rp);
                        return true;
                    }
                    double f_pitch = firstCrease.Pitch;
                    double s_pitch = oppCrease.Pitch;
                    // startp is the apex of two rafter lines rising from the two edges of the
                    // purlin width; it sets the offset subtracted from the real crossing below.
                    Line2 Line1 = new Line2(0, 0, 10 * Util.Cos(f_pitch), 10 * Util.Sin(f_pitch));
                    Line2 Line2 = new Line2(rp.Size.x, 0, rp.Size.x - 10 * Util.Cos(s_pitch), 10 * Util.Sin(s_pitch));
                    Vector2 startp = new Vector2();
                    if (Line1.IntersectLine(Line2, startp) == Line2.IntersectLineResult.None)
                    {
                        return false;
                    }
                    // The lines are rebuilt at the real underside heights, from x = 0 and x =
                    // CeilingWidth. Their crossing minus the apex offset gives the ground
                    // distance.
                    Line1.p1.y = firstCrease.LayerHeight - firstCrease.GetVertWood(rp.PlumbDis);
                    Line1.p1.x = 0;
                    Line1.p2.x = Line1.p1.x + 100 * Util.Cos(f_pitch);
                    Line1.p2.y = Line1.p1.y + 100 * Util.Sin(f_pitch);
                    double sectionheight = firstCrease.Rafter.Height - rp.PlumbDis;
                    Line2.p1.y = oppCrease.LayerHeight - oppCrease.GetVertWood(oppCrease.Rafter.Height - sectionheight);
                    Line2.p1.x = CeilingWidth;
                    Line2.p2.x = Line2.p1.x - 100 * Util.Cos(s_pitch);
                    Line2.p2.y = Line2.p1.y + 100 * Util.Sin(s_pitch);
                    Vector2 retPt = new Vector2();
                    Line2.IntersectLineResult stat = Line1.IntersectLine(Line2, retPt);
                    rp.GroundDist = retPt.x - startp.x;
                    firstCrease.GetSuppHeight(rp);
                }
                else
                {
                    double f_pitch = firstCrease.Pitch;
                    double s_pitch = oppCrease.Pitch;
                    Line2 Line1 = new Line2();
                    Line2 Line2 = new Line2();
                    Vector2 s1 = new Vector2();
                    Vector2 s2 = new Vector2();
                    // Not vertical: s1 is where the two rafter undersides cross. s2 is the same
                    // crossing with this side shifted parallel by the purlin width, then moved
                    // back across the rafter.
                    Line1.p1.y = firstCrease.GetHeightAboutWall() - firstCrease.GetVertWood(firstCrease.Rafter.Height);
                    Line1.p1.x = 0;
                    Line1.p2.x = Line1.p1.x + 1 * Util.Cos(f_pitch);
                    Line1.p2.y = Line1.p1.y + 1 * Util.Sin(f_pitch);
                    Line2.p1.y = oppCrease.GetHeightAboutWall() - oppCrease.GetVertWood(oppCrease.Rafter.Height);
                    Line2.p1.x = CeilingWidth;
                    Line2.p2.x = Line2.p1.x - 1 * Util.Cos(s_pitch);
                    Line2.p2.y = Line2.p1.y + 1 * Util.Sin(s_pitch);
                    Line2.IntersectLineResult stat2 = Line1.IntersectLine(Line2, s1);
                    Line1 = Line1.CreateParallel(rp.Size.x);
                    Line1.IntersectLine(Line2, s2);
                    s2.x -= rp.Size.x * Util.Sin(f_pitch);
                    s2.y += rp.Size.x * Util.Cos(f_pitch);
                    // A positive build-out pulls the purlin further toward the wall;
                    // ComputeRidgeSupportHeight then sets SuppHeight from the new ground distance.
                    double buildout = s1.x - s2.x;
                    double f1 = Util.Cos(f_pitch);
                    rp.GroundDist = s1.x - rp.Size.y * f1;
                    if (buildout > 0.00001)
                        rp.GroundDist -= buildout;
                    ComputeRidgeSupportHeight();

                }
                return true;
            }
            catch (Exception ex)
            {
                Globals.ShowError(ex);
                return false;
            }
        }
        /// <summary>
        /// Returns 0 without creases and the eaves height for a verge. Example: wall height 2.5,
        /// distance 3, width 2 and pitch 30° give 2.5 + 5 * tan 30° ≈ 5.39.
        /// </summary>
        public double GetRidgeHeight()
        {
            Crease firstCrease = LastCrease;
            if (firstCrease == null)
                return 0;
            if (firstCrease.IsVerge)
                return firstCrease.EavesHeight;
            double gr_dist = firstCrease.LayerDistance;
            double width = firstCrease.SectionWidth;
            return firstCrease.GetHeightAboutWall() + (gr_dist + width) * Util.Tan(firstCrease.Pitch);
        }

		/// <summary>
		/// This section must already have creases: the cloned parts are bound to its own first and
		/// last crease, not the source's. The tag is assigned by reference and the draw offset is
		/// not copied.
		/// </summary>
		public void CopyValuesFrom(Section source)
		{
			base.CopyValuesFrom(source);
			mMirroring = source.mMirroring;
			if (source.Edge == null)
				mEdge = new ProjectionEdge(roofCreases[0] as Crease);
			else
			{
				mEdge = source.mEdge.Clone() as ProjectionEdge;
				mEdge.ParentCrease = roofCreases[0] as Crease;
			}
			if (source.mRidgeStraps == null)
				mRidgeStraps = new TiePiece(LastCrease, eTiePieceType.eRidgeStraps);
			else
			{
				mRidgeStraps = source.mRidgeStraps.Clone() as TiePiece;
				mRidgeStraps.ParentCrease = LastCrease;
			}
			if (source.mEavesCap == null)
				mEavesCap = new EavesCap(this);
			else
			{
				mEavesCap = source.mEavesCap.Clone() as EavesCap;
				mEavesCap.ParentSection = this;
			}
			mTag = source.mTag;
			mBaseObjectReference = source.mBaseObjectReference;
		}

        /// <summary>
        /// Same part copy as CopyValuesFrom but without the base copy, so the crease list and base
        /// values stay as they are.
        /// </summary>
        public void CopyValues(Section source)
        {
            mMirroring = source.mMirroring;
			if (source.Edge == null)
				mEdge = new ProjectionEdge(roofCreases[0] as Crease);
			else
			{
				mEdge = source.mEdge.Clone() as ProjectionEdge;
				mEdge.ParentCrease = roofCreases[0] as Crease;
			}
			if (source.mRidgeStraps == null)
				mRidgeStraps = new TiePiece(LastCrease, eTiePieceType.eRidgeStraps);
			else
			{
				mRidgeStraps = source.mRidgeStraps.Clone() as TiePiece;
				mRidgeStraps.ParentCrease = LastCrease;
			}
			if (source.mEavesCap == null)
				mEavesCap = new EavesCap(this);
			else
			{
				mEavesCap = source.mEavesCap.Clone() as EavesCap;
				mEavesCap.ParentSection = this;
			}
			mTag = source.mTag;
			mBaseObjectReference = source.mBaseObjectReference;
        }

        /// <summary>
        /// Points the section's parts at its creases again after the creases were calculated: the
        /// projection edge at the first crease, the ridge straps at the last, the eaves cap at
        /// this section. A section without creases is left as it is.
        /// </summary>
        public void UpdateCreaseReferences()
        {
            if (roofCreases.Count == 0)
                return;
            Edge.ParentCrease = roofCreases[0] as Crease;
            RidgeStraps.ParentCrease = LastCrease;
            EavesCapCrease.ParentSection = this;
        }

        /// <summary>
        /// destination is expected to be a Section; otherwise the cast gives null.
        /// </summary>
        public override void CopyValuesTo(RoofSection destination)
        {
            Section target = destination as Section;
            base.CopyValuesTo(target);
            target.CopyValuesFrom(this);
        }

        /// <summary>
        /// A vertical ridge purlin only returns the wall height and leaves SuppHeight alone.
        /// Otherwise, example: GroundDist 4, pitch 45°, wall height 2.8 and vertical wood 0.25 give
        /// 6.55, which is stored and returned. Near-vertical pitches and exceptions return 0.
        /// </summary>
        public double ComputeRidgeSupportHeight()
		{
			try
			{
                Crease lastCrease = LastCrease;
				TemplatePurlin rp = RidgePurlin;
                double pitchRad = lastCrease.Pitch;
                if (rp.LocationType == ePurlinLocationType.eVertical)
                {
                    return lastCrease.GetHeightAboutWall();
                }
                if (Util.Abs(Util.Cos(pitchRad)) < 0.00001)
                {
                    return 0;
                }
                double suppHeight = rp.GroundDist * Util.Tan(pitchRad) + lastCrease.GetHeightAboutWall() - lastCrease.GetVertWood(lastCrease.Rafter.Height);
                rp.SuppHeight = suppHeight;
                return suppHeight;
			}
			catch (Exception ex)
			{
				Globals.ShowError(ex);
				return 0;
			}
        }
		/// <summary>
		/// Lowers each non-verge crease by delta, through its inferior purlin's support height or,
		/// without one, its eaves height; a negative delta raises it. Verge creases stay unchanged.
		/// </summary>
		public void MoveCompleteSupportHeights(double delta)
		{
			foreach (Crease L in roofCreases)
			{
				if (!L.IsVerge)
				{
					if (L.InfPurlin != null)
						L.InfPurlin.SuppHeight -= delta;
					else
						L.EavesHeight -= delta;
				}
			}
		}

        #region Public Properties
		public Guid BaseObjectReference
		{
			get
			{
				return this.mBaseObjectReference;
			}
			set
			{
				this.mBaseObjectReference = value;
			}
		}
		/// <summary>Access to the opposite Section.</summary>
		public Section OppoSection
		{
			get
			{
				return this.OppositeSection as Section;
			}
			set
			{
				OppositeSection = value;
			}
		}
		/// <summary>
		/// With an opposite section, this is the 3D distance from the opposite reference edge's
		/// start to its perpendicular foot on this section's reference line. Without one, it is the
		/// sum of the crease widths.
		/// </summary>
		public double CeilingWidth
		{
			get
			{
                if (OppoSection != null)
                {
                    Vector3 p = Line3.PerpendicularPoint(ReferenceEdge.p1, ReferenceEdge.p2, OppoSection.ReferenceEdge.p1);
                    return OppoSection.ReferenceEdge.p1.GetDistanceTo(p);
                }
                else
                {
                    double width = 0;
                    foreach (Crease L in roofCreases)
                    {
                        width += L.SectionWidth;
                    }
                    return width;
                }
			}
		}

		public bool Mirroring
		{
			get{return mMirroring;}
			set{mMirroring = value;}
		}
		/// <summary>
		/// Example: CeilingWidth 10 and DrawOffset 3 give 7 when mirroring and 3 otherwise.
		/// </summary>
		public double MirrorPosition
		{
			get
			{
				if (mMirroring)
					return CeilingWidth - mDrawOffset;
				else
					return mDrawOffset;
			}
		}
		/// <summary>
		/// Created without a crease on demand; Init or UpdateCreaseReferences binds it later.
		/// </summary>
		public ProjectionEdge Edge
		{
			get
			{
				if (mEdge == null)
					mEdge = new ProjectionEdge((Crease)null);
				return mEdge;
			}
			set{mEdge = value;}
		}
		public EavesCap EavesCapCrease
		{
			get
			{
				if (mEavesCap == null)
					mEavesCap = new EavesCap(this);
				return mEavesCap;
			}
			set{mEavesCap = value;}
		}
		/// <summary>
		/// Created without a crease on demand, like Edge.
		/// </summary>
		public TiePiece RidgeStraps
		{
			get 
			{
				if (mRidgeStraps == null)
					mRidgeStraps = new TiePiece(null, eTiePieceType.eRidgeStraps);
				return mRidgeStraps;
			}
			set
			{
				mRidgeStraps = value;
			}
		}

		/// <summary>
		/// Null for an empty list, or when the last entry is not a Crease.
		/// </summary>
		public Crease LastCrease
		{
			get
			{
				try
				{
					if (roofCreases.Count == 0)
						return null;
					return roofCreases[roofCreases.Count - 1] as Crease;
				}
				catch (Exception ex)
				{
					Globals.ShowError(ex);
				}
				return null;
			}
		}
		public double SectionWidth
		{
			get
			{
				double width = 0;
				foreach (Crease crease in roofCreases)
				{
					width += crease.SectionWidth;
				}
				return width;
			}
		}
		/// <summary>
		/// True when the last crease's FixWidth is below 0.001, and also when there is no last
		/// crease, since that access throws.
		/// </summary>
		public bool AutoSectionWidth
		{
			get
			{
				try
				{
					return LastCrease.FixWidth < 0.001;
				}
				catch
				{
					return true;
				}
			}
		}
		/// <summary>Beginning point in the roof plan.
		/// Value begins with the first Section.</summary>
		public double DrawOffset
		{
			get { return mDrawOffset; }
			set { mDrawOffset = value; }
		}

		/// <summary>Section Tag (object).</summary>
		public object Tag
		{
			get { return mTag; }
			set { mTag = value; }
		}
        #endregion

        #region implementation ICloneable
        public override object Clone()
		{
			return (object)((Section)new Section(this));
		}
		#endregion

		#region ICyDialogDefaultsProvider Member
		/// <summary>
		/// Parts read their defaults only when a config category is given; the getters create
		/// missing parts first. The results are ignored and true is returned.
		/// </summary>
		public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool done = base.ReadDefaults(eventArgs);
			if (eventArgs.ConfigCategory != null)
			{
				bool hEdge = this.Edge.ReadDefaults(eventArgs);
				bool hRS = this.RidgeStraps.ReadDefaults(eventArgs);
                bool hec = this.EavesCapCrease.ReadDefaults(eventArgs);
			}
			return true;
		}

		/// <summary>
		/// Mirrors ReadDefaults: parts write only with a config category, and true is always
		/// returned.
		/// </summary>
		public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool done = base.WriteDefaults(eventArgs);
			if (eventArgs.ConfigCategory != null)
			{
				bool hEdge = this.Edge.WriteDefaults(eventArgs);
				bool hRS = this.RidgeStraps.WriteDefaults(eventArgs);
                bool hec = this.EavesCapCrease.WriteDefaults(eventArgs);
			}
			return true;
		}
		#endregion
		#endregion
	}
}
