/*
 * Sorts the faces of a room's volume solid by the z component of their plane normal and sums the
 * areas of walls, ceilings, floors, jamb walls and roofs. Each constructor calls _Init once per
 * room, and _Init adds to the totals. The list constructor therefore yields sums over all BRoom
 * entries, while _solid ends up holding the last room's solid. A jamb wall is a vertical face that
 * shares a nearly horizontal edge with a roof face but no edge with any ceiling face, and it
 * counts only in AreaJambWall.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// This object contains the bill of diverse areas of a room.
	/// </summary>
	public class RoomBillOfQuantities
	{
		Solid _solid;

		double _areaOfWalls;
		double _areaOfCeilings;
		double _areaOfFloor;
		double _areaOfJambWalls;
		double _areaOfRoof;

		/// <summary>
		/// An opening counts only when its area reaches this threshold, less a 0.00001 tolerance;
		/// smaller openings stay part of the face area.
		/// </summary>
		double minArea = 2.5;

		/// <summary>
		/// Gets the wall areas. 
		/// </summary>
		public double AreaWall
		{
			get { 
				return(_areaOfWalls); 
			}
		}
		/// <summary>
		/// Gets the ceilings areas. 
		/// </summary>
		public double AreaCeilings
		{
			get { 
				return(_areaOfCeilings); 
			}
		}
		/// <summary>
		/// Gets the floor areas. 
		/// </summary>
		public double AreaFloor
		{
			get { 
				return(_areaOfFloor); 
			}
		}
		/// <summary>
		/// Gets the jamb walls areas. 
		/// </summary>
		public double AreaJambWall
		{
			get { 
				return(_areaOfJambWalls); 
			}
		}
		/// <summary>
		/// Gets the roof areas. 
		/// </summary>
		public double AreaRoof
		{
			get { 
				return(_areaOfRoof); 
			}
		}
		/// <summary>
		/// Create a new <see cref="RoomBillOfQuantities"/> with specified room.
		/// </summary>
		public RoomBillOfQuantities(BRoom room)
		{
			_solid = room.VolumeSolid;
			_Init();
		}
		/// <summary>
		/// Create a new <see cref="RoomBillOfQuantities"/> with the rooms of the specified object list.
		/// </summary>
		public RoomBillOfQuantities(BaseObjectCollList objList)
		{
			// Entries that are not BRoom are skipped, and an empty list leaves every total at
			// zero.
			IIBaseObjectEnumerator enumerator2 = objList.GetEnumerator();

			try
			{
				while (enumerator2.MoveNext())
				{
					// Cast the BaseObject to BRoom
					BRoom room = enumerator2.Current as BRoom;

					// Check if the cast worked
					if (null != room)
					{
						_solid = room.VolumeSolid;
						_Init();
					}
				}
			}
				
			finally
			{
				IDisposable d = enumerator2 as IDisposable;
				if(d != null)
				{
					d.Dispose();
				}
			}
		}

		/// <summary>
		/// Takes the first contour as the outline and later contours as openings. Example: an
		/// outline of 12.0 with holes of 2.0 and 3.0 gives 12.0 - 3.0 = 9.0, since 2.0 is below
		/// minArea. Any exception makes the whole list count as 0.
		/// </summary>
		double getArea(Poly3ExList facesPlanes)
		{
			try
			{
				double area = 0;

				foreach(Poly3Ex poly3 in facesPlanes)
				{
					area += poly3.Contours[0].Area;
					for(int n=1; n<poly3.Contours.Count; n++)
					{
						double area1 = poly3.Contours[n].Area;
						if(area1 > minArea - 0.00001)
						{
							area -= area1;
						}
					}
				}

				return area;
			}
			catch
			{
				return 0;
			}
		}

		/// <summary>
		/// Two faces touch when an edge of the first joins the same two points as an edge of the
		/// second in reverse order, within 1e-5. First-face edges rising more steeply than maxAngle
		/// above horizontal are skipped, and zero-length edges are ignored.
		/// </summary>
		private bool hasOneSamePlane(Poly3Ex poly, Poly3Ex poly2, double maxAngle)
		{
			Poly3 ct1 = poly.Contours[0];
			Poly3 ct2 = poly2.Contours[0];
			double dist_epsilon = 1.0e-5;

			for(int i=0; i<ct1.Points.Count; i++)
			{
				int nextI = i+1;
				if(nextI>=ct1.Points.Count)
				{
					nextI = 0;
				}
				Vector3 vi0 = ct1.Points[i];
				Vector3 vi1 = ct1.Points[nextI];
				Vector3 dif = vi1 - vi0;
				if(Util.Abs(dif.Length)<dist_epsilon)
				{
					continue;
				}
				double h = Util.Sqrt(dif.x*dif.x + dif.y*dif.y);
				if(Util.Abs(Util.Atan2(dif.z, h)) > maxAngle)
				{
					continue;
				}
				for(int j=0; j<ct2.Points.Count; j++)
				{
					int nextJ = j+1;
					if(nextJ>=ct2.Points.Count)
					{
						nextJ = 0;
					}
					Vector3 vj0 = ct2.Points[j];
					Vector3 vj1 = ct2.Points[nextJ];
					if(Util.Abs((vj1 - vj0).Length)<dist_epsilon)
					{
						continue;
					}
					if(vi0.GetDistanceTo(vj1)<dist_epsilon)
					{
						if(vi1.GetDistanceTo(vj0)<dist_epsilon)
						{
							return (true);
						}
					}
				}
			}
			return (false);
		}

		private Poly3Ex hasSamePlanes(Poly3Ex poly, Poly3ExList planes, double maxAngle)
		{
			foreach(Poly3Ex p in planes)
			{
				if (hasOneSamePlane (poly, p, maxAngle))
					return (p);
			}
			return (null);
		}

		private void _Init()
		{
			Poly3ExList walls = new Poly3ExList();
			Poly3ExList ceilings = new Poly3ExList();
			Poly3ExList floors = new Poly3ExList();
			Poly3ExList jambWalls = new Poly3ExList();
			Poly3ExList roofs = new Poly3ExList();

			double epsilon = 1.0e-5;

			foreach(Poly3Ex poly in _solid.FacesPolys())
			{
				Vector3 norm = poly.GetPolygonPlane().Normal;
				// Normal z near 0 gives a wall, near +1 a ceiling, near -1 a floor, and any other
				// positive z a roof; faces with any other negative z are not counted at all.
				if(Math.Abs(norm.z) < epsilon)
				{
					walls.Add(poly);
				}
				else if(Math.Abs(norm.z - 1) < epsilon)
				{
					ceilings.Add(poly);
				}
				else if(Math.Abs(norm.z + 1) < epsilon)
				{
					floors.Add(poly);
				}
				else if(norm.z > epsilon)
				{
					roofs.Add(poly);
				}
			}

			// calculating jamb walls
			double JAMB_WALLS_MAX_ANGLE = Math.PI/180; //1 degree

			Poly3ExList tempWalls = new Poly3ExList();

			foreach(Poly3Ex wall in walls)
			{
				bool isJamb = false;
				if(hasSamePlanes(wall, roofs, JAMB_WALLS_MAX_ANGLE)!=null)
				{
					// double.MaxValue turns off the slope filter, so any edge shared with a
					// ceiling keeps the face a plain wall.
					if(hasSamePlanes(wall, ceilings, double.MaxValue)==null)
					{
						jambWalls.Add(wall);
						isJamb = true;
					}
				}
				if(!isJamb)
				{
					tempWalls.Add(wall);
				}
			}

			walls = tempWalls;

			_areaOfWalls += getArea(walls);
			_areaOfCeilings += getArea(ceilings);
			_areaOfFloor += getArea(floors);
			_areaOfJambWalls += getArea(jambWalls);
			_areaOfRoof += getArea(roofs);
		}
	}
}
