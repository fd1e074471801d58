/*
 * Parses a space-separated text model into a HeatConduction3D object in a fixed order. The order
 * is: a header line whose second token is checked, a line with dimension, node count and element
 * count, the material block, node coordinates, elements, and boundary faces. Every read goes
 * through ReadTokens, which skips blank and '#' lines and counts physical lines, so a failure
 * anywhere in Read is rethrown with the current line number and raw text. Coordinates are stored
 * before elements are built because element construction reorders or checks nodes against them.
 */
using System;


namespace A
{
  class Fem3DReaderBase
  {
    /// <summary>
    /// Model being filled; Read replaces its coordinate, element and solver tables.
    /// </summary>
    protected DraraLio.HeatConduction3D fem__;
    /// <summary>
    /// Source stream; it is only read here and is not closed by this class.
    /// </summary>
    protected System.IO.StreamReader sr__;
    /// <summary>
    /// Raw text of the last line ReadTokens read (null once the stream is exhausted); Read quotes
    /// it in its error message.
    /// </summary>
    protected string line__;
    /// <summary>
    /// Count of physical lines ReadTokens has consumed, blank and comment lines included.
    /// </summary>
    protected int lineNr__;


    public Fem3DReaderBase(DraraLio.HeatConduction3D fem,
      System.IO.StreamReader sr)
    {
      fem__ = fem;
      sr__ = sr;
    }

    /// <summary>
    /// Echoes every line it reads to the console and returns the first trimmed line that is
    /// non-empty and does not start with '#'. At end of stream instr is left null. It does not
    /// advance lineNr__.
    /// </summary>
    protected void ReadDataLine(out string instr)
    {
      while ((instr = sr__.ReadLine()) != null)
      {
        Console.WriteLine(instr);
        instr = instr.Trim();
        if (instr.Length > 0 && instr[0] != '#')
        {
          return;
        }
      }
      Console.WriteLine(GI.L(8799));

    }

    /// <summary>
    /// Reads the line.
    /// </summary>
    /// <returns></returns>
    protected string[] ReadTokens()
    {
      while ((line__ = sr__.ReadLine()) != null)
      {
        // Counted before the blank/comment test so error messages point at the physical line in
        // the file.
        lineNr__++;
        string tmp = line__.Trim();
        if (tmp.Length >= 1)
        {
          if (tmp[0] != '#')
          {
            // Splits on single spaces only; runs of spaces give empty strings that the two passes
            // below drop, and tabs are not separators. Example: "  3   1.5 2" trims to "3   1.5 2"
            // and ends as {"3","1.5","2"}.
            string[] alltoken = tmp.Split(new char[] { ' ' });

            int ip = 0;

            // First pass counts the non-empty tokens to size the result; the second pass copies
            // them in order.
            foreach (string st in alltoken)
            {
              if (st.Length > 0)
              {
                ip++;
              }
            }
            if (ip < 1)
            {
              return null;
            }

            string[] alloken = new string[ip];
            ip = 0;
            foreach (string st in alltoken)
            {
              if (st.Length > 0)
              {
                alloken[ip++] = st;
              }
            }
            return alloken;

          }
        }
      }

      // End of stream: a message is printed and null is returned.
      Console.WriteLine(GI.L(8799));
      return null;
    }
    /// <summary>
    /// Material block: a line with the count and an optional mode, then one line per material
    /// stored under 1-based numbers 1..count, after Allocate has sized the table.
    /// </summary>
    private void ReadMaterials()
    {
      string[] alstr = ReadTokens();

      int nummats = -1;
      nummats = Convert.ToInt32(alstr[0]);
      int imode = 0;

      // Mode stays 0 when the count line holds a single token.
      if (alstr.Length > 1)
      {
        imode = Convert.ToInt32(alstr[1]);
      }

      fem__.m_materials.Allocate(nummats);

      for (int i = 1; i <= nummats; i++)
      {
        alstr = ReadTokens();
        double a1, b1, cc;

        // Mode 1 takes one value from the second token for all three properties. Otherwise a
        // two-token line is read from token 0, and longer lines skip token 0. In both non-mode-1
        // cases the third property copies the second; for example "1 0.5 2.0" gives 0.5, 2.0, 2.0.
        if (imode == 1)
        {
          double ra = Convert.ToDouble(alstr[1]);
          cc = ra; b1 = ra; a1 = ra;
        }
        else if (alstr.Length == 2)
        {
          a1 = Convert.ToDouble(alstr[0]);
          b1 = Convert.ToDouble(alstr[1]);
          cc = b1;
        }
        else
        {
          a1 = Convert.ToDouble(alstr[1]);
          b1 = Convert.ToDouble(alstr[2]);
          cc = b1;
        }

        fem__.m_materials.SetMaterial(i, a1, b1, cc);
      }
    }

