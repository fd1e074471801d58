using System;
using System.Drawing;

namespace DraraLio.Fem2DHeat.Plot
{
	/// <summary>
	/// Summary description for the PlotManager class.
	/// </summary>
	public class PlotManager
	{
		#region privates
		MeFemThermEvents.OnPlotWtoDcEventHandler onPlotWtoDcEventHandler;
		Graphics graphics;
		int ySize = 0;
		PointF minCoord = new PointF(0, 0);
		/// <summary>
		/// Pixel margin kept between the plot and the device border.
		/// </summary>
		const int DISTANCE = 4;
		object wcToDcObject = null;
		float scaleFactor = 1f;
		/// <summary>
		/// Band limits of the colour ramp; cc5 divides each band so the ramp reaches 1 at its last
		/// step. Example: step 249 gives G = 249 / 249 = 1.
		/// </summary>
		const int cc1 = 250;
		const int cc2 = 500;
		const int cc3 = 750;
		const float cc5 = 249f;
		#endregion

		public float elementScalFactor = 1f;

		/// <summary>
		/// Farbmodus für Temperaturausgabe
		/// </summary>
		public enum eColor
		{
			/// <summary>
			/// Rot
			/// </summary>
			R = 0,
			/// <summary>
			/// Grün
			/// </summary>
			G = 1,
			/// <summary>
			/// Blau
			/// </summary>
			B = 2
		}

		/// <summary>
		/// Constructor with graphics and window measures
		/// </summary>
		/// <param name="g">Graphics for output</param>
		/// <param name="minCoord">left bottom corner of world</param>
		/// <param name="worldSize">world size</param>
		/// <param name="viewSize">view size</param>
		public PlotManager(Graphics g, PointF minCoord, PointF worldSize, PointF viewSize)
		{
			graphics = g;
			// The smaller factor is used so that both axes fit the view and keep their aspect
			// ratio.
			float factorX = viewSize.X / worldSize.X;
			float factorY = viewSize.Y / worldSize.Y;

			this.scaleFactor = Math.Min(factorX, factorY);
			// Device y grows downward, so iGetDCy subtracts the scaled world y from this height.
			ySize = (int)viewSize.Y;

			this.minCoord = minCoord;
		}

        /// <summary>
        /// Intended for use with the OnWcToDC event: scaleFactor stays 1 and ySize 0, so the
        /// built-in conversion would not fit a view.
        /// </summary>
        public PlotManager(Graphics g, object wcToDcObject)
        {
            graphics = g;
            this.wcToDcObject = wcToDcObject;
        }

        /// <summary>
        /// Returns the color for specified step (min. 0 - max. 999)
        /// </summary>
        /// <param name="c">Color for R, G and B</param>
        /// <param name="step">Step for T (min. 0 - max. 999)</param>
        /// <returns></returns>
        public static float GetColor(eColor c, int step)
		{
			// Steps are clamped to 1..999, so temperatures out of range show the end colours.
			if (step < 1)
				step = 1;
			if (step > 999)
				step = 999;
			float colVal = 0;
            if (step < cc1)	// BLUE to CYAN - from 0 to 250
			{
				switch (c)
				{
					case eColor.R:
						colVal = 0;
						break;
					case eColor.G:
						colVal = step / cc5;
						break;
					case eColor.B:
						colVal = 1f;
						break;
				}
			}
			else if (step < cc2)	// CYAN to GREEN - from 250 to 500
			{
				switch (c)
				{
					case eColor.R:
						colVal = 0;
						break;
					case eColor.G:
						colVal = 1;
						break;
					case eColor.B:
						colVal = 1.0f - (step - cc1) / cc5;
						break;
				}
			}
			else if (step < cc3)   // GREEN to YELLOW - from 500 to 750
			{

				switch (c)
				{
					case eColor.R:
						colVal = (step - cc2) / cc5;
						break;
					case eColor.G:
						colVal = 1;
						break;
					case eColor.B:
						colVal = 0;
						break;
				}
			}
			else	// YELLOW to RED
			{
				switch (c)
				{
					case eColor.R:
						colVal = 1;
						break;
					case eColor.G:
						colVal = 1.0f - (step - cc3) / cc5;
						break;
					case eColor.B:
						colVal = 0;
						break;
				}
			}
			return colVal;
		}

		#region convert WC - DC

		/// <summary>
		/// On wc to dc event
		/// </summary>
		public event MeFemThermEvents.OnPlotWtoDcEventHandler OnWcToDC
		{
			add { onPlotWtoDcEventHandler += value; }
			remove { onPlotWtoDcEventHandler -= value; }
		}

		/// <summary>
		/// Clamped to 0..255 like an alpha channel value.
		/// </summary>
		int transparenceFactor = 0xFF;

		/// <summary>
		/// Get or set the transparence factor
		/// </summary>
		public int TransparenceFactor
		{
			get { return transparenceFactor; }
			set
			{
				if (value < 0)
					transparenceFactor = 0;
				else if (value > 0xFF)
					transparenceFactor = 0xFF;
				else
					transparenceFactor = value;
			}
		}

		int iGetDCx(float value)
		{
			// Convert.ToInt32 rounds to nearest with ties to even, not truncating like a cast.
			return System.Convert.ToInt32((value - minCoord.X) * scaleFactor) + DISTANCE;
		}

		int iGetDCy(float value)
		{
			return ySize - System.Convert.ToInt32((value - minCoord.Y) * scaleFactor) - DISTANCE;
		}

		/// <summary>
		/// World Coordinate to Device Coordinate
		/// </summary>
		/// <param name="fx">x-coord</param>
		/// <param name="fy">y-coord</param>
		/// <returns>converted point</returns>
		public System.Drawing.Point WCtoDC(float fx, float fy)
		{
			// A subscribed handler replaces the built-in scaling completely and receives
			// wcToDcObject as sender.
			if (onPlotWtoDcEventHandler != null)
			{
				Point p;
				onPlotWtoDcEventHandler(this.wcToDcObject, fx, fy, out p);
				return p;
			}
			return new Point(iGetDCx(fx), iGetDCy(fy));
		}

		public Graphics G
		{
			get { return graphics; }
		}

		public float Scale
		{
			get { return scaleFactor; }
		}

		#endregion

		#region for neutral file and calc of isothermes

		public const int COLOR_CNT_SEPERATS = 1000;

        /// <summary>
        /// Same mapping as PlotElementList.CalcColor, but without an instance; minTemp and scaleT
        /// are passed in.
        /// </summary>
        public static Color CalcColor(float temperature, float minTemp, float scaleT)
        {
            float step = (temperature - minTemp) * scaleT;
            float red = PlotManager.GetColor(PlotManager.eColor.R, (int)step);
            float green = PlotManager.GetColor(PlotManager.eColor.G, (int)step);
            float blue = PlotManager.GetColor(PlotManager.eColor.B, (int)step);
            int r = (int)(255.0f * red);
            int g = (int)(255.0f * green);
            int b = (int)(255.0f * blue);
            return Color.FromArgb(r, g, b);
        }

        #endregion

    }
}
