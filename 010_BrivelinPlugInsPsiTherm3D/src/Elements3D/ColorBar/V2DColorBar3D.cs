using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Resources;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;

using DraraLio;
using DraraLio.Fem2DHeat.Plot;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.ColorBar
{
	[Serializable]
	public class V2DColorBar3D : V2DObject
	{
		private PlotElementList plotDataRef = null;
		V2DColorBarProperties propsRef = null;

		//---------------------------------------------------------------------
		// Construction/Destruction
		//---------------------------------------------------------------------

		public V2DColorBar3D(PlotElementList plotData, V2DColorBarProperties props, V2DObjectBehaviorFlags behaviorFlags) 
			: base(behaviorFlags)
		{
			propsRef = props;
			plotDataRef = plotData;
		}

		//---------------------------------------------------------------------

		public V2DColorBar3D(V2DColorBar3D source)
			: base(source)
		{
			// The copy shares the same plot data and properties instances; no copy of them is
			// made.
			propsRef = source.propsRef;
			plotDataRef = source.plotDataRef;
		}

		//---------------------------------------------------------------------
		// FOR BINARY SERIALIZATION
		//---------------------------------------------------------------------

		protected V2DColorBar3D(System.Runtime.Serialization.SerializationInfo info, 
			System.Runtime.Serialization.StreamingContext context) : base (info, context)
		{
		}
		static Vector2 tmpPnt2 = new Vector2();
		//---------------------------------------------------------------------
		// Public Methods
		//---------------------------------------------------------------------

		/// <summary>
		/// Calculates the objects bounding box.
		/// </summary>
		/// <param name="viewMan">The BaseObjects owner.</param>
		/// <param name="viewMap">The view map.</param>
		/// <returns>The objects bounding box.</returns>
		public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			// The bounds come from the legend position and size in propsRef, where Draw paints.
			double minX = propsRef.pos.x;
			double minY = propsRef.pos.y - propsRef.size.y;
			double maxX = propsRef.pos.x + propsRef.size.x;
			double maxY = propsRef.pos.y;
			return new V2DBoundingBox(new BBox2(minX, minY, maxX, maxY));
		}

		/// <summary>
		/// Calculates the drawing rectangle.
		/// </summary>
		/// <param name="viewMan">The BaseObjects owner.</param>
		/// <param name="viewMap">The view map.</param>
		/// <returns>The drawing rectangle.</returns>
		public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			V2DBoundingBox boundingBox = GetBoundingBox(viewMan, viewMap);
			if (viewMan != null)
			{
				double scale = viewMan.Scale;
			}

			return boundingBox;
		}

		/// <summary>
		/// Try convert the object to lines.
		/// </summary>
		/// <returns>A line2 collection representating the object.</returns>
		public override Line2List GetLines()
		{
			if (Visible || DrawSelectedOnly)
			{
				return new Line2List();
			}

			return null;
		}
		/// <summary>
		/// Factory method for creating a base object.
		/// </summary>
		/// <param name="viewMan2D">The view manager.</param>
		/// <returns>Always null.</returns>
		public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
		{
			// Both arguments are validated even though no object is ever created.
			if (viewMan2D == null)
				throw new BaseArgumentNullException ("viewMan");
			if (viewMan2D.ViewManDoc == null)
				throw new BaseNullReferenceException ("viewMan2D.ViewManDoc");

			return null;
		}

		//---------------------------------------------------------------------
		// Drawing
		//---------------------------------------------------------------------
		/// <summary>
		/// Draw the object by the Draw method or a subclassed implementation.
		/// This method checks the objects properties before calling the plain Draw method.
		/// </summary>
		/// <param name="viewMap">The viewMap used for transformations.</param>
		/// <param name="graphics">The graphics port to draw upon.</param>
		/// <param name="drawingFlags">The drawing flags.</param>
		public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags)
		{
			if (Visible == false)
				return;

			// With DrawSelectedOnly set, drawing happens only when the highlighted-only mode also
			// applies and the owner is highlighted.
			if (DrawSelectedOnly == true && !(DrawHighlightedOnly && owner != null && owner.IsHighlighted))
				return;
            
			if (DrawHighlightedOnly != false && owner != null && owner.IsHighlighted == false)
				return;

			// Any exception during drawing is swallowed, so a faulty legend cannot interrupt the
			// rest of the view repaint.
			try
			{
				Draw(viewMap, graphics);
			}
			catch
			{			
			}
		}

		/// <summary>
		/// Draw the object as selected.
		/// </summary>
		/// <param name="viewMap">The viewMap used for transformations.</param>
		/// <param name="graphics">The graphics port to draw upon.</param>
		public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
		{
			if (Visible || DrawSelectedOnly)
			{
				try
				{
					PlotManager plotMan = new PlotManager (graphics, viewMap);
					plotMan.OnWcToDC +=new DraraLio.MeFemThermEvents.OnPlotWtoDcEventHandler(OnPlotWtoDC);
				}
				catch
				{			
				}
			}
		}
		//---------------------------------------------------------------------
		// Snap/Select
		//---------------------------------------------------------------------

		/// <summary>
		/// Snap to a point of this objcet.
		/// </summary>
		/// <param name="viewMap">The viewmap to use.</param>
		/// <param name="point">The point to snaot from.</param>
		/// <param name="snapPoint">The merker for the point found.</param>
		/// <param name="distance">the max distance for snapping.</param>
		/// <returns>true if snapped, false otherwise.</returns>
		public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance)
		{
			return false;
		}

		/// <summary>
		/// Snap to a line of this objcet.
		/// </summary>
		/// <param name="viewMap">The viewmap to use.</param>
		/// <param name="point">The point to snaot from.</param>
		/// <param name="snapLine">The marker for the line.</param>
		/// <param name="snapPoint">The marker for the point.</param>
		/// <param name="distance">the max distance for snapping.</param>
		/// <returns>true if snapped, false otherwise.</returns>
		public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, double distance)
		{
			return false;
		}

		/// <summary>
		/// Description for SelectByPoint.
		/// </summary>
		/// <param name="viewMap">The viewmap to use.</param>
		/// <param name="point">The point to select from.</param>
		/// <param name="distance">the max distance for selection.</param>
		/// <returns>true if selected, false otherwise.</returns>
		public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance)
		{
			return false;
		}

		/// <summary>
		/// Select object by drawing rectangle and fuzz.
		/// Leads to a point selection.
		/// </summary>
		/// <param name="viewMap">The viewMap used for transformations.</param>
		/// <param name="rect">The world rectangle.</param>
		/// <param name="distance">The fuzz. Contains the distance to rectangle center.
		/// If selected and selRect is empty, we do a point select. 
		/// If selected and distance is less than fuzz we do a window select.
		/// If selected and distance is greater than fuzz we do a inside select.
		/// </param>
		/// <returns>True if the object is selected, false otherwise.</returns>
		public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance)
		{
			return false;
		}
		//---------------------------------------------------------------------
		// Edit
		//---------------------------------------------------------------------

		/// <summary>
		/// Clone the current object.
		/// </summary>
		/// <returns>The cloned object.</returns>
		public override object Clone()
		{
			return new V2DColorBar3D(this);
		}

		/// <summary>
		/// Transform the lines item points using the matrix.
		/// </summary>
		/// <param name="matrix">The matertransformation matrix.</param>
		public override void Transform(Matrix4 matrix)
		{
			try
			{
				// Only the translation and the in-plane rotation of the X axis go to the plot
				// data. Any scale in the matrix is dropped by the normalize.
				float dx = (float)(matrix.Origin.x);
				float dy = (float)(matrix.Origin.y);
				
				Vector3 v  = new Vector3 (1, 0, 0);
				v.TransformDirection (matrix);
				double len = v.Normalize();
				float rx = (float)v.x;
				float ry = (float)v.y;
				
				plotDataRef.Translate2D (dx, dy, rx, ry);
			}
			catch (Exception ex)
			{
				// Only the stack trace is logged; the exception message is not recorded.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		//---------------------------------------------------------------------
		// Protected Methods
		//---------------------------------------------------------------------
		/// <summary>
		/// Draw the color bar.
		/// </summary>
		/// <param name="viewMap">The viewMap used for transformations.</param>
		/// <param name="graphics">The graphics port to draw upon.</param>
		protected virtual void Draw(ViewMap2D viewMap, System.Drawing.Graphics graphics)
		{
			PlotElementList pld = plotDataRef;
			PlotManager pm = new PlotManager (graphics, viewMap);
			// Full opacity keeps the legend colours independent of the transparency used for the
			// plot itself.
			pm.TransparenceFactor = 255;
			// The handler routes the plot manager's world-to-device conversion through the view
			// map passed in as the sender.
			pm.OnWcToDC +=new DraraLio.MeFemThermEvents.OnPlotWtoDcEventHandler(OnPlotWtoDC);

			// The step width is clamped to at least 0.001 so the division below cannot be by zero
			// or a negative step.
			double isoDist = System.Math.Max (0.001, propsRef.isoStepDistance);
			double dist = (pld.maxT - pld.minT);
			// The step count is forced into 5..20 and the step width is then recomputed so the
			// steps exactly span minT..maxT. Example: minT 0, maxT 20, isoStepDistance 0.5 gives
			// 40 steps, clamped to 20, so isoDist becomes 1.0.
			long noSteps = (long)(dist / isoDist);
			if (noSteps > 20) noSteps = 20;
			if (noSteps < 5) noSteps = 5;
			isoDist = dist / noSteps;

			// The legend height is split evenly across the steps, and y decreases downward from
			// pos.
			double yYdelta = propsRef.size.y / noSteps;

			// Each band is coloured by the temperature at its middle, starting half a step below
			// maxT. With maxT 20 and isoDist 1 the bands take 19.5, 18.5, and so on.
			float val = pld.maxT - (float)(0.5 * isoDist);
			Vector2 pos = propsRef.pos;
			double szX = propsRef.size.x;
			// Each polygon covers one step, from i-1 to i steps below the top edge, so the
			// bands do not overlap.
			for(int i=1; i<=noSteps; i++)
			{
				Poly2 poly = new Poly2 ();
				int i00 = poly.Points.Add (new Vector2 (pos.x, pos.y-yYdelta*(i-1)));
				int i11 = poly.Points.Add (new Vector2 (pos.x+szX, pos.y-yYdelta*(i-1)));
				int i20 = poly.Points.Add (new Vector2 (pos.x+szX, pos.y-yYdelta*i));
				int i31 = poly.Points.Add (new Vector2 (pos.x, pos.y-yYdelta*i));
				poly.Closed = true;
				Color col = pld.CalcColor(val);
				val -= (float)isoDist;
				
				Point [] pnts = new Point [poly.Points.Count];
				for (int k=0; k<poly.Points.Count; k++)
					pnts [k] = viewMap.ViewManCtoDC(poly.Points [k]);
				using (SolidBrush brush = new SolidBrush (col))
					graphics.FillPolygon(brush, pnts);
			}
		}

		//---------------------------------------------------------------------
		// Private Methods
		//---------------------------------------------------------------------
		void OnPlotWtoDC(object _vman, float x, float y, out System.Drawing.Point pnt)
		{
			// This reuses one static vector for every call, so the handler is not reentrant across
			// threads.
			tmpPnt2.x = x;
			tmpPnt2.y = y;
			pnt = ((ViewMap2D)_vman).ViewManCtoDC (tmpPnt2);
		}
	}
}
