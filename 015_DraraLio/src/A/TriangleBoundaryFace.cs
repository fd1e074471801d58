/*
 * A boundary face on three nodes that holds a kind, a section number, a value and a second value,
 * and applies itself to an assembled system. For a fixed temperature, Set_Bc writes the value into
 * each node by eliminating its row and column. Heat flux changes nothing. Convection adds a 3×3
 * matrix and a nodal load scaled by area × coefficient. CalcFaceAreaAndFlow reads nodal values
 * from m_force, the array fixed nodes are written into, and reports area and convective flow.
 * QuadBoundaryFace reuses the static helpers and overrides Nodes, Set_Bc and the flow calculation.
 */
using System;
using System.Windows.Forms;



namespace A
{
  class TriangleBoundaryFace : FemSolverBase, DraraLio.FemTopology.IFemBoundaryElement, IDisposable
  {
    /// <summary>
    /// Section number the face belongs to, returned by Section.
    /// </summary>
    public int sec__ = -1;
    /// <summary>
    /// Node numbers; −1 until a constructor stores them.
    /// </summary>
    public int n1__ = -1, n2__ = -1, n3_nmr__ = -1;
    /// <summary>
    /// value_1__ is the fixed temperature for fixed faces and the coefficient for convective ones.
    /// cal_temp__ is the reference temperature convection uses.
    /// </summary>
    public double value_1__, cal_temp__;

    public TriangleBoundaryFace(FemBoundaryKind t) :
      base(t)
    {
      // Only FixedTemperature, HeatFlux and Convection are accepted. Any other type code throws, including a cast from a raw
      // integer.
      if (t != FemBoundaryKind.FixedTemperature && t != FemBoundaryKind.HeatFlux && t != FemBoundaryKind.Convection)
      {
        throw new Exception(GI.L(8690));
      }
    }

    /// <summary>
    /// The kind is cast and then checked by the constructor above, so an unknown code throws before
    /// any field is stored.
    /// </summary>
    public TriangleBoundaryFace(int type, int sec, int n1, int n2, int n3,
      double value, double value2) :
      this((FemBoundaryKind)type)
    {
      this.sec__ = sec;
      this.n1__ = n1;
      this.n2__ = n2;
      this.n3_nmr__ = n3;
      this.value_1__ = value;
      this.cal_temp__ = value2;
    }
    public TriangleBoundaryFace(FemBoundaryKind type, int sec, int n1, int n2, int n3,
      double value, double value2) :
      this(type)
    {
      this.sec__ = sec;
      this.n1__ = n1;
      this.n2__ = n2;
      this.n3_nmr__ = n3;
      this.value_1__ = value;
      this.cal_temp__ = value2;
    }

    #region Properties ( 3 )

    /// <summary>
    /// Casts the kind's numeric value directly, so the two enums must keep matching values.
    /// </summary>
    public DraraLio.FemTopology.eIFemBoundaryType Type
    {
      get
      {
        return (DraraLio.FemTopology.eIFemBoundaryType)m_owner;
      }
    }
    public int Section
    {
      get
      {
        return sec__;
      }
    }
    public double[] Values
    {
      get
      {
        // A fresh array on each call.
        return new double[] { value_1__, cal_temp__ };
      }
    }

    #endregion Properties

    /// <summary>
    /// Imposes temperature dwert on node mit by elimination. A node already flagged is left alone,
    /// so where faces share a node the first face applied wins. The load is adjusted with column
    /// mit before that column is zeroed. Example: K[2,mit] = −3 and dwert = 50 add 150 to
    /// forceExcitation[2].
    /// </summary>
    protected static void FemBc_W_Type(DraraLio.FemTopology.FemBaseStructure fem,
      int mit, double dwert)
    {
      if (fem.m_coords.GetDirichletFlag(mit) != 0)
      {
        return;
      }
      fem.m_force[mit] = dwert;
      int ip = fem.m_stiffness.Rows;
      for (int i = 1; i <= ip; i++)
      {
        fem.m_forceExcitation[i] -= fem.m_stiffness[i, mit] * dwert;
      }
      // With the row and column zeroed, 1 on the diagonal and the load set to dwert, the solution
      // at mit is exactly dwert.
      fem.m_forceExcitation[mit] = dwert;
      for (int i = 1; i <= ip; i++)
      {
        fem.m_stiffness[mit, i] = 0.0;
      }

      for (int i = 1; i <= ip; i++)
      {
        fem.m_stiffness[i, mit] = 0.0;
      }
      fem.m_stiffness[mit, mit] = 1.0;

      // Marks the node so later faces sharing it skip it.
      fem.m_coords.SetDirichletFlag(mit, (byte)1);
    }

