/*
 * Represents a single 2D marker point as a view object that can be drawn, snapped to, selected,
 * transformed and serialized. It holds a position vector and marker properties, gives a zero-size
 * bounding box, and draws a small X: plus or minus 2 device pixels on screen, and plus or minus
 * 0.02 coordinate units for hardcopy lines. CreateBaseObject turns the point into a BasePoint in
 * world coordinates. The serialization constructor and GetObjectData must use the same keys,
 * "RefPoint" and "MarkerProperties".
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore;

namespace Brivelin.CyCore.V2D
{
	[Serializable]
	public class V2DPoint: V2DObject
	{
		protected Vector2 point;
		protected MarkerProperties markerProperties;

		public Vector2 Point {get {return point;}}
		public MarkerProperties MarkerProps {get {return markerProperties;}}

		#region Konstruktoren / Destruktoren
		public V2DPoint(Vector2 point, MarkerProperties markerProperties, V2DObjectBehaviorFlags behaviorFlags):
			base(behaviorFlags)
		{
			this.point = new Vector2(point);
			this.markerProperties = markerProperties;
		}
		public V2DPoint(Vector2 point, MarkerProperties markerProperties, V2DObjectBehaviorFlags behaviorFlags,
			int priority): base(behaviorFlags, priority)
		{
			this.point = new Vector2(point);
			this.markerProperties = markerProperties;
		}
		public V2DPoint(V2DPoint source):base(source)
		{
			point = new Vector2(source.point);
			markerProperties = source.markerProperties;
		}
		protected V2DPoint(SerializationInfo info, StreamingContext context): base(info, context)
		{
			// The key must match the one written in GetObjectData, or deserialization fails.
			point = (Vector2)info.GetValue("RefPoint", typeof(Vector2));
			markerProperties = (MarkerProperties)info.GetValue("MarkerProperties", typeof(MarkerProperties));
		}
		#endregion

		#region Grundfunktionen
		public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			V2DBoundingBox boundingBox = new V2DBoundingBox();
			// Min and max both take the point, so the box has zero width and height.
			boundingBox.min.CopyValuesFrom(point);
			boundingBox.max.CopyValuesFrom(point);
			return boundingBox;
		}
		public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			// The drawing rectangle is the same as the bounding box, so it leaves no room for the
			// marker's pixel size.
			return GetBoundingBox(viewMan, viewMap);
		}
		#endregion

		#region Hardcopy-Linien
		public override Line2List GetLines()
		{
			// Returns null for a hidden object unless DrawSelectedOnly is set, so callers must
			// handle null.
			if ((Visible == false) && (DrawSelectedOnly == false)) return null;
			Line2List lines = new Line2List();
			// Two diagonals form an X; for a point at (1,1) they run from (0.98,0.98) to
			// (1.02,1.02) and from (0.98,1.02) to (1.02,0.98).
			lines.Add(new Line2(point.x-0.02, point.y-0.02, point.x+0.02, point.y+0.02));
			lines.Add(new Line2(point.x-0.02, point.y+0.02, point.x+0.02, point.y-0.02));
			return lines;
		}
		#endregion

		#region BaseObject
		public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
		{
			// The argument checks run before the DontSaveToSymbol test, so a null view manager
			// throws even when nothing would be saved.
			if (viewMan2D == null) throw new BaseArgumentNullException("viewMan2D");
			if (viewMan2D.ViewManDoc == null)
				throw new BaseNullReferenceException("viewMan2D.ViewManDoc");
			if (DontSaveToSymbol) return null;
			Point2DProperties props = new Point2DProperties(typeof(BasePoint), 0, markerProperties);
			// The position is lifted to a Vector3 and converted by ViewManCtoWC into world
			// coordinates.
			return new BasePoint(viewMan2D.ViewManDoc, // Document
				true, // Owned
				viewMan2D.ViewManCtoWC(new Vector3(point)), // Position
				props);
		}
		#endregion

		#region Grafik
		private void DrawPoint(ViewMap2D viewMap, Graphics graphics, Color color)
		{
			// The X spans 4 by 4 pixels around the device point, and the using block disposes the
			// pen.
			Point pt = viewMap.ViewManCtoDC(point);
			using (Pen pen = new Pen(color, 1))
			{
				Point ptFrom = new Point(pt.X-2,pt.Y-2);
				Point ptTo = new Point(pt.X+2,pt.Y+2);
				graphics.DrawLine(pen, ptFrom, ptTo);
				ptFrom = new Point(pt.X-2,pt.Y+2);
				ptTo = new Point(pt.X+2,pt.Y-2);
				graphics.DrawLine(pen, ptFrom, ptTo);
			}
		}
		public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags)
		{
			if (Visible == false) return;
			// With DrawSelectedOnly set, the point is drawn only when DrawHighlightedOnly is also
			// set and the owner exists and is highlighted.
			if ( (DrawSelectedOnly) && 
				( (DrawHighlightedOnly == false) || (owner == null) || (owner.IsHighlighted == false)) ) return;
			// Without an owner, DrawHighlightedOnly does not block drawing.
			if (DrawHighlightedOnly && (owner != null))
			{
				if (owner.IsHighlighted == false) return;
			}
			Color color = markerProperties.MarkerColor;
			// Highlight replaces the marker colour first, and Pale then fades whichever colour is
			// current, so both flags together give a pale highlight colour.
			if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Highlighted)) color = DrawUtil.HighlightColor;
			if (FlagSet.AllFlagsSet(drawingFlags, V2DObjectDrawingFlags.Pale)) color = DrawUtil.PaleColorFrom(color);
			DrawPoint(viewMap, graphics, color);
		}
		public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
		{
			// Hidden objects still draw here when DrawSelectedOnly is set.
			if ((Visible == false) && (DrawSelectedOnly == false)) return;
			// gemäß DrawAlwaysNormal Farbe auswählen
			if (DrawAlwaysNormal == false)
			{	// Selektionsfarbe
				DrawPoint(viewMap, graphics, Application.Settings.Selection.SelectionColor);
			}
			else
			{	// Normale Farbe, z.B. beim Bemaßungsstil
				Color color = markerProperties.MarkerColor;
				DrawPoint(viewMap, graphics, color);
			}
		}
		#endregion

		#region Selektion
		public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance)
		{
			// The test is inclusive, and the parameter point shadows the field, so the stored
			// position is read through this.point.
			if (distance >= point.GetDistanceTo(this.point))
			{
				// A null snapPoint makes this a plain hit test.
				if (snapPoint != null) snapPoint.CopyValuesFrom(this.point);
				return true;
			}
			return false;
		}
		public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, double distance)
		{
			return false;
		}
		public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance)
		{
			// SelectByPoint sets distance to the real gap on a hit; for example, a click at (3,4)
			// with the point at (0,0) and a limit of 10 sets distance to 5. On a miss, distance is
			// left unchanged.
			Vector2 snap = new Vector2();
			double dist = distance;
			if (SnapToPoint(viewMap, point, snap, dist))
			{
				distance = point.GetDistanceTo(snap);
				return true;
			}
			return false;
		}
		public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance)
		{
			return false;
		}
		#endregion

		#region Clone etc.
		public override Object Clone()
		{
			return new V2DPoint(this);
		}
		public override void Transform(Matrix4 matrix)
		{
			// The point is changed in place.
			point.Transform(matrix);
		}
		#endregion

		#region Implementation of ISerializable
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The base data is written first, then this class's two keys.
			base.GetObjectData (info, context);
			info.AddValue("RefPoint", point);
			info.AddValue("MarkerProperties", markerProperties);
		}
		#endregion
	}
}
