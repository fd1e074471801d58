/*
 * Keeps a planar surface as a Poly2Ex of contours, plus a parallel list with one ContourInfo per
 * contour that holds its convexity flags, so entry i describes contour i as long as contours are
 * added through this class. The public constructors wrap a given polygon or contour list and
 * create matching info entries. The internal constructor builds an empty surface whose fixed flag
 * makes AddContour throw and makes IsPointConvex return the flag itself. AddPoint grows the first
 * contour point by point, seeding it with three copies of the first point. Equality and hashing
 * follow the wrapped polygon object, and the implicit conversions hand that object or its parts
 * out directly.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;

namespace A
{
	/// <summary>
	/// Rovinna plocha tvorena sadou kontur.
	/// </summary>
	internal class ContourSurface
	{
		/// <summary>
		/// Returned by IsPointConvex in fixed mode; it is set equal to the fixed flag, so it is
		/// true exactly when the surface is fixed.
		/// </summary>
		private bool _defaultPointConvex;
		/// <summary>
		/// Only the internal constructor can set this; when true, AddContour throws.
		/// </summary>
		private bool _isFixed;
		/// <summary>
		/// Holds ContourInfo entries, one per contour in _polygon and in the same order; Clear,
		/// AddPoint and AddContour change both lists together.
		/// </summary>
		private System.Collections.ArrayList _contourInfos;
		private Poly2Ex _polygon;

		#region Kontruktory
		
		//*********************************************************************
		public ContourSurface()
			:this(false)
		{
		}

		//*********************************************************************
		public ContourSurface(Poly2Ex polygon)
		{
			if (polygon == null) {
				throw new BaseArgumentNullException("Poly2d");
			}
			_isFixed = false;
			_defaultPointConvex = false;
			_contourInfos = new System.Collections.ArrayList();
			_polygon = polygon;
			// One default entry per existing contour (Convex false, PointConvex true) keeps the
			// info list aligned with the contour indices.
			for (int i= 0; i<polygon.ContourCount; i++) {
				int n = _contourInfos.Add(new ContourInfo ());
			}
		}


		//*********************************************************************
		// Kontruktor pro plochu tvorenou po beznou sadou kontur ClassPoint
		//********************************************************************* 
		public ContourSurface(Poly2List contours)
		{
			if (contours == null) {
				throw new BaseArgumentNullException("Poly2List");
			}
			_isFixed = false;
			_defaultPointConvex = false;
			_contourInfos = new System.Collections.ArrayList();
			_polygon = new Poly2Ex(contours);
			// Counted after wrapping, so the info list matches however many contours the Poly2Ex
			// reports.
			for (int i= 0; i<_polygon.ContourCount; i++) {
				int n = _contourInfos.Add(new ContourInfo ());
			}
		}

		//*********************************************************************
		internal ContourSurface(bool isFixed)
		{
			_isFixed = isFixed;
			// With isFixed true, every IsPointConvex call returns true; with false, this default
			// is never read because IsPointConvex then uses the info list.
			_defaultPointConvex = isFixed;
			_contourInfos = new System.Collections.ArrayList();
			_polygon = new Poly2Ex();
		}
		#endregion

		#region Vlastnosti
		//*********************************************************************
		// Prazdna plocha
		//********************************************************************* 
		public bool IsEmpty
		{
			get
			{
				return (_polygon.ContourCount == 0);
			}
		}

		//*********************************************************************
		// Je-li plocha prazdna, bude tato property vracet prazdnou obalku, 
		//*********************************************************************
		// Je-li plocha tvorena jednou konturou, pak  property vraci obalku pro onu konturu 
		//*********************************************************************
		// Je-li plocha tvorena vice konturami, pak tato property vraci null
		public BBox2 BoundingBox
		{
			get
			{
				// Example: an empty surface gets a fresh BBox2, one contour gets that contour's
				// box, and two or more contours give null, so callers must check for null.
				if (_polygon.ContourCount == 0) {
					return new BBox2 ();
				} else if (_polygon.ContourCount == 1) {
					return GetContour (0).GetBBox ();	
				} 
				return null;

				}
		}


		//*********************************************************************
		public int ContourCount
		{
			get{
				return _polygon.ContourCount;
			}
		}

		//*********************************************************************
		public int PointCount
		{
			get{
				// Counts only the first contour's points, which is the contour AddPoint builds;
				// holes and further contours are not included.
				return _polygon.Contours [0].PointCount;
			}
		}

		//*********************************************************************
		public bool IsFixed
		{
			get{
				return _isFixed;
			}
		}

		//*********************************************************************
		public Poly2 this[int index]
		{
			get
			{
				return GetContour (index);
			}
		}
		#endregion

		#region Metody 

		//*********************************************************************
		// Jestli je kontura index konvexni
		//*********************************************************************
		public bool IsContourConvex (int index)
		{
			// The index selects a contour's entry; an index at or past the info list's count
			// throws from the ArrayList indexer.
			return ((ContourInfo)_contourInfos [index]).Convex;
		}

		//*********************************************************************
		// Nastaveni konvexity konture konvexní/nekonvexní
		public void SetContourConvex (int index, bool convex)
		{
			((ContourInfo)_contourInfos [index]).Convex = convex;
		}

		//*********************************************************************
		// Vymaze ploschu
		public void Clear ()
		{
			// Both lists are emptied together so contour and info indices stay aligned.
			_polygon.Contours.Clear ();
			_contourInfos.Clear ();
		
		}

		//*********************************************************************
		// Prida bod do ploschy
		public void AddPoint (double x, double y)
		{
			this.AddPoint (new Vector2 (x, y));
		}

		//*********************************************************************
		// Prida bod do ploschy 
		public void AddPoint (Vector2 point)
		{
			// The first point is stored three times so that slots 0, 1 and 2 exist before later
			// calls overwrite them; a matching info entry is added for the new contour.
			if (_polygon.ContourCount == 0) {
				Poly2 P = new Poly2 ();
				int cislo = P.Points.Add (point);
				P.Points.Add (point);
				int cislo2 = P.Points.Add (point);
				_polygon.AddContour (P);
				int cislo3 = _contourInfos.Add (new ContourInfo ());
				return;
			}
		
			// Slot 1 still equal to slot 0 means only the seed point is present, so the second
			// call overwrites slot 1; if that second point equals the first, the next call
			// overwrites slot 1 again.
			if (_polygon.Contours [0].Points [0] == _polygon.Contours [0].Points [1]) {
				_polygon.Contours [0].Points [1] = point;
				return;
			}
			// This check runs only once slot 1 holds the second distinct point, so slot 2 is
			// written by the third call.
			if (_polygon.Contours [0].Points [0] == _polygon.Contours [0].Points [2]) {
				_polygon.Contours [0].Points [2] = point;			
			} else {
				// From the fourth distinct point on, points are appended; e.g. A, B, C, D gives
				// the contour A, B, C, D.
				_polygon.Contours [0].Points.Add (point);
			}	
		}

		//*********************************************************************
		// Prida konturu do plochy
		public void AddContour (Poly2 contour)
		{
			if (_isFixed) {
				throw new System.SystemException ("Tento objekt je nezmenitelný z ciziho kodu.");
			}
			// The info entry is added right after the contour so both lists keep the same length.
			_polygon.AddContour (contour);
			int cislo = _contourInfos.Add (new ContourInfo ());
		}

		#endregion

		#region Pristup k elementum tridy 
		//*********************************************************************
		public Poly2 GetContour(int index)
		{
			return _polygon.Contours [index];
		}

		//*********************************************************************
		// Vraci souradnici X bodu index ploschy  
		public double GetX(int index)
		{
			return _polygon.Contours [0].Points [index].x;
		}

		//*********************************************************************
		// Vraci souradnici Y bodu index ploschy  
		public double GetY(int index)
		{
			return _polygon.Contours [0].Points [index].y;
		}

		//*********************************************************************
		// Vraci jestli je bod konvexni 	 
		public bool IsPointConvex(int index)
		{
			// The index picks a ContourInfo entry, not a point within a contour, so it must be
			// below ContourCount unless the surface is fixed.
			if (_isFixed) {
				return _defaultPointConvex; // Pri fixnim modu je to napevno nastaveno v konstruktoru 
			} else {
				return ((ContourInfo)_contourInfos [index]).PointConvex;
			}
		}

		//*********************************************************************
		// Nastaveni konvexity bodu 
		public void SetPointConvex(int index, bool convex)
		{
			((ContourInfo)_contourInfos [index]).PointConvex = convex;
		}

		#endregion


		//*********************************************************************
		// Porovnava plochu s druhou 
		public override bool Equals (object obj)
		{
			if (!(obj is ContourSurface))
				return false;
		
			ContourSurface T = (ContourSurface)obj;
			// Two surfaces are equal only when they wrap the very same polygon object; equal
			// geometry held in separate objects compares unequal.
			if (!ReferenceEquals (_polygon, T._polygon)) {
				return false;
			}
			return true;
		}

		//***********************************************************************
		public override int GetHashCode ()
		{
			// Hashing the same polygon object that Equals compares gives surfaces that are equal
			// the same hash.
			return _polygon.GetHashCode ();
		}

		//*********************************************************************
		// Interni pouziti v lib
		public static implicit operator Poly2Ex(ContourSurface surface)
		{
			// The wrapped object itself is returned, so contours added through it get no matching
			// ContourInfo entries.
			return surface._polygon;
		}
	
		//*********************************************************************
		public static implicit operator Poly2List(ContourSurface surface)
		{
			return surface._polygon.Contours;
		}

		//*********************************************************************
		public static implicit operator Poly2(ContourSurface surface)
		{
			// Yields only the first contour, so any further contours are left out of this
			// conversion.
			return surface.GetContour(0);
		}

		#region nestering
		/// <summary>
		/// Pouze pro vnitřní potřebu.
		/// </summary>
		private class ContourInfo
		{
			/// <summary>
			/// Defaults to false, while PointConvex defaults to true for every new contour.
			/// </summary>
			public bool Convex;
			public bool PointConvex = true;
		}

		#endregion
	}

}
