using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Threading;
using DraraLio.Fem3DHeat;
using DraraLio.FemTopology;
using A;

namespace DraraLio
{
  /// <summary>
  /// Steady-state heat conduction in 3D: reads the net the 3D plug-in writes (nodes, elements,
  /// materials, boundary faces), assembles the element stiffness, applies the boundary faces,
  /// solves for the node temperatures and gives the heat flow of each boundary section.
  /// </summary>
  public class HeatConduction3D : FemBaseStructure
  {
    /// <summary>
    /// Node -> section of the fixed-temperature face that fixed it (the first one, as Set_Bc).
    /// </summary>
    private Dictionary<int, int> fixedNodeSections = new Dictionary<int, int>();

    /// <summary>
    /// Node -> heat flow the fixed temperature feeds into the body there [W].
    /// </summary>
    private Dictionary<int, double> fixedNodeFlows = new Dictionary<int, double>();

    private string resultFile;

    public HeatConduction3D(BackgroundWorker worker, DoWorkEventArgs e)
      : base(worker, e)
    {
    }

    /// <summary>
    /// Reads the net from the plug-in's files: files[0] nodes, files[1] elements, files[2]
    /// materials, files[3] boundary sections and faces; files[4], when given, is the file
    /// WriteResults writes. Numbers are read in the invariant culture. On an error the exception
    /// is kept in Excepion and false returned.
    /// </summary>
    public bool ReadFromPsiTherm3D(string[] files)
    {
      CultureInfo culture = Thread.CurrentThread.CurrentCulture;
      try
      {
        excepion = null;
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
        m_materials = new MaterialPropertyTable();
        new Fem3DFileReader(this, new StreamReader(files[0])).ReadCoordinates();
        new Fem3DFileReader(this, new StreamReader(files[1])).ReadElements();
        new Fem3DFileReader(this, new StreamReader(files[2])).ReadMaterialTable();
        new Fem3DFileReader(this, new StreamReader(files[3])).ReadBoundaries();
        resultFile = files.Length > 4 ? files[4] : null;
        return true;
      }
      catch (Exception ex)
      {
        excepion = ex;
        return false;
      }
      finally
      {
        Thread.CurrentThread.CurrentCulture = culture;
      }
    }

    /// <summary>
    /// Assembles and solves the net. Flux and convection faces are applied first, fixed
    /// temperatures last, because these clear the rows and columns of their nodes; the rows are
    /// kept before, so that the heat flow through each fixed node can be had after the solve.
    /// </summary>
    public bool Solve()
    {
      try
      {
        excepion = null;
        int n = CntNodes;
        SetWorkerAndEvent();
        m_stiffness.Init(n, n);
        m_force.Init(n);
        m_forceExcitation.Init(n);
        for (int i = 1; i <= n; i++)
        {
          m_coords.SetDirichletFlag(i, 0);
        }
        for (int i = 1; i <= CntElements; i++)
        {
          if ((i % 25) == 0)
          {
            BackgroundWorkCanceled();
          }
          m_elements[i].AssembleStiffness(this);
        }

        List<TriangleBoundaryFace> fixedFaces = new List<TriangleBoundaryFace>();
        for (int i = 1; i <= m_solvers.Count; i++)
        {
          TriangleBoundaryFace face = m_solvers[i] as TriangleBoundaryFace;
          if (face == null)
          {
            continue;
          }
          if (face.Type == eIFemBoundaryType.dirichlet)
          {
            fixedFaces.Add(face);
          }
          else
          {
            face.Set_Bc(this);
          }
        }

        fixedNodeSections.Clear();
        fixedNodeFlows.Clear();
        Dictionary<int, int[]> rowCols = new Dictionary<int, int[]>();
        Dictionary<int, double[]> rowVals = new Dictionary<int, double[]>();
        Dictionary<int, double> rowLoads = new Dictionary<int, double>();
        foreach (TriangleBoundaryFace face in fixedFaces)
        {
          foreach (int node in face.Nodes)
          {
            if (!fixedNodeSections.ContainsKey(node))
            {
              fixedNodeSections[node] = face.Section;
              int[] cols;
              double[] vals;
              m_stiffness.GetRow(node, out cols, out vals);
              rowCols[node] = cols;
              rowVals[node] = vals;
              rowLoads[node] = m_forceExcitation[node];
            }
          }
        }
        foreach (TriangleBoundaryFace face in fixedFaces)
        {
          face.Set_Bc(this);
        }

        int iterationCount = Math.Max(10000, n * 2);
        m_stiffness.Solve(m_force, m_forceExcitation, 1e-10, iterationCount, false);

        // The flow a fixed node takes in is what its unconstrained equation lacks: K·T - f.
        foreach (int node in fixedNodeSections.Keys)
        {
          double sum = -rowLoads[node];
          int[] cols = rowCols[node];
          double[] vals = rowVals[node];
          for (int k = 0; k < cols.Length; k++)
          {
            sum += vals[k] * m_force[cols[k]];
          }
          fixedNodeFlows[node] = sum;
        }
        return true;
      }
      catch (Exception ex)
      {
        excepion = ex;
        return false;
      }
    }