    /// <summary>
    /// A line of exactly 10 tokens is a tetrahedron with its id in token 1 and nodes in tokens 2-5;
    /// tokens 6-9 are not read. Otherwise token 1 is a type code: 1 is a tetrahedron (id in token
    /// 2, nodes 3-6) and 2 is an EleHeatPrism8 (id in token 2, nodes 3-10). Any other code returns
    /// null.
    /// </summary>
    protected DraraLio.FemTopology.FemEleBase CreateElement(string[] alstr)
    {
      DraraLio.FemTopology.FemEleBase ele1 = null;
      if (alstr.Length == 10)
      {
        int idd = Convert.ToInt32(alstr[1]);
        int a = Convert.ToInt32(alstr[2]);
        int b = Convert.ToInt32(alstr[3]);
        int c = Convert.ToInt32(alstr[4]);
        int d = Convert.ToInt32(alstr[5]);

        DraraLio.FemTopology.EleHeatTetraeder4 epot = new DraraLio.FemTopology.EleHeatTetraeder4(
          a, b, c, d, idd);
        // Needs fem__.m_coords already filled, which is why Read loads coordinates before
        // elements.
        epot.AdjustNodeOrder(fem__.m_coords);
        ele1 = epot;

      }
      else
      {
        int type = Convert.ToInt32(alstr[1]);

        switch (type)
        {
          case 1:

            {
              int idd = Convert.ToInt32(alstr[2]);
              int a = Convert.ToInt32(alstr[3]);
              int b = Convert.ToInt32(alstr[4]);
              int c = Convert.ToInt32(alstr[5]);
              int d = Convert.ToInt32(alstr[6]);

              DraraLio.FemTopology.EleHeatTetraeder4 epot = new DraraLio.FemTopology.EleHeatTetraeder4(
                a, b, c, d, idd);
              epot.AdjustNodeOrder(fem__.m_coords);
              ele1 = epot;
            }
            break;
          case 2:

            {
              int idd = Convert.ToInt32(alstr[2]);
              int a = Convert.ToInt32(alstr[3]);
              int b = Convert.ToInt32(alstr[4]);
              int c = Convert.ToInt32(alstr[5]);
              int d = Convert.ToInt32(alstr[6]);
              int e = Convert.ToInt32(alstr[7]);
              int f = Convert.ToInt32(alstr[8]);
              int g = Convert.ToInt32(alstr[9]);
              int h = Convert.ToInt32(alstr[10]);
              DraraLio.FemTopology.EleHeatPrism8 epot = new DraraLio.FemTopology.EleHeatPrism8(
                a, b, c, d, e, f, g, h, idd);
              epot.CheckOrientation(fem__.m_coords);
              ele1 = epot;
            }
            break;

        }
      }

      return ele1;

    }

    public virtual void Read()
    {
      try
      {
        // Restarts the line count; line__ keeps whatever it last held.
        lineNr__ = 0;

        string[] alstr = ReadTokens();
        // Case-insensitive check of the header's second token; a mismatch shows a message box and
        // throws, and the catch below rewraps that exception.
        if (string.Compare(alstr[1], GI.L(8860), true) != 0)
        {
          System.Windows.Forms.DialogResult dr;
          dr = System.Windows.Forms.MessageBox.Show(GI.L(8873));
          throw new Exception(GI.L(9029));
        }
        alstr = ReadTokens();

        // Sizes line: dimension, node count, element count.
        int dim = Convert.ToInt32(alstr[0]);
        int nodeCount = Convert.ToInt32(alstr[1]);
        int eleCount = Convert.ToInt32(alstr[2]);

        // Materials sit between the sizes line and the coordinates in the file, so this call must
        // stay here.
        ReadMaterials();

        fem__.m_coords = new DraraLio.FemTopology.FemCoordinateTable(dim, nodeCount);

        // Node lines: token 0 is skipped and tokens 1..dim become the coordinates of node i
        // (1-based).
        for (int i = 1; i <= nodeCount; i++)
        {
          alstr = ReadTokens();
          for (int j = 1; j <= dim; j++)
          {
            fem__.m_coords[i, j] = Convert.ToDouble(alstr[j]);
          }
        }

        // Built only after all coordinates exist, since CreateElement reads them.
        fem__.m_elements = new DraraLio.FemTopology.FemElementTable(eleCount);

        for (int i = 1; i <= eleCount; i++)
        {
          alstr = ReadTokens();
          fem__.m_elements[i] = CreateElement(alstr);
        }

        alstr = ReadTokens();
        // Boundary block: a count line, then one face per line.
        int na = Convert.ToInt32(alstr[0]);
        fem__.m_solvers = new FemSolverTable(na);
        for (int i = 1; i <= na; i++)
        {
          alstr = ReadTokens();

          int type, sec, n1, n2, n3;
          double value, value2;
          // A 7-token line has no leading token. Any other length skips token 0 and reads type,
          // section, three nodes, value and second value from tokens 1-7. The type integer is cast
          // to FemBoundaryKind, and the constructor throws unless it is one of the three accepted
          // kinds.
          if (alstr.Length == 7)
          {
            type = Convert.ToInt32(alstr[0]);
            sec = Convert.ToInt32(alstr[1]);
            n1 = Convert.ToInt32(alstr[2]);
            n2 = Convert.ToInt32(alstr[3]);
            n3 = Convert.ToInt32(alstr[4]);
            value = Convert.ToDouble(alstr[5]);
            value2 = Convert.ToDouble(alstr[6]);
          }
          else
          {
            type = Convert.ToInt32(alstr[1]);
            sec = Convert.ToInt32(alstr[2]);
            n1 = Convert.ToInt32(alstr[3]);
            n2 = Convert.ToInt32(alstr[4]);
            n3 = Convert.ToInt32(alstr[5]);
            value = Convert.ToDouble(alstr[6]);
            value2 = Convert.ToDouble(alstr[7]);
          }

          // Every boundary line becomes a three-node TriangleBoundaryFace.
          fem__.m_solvers[i] = new TriangleBoundaryFace(type, sec, n1, n2, n3, value, value2);
        }

      }
      catch (Exception e)
      {
        // Any failure, including parse errors and the header mismatch, is replaced by one
        // exception whose text carries lineNr__, the raw line__ and the original message.
        throw new Exception(GI.L(9094) + lineNr__.ToString() + GI.L(9105) + line__ +
          GI.L(9114) + e.Message);
      }
    }
  }
}
