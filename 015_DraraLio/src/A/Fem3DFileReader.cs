/*
 * Fills parts of a 3D heat-conduction model from a text stream, one part per call: node
 * coordinates, elements, materials or boundary faces, each into its table on the model. Each Read*
 * method reads a count line and then that many records through ReadTokens. Any failure becomes an
 * exception that carries the current line number and text. CreateElement checks elements against
 * the coordinate table, so ReadCoordinates should fill the model before ReadElements runs.
 */
using System;
using System.IO;

namespace A
{
  class Fem3DFileReader : Fem3DReaderBase
  {
    public Fem3DFileReader(DraraLio.HeatConduction3D fem, StreamReader sr) :
      base(fem,sr)
    {
    }
    public void ReadCoordinates()
    {
      try
      {
        string[] alstr = base.ReadTokens();
        int num = Convert.ToInt32(alstr[0]);
        // The table is 1-based: rows 1..num, columns 1..3.
        fem__.m_coords = new DraraLio.FemTopology.FemCoordinateTable(3, num);

        for (int i = 1; i <= num; i++)
        {
          // Calls L on the structure every 25 records while reading.
          if ((i % 25) == 0)
          {
            ((DraraLio.FemTopology.FemBaseStructure)fem__).BackgroundWorkCanceled();
          }
          alstr = base.ReadTokens();
          // Token 0 of a record, its index, is ignored, and the value is stored at row i.
          fem__.m_coords[i, 1] = Convert.ToDouble(alstr[1]);
          fem__.m_coords[i, 2] = Convert.ToDouble(alstr[2]);
          fem__.m_coords[i, 3] = Convert.ToDouble(alstr[3]);
        }
      }
      catch (Exception e)
      {
        // lineNr__ starts at zero for a new instance and counts every line ReadTokens reads, blank
        // and comment lines included.
        throw new Exception(GI.L(9094) + lineNr__.ToString() + GI.L(9105) + line__ +
          GI.L(9114) + e.Message);
      }
      finally
      {
        // Each reader closes the stream even on success, so one Fem3DFileReader instance can run only one Read*
        // method.
        sr__.Close();
      }

    }
    public void ReadElements()
    {
      try
      {
        string[] alstr = base.ReadTokens();

        int num = Convert.ToInt32(alstr[0]);
        fem__.m_elements = new DraraLio.FemTopology.FemElementTable(num);

        for (int i = 1; i <= num; i++)
        {
          if ((i % 25) == 0)
          {
            ((DraraLio.FemTopology.FemBaseStructure)fem__).BackgroundWorkCanceled();
          }
          alstr = base.ReadTokens();
          // The element kind comes from the token count and token 1. For example, a 10-token line
          // is a tetrahedron with id at token 1 and nodes at tokens 2 to 5.
          fem__.m_elements[i] = CreateElement(alstr);
        }
      }
      catch (Exception e)
      {
        throw new Exception(GI.L(9094) + lineNr__.ToString() + GI.L(9105) + line__
          + GI.L(9114) + e.Message);
      }
      finally
      {
        sr__.Close();
      }
    }
    public void ReadMaterialTable()
    {
      try
      {
        string[] alstr = base.ReadTokens();
        int num = Convert.ToInt32(alstr[0]);

        // Allocation comes first, because SetMaterial fills indices 1..num.
        fem__.m_materials.Allocate(num);

        double a1 = 0;
        double b1 = 0;
        double c1 = 0;
        for (int i = 1; i <= num; i++)
        {
          alstr = base.ReadTokens();
          // Unlike the base reader's material loop, this one always takes three values from tokens
          // 1 to 3.
          a1 = Convert.ToDouble(alstr[1]);
          b1 = Convert.ToDouble(alstr[2]);
          c1 = Convert.ToDouble(alstr[3]);
          fem__.m_materials.SetMaterial(i, a1, b1, c1);

        }
      }
      catch (Exception e)
      {
        throw new Exception(GI.L(9094) + lineNr__.ToString() + GI.L(9105) + line__ +
          GI.L(9114) + e.Message);
      }
      finally
      {
        sr__.Close();
      }
    }
    public void ReadBoundaries()
    {
      try
      {
        string[] alstr = base.ReadTokens();

        int num = Convert.ToInt32(alstr[0]);

        fem__.m_cntBoundarySections = num;

        // Sized num + 1 so section indices 1..num fit directly; slot 0 is unused.
        int[] secTypes = new int[num + 1];
        double[] secValues = new double[num + 1];
        double[] secValues2 = new double[num + 1];

        for (int i = 1; i <= num; i++)
        {
          alstr = base.ReadTokens();
          // Section lines give the type, value and second value at tokens 1 to 3. They are stored
          // by index 1..num.
          secTypes[i] = Convert.ToInt32(alstr[1]);
          secValues[i] = Convert.ToDouble(alstr[2]);
          secValues2[i] = Convert.ToDouble(alstr[3]);
        }

        int k;
        int n1 = 0;
        int n2 = 0;
        int n3 = 0;
        int n4 = 0;

        FemBoundaryKind type = FemBoundaryKind.None;

        alstr = base.ReadTokens();
        // A second count line gives the number of boundary faces.
        int naAnz = Convert.ToInt32(alstr[0]);

        fem__.m_solvers = new FemSolverTable(naAnz);

        for (int i = 1; i <= naAnz; i++)
        {

          if ((i % 25) == 0)
          {
            ((DraraLio.FemTopology.FemBaseStructure)fem__).BackgroundWorkCanceled();
          }

          alstr = base.ReadTokens();

          k = Convert.ToInt32(alstr[1]);
          // The section index from token 1 selects the type. Code 1 is FixedTemperature, 3 is
          // Convection, and any other is HeatFlux. An index outside 1..num throws.
          switch (secTypes[k])
          {
            case 1:
              type = FemBoundaryKind.FixedTemperature;
              break;
            case 3:
              type = FemBoundaryKind.Convection;
              break;
            case 2:
            default:
              type = FemBoundaryKind.HeatFlux;
              break;
          }

          // With 5 tokens (index, section, three nodes) the face is a triangle, and with 6 it is a
          // quad. For example, "7 2 10 11 12" gives a triangle of section 2 with nodes 12, 11, 10.
          // Any other length leaves slot i unset.
          if (alstr.Length == 5)
          {
            n1 = Convert.ToInt32(alstr[2]);
            n2 = Convert.ToInt32(alstr[3]);
            n3 = Convert.ToInt32(alstr[4]);
            // The node order is reversed when the face is built, which flips the face's winding.
            fem__.m_solvers[i] = new TriangleBoundaryFace(type, k, n3, n2, n1, secValues[k], secValues2[k]);
          }
          else if (alstr.Length == 6)
          {
            n1 = Convert.ToInt32(alstr[2]);
            n2 = Convert.ToInt32(alstr[3]);
            n3 = Convert.ToInt32(alstr[4]);
            n4 = Convert.ToInt32(alstr[5]);
            // The quad's nodes are reversed in the same way.
            fem__.m_solvers[i] = new QuadBoundaryFace(type, k, n4, n3, n2, n1, secValues[k], secValues2[k]);
          }


        }
      }
      catch (Exception e)
      {
        throw new Exception(GI.L(9094) + lineNr__.ToString() + GI.L(9105) + line__ +
          GI.L(9114) + e.Message);
      }
      finally
      {
        sr__.Close();
      }
    }

    /// <summary>
    /// Only the separate Read* methods fill this model.
    /// </summary>
    public override void Read()
    {
      // Reading all the data at once is not supported here. Use the separate Read* methods.
      throw new Exception(GI.L(9121));
    }

  }
}
