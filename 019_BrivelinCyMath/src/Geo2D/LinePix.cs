/*
 * Holds a line segment between two integer pixel points and tests pixel-level questions on it:
 * nearness of a point, its position between the ends, a rounded length, and equality in either
 * direction.
 */
using System.Drawing;

using Brivelin.PrilaZo;

namespace Brivelin.CyMath.Geo2D
{
	public class LinePix
	{
		public Point p1;
		public Point p2;

		public LinePix()
		{
			p1	= new Point();
			p2	= new Point();
		}

		public LinePix(int x1, int y1, int x2, int y2)
		{
			p1	= new Point(x1, y1);
			p2	= new Point(x2, y2);
		}

		public LinePix(Point p1, Point p2)
		{
			this.p1	= new Point(p1.X, p1.Y);
			this.p2	= new Point(p2.X, p2.Y);
		}

		public LinePix(LinePix l2)
		{
			if (l2 == null)
			{
				throw new BaseArgumentNullException("l2", "LinePix");
			}

			p1	= new Point(l2.p1.X, l2.p1.Y);
			p2	= new Point(l2.p2.X, l2.p2.Y);
		}

		public object Clone()
		{
			return new LinePix(this);
		}

		/// <summary>
		/// Vertical or horizontal lines first reject points off their single column or row. Then
		/// the distance to the line through p1 and p2 must be under 1.05. For p1=(0,0), p2=(4,2),
		/// point (2,2): |2*2-4*2|/sqrt(20) ≈ 0.89, so true. Coincident ends give false.
		/// </summary>
		public bool Contains(Point point)
		{
			Point dif = new Point();
			dif.X = p2.X - p1.X;
			dif.Y  = p2.Y - p1.Y;

			double a  = dif.Y;
			double b  = -dif.X;

			if (dif.X == 0)
			{
				if (point.X != p1.X)
				{
					return false;
				}
			}

			if (dif.Y == 0)
			{
				if (point.Y != p1.Y)
				{
					return false;
				}
			}

			double d  = a * a + b * b;
			if (d > 0.000001)
			{
				return Util.Abs(a * (point.X - p1.X) + b * (point.Y - p1.Y)) / Util.Sqrt(d) < 1.05;
			}
			
			return false;
		}

		/// <summary>
		/// Gives 1 at p1 and 0 at p2. It uses X, or Y when both ends share an X. For example,
		/// p1.X=10, p2.X=0 and point.X=5 give 0.5. Coincident ends give 0.
		/// </summary>
		public double SectionIndicator(Point point)
		{
			double fDenom = p1.X - p2.X;
			if (Util.Abs(fDenom) > 0.00001)
			{
				return (point.X - p2.X) / fDenom;
			}
			else
			{
				fDenom = p1.Y - p2.Y;
				
				if (Util.Abs(fDenom) > 0.00001)
				{
					return (point.Y - p2.Y) / fDenom;
				}
				else
				{
					return 0;
				}
			}
		}

		public int Length
		{
			get
			{
				double dx = Util.Round(p2.X - (double)p1.X);
				double dy = Util.Round(p2.Y - (double)p1.Y);
				double dTemp = Util.Sqrt(dx * dx + dy * dy);

				return Util.RoundToInt(dTemp);
			}
		}

		#region General Methods

		public override bool Equals(object obj)
		{
			LinePix l2 = obj as LinePix;

			if (l2 != null)
			{
				if	(
					(l2.p1 == p1 && l2.p2 == p2)
					||
					(l2.p2 == p1 && l2.p1 == p2)
					)
				{
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// XOR ignores order, so lines that Equals matches in reverse still hash alike.
		/// </summary>
		public override int GetHashCode()
		{
			return p1.GetHashCode() ^ p2.GetHashCode();
		}

		#endregion
	}
}
