using System;
using System.Collections.Generic;
using System.Linq;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;
using System.Diagnostics;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.CyMath.Geo2D;
using GarmeZo;
namespace Brivelin.AECPlus.GeoTools
{
  /// <summary>
  /// Clips beam or rafter axes against roof surfaces and their openings in plan view. Each kept
  /// intersection stores in Z the plumb parameter along the axis, so points can be ordered along
  /// the axis.
  /// </summary>
  public class AxisClipping
  {
    public AxisClipping()
    {
    }
    /// <summary>
    /// Intersects the axis with every boundary edge of the surface in XY, closing the last vertex
    /// back to the first. Returns true only for two or more hits, meaning the axis enters and
    /// leaves the surface.
    /// </summary>
    internal static bool AxisClip(RayXYZ axis, Poly3 surface, bool makeProjection, out Vector3List solutions)
    {
      solutions = new Vector3List();

      // We have to estimate a kind of tolerance... this to get the corner vertices of the surface as solutions.
      double tol = 0.0001;

      Vector3 v = new Vector3();
      Vector3 v1 = null;
      Vector3 v2 = null;
      double lambda = 0;
      double lambdaPt = 0;

      // With makeProjection, a hit is kept only if it also lies within the axis span, widened by
      // tol at both ends. Without it, every hit on an edge is kept, including points beyond the
      // ends of the axis.
      if (makeProjection) {
        // .... so the whole (= its 2d projection) boundary curve is processed in cyclic manner.
        int n_1 = surface.Points.Count;
        for (int i = 0; i < n_1; i++) {
          // The last vertex is connected to the first one to close the boundary.
          int j = i + 1;
          if (j >= n_1) {
            j = 0;
          }

          v1 = surface.Points[i];
          v2 = surface.Points[j];

          // Let's work with its direction vector.
          RayXYZ triangleEdgeLine = new RayXYZ(v1.x, v1.y, v2.x - v1.x, v2.y - v1.y);

          // Now we have to find the point where the Z-Plumb of urs crosses it.
          v = RayXYZ.InterSectionTwoRays(triangleEdgeLine, axis, ref lambda);
          // If there is an interception point...
          if (v != null) {
            // ... and if the lambda to it on the boundary segment is valid,
            if (lambda > -tol) {
              // The edge parameter is compared against the edge length, so hits exactly at a
              // corner vertex fall within the tolerance band and are kept.
              if (lambda < triangleEdgeLine.Dir.Length + tol) {
                // so also must be the corresponding point can be on the Z-Plumb of our U-R-axis.
                lambdaPt = RayXYZ.GetLambdaPlumb(axis, v);
                if (lambdaPt > -tol && lambdaPt < axis.Dir.Length + tol) {
                  // Is that the case... and if so... 
                  v.z = lambdaPt;
                  // ... the Z helps to remember the exact length of a solution.
                  int dummy = solutions.Add(v);
                }
              }
            }
          }
        }
      }
      else
      {
        // .... so the whole (= its 2d projection) boundary curve is processed in cyclic manner.
        int n_1 = surface.Points.Count;
        for (int i = 0; i < n_1; i++)
        {
          // The last vertex is connected to the first one to close the boundary.
          int j = i + 1;
          if (j >= n_1)
          {
            j = 0;
          }

          v1 = surface.Points[i];
          v2 = surface.Points[j];

          // Let's work with its direction vector.
          RayXYZ triangleEdgeLine = new RayXYZ(v1.x, v1.y, v2.x - v1.x, v2.y - v1.y);

          // Now we have to find the point where the Z-Plumb of urs crosses it.
          v = RayXYZ.InterSectionTwoRays(triangleEdgeLine, axis, ref lambda);
          // If there is an interception point...
          if (v != null)
          {
            // ... and if the lambda to it on the boundary segment is valid,
            if (lambda > -tol)
            {
              if (lambda < triangleEdgeLine.Dir.Length + tol)
              {                
                lambdaPt = RayXYZ.GetLambdaPlumb(axis, v);
                // Z is overwritten with the plumb parameter along the axis, so the returned Z is a
                // position along the axis and not a height.
                v.z = lambdaPt;
                // ... the Z helps to remember the exact length of a solution.
                int dummy = solutions.Add(v);
              }
            }
          }
        }
      }

      // If the is a pair of valid solution, the U-R-axis is passing the U-R-surface twice.
      return solutions.Count > 1;
    }

