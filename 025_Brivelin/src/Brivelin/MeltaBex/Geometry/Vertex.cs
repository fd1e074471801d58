/*
 * Holds one mesh vertex as a position, a normal and texture coordinates, and provides ordering and
 * equality with a tolerance plus transforms that move all three parts together. The two CompareTo
 * methods give a lexicographic order with a per-component tolerance, which Equals and the == and
 * != operators use with Eps0. The Transform methods map the position through a 4×4 matrix with a
 * homogeneous divide, map the normal through the inverse matrix, and map the texture coordinates
 * through an optional texture matrix.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using A;


namespace Brivelin.MeltaBex.Geometry
{
  // Vertex struct
  public struct Vertex
  {
    /// <summary>
    /// Components closer than 1e-5 count as equal; for example, x = 1.0 and x = 1.000005 tie, and
    /// the comparison moves on to y.
    /// </summary>
    public const double         Eps0 = 1.0e-5; // epsilon for vertex comparing

    public double                x; // position
    public double                y;
    public double                z;
    public double               nx; // normal vector
    public double               ny;
    public double               nz;
    public double                u; // texture coords
    public double                v;


    // check that this vertex has valid normal vector
    public bool ValidNormal
    {
      get
      {
        // Double.Epsilon is the smallest positive double, so only a normal whose length is zero or
        // underflows to zero counts as invalid.
        return
          Math.Sqrt( nx * nx + ny * ny + nz * nz ) > Double.Epsilon;
      }
    }


    // set new normal vector coords and normalize
    public void SetNormal( double newX , double newY , double newZ )
    {
      nx = newX;
      ny = newY;
      nz = newZ;
      // A zero-length input is stored unnormalized rather than divided by zero.
      double size = Math.Sqrt( nx * nx + ny * ny + nz * nz );
      if( size > Double.Epsilon )
      {
        nx /= size;
        ny /= size;
        nz /= size;
      }
    }


    // comparing with another vertex - return < 0 : less , 0 : equals , > 0 : greater
    public int CompareTo( ref Vertex vtx , double eps0 )
    {
      // Components are tie-broken in this order: position, texture coordinates, normal. The first
      // component that differs by more than eps0 decides the sign.
      if( x + eps0 < vtx.x )
        return -1;
      if( vtx.x + eps0 < x )
        return 1;
      if( y + eps0 < vtx.y )
        return -1;
      if( vtx.y + eps0 < y )
        return 1;
      if( z + eps0 < vtx.z )
        return -1;
      if( vtx.z + eps0 < z )
        return 1;
      if( u + eps0 < vtx.u )
        return -1;
      if( vtx.u + eps0 < u )
        return 1;
      if( v + eps0 < vtx.v )
        return -1;
      if( vtx.v + eps0 < v )
        return 1;
      if( nx + eps0 < vtx.nx )
        return -1;
      if( vtx.nx + eps0 < nx )
        return 1;
      if( ny + eps0 < vtx.ny )
        return -1;
      if( vtx.ny + eps0 < ny )
        return 1;
      if( nz + eps0 < vtx.nz )
        return -1;
      if( vtx.nz + eps0 < nz )
        return 1;

      return 0;
    }


    // comparing with vector (used for search) - return < 0 : less , 0 : equals , > 0 : greater
    public int CompareTo( Vector3 pos , double eps0 )
    {
      // Texture coordinates and the normal are ignored. Position comes first in the full
      // comparison too, so an array sorted by that comparison is also ordered for this one.
      if( x + eps0 < pos.x )
        return -1;
      if( pos.x + eps0 < x )
        return 1;
      if( y + eps0 < pos.y )
        return -1;
      if( pos.y + eps0 < y )
        return 1;
      if( z + eps0 < pos.z )
        return -1;
      if( pos.z + eps0 < z )
        return 1;
      return 0;
    }


    // vertex transform
    // trans - position transform , texTrans - texture transform
    public void Transform( Transform3D trans , Matrix4 texTrans )
    {
      // Only a missing position transform throws; a null texture matrix just skips the texture
      // step.
      if( trans == null )
        throw new BaseArgumentNullException( LN.L(241875) );

      Matrix4 matrix = trans.Matrix;
      Matrix4 invMatrix = trans.InverseMatrix;

      // translate vertex
      double newX = x * matrix[0 , 0] + y * matrix[1 , 0] + z * matrix[2 , 0] + matrix[3 , 0];
      // The position is treated as the row vector (x, y, z, 1) times the matrix, so row 3 holds
      // the translation, and the result is divided by w. For example, an identity matrix with
      // translation (2, 0, 0) moves (1, 1, 1) to (3, 1, 1).
      double newY = x * matrix[0 , 1] + y * matrix[1 , 1] + z * matrix[2 , 1] + matrix[3 , 1];
      double newZ = x * matrix[0 , 2] + y * matrix[1 , 2] + z * matrix[2 , 2] + matrix[3 , 2];
      double newW = x * matrix[0 , 3] + y * matrix[1 , 3] + z * matrix[2 , 3] + matrix[3 , 3];
      x = newX / newW;
      y = newY / newW;
      z = newZ / newW;

      // translate normal
      newX = nx * invMatrix[0 , 0] + ny * invMatrix[0 , 1] + nz * invMatrix[0 , 2];
      // The normal is multiplied by the rows of the inverse matrix, which applies the inverse's
      // transpose without translation; this keeps normals perpendicular to the surface under
      // non-uniform scaling.
      newY = nx * invMatrix[1 , 0] + ny * invMatrix[1 , 1] + nz * invMatrix[1 , 2];
      newZ = nx * invMatrix[2 , 0] + ny * invMatrix[2 , 1] + nz * invMatrix[2 , 2];
      double size = Math.Sqrt( newX * newX + newY * newY + newZ * newZ );
      // If the transformed normal has zero length, the old normal is kept.
      if( size > Double.Epsilon )
      {
        nx = newX / size;
        ny = newY / size;
        nz = newZ / size;
      }

      // texture transform
      if( texTrans != (Matrix4)null )
      {
        matrix = texTrans;
        // (u, v) is extended to (u, v, 1, 1), so rows 2 and 3 both add an offset. Only the u, v
        // and w columns are evaluated.
        newX = u * matrix[0 , 0] + v * matrix[1 , 0] + 1.0 * matrix[2 , 0] + matrix[3 , 0];
        newY = u * matrix[0 , 1] + v * matrix[1 , 1] + 1.0 * matrix[2 , 1] + matrix[3 , 1];
        newW = u * matrix[0 , 3] + v * matrix[1 , 3] + 1.0 * matrix[2 , 3] + matrix[3 , 3];
        u = newX / newW;
        v = newY / newW;
      }
    }


    // vertex transform
    // trans  - position transform ,
    // invTrans - position transform inverse matrix ,
    // texTrans - texture transform
    public void Transform(
      Matrix4 trans ,
      Matrix4 invTrans ,
      Matrix4 texTrans )
    {
      // translate vertex
      double newX = 0.0;
      double newY = 0.0;
      double newZ = 0.0;
      double newW = 0.0;
      // Uses the same mapping as the Transform3D overload, but the caller supplies the inverse,
      // and the normals come out right only if it is the inverse of trans.
      newX = x * trans[0 , 0] + y * trans[1 , 0] + z * trans[2 , 0] + trans[3 , 0];
      newY = x * trans[0 , 1] + y * trans[1 , 1] + z * trans[2 , 1] + trans[3 , 1];
      newZ = x * trans[0 , 2] + y * trans[1 , 2] + z * trans[2 , 2] + trans[3 , 2];
      newW = x * trans[0 , 3] + y * trans[1 , 3] + z * trans[2 , 3] + trans[3 , 3];
      x = newX / newW;
      y = newY / newW;
      z = newZ / newW;

      // translate normal
      newX = nx * invTrans[0 , 0] + ny * invTrans[0 , 1] + nz * invTrans[0 , 2];
      newY = nx * invTrans[1 , 0] + ny * invTrans[1 , 1] + nz * invTrans[1 , 2];
      newZ = nx * invTrans[2 , 0] + ny * invTrans[2 , 1] + nz * invTrans[2 , 2];
      double size = Math.Sqrt( newX * newX + newY * newY + newZ * newZ );
      if( size > Double.Epsilon )
      {
        nx = newX / size;
        ny = newY / size;
        nz = newZ / size;
      }

      // texture transform
      if( texTrans != (Matrix4)null )
      {
        newX = u * texTrans[0 , 0] + v * texTrans[1 , 0] + 1.0 * texTrans[2 , 0] + texTrans[3 , 0];
        newY = u * texTrans[0 , 1] + v * texTrans[1 , 1] + 1.0 * texTrans[2 , 1] + texTrans[3 , 1];
        newW = u * texTrans[0 , 3] + v * texTrans[1 , 3] + 1.0 * texTrans[2 , 3] + texTrans[3 , 3];
        u = newX / newW;
        v = newY / newW;
      }
    }


    // inherited from System.Object
    public override int GetHashCode()
    {
      // Equals uses a tolerance, so vertices that compare equal may differ in every field;
      // only a constant hash code stays consistent with it.
      return 0;
    }

    public override bool Equals( object obj )
    {
      if( obj is Vertex )
      {
        Vertex v = (Vertex)obj;
        // Equal means no component differs by more than Eps0, so a can equal b and b can equal c
        // while a does not equal c.
        return CompareTo( ref v , Eps0 ) == 0;
      }
      return false;
    }

    // equals operator
    public static bool operator ==( Vertex vl , Vertex vr )
    {
      return vl.CompareTo( ref vr , Eps0 ) == 0;
    }

    // not equals operator
    public static bool operator !=( Vertex vl , Vertex vr )
    {
      return vl.CompareTo( ref vr , Eps0 ) != 0;
    }
  }
}
