/*
 * Stores two world points, a measuring type and a clone of the given measuring properties, then
 * builds the object's 2D representation from them. Insert2DRep converts both points into
 * view-manager coordinates, inserts the measured line and two filled arrowheads, and adds a length
 * label and an angle label. Arrowhead sizes come from CursorMeasuring.ArrowLength and ArrowWidth.
 * Label sizes come from V2DText.GetTextBoxDIN, measured on the active form's Graphics.
 */
using System;
using System.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Text;

namespace Brivelin.CyCore.Measuring
{
	/// <summary>
	/// Measuring object that shows the distance and angle between two points.
	/// </summary>
	public class BMeasuring : BaseObject
	{
		private readonly MeasuringType type;
		private readonly Vector3 p1;
		private readonly Vector3 p2;

		public BMeasuring(Document doc, bool viewSpecific, Vector3 sp, Vector3 ep,
			MeasuringType measuringType,
			MeasuringProperties properties)
		: base(doc)
		{
			type = measuringType;

			p1 = sp;
			p2 = ep;
			if (properties == null)
			{
				properties = new MeasuringProperties();
			}
			// A null argument is replaced by a default instance. The Clone result is stored, not
			// the passed instance, and the Props getter later finds it by its type.
			objectProps.Add((MeasuringProperties) properties.Clone());

			objectViewSpecific = viewSpecific;

			DrawingPriority = 20;
		}

		public override object Clone()
		{
			return null;
		}

		/// <summary>
		/// Determines whether the callee is of a type that can be
		/// mutated by the provided command.  This requires that the modification be
		/// of a known type, *and* that the type of the command is one of the
		/// permissible ones for changing this type of object.
		/// </summary>
		/// <param name="modification">The Commands.Modification instance to test
		/// for permissable mutation</param>
		/// <returns>true iff the Modification instance can mutate this type of object
		/// and the callee is mutatable by this type of change.</returns>
		public override bool IsMutableBy(Modifications modification)
		{
			return false;
		}

		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		public override void Move(Vector3 translation, bool createUndoEntry)
		{
		}

		public override void Rotate(Vector3 center, Vector3 axis, double
			angle, bool createUndoEntry)
		{
		}

