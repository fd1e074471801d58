/*
 * A boundary face with four corner nodes, reusing the triangle face's kind validation, fields and
 * fixed-temperature helper. Set_Bc fixes all four nodes for a fixed temperature and does nothing
 * for heat flux. For convection it adds a lumped 4×4 matrix and an equal nodal load, both scaled
 * by area × coefficient. CalcFaceAreaAndFlow splits the quad along the 1-3 diagonal and reports
 * the area and an area-weighted convective flow. Nodes gives the four node numbers in the order
 * the matrix rows use.
 */
using System;
using System.Windows.Forms;


namespace A
{
  class QuadBoundaryFace : TriangleBoundaryFace, DraraLio.FemTopology.IFemBoundaryElement, IDisposable
  {

    #region Constructors ( 2 )

    /// <summary>
    /// The base constructor validates the kind and stores nodes 1-3, the value and the second
    /// value; only the fourth node is set here.
    /// </summary>
    public QuadBoundaryFace(int type, int sec, int n1, int n2, int n3, int n4, double value, double value2) :
      base(type, sec, n1, n2, n3, value, value2)
    {
      n4_nmr__ = n4;
    }
    public QuadBoundaryFace(FemBoundaryKind type, int sec, int n1, int n2, int n3, int n4, double value, double value2) :
      base(type, sec, n1, n2, n3, value, value2)
    {
      n4_nmr__ = n4;
    }

    #endregion Constructors

    #region Methods ( 4 )

    // Public Methods ( 2 ) 

    public override void Set_Bc(DraraLio.FemTopology.FemBaseStructure fem)
    {
      // Types other than FixedTemperature, HeatFlux and Convection add nothing to the system.
      switch (m_owner)
      {
        case FemBoundaryKind.FixedTemperature:
          FemBc_W_Type(fem, n1__, value_1__);
          FemBc_W_Type(fem, n2__, value_1__);
          FemBc_W_Type(fem, n3_nmr__, value_1__);
          FemBc_W_Type(fem, n4_nmr__, value_1__);
          break;
        case FemBoundaryKind.HeatFlux:
          FemBc_N_Type(fem, n1__);
          FemBc_N_Type(fem, n2__);
          FemBc_N_Type(fem, n3_nmr__);
          FemBc_N_Type(fem, n4_nmr__);
          break;
        case FemBoundaryKind.Convection:
          FemBc_TypeRobin1(fem);
          break;
      }
    }

    public override void Dispose()
    {
    }

    // Private Methods ( 1 ) 

    /// <summary>
    /// vierseitiges Robin- Element
    /// </summary>
    private void FemBc_TypeRobin1(DraraLio.FemTopology.FemBaseStructure fem)
    {
      // A coefficient below 1e-5 in magnitude adds nothing to matrix or load.
      if (System.Math.Abs(value_1__) < 1e-5)
      {
        return;
      }

      // Sized 5 so corners use indices 1..4; slot 0 stays empty.
      var an = new DraraLio.FemMath.FemVector[5];


      an[1] = fem.m_coords.GetCoordinate(n1__);
      an[2] = fem.m_coords.GetCoordinate(n2__);
      an[3] = fem.m_coords.GetCoordinate(n3_nmr__);
      an[4] = fem.m_coords.GetCoordinate(n4_nmr__);
      // cross1 spans triangle 1-2-3 and cross2 spans triangle 3-4-1. Each length is twice its
      // triangle's area, so dsum is the quad area for a planar quad; a unit square gives dd1 = dd2
      // = 1 and dsum = 1.
      DraraLio.FemMath.FemVector v1 = DraraLio.FemMath.FemVector.Subtract(an[2], an[1]);
      DraraLio.FemMath.FemVector v2 = DraraLio.FemMath.FemVector.Subtract(an[3], an[1]);
      DraraLio.FemMath.FemVector cross1 = DraraLio.FemMath.FemVector.CrossProduct(v1, v2);
      DraraLio.FemMath.FemVector v12 = DraraLio.FemMath.FemVector.Subtract(an[4], an[3]);
      DraraLio.FemMath.FemVector v22 = DraraLio.FemMath.FemVector.Subtract(an[1], an[4]);
      DraraLio.FemMath.FemVector cross2 = DraraLio.FemMath.FemVector.CrossProduct(v12, v22);

      double dd1 = cross1.CalcLength();
      double dd2 = cross2.CalcLength();

      double dsum = (dd1 + dd2) * .5;

      // Degenerate faces add nothing.
      if (dsum < 1e-15)
      {
        return;
      }

      // ddpa = area × coefficient, the total that the matrix and the load distribute.
      double ddpa = dsum * value_1__;
      double dmu = ddpa * .5;

      var iaccn = Nodes;



      double[,] a4 = new double[5, 5];


      // With al = 5/12, s1 = s2 = 5/48 and t1 = t2 = 7/48. That gives sum2 = 7/48·dmu on the
      // diagonal, sum1 = sum32 = 6/48·dmu for edge neighbours, and sum3 = 5/48·dmu for the
      // opposite corner. Each row sums to dmu/2 = ddpa/4, so the whole matrix adds up to ddpa.
      double al = 5.0 / 12.0;
      double be = 1 - al;
      double s1 = al / 4;
      double s2 = s1;
      double t1 = be / 4;
      double t2 = t1;


      double sum2 = (t1 + t2) * dmu / 2;
      double sum1 = (t1 + s1) * dmu / 2;
      double sum3 = (s2 + s1) * dmu / 2;
      double sum32 = sum1;



      for (int i = 1; i < 5; i++)
      {
        // i1 and i3 are the neighbours of corner i around the quad and i2 is the opposite corner;
        // for i = 4 they are 1, 3 and 2.
        int i1 = i % 4 + 1;
        int i2 = i1 % 4 + 1;
        int i3 = i2 % 4 + 1;

        a4[i, i] += sum2;
        a4[i, i1] += sum1;
        a4[i, i2] +=  sum3;
        a4[i, i3] += sum32;
      }


      for (int i = 1; i <= 4; i++)
      {
        for (int j = 1; j <= 4; j++)
        {
          // Row i of a4 goes to node Nodes[i-1], so Nodes must list n1..n4 in this order.
          fem.m_stiffness[iaccn[i - 1], iaccn[j - 1]] += a4[i, j];
        }
      }


      // Each corner gets a quarter of area × coefficient × cal_temp__, equal to its matrix row sum
      // times cal_temp__, so a uniform field at cal_temp__ balances these added terms.
      double dvo = .25*ddpa*cal_temp__;

      fem.m_forceExcitation[n1__]+=dvo;
      fem.m_forceExcitation[n2__]+=dvo;
      fem.m_forceExcitation[n3_nmr__]+=dvo;
      fem.m_forceExcitation[n4_nmr__]+=dvo;
    }

