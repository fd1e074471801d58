/*
 * Draws a vertical color legend for a temperature plot as a canvas object. It keeps references to
 * a PlotElementList and a V2DColorBarProperties that are shared with its creator and with any
 * copies. Its box comes from the properties' pos and size. Draw splits the plot's minT to maxT
 * span into 5 to 20 bands and fills each band with the color the plot data computes for that
 * band's middle value. The bar cannot be snapped to or selected, and Transform moves the
 * referenced plot data, not the bar's own position.
 */
using System;
using System.Diagnostics;
using System.Runtime.Serialization;

using System.Drawing;
using System.Drawing.Drawing2D;


using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using DraraLio.Fem2DHeat.Plot;

namespace Brivelin.PlugIns.PsiTherm.Elements.ColorBar
{
	[Serializable]
	public class V2DColorBar : V2DObject
	{
		private PlotElementList plotDataRef;
		private V2DColorBarProperties propsRef;

		// --- Constructors ---

		public V2DColorBar(PlotElementList plotData, V2DColorBarProperties props,
			V2DObjectBehaviorFlags behaviorFlags) : base(behaviorFlags)
		{
			propsRef = props;
			plotDataRef = plotData;
		}
		/// <summary>
		/// Copies share the same plot data and properties objects as the source, so a change
		/// through one is seen by all.
		/// </summary>
		public V2DColorBar(V2DColorBar source) : base(source)
		{
			propsRef = source.propsRef;
			plotDataRef = source.plotDataRef;
		}
		/// <summary>
		/// Only base-class data is restored here and written by GetObjectData, so both references
		/// are null after deserialization.
		/// </summary>
		protected V2DColorBar(SerializationInfo info, StreamingContext context) :
			base(info, context)
		{
		}

		// --- Inherited Methods ---

		private static Vector2 wcPoint = new Vector2();
		/// <summary>
		/// The box comes from propsRef.pos and size, where Draw actually paints.
		/// </summary>
		public override V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			// pos is the top-left corner, and the box extends down by size.y. For example, pos
			// (1,5) and size (0.5,3) give x from 1 to 1.5 and y from 2 to 5.
			BBox2 bBox = new BBox2(propsRef.pos.x, propsRef.pos.y - propsRef.size.y,
				propsRef.pos.x + propsRef.size.x, propsRef.pos.y);
			return (new V2DBoundingBox(bBox));
		}

