using System;
using System.Drawing;
using Brivelin.CyGUI.Properties;
using Brivelin.CyGUI.Drawing.CustomHatches;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Drawing
{
    /// <summary>
    /// Provides global drawing tables and drawing helper functions.
    /// </summary>
    public sealed class DrawUtil
    {
        #region Constants

        public const int MinDrawingPriority = 0;
        public const int InitialDrawingPriority = 10;
        public const int MaxDrawingPriority = 20;

        #endregion

        #region Construction

        /// <summary>
        /// Warns compiler about non default private constructor.
        /// </summary>
        private DrawUtil()
        {
            // do nothing
        }

        #endregion

        #region Member Variables

        /// <summary>
        /// Defines the global variables for customtext and associated coordinate
        /// transformation.
        /// </summary>
        private static TextVariableList globalTextVariables = new TextVariableList();

        /// <summary>
        /// Defines the global DIN linestyle table.
        /// </summary>
        private static readonly DINLineStyleTable lineStyleTable = new DINLineStyleTable();

        /// <summary>
        /// Defines the global GDI linestyle table.
        /// </summary>
        private static GDIDeviationLineStyleList gdiDeviationLineStyleList =
            new GDIDeviationLineStyleList();

        /// <summary>
        /// Defines the global (and modifiable) hatch database.
        /// </summary>
        private static CustomHatchDatabase chatchDatabase = 
                  new CustomHatchDatabase();

        /// <summary>
        /// Contains the hatches which are actually in use for drawing purposes.
        /// </summary>
        private static UsedCustomHatches usedCustomHatches =
                  new UsedCustomHatches();

        #endregion

        #region Colors

        public static readonly System.Drawing.Color HighlightColor = System.Drawing.Color.Green;

        /// <summary>
        /// Creates a paler color from the given <paramref name="intenseColor"/>.
        /// </summary>
        /// <param name="intenseColor">Original color</param>
        /// <returns>A paler color from the given <paramref name="intenseColor"/>
        /// </returns>
        public static Color PaleColorFrom(Color intenseColor)
        {
            // Takes the channels out of the packed ARGB value; alpha is put back unchanged.
            int nColor = intenseColor.ToArgb();
            byte nBlue = (byte)(nColor);
            byte nGreen = (byte)(nColor >> 8);
            byte nRed = (byte)(nColor >> 16);
            byte nAlpha = (byte)(nColor >> 24);
            // Moves each channel two thirds of the way toward 255 using integer division. A
            // channel of 0 becomes 170 and 255 stays 255, so the result never goes over a byte.
            nBlue = (byte)(nBlue + (255 - nBlue) * 2 / 3);
            nGreen = (byte)(nGreen + (255 - nGreen) * 2 / 3);
            nRed = (byte)(nRed + (255 - nRed) * 2 / 3);
            // The channels are put back in ARGB layout: blue in the low byte, alpha in the high
            // byte.
            return Color.FromArgb(nBlue | (nGreen << 8) | (nRed << 16) | (nAlpha << 24));
        }

        #endregion

        #region Points & Rectangles

        /// <summary>
        /// Computes the rectangle which encloses the array of given points.
        /// </summary>
        /// <param name="points">Points to be checked for</param>
        /// <returns>Computed rectangle</returns>
        public static Rectangle ComputeBounds(Point[] points)
        {
            // The extremes start at the opposite limits, so the first point always replaces them.
            int xMin = int.MaxValue;
            int yMin = int.MaxValue;
            int xMax = int.MinValue;
            int yMax = int.MinValue;
            foreach (Point point in points)
            {
                if (point.X < xMin)
                {
                    xMin = point.X;
                }
                if (point.X > xMax)
                {
                    xMax = point.X;
                }
                if (point.Y < yMin)
                {
                    yMin = point.Y;
                }
                if (point.Y > yMax)
                {
                    yMax = point.Y;
                }
            }
            // Width and height are max minus min, so one point gives a zero-sized rectangle. For
            // example, (1,2) and (4,7) give X 1, Y 2, width 3, height 5.
            return new Rectangle(xMin, yMin, xMax - xMin, yMax - yMin);
        }
        #endregion //Rectangles

        #region Coordinate Transformations

        /// <summary>
        /// Computes the actual values of a given unscaled value depending on factors
        /// like the scale and the active view.
        /// </summary>
        /// <param name="scale">
        /// The scale factor 
        /// </param>
        /// <param name="viewScale">
        /// The scale of the active view 
        /// </param>
        /// <param name="unscaledValue">
        /// The value to be scaled 
        /// </param>
        /// <returns></returns>
        public static float ComputeAktivViewScaleValue(
            double scale,
            double viewScale,
            float unscaledValue)
        {
            try
            {
                // The value is multiplied by viewScale and scale and divided by the fixed divisor.
                // With viewScale 1 and scale equal to that divisor, 10 stays 10.
                return (float)(unscaledValue * viewScale / 3937.038874321845 * scale);
            }
            catch (Exception ex)
            {
                Logging.Log(null, ex.StackTrace, LoggingType.Error);
                // On failure the unscaled value is returned, so callers always get a number.
                return unscaledValue;
            }
        }
        #endregion //Coordinate Transformations

        #region Properties

        /// <summary>
        /// Provides access to global variables for customtext and associated 
        /// coordinate transformation.
        /// </summary>
        public static TextVariableList GlobalTextVariables
        {
            get
            {
                return DrawUtil.globalTextVariables;
            }
        }

        /// <summary>
        /// Provides access to global DIN linestyle table.
        /// </summary>
        public static DINLineStyleTable LineStyleTable
        {
            get
            {
                return DrawUtil.lineStyleTable;
            }
        }

        /// <summary>
        /// Provides access to global GDI linestyle table.
        /// </summary>
        public static GDIDeviationLineStyleList GdiDeviationLineStyleList
        {
            get
            {
                return DrawUtil.gdiDeviationLineStyleList;
            }
        }

        /// <summary>
        /// Provides access to global hatch database.
        /// </summary>
        public static CustomHatchDatabase CHatchDatabase
        {
            get
            {
                return chatchDatabase;
            }
        }

        /// <summary>
        /// Gibt an, welche CustomHatches in Verwendung sind.
        /// </summary>
        public static UsedCustomHatches UsedCustomHatches
        {
            get
            {
                return usedCustomHatches;
            }
        }

        #endregion
    }
}
