/*
 * Represents a face of a macro solid as indices into MacroMesh.coords plus a type byte, and
 * supports serialization under two fixed keys. Planes are derived from the face in three ways:
 * from the first distinct nodes, from a chosen start node with wrap-around, and from all nodes
 * using Newell's method. CalcVolumeContribution and CalcCenterContribution fan-triangulate the
 * face from node 0 and accumulate divergence-theorem terms. HasSeveralPlanes and CompareNodePlane
 * compare local plane normals to detect faces that are not planar.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Mesh
{
  using System;
  using System.Collections.Generic;
  using System.Runtime.Serialization;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Geo3D;

  /// <summary>
  /// Oberflaeche in einem Solid-Macro, mit Indizes, nicht pointern auf die Solid-Nodedefinitionen
  /// </summary>
  [Serializable]
  public class MacroSolidSurface: ISerializable
  {
    /// <summary>
    /// The flags are bit values (1 and 2) that are ORed together, so a face flag of 3 carries both.
    /// </summary>
    public const byte FLAG_BOUNDARY_OUTSIDE = 1;
    public const byte FLAG_BOUNDARY_SUPER = 1 << 1;

    /// <summary>Selection state of a face (its type byte): 0 when not selected.</summary>
    public static class MacroSurfaceType
    {
      public const byte NotSelected = 0;
    }


    public int[] indexList; // die bezieht sich auf die MacroMesh-Liste
    public byte type;

    public MacroSolidSurface(int[] indexList)
    {
      this.indexList = indexList;
    }

    /// <summary>
    /// Only the index array is copied, into new storage; type starts at 0.
    /// </summary>
    public MacroSolidSurface(MacroSolidSurface src)
    {
      indexList = new int[src.indexList.Length];
      for (int i = 0; i < this.indexList.Length; i++)
        indexList[i] = src.indexList[i];
    }

    // ################################################
    #region Serializable
    protected MacroSolidSurface(SerializationInfo info, StreamingContext context)
    {
      // Any deserialization error is swallowed, which leaves indexList null and type 0.
      try
      {
        indexList = (int[])info.GetValue(A.CLL.L(26811), typeof(int[]));
        type = (byte)info.GetValue(A.CLL.L(26816), typeof(byte));
      }
      catch
      {
        // ignore
      }
    }

    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      info.AddValue(A.CLL.L(26811), indexList);
      info.AddValue(A.CLL.L(26816), type);
    }
    #endregion Serializable

    /// <summary>
    /// Liefert die Plane durch Node 0 und die naechsten zwei Nodes,
    /// die jeweils nicht mit dem vorherigen Punkt zusammenfallen.
    /// </summary>
    /// <param name="mesh"></param>
    /// <returns></returns>
    public Plane GetPlane(MacroMesh mesh)
    {
      // p1 is node 0, the second point is the next node more than 1e-5 away from p1, and the third
      // point is the next node after that more than 1e-5 away from the second point. If either
      // point is not found, or anything throws, the result is null.
      try
      {
        // go over all Points till we the distance NODE 0 and Node x>0 not equal 0
        Vector3 p1 = mesh.coords[indexList[0]].coord;
        int i = 1;
        Vector3 otherVector = null;
        while (i < indexList.Length && otherVector==null)
        {
          if (p1.GetDistanceTo(mesh.coords[indexList[i]].coord) > 1e-05)
            otherVector = mesh.coords[indexList[i]].coord;
          i++;
        }
        if (otherVector == null)
          return null;

        Vector3 thirdVector = null;
        while (i < indexList.Length && thirdVector == null)
        {
          if (otherVector.GetDistanceTo(mesh.coords[indexList[i]].coord) > 1e-05)
            thirdVector = mesh.coords[indexList[i]].coord;
          i++;
        }
        if (thirdVector == null)
          return null;
        return new Plane(p1,otherVector,thirdVector);
      }
      catch
      {
        return null;
      }
    }

    /// <param name="mesh"></param>
    /// <param name="startInd"></param>
    /// <param name="middelInd">referenz</param>
    /// <returns></returns>
    public Plane GetPlane(MacroMesh mesh, int startInd, ref int middelInd)
    {
      // The search starts at startInd and wraps with modulo. middelInd receives the unwrapped
      // position of the second point; for example, startInd 3 with length 4 and a hit at once
      // gives 4. The third search may run up to startInd+il, which wraps back to the start node.
      try
      {
        int il = indexList.Length;
        if (startInd >= il)
          return null;
        // go over all Points till we the distance NODE 0 and Node x>0 not equal 0
        Vector3 p1 = mesh.coords[indexList[startInd]].coord;
        int i = startInd + 1;
        Vector3 otherVector = null;
        while (i < startInd + il && otherVector == null)
        {
          if (p1.GetDistanceTo(mesh.coords[indexList[i%il]].coord) > 1e-05)
            otherVector = mesh.coords[indexList[i % il]].coord;
          i++;
        }
        if (otherVector == null)
          return null;
        middelInd = i - 1;
        Vector3 thirdVector = null;
        while (i <= startInd + il && thirdVector == null)
        {
          if (otherVector.GetDistanceTo(mesh.coords[indexList[i%il]].coord) > 1e-05)
            thirdVector = mesh.coords[indexList[i % il]].coord;
          i++;
        }
        if (thirdVector == null)
          return null;
        return new Plane(p1, otherVector, thirdVector);
      }
      catch
      {
        return null;
      }
    }

    /// <summary>
    /// The face coordinates are copied into a temporary Poly3; faces with fewer than three nodes
    /// always give false.
    /// </summary>
    public bool IsPointInside(Vector3 pt, MacroMesh mesh)
    {
      int count = indexList.Length;
      if (count < 3)
        return false;
      Poly3 fake = new Poly3();
      for(int i = 0; i<count; i++)
        fake.Points.Add(mesh.coords[indexList[i]].coord);
      return fake.IsPointInside(pt);
    }

    /// <summary>
    /// This is Newell's method: the normal is summed from edge terms, normalized, and d is the dot
    /// product of the normal with node 0. For the counter-clockwise unit square in z = 0, only the
    /// edge (1,1,0)→(0,1,0) adds to z (by 2), giving normal (0,0,1) and d = 0. A normal shorter
    /// than 1e-8 gives null.
    /// </summary>
    public Plane GetPolygonPlane(MacroMesh mesh)
    {
      double x, y, z, sX, sY, sZ, lenValue;

      int nPoints = indexList.Length;

      sX = 0d;
      sY = 0d;
      sZ = 0d;

      x = 0d;
      y = 0d;
      z = 0d;
      for (int i = 0; i < nPoints; i++)
      {
        int k = i + 1;
        if (k >= nPoints)
          k = 0;

        Vector3 v1 = mesh.coords[indexList[i]].coord;
        Vector3 v2 = mesh.coords[indexList[k]].coord;

        x = x + (v1.y - v2.y) * (v1.z + v2.z);
        y = y + (v1.z - v2.z) * (v1.x + v2.x);
        z = z + (v1.x - v2.x) * (v1.y + v2.y);

        sX = sX + v1.x;
        sY = sY + v1.y;
        sZ = sZ + v1.z;

      }
      lenValue = Util.Sqrt(x * x + y * y + z * z);

      if (lenValue >= 0.00000001)
      {
        Vector3 xyz = new Vector3(x / lenValue, y / lenValue, z / lenValue);
        double d = xyz.DotProduct(mesh.coords[indexList[0]].coord);
        return new Plane(xyz, d);
      }
      return null;
    }

    /// <summary>
    /// Every vector is taken relative to node 0 (v3), covering the triangles (0, i, i+1). At the
    /// last i, j wraps to 0 and gives a zero vector, so that term vanishes. For the triangle
    /// (0,0,1), (1,0,1), (0,1,1), the cross-product z is 1 and the z term is 3, giving -0.5.
    /// </summary>
    internal double CalcVolumeContribution(MacroMesh mesh)
    {
      double L1 = 0d;

      if (indexList.Length < 3)
        throw new Exception(A.CLL.L(26819));

      Vector3 v1 = new Vector3(0d, 0d, 0d);
      Vector3 v2 = new Vector3();
      Vector3 v3 = new Vector3(mesh.coords[indexList[0]].coord);

      Vector3 P27 = new Vector3();
      Vector3 P26 = new Vector3();


      int nPoints = indexList.Length;

      for (int i = 1; i < nPoints; i++)
      {
        int j = i + 1;
        if (j >= nPoints)
          j -= nPoints;


        P26 = mesh.coords[indexList[i]].coord - v3;
        v2 = P26;

        P27 = mesh.coords[indexList[j]].coord - v3;
        v1 = P27;

        L1 = L1 - (1d / 6d) * (v2.x * v1.y - v2.y * v1.x) * (v2.z + 3d * v3.z + v1.z);
      }

      return L1;
    }

    /// <summary>
    /// Uses the same fan and wrap as CalcVolumeContribution. Each coordinate pairs the matching
    /// cross-product component with a quadratic in that coordinate, scaled by -1/24.
    /// </summary>
    internal Vector3 CalcCenterContribution(MacroMesh mesh)
    {
      if (indexList.Length < 3)
      {
        throw new Exception(A.CLL.L(26819));
      }
      Vector3 returnedV = new Vector3(0.0, 0.0, 0.0);
      Vector3 V2 = new Vector3();
      Vector3 V3 = new Vector3(mesh.coords[indexList[0]].coord);
      Vector3 P27 = new Vector3();
      Vector3 P26 = new Vector3();
      int pC = indexList.Length;
      for (int i = 1; i < pC; i++)
      {
        int j = i + 1;
        if (j >= pC)
        {
          j = j - pC;
        }
        P26 = mesh.coords[indexList[i]].coord - V3;
        V2 = P26;
        P27 = mesh.coords[indexList[j]].coord - V3;
        Vector3 V1 = P27;
        returnedV.x += -(1.0 / 24.0) * (V2.y * V1.z - V2.z * V1.y) * (V2.x * V2.x + 4.0 * V3.x * V2.x + V2.x * V1.x + 6.0 * V3.x * V3.x + V1.x * V1.x + 4.0 * V1.x * V3.x);
        returnedV.y += -(1.0 / 24.0) * (V2.z * V1.x - V2.x * V1.z) * (6.0 * V3.y * V3.y + 4.0 * V3.y * V2.y + V2.y * V2.y + 4.0 * V3.y * V1.y + V2.y * V1.y + V1.y * V1.y);
        returnedV.z += -(1.0 / 24.0) * (V2.x * V1.y - V2.y * V1.x) * (6.0 * V3.z * V3.z + 4.0 * V3.z * V2.z + V2.z * V2.z + 4.0 * V3.z * V1.z + V2.z * V1.z + V1.z * V1.z);
      }
      return returnedV;
    }

    /// <summary>
    /// Untersucht ob Oberflaeche aus einer oder mehreren Arten von Flaechen besteht
    /// </summary>
    /// <returns>true: mehrere Arten von Flaechen</returns>
    internal bool HasSeveralPlanes(MacroMesh mesh)
    {

      // Normals are compared by how close their dot product is to 1 (tolerance 1e-4), so opposite
      // normals also count as different planes. After each plane the walk jumps to the returned
      // middle index when it lies ahead, and otherwise steps by one.
      if (indexList.Length > 3)   // Nur bei mehr als 3 Knoten lassen sich "verschiedene" Flächen darstellen
      {
        int index = -1;
        Plane pF0 = this.GetPlane(mesh, 0, ref index);
        if ( pF0 != null)
        {
          for (int i = index; i < indexList.Length; )
          {
            Plane pF1 = this.GetPlane(mesh, i, ref index);
            if (pF1 == null)
            {
              i++;
            }
            else
            {
              if (Math.Abs(Vector3.DotProduct(pF0.Normal, pF1.Normal) - 1) > 0.0001)
                return true;
              if (index > i)
                i = index;
              else
                i++;
            }
          }
        }
      }
      return false;
    }

    /// <summary>
    /// Vend is the nearest node before i, and vM the nearest node after i, that lies more than 1e-5
    /// from node i; each search checks at most length-2 neighbours. flag is only ever set to true,
    /// never reset, so a caller can accumulate it over several nodes.
    /// </summary>
    internal bool CompareNodePlane(MacroMesh mesh, Plane cut, int i, ref bool flag)
    {
      int polygonLength1 = indexList.Length;
      Vector3 Vstart = mesh.coords[indexList[i]].coord;
      Vector3 Vend = null;
      int j = 1;
      while (j < polygonLength1 - 1 && Vend == null)
      {
        int k = (polygonLength1 + i - j) % polygonLength1;
        if (Vstart.GetDistanceTo(mesh.coords[indexList[k]].coord) > 1e-05)
          Vend = mesh.coords[indexList[k]].coord;
        j++;
      }

      if (Vend == null)
        return false;
      Vector3 vM = null;
      int l = 1;
      while (l < polygonLength1 -1 && vM == null)
      {
        int k = (i + l) % polygonLength1;
        if (Vstart.GetDistanceTo(mesh.coords[indexList[k]].coord) > 1e-05)
          vM = mesh.coords[indexList[k]].coord;
        l++;
      }

      if (vM == null)
        return false;

      Plane pF1 = new Plane(Vend, Vstart, vM);

      if (Math.Abs(Vector3.DotProduct(cut.Normal, pF1.Normal) - 1) > 0.00001)
        flag = true;

      return true;
    }

    /// <summary>
    /// Each surface is copied through the copy constructor, so indices are duplicated but type is
    /// not carried over.
    /// </summary>
    internal static List<MacroSolidSurface> CopyList(List<MacroSolidSurface> arrSf1)
    {
      List<MacroSolidSurface> returnSf = 
        new List<MacroSolidSurface>();
      foreach (MacroSolidSurface item in arrSf1)
      {
        returnSf.Add(new MacroSolidSurface(item));
      }
      return returnSf;
    }

  }
}
