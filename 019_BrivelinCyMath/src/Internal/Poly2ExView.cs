/*
 * Wraps a Poly2Ex polygon and keeps a parallel list of per-contour flags (marked and enabled),
 * adding one flag entry whenever a contour is added, so flag index i belongs to contour i. The
 * internal bool constructor sets single-contour mode: AddPoint then grows contour 0 point by
 * point, AddContour throws, and IsEnabled returns one fixed flag. Implicit conversions hand out
 * the wrapped polygon, its contour list or contour 0. Two views are equal when they wrap the same
 * polygon instance.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
namespace Brivelin.CyMath.Internal
{
	internal class Poly2ExView
	{
		/// <summary>
		/// Flags for one contour, stored in contourStates at the same index as its contour.
		/// </summary>
		private class ContourState
		{
			public bool Marked;

			public bool Enabled = true;
		}

		/// <summary>
		/// Value IsEnabled returns for every index in single-contour mode; only the constructor
		/// sets it, and SetEnabled does not change it.
		/// </summary>
		private bool singleEnabled;

		private bool singleContour;

		private System.Collections.ArrayList contourStates;

		private Poly2Ex polygon;

		public bool IsEmpty
		{
			get
			{
				return this.polygon.ContourCount == 0;
			}
		}

		public BBox2 BBox
		{
			get
			{
				if (this.polygon.ContourCount == 0)
				{
					return new BBox2();
				}
				if (this.polygon.ContourCount == 1)
				{
					return this.GetContour(0).GetBBox();
				}
				// With two or more contours no box is built and null is returned.
				return null;
			}
		}

		public int ContourCount
		{
			get
			{
				return this.polygon.ContourCount;
			}
		}

		public int PointCount
		{
			get
			{
				// Counts the points of contour 0 only.
				return this.polygon.Contours[0].PointCount;
			}
		}

		public bool IsSingleContour
		{
			get
			{
				return this.singleContour;
			}
		}

		public Poly2 this[int index]
		{
			get
			{
				return this.GetContour(index);
			}
		}

		public Poly2ExView() : this(false)
		{
		}

		public Poly2ExView(Poly2Ex polygon)
		{
			if (polygon == null)
			{
				throw new BaseArgumentNullException(StringTable.Get(4870));
			}
			this.singleContour = false;
			this.singleEnabled = false;
			this.contourStates = new System.Collections.ArrayList();
			this.polygon = polygon;
			for (int i = 0; i < polygon.ContourCount; i++)
			{
				this.contourStates.Add(new Poly2ExView.ContourState());
			}
		}

		public Poly2ExView(Poly2List contours)
		{
			if (contours == null)
			{
				throw new BaseArgumentNullException(StringTable.Get(7463));
			}
			this.singleContour = false;
			this.singleEnabled = false;
			this.contourStates = new System.Collections.ArrayList();
			this.polygon = new Poly2Ex(contours);
			for (int i = 0; i < this.polygon.ContourCount; i++)
			{
				this.contourStates.Add(new Poly2ExView.ContourState());
			}
		}

		/// <summary>
		/// Starts with no contours and no flag entries; the first AddPoint call creates both.
		/// </summary>
		internal Poly2ExView(bool singleContour)
		{
			this.singleContour = singleContour;
			this.singleEnabled = singleContour;
			this.contourStates = new System.Collections.ArrayList();
			this.polygon = new Poly2Ex();
		}

		public bool IsMarked(int index)
		{
			return ((Poly2ExView.ContourState)this.contourStates[index]).Marked;
		}

		public void SetMarked(int index, bool value)
		{
			((Poly2ExView.ContourState)this.contourStates[index]).Marked = value;
		}

		public void Clear()
		{
			this.polygon.Contours.Clear();
			// Clearing both lists keeps flag indexes aligned with contour indexes.
			this.contourStates.Clear();
		}

		public void AddPoint(double x, double y)
		{
			this.AddPoint(new Vector2(x, y));
		}

		public void AddPoint(Vector2 point)
		{
			// The first point is stored three times so the contour is a triangle from the start.
			// Adding A, B, C, D gives [A,A,A], then [A,B,A], then [A,B,C], then [A,B,C,D].
			if (this.polygon.ContourCount == 0)
			{
				Poly2 contour = new Poly2();
				contour.Points.Add(point);
				contour.Points.Add(point);
				contour.Points.Add(point);
				this.polygon.AddContour(contour);
				this.contourStates.Add(new Poly2ExView.ContourState());
				return;
			}
			// Slot 1 still equal to point 0 means it is unfilled. If a new point equals point 0,
			// this check still holds on the next call and that point is overwritten.
			if (this.polygon.Contours[0].Points[0] == this.polygon.Contours[0].Points[1])
			{
				this.polygon.Contours[0].Points[1] = point;
				return;
			}
			// Reached only once slot 1 is filled: the next point fills slot 2 while it still
			// equals point 0.
			if (this.polygon.Contours[0].Points[0] == this.polygon.Contours[0].Points[2])
			{
				this.polygon.Contours[0].Points[2] = point;
				return;
			}
			this.polygon.Contours[0].Points.Add(point);
		}

		public void AddContour(Poly2 contour)
		{
			if (this.singleContour)
			{
				throw new SystemException(StringTable.Get(7396));
			}
			this.polygon.AddContour(contour);
			this.contourStates.Add(new Poly2ExView.ContourState());
		}

		public Poly2 GetContour(int index)
		{
			return this.polygon.Contours[index];
		}

		public double GetX(int index)
		{
			return this.polygon.Contours[0].Points[index].x;
		}

		public double GetY(int index)
		{
			return this.polygon.Contours[0].Points[index].y;
		}

		public bool IsEnabled(int index)
		{
			if (this.singleContour)
			{
				// In single-contour mode the index is not used.
				return this.singleEnabled;
			}
			return ((Poly2ExView.ContourState)this.contourStates[index]).Enabled;
		}

		public void SetEnabled(int index, bool value)
		{
			((Poly2ExView.ContourState)this.contourStates[index]).Enabled = value;
		}

		public override bool Equals(object obj)
		{
			if (!(obj is Poly2ExView))
			{
				return false;
			}
			Poly2ExView other = (Poly2ExView)obj;
			// Compares references only, so views with different flags over the same polygon are
			// equal.
			return (object)this.polygon == (object)other.polygon;
		}

		public override int GetHashCode()
		{
			return this.polygon.GetHashCode();
		}

		public static implicit operator Poly2Ex(Poly2ExView view)
		{
			return view.polygon;
		}

		public static implicit operator Poly2List(Poly2ExView view)
		{
			return view.polygon.Contours;
		}

		/// <summary>
		/// Gives only contour 0; any other contours are not part of the result.
		/// </summary>
		public static implicit operator Poly2(Poly2ExView view)
		{
			return view.GetContour(0);
		}
	}
}