		public override void Mirror(Vector3 center, Vector3 axis,
			bool createUndoEntry)
		{
		}

		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}

		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
		}

		public override void   Insert2DRep(ViewMan2D viewMan)
		{
			// The object is drawn only when its view-specific flag matches the view manager's
			// preference. For example, a view-specific object is skipped in a view that does not
			// prefer view-specific objects.
			if (viewMan.PrefersViewSpecific && !IsViewSpecific ||
				!viewMan.PrefersViewSpecific && IsViewSpecific)
			{
				return;
			}

			viewMan.InsertLineSegment(this, p1, p2, Props.LineProps,
				V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);

			//measuring arrow
			Vector2 spVM = new Vector2(viewMan.WCtoViewManC(p1));
			Vector2 epVM = new Vector2(viewMan.WCtoViewManC(p2));
			// Length is measured in view-manager coordinates and sizes the arrows. Length 0.2
			// gives an arrow length of min(0.1, 0.05) = 0.05 and a half width of 0.0125. Length 2
			// caps the arrow length at 0.1, giving a half width of 0.025.
			double length = spVM.GetDistanceTo(epVM);
			Vector2 v1 = epVM.SubtractNormalized(spVM);
			// The first arrow's tip sits on the end point. Its base is pulled back along the line
			// by the arrow length, and its corners are offset by the half width on either side.
			Vector2 end1 = epVM.AddedToPoint(CursorMeasuring.ArrowLength(length), v1.Inverted());
			Vector2 c1 = end1.AddedToPoint(CursorMeasuring.ArrowWidth(length), v1.Perpendiculared());
			Vector2 c2 = end1.AddedToPoint(CursorMeasuring.ArrowWidth(length), v1.PerpendicularedRight());
			Poly2 p = new Poly2();
			p.Closed = true;
			p.Points.Add(epVM);
			p.Points.Add(c1);
			p.Points.Add(c2);
			viewMan.InsertPoly2(this, p, Props.LineProps,
				Props.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);


			// The second arrow mirrors the first. Its tip is on the start point and its base is
			// moved forward along v1.
			Vector2 end2 = spVM.AddedToPoint(CursorMeasuring.ArrowLength(length), v1);
			c1 = end2.AddedToPoint(CursorMeasuring.ArrowWidth(length), v1.PerpendicularedRight());
			c2 = end2.AddedToPoint(CursorMeasuring.ArrowWidth(length), v1.Perpendiculared());
			p.Points.Clear();
			p.Points.Add(spVM);
			p.Points.Add(c1);
			p.Points.Add(c2);
			viewMan.InsertPoly2(this, p, Props.LineProps,
				Props.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);

			// calc midpoint for text
			Vector2 mp = spVM.MidPoint(epVM);

			TextProperties tp = new TextProperties(typeof(BMeasuring), 0);
			// If no unit is available, the label falls back to a plain format string with the raw
			// length.
			Unit unit = Application.Settings.Unit.Units[1];
			if (unit != null)
			{
				tp.Text = unit.FormatValue(length, true);
			}
			else
			{
				tp.Text = string.Format("CyCore_10262",
					length, "CyCore_10263");
			}
			tp.Angle = epVM.Subtracted(spVM).Angle;
			// Without an active form there is no Graphics to measure text with, so both labels are
			// skipped. The line and arrows are already inserted at this point.
			System.Windows.Forms.Form activeForm = Application.ActiveView as System.Windows.Forms.Form;
			if (activeForm == null)
			{
				return;
			}
			System.Drawing.Graphics gr = activeForm.CreateGraphics();
			double width = 0.0;
			double height = 0.0;
			double factor = 1.0;
			if (V2DText.GetTextBoxDIN(gr, tp.Font, tp.Text, ref width, ref height))
			{
				double currScale = viewMan.Scale;
				double lineDistance = height * currScale;
				// Oversized text is shrunk, to no less than a quarter of its size. With height 10
				// and scale 0.1, lineDistance is 1. For length 0.2 the limit is 0.4, so factor =
				// max(0.25, 0.4) = 0.4.
				if (lineDistance > (2.0 * length))
				{
					factor = Math.Max(0.25, (2.0 * length) / lineDistance);
					width *= factor;
					height *= factor;
				}
				// The length label is shifted back along the line by half its height and sideways
				// by its full width.
				mp = mp.AddedToPoint(currScale*height/2.0, v1.Inverted());
				mp = mp.AddedToPoint(currScale*width, v1.Perpendiculared());
				Vector3 pm = viewMan.ViewManCtoWC(new Vector3(mp));
				viewMan.InsertText(this, pm, tp.Text, tp.Font, width, height, tp.Angle,
					tp.Color, tp.LineCount, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
			}

			mp = spVM.MidPoint(epVM);
			tp.Text = string.Format("CyCore_10266",
				Util.RadiansToDegrees(tp.Angle), "CyCore_10267");
			width = 0.0;
			height = 0.0;
			if (V2DText.GetTextBoxDIN(gr, tp.Font, tp.Text, ref width, ref height))
			{
				double currScale = viewMan.Scale;
				// The angle label reuses the length label's factor, so both labels shrink by the
				// same amount.
				if (factor < 1.0)
				{
					width *= factor;
					height *= factor;
				}
				mp = mp.AddedToPoint(currScale * height / 2.0, v1.Inverted());
				// The angle label is offset by half its width to the side opposite the length
				// label.
				mp = mp.AddedToPoint(currScale * width / 2.0, v1.PerpendicularedRight());
				Vector3 pm = viewMan.ViewManCtoWC(new Vector3(mp));
				viewMan.InsertText(this, pm, tp.Text, tp.Font, width, height, tp.Angle,
					tp.Color, tp.LineCount, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable);
			}
			gr.Dispose();
		}

		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		public override object CloneUndo()
		{
			return null;
		}

		public MeasuringProperties Props
		{
			get
			{
				return objectProps.GetTypedObject(typeof(MeasuringProperties))
					as MeasuringProperties;
			}
		}

		public MeasuringType Type
		{
			get
			{
				return type;
			}
		}

		public Vector3 P1
		{
			get
			{
				return p1;
			}
		}

		public Vector3 P2
		{
			get
			{
				return p2;
			}
		}
	}
}
