/*
 * Joins open 2D polyline pieces that meet end to end into a closed contour and stores the result
 * in poly2ExList. The caller fills poly2List and then calls JoinContours. That method takes the
 * first remaining piece as a seed chain and keeps attaching other pieces whose ends lie within
 * Tolerance of the chain's ends. AddPoint builds each joined candidate without repeated points,
 * and TakeIfLonger keeps a candidate only if it grew. With no closed chain the pieces go out as
 * open contours; with exactly one, it becomes the only contour.
 */
using System;
using System.Collections.Generic;

namespace A
{
	class ContourJoiner
	{
		private const double Tolerance = 1e-05;

		public Brivelin.PlugIns.PsiTherm3D.Elements3D.ISuperElement3D superElement;
		public Brivelin.CyMath.Geo3D.Poly3Ex poly3Ex;
		public Brivelin.CyMath.PlanePN planePN;
		public Brivelin.CyMath.Collections.Poly2List poly2List = new Brivelin.CyMath.Collections.Poly2List();
		public List<Brivelin.CyMath.Geo2D.Poly2Ex> poly2ExList = new List<Brivelin.CyMath.Geo2D.Poly2Ex>();
		public ContourJoiner(
			Brivelin.PlugIns.PsiTherm3D.Elements3D.ISuperElement3D superElement,
			Brivelin.CyMath.Geo3D.Poly3Ex poly3Ex,
			Brivelin.CyMath.PlanePN planePN)
		{
			this.superElement = superElement;
			this.poly3Ex = poly3Ex;
			this.planePN = planePN;
		}
		/// <summary>
		/// Skips index 0, so a point equal to the chain's first point is not counted as present and
		/// the chain can return to its start and close.
		/// </summary>
		private bool ContainsPoint(Brivelin.CyMath.Geo2D.Poly2 poly2, Brivelin.CyMath.Vector2 p)
		{
			int count = poly2.Points.Count;
			for(int i = 1; i < count; i++)
			{
				if(Brivelin.CyMath.Vector2.NearEqual(poly2.Points[i], p, Tolerance))
				{
					return true;
				}
			}
			return false;
		}
		/// <summary>
		/// Appends p unless it lies within Tolerance of the last point or of any point after the
		/// first, so the shared end of two joined pieces appears only once.
		/// </summary>
		private void AddPoint(Brivelin.CyMath.Geo2D.Poly2 poly2, Brivelin.CyMath.Vector2 p)
		{
			if(poly2.Points.Count < 1)
			{
				poly2.Points.Add(p);
			}
			else if(!this.ContainsPoint(poly2, p))
			{
				if(poly2.Points[poly2.Points.Count - 1].GetDistanceTo(p) > Tolerance)
				{
					poly2.Points.Add(p);
				}
			}
		}
		public void JoinContours()
		{
			// Removals happen on this new list, not on poly2List, which the zero-closed case reads
			// later.
			Brivelin.CyMath.Collections.Poly2List list = new Brivelin.CyMath.Collections.Poly2List(this.poly2List);
			List<Brivelin.CyMath.Geo2D.Poly2> closedPolys = new List<Brivelin.CyMath.Geo2D.Poly2>();
			int iterations = 0;
			while(list.Count > 0 && iterations++ < 10000)
			{
				Brivelin.CyMath.Collections.Poly2List _poly2List = new Brivelin.CyMath.Collections.Poly2List();
				// Cloned so that joining never edits a stored piece.
				Brivelin.CyMath.Geo2D.Poly2 poly2 = list[0].Clone() as Brivelin.CyMath.Geo2D.Poly2;
				poly2.Closed = false;
				if(poly2.Points.Count > 2)
				{
					// A piece of three or more points whose ends already meet is closed as it is
					// and goes into closedPolys without joining.
					if(poly2.Points[0].GetDistanceTo(poly2.Points[poly2.Points.Count - 1]) < Tolerance)
					{
						poly2.Closed = true;
						closedPolys.Add(poly2);
						list.Remove(list[0]);
						continue;
					}
				}
				#region 闭合代码
				Brivelin.CyMath.Collections.Poly2List temp = new Brivelin.CyMath.Collections.Poly2List();
				bool countZero;
				do
				{
					temp.Clear();
					Brivelin.CyMath.Vector2 _p0 = poly2.Points[0];
					Brivelin.CyMath.Vector2 _p1 = poly2.Points[poly2.Points.Count - 1];
					for(int i = 1; i < list.Count; i++)
					{
						if(!poly2.Closed)
						{
							Brivelin.CyMath.Geo2D.Poly2 poly_iter = list[i];
							if(!temp.Contains(poly_iter))
							{
								Brivelin.CyMath.Vector2 p0 = poly_iter.Points[0];
								Brivelin.CyMath.Vector2 p1 = poly_iter.Points[poly_iter.Points.Count - 1];
								// Example: chain (0,0),(1,0) and piece (1,1),(0,0) meet at _p0 and
								// the piece's last point, so the piece minus that point goes
								// first, giving (1,1),(0,0),(1,0).
								if(_p0.GetDistanceTo(p0) < Tolerance)
								{
									Brivelin.CyMath.Geo2D.Poly2 poly2Temp = new Brivelin.CyMath.Geo2D.Poly2();
									// Reverses the piece and leaves out its point 0, which equals
									// the chain's first point.
									for(int j = poly_iter.Points.Count - 1; j > 0; j--)
									{
										this.AddPoint(poly2Temp, poly_iter.Points[j]);
									}
									for(int j = 0; j < poly2.Points.Count; j++)
									{
										this.AddPoint(poly2Temp, poly2.Points[j]);
									}
									ContourJoiner.TakeIfLonger(ref poly2, temp, ref _p0, ref _p1, poly_iter, poly2Temp);
								}
								else if(_p0.GetDistanceTo(p1) < Tolerance)
								{
									Brivelin.CyMath.Geo2D.Poly2 poly2Temp = new Brivelin.CyMath.Geo2D.Poly2();
									for(int j = 0; j < poly_iter.Points.Count - 1; j++)
									{
										this.AddPoint(poly2Temp, poly_iter.Points[j]);
									}
									for(int j = 0; j < poly2.Points.Count; j++)
									{
										this.AddPoint(poly2Temp, poly2.Points[j]);
									}
									ContourJoiner.TakeIfLonger(ref poly2, temp, ref _p0, ref _p1, poly_iter, poly2Temp);
								}
								else if(_p1.GetDistanceTo(p0) < Tolerance)
								{
									Brivelin.CyMath.Geo2D.Poly2 poly2Temp = new Brivelin.CyMath.Geo2D.Poly2();
									for(int j = 0; j < poly2.Points.Count; j++)
									{
										this.AddPoint(poly2Temp, poly2.Points[j]);
									}
									for(int j = 1; j < poly_iter.Points.Count; j++)
									{
										this.AddPoint(poly2Temp, poly_iter.Points[j]);
									}
									// This branch and the next put the chain's points first and
									// then append the piece's points after the shared end point.
									ContourJoiner.TakeIfLonger(ref poly2, temp, ref _p0, ref _p1, poly_iter, poly2Temp);
								}
								else if(_p1.GetDistanceTo(p1) < Tolerance)
								{
									Brivelin.CyMath.Geo2D.Poly2 poly2Temp = new Brivelin.CyMath.Geo2D.Poly2();
									for(int j = 0; j < poly2.Points.Count; j++)
									{
										this.AddPoint(poly2Temp, poly2.Points[j]);
									}
									for(int j = poly_iter.Points.Count - 2; j >= 0; j--)
									{
										this.AddPoint(poly2Temp, poly_iter.Points[j]);
									}
									ContourJoiner.TakeIfLonger(ref poly2, temp, ref _p0, ref _p1, poly_iter, poly2Temp);
								}
								// Checked after every piece; once Closed is set, the rest of the
								// pass joins nothing.
								if(poly2.Points.Count > 2)
								{
									if((poly2.Points[0].GetDistanceTo(poly2.Points[poly2.Points.Count - 1])) < Tolerance)
									{
										poly2.Closed = true;
									}
								}
							}
						}
					}
					_poly2List.AddRange(temp);
					// No piece joined in this pass means the chain cannot grow, so an open chain
					// stops here.
					if(temp.Count <= 0)
					{
						break;
					}
					countZero = poly2.Closed;
				} while(!countZero);
				#endregion
				if(poly2.Closed)
				{
					closedPolys.Add(poly2);
				}
				// The seed and every piece joined into it leave the list whether or not the chain
				// closed.
				_poly2List.Add(list[0]);
				foreach(Brivelin.CyMath.Geo2D.Poly2 poly in _poly2List)
				{
					list.Remove(poly);
				}
			}
			if(closedPolys.Count == 0)
			{
				Brivelin.CyMath.Geo2D.Poly2Ex poly2Ex = new Brivelin.CyMath.Geo2D.Poly2Ex();
				foreach(Brivelin.CyMath.Geo2D.Poly2 poly2 in this.poly2List)
				{
					Brivelin.CyMath.Geo2D.Poly2 poly = new Brivelin.CyMath.Geo2D.Poly2(poly2);
					poly.Closed = false;
					poly2Ex.Contours.Add(poly);
				}
				this.poly2ExList.Add(poly2Ex);
			}
			else if(1 == closedPolys.Count)
			{
				Brivelin.CyMath.Geo2D.Poly2Ex poly2Ex = new Brivelin.CyMath.Geo2D.Poly2Ex();
				Brivelin.CyMath.Geo2D.Poly2 poly2 = closedPolys[0];
				// Drops the repeated first point at the end, since Closed now marks the closure.
				if(poly2.Points.Count > 2)
				{
					if(poly2.Points[0].GetDistanceTo(poly2.Points[poly2.Points.Count - 1]) < Tolerance)
					{
						poly2.Points.RemoveAt(poly2.Points.Count - 1);
						poly2.Closed = true;
					}
				}
				poly2Ex.AddContour(closedPolys[0]);
				this.poly2ExList.Add(poly2Ex);
			}
		}
		/// <summary>
		/// The ref parameters move the caller's chain and its ends in place, so later pieces in the
		/// same pass are matched against the new ends. Example: chain (0,0),(1,0) plus piece
		/// (1,0),(1,1) gives three points, more than two, so the chain becomes (0,0),(1,0),(1,1).
		/// </summary>
		private static void TakeIfLonger(
			ref Brivelin.CyMath.Geo2D.Poly2 poly2Base,
			Brivelin.CyMath.Collections.Poly2List temp,
			ref Brivelin.CyMath.Vector2 baseP0,
			ref Brivelin.CyMath.Vector2 baseP1,
			Brivelin.CyMath.Geo2D.Poly2 poly,
			Brivelin.CyMath.Geo2D.Poly2 poly2Temp)
		{
			// A candidate no longer than the chain added no new point, so the piece is not
			// recorded in temp.
			if(poly2Temp.Points.Count > poly2Base.Points.Count)
			{
				temp.Add(poly);
				poly2Base = poly2Temp;
				baseP0 = poly2Base.Points[0];
				baseP1 = poly2Base.Points[poly2Base.Points.Count - 1];
			}
		}
	}
}
