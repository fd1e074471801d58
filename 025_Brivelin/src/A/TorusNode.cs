/*
 * Builds a torus mesh as a grid of quads. The outer loop walks the ring around the z axis in
 * TorusEdges steps, and the inner loop walks the tube cross-section in TubeEdges steps. Each quad
 * adds four vertices and then calls AddFace. Cosines, sines and texture values at the end of one
 * step are carried into the next step rather than recomputed. Every setter and CopyFrom calls
 * RebuildMesh( true ); the defaults give 32 × 16 = 512 quads.
 */
using System;

using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Geometry;


namespace A
{
  // torus
  internal class TorusNode :
    GeneratedGeometryNode
  {
    private double tubeRadius = 0.175;   // tube radius
    /// <summary>
    /// With the defaults, the surface reaches from 0.325 to 0.675 away from the z axis and 0.175
    /// above and below the ring plane.
    /// </summary>
    private double torusRadius = 0.5;    // big radius
    private int tubeEdges = 16;          // tube edges
    private int torusEdges = 32;         // torus edges


    public TorusNode( ISceneNodeFactory factory ) :
      base( factory )
    {
    }


    public double TubeRadius
    {
      get
      {
        return tubeRadius;
      }

      set
      {
        tubeRadius = value;
        RebuildMesh( true );
      }
    }

    public double TorusRadius
    {
      get
      {
        return torusRadius;
      }

      set
      {
        torusRadius = value;
        RebuildMesh( true );
      }
    }

    public int TubeEdges
    {
      get
      {
        return tubeEdges;
      }

      set
      {
        tubeEdges = value;
        RebuildMesh( true );
      }
    }

    public int TorusEdges
    {
      get
      {
        return torusEdges;
      }

      set
      {
        torusEdges = value;
        RebuildMesh( true );
      }
    }


    public override void CopyFrom( ISceneNode sourceNode ,
      bool cloneMaterials , bool cloneTextures )
    {
      if( !(sourceNode is TorusNode) )
        throw new BaseInvalidOperationException( LN.L(241289) );
      base.CopyFrom( sourceNode , cloneMaterials , cloneTextures );
      tubeRadius = ((TorusNode)sourceNode).TubeRadius;
      torusRadius = ((TorusNode)sourceNode).TorusRadius;
      tubeEdges = ((TorusNode)sourceNode).TubeEdges;
      torusEdges = ((TorusNode)sourceNode).TorusEdges;
      RebuildMesh( true );
    }


    protected override void BuildMesh()
    {
      base.BuildMesh();

      double dPhi = Math.PI * 2.0 / (double)(tubeEdges);
      // Edge counts of zero leave the loops empty, so no faces are built.
      double dTheta = Math.PI * 2.0 / (double)(torusEdges);
      double dTexV = 1.0 / (double)(torusEdges);
      double dTexU = 1.0 / (double)(tubeEdges);

      double theta = 0.0;

      // Cosine and sine of the previous ring angle; they start at angle 0.
      double x2 = 1.0;
      double y2 = 0.0;

      double texVPrev = 0.0;

      for( int th = 0 ; th < torusEdges ; th++ )
      {
        double th2 = theta + dTheta;
        double xp = Math.Cos( th2 );
        double yp = Math.Sin( th2 );

        double texV = texVPrev + dTexV;
        double phi = 0.0;

        double cp = Math.Cos( phi );
        double sp = Math.Sin( phi );
        // Distance of the tube point from the z axis: the ring radius plus the tube circle's
        // horizontal offset at this tube angle.
        double xc = torusRadius + tubeRadius * cp;

        double texU = 0.0;

        for( int py = 0 ; py < tubeEdges ; py++ )
        {
          double phiNext = phi + dPhi;
          double cp1 = Math.Cos( phi + dPhi );
          double sp1 = Math.Sin( phiNext );
          double xc2 = torusRadius + tubeRadius * cp1;

          double texUNext = texU + dTexU;


          // 1
          {
            // The normal is the tube-circle direction rotated to the ring angle, with y negated
            // like the position, and it has unit length since cos²θ cos²φ + sin²θ cos²φ + sin²φ =
            // 1.
            double nx = xp * cp;
            double ny = -yp * cp;
            double nz = sp;

            // Vertex 1 is at the new ring angle and the current tube angle. Vertices 2 and 3 step
            // back to the previous ring angle, and vertex 4 returns to the new ring angle at the
            // next tube angle, going around the quad. The ring texture coordinate is passed before
            // the tube coordinate.
            AddVertex( xp * xc , -yp * xc , tubeRadius * sp , nx , ny , nz , texV , texU );
          }

          // 2
          {
            double nx = x2 * cp;
            double ny = -y2 * cp;
            double nz = sp;

            AddVertex( x2 * xc , -y2 * xc , tubeRadius * sp , nx , ny , nz , texVPrev , texU );
          }

          // 3
          {
            double nx = x2 * cp1;
            double ny = -y2 * cp1;
            double nz = sp1;

            AddVertex( x2 * xc2 , -y2 * xc2 , tubeRadius * sp1 , nx , ny , nz , texVPrev , texUNext );
          }

          // 4
          {
            double nx = xp * cp1;
            double ny = -yp * cp1;
            double nz = sp1;

            AddVertex( xp * xc2 , -yp * xc2 , tubeRadius * sp1 , nx , ny , nz , texV , texUNext );
          }

          AddFace();
          // Carries this step's end angle, trig values, axis distance and U into the next tube
          // step.
          phi = phiNext;
          cp = cp1;
          sp = sp1;
          xc = xc2;
          texU = texUNext;
        }

        // Carries this ring angle's cosine, sine and V into the next ring step, where they become
        // the previous edge.
        theta = th2;
        x2 = xp;
        y2 = yp;
        texVPrev = texV;
      }
    }
  }
}