    /// <summary>
    /// Clips against the surface and its holes without the extra range test on the axis span.
    /// </summary>
    private static Vector3List AxisClip(RayXYZ axis, Poly3 surface, Poly3List holes)
    {
      return AxisClip(axis, surface, holes, false);
    }

    /// <summary>
    /// Returns null when the axis does not cross the outer surface twice, and in that case the
    /// holes are never examined. Hole hits are appended only if they lie inside the outer surface
    /// in plan, with the boundary counting as inside.
    /// </summary>
    private static Vector3List AxisClip(RayXYZ axis, Poly3 surface, Poly3List holes, bool makeProjection)
    {
      Vector3List solutions = new Vector3List();

      if (AxisClip(axis, surface, makeProjection, out solutions))
      {
        // Is there a !non-empty! hole list...
        if (holes != null)
        {
          if (holes.Count > 0)
          {            
            // ... we have to perform the same action on it ...
            Poly2 surface2D = new Poly2(surface);

            Vector2 v = new Vector2();
            Vector3List tmpSolutions = null;

            // ... and keep the hole intersections that lie inside of the U-R-surface.
            foreach (Poly3 hole in holes)
            {
              // v is recreated for each hole, and only x and y are set before each containment
              // test.
              v = new Vector2();
              tmpSolutions = new Vector3List();
              if (AxisClip(axis, hole, makeProjection, out tmpSolutions))
              {
                foreach (Vector3 sol in tmpSolutions)
                {
                  v.x = sol.x;
                  v.y = sol.y;
                  if (surface2D.IsPointInside(v, true, true))
                  {                    
                    int dummy = solutions.Add(sol);
                  }
                }
              }
            }
          }
        }

        return solutions;
      }
      else
      {
        return null;
      }
    }

    /// <summary>
    /// Returns true as soon as any polygon contains the point, and false for an empty list.
    /// </summary>
    private static bool IsPointinsideOfAPoly(Poly2List polys, Vector2 v)
    {
      foreach (Poly2 poly in polys)
      {
        if (poly.IsPointInside(v))
        {
          return true;
        }
      }
      return false;
    }

    /// <summary>
    /// Gathers intersections from every surface that is crossed at least twice. Surfaces with fewer
    /// than two hits add nothing, so the result may be empty but is never null.
    /// </summary>
    private static Vector3List AxisClip(RayXYZ axis, Poly3List surfaces, bool makeProjection)
    {
      Vector3List intersections = new Vector3List();

      foreach (Poly3 surface in surfaces)
      {
        Vector2 v = new Vector2();
        Vector3List tmpSolutions = new Vector3List();
        if (AxisClip(axis, surface, makeProjection, out tmpSolutions))
        {
          if (tmpSolutions != null)
          {
            intersections.AddRange(tmpSolutions);
          }
        }
      }
      return intersections;
    }

