using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Text;
using System;
using System.Runtime.Serialization;
using System.Text;

using Brivelin.CyCore.V2D;

using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;

using Geometry=Brivelin.CyMath.Geo3D;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Text
{
[Serializable]
public class TemperatureLabel : BChildText
{
	// add all data members that are not added otherwise
		readonly Poly3 attachmentPoints;
		
		protected Vector3 posC = new Vector3();

	/// <summary>Constructor</summary>
	/// <param name="view">The view in which this object should be viewable</param>
	public TemperatureLabel(Document doc, BaseObject parentObject, IView view, bool viewSpecific, TextProperties properties,
		TemperatureLabelProperties labelProperties, Vector3 pos, Vector3 posC)
		: base(doc, parentObject, view, viewSpecific, properties, true, null, 0, 0)
	{
		this.posC = posC;
		attachmentPoints = new Poly3();
		// attachmentPoints holds exactly one point. Other code reads index 0 only.
		int idx = attachmentPoints.Points.Add(new Vector3(pos));
		// The properties are cloned and placed first, so GetTypedObject finds this copy and
		// changes to it do not reach the caller's instance.
		if (labelProperties != null) 	// clone properties
			this.objectProps.Insert(0, (TemperatureLabelProperties)labelProperties.Clone());
		UpdateTextFromWorld();
	}

	/// <summary>Copyconstructor. Creates a deep copy of an existing object.</summary>
	public TemperatureLabel(TemperatureLabel source)
		: base(source)
	{
		// duplicate all data members
		attachmentPoints = new Poly3(source.attachmentPoints);
		if (source.posC != null)
			posC = new Vector3(source.posC);
	}

	protected TemperatureLabel(SerializationInfo info, StreamingContext context)
		: base(info, context)
	{
		// deserialize all data members
		this.posC = (Vector3) info.GetValue("posC", typeof(Vector3));
		this.attachmentPoints = (Poly3) info.GetValue("attachmentPoints", typeof(Poly3));
	}

	/// <summary>Determines whether this object is mutable by the specified modification.</summary>
	/// <param name="modification">the proposed modification type</param>
	/// <returns>true</returns>
	public override bool IsMutableBy(Modifications modification)
	{
		// These modifications are refused because the label is bound to one point on its parent
		// plot.
		if (FlagSet.AnyFlagsSet(modification, Modifications.Deletion | Modifications.MovingToAnotherSection |
			Modifications.MultipleSelection | Modifications.Merge | Modifications.ChangeOfCompTypes))
			return false;
		return true;
	}

	protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
	{
		base.OnAppliedData(eventArgs);
		UpdateTextFromWorld();
	}

	/// <summary>Copies this object.</summary>
	/// <returns>A deep copy of this object</returns>
	public override object Clone()
	{
		// A clone gets a new Guid and no parent, so it stands apart from the source. CloneUndo
		// keeps the Guid so undo entries still match this object.
		return new TemperatureLabel(this) { objectGuid = Guid.NewGuid(), Parent = null };
	}

	/// <summary>Copies this object in a way that new copies of the underlying objects in the undolist are recreated,
	/// but the copy of the object itself remains the same object.
	/// This is important to be able to work with Guids in the undolists.</summary>
	/// <returns>A deep copy of the object itself, not the underlying objects</returns>
	public override object CloneUndo()
	{
		return new TemperatureLabel(this);
	}

	/// <summary>Returns the localized type name of this object.</summary>
	/// <param name="nameCase">The desired type name case</param>
	/// <returns>The localized type name of this object.</returns>
	public override string GetTypeName(TypeNameCase nameCase)
	{
		switch (nameCase)
		{
		case TypeNameCase.SingularLower:
			return ResourceHelper.GetString("strTemperatureLabelLowerSingular");
		case TypeNameCase.SingularUpper:
			return ResourceHelper.GetString("strTemperatureLabelUpperSingular");
		case TypeNameCase.Plural:
			return ResourceHelper.GetString("strTemperatureLabelUpperPlural");
		default:
			return base.GetTypeName(nameCase);
		}
	}

	/// <summary>Serializes the data of this object. This is part of the ISerializable pattern.</summary>
	public override void GetObjectData(SerializationInfo info, StreamingContext context)
	{
		base.GetObjectData(info, context);
		// serialize all data members
		info.AddValue("posC", this.posC);
		info.AddValue("attachmentPoints", attachmentPoints);
	}


	/// <summary>Inserts a 2D representation of this object into the passed ViewMan.</summary>
	/// <param name="viewMan">ViewMan in which this object is to be visually reproduced</param>
	public override void Insert2DRep(ViewMan2D viewMan)
	{
		try
		{
			// Labels that are not view specific are drawn only in the top view.
			if (!IsViewSpecific && !(viewMan is ViewManTopView))
				return;
			ViewManSection viewManSection = viewMan as ViewManSection;
			TemperatureLabelProperties tp = this.TextLabelProps;
			TextProperties tProp = this.TextProps;
			if (tp == null || tProp == null)
				return;
			// The label's anchor is the translation of its own transformation; the leader line
			// runs from attachmentPoints[0] to it.
			Vector3 brPoint = this.transformation.ExtractTranslate();
			Vector3 itemPoint = (Vector3)brPoint.Clone();
			Vector3 arrowPoint = (Vector3)brPoint.Clone();
			// The view's unit axes are mapped into world space so the frame lines up with the
			// screen even when the view is rotated. The differences keep the world length of one
			// view unit.
			Vector3 vZeroW = viewMan.ViewManCtoWC(Vector3.zeroVector);
			Vector3 vXW = viewMan.ViewManCtoWC(Vector3.unitX);
			Vector3 vYW = viewMan.ViewManCtoWC(Vector3.unitY);
			Vector3 tUpVector = vYW - vZeroW;
			Vector3 tHorzVector = vXW - vZeroW;
			if (tUpVector == null || tHorzVector == null)
				return;	// ouch, something very wrong
			TextProperties textProps = tProp;
			TemperatureLabelProperties labelProps = tp;
			double height = rectHeight;
			double width = rectWidth;
			// Unscaled text has its size in view units, so it is multiplied by the view scale to
			// get world units before the frame is placed.
			if (!textProps.TextData.Scaled)
			{
				height *= viewMan.Scale;
				width *= viewMan.Scale;
			}
			// Moves the frame origin against the alignment so the frame covers the text. For
			// example, centred text of width 4 moves the origin back by 2 along the view's x
			// direction.
			switch (textProps.TextData.HAlign)
			{
			case HAlignment.Center:
				arrowPoint -= tHorzVector * (0.5 * width); break;
			case HAlignment.Right:
				arrowPoint -= tHorzVector * width; break;
			}
			switch (textProps.TextData.VAlign)
			{
			case VAlignment.Middle:
				arrowPoint -= tUpVector * (0.5 * height); break;
			case VAlignment.Top:
				arrowPoint -= tUpVector * height; break;
			}

			// now draw
			if (width > 1e-05)
			{   // insert line
				if (viewManSection != null)
					viewManSection.InsertLineSegmentNoClip(this, arrowPoint, arrowPoint + tHorzVector * width, labelProps.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.EnableSelection | V2DObjectBehaviorFlags.EnableWorldPostProcessing);
				else
					viewMan.InsertLineSegment(this, arrowPoint, arrowPoint + tHorzVector * width, labelProps.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.EnableSelection | V2DObjectBehaviorFlags.EnableWorldPostProcessing);
			}

			if (brPoint != null)
			{
				// No leader line is drawn when the label sits on its attachment point. It is drawn
				// one priority below the label and the text one above, so the text stays on top.
				if (!brPoint.NearEqual(attachmentPoints[0]))
				{
					if (viewManSection != null)
						viewManSection.InsertLineSegmentNoClip(this, attachmentPoints[0], brPoint, labelProps.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.EnableSelection | V2DObjectBehaviorFlags.EnableWorldPostProcessing,
							drawingPriority - 1);
					else
						viewMan.InsertLineSegment(this, attachmentPoints[0], brPoint, labelProps.LineProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.EnableSelection | V2DObjectBehaviorFlags.EnableWorldPostProcessing, drawingPriority - 1);
				}
			}
			// insert text at the label position
			if (tProp.Text.Length > 0)
				viewMan.InsertText(this, itemPoint, textProps, rectHeight, rectWidth,
					V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.EnableSelection | V2DObjectBehaviorFlags.EnableWorldPostProcessing, drawingPriority + 1);
		}
		catch (Exception e)
		{
			// Any failure skips the rest of the drawing for this label and is only logged at debug
			// level.
			Logging.Log(null, e.StackTrace, LoggingType.Debug);
		}
	}

	/// <summary>overrides OnParentChanged to update the text</summary>
	/// <param name="eventArgs">Event arguments that have to be passed</param>
	protected override void OnParentChanged(BaseObjectEventArgs eventArgs)
	{
		// Calls the base parent-changed handler before refreshing the text for the new parent.
		base.OnParentChanged(eventArgs);
		UpdateTextFromWorld();
	}

	/// <summary>overrides OnParentTransformed to manage the attachment points</summary>
	/// <param name="eventArgs">Event arguments that have to be passed</param>
	protected override void OnParentTransformed(BaseObjectEventArgs eventArgs)
	{
		base.OnParentTransformed(eventArgs);

		BaseObjectEventDescription desc = eventArgs.Description;
		switch (desc)
		{
		case BaseObjectEventDescription.ObjectTranslated:
			this.attachmentPoints.Translate(eventArgs.Data as Vector3);
			break;
		case BaseObjectEventDescription.ObjectRotated:
			BaseObjectEventDataRotated edr = eventArgs.Data as BaseObjectEventDataRotated;
			if (edr != null)
				this.attachmentPoints.Rotate(edr.Center, edr.Axis, edr.Angle);
			break;
		case BaseObjectEventDescription.ObjectMirrored:
			BaseObjectEventDataMirrored edm = eventArgs.Data as BaseObjectEventDataMirrored;
			if (edm != null)
			{
				// The mirror plane passes through the event centre, with the normalised axis as
				// its normal.
				Matrix4 mirror = Matrix4.Mirror(new Plane(edm.Axis.Normalized(), edm.Center));
				this.attachmentPoints.Transform(mirror);
			}
			break;
		case BaseObjectEventDescription.ObjectTransformed:
			Matrix4 trafo = eventArgs.Data as Matrix4;
			if (trafo != null)
				this.attachmentPoints.Transform(trafo);
			break;
		default:
			break;
		}
	}

	/// <summary>Gets the properties of this object.</summary>
	[AssignableProperty(typeof(ResourceHelper), "strCommonProps", AssignablePropertyType.Property)]
	public TemperatureLabelProperties TextLabelProps
	{
		get { return objectProps.GetTypedObject(typeof(TemperatureLabelProperties)) as TemperatureLabelProperties; }
	}

	private void UpdateTextFromWorld()
	{
		TemperatureLabelProperties tp = TextLabelProps;
		TextProperties tProp = base.TextProps;
		if (tp == null || tProp == null)
			return;

		// Refreshes the text from the stored posC, not from the label's current position, so
		// moving the label frame does not change which plot point is sampled.
		TemperatureLabel.UpdateItemText(Parent, posC, tp, tProp);

		// Must run after the text is set: the world rectangle is measured from the new text, and
		// Insert2DRep uses rectHeight and rectWidth to place the frame.
		tProp.UpdateWorldDimensions(Application.ActiveView, ref rectHeight, ref rectWidth);
	}

	/// <summary>Updates the texts of all TemperatureLabel objects in the passed collection.</summary>
	/// <param name="doc">the associated label document</param>
	/// <param name="items">the items whose labels should be updated</param>
	internal static void UpdateItemTexts(Document doc, BaseObjectCollList items)
	{
		bool doUnlock = false;
		try
		{
			// View managers are locked during the batch. The finally block unlocks them only if
			// this call locked them, so an outer lock is left alone.
			doUnlock = doc.DisableAllViewMans(ViewManEnableToggleFlags.EnableLocking);
			BaseObjectCollList dims = new BaseObjectCollList();
			foreach (BaseObject bo in items)
			{
				if (bo is TemperatureLabel)
					dims.Add(bo);
			}
			// If the items hold no labels, nothing is changed.
			if (dims.Count < 1)
				return;

			//find parent
			Plot2DElement ppe = Plot2DElement.GetPlotData2DFromList(items);

			// Every label found is moved under the one plot found for the whole set. Each is then
			// removed and inserted again so its view drawings show the new text.
			foreach (TemperatureLabel lbl in dims)
			{
				lbl.Parent = ppe;
				lbl.UpdateTextFromWorld();
				doc.ViewManRemove(lbl, false);
				doc.ViewManInsert(lbl, false);
			}
		}
		catch (Exception e)
		{
			Logging.Log(null, e.StackTrace, LoggingType.Debug);
		}
		finally
		{
			if (doUnlock)
				doc.EnableAllViewMans(true);
		}
	}

	/// <summary>Updates the text of a TemperatureLabel, either from the fixed temperature
	/// or from the temperature of the parent plot at the passed position.</summary>
	internal static void UpdateItemText(BaseObject parent, Vector3 position,
		TemperatureLabelProperties tlp, TextProperties tProp)
	{
			String posString = "";
				
			// With AutoTemp off, the typed Temperature is shown rounded to two places, for example
			// 21.456 gives "21.46°C".
			if (!tlp.AutoTemp)
				tProp.Text = Math.Round(tlp.Temperature,2) + "°C" ;
				
			else
			{
				// Shown as the text when the parent is not a Plot2DElement or no temperature
				// exists at that point.
				posString = "?";
				Plot2DElement p2d = parent as Plot2DElement;
				if (p2d != null)
				{
					double temp = 0.0;
					// Reads the plot temperature at the x and y of posC only. On success the value
					// is stored in Temperature, so switching AutoTemp off later keeps the last
					// value read.
					if (p2d.GetPlotTemperature(new Vector2(position), ref temp))
					{
						tlp.Temperature = temp;
						temp = Math.Round(temp,2);
						posString = temp.ToString() + "°C";
					}
				}	
				tProp.Text = posString;
			}	
	}

	/// <summary>Creates a closed outline with rounded ends from the given information.</summary>
	/// <param name="vPtn">start position</param>
	/// <param name="upV">vector in upward direction, length must be regarded!</param>
	/// <param name="dirV">vector in horizontal direction, length must be regarded!</param>
	/// <param name="temp">length of the outline</param>
	/// <param name="height">height of the outline</param>
	static Poly3 GetArrowGeom(Vector3 vPtn, Vector3 upV, Vector3 dirV, double temp, double height)
	{
		// Gives null for zero length or height. The outline is a rectangle whose ends are half
		// circles of radius 0.5 * height, each split into 12 points.
		if (Util.NearZero(temp) || Util.NearZero(height))
			return null;

		double thirdTemp = 0.3 * height;
		Vector3 ppt = vPtn + upV * (0.5 * height) + dirV * thirdTemp;//cornerVec
		Vector3 ypt = vPtn + dirV * (temp - thirdTemp) + upV * (0.5 * height);

		Arc2 arc2l = new Arc2(0.5 * height, 0.5 * height, 0.0, 0.5 * Math.PI, Math.PI);
		Arc2 arc2r = new Arc2(0.5 * height, 0.5 * height, 0.0, 1.5 * Math.PI, Math.PI);

		Poly2 arcPointsl = arc2l.Discretize(false, 12);
		Poly2 arcPointsr = arc2r.Discretize(false, 12);

		Geometry.Poly3 geom = new Geometry.Poly3();
		foreach (Vector2 v2 in arcPointsl.Points)
			geom.Points.Add(ppt + dirV * v2.x + upV * v2.y);
		int bmci = geom.Points.Add(vPtn + dirV * (0.5 * temp));
		foreach (Vector2 v2 in arcPointsr.Points)
			geom.Points.Add(ypt + dirV * v2.x + upV * v2.y);
		int idx = geom.Points.Add(vPtn + upV * height + dirV * (0.5 * temp));
		geom.Closed = true;
		return geom;
	}

	/// <summary>Creates a closed rectangular outline from the given information.</summary>
	/// <param name="vPtn">start position</param>
	/// <param name="upV">vector in upward direction, length must be regarded!</param>
	/// <param name="dirV">vector in horizontal direction, length must be regarded!</param>
	/// <param name="temp">length of the outline</param>
	/// <param name="height">height of the outline</param>
	static Poly3 NewArrowGeom(Vector3 vPtn, Vector3 upV, Vector3 dirV, double temp, double height)
	{
		// Four corners going counter-clockwise from vPtn; the length is scaled by dirV and the
		// height by upV.
		Geometry.Poly3 geom = new Geometry.Poly3() { Closed = true };
		int idx = geom.Points.Add(vPtn.Clone() as Vector3);
		int idxTemp = geom.Points.Add(vPtn + dirV * temp);
		int idxTemp2 = geom.Points.Add(vPtn + upV * height + dirV * temp);
		int idxTemp3 = geom.Points.Add(vPtn + upV * height);

		return geom;
	}
}
}