		public override V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap)
		{
			// The returned rectangle is the bounding box unchanged.
			V2DBoundingBox rect = GetBoundingBox(viewMan, viewMap);
			if (viewMan != null)
			{

				double distance = viewMan.Scale;
			}
			return rect;
		}

		public override Line2List GetLines()
		{
			// Returns an empty list when the bar is visible or drawn selected-only, and null
			// otherwise.
			if (Visible || DrawSelectedOnly == true)
				return (new Line2List());
			else return null;
		}

		public override BaseObject CreateBaseObject(ViewMan2D viewMan2D)
		{
			// Check for any incorrect method parameters
			if (viewMan2D == null)
				throw new BaseArgumentNullException("ViewMan2DX: missing a ViewMan2D object for creating a V2DPlotArea element");

			// Check if the view-manager belongs to a valid document
			if (viewMan2D.ViewManDoc == null)
				throw new BaseNullReferenceException("V2DColorBar:  Assertion failure");

			// Checks the view manager and its document, then returns null because the bar has no
			// base object.
			return null;
		}

		public override void Draw(ViewMap2D viewMap, Graphics graphics, V2DObjectDrawingFlags drawingFlags)
		{
			if (Visible == true)
			{
				// Paints when visible and either not in selected-only mode, or in highlighted-only
				// mode with a highlighted owner. Any exception from painting is swallowed.
				if ((!DrawSelectedOnly) ||
					((DrawHighlightedOnly == true) && (owner != null)
					&& (owner.IsHighlighted == true)))
				{
					if ((DrawHighlightedOnly == true) && (owner != null))
					{
						if (owner.IsHighlighted == false)
						{
							return;
						}
					}
					try
					{
						Draw(viewMap, graphics);
					}
					catch
					{
					}
				}
			} // endif Visible
		} // end Draw()

		public override void DrawSelected(ViewMap2D viewMap, Graphics graphics)
		{
			if ((Visible == true) || (DrawSelectedOnly == true))
			{
				try
				{
					PlotManager plotManager = new PlotManager(graphics, viewMap);
					plotManager.OnWcToDC += new DraraLio.MeFemThermEvents.OnPlotWtoDcEventHandler(plotManager_OnWcToDC);
				}
				catch
				{
				}
			} // endif Visible
		} // end DrawSelected()

		public override bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint,
			double distance)
		{
			return false;

		} // end SnapToPoint()

		public override bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine,
			Vector2 snapPoint, double distance)
		{
			return (false);

		} // end SnapToLine()


		public override bool SelectByPoint(ViewMap2D viewMap, Vector2 point,
			ref double distance)
		{

			return (false);

		} // end SelectByPoint()


		public override bool SelectByRect(ViewMap2D viewMap, BBox2 rect,
			ref double distance)
		{
			return (false);

		} // end SelectByRect()


		public override object Clone()
		{
			return new V2DColorBar(this);

		} // end Clone()


		/// <summary>
		/// The origin of the matrix, together with the x and y components of its transformed and
		/// normalized unit x direction, is passed to the shared plot data; the bar's properties are
		/// not changed.
		/// </summary>
		public override void Transform(Matrix4 matrix)
		{
			try
			{

				float Tx = (float)matrix.Origin.x;
				float Ty = (float)matrix.Origin.y;
				Vector3 veL = new Vector3(1, 0, 0);
				
				veL.TransformDirection(matrix);
				double Tb = veL.Normalize();
				float angle = (float)veL.x;
				float skew = (float)veL.y;

				plotDataRef.Translate2D(Tx, Ty, angle, skew);
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}

			return;
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		protected virtual void Draw(ViewMap2D viewMap, Graphics graphics)
		{
			PlotElementList plotData = plotDataRef;

			PlotManager plotManager = new PlotManager(graphics, viewMap);
			plotManager.TransparenceFactor = 255;
			plotManager.OnWcToDC += new DraraLio.MeFemThermEvents.OnPlotWtoDcEventHandler(plotManager_OnWcToDC);


			// The step is at least 0.001 so the division cannot be by zero. For example, minT -10,
			// maxT 20 and an iso step of 1 give a span of 30 and 30 steps, clamped to 20. The
			// value step becomes 1.5, each band is size.y/20 high, and the first color is sampled
			// at 19.25.
			double valueStep = Math.Max(0.001, propsRef.isoStepDistance);
			double valueSpan = Convert.ToDouble(plotData.maxT - plotData.minT);

			long steps = (long)(valueSpan / valueStep);
			if (steps > 20) steps = 20;
			if (steps < 5) steps = 5;

			valueStep = valueSpan / steps;

			double drawStep = propsRef.size.y / steps;

			// The topmost band shows the highest value, sampled half a step below maxT.
			float currentValue = plotData.maxT - (float)(0.5 * valueStep);

			Vector2 pos = propsRef.pos;
			double width = propsRef.size.x;

			// Each polygon covers one band, from colorCount-1 to colorCount steps below pos, so the
			// bands do not overlap.
			for (int colorCount = 1; colorCount <= steps; colorCount++)
			{
				Poly2 poly = new Poly2();

				int i0 = poly.Points.Add(new Vector2(pos.x, pos.y - drawStep * (colorCount - 1)));
				int i1 = poly.Points.Add(new Vector2(pos.x + width, pos.y - drawStep * (colorCount - 1)));
				int i2 = poly.Points.Add(new Vector2(pos.x + width, pos.y - drawStep * colorCount));
				int i3 = poly.Points.Add(new Vector2(pos.x, pos.y - drawStep * colorCount));
				poly.Closed = true;

				Color color = plotData.CalcColor(currentValue);
				currentValue -= (float)valueStep;
				
				Point[] graphicsPolyArray = new Point[poly.Points.Count];
				for (int i = 0; i < poly.Points.Count; i++)
				{
					// Band corners are given in world coordinates and mapped to device pixels
					// before filling.
					graphicsPolyArray[i] = viewMap.ViewManCtoDC(poly.Points[i]);
				}

				using (SolidBrush brush = new System.Drawing.SolidBrush(color))
					graphics.FillPolygon(brush, graphicsPolyArray);
			}
		} // end Draw()


		/// <summary>
		/// Reuses the one static wcPoint for every call rather than allocating a new one, and
		/// converts through the sender cast to ViewMap2D.
		/// </summary>
		void plotManager_OnWcToDC(object sender, float wcX, float wcY, out Point dcPos)
		{
			wcPoint.x = wcX;
			wcPoint.y = wcY;
			dcPos = ((ViewMap2D)sender).ViewManCtoDC(wcPoint);
		}
	}
}