    /// <summary>
    /// This is a no-op, so HeatFlux faces leave the system unchanged.
    /// </summary>
    protected static void FemBc_N_Type(DraraLio.FemTopology.FemBaseStructure fem,
      int mit )
    {
    }
    private void FemBc_TypeNormal(DraraLio.FemTopology.FemBaseStructure fem)
    {
      var ans1 = fem.m_coords.GetCoordinate(n1__);
      var ans2 = fem.m_coords.GetCoordinate(n2__);
      var ans3 = fem.m_coords.GetCoordinate(n3_nmr__);

      DraraLio.FemMath.FemVector v1 = DraraLio.FemMath.FemVector.Subtract(ans2, ans1);
      DraraLio.FemMath.FemVector v2 = DraraLio.FemMath.FemVector.Subtract(ans3, ans2);
      DraraLio.FemMath.FemVector cross1 = DraraLio.FemMath.FemVector.CrossProduct(v1, v2);
      var dd1 = cross1.Normalize();

      if (System.Math.Abs(dd1) < 1e-10)
      {
        return;
      }

      var ohp = RigidTransform.ToLocalFrame(ans1, cross1);

      DraraLio.FemMath.FemVector[] totalAns = new DraraLio.FemMath.FemVector[4];
      totalAns[1] = ohp.Apply(ans1);
      totalAns[2] = ohp.Apply(ans2);
      totalAns[3] = ohp.Apply(ans3);

      var dhinw = System.Math.Abs(dd1) / 2.0 * value_1__ / 3.0;

      var iaccn = Nodes;
      double[,] a4 = new double[4, 4];

      DraraLio.FemMath.FemVector ExtraVector;
      double mittlz;
      for (int i = 1; i <= 3; i++)
      {
        for (int j = 1; j <= 3; j++)
        {
          a4[i, j] = 0.0;
        }
      }
      ExtraVector = new DraraLio.FemMath.FemVector(0.0, 0.0, dhinw);
      for (int il = 1; il <= 3; il++)
      {
        int ils = (il % 3) + 1;
        int ilss = (ils % 3) + 1;

        DraraLio.FemMath.FemVector bkord = DraraLio.FemMath.FemVector.Addition(totalAns[il], ExtraVector);
        DraraLio.FemMath.FemVector bkord1 = DraraLio.FemMath.FemVector.Addition(totalAns[1], totalAns[2]);
        bkord1.Addition(totalAns[3]);
        bkord1.Addition(bkord);
        bkord1.X /= 4.0;
        bkord1.Y = bkord1.Y / 4;
        bkord1.Z /= 4.0;

        DraraLio.FemMath.FemVector vekab = DraraLio.FemMath.FemVector.Subtract(bkord1, totalAns[il]);
        DraraLio.FemMath.FemVector vekbc = DraraLio.FemMath.FemVector.Subtract(bkord1, totalAns[ils]);
        DraraLio.FemMath.FemVector vekac = DraraLio.FemMath.FemVector.Subtract(bkord1, totalAns[ilss]);

        DraraLio.FemMath.FemVector hilfab = vekab.Normalized();
        DraraLio.FemMath.FemVector hilfbc = vekbc.Normalized();
        DraraLio.FemMath.FemVector hilfac = vekac.Normalized();

        double sptab = DraraLio.FemMath.FemVector.ScalarTripleProduct(hilfab, hilfbc, hilfac);
        double skab = DraraLio.FemMath.FemVector.ScalarTripleProduct(ExtraVector, hilfbc, hilfac) / sptab;
        double skbc = DraraLio.FemMath.FemVector.ScalarTripleProduct(hilfab, ExtraVector, hilfac) / sptab;
        double skac = DraraLio.FemMath.FemVector.ScalarTripleProduct(hilfab, hilfbc, ExtraVector) / sptab;

        hilfab.MultWithScalar(skab);
        hilfbc.MultWithScalar(skbc);
        hilfac.MultWithScalar(skac);
        a4[il, il] += hilfab.Z;
        a4[il, ils] += hilfbc.Z;
        a4[il, ilss] += hilfac.Z;
      }
      for (int i = 1; i <= 3; i++)
      {
        for (int j = 1; j <= 3; j++)
        {
          fem.m_stiffness[iaccn[i - 1], iaccn[j - 1]] -= a4[i, j];
        }
      }
      mittlz = dhinw * cal_temp__;
      fem.m_forceExcitation[n1__] -= mittlz;
      fem.m_forceExcitation[n2__] -= mittlz;
      fem.m_forceExcitation[n3_nmr__] -= mittlz;
    }
    /// <summary>
    /// Convection on a triangle; a coefficient below 1e-5 in magnitude adds nothing.
    /// </summary>
    private void FemBc_TypeDiffTemp(DraraLio.FemTopology.FemBaseStructure fem)
    {
      if (System.Math.Abs(value_1__) < 1e-5)
      {
        return;
      }

      var ans = new DraraLio.FemMath.FemVector[4];
      ans[1] = fem.m_coords.GetCoordinate(n1__);
      ans[2] = fem.m_coords.GetCoordinate(n2__);
      ans[3] = fem.m_coords.GetCoordinate(n3_nmr__);

      DraraLio.FemMath.FemVector v1 = DraraLio.FemMath.FemVector.Subtract(ans[2], ans[1]);
      DraraLio.FemMath.FemVector v2 = DraraLio.FemMath.FemVector.Subtract(ans[3], ans[1]);
      DraraLio.FemMath.FemVector cross1 = new DraraLio.FemMath.FemVector(DraraLio.FemMath.FemVector.CrossProduct(v1, v2));
      // cross1 becomes the unit normal and dd1 is used as the cross product's length, twice the
      // triangle area, so dhinw = area × coefficient / 3. Example: legs of length 2 give dd1 = 4
      // and area 2, and with coefficient 3, dhinw = 2.
      var dd1 = cross1.Normalize();
      if (dd1 < 1e-15)
      {
        return;
      }

      var dhinw = System.Math.Abs(dd1) / 2.0 * value_1__ / 3.0;
      var iaccn = Nodes;

      DraraLio.FemMath.FemMatrix a2x2 = new DraraLio.FemMath.FemMatrix(3, 3);

      // The normal scaled to length dhinw, pointing against cross1.
      DraraLio.FemMath.FemVector cross_t = new DraraLio.FemMath.FemVector(cross1);
      cross_t.MultWithScalar(-dhinw);

      for (int il = 1; il <= 3; il++)
      {
        int ils = (il % 3) + 1;
        int ilss = (ils % 3) + 1;

        // Averages the three vertices with vertex il shifted by cross_t; the unit vectors from
        // each vertex to that point form the basis used below.
        DraraLio.FemMath.FemVector bkord = DraraLio.FemMath.FemVector.Addition(ans[il], cross_t);
        DraraLio.FemMath.FemVector bkord1 = DraraLio.FemMath.FemVector.Addition(ans[1], ans[2]);
        bkord1.Addition(ans[3]);
        bkord1.Addition(bkord);
        bkord1.X /= 4.0;
        bkord1.Y = bkord1.Y / 4;
        bkord1.Z /= 4.0;

        DraraLio.FemMath.FemVector vekab = DraraLio.FemMath.FemVector.Subtract(bkord1, ans[il]);
        DraraLio.FemMath.FemVector vekbc = DraraLio.FemMath.FemVector.Subtract(bkord1, ans[ils]);
        DraraLio.FemMath.FemVector vekac = DraraLio.FemMath.FemVector.Subtract(bkord1, ans[ilss]);

        DraraLio.FemMath.FemVector ans1_t = vekab.Normalized();
        DraraLio.FemMath.FemVector ans2_t = vekbc.Normalized();
        DraraLio.FemMath.FemVector ans3_t = vekac.Normalized();

        // A near-zero determinant abandons the whole face before anything reaches the system.
        double sptab = DraraLio.FemMath.FemVector.ScalarTripleProduct(ans1_t, ans2_t, ans3_t);
        if (System.Math.Abs(sptab) < 1e-15)
        {
          return;
        }

        // Cramer's rule: skab, skbc and skac are the components of cross_t in that basis, so the
        // three scaled vectors sum to cross_t.
        double skab = DraraLio.FemMath.FemVector.ScalarTripleProduct(cross_t, ans2_t, ans3_t) / sptab;
        double skbc = DraraLio.FemMath.FemVector.ScalarTripleProduct(ans1_t, cross_t, ans3_t) / sptab;
        double skac = DraraLio.FemMath.FemVector.ScalarTripleProduct(ans1_t, ans2_t, cross_t) / sptab;

        ans1_t.MultWithScalar(skab);
        ans2_t.MultWithScalar(skbc);
        ans3_t.MultWithScalar(skac);

        // Their normal components therefore sum to cross1·cross_t = −dhinw. Subtracting them makes
        // every row of a2x2 add up to dhinw.
        double ddo = DraraLio.FemMath.FemVector.DotProduct(cross1, ans1_t);
        double dde = DraraLio.FemMath.FemVector.DotProduct(cross1, ans2_t);
        double dol = DraraLio.FemMath.FemVector.DotProduct(cross1, ans3_t);

        a2x2[il, il] -= ddo;
        a2x2[il, ils] -= dde;
        a2x2[il, ilss] -= dol;
      }
      for (int i = 1; i <= 3; i++)
      {
        for (int j = 1; j <= 3; j++)
        {
          // Row i goes to node Nodes[i-1].
          fem.m_stiffness[iaccn[i - 1], iaccn[j - 1]] += a2x2[i, j];
        }
      }
      // Each node's load is dhinw × cal_temp__, its row sum times cal_temp__, so a uniform field
      // at cal_temp__ balances these added terms.
      double dflin = dhinw * cal_temp__;
      fem.m_forceExcitation[n1__] += dflin;
      fem.m_forceExcitation[n2__] += dflin;
      fem.m_forceExcitation[n3_nmr__] += dflin;
    }

