/*
 * Builds the default front, left and right roof sections of a dormer for several shapes and passes
 * them on to the roof style. Each subclass's CreateSections fills the protected section fields
 * with fixed reference edges and crease settings, then calls InitSections. FillTemplateSections,
 * CreateWallInfos and InitSections all read those fields, so they only work after CreateSections
 * has run. AddSectionsToStyle turns the properties' RoofSections into C1DormerSection objects,
 * picking wall thickness by list index. RaiseAboveParent lifts every section above the parent
 * roof, and the wall-line getters return cloned reference edges, the side ones trimmed at a top
 * plane.
 */
using System;
using Brivelin.CyAEC.Elements.Layer;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using GarmeZo;

namespace Brivelin.CyAEC.Elements.Roof
{
	/// <summary>
	/// Base class for the default roof sections of a dormer.
	/// </summary>
	internal class DormerShape
	{
		/// <summary>
		/// Shared properties object; the FrontSection, LeftSection and RightSection properties
		/// below read their sections from it, not from the fields.
		/// </summary>
		protected DormerBaseProperties oProperties;
		/// <summary>
		/// Sections built by CreateSections; they stay null until a subclass override runs, because
		/// the base CreateSections sets nothing.
		/// </summary>
		protected RoofSection oFrontSection;
		protected RoofSection oLeftSection;
		protected RoofSection oRightSection;

		public DormerShape( DormerBaseProperties oProps )
		{
			oProperties = oProps;
		}

		public virtual void CreateSections()
		{ 
		}

		public virtual void CreateWallInfos()
		{
            this.oFrontSection.WallInfo = new RoofSectionWallInfo();
			this.oLeftSection.WallInfo = new RoofSectionWallInfo();
			this.oRightSection.WallInfo = new RoofSectionWallInfo();
		}

		internal virtual double RaiseAboveParent( double offset)
		{
			// Parent roof height at the dormer's LocalPosition.y; when the parent cannot compute
			// it, nothing is moved and 0 is returned.
			double oHeight = 0;
			double oTemplateHeight = oProperties.LocalPosition.y;
			if( !oProperties.ParentSection.ComputeHeightInDistance(oTemplateHeight, out oHeight)){
				return 0;
			}

			oHeight += offset;

			double oMoveHeight = 0;

			// Finds the largest gap between the target height and any non-verge crease lying below
			// it. For example, with target 3.1 and creases at 2.4 and 2.9, the gaps are 0.7 and
			// 0.2, so every section is lifted by 0.7.
			foreach( RoofSection oSection in oProperties.RoofSections){
				foreach( RoofCrease oCrease in oSection.RoofCreases){
					if ( oCrease.IsVerge){
						continue;
					}
					if (oCrease.Height >= oHeight){
						continue;
					}
					double a = oHeight - oCrease.Height;
					if ( a > oMoveHeight){
						oMoveHeight = a;
					}
				}
			}

			// Lifts below 0.00001 are treated as zero, so near-equal heights cause no move and the
			// method returns 0.
			if (Util.Abs(oMoveHeight) > 0.00001){
				foreach (var item in oProperties.RoofSections)
				{
					item.MoveZ(oMoveHeight) ; 
				}
			}

			return Util.Abs(oMoveHeight) > 0.00001 ? oMoveHeight : 0;
		}