    /// <summary>
    /// Sorts the points by Z (shell sort with halving gaps) and then drops points
    /// whose Z does not exceed the last kept Z by more than the tolerance.
    /// </summary>
    /// <param name="v"></param>
    internal static void SortZ(ref Vector3List v)
    {
      Vector3 swapSpace = new Vector3();

      int i = 0, j = 0, k = 0, n = v.Count;
      if (n < 2)
      {
        return;
      }

      for (k = n / 2; k > 0; k /= 2)
      {
        for (i = k; i < n; i++)
        {
          j = i - k;
          // Swapping copies coordinates into the existing vectors, so the Tag of each vector is
          // swapped explicitly to keep it with its coordinates.
          while (j >= 0 && v[j].z > v[j + k].z)
          {
            int jj = j + k;

            object j_old = v[j].Tag;
            object jj_old = v[jj].Tag;

            swapSpace.CopyValuesFrom(v[j]);
            v[j].CopyValuesFrom(v[jj]);
            v[jj].CopyValuesFrom(swapSpace);

            v[j].Tag = jj_old;
            v[jj].Tag = j_old;

            j = j - k;
          }
        }
      }

      // There should not be two intersections with the same Z-value based on one axis.
      Vector3List dummyList = new Vector3List();
      // v[0] is always kept. The list was already sorted, so a point closer than 1e-5 in Z to the
      // last kept point counts as a duplicate, e.g. Z values 1.0, 1.000005, 2.0 become 1.0, 2.0.
      Double last = v[0].z;
      int dummy = dummyList.Add(v[0]);

      for (i = 1; i < n; i++)
      {
        // If the new Z-value is different to the last inserted, add a new intersection in the list.
        if (v[i].z > last + 1e-5)
        {
          dummy = dummyList.Add(v[i]);
          last = v[i].z;
        }
        // ... otherwise leave it.        
      }

      // The caller's reference is replaced with a new list holding the same vector objects, not
      // copies.
      v = dummyList;
    }

    /// <summary>
    /// Remove internal points from a point list - does not consider holes in surface now
    /// </summary>
    /// <param name="p">surface geometry</param>
    /// <param name="v">point coordinate list</param>
    private static void prune(Poly2 p, ref Vector3List v)
    {
      Vector3List newVecs = new Vector3List();
      Vector2 vm = new Vector2();
      Vector2 l1p1, l1p2;
      Boolean bIsInside = false;

      int vl = v.Count;
      int pl = p.Points.Count;

      // Remove duplet points
      for (int i = 1; i < vl; i++)
      {
        int j = i - 1;
        vm.x = (v[j].x + v[i].x) * 0.5; vm.y = (v[j].y + v[i].y) * 0.5;
          
        bIsInside = false;
        for (int kgf = 0; kgf < pl; kgf++){
          int k = kgf + 1; if (k >= pl) { k = 0; }
          l1p1 = p.Points[kgf]; l1p2 = p.Points[k];
          if (vm.OnLineSegment(l1p1, l1p2, false)) { bIsInside = true; break; }
        }
          
        if (!bIsInside) {int dummy = newVecs.Add(v[j]);}
      }

      // The last point is kept only when the final pair tested was not on an edge. With fewer than
      // two points, bIsInside stays false, so v[vl-1] is added, and an empty list would index -1.
      if (!bIsInside) {
        int dummy =  newVecs.Add(v[vl - 1]);
      }

      v = newVecs;
    }

    /// <summary>
    /// Only for AxisList only - clips the axes against the roof surface and its holes
    /// </summary>
    /// <param name="rayList"></param>
    /// <param name="sur"></param>
    /// <returns></returns>
    public static RayXYZArray ClippAxisList(RayXYZArray rayList, GarmeZoSurface sur)
    {
      // Uses the holes stored on the roof surface itself.
      return ClippAxisList(rayList, sur, sur.Holes);
    }

