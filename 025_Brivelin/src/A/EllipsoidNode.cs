/*
 * Builds the mesh of an ellipsoid, which can be cut to a wedge around its polar axis with flat
 * caps closing the cut. Each public setter stores one parameter and calls RebuildMesh( true ).
 * CopyFrom copies all five fields first and then rebuilds once. BuildMesh emits vertices row by
 * row, from the bottom pole to the top, and calls AddFace after each group of vertices. The full
 * sizes are halved into radii, so the defaults of 1 give a sphere of radius 0.5.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Geometry;


namespace A
{
  // ellipsoid segment
  internal class EllipsoidNode :
    GeneratedGeometryNode
  {
    private double sizeX = 1;      // size at X-axis
    private double sizeY = 1;      // size at Y-axis
    private double sizeZ = 1;      // size at Z-axis
    /// <summary>
    /// Angle in radians swept around the polar axis; the default of 2π gives a closed surface.
    /// </summary>
    private double angleRange =
      Math.PI * 2.0;               // angle range - caps filled when < 360 degrees
    /// <summary>
    /// Number of longitude segments per row; the row count is Edges / 2 by integer division, so 32
    /// gives 16 rows of 32 faces.
    /// </summary>
    private int edges = 32;        // edge count


    public EllipsoidNode( ISceneNodeFactory factory ) :
      base( factory )
    {
    }


    public double SizeX
    {
      get
      {
        return sizeX;
      }

      set
      {
        sizeX = value;
        // Every parameter setter calls RebuildMesh( true ) so the mesh is rebuilt from the new value.
        RebuildMesh( true );
      }
    }

    public double SizeY
    {
      get
      {
        return sizeY;
      }

      set
      {
        sizeY = value;
        RebuildMesh( true );
      }
    }

    public double SizeZ
    {
      get
      {
        return sizeZ;
      }

      set
      {
        sizeZ = value;
        RebuildMesh( true );
      }
    }

    public double AngleRange
    {
      get
      {
        return angleRange;
      }

      set
      {
        angleRange = value;
        // Wraps the value into [0, 2π] by whole turns: -π/2 becomes 3π/2 and 3π becomes π. Exactly
        // 2π is kept, so a full ellipsoid stays closed.
        while( angleRange < 0.0 )
          angleRange += Math.PI * 2.0;
        while( angleRange > Math.PI * 2.0 )
          angleRange -= Math.PI * 2.0;
        RebuildMesh( true );
      }
    }

    public int Edges
    {
      get
      {
        return edges;
      }

      set
      {
        edges = value;
        RebuildMesh( true );
      }
    }


    public override void CopyFrom( ISceneNode sourceNode ,
      bool cloneMaterials , bool cloneTextures )
    {
      // The type check runs before base.CopyFrom, so a source of the wrong type throws without
      // changing this node.
      if( !(sourceNode is EllipsoidNode) )
        throw new BaseInvalidOperationException( LN.L(241289) );
      base.CopyFrom( sourceNode , cloneMaterials , cloneTextures );
      this.sizeX = ((EllipsoidNode)sourceNode).SizeX;
      this.sizeY = ((EllipsoidNode)sourceNode).SizeY;
      this.sizeZ = ((EllipsoidNode)sourceNode).SizeZ;
      this.angleRange = ((EllipsoidNode)sourceNode).AngleRange;
      this.edges = ((EllipsoidNode)sourceNode).Edges;
      // Fields are assigned directly, so RebuildMesh( true ) is called once after all of them are copied.
      RebuildMesh( true );
    }


    protected override void BuildMesh()
    {
      base.BuildMesh();

      // An odd Edges value loses one row here, and a value below 2 gives no rows, which leaves the
      // mesh empty.
      int verEdges = edges / 2;
      double dU = 1.0 / (double)edges;
      double dV = 1.0 / (double)verEdges;
      double sizeX2 = sizeX / 2.0;
      double sizeY2 = sizeY / 2.0;
      double sizeZ2 = sizeZ / 2.0;

      // This clamps a local copy only, so a stored range of 0 still builds a thin wedge of 0.1
      // rad.
      double ang = angleRange;
      if( ang < 0.1 )
        ang = 0.1;
      if( ang > Math.PI * 2.0 )
        ang = Math.PI * 2.0;

      Vector3 pos = new Vector3();
      Vector3 nor = new Vector3();
      Vector2 tc = new Vector2();

      for( int i = 0 ; i < verEdges ; i++ )
      {
        // Latitude starts at -π/2 (the bottom pole) and steps by 2π/Edges, so after Edges/2 rows
        // it reaches π/2 when Edges is even; with 32 edges each step is π/16.
        double thetaC = (double)(i) * Math.PI * 2.0 / (double)(edges) -
          Math.PI / 2.0;
        double cosThetaC = Math.Cos( thetaC );
        double sinThetaC = Math.Sin( thetaC );
        double thetaNext = (double)(i + 1) * Math.PI * 2.0 / (double)(edges) -
          Math.PI / 2.0;
        double cosThetaNext = Math.Cos( thetaNext );
        double sinThetaNext = Math.Sin( thetaNext );

        for( int j = 0 ; j < edges ; j++ )
        {
          // surface
          double phiC = (double)(j) * ang / (double)(edges);
          // The Edges segments are spread evenly over the clamped range, so a range of π with 32
          // edges gives π/32 per face.
          double cosPhiC = Math.Cos( phiC );
          double sinPhiC = Math.Sin( phiC );
          double phiNext = (double)(j + 1) * ang / (double)(edges);
          double cosPhiNext = Math.Cos( phiNext );
          double sinPhiNext = Math.Sin( phiNext );

          // first triangle vertices
          if( i > 0 )
          {
            // This vertex is skipped on the bottom row, whose lower edge collapses to the pole
            // because cos θ = 0 there, so faces on that row get three vertices instead of four.
            nor.x = cosThetaC * cosPhiNext;
            nor.y = cosThetaC * sinPhiNext;
            nor.z = sinThetaC;
            // The unit-sphere point is used as the normal and is then scaled by the half sizes to
            // give the position; SizeY scales z and SizeZ scales y.
            pos.x = nor.x * sizeX2;
            pos.y = nor.y * sizeZ2;
            pos.z = nor.z * sizeY2;
            // U runs from 0 to 1 across the longitude segments. V runs from 1 on the bottom row
            // down to 0 at the top, so row 0 gives V = 1.
            tc.x = (double)(j + 1) * dU;
            tc.y = 1.0 - (double)(i) * dV;
            AddVertex( pos , nor , tc );
          }

          // second triangle vertices
          if( i < verEdges - 1 )
          {
            // This vertex is skipped on the top row, where the upper edge collapses to the top
            // pole in the same way.
            nor.x = cosThetaNext * cosPhiNext;
            nor.y = cosThetaNext * sinPhiNext;
            nor.z = sinThetaNext;
            pos.x = nor.x * sizeX2;
            pos.y = nor.y * sizeZ2;
            pos.z = nor.z * sizeY2;
            tc.x = (double)(j + 1) * dU;
            tc.y = 1.0 - (double)(i + 1) * dV;
            AddVertex( pos , nor , tc );
          }


          //  quad vertices
          nor.x = cosThetaNext * cosPhiC;
          nor.y = cosThetaNext * sinPhiC;
          nor.z = sinThetaNext;
          pos.x = nor.x * sizeX2;
          pos.y = nor.y * sizeZ2;
          pos.z = nor.z * sizeY2;
          // These two vertices are emitted on every row and walk the face edge back to the current
          // longitude, which completes the face's vertex order.
          tc.x = (double)(j) * dU;
          tc.y = 1.0 - (double)(i + 1) * dV;
          AddVertex( pos , nor , tc );

          nor.x = cosThetaC * cosPhiC;
          nor.y = cosThetaC * sinPhiC;
          nor.z = sinThetaC;
          pos.x = nor.x * sizeX2;
          pos.y = nor.y * sizeZ2;
          pos.z = nor.z * sizeY2;
          tc.x = (double)(j) * dU;
          tc.y = 1.0 - (double)(i) * dV;
          AddVertex( pos , nor , tc );

          // add face
          AddFace();
        }

        // cap
        if( ang < Math.PI * 2.0 - 1.0e-5 )
        {
          // cap at begining
          {
            // center vertex
            nor.x = 0.0;
            // Caps are built inside the row loop, so each row adds one triangle to each cap. The
            // 1e-5 tolerance keeps a range that equals 2π up to rounding from getting caps. The
            // start cap lies in the plane y = 0 at longitude 0 and faces -y.
            nor.y = -1.0;
            nor.z = 0.0;
            pos.x = 0.0;
            pos.y = 0.0;
            pos.z = 0.0;
            tc.x = 0.5;
            tc.y = 0.5;
            AddVertex( pos , nor , tc );

            // first vertex
            pos.x = cosThetaC * sizeX2;
            pos.y = 0.0;
            pos.z = sinThetaC * sizeY2;
            // The cap's half-ellipse profile is mapped onto a disc centred at (0.5, 0.5); for
            // example, the bottom pole (cos 0, sin -1) maps to (0.5, 1).
            tc.x = 0.5 + cosThetaC / 2.0;
            tc.y = 1.0 - ( 0.5 + sinThetaC / 2.0 );
            AddVertex( pos , nor , tc );

            // second vertex
            pos.x = cosThetaNext * sizeX2;
            pos.y = 0.0;
            pos.z = sinThetaNext * sizeY2;
            tc.x = 0.5 + cosThetaNext / 2.0;
            tc.y = 1.0 - ( 0.5 + sinThetaNext / 2.0 );
            AddVertex( pos , nor , tc );

            AddFace();
          }

          // cap at end
          {
            // The end cap lies in the plane rotated by the range. Its normal (-sin, cos, 0) points
            // in the direction of increasing longitude at that angle, and its two rim vertices are
            // added in the reverse order of the start cap's.
            double cosPhi = Math.Cos( ang );
            double sinPhi = Math.Sin( ang );

            // center vertex
            nor.x = -sinPhi;
            nor.y = cosPhi;
            nor.z = 0.0;
            pos.x = 0.0;
            pos.y = 0.0;
            pos.z = 0.0;
            tc.x = 0.5;
            tc.y = 0.5;
            AddVertex( pos , nor , tc );

            // first vertex
            pos.x = cosThetaNext * cosPhi * sizeX2;
            pos.y = cosThetaNext * sinPhi * sizeZ2;
            pos.z = sinThetaNext * sizeY2;
            // U is mirrored relative to the start cap (0.5 - cos θ / 2), so the two caps show the
            // profile facing opposite ways.
            tc.x = 0.5 - cosThetaNext / 2.0;
            tc.y = 1.0 - ( 0.5 + sinThetaNext / 2.0 );
            AddVertex( pos , nor , tc );

            // second vertex
            pos.x = cosThetaC * cosPhi * sizeX2;
            pos.y = cosThetaC * sinPhi * sizeZ2;
            pos.z = sinThetaC * sizeY2;
            tc.x = 0.5 - cosThetaC / 2.0;
            tc.y = 1.0 - ( 0.5 + sinThetaC / 2.0 );
            AddVertex( pos , nor , tc );

            AddFace();
          }
        }
      }
    }
  }
}