    /// <summary>
    /// Temperature of node (1 ... CntNodes) after Solve.
    /// </summary>
    public double GetTemperature(int node)
    {
      return m_force[node];
    }

    /// <summary>
    /// Area, heat flow into the body (positive inwards), temperature, surface resistance and
    /// coldest node of one boundary section. Convection faces give their flow through the
    /// surface; fixed-temperature faces the flow their nodes take in.
    /// </summary>
    public BoundaryFlowEntry3D GetBoundaryFlowEntry3D(int section)
    {
      BoundaryFlowEntry3D entry = null;
      for (int i = 1; i <= m_solvers.Count; i++)
      {
        TriangleBoundaryFace face = m_solvers[i] as TriangleBoundaryFace;
        if (face == null || face.Section != section)
        {
          continue;
        }
        double area, flow, rs, tem;
        if (!face.CalcFaceAreaAndFlow(this, out area, out flow, out rs, out tem))
        {
          continue;
        }
        if (entry == null)
        {
          entry = new BoundaryFlowEntry3D(section, (int)face.Type, 0, 0, tem, rs);
        }
        entry.area += area;
        entry.q += flow * area;
        foreach (int node in face.Nodes)
        {
          if (m_force[node] < entry.minFaceTemp)
          {
            entry.minFaceTemp = m_force[node];
            entry.minFaceTempNode = node;
          }
        }
      }
      if (entry == null)
      {
        entry = new BoundaryFlowEntry3D(section, 0, 0, 0, 0, 0);
      }
      foreach (KeyValuePair<int, int> fixedNode in fixedNodeSections)
      {
        if (fixedNode.Value == section)
        {
          entry.q += fixedNodeFlows[fixedNode.Key];
        }
      }
      return entry;
    }

    /// <summary>
    /// Writes the node temperatures and the section flows to the result file named at reading,
    /// as the plug-in reads them back with its mesh: the node count, one line "node temperature"
    /// a node, the section count, one line "i section type q area temperature rs minTemperature
    /// minNode" a section.
    /// </summary>
    public bool WriteResults()
    {
      if (resultFile == null)
      {
        return false;
      }
      try
      {
        CultureInfo inv = CultureInfo.InvariantCulture;
        using (StreamWriter sw = new StreamWriter(resultFile))
        {
          sw.WriteLine(CntNodes.ToString(inv));
          for (int i = 1; i <= CntNodes; i++)
          {
            sw.WriteLine(string.Format(inv, "{0} {1}", i, GetTemperature(i)));
          }
          sw.WriteLine(CntBoundarySections.ToString(inv));
          for (int i = 1; i <= CntBoundarySections; i++)
          {
            BoundaryFlowEntry3D e = GetBoundaryFlowEntry3D(i);
            sw.WriteLine(string.Format(inv, "{0} {1} {2} {3} {4} {5} {6} {7} {8}",
              i, e.sec, e.typ, e.q, e.area, e.tem, e.rs, e.minFaceTemp, e.minFaceTempNode));
          }
        }
        return true;
      }
      catch (Exception ex)
      {
        excepion = ex;
        return false;
      }
    }
  }
}