    internal virtual bool CalcFaceAreaAndFlow(
      DraraLio.FemTopology.FemBaseStructure fem,
      out double area,
      out double tempCoef,
      out double rsCoef,
      out double HH)
    {
      area = 0;
      tempCoef = 0;
      rsCoef = 0;
      HH = 0;

      var ax1 = fem.m_coords.GetCoordinate(n1__);
      var ax2 = fem.m_coords.GetCoordinate(n2__);
      var ax3 = fem.m_coords.GetCoordinate(n3_nmr__);

      DraraLio.FemMath.FemVector v1 = DraraLio.FemMath.FemVector.Subtract(ax2, ax1);
      DraraLio.FemMath.FemVector v2 = DraraLio.FemMath.FemVector.Subtract(ax3, ax1);
      DraraLio.FemMath.FemVector cross1 = DraraLio.FemMath.FemVector.CrossProduct(v1, v2);

      // Half the cross product length is the triangle area.
      area = .5*cross1.CalcLength();

      if (area < 1e-8)
      {
        return false;
      }

      // Faces that are not convective, or have a near-zero coefficient, report value_1__ in HH
      // with zero flow and resistance.
      HH = value_1__;

      // Only convective faces report a flow: coefficient times (ambient minus the face's mean
      // nodal temperature). The resistance is 1/coefficient.
      if (m_owner == FemBoundaryKind.Convection)
      {
        if (System.Math.Abs(value_1__) > 1e-8)
        {
          HH = cal_temp__;
          rsCoef = 1 / value_1__;
          // Example: coefficient 5, cal_temp__ 20 and nodal values 10, 10, 13 give mean 11, rsCoef
          // 0.2 and tempCoef = 45.
          double tempa = (fem.m_force[n1__] + fem.m_force[n2__] + fem.m_force[n3_nmr__]) / 3;
          tempCoef = (HH - tempa) / rsCoef;
        }
      }

      return true;

    }