    // Internal Methods ( 1 ) 

    internal override bool CalcFaceAreaAndFlow(
    DraraLio.FemTopology.FemBaseStructure fem,
    out double area,
    out double tempCoef,
    out double rsCoef,
    out double HH)
    {
      // All outputs start at zero, and a face under 1e-8 in area returns false with them
      // unchanged.
      area = 0;
      tempCoef = 0;
      rsCoef = 0;
      HH = 0;

      DraraLio.FemMath.FemVector[] crds = new DraraLio.FemMath.FemVector[5];

      // Splits along the 1-3 diagonal: ta is the area of triangle 1-2-3 and dd2 that of triangle
      // 1-3-4.
      crds[1] = fem.m_coords.GetCoordinate(n1__);
      crds[2] = fem.m_coords.GetCoordinate(n2__);
      crds[3] = fem.m_coords.GetCoordinate(n3_nmr__);
      crds[4] = fem.m_coords.GetCoordinate(n4_nmr__);
      DraraLio.FemMath.FemVector v1 = DraraLio.FemMath.FemVector.Subtract(crds[2], crds[1]);
      DraraLio.FemMath.FemVector v2 = DraraLio.FemMath.FemVector.Subtract(crds[3], crds[1]);
      DraraLio.FemMath.FemVector cross1 = DraraLio.FemMath.FemVector.CrossProduct(v1, v2);

      var ta = .5*cross1.CalcLength();


      v1 = DraraLio.FemMath.FemVector.Subtract(crds[3], crds[1]);
      v2 = DraraLio.FemMath.FemVector.Subtract(crds[4], crds[1]);
      cross1 = DraraLio.FemMath.FemVector.CrossProduct(v1, v2);
      var dd2 = .5 * cross1.CalcLength();

      area = ta + dd2;

      if (area < 1e-8)
      {
        return false;
      }


      // Non-convective faces, or a near-zero coefficient, report value_1__ in HH and no flow.
      HH = value_1__;

      if (m_owner == FemBoundaryKind.Convection)
      {
        if (System.Math.Abs(value_1__) > 1e-8)
        {
          HH = cal_temp__;
          rsCoef = 1 / value_1__;
          // Each triangle's flow is coefficient × (cal_temp__ − mean of its three m_force values),
          // and tempCoef weights them by area share. Example: coefficient 10, cal_temp__ 20 and
          // all nodes 30 give −100 from both halves, so tempCoef = −100.
          double tempa = (fem.m_force[n1__] + fem.m_force[n2__] + fem.m_force[n3_nmr__]) / 3;
          double tempa1 = (HH - tempa) / rsCoef;
          tempa = (fem.m_force[n1__] + fem.m_force[n3_nmr__] + fem.m_force[n4_nmr__]) / 3;
          double tempa2 = (HH - tempa) / rsCoef;
          tempCoef = tempa1 * ta / area + tempa2 * dd2 / area;
        }
      }

      return true;
    }

    #endregion Methods

    /// <summary>
    /// Fourth corner; −1 until a constructor sets it.
    /// </summary>
    public int n4_nmr__ = -1;

    #region Properties ( 1 )

    /// <summary>
    /// Gets the nodes.
    /// </summary>
    /// <value>The nodes.</value>
    public override int[] Nodes
    {
      get
      {
        // A new array on each call, in the row order FemBc_TypeRobin1 uses.
        return new int[] { n1__, n2__, n3_nmr__, n4_nmr__ };
      }
    }

    #endregion Properties
  }


}
