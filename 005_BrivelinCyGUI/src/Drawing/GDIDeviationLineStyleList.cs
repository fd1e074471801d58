/*
 * Holds an ordered list of deviation line styles, each built from a list of PointF steps, and
 * finds the one that belongs to a pen style number. The default constructor fills the list with
 * nine built-in patterns through Register, while the copy constructor takes the source's items
 * instead. GetGDIDeviationStyle finds a pattern only by its position, so the order in which Add
 * appends items decides which pen style value reaches which pattern.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Drawing
{
    /// <summary>
    /// Generate List of Samplestyles
    /// </summary>
    public class GDIDeviationLineStyleList
    {
        #region Member Variables
        /// <summary>
        /// Position in this list is the lookup key used by GetGDIDeviationStyle, so inserting or
        /// reordering items moves every pen style mapping after that point.
        /// </summary>
        private BaseList<GDIDeviationLineStyle> itemIntern =
            new BaseList<GDIDeviationLineStyle>();
        #endregion

        #region Construction
        public GDIDeviationLineStyleList()
        {
            // Appends the nine built-in patterns in a fixed order, so they take positions 0 to 8.
            this.Register();
        }

        public GDIDeviationLineStyleList(GDIDeviationLineStyleList source)
        {
            // Register is not called here, so the new list holds only the source's items, in the
            // source's order.
            this.itemIntern.CopyValuesFrom(source.itemIntern);
        }
        #endregion //Construction

        #region Properties
        /// <summary>
        /// Hands out the internal list itself, so changes a caller makes to it also change what
        /// GetGDIDeviationStyle returns.
        /// </summary>
        public BaseList<GDIDeviationLineStyle> GdiDeviationLineStyleList
        {
            get { return itemIntern; }
        }
        #endregion //Properties

        #region Methods
        /// <summary>
        /// Get Samplestyle by pen style and only Samplestyles
        /// </summary>
        /// <param name="penstyle"></param>
        /// <returns></returns>
        public GDIDeviationLineStyle GetGDIDeviationStyle(PenStyle penstyle)
        {
            int i = (int)penstyle;
            // Pen style values below 50 or above 70 are not deviation styles and give null.
            if (i < 50 || i > 70)
            {
                return null;
            }
            int index = i - 50;
            // When index equals Count the lookup still succeeds and returns the last item.
            if (index > itemIntern.Count)
            {
                return null;
            }
            // The value minus 51 is the list position; for example PenStyle value 53 gives index 3
            // and returns itemIntern[2].
            return this.itemIntern[index - 1];
        }

        /// <summary>
        /// Add new sample
        /// </summary>
        /// <param name="gdidevLineStyle"></param>
        public void Add(GDIDeviationLineStyle gdidevLineStyle)
        {
            // Appends at the end, so the new style is reached by pen style value 51 + its
            // position.
            this.itemIntern.Add(gdidevLineStyle);
        }

        /// <summary>
        /// Create new samplelist from points
        /// </summary>
        /// <param name="points"></param>
        public void Create(BaseList<PointF> points)
        {
            // Each call adds exactly one style, whose deviations are the given point list.
            GDIDeviationLineStyle penStyle = new GDIDeviationLineStyle();
            penStyle.Deviations = points;
            this.Add(penStyle);
        }

        private void Register()
        {
            //    x50
            BaseList<PointF> pointslist10 = new BaseList<PointF>();
            // Each point is one step of the pattern. Here the X values add up to 10 and the Y
            // values (1, -2, 1) add up to zero. The Y values add up to zero in every list built in
            // Register.
            pointslist10.Add(new PointF(3, 1));
            pointslist10.Add(new PointF(4, -2));
            pointslist10.Add(new PointF(3, 1));
            this.Create(pointslist10);
            //    x51
            BaseList<PointF> pointslist11 = new BaseList<PointF>();
            pointslist11.Add(new PointF(2f, 0));
            pointslist11.Add(new PointF(2, 2f));
            pointslist11.Add(new PointF(2, -2));
            this.Create(pointslist11);
            //    x52
            BaseList<PointF> pointslist12 = new BaseList<PointF>();
            pointslist12.Add(new PointF(2, -4));
            pointslist12.Add(new PointF(4, 8));
            pointslist12.Add(new PointF(2, -4));
            this.Create(pointslist12);
            //    x53
            BaseList<PointF> pointslist13 = new BaseList<PointF>();
            pointslist13.Add(new PointF(2, 0));
            pointslist13.Add(new PointF(2, -4));
            pointslist13.Add(new PointF(4, 8));
            pointslist13.Add(new PointF(2, -4));
            this.Create(pointslist13);
            //    x54
            BaseList<PointF> pointslist14 = new BaseList<PointF>();
            pointslist14.Add(new PointF(10, 0));
            pointslist14.Add(new PointF(3, -4));
            pointslist14.Add(new PointF(6, 8));
            pointslist14.Add(new PointF(3, -4));
            this.Create(pointslist14);
            //    x55
            BaseList<PointF> pointslist15 = new BaseList<PointF>();
            // This list has 13 irregular small steps, and its Y offsets still cancel out to zero.
            pointslist15.Add(new PointF(.9f, -.2f));
            pointslist15.Add(new PointF(3.8f, .4f));
            pointslist15.Add(new PointF(.5f, -.1f));
            pointslist15.Add(new PointF(1f, -.1f));
            pointslist15.Add(new PointF(2.3f, -.3f));
            pointslist15.Add(new PointF(.2f, .1f));
            pointslist15.Add(new PointF(1.2f, .2f));
            pointslist15.Add(new PointF(2.4f, .3f));
            pointslist15.Add(new PointF(.9f, -.2f));
            pointslist15.Add(new PointF(1f, -.1f));
            pointslist15.Add(new PointF(3, -.2f));
            pointslist15.Add(new PointF(1, .1f));
            pointslist15.Add(new PointF(1.5f, .1f));
            this.Create(pointslist15);
            //    x56
            BaseList<PointF> pointslist16 = new BaseList<PointF>();
            pointslist16.Add(new PointF(2.5f, -.2f));
            pointslist16.Add(new PointF(1f, .1f));
            pointslist16.Add(new PointF(.5f, -.1f));
            pointslist16.Add(new PointF(1.9f, .2f));
            pointslist16.Add(new PointF(3.3f, -.3f));
            pointslist16.Add(new PointF(.2f, .1f));
            pointslist16.Add(new PointF(1.4f, .2f));
            pointslist16.Add(new PointF(1.1f, .2f));
            pointslist16.Add(new PointF(.9f, -.1f));
            pointslist16.Add(new PointF(1f, -.1f));
            this.Create(pointslist16);
            //    x57
            BaseList<PointF> pointslist17 = new BaseList<PointF>();
            pointslist17.Add(new PointF(1f, .2f));
            pointslist17.Add(new PointF(1.5f, .1f));
            pointslist17.Add(new PointF(.5f, -.1f));
            pointslist17.Add(new PointF(.9f, -.1f));
            pointslist17.Add(new PointF(2f, -.1f));
            pointslist17.Add(new PointF(2.7f, -.4f));
            pointslist17.Add(new PointF(3.7f, .3f));
            pointslist17.Add(new PointF(1.4f, .1f));
            pointslist17.Add(new PointF(2.9f, -.2f));
            pointslist17.Add(new PointF(1, .1f));
            pointslist17.Add(new PointF(1.2f, .2f));
            pointslist17.Add(new PointF(1f, -.1f));
            this.Create(pointslist17);
            //    x70
            float a = 2.7716384f;
            float b = 1.1480503f;
            float c = 2.1213202f;
            float i = 3;
            float j = 15f;
            float k = j - i;
            float l = 2 * i;
            // Unlike the other patterns, these are absolute positions: 23 points from (0, 0) to
            // (l, 0), with k = 12 as the far height.
            PointF[] points = new PointF[]
            {
                new PointF(0, 0),
                new PointF(b, i - a),
                new PointF(c, i - c),
                new PointF(a, i - b),
                new PointF(i, i),
                new PointF(a, i + b),
                new PointF(i - a, k - b),
                new PointF(0, k),
                new PointF(i - a, k + b),
                new PointF(i - c, k + c),
                new PointF(i - b, k + a),
                new PointF(i, j),
                new PointF(i + b, k + a),
                new PointF(i + c, k + c),
                new PointF(i + a, k + b),
                new PointF(i + i, k),
                new PointF(i + a, k - b),
                new PointF(l - a, i + b),
                new PointF(l - i, i),
                new PointF(l - a, i - b),
                new PointF(l - c, i - c),
                new PointF(l - b, i - a),
                new PointF(l, 0)
            };
            BaseList<PointF> pointslist = new BaseList<PointF>();
            // Turns the 23 absolute points into 22 relative steps, matching the step form of the
            // lists above. For example, the first step is (b, i - a) - (0, 0) = (1.1480503,
            // 0.2283616). The X steps add up to 6 and the Y steps to 0.
            for (int x = 1; x < points.Length; x++)
            {
                pointslist.Add(new PointF(points[x].X - points[x - 1].X,
                                          points[x].Y - points[x - 1].Y));
            }
            // This pattern is added ninth, so it sits at position 8.
            this.Create(pointslist);
        }
        #endregion             //Methods
    }
}