    #region Methods ( 2 )

    // Public Methods ( 2 ) 

    public virtual void Dispose()
    {
    }
    public override void Set_Bc(DraraLio.FemTopology.FemBaseStructure fem)
    {
      switch (m_owner)
      {
        // Each node is fixed in turn and skips itself if another face already fixed it.
        case FemBoundaryKind.FixedTemperature:
          FemBc_W_Type(fem, n1__, value_1__);
          FemBc_W_Type(fem, n2__, value_1__);
          FemBc_W_Type(fem, n3_nmr__, value_1__);
          break;
        case FemBoundaryKind.HeatFlux:
          FemBc_N_Type(fem, n1__);
          FemBc_N_Type(fem, n2__);
          FemBc_N_Type(fem, n3_nmr__);
          break;
        case FemBoundaryKind.Convection:
          FemBc_TypeDiffTemp(fem);
          break;
      }
    }

    #endregion Methods

    #region Properties ( 1 )

    /// <summary>
    /// Gets the nodes.
    /// </summary>
    /// <value>The nodes.</value>
    public virtual int[] Nodes
    {
      get
      {
        // A new array on each call; its order sets which row of the 3×3 matrix each node receives.
        return new int[] { n1__, n2__, n3_nmr__};
      }
    }

    #endregion Properties
  }
}