		// if has left wall return the line
		public virtual Line3  GetLeftWallLine( PlanePN oTopPlane)
		{
			try
			{
				// A wall line exists only when WallInfo is present and its Create flag is set;
				// otherwise null is returned.
				if ( this.LeftSection.WallInfo != null && this.LeftSection.WallInfo.Create ) {
                    // Clones the edge so the trimming below does not change the section's own
                    // reference edge.
                    var ret = this.LeftSection.ReferenceEdge.Clone() as Line3;

					if ( oTopPlane != null) {
						Vector3 vec = oTopPlane.Intersection( ret.p1, ret.p2);
						if ( vec != null) {
							// p1 is moved to the top-plane intersection unless the
							// GetLambdaPerpendicular value for that point is within 0.1 of the
							// edge length. In the default left edge, p1 is the end at y = 1.
							if ( ret.GetLambdaPerpendicular( vec) < ret.Length- 0.1)
								ret.p1 = vec;
						}
					}

					return ret;
				}
			}
			catch(Exception ex)
			{
				// Any exception is logged at debug level and the caller gets null, the same as
				// when there is no wall.
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
			return null;
		}


		// if has front wall return the line
		public virtual Line3 GetFrontWallLine( PlanePN oTopPlane)
		{
			try
			{
				// The front wall is never trimmed by the top plane; the reference edge is returned
				// as a clone.
				if ( this.FrontSection.WallInfo != null) {
					if ( this.FrontSection.WallInfo.Create) {
                        return this.FrontSection.ReferenceEdge.Clone() as Line3;
					}
				}
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
			return null;
		}


		// if has right wall return the line
		public virtual Line3  GetRightWallLine( PlanePN oTopPlane)
		{
			try
			{
				if ( this.RightSection.WallInfo != null && this.RightSection.WallInfo.Create ) {
                    var ret = this.RightSection.ReferenceEdge.Clone() as Line3;

					if ( oTopPlane != null) {
						Vector3 vec = oTopPlane.Intersection( ret.p1, ret.p2);
						if ( vec != null) {
							// Mirror of the left-wall case: here p2, the end at y = 1 in the
							// default right edge, is replaced when the GetLambdaPerpendicular
							// value for the intersection exceeds 0.1.
							if ( ret.GetLambdaPerpendicular( vec) > 0.1)
								ret.p2 = vec;
						}
					}

					return ret;
				}
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
			return null;
		}


        private void SetWallThickness( BaseLayoutProperties oLayout, C1DormerSection oSection)
        {
            // Without layout properties, the wall falls back to a thickness of 0.12 and a warning
            // is logged.
            if( oLayout == null){
                oSection.WallThickness = 0.12;
                Logging.Log( this, A.PP.L(57043), LoggingType.Warning);
                return;
            }
            oSection.WallThickness = oLayout.Thickness;
        }

		protected void SetWallThickness( RoofSection oRoofSection, C1DormerSection oSection, int position)
		{
			// Position 0 uses the front wall layout, 1 the left and 2 the right. Any other
			// position, a missing WallInfo, a parent that is not a BaseDormer or a null Document
			// leaves the thickness unchanged.
			if ( oRoofSection.WallInfo != null) {
				BaseDormer oDormer = this.oProperties.Parent as BaseDormer;
				if ( oDormer != null) {
					try {
						if ( oDormer.Document != null) {
							switch ( position) {
							case 0: {
									this.SetWallThickness( oDormer.FrontWallLayoutProps, oSection);
									break;
								}
							case 1: {
									this.SetWallThickness( oDormer.LeftWallLayoutProps, oSection);
									break;
								}
							case 2: {
									this.SetWallThickness( oDormer.RightWallLayoutProps, oSection);
									break;
								}
							}
						}
					}
					catch(Exception ex){
						Logging.Log( null, ex.StackTrace, LoggingType.Debug);
					}
				}
			}
		}

		public virtual  void AddSectionsToStyle( GarmeZoSection parentSection, GarmeZoStyle roofStyle, int position)
		{
			// Iterates the properties' RoofSections, not the template list. The list index decides
			// the role: 0 front, 1 left, 2 right.
			RoofSectionList oSectionList = this.oProperties.RoofSections;

			int index = 0;
			C1DormerSection leftSection = null;
			C1DormerSection rightSection = null;

			foreach ( RoofSection oRoofSection in oSectionList) {
				// Each new section is built on the roof section's reference edge under the given
				// parent and position, then receives the roof section's values.
				C1DormerSection oNewSection = new C1DormerSection( oRoofSection.ReferenceEdge, parentSection, position);
				RoofSection.CopyValuesTo( oRoofSection, oNewSection);

				if ( index == 1) {
					leftSection = oNewSection;
				}
				if (index == 2) {
					rightSection = oNewSection;
				}

				this.SetWallThickness( oRoofSection, oNewSection, index);
				roofStyle.AddSection( oNewSection);
				++index;
			}

			// Left and right sections are linked to each other only when the list has at least
			// three entries.
			if ( leftSection != null && rightSection != null) {
				leftSection.Opposide = rightSection;
				rightSection.Opposide = leftSection;
			}
		}

		private void InitSection( RoofSection oSection)
		{
			oSection.SetParents();
			if ( oSection.JampPurlProps != null) {
				// Stores the computed support height in SupportHeight_h, and only for sections
				// that carry purlin properties.
				oSection.JampPurlProps.SupportHeight_h = oSection.JampPurlProps.GetSupportheight();
			}
		}

		public void InitSections()
		{
			// Run by each CreateSections override after all three sections are built.
			InitSection( this.oLeftSection);
			InitSection( this.oFrontSection);
			InitSection( this.oRightSection);
		}

		public void FillTemplateSections()
		{
			RoofSectionList oList = this.oProperties.TemplateRoofSections;
			// Clears the template list first, so repeated calls do not duplicate entries. Sections
			// are added in front, left, right order, the index order AddSectionsToStyle relies on.
			oList.Clear();

			int index0 = oList.Add( this.oFrontSection);
			int index1 = oList.Add( this.oLeftSection);
			int index2 = oList.Add( this.oRightSection);
		}

		public RoofSection FrontSection
		{
			get{return this.oProperties.SecFront;}
			// Assigning copies values into the existing section object, so references other code
			// already holds stay valid.
			set{ oProperties.SecFront.CopyValuesFrom( value);}
		}
		public RoofSection LeftSection
		{
			get{return this.oProperties.SecLeft;}
			set{ oProperties.SecLeft.CopyValuesFrom( value);}
		}
		public RoofSection RightSection
		{
			get{return this.oProperties.SecRight;}
			set{ oProperties.SecRight.CopyValuesFrom( value);}
		}
	}

	/// <summary>
	/// Gable front with arched wing sides.
	/// </summary>
	internal class ArchedDormerShape: DormerShape
	{
		public ArchedDormerShape( DormerBaseProperties oProps):base( oProps)
		{
			// Sets the MaxRungPrick value for arched wings.
			oProperties.MaxRungPrick = 0.005;
		}

		public override void CreateSections()
		{
			// front section
			oFrontSection = new RoofSection(new Line3(0, 0, 0, oProperties.Width, 0, 0));
			oFrontSection.Type = RoofSectionType.GableEnd;
			oFrontSection.RoofCreases[0].Overhang = 0.2;

			oLeftSection = new RoofSection(new Line3(0, 1, 0, 0, 0, 0));
			oLeftSection.Type = RoofSectionType.Hipped;
			oLeftSection.RoofCreases[0].Typ = eCreaseTyp.WingArc;
			// Pitches are given in degrees and stored in radians.
			oLeftSection.RoofCreases[0].Pitch = Util.DegreesToRadians( 30d );
			oLeftSection.RoofCreases[0].Overhang = 0.2;
			oLeftSection.RoofCreases[0].Height = 2.4;

			// right section
			oRightSection = new RoofSection( new Line3( oProperties.Width, 0, 0, oProperties.Width, 1, 0));
			oRightSection.Type = RoofSectionType.Hipped;
			oRightSection.RoofCreases[0].Typ = eCreaseTyp.WingArc;
			oRightSection.RoofCreases[0].Pitch = Util.DegreesToRadians( 30d );
			oRightSection.RoofCreases[0].Overhang = 0.2;
			oRightSection.RoofCreases[0].Height = 2.4;

			InitSections();
		}
	}

	/// <summary>
	/// Shed front with eyebrow wing sides.
	/// </summary>
	internal class EyebrowDormerShape : DormerShape
	{
		public EyebrowDormerShape( DormerBaseProperties oProps): base( oProps)
		{
			// Eyebrow wings use a smaller MaxRungPrick than arched ones.
			oProperties.MaxRungPrick = 0.001;
		}

		public override void CreateSections()
		{
			// front section
			oFrontSection = new RoofSection(new Line3(0, 0, 0, oProperties.Width, 0, 0));
			oFrontSection.Type = RoofSectionType.Hipped;
			oFrontSection.RoofCreases[0].Typ = eCreaseTyp.Shed;
			oFrontSection.RoofCreases[0].Pitch = Util.DegreesToRadians(15);
			oFrontSection.RoofCreases[0].Overhang = 0.2;
			oFrontSection.RoofCreases[0].Height = 2.4;
			// A shed front has its collar beams switched off and its purlin list emptied.
			oFrontSection.RoofCreases[0].SetComponentUsed(RoofComponentType.CollarBeam, false);
			oFrontSection.RoofCreases[0].Purlins.Clear();

			oLeftSection = new RoofSection(new Line3(0, 1, 0, 0, 0, 0));
			oLeftSection.Type = RoofSectionType.Hipped;
			oLeftSection.RoofCreases[0].Typ = eCreaseTyp.WingEyebrow;
			oLeftSection.RoofCreases[0].Pitch = Util.DegreesToRadians( 45d );
			oLeftSection.RoofCreases[0].Overhang = 0d;
			oLeftSection.RoofCreases[0].Height = 1d;
			// FixWidth gives each wing a fixed width of 2; GetFrontWallLine below adds it to the
			// front wall length.
			oLeftSection.RoofCreases[0].FixWidth = 2d;

			// right section
			oRightSection = new RoofSection( new Line3( oProperties.Width, 0, 0, oProperties.Width, 1, 0));
			oRightSection.Type = RoofSectionType.Hipped;
			oRightSection.RoofCreases[0].Typ = eCreaseTyp.WingEyebrow;
			oRightSection.RoofCreases[0].Pitch = Util.DegreesToRadians( 45d );
			oRightSection.RoofCreases[0].Overhang = 0d;
			oRightSection.RoofCreases[0].Height = 1d;
			oRightSection.RoofCreases[0].FixWidth = 2d;

			InitSections();
		}

		public override Line3 GetLeftWallLine(PlanePN oTopPlane)
		{
			// Eyebrow wings get side walls only when CappedWing is set; otherwise the base logic
			// is skipped and null is returned.
			if(!oProperties.CappedWing)
				return null;
			return base.GetLeftWallLine(oTopPlane);
		}

		public override Line3 GetRightWallLine(PlanePN oTopPlane)
		{
			if(!oProperties.CappedWing)
				return null;
			return base.GetRightWallLine(oTopPlane);
		}

		// front line extended by the widths of both wings
		public override Line3 GetFrontWallLine( PlanePN oTopPlane)
		{
			try
			{
				var sl = this.oProperties.SecFront.ReferenceEdge.Clone() as Line3;

				// Extends both ends along the front edge's unit direction by the wing widths. With
				// Width 3 and FixWidth 2 on each side, the line runs from x = -2 to x = 5, a
				// length of 7.
				Vector3 vec = Vector3.Normalize((sl.p2 - sl.p1));
				double ha = oProperties.SecLeft.RoofCreases[0].FixWidth;
				double ho = oProperties.SecRight.RoofCreases[0].FixWidth;
				sl.p1 -= (vec * ha);
				sl.p2 += (vec * ho);

				return sl;
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
			return null;
		}
	}


	/// <summary>
	/// Gable front with hipped sides.
	/// </summary>
	internal class GableDormerShape: DormerShape
	{
		public GableDormerShape(DormerBaseProperties oProps):base( oProps)
		{
		}

		/// <summary>
		/// Same layout as the arched shape, but the side creases keep their default type instead of
		/// WingArc, and MaxRungPrick is not changed.
		/// </summary>
		public override void CreateSections()
		{

			// front section
			oFrontSection = new RoofSection(new Line3(0, 0, 0, oProperties.Width, 0, 0));
			oFrontSection.Type = RoofSectionType.GableEnd;
			oFrontSection.RoofCreases[0].Overhang = 0.2;

			oLeftSection = new RoofSection(new Line3(0, 1, 0, 0, 0, 0));
			oLeftSection.Type = RoofSectionType.Hipped;
			oLeftSection.RoofCreases[0].Pitch = Util.DegreesToRadians( 30d );
			oLeftSection.RoofCreases[0].Overhang = 0.2;
			oLeftSection.RoofCreases[0].Height = 2.4;

			// right section
			oRightSection = new RoofSection( new Line3( oProperties.Width, 0, 0, oProperties.Width, 1, 0));
			oRightSection.Type = RoofSectionType.Hipped;
			oRightSection.RoofCreases[0].Pitch = Util.DegreesToRadians( 30d );
			oRightSection.RoofCreases[0].Overhang = 0.2;
			oRightSection.RoofCreases[0].Height = 2.4;

			InitSections();
		}
	}

	/// <summary>
	/// Hipped front and hipped sides.
	/// </summary>
	internal class HippedDormerShape : DormerShape
	{
		public HippedDormerShape( DormerBaseProperties oProps):base( oProps)
		{
		}

		public override void CreateSections()
		{
			// front section
			oFrontSection = new RoofSection(new Line3(0, 0, 0, oProperties.Width, 0, 0));
			// No pitch is set on the hipped front crease, so it keeps whatever RoofSection gives
			// it.
			oFrontSection.Type = RoofSectionType.Hipped;

			oFrontSection.RoofCreases[0].Overhang = 0.2;
			oFrontSection.RoofCreases[0].Height = 2.4;

			oLeftSection = new RoofSection(new Line3(0, 1, 0, 0, 0, 0));
			oLeftSection.Type = RoofSectionType.Hipped;
			oLeftSection.RoofCreases[0].Pitch = Util.DegreesToRadians( 30d );
			oLeftSection.RoofCreases[0].Overhang = 0.2;
			oLeftSection.RoofCreases[0].Height = 2.4;

			// right section
			oRightSection = new RoofSection( new Line3( oProperties.Width, 0, 0, oProperties.Width, 1, 0));
			oRightSection.Type = RoofSectionType.Hipped;
			oRightSection.RoofCreases[0].Pitch = Util.DegreesToRadians( 30d );
			oRightSection.RoofCreases[0].Overhang = 0.2;
			oRightSection.RoofCreases[0].Height = 2.4;

			InitSections();
		}
	}

	/// <summary>
	/// Shed front with gable sides.
	/// </summary>
	internal class ShedDormerShape : DormerShape
	{
		public ShedDormerShape(DormerBaseProperties oProps):base( oProps)
		{
		}

		public override void CreateSections()
		{
			// front section
			oFrontSection = new RoofSection(new Line3(0, 0, 0, oProperties.Width, 0, 0));
			oFrontSection.Type = RoofSectionType.Hipped;
			oFrontSection.RoofCreases[0].Typ = eCreaseTyp.Shed;
			oFrontSection.RoofCreases[0].Pitch = Util.DegreesToRadians(15);
			oFrontSection.RoofCreases[0].Overhang = 0.2;
			oFrontSection.RoofCreases[0].Height = 2.4;
			oFrontSection.RoofCreases[0].SetComponentUsed(RoofComponentType.CollarBeam, false);
			oFrontSection.RoofCreases[0].Purlins.Clear();

			// left section
			oLeftSection = new RoofSection(new Line3(0, 1, 0, 0, 0, 0));
			// Side gables get only an overhang; their type determines the rest.
			oLeftSection.Type = RoofSectionType.GableEnd;

			oLeftSection.RoofCreases[0].Overhang = 0.2;

			// right section
			oRightSection = new RoofSection( new Line3( oProperties.Width, 0, 0, oProperties.Width, 1, 0));
			oRightSection.Type = RoofSectionType.GableEnd;
			oRightSection.RoofCreases[0].Overhang = 0.2;

			InitSections();
		}

        public override void AddSectionsToStyle(GarmeZoSection parentSection, GarmeZoStyle roofStyle, int position)
        {
            // The count taken before adding means GetSection(oldCount) returns the first newly
            // added section, which is the front shed section.
            var oldCount = roofStyle.GetSectionCount();
            base.AddSectionsToStyle(parentSection, roofStyle, position);
 
            GarmeZoSection oSection = roofStyle.GetSection(oldCount);
            // Shifts the rafter line by the front section's start distance along the parent
            // baseline, putting it in the parent section's coordinates.
            double oDistStart = parentSection.BaseLine.GetDistanceTo(oSection.BaseLine.p1);
            Line2 oRafter = oSection.GetCrease(0).GetRafterLine();
            oRafter.p1.x += oDistStart;
            oRafter.p2.x += oDistStart;
            Vector2 oResult = new Vector2();

            // A non-null result counts as a hit, and oResult then holds the point where the rafter
            // meets the parent roof.
            if (parentSection.GetIntersectionPoint(oRafter, oResult) != null)
            {
                // Subtracting the shift converts back to the dormer's coordinates. For example,
                // with an offset of 1.5 and a hit at x = 4.0, the crease width becomes 2.5.
                // Without a hit, the width is left as it was.
                double oWidth = oResult.x - oDistStart;
                oSection.GetCrease(0).Width = oWidth;
            }
        }
	}
}