    /// <summary>
    /// Only for AxisList only
    /// </summary>
    /// <param name="rayList"></param>
    /// <param name="sur"></param>
    /// <param name="holes"></param>
    /// <returns></returns>
    public static RayXYZArray ClippAxisList(RayXYZArray rayList, Poly3 sur, Poly3List holes)
    {
      try
      {
        RayXYZArray newRayList = new RayXYZArray();
        Poly3List refreshedSur = null;
        Poly3List surList = new Poly3List();
        int dummy = surList.Add(sur);

        if (holes != null)
        {
          // Holes are merged first and then subtracted from the surface, so each resulting piece
          // is clipped on its own. The merged holes are also passed on to the per-piece clipping.
          refreshedSur = GarmeZo.C1Poly3W.Union(holes);
          if (refreshedSur != null)
          {
            Poly3List refinedSur = C1Poly3W.Difference(sur, refreshedSur);
            if (refinedSur != null) { surList = refinedSur; }
          }
        }

        Vector3 v1, v2;
        // For every surface..
        foreach (Poly3 p in surList)
        {
          // Transform 3d Surface to 2d surface - if not we can not use PointOfLine for checking points in surface.
          BBox3 b_b = p.GetBBox();
          double tol = Util.Sqrt(b_b.Width * b_b.Width + b_b.Height * b_b.Height);
          
          Poly2 surface = new Poly2(p);
        
          foreach (RayXYZ axis in rayList.Rays)
          {          
            double l = Util.Sqrt(axis.Dir.x * axis.Dir.x + axis.Dir.y * axis.Dir.y);
            // Axes whose plan length is under 1e-5 are vertical or degenerate and have no
            // direction in plan, so they are skipped.
            if (l >= 1e-5)
            {
              Vector3List intersections = AxisClip(axis, p, refreshedSur);

              if (intersections != null)
              {
                if (intersections.Count > 1)
                {          
                  SortZ(ref intersections);
                  prune(surface, ref intersections);                                          

                  // After sorting and pruning, consecutive points pair up as entry and exit: 0–1,
                  // 2–3 and so on. A trailing odd point is ignored.
                  for (int k = 0; k < intersections.Count - 1; k += 2)
                  {
                    v1 = intersections[k];
                    v2 = intersections[k + 1];                    

                    // New axes lie flat at Z = 0 and keep the source axis Tag. Pieces of 0.0001 or
                    // shorter are discarded.
                    RayXYZ newAxis = new RayXYZ(v1.x, v1.y, 0, v2.x - v1.x, v2.y - v1.y, 0, axis.Tag);
                    if(newAxis.Dir.Length > 0.0001) { newRayList.Add(newAxis); }
                  }
                }
              }
            }
          }
        }
        return newRayList;
        
      } catch (Exception e) {
        Logging.Log(null, e.StackTrace, LoggingType.Error);
        RayXYZArray temp = new RayXYZArray();
        return temp;
      }
    }

    /// <summary>
    /// Same as the overload above, but raysAsLine is passed as makeProjection, restricting hits to
    /// the axis span.
    /// </summary>
    public static RayXYZArray  ClippAxisList(RayXYZArray rayList, 
                                             Poly3 sur, 
                                             Poly3List holes, 
                                             bool raysAsLine)
    {
      try
      {
        RayXYZArray newRayList = new RayXYZArray();
        Poly3List refreshedSur = null;
        Poly3List surList = new Poly3List();
        int dummy = surList.Add(sur);

        if (holes != null)
        {
          refreshedSur = GarmeZo.C1Poly3W.Union(holes);
          if (refreshedSur != null)
          {
            Poly3List refinedSur = C1Poly3W.Difference(sur, refreshedSur);
            if (refinedSur != null) { surList = refinedSur; }
          }
        }
      
        Vector3 v1, v2;
        // For every surface..
        foreach (Poly3 p in surList)
        {
          // Transform 3d Surface to 2d surface - if not we can not use PointOfLine for checking points in surface.
          BBox3 b_b = p.GetBBox();
          double tol = Util.Sqrt(b_b.Width * b_b.Width + b_b.Height * b_b.Height);
            
          Poly2 surface = new Poly2(p);
          
          foreach (RayXYZ axis in rayList.Rays)
          {          
            double l = Util.Sqrt(axis.Dir.x * axis.Dir.x + axis.Dir.y * axis.Dir.y);
            if (l >= 1e-5)
            {
              Vector3List intersections = AxisClip(axis, p, refreshedSur, raysAsLine);

              if (intersections != null)
              {
                if (intersections.Count > 1)
                {          
                  SortZ(ref intersections);
                  prune(surface, ref intersections);                                          
  
                  for (int k = 0; k < intersections.Count - 1; k += 2)
                  {
                    v1 = intersections[k];
                    v2 = intersections[k + 1];                    

                    RayXYZ newAxis = new RayXYZ(v1.x, v1.y, 0, v2.x - v1.x, v2.y - v1.y, 0, axis.Tag);
                    if(newAxis.Dir.Length > 0.0001) { newRayList.Add(newAxis); }
                  }
                }
              }
            }
          }
        }
        return newRayList;
          
      } catch (Exception e) {
        Logging.Log(null, e.StackTrace, LoggingType.Error);
        RayXYZArray temp = new RayXYZArray();
        return temp;
      }
    }

