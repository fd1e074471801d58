/*
 * Represents a section marker on a foil and draws it in 2D plan views. BSection keeps a
 * SectionData, the GUID of the foil it belongs to, and a name built from the names of the other
 * sections on that foil. Insert2DRep draws the first section box as a cutting line, three hidden
 * view lines and two filled arrowheads. It also stores where the label texts go and at what angle.
 * The IChildTextProvider methods hand those values to BSectionText labels, so Insert2DRep must run
 * first or the labels read zero positions and a zero angle.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;

using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Sections
{
	[Serializable]
	public class BSection : BaseObject, IChildTextProvider
	{
		/// <summary>
		/// Needs both foil and sectionData: foil's GUID is read before the null check on
		/// sectionData, so a null foil fails first.
		/// </summary>
		public BSection(Document doc, SectionData sectionData,
		                SectionProperties sectionProps, BFoil foil)
		 : base(doc)
		{
			ObjectVersion  = 1;
			foilGuid       = foil.ObjectGuid;
			drawingPriority = 20;
			objectViewSpecific = true;
			if(sectionData == null)
 				throw new BaseArgumentNullException("Section Data");

			this.sectionData = sectionData;

			// A supplied property set is cloned only when it belongs to BSection. A non-null set
			// for another object type is ignored, and no property set is added in that case.
			if (sectionProps != null)
			{
				if (sectionProps.BaseObjectType == typeof(BSection))
				{
					int t = objectProps.Add(sectionProps.Clone() as BaseProperties);
				}
			}
			else
				objectProps.Add(new SectionProperties(typeof(BSection), 0));

			// Two label anchors, one per arrowhead. They stay zero vectors until Insert2DRep fills
			// them.
			autoPosition    = new Vector3[2];
			autoPosition[1] = new Vector3();
			autoPosition[0] = new Vector3();

			// Must follow the property setup above, because GetNewSectionName reads
			// Props.DisplayFormat to choose letters or numbers.
			this.Props.ObjectName = GetNewSectionName(foil);
		}

		/// <summary>
		/// Clones sectionData and copies both anchor vectors into new Vector3 objects, so the
		/// copy's geometry and label anchors are its own.
		/// </summary>
		public BSection(BSection source)
			: base(source)
		{
			this.sectionData = source.sectionData.Clone() as SectionData;
			this.objectViewSpecific     = true;
			this.autoAngle = source.autoAngle;
			this.foilGuid  = source.foilGuid;

			autoPosition    = new Vector3[2];
			autoPosition[0] = new Vector3(source.autoPosition[0]);
			autoPosition[1] = new Vector3(source.autoPosition[1]);
		}

		/// <summary>
		/// Streams written before version 1 have no foilGuid entry, so the field keeps its default.
		/// The label anchors restart at zero and autoAngle at 0 until the next Insert2DRep.
		/// </summary>
		protected BSection(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			sectionData    = (SectionData)info.GetValue("sectionData", typeof(SectionData));
			objectViewSpecific = true;
			if (ObjectVersion >= 1)
				foilGuid       = (Guid)info.GetValue("foilGuid", typeof(Guid));

			autoPosition    = new Vector3[2];
			autoPosition[1] = new Vector3();
			autoPosition[0] = new Vector3();
		}

		private enum eReference
		{
			eLeft,
			eMiddle
		}
		/// <summary>
		/// Arrowhead sizes, in view coordinates: cOffsetFromFoil pulls the first arrow off the line
		/// start, and cOffset_Left sets the arrow's length and width.
		/// </summary>
		private const double cOffset_Left = 0.2;
		private const double cOffset_Middle = 0.2;
		private const double cOffsetFromFoil = 0.05;

		public    SectionProperties Props
		{
			get
            {
				return this.Properties.GetTypedObject(typeof(SectionProperties)) as SectionProperties;
			}
		}

		/// <summary>
		/// Deletion is the only modification this object accepts.
		/// </summary>
		public override bool IsMutableBy(Modifications modification)
		{
			if (modification == Modifications.Delete)
			{
				return true;
			}
			return false;
		}

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		/// <summary>
		/// Takes its geometry from the first section box only. Every line uses the Line2DProps line
		/// style, while both arrowheads use SymbolColor for outline and fill.
		/// </summary>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			if (sectionData == null)
				throw new BaseNullReferenceException("SectionData");

			// The fallback properties serve only for SymbolColor. The lines still read this.Props.
			SectionProperties props = this.objectProps[0] as SectionProperties;

			if (props == null)
				props = new SectionProperties(typeof(BSection), 0);

			SectionBox box = sectionData.SectionBoxes[0];

			Vector3 start = box.LineStart;
			Vector3 end   = start + box.LineDirection;
			Vector3 endV  = start + box.ViewDirection;
			Vector3 viewArrowStart = end + box.ViewDirection;

			Line2 sectionLine = new Line2(new Vector2(viewMan.WCtoViewManC(start)),
			                              new Vector2(viewMan.WCtoViewManC(end)));
			V2DLine v2dObject      = new V2DLine(sectionLine,
				                                 this.Props.Line2DProps.LineProps,
			                                     V2DObjectBehaviorFlags.Visible
			                                   | V2DObjectBehaviorFlags.Selectable);

			// The cutting line is the only line that is visible at all times. The three view lines
			// below are drawn only while the section is selected.
			viewMan.InsertV2DObject(this, v2dObject);

			Line2 viewLineL       = new Line2(new Vector2(viewMan.WCtoViewManC(endV)),
			                                  new Vector2(viewMan.WCtoViewManC(viewArrowStart)));
			V2DLine v2dViewLine_L = new V2DLine(viewLineL,
				                                this.Props.Line2DProps.LineProps,
				                                V2DObjectBehaviorFlags.Selectable
			                                  | V2DObjectBehaviorFlags.DrawSelectedOnly);

			viewMan.InsertV2DObject(this, v2dViewLine_L);

			Line2 viewLineM       = new Line2(new Vector2(viewMan.WCtoViewManC(start)),
			                                  new Vector2(viewMan.WCtoViewManC(endV)));
			V2DLine v2dViewLine_M = new V2DLine(viewLineM,
				                              this.Props.Line2DProps.LineProps,
				                              V2DObjectBehaviorFlags.Selectable
			                                | V2DObjectBehaviorFlags.DrawSelectedOnly);

			viewMan.InsertV2DObject(this, v2dViewLine_M);

			Line2 viewLineRight = new Line2(new Vector2(viewMan.WCtoViewManC(end)),
			                                new Vector2(viewMan.WCtoViewManC(viewArrowStart)));
			V2DLine v2dViewLineRight = new V2DLine ( viewLineRight,
				                                     this.Props.Line2DProps.LineProps,
				                                     V2DObjectBehaviorFlags.Selectable
			                                       | V2DObjectBehaviorFlags.DrawSelectedOnly);

			viewMan.InsertV2DObject(this, v2dViewLineRight);

			LineProperties lineProps      = new LineProperties();
			lineProps.LineColor           = props.SymbolColor;

			FillProperties fillProps      = new FillProperties();
			fillProps.FillStyle           = FillStyle.Solid;
			fillProps.FillColor           = props.SymbolColor;

			// The arrow base starts at the line start and is pushed 0.05 along the line and 0.05
			// along the view direction, both measured in view coordinates.
			Vector2 viewStart             = new Vector2(viewMan.WCtoViewManC(start));
			Vector2 viewEnd               = new Vector2(viewMan.WCtoViewManC(start + box.LineDirection));

			Vector2 viewOffset            = viewEnd - viewStart;
			viewOffset.Length             = cOffsetFromFoil;
			viewEnd                       = new Vector2(viewMan.WCtoViewManC(start + box.ViewDirection));

			Vector2 viewOffsetView        = viewEnd - viewStart;
			viewOffsetView.Length         = cOffsetFromFoil;
			viewStart.Add(viewOffset);
			viewStart.Add(viewOffsetView);

			// The arrow triangle: the base point, a point 0.2 further along the line, and a tip
			// 0.1 back along the line and 0.2 out along the view direction.
			viewOffset.Length             = cOffset_Left;
			viewEnd                       = viewStart + viewOffset;

			viewOffset.Length             = cOffset_Left/2;
			viewOffsetView.Length         = cOffset_Left;
			Vector2 viewArrowHead         = viewEnd - viewOffset;
			viewArrowHead.Add(viewOffsetView);

			Poly2Ex polygon               = new Poly2Ex();
			Poly2 arrowhead               = new Poly2();
			int   pointId                 = arrowhead.Points.Add(viewStart);
			arrowhead.Points.Add(viewEnd);
			int featherPoint              = arrowhead.Points.Add(viewArrowHead);

			arrowhead.Closed              = true;
			polygon.AddContour            (arrowhead);

			V2DPolygon v2dArrowhead = new V2DPolygon(polygon,
				                                     fillProps,
			                                         lineProps,
			                                               V2DObjectBehaviorFlags.Visible
			                                             | V2DObjectBehaviorFlags.Selectable);

			viewMan.InsertV2DObject(this, v2dArrowhead);

			// The first label sits on the tip of the first arrow.
			autoPosition[0].x = viewArrowHead.x;
			autoPosition[0].y = viewArrowHead.y;

			// The second arrow is the first one shifted along the line. For a line length of 5 the
			// shift is 5 − 0.1 − 0.2 = 4.7.
			double lenOffset = box.LineDirection.Length;
			lenOffset = lenOffset - cOffset_Left/2 - cOffset_Middle;
			viewOffset.Length = lenOffset;

			Poly2Ex polygon2              = new Poly2Ex();
			Poly2 arrowhead2              = new Poly2();
			arrowhead2.CopyValuesFrom(arrowhead);
			arrowhead2.Points[0].Add(viewOffset);
			arrowhead2.Points[1].Add(viewOffset);
			arrowhead2.Points[2].Add(viewOffset);
			arrowhead2.Closed             = true;
			polygon2.AddContour(arrowhead2);

			// The second label sits on the tip of the shifted arrow.
			autoPosition[1].x = arrowhead2.Points[2].x;
			autoPosition[1].y = arrowhead2.Points[2].y;

			V2DPolygon v2dArrowhead2 = new V2DPolygon (polygon2,
				                                     fillProps,
			                                         lineProps,
			                                               V2DObjectBehaviorFlags.Visible
			                                             | V2DObjectBehaviorFlags.Selectable);
			viewMan.InsertV2DObject(this, v2dArrowhead2);

			// The label angle is the view direction's angle less 90°, so the text runs along the
			// cutting line.
			autoAngle         = box.ViewDirection.Angle - Util.DegreesToRadians(90);
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		/// <summary>
		/// In a top view the outline is the two-point cutting line of the first box. Other views
		/// use the base outline.
		/// </summary>
		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			if (viewMan is ViewManTopView)
			{
				SectionBox box = sectionData.SectionBoxes[0];
				Vector3 v1     = box.LineStart;
				Vector3 v2     = v1 + box.LineDirection;
				Poly2 poly2    = new Poly2();
				int dummy      = poly2.Points.Add(new Vector2(viewMan.WCtoViewManC(v1)));
				int dummy2     = poly2.Points.Add(new Vector2(viewMan.WCtoViewManC(v2)));
				return poly2;
			}
			return base.GetPoly2D(viewMan);
		}

		/// <summary>
		/// Clone gives the copy a fresh GUID. CloneUndo below does not assign a new one, so an undo
		/// copy keeps this section's GUID.
		/// </summary>
		public override object Clone()
		{
			BSection section   = new BSection(this);
			section.objectGuid = Guid.NewGuid();
			return section;
		}

		public override object CloneUndo()
		{
			BSection section = new BSection(this);
			return section;
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			if (nameCase == TypeNameCase.Singular)
				return ResourceHelper.GetString("Section.Name");

			return base.GetTypeName(nameCase);
		}

		/// <summary>
		/// Renames the section after data is applied, for example after a switch between letter and
		/// number format. If the GUID no longer finds a BFoil, the name falls back to the first
		/// one, 'A' or "1".
		/// </summary>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
			Props.ObjectName = GetNewSectionName(this.Document.FindBaseObjectByGuid(foilGuid) as BFoil);
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// ObjectVersion is set before the base call, so any version the base records matches
			// the foilGuid entry written below.
			ObjectVersion = 1;
			base.GetObjectData(info, context);
			info.AddValue("sectionData", sectionData);
			info.AddValue("foilGuid",    foilGuid);
		}

		#region IChildTextProvider implementation
		/// <summary>
		/// Both labels show the same text, the section name.
		/// </summary>
		public string GetAutoText(int childTextIndex)
		{
			return Props.ObjectName;
		}

		/// <summary>
		/// The index picks one of the two anchors, so only 0 and 1 are valid.
		/// </summary>
		public Vector3 GetAutoPosition(int childTextIndex)
		{
			return autoPosition[childTextIndex];
		}

		/// <summary>
		/// Folds the angle so the text does not read upside down. Example: autoAngle 3π/4 is
		/// greater than π/2, so it becomes −π/4, and −3π/4 becomes π/4.
		/// </summary>
		public double GetAutoAngle(int childTextIndex)
		{
			double detailAngle = autoAngle;

			if (detailAngle < -Math.PI/2 || Util.NearEqual(detailAngle, Math.PI/2))
				detailAngle += Math.PI;

			else if (detailAngle > Math.PI/2)
				detailAngle -= Math.PI;

			return detailAngle;
		}

		public HAlignment GetAutoHAlign(int childTextIndex)
		{
			return HAlignment.Left;
		}

		/// <summary>
		/// Works on the negated angle. Example: autoAngle 0 gives Top, and autoAngle π gives −π,
		/// which is below −π/2, so Bottom.
		/// </summary>
		public VAlignment GetAutoVAlign(int childTextIndex)
		{
			double detailAngle = -autoAngle;
			if ((detailAngle < -Math.PI/2)
			    || (Util.NearEqual(detailAngle, -Math.PI/2)
				    || detailAngle > Math.PI/2))
				return VAlignment.Bottom;

			return VAlignment.Top;
		}
		#endregion IChildTextProvider implementation

		/// <summary>
		/// Starts at 'A' for letters or 1 for numbers and steps past names already used by other
		/// sections on the foil; the loop index is capped at 92. The scan starts over whenever the
		/// name changes, so the result does not depend on list order.
		/// </summary>
		private string GetNewSectionName(BFoil foil)
		{
			// Number format starts at character code 1, so the first numeric name is "1".
			char newName = (char) 1;

			if (Props.DisplayFormat == SectionDisplayFormat.Letter)
			{
				newName = 'A';
			}

			if (foil != null)
			{
			restart:
				foreach (BaseObject baseObject in foil.BaseObjectList)
				{
					BSection section = baseObject as BSection;
					if (section != null)
					{
						if (section != this)
						{
							char before = newName;
							// Trace with another section named "A" and newName 'A': at i=65 the
							// names match and newName stays 'A'. At i=66 they still match and
							// newName becomes 'B'. At i=67 "A" ≠ "B", so the loop breaks.
							for (int i = (int) newName; i < 92; i++)
							{
								if (Props.DisplayFormat == SectionDisplayFormat.Letter)
								{
									if (section.Props.ObjectName != newName.ToString())
										break;
								}
								else
								{
									if (section.Props.ObjectName != ((int) newName).ToString())
										break;
								}

								newName = (char) i;
							}
							// Any change of name starts the scan of the foil's objects over, so a
							// section checked earlier is checked again against the new name.
							if (newName != before)
								goto restart;
						}
					}
				}
			}

			if (Props.DisplayFormat == SectionDisplayFormat.Letter)
			{
				return newName.ToString();
			}
			else
			{
				return ((int) newName).ToString();
			}
		}

		/// <summary>
		/// foilGuid finds the owning foil again for renaming. autoPosition and autoAngle are
		/// outputs of Insert2DRep that the label methods read.
		/// </summary>
		private Guid        foilGuid;
		protected SectionData sectionData;
		private Vector3[]   autoPosition;
		private double      autoAngle;
	}

	/// <summary>
	/// Label text for a section, tied to its parent by childTextIndex, which selects the anchor and
	/// angle through the IChildTextProvider methods. Like BSection it is view-specific and uses
	/// drawing priority 20.
	/// </summary>
	[Serializable]
	public class BSectionText : BChildText
	{
		public BSectionText(Document doc, BaseObject parentObject, IView view,
		                    TextProperties properties, int childTextIndex)
		 : base(doc, parentObject, view, properties, true, typeof(BSectionText), 0, childTextIndex)
		{
			this.drawingPriority = 20;
			this.IsViewSpecific = true;
		}

		public BSectionText(BSectionText source)
			: base(source)
		{
		}

		protected BSectionText(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		/// <summary>
		/// As for BSection, Clone assigns a new GUID and CloneUndo does not.
		/// </summary>
		public override object Clone()
		{
			BSectionText sectionText   = new BSectionText(this);
			sectionText.objectGuid = Guid.NewGuid();
			return sectionText;
		}

		public override object CloneUndo()
		{
			BSectionText sectionText = new BSectionText(this);
			return sectionText;
		}

		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.Singular:
					return ResourceHelper.GetString("SectionAnnotation.Name");

				// The plural name comes from the general text resource, not the section annotation
				// one.
				case TypeNameCase.Plural:
					return ResourceHelper.GetString("Text.Name");

				case TypeNameCase.Genitive:
					return ResourceHelper.GetString("SectionAnnotation.Name");

				default:
					return base.GetTypeName(nameCase);
			}
		}
	}
}