    /// <summary>
    /// Keeps the parts of each axis outside the merged holes. Hole crossings plus any axis end
    /// outside every hole are sorted along the axis and paired. An axis that meets the holes fewer
    /// than two times is returned unchanged, unless both its ends lie inside the holes.
    /// </summary>
    public static RayXYZArray ClippAxisList(RayXYZArray rayList, Poly3List holes, bool raysAsLine)
    {
      try
      {
        RayXYZArray newRayList = new RayXYZArray();
        Poly3List surList = null;

        // holes must not be null, and Union must not return null, or the loop below throws and the
        // catch returns an empty list.
        surList = GarmeZo.C1Poly3W.Union(holes);
        Poly2List holes2d = new Poly2List();
        foreach (Poly3 hole in surList)
        {                    
          holes2d.Add(new Poly2(hole));
        }

        Vector3 v1, v2;
        // For every axis..
        foreach (RayXYZ axis in rayList.Rays)
        {
          double l = Util.Sqrt(axis.Dir.x * axis.Dir.x + axis.Dir.y * axis.Dir.y);
          if (l >= 1e-5)
          {          
            Vector3List intersections = AxisClip(axis, surList, raysAsLine);

            if (intersections != null)
            {
              if (intersections.Count > 1)
              {
                Vector2 orgVec = new Vector2(axis.Org);
                Vector2 endVec = new Vector2(axis.End);
                if (!IsPointinsideOfAPoly(holes2d, orgVec))
                {
                  int dummy = intersections.Add(new Vector3(axis.Org.x, axis.Org.y, 0));
                }
                if (!IsPointinsideOfAPoly(holes2d, endVec))
                {
                  // Z is set to the full axis length so that the end sorts last, matching the
                  // Z-as-parameter convention used for intersections.
                  intersections.Add(new Vector3(axis.Org.x + axis.Dir.x, axis.Org.y + axis.Dir.y, axis.Dir.Length));
                }

                SortZ(ref intersections);

                for (int k = 0; k < intersections.Count - 1; k += 2)
                {
                  v1 = intersections[k];
                  v2 = intersections[k + 1];                    

                  RayXYZ newAxis = new RayXYZ(v1.x, v1.y, 0, v2.x - v1.x, v2.y - v1.y, 0, axis.Tag);
                  if(newAxis.Dir.Length > 0.0001) { newRayList.Add(newAxis); }
                }
              }
              else if (!IsPointinsideOfAPoly(holes2d, new Vector2(axis.Org)) || !IsPointinsideOfAPoly(holes2d, new Vector2(axis.End)))
              {
                newRayList.Add(axis);
              }
            }
            else
            {
              newRayList.Add(axis);
            }
          }
        }
        return newRayList;
          
      } catch (Exception e) {
        Logging.Log(null, e.StackTrace, LoggingType.Error);
        RayXYZArray temp = new RayXYZArray();
        return temp;
      }
    }
  }
}
