/*
 * Solves steady two-dimensional heat conduction on a mesh of linear triangles and prepares the
 * results for reports, plots and mesh refinement. Node coordinates, elements, boundary blocks and
 * materials are held in four tables. Solve zeroes and assembles the matrix S and load vector lv
 * from those tables, has S.Solve fill the temperature vector vh, and then sums element flows into
 * heatFlowQ. The slope, spread and flow helpers, the plot builders and the file writers all read
 * vh after that. The refinement methods build new instances from a source net by splitting
 * triangles and copying each boundary block onto the new edges. Most public methods catch
 * exceptions into a field exposed by Exception instead of throwing, and the scratch matrix Si is
 * shared and overwritten by several methods.
 */
using System;
using System.Collections.Generic;
using System.IO;
using DraraLio.Fem2DHeat.Plot;
using DraraLio.FemMath;
using System.Threading;
using System.Globalization;
using System.Runtime.Serialization;
using DraraLio.Fem2DHeat;
using A;

namespace DraraLio
{
  /// <summary>
  /// Custom serialization stores only the coordinate table, the element table and the solver type.
  /// Materials, boundary blocks and results are not written, so a deserialized instance starts with
  /// empty boundary and material tables.
  /// </summary>
  [Serializable]
  public class HeatConduction2D : ISerializable
  {
    private const double OneThird = 0.3333333333333333;
    /// <summary>
    /// Node table, 1-based by node number: x, y and a Dirichlet flag that ApplyFixedTemperatureNode
    /// sets and OptimiceBandWidth carries along when it renumbers nodes.
    /// </summary>
    private CoordinateTable coordtab = new CoordinateTable();
    /// <summary>
    /// Triangle table, 1-based: three node numbers, a material id, a refine flag and a tag object
    /// that the refinement code uses to rank elements.
    /// </summary>
    private ElementTable eleTab = new ElementTable();
    /// <summary>
    /// Boundary blocks, 1-based. Each block is an edge between a start node and an end node, with a
    /// section id (GetBoundaryNode), a type code (GetElementInTriangle: 1 fixed temperature, 2 heat
    /// flux, 3 convection) and two parameters.
    /// </summary>
    private BoundaryBlockTable boundaryTable = new BoundaryBlockTable();
    /// <summary>
    /// Conductivities per material id; lamXX and lamYY are read separately, so the assembly
    /// supports different conductivity along x and along y.
    /// </summary>
    private MaterialPropertyTable materialtab = new MaterialPropertyTable();
    /// <summary>
    /// Node temperatures, indexed from 1 like the node table. Solve fills it through S.Solve, and
    /// every post-processing method reads it.
    /// </summary>
    private FemVector vh = new FemVector();
    /// <summary>
    /// Global system matrix, indexed [row, col] from 1. Its concrete type comes from
    /// InitStiffnessMatrix, and ExternStep005_Solve sets it to null once a solve succeeds.
    /// </summary>
    private StiffnessMatrixBase S;
    /// <summary>
    /// Right-hand side of S·vh = lv. Heat flux and convection loads add to it, and fixed
    /// temperatures both move terms into it and overwrite entries.
    /// </summary>
    private FemVector lv = new FemVector();
    private DraraLio.FemMath.StiffnessMatrixBase.SolverType solveType;

    /// <summary>
    /// Scratch 3×3 matrix with index 0 unused. AddElementStiffness, ApplyConvection and
    /// TransformToElementCoordinates each overwrite it, so its contents only mean something inside
    /// the call that wrote them.
    /// </summary>
    private double[,] Si = new double[4, 4];
    private double[] b = new double[4];
    private double[,] Ji = new double[3, 3];
    /// <summary>
    /// Sum of all non-degenerate element areas from the last assembly. CalcTotalHeatFlow divides by
    /// it, and CreateRefinedNetByFlow treats a value at or below 1e-8 as "not assembled".
    /// </summary>
    private double areaA;
    /// <summary>
    /// Area-weighted mean element flow from the last Solve. ReadNetFromFile and
    /// CreateStiffnessMatrix reset it to 0.
    /// </summary>
    private double heatFlowQ;
    /// <summary>
    /// Last exception caught by a public method, exposed through the Exception property.
    /// ReadNetFromFile, Solve and GetSolutionToDraw clear it on entry.
    /// </summary>
    private Exception excepion;

    /// <summary>
    /// Holds the element numbers of one material, so GetFlowGetSolutionToDraw can average node
    /// flows within each material separately.
    /// </summary>
    private class ElementGroup
    {
      public List<int> Elements = new List<int>();
    }
    private class NodeLines
    {
      private int nodeInd;
      private List<NodeLine> lines;

      public NodeLines(int nodeInd)
      {
        NodeInd = nodeInd;
        Lines = new List<NodeLine>();
      }
      public int NodeInd
      {
        get
        {
          return nodeInd;
        }
        set
        {
          nodeInd = value;
        }
      }
      public List<NodeLine> Lines
      {
        get
        {
          return lines;
        }
        set
        {
          lines = value;
        }
      }
    }
    private class NodeLine
    {
      private int nodeInd;
      private List<int> elemInds;
      private double angle;

      public NodeLine(int nodeInd)
      {
        NodeInd = nodeInd;
        ElemInds = new List<int>();
      }
      public int NodeInd
      {
        get
        {
          return nodeInd;
        }
        set
        {
          nodeInd = value;
        }
      }
      public List<int> ElemInds
      {
        get
        {
          return elemInds;
        }
        set
        {
          elemInds = value;
        }
      }
      public double Angle
      {
        get
        {
          return angle;
        }
        set
        {
          angle = value;
        }
      }
    }
    
    /// <summary>
    /// Creates S at once, so a net can be read or built and solved without choosing the solver
    /// again.
    /// </summary>
    public HeatConduction2D(StiffnessMatrixBase.SolverType solveType)
    {
      this.solveType = solveType;
      this.InitStiffnessMatrix();
    }
    /// <summary>
    /// Reads the same keys GetObjectData writes. A stream without a readable solver-type entry
    /// falls back to solv_default instead of failing, and the field initializers give empty
    /// material and boundary tables.
    /// </summary>
    protected HeatConduction2D(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
    {
      coordtab = (CoordinateTable)info.GetValue(GI.L(1), typeof(CoordinateTable));
      eleTab = (ElementTable)info.GetValue(GI.L(18), typeof(ElementTable));
      try
      {
        solveType =
          (StiffnessMatrixBase.SolverType)info.GetValue(GI.L(3957), typeof(StiffnessMatrixBase.SolverType));
      }
      catch
      {
        solveType = StiffnessMatrixBase.SolverType.solv_default;
      }
      this.InitStiffnessMatrix();
    }
    /// <summary>
    /// Raised with progress messages during assembly, solving and memory cleanup. Solve also
    /// subscribes the current handlers to S so the solver can report progress.
    /// </summary>
    public event MeFemThermEvents.OnCalculateEventHandler OnCalculate;
    ~HeatConduction2D()
    {
      boundaryTable = null;
      coordtab = null;
      eleTab = null;
      lv = null;
      materialtab = null;
      S = null;
      vh = null;
    }
    /// <summary>
    /// Only solv_dynamicLineMatrixCGIte selects StiffnessMatrixSLI; every other solver type gets
    /// StiffnessMatrix. The new S replaces the old one, so anything assembled before is dropped.
    /// </summary>
    private void InitStiffnessMatrix()
    {
      switch (solveType) 
      {
        case StiffnessMatrixBase.SolverType.solv_dynamicLineMatrixCGIte:
          S = new StiffnessMatrixSLI();
          break;
        default:
          S = new StiffnessMatrix();
          break;
      }
    }

    /// <summary>
    /// Writes the coordinate and element tables and the solver type, matching what the
    /// deserialization constructor reads.
    /// </summary>
    public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
    {
      info.AddValue(GI.L(1), coordtab);
      info.AddValue(GI.L(18), eleTab);
      info.AddValue(GI.L(3957), solveType);
    }
    /// <summary>
    /// Copies the delegate to a local before the null check, so a handler removed between the check
    /// and the call cannot cause a null invocation.
    /// </summary>
    internal void RaiseOnCalculate(MeFemEventArgs args)
    {
      MeFemThermEvents.OnCalculateEventHandler handler = OnCalculate;
      if (handler != null)
      {
        handler(args);
      }
    }
    internal void RaiseOnCalculate(string message, object data)
    {
      RaiseOnCalculate(new MeFemEventArgs(message, this, data));
    }
    #region elementstiffnessmatrix
    /// <summary>
    /// Builds the 3×3 conduction matrix of one linear triangle with conductivity λx, λy and adds it
    /// into S at the element's node rows and columns. det_Ji is twice the signed area. Triangles
    /// with |det| &lt; 1e-18 are skipped and add neither stiffness nor area. The return value is
    /// always 0, and the area is accumulated through the ref parameter.
    /// </summary>
    private int AddElementStiffness(int element, ref double area)
    {
      int[] nodes = new int[4];
      nodes[1] = eleTab.GetNode1(element);
      nodes[2] = eleTab.GetNode2(element);
      nodes[3] = eleTab.GetNode3(element);
      int material = eleTab.GetMaterial(element);
      double x1 = coordtab.GetX(nodes[1]);
      double y1 = coordtab.GetY(nodes[1]);
      double x2 = coordtab.GetX(nodes[2]);
      double y2 = coordtab.GetY(nodes[2]);
      double x3 = coordtab.GetX(nodes[3]);
      double y3 = coordtab.GetY(nodes[3]);
      double lambdaX = materialtab.lamXX(material);
      double lambdaY = materialtab.lamYY(material);
      // Example: nodes (0,0), (1,0), (0,1) give det = 1·1 − 0·0 = 1, so the area grows by 0.5.
      // Clockwise nodes give a negative det, which is why only absDet is used afterwards.
      det_Ji = (x2 - x1) * (y3 - y1) - (y2 - y1) * (x3 - x1);
      double absDet = Math.Abs(det_Ji);
      if (absDet < 1.0E-18)
      {
        return 0;
      }
      else
      {
        area = area + absDet / 2;
        // r1 runs from node 1 to 2, r2 from 2 to 3, r3 from 3 to 1. Each node pairs with the edge
        // opposite it (node 1 with r2, node 2 with r3, node 3 with r1), and an entry is
        // (λx·ry_i·ry_j + λy·rx_i·rx_j) / (2·|det|).
        r1x = x2 - x1;
        r1y = y2 - y1;
        r2x = x3 - x2;
        r2y = y3 - y2;
        r3x = x1 - x3;
        r3y = y1 - y3;
        // Worked for the unit right triangle with λ = 1: r2 = (−1,1), r3 = (0,−1), r1 = (1,0).
        // That gives Si[1,1] = 1, Si[2,2] = Si[3,3] = 0.5, Si[1,2] = Si[1,3] = −0.5 and Si[2,3] =
        // 0. Every row sums to zero, as it must for conduction.
        Si[1, 1] = (r2y * r2y * 0.5 * lambdaX + r2x * r2x * 0.5 * lambdaY) / (absDet);
        Si[2, 2] = (r3y * r3y * 0.5 * lambdaX + r3x * r3x * 0.5 * lambdaY) / (absDet);
        Si[3, 3] = (r1y * r1y * 0.5 * lambdaX + r1x * r1x * 0.5 * lambdaY) / (absDet);
        Si[1, 2] = (r2y * r3y * 0.5 * lambdaX + r2x * r3x * 0.5 * lambdaY) / (absDet);
        Si[1, 3] = (r1y * r2y * 0.5 * lambdaX + r1x * r2x * 0.5 * lambdaY) / (absDet);
        Si[2, 3] = (r3y * r1y * 0.5 * lambdaX + r3x * r1x * 0.5 * lambdaY) / (absDet);
        // Only the upper triangle is computed; mirroring it keeps the element matrix, and so S,
        // symmetric.
        Si[2, 1] = Si[1, 2];
        Si[3, 1] = Si[1, 3];
        Si[3, 2] = Si[2, 3];
        // Adds rather than assigns, because nodes shared by neighbouring elements collect
        // contributions from each of them. S therefore has to be zeroed before the first element,
        // which CreateStiffnessMatrix does.
        for (int row = 1; row <= 3; row++)
        {
          for (int col = 1; col <= 3; col++)
          {
            S[nodes[row], nodes[col]] = S[nodes[row], nodes[col]] + Si[row, col];
          }
        }
        return 0;
      }
    }
    #endregion
    #region boundarycondition
    /// <summary>
    /// Scratch values for AddElementStiffness: twice the signed element area and the three edge
    /// vectors r1, r2, r3.
    /// </summary>
    private double det_Ji;
    private double r1x;
    private double r1y;
    private double r2x;
    private double r2y;
    private double r3x;
    private double r3y;

    /// <summary>
    /// Fixes the block's parameter-1 temperature at both ends: side 1 selects the start node, and
    /// any other value selects the end node.
    /// </summary>
    private void ApplyFixedTemperature(int boundary, int firstSide, int secondSide)
    {
      this.ApplyFixedTemperatureNode(boundary, firstSide);
      this.ApplyFixedTemperatureNode(boundary, secondSide);
    }
    /// <summary>
    /// Imposes a fixed temperature by elimination and keeps S symmetric. Column `node` times T
    /// moves to the right-hand side, then row and column `node` are cleared, the diagonal is set to
    /// 1 and lv[node] is set to T. Throws if the block is not type 1. A node whose Dirichlet flag
    /// is already set is reported on the console and left as it is, so a corner shared by two
    /// blocks keeps the first temperature applied.
    /// </summary>
    private void ApplyFixedTemperatureNode(int boundary, int side)
    {
      if (boundaryTable.GetElementInTriangle(boundary) != 1)
      {
        throw new Exception(GI.L(31));
      }
      int node;
      if (side == 1)
      {
        node = boundaryTable.GetStartNode(boundary);
      }
      else
      {
        node = boundaryTable.GetEndNode(boundary);
      }
      if (coordtab.GetDirichletFlag(node) != 0)
      {
        System.Console.WriteLine(GI.L(124) + node.ToString() + GI.L(159));
      }
      else
      {
        double temperature = boundaryTable.GetParameter1(boundary);
        vh[node] = temperature;
        int rows = S.Rows;
        int row = 1;
        while (row <= rows)
        {
          // This must run before the column is cleared, because it reads the column. Example:
          // S[2,node] = −0.5 and T = 20 raise lv[2] by 10.
          lv[row] = lv[row] - S[row, node] * temperature;
          row++;
        }
        // Overwrites whatever the loop left in row `node`; together with the unit diagonal this
        // makes the solution give vh[node] = T.
        lv[node] = temperature;
        row = 1;
        while (row <= rows)
        {
          S[node, row] = 0;
          row++;
        }
        row = 1;
        while (row <= rows)
        {
          S[row, node] = 0;
          row++;
        }
        S[node, node] = 1;
        // Marks the node so that later fixed-temperature blocks on the same node are skipped.
        int status = coordtab.SetDirichletFlag(node);
      }
    }
    /// <summary>
    /// Type-2 block: adds a constant flux q over the edge length L, half to each end node. Example:
    /// q = 10 and L = 2 add 10 to each node's load. Any other block type throws.
    /// </summary>
    private void ApplyHeatFlux(int boundary)
    {
      if (boundaryTable.GetElementInTriangle(boundary) != 2)
      {
        throw new Exception(GI.L(200));
      }
      else
      {
        int node1 = boundaryTable.GetStartNode(boundary);
        int node2 = boundaryTable.GetEndNode(boundary);
        double x1 = coordtab.GetX(node1);
        double y1 = coordtab.GetY(node1);
        double x2 = coordtab.GetX(node2);
        double y2 = coordtab.GetY(node2);
        double length = Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1));
        double flux = boundaryTable.GetParameter1(boundary);
        lv[node1] = lv[node1] + 0.5 * flux * length;
        lv[node2] = lv[node2] + 0.5 * flux * length;
      }
    }
    /// <summary>
    /// Type-3 block: parameter 1 is the heat transfer coefficient α and parameter 2 the ambient
    /// temperature. Adds the edge matrix αL/6·[[2,1],[1,2]] to S and αT∞L/2 to each end node's
    /// load. Example: α = 5, L = 0.6 and T∞ = 20 add 1.0 to each diagonal, 0.5 to each off-diagonal
    /// and 30 to each load.
    /// </summary>
    private void ApplyConvection(int boundary)
    {
      if (boundaryTable.GetElementInTriangle(boundary) != 3)
      {
        throw new Exception(GI.L(289));
      }
      int node1 = boundaryTable.GetStartNode(boundary);
      int node2 = boundaryTable.GetEndNode(boundary);
      double x1 = coordtab.GetX(node1);
      double y1 = coordtab.GetY(node1);
      double x2 = coordtab.GetX(node2);
      double y2 = coordtab.GetY(node2);
      double length = Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1));
      double alpha = boundaryTable.GetParameter1(boundary);
      double ambient = boundaryTable.GetParameter2(boundary);
      Si[1, 1] = 1.0 / 3 * alpha * length;
      Si[1, 2] = 1.0 / 6 * alpha * length;
      Si[2, 1] = 1.0 / 6 * alpha * length;
      Si[2, 2] = 1.0 / 3 * alpha * length;
      S[node1, node1] = S[node1, node1] + Si[1, 1];
      S[node1, node2] = S[node1, node2] + Si[1, 2];
      S[node2, node1] = S[node2, node1] + Si[2, 1];
      S[node2, node2] = S[node2, node2] + Si[2, 2];
      lv[node1] = lv[node1] + 0.5 * alpha * ambient * length;
      lv[node2] = lv[node2] + 0.5 * alpha * ambient * length;
    }
    #endregion

    #region berechne Flùøche

    #region  Hilfsprozeduren
    /// <summary>
    /// Each input point is expected as (x, y, 1). Row i of Si holds the coefficients of area
    /// coordinate i, which is the signed area opposite node i divided by the element's double area.
    /// For counter-clockwise nodes the three outputs sum to 1; for example the centroid gives 1/3
    /// each. A degenerate element makes invDet infinite.
    /// </summary>
    internal List<FemVector> TransformToElementCoordinates(List<FemVector> points, int element)
    {
      int[] nodes = new int[4];
      nodes[1] = eleTab.GetNode1(element);
      nodes[2] = eleTab.GetNode2(element);
      nodes[3] = eleTab.GetNode3(element);
      double x1 = coordtab.GetX(nodes[1]);
      double y1 = coordtab.GetY(nodes[1]);
      double x2 = coordtab.GetX(nodes[2]);
      double y2 = coordtab.GetY(nodes[2]);
      double x3 = coordtab.GetX(nodes[3]);
      double y3 = coordtab.GetY(nodes[3]);
      Si[1, 1] = y2 - y3;
      Si[1, 2] = x3 - x2;
      Si[1, 3] = x2 * y3 - x3 * y2;
      Si[2, 1] = y3 - y1;
      Si[2, 2] = x1 - x3;
      Si[2, 3] = x3 * y1 - x1 * y3;
      Si[3, 1] = y1 - y2;
      Si[3, 2] = x2 - x1;
      Si[3, 3] = x1 * y2 - x2 * y1;
      // Twice the signed triangle area, written as the sum of the three cross terms that also
      // appear in the third column of Si.
      double det = x1 * y2 - x2 * y1 + (x2 * y3 - x3 * y2) + (x3 * y1 - x1 * y3);
      double invDet = 1 / Math.Abs(det);
      List<FemVector> result = new List<FemVector>();
      foreach (FemVector point in points)
      {
        FemVector transformed = new FemVector(3);
        for (int row = 1; row <= 3; row++)
        {
          for (int col = 1; col <= 3; col++)
          {
            transformed[row] = transformed[row] + point[col] * Si[row, col] * invDet;
          }
        }
        result.Add(transformed);
      }
      return result;
    }
    internal double CalcElementShape(int element)
    {
      int[] nodes = new int[4];
      nodes[1] = eleTab.GetNode1(element);
      nodes[2] = eleTab.GetNode2(element);
      nodes[3] = eleTab.GetNode3(element);
      List<FemVector> corners = new List<FemVector>();
      corners.Add(new FemVector(coordtab.GetX(nodes[1]), coordtab.GetY(nodes[1]), 1d));
      corners.Add(new FemVector(coordtab.GetX(nodes[2]), coordtab.GetY(nodes[2]), 1d));
      corners.Add(new FemVector(coordtab.GetX(nodes[3]), coordtab.GetY(nodes[3]), 1d));
      List<FemVector> transformed = TransformToElementCoordinates(corners, element);
      return 0.0;
    }
    /// <summary>
    /// Lifts the element to 3D as (x, y, T), takes the normal n = (p3−p1) × (p3−p2) of that plane
    /// and returns |n_xy| / n_z, which is the size of the temperature gradient. Returns 0 when the
    /// element's nodes lie beyond vh (nothing solved yet), when the lifted triangle is degenerate,
    /// or when the temperature is uniform, and returns 100000 when n_z ≈ 0. Example: (0,0,0),
    /// (1,0,2), (0,1,0) give n = (−2,0,1) and a slope of 2. Clockwise nodes make n_z, and so the
    /// result, negative.
    /// </summary>
    public double Calc_TemperaturSlope(int number)
    {
      int[] nodes = new int[4];
      nodes[1] = eleTab.GetNode1(number);
      nodes[2] = eleTab.GetNode2(number);
      nodes[3] = eleTab.GetNode3(number);
      int count = vh.Count;
      if (nodes[1] > count)
      {
        return 0.0;
      }
      else if (nodes[2] > count)
      {
        return 0.0;
      }
      else if (nodes[3] > count)
      {
        return 0.0;
      }
      else
      {
        int material = eleTab.GetMaterial(number);
        double x1 = coordtab.GetX(nodes[1]);
        double y1 = coordtab.GetY(nodes[1]);
        double x2 = coordtab.GetX(nodes[2]);
        double y2 = coordtab.GetY(nodes[2]);
        double x3 = coordtab.GetX(nodes[3]);
        double y3 = coordtab.GetY(nodes[3]);
        FemVector[] points = new FemVector[4];
        points[1] = new FemVector(x1, y1, vh[nodes[1]]);
        points[2] = new FemVector(x2, y2, vh[nodes[2]]);
        points[3] = new FemVector(x3, y3, vh[nodes[3]]);
        FemVector edge1 = FemVector.Subtract(points[3], points[1]);
        FemVector edge2 = FemVector.Subtract(points[3], points[2]);
        FemVector normal = FemVector.CrossProduct(edge1, edge2);
        double length = normal.CalcLength();
        if (length > 1e-06)
        {
          double nx = normal[1] / length;
          double ny = normal[2] / length;
          double nz = normal[3] / length;
          double horizontal = Math.Sqrt(nx * nx + ny * ny);
          if (Math.Abs(horizontal) > 1e-06)
          {
            if (Math.Abs(nz) > 1e-06)
            {
              return horizontal / nz;
            }
            else
            {
              return 100000;
            }
          }
          else
          {
            return 0;
          }
        }
        else
        {
          return 0;
        }
      }
    }
    /// <summary>
    /// Same slope computation as the single-argument overload. It also returns the element area and
    /// the material's λx through the ref parameters, and reports through its bool whether the slope
    /// was computed. lambda is written before the degenerate check, so it is set even when the
    /// method returns false.
    /// </summary>
    public bool Calc_TemperaturSlope(int number, ref double slope, ref double area, ref double lambda)
    {
      int[] nodes = new int[4];
      nodes[1] = eleTab.GetNode1(number);
      nodes[2] = eleTab.GetNode2(number);
      nodes[3] = eleTab.GetNode3(number);
      int count = vh.Count;
      if (nodes[1] > count)
      {
        return false;
      }
      else if (nodes[2] > count)
      {
        return false;
      }
      else if (nodes[3] > count)
      {
        return false;
      }

      int material = eleTab.GetMaterial(number);
      lambda = materialtab.lamXX(material);
      double x1 = coordtab.GetX(nodes[1]);
      double y1 = coordtab.GetY(nodes[1]);
      double x2 = coordtab.GetX(nodes[2]);
      double y2 = coordtab.GetY(nodes[2]);
      double x3 = coordtab.GetX(nodes[3]);
      double y3 = coordtab.GetY(nodes[3]);
      area = 0.5 * Math.Abs((x2 - x1) * (y3 - y1) - (y2 - y1) * (x3 - x1));//3.03.2007 es wurde gerechnet die Fùøche doppelt. Nun korrgiert.
      FemVector[] points = new FemVector[4];
      points[1] = new FemVector(x1, y1, vh[nodes[1]]);
      points[2] = new FemVector(x2, y2, vh[nodes[2]]);
      points[3] = new FemVector(x3, y3, vh[nodes[3]]);
      FemVector edge1 = FemVector.Subtract(points[3], points[1]);
      FemVector edge2 = FemVector.Subtract(points[3], points[2]);
      FemVector normal = FemVector.CrossProduct(edge1, edge2);
      double length = normal.CalcLength();
      if (length > 1e-06)
      {
        double nx = normal[1] / length;
        double ny = normal[2] / length;
        double nz = normal[3] / length;
        double horizontal = Math.Sqrt(nx * nx + ny * ny);
        if (Math.Abs(horizontal) > 1e-06)
        {
          if (Math.Abs(nz) > 1e-06)
          {
            slope = horizontal / nz;
          }
          else
          {
            slope = 100000;
          }
        }
        else
        {
          slope = 0;
        }
        return true;
      }
      else
      {
        return false;
      }
    }
    /// <summary>
    /// deltaT is the length of the lifted plane's normal, not a difference of node temperatures: it
    /// equals 2·area·√(1 + |∇T|²). In the slope example that is √5 = 2·0.5·√5.
    /// CreateRefinedNetByTemperature uses this value to rank elements.
    /// </summary>
    public bool Calc_DeltaTF(int number, out double areaEle, out double deltaT)
    {
      deltaT = 0.0;
      areaEle = 0.0;
      int[] nodes = new int[4];
      nodes[1] = eleTab.GetNode1(number);
      nodes[2] = eleTab.GetNode2(number);
      nodes[3] = eleTab.GetNode3(number);
      int count = vh.Count;
      if (nodes[1] > count)
      {
        return false;
      }
      else if (nodes[2] > count)
      {
        return false;
      }
      else if (nodes[3] > count)
      {
        return false;
      }
      int material = eleTab.GetMaterial(number);
      double x1 = coordtab.GetX(nodes[1]);
      double y1 = coordtab.GetY(nodes[1]);
      double x2 = coordtab.GetX(nodes[2]);
      double y2 = coordtab.GetY(nodes[2]);
      double x3 = coordtab.GetX(nodes[3]);
      double y3 = coordtab.GetY(nodes[3]);
      areaEle = 0.5 * Math.Abs((x2 - x1) * (y3 - y1) - (y2 - y1) * (x3 - x1));
      FemVector[] points = new FemVector[4];
      points[1] = new FemVector(x1, y1, vh[nodes[1]]);
      points[2] = new FemVector(x2, y2, vh[nodes[2]]);
      points[3] = new FemVector(x3, y3, vh[nodes[3]]);
      FemVector edge1 = FemVector.Subtract(points[3], points[1]);
      FemVector edge2 = FemVector.Subtract(points[3], points[2]);
      FemVector normal = FemVector.CrossProduct(edge1, edge2);
      deltaT = normal.CalcLength();
      return true;
    }
    /// <summary>
    /// Spread of the three node temperatures, max − min. Example: 10, 15, 12 give 5.
    /// </summary>
    public double Calc_DeltaT(int number)
    {
      int[] nodes = new int[3];
      nodes[0] = eleTab.GetNode1(number);
      nodes[1] = eleTab.GetNode2(number);
      nodes[2] = eleTab.GetNode3(number);
      double minT = Math.Min(vh[nodes[0]], vh[nodes[1]]);
      double maxT = Math.Max(vh[nodes[0]], vh[nodes[1]]);
      minT = Math.Min(minT, vh[nodes[2]]);
      return Math.Max(maxT, vh[nodes[2]]) - minT;
    }
    /// <summary>
    /// Same three-node scan, returning the two extremes instead of their difference.
    /// </summary>
    public void Calc_DeltaT(int number, out double minT, out double maxT)
    {
      int[] nodes = new int[3];
      nodes[0] = eleTab.GetNode1(number);
      nodes[1] = eleTab.GetNode2(number);
      nodes[2] = eleTab.GetNode3(number);
      minT = Math.Min(vh[nodes[0]], vh[nodes[1]]);
      maxT = Math.Max(vh[nodes[0]], vh[nodes[1]]);
      minT = Math.Min(minT, vh[nodes[2]]);
      maxT = Math.Max(maxT, vh[nodes[2]]);
    }
    /// <summary>
    /// Scans vh from index 1 up to its count and needs at least one entry. With a single node, both
    /// outputs equal vh[1].
    /// </summary>
    public void Get_MinMax_Temp(out double minT, out double maxT)
    {
      minT = vh[1];
      maxT = vh[1];
      for (int i = 2; i <= vh.Count; i++)
      {
        minT = Math.Min(minT, vh[i]);
        maxT = Math.Max(maxT, vh[i]);
      }
    }
    /// <summary>
    /// Shortcut to CalcElementFlow that keeps only the flow and the element area.
    /// </summary>
    public bool Calc_qe(int number, out double qe, out double areaEle)
    {
      double length;
      double deltaT;
      double lambda;
      double height;
      FemVector direction;
      return CalcElementFlow(number, out length, out deltaT, out lambda, out height, out qe, out areaEle, out direction);
    }
    /// <summary>
    /// Gets the element's flow λ·|∇T| from the lifted plane. A horizontal normal part below 1e-8
    /// means uniform temperature: the method returns true with flow 0 and a null direction.
    /// Otherwise the triangle is moved so node 1 sits at the origin and rotated so the gradient
    /// lies along x. It is then cut along y = 0 and the flow is weighted over the two parts. On
    /// success, direction holds the unit flow direction in components 1 and 2 and the flow in
    /// component 3. Only λx is used; λy is read but not applied.
    /// </summary>
    private bool CalcElementFlow(int element, out double length, out double deltaT, out double lambda, out double height, out double flow, out double area, out FemVector direction)
    {
      direction = null;
      flow = length = deltaT = lambda = height = area = 0;
      int[] nodes = new int[4];
      nodes[1] = eleTab.GetNode1(element);
      nodes[2] = eleTab.GetNode2(element);
      nodes[3] = eleTab.GetNode3(element);
      int count = vh.Count;
      if (nodes[1] > count)
      {
        return false;
      }
      else if (nodes[2] > count)
      {
        return false;
      }
      else if (nodes[3] > count)
      {
        return false;
      }

      int material = eleTab.GetMaterial(element);
      double x1 = coordtab.GetX(nodes[1]);
      double y1 = coordtab.GetY(nodes[1]);
      double x2 = coordtab.GetX(nodes[2]);
      double y2 = coordtab.GetY(nodes[2]);
      double x3 = coordtab.GetX(nodes[3]);
      double y3 = coordtab.GetY(nodes[3]);
      area = 0.5 * Math.Abs((x2 - x1) * (y3 - y1) - (y2 - y1) * (x3 - x1));
      lambda = materialtab.lamXX(material);
      double lambdaY = materialtab.lamYY(material);
      FemVector[] points = new FemVector[4];
      points[1] = new FemVector(x1, y1, vh[nodes[1]]);
      points[2] = new FemVector(x2, y2, vh[nodes[2]]);
      points[3] = new FemVector(x3, y3, vh[nodes[3]]);
      FemVector edge1 = FemVector.Subtract(points[3], points[1]);
      FemVector edge2 = FemVector.Subtract(points[3], points[2]);
      direction = FemVector.CrossProduct(edge1, edge2);

      double nx = direction[1];
      double ny = direction[2];
      double nz = direction[3];
      double horizontal = Math.Sqrt(nx * nx + ny * ny);
      if (horizontal < 1e-8)
      {
        direction = null;
        return true;
      }
      // With this cos and sin, (nx, ny) rotates to (|n_xy|, 0). Temperature then changes only
      // along x, and y runs along the isotherms.
      double cos = nx / horizontal;
      double sin = -ny / horizontal;
      double shiftX = -points[1][1];
      double shiftY = -points[1][2];
      for (int n = 1; n <= 3; n++)
      {
        double px = points[n][1] + shiftX;
        double py = points[n][2] + shiftY;
        points[n][1] = px * cos - py * sin;
        points[n][2] = px * sin + py * cos;
      }
      // Orders nodes 2 and 3 by rotated y. The two blocks that follow cycle the nodes and move the
      // new node 1 to the origin until node 1 has the middle y and nodes 2 and 3 lie on opposite
      // sides of y = 0.
      if (points[2][2] < points[3][2])
      {
        FemVector swap = points[2];
        points[2] = points[3];
        points[3] = swap;
      }
      // Both others above node 1: node 1 is the lowest. The cycle makes the old node 2, the
      // highest, the new origin. The next block then sees both others below and cycles again.
      if (points[2][2] > points[1][2])
      {
        if (points[3][2] > points[1][2])
        {
          FemVector[] shifted = new FemVector[4];
          shifted[1] = points[2].Clone();
          shifted[2] = points[3].Clone();
          shifted[3] = points[1].Clone();
          for (int n = 1; n <= 3; n++)
          {
            FemVector shiftedPoint = shifted[n];
            shiftedPoint[1] = shiftedPoint[1] - points[2][1];
            shiftedPoint[2] = shiftedPoint[2] - points[2][2];
          }
          points = shifted;
        }
      }
      // Both others below node 1: node 1 is the highest. The cycle makes the middle node the
      // origin, with the lowest node now second and the highest third.
      if (points[2][2] < points[1][2])
      {
        if (points[3][2] < points[1][2])
        {
          FemVector[] shifted = new FemVector[4];
          shifted[1] = points[2].Clone();
          shifted[2] = points[3].Clone();
          shifted[3] = points[1].Clone();
          for (int n = 1; n <= 3; n++)
          {
            FemVector shiftedPoint = shifted[n];
            shiftedPoint[1] = shiftedPoint[1] - points[2][1];
            shifted[n][2] -= points[2][2];
          }
          points = shifted;
        }
      }
      FemVector upperEdge = FemVector.Subtract(points[3], points[2]);
      // Nodes 2 and 3 at the same rotated y. Flow is λ·|ΔT|/L along the segment joining the
      // midpoints of edges 1–2 and 1–3.
      if (Math.Abs(upperEdge[2]) < 1e-6)//die Dreiecke haben parallele obere Seiten.
      {
        FemVector middle12 = points[1].CreateMiddel(points[2]);
        FemVector centerLine = FemVector.Subtract(points[1].CreateMiddel(points[3]), middle12);
        length = Math.Sqrt(centerLine[1] * centerLine[1] + centerLine[2] * centerLine[2]);
        height = Math.Abs(points[2][2]);
        deltaT = Math.Abs(centerLine[3]);
        flow = lambda * deltaT / length;
      }
      else
      {//setze an die Stelle der H6henmu3g der Schwerlinien Temperatur 0 und flie3en 1 und berechne.
        FemVector axisStart = new FemVector(0, 0);//diese bestimmen nur die Richtung
        FemVector axisEnd = new FemVector(1, 0);//diese bestimmen nur die Richtung

        //suche den Schnittpunkt der x-Achse mit der Strecke points[2]...points[3].
        double factor = CalcIntersection(points[2], points[3], axisStart, axisEnd);
        if (factor < 1e100)
        {
          FemVector crossing = new FemVector(3);
          crossing[1] = points[2][1] + factor * upperEdge[1];
          crossing[2] = points[2][2] + factor * upperEdge[2];
          crossing[3] = points[2][3] + factor * upperEdge[3];
          FemVector middle12 = points[1].CreateMiddel(points[2]);
          // This midline equals (crossing − node 1)/2 and runs along x. Its ΔT/length is therefore
          // exactly |∇T|, and so is the lower midline's. The two height weights sum to 1, so flow
          // = λ·|∇T|. Example: T = 2x with λ = 1 gives flow 2.
          FemVector upperLine = FemVector.Subtract(points[2].CreateMiddel(crossing), middle12);
          double upperHeight = 0;
          double upperDeltaT = 0;
          double lowerHeight = 0;
          double lowerDeltaT = 0;
          double upperLength = Math.Sqrt(upperLine[1] * upperLine[1] + upperLine[2] * upperLine[2]);
          double totalHeight = Math.Abs(points[2][2]) + Math.Abs(points[3][2]);

          if (Math.Abs(upperLength) > 1e-06)
          {
            upperHeight = Math.Abs(points[2][2]);
            upperDeltaT = Math.Abs(upperLine[3]);
            flow = flow + upperHeight / totalHeight * lambda * upperDeltaT / upperLength;
          }

          FemVector middle13 = points[1].CreateMiddel(points[3]);
          FemVector middle3c = points[3].CreateMiddel(crossing);
          FemVector lowerLine = FemVector.Subtract(middle13, middle3c);
          double lowerLength = Math.Sqrt(lowerLine[1] * lowerLine[1] + lowerLine[2] * lowerLine[2]);
          if (Math.Abs(lowerLength) > 1e-06)
          {
            lowerHeight = Math.Abs(points[3][2]);
            lowerDeltaT = Math.Abs(lowerLine[3]);
            flow = flow + lowerHeight / totalHeight * lambda * lowerDeltaT / lowerLength;
          }
          length = upperLength + lowerLength;
          height = totalHeight;
          double upperPart = upperHeight / totalHeight * upperDeltaT / upperLength;
          double lowerPart = lowerHeight / totalHeight * lowerDeltaT / lowerLength;
          // The temperature drop across the split line: |∇T| times the sum of the two half-length
          // midlines.
          deltaT = (upperPart + lowerPart) * length;
        }
      }
      // (cos, −sin) equals n_xy/|n_xy|. For counter-clockwise nodes, n is proportional to (−∇T,
      // 1), so this points from warm to cold.
      direction[1] = cos;
      direction[2] = -sin;
      direction[3] = flow;
      return true;
    }
    
    /// <summary>
    /// Berechnet wo sich die Gerade durch axisStart und axisEnd mit der Strecke start,end schneidet.
    /// </summary>
    /// <param name="start">Anfang der Strecke</param>
    /// <param name="end">Ende der Strecke</param>
    /// <param name="axisStart">Normalerweise immer 0 da die Gerade parallel zur x Achse laeuft</param>
    /// <param name="axisEnd">Normalerweise immer 1 da die Gerade parallel zur x Achse laeuft</param>
    /// <returns>Den Parameter des Schnittpunkts auf der Strecke oder 1e99 bei parallelen Geraden.</returns>
    private static double CalcIntersection(FemVector start, FemVector end, FemVector axisStart, FemVector axisEnd)
    {
      // The 2D cross product of the axis direction and the segment direction; near zero means they
      // are parallel. For the axis (0,0)–(1,0) the factor reduces to −start.y/(end.y − start.y).
      // Example: start.y = 2 and end.y = −1 give 2/3, the point where y = 0.
      double denominator = (axisEnd[2] - axisStart[2]) * (end[1] - start[1]) - (axisEnd[1] - axisStart[1]) * (end[2] - start[2]);
      if (Math.Abs(denominator) < 1e-06)
      {
        return 1e99;
      }
      double numerator = (axisEnd[1] - axisStart[1]) * (start[2] - axisStart[2]) - (axisEnd[2] - axisStart[2]) * (start[1] - axisStart[1]);
      double factor = numerator / denominator;
      return factor;
    }
    #endregion


    /// <summary>
    /// Area-weighted mean flow over all elements, Σ qe·Ae / areaA. An element whose Calc_qe fails
    /// adds 0 because its outputs stay zero. areaA must come from a prior CreateStiffnessMatrix.
    /// Any exception is stored and 0 is returned.
    /// </summary>
    private double CalcTotalHeatFlow()
    {
      try
      {
        double sum = 0.0;
        int element = 1;
        while (element <= eleTab.CntElements)
        {
          double qe;
          double area;
          bool ok = Calc_qe(element, out qe, out area);
          sum = sum + qe * area / areaA;
          element++;
        }
        return sum;
      }
      catch (Exception ex)
      {
        excepion = ex;
        return 0;
      }
    }
    #endregion

    #region optimieren
    /// <summary>
    /// Renumbers nodes so that nodes of adjacent triangles get close numbers. It walks chains of
    /// neighbouring elements, starting each chain at the lowest-left node still unvisited, and
    /// numbers nodes in the order they are met. Then it rewrites the coordinate, element and
    /// boundary tables. Returns false without changing the tables when the walk reaches fewer nodes
    /// than the table holds.
    /// </summary>
    public bool OptimiceBandWidth()
    {
      try
      {
        //erzeuge eine temporãre Liste der Elemente mit ihrem Template
        List<TriangleElement> elements = new List<TriangleElement>();
        for (int i = 1; i <= eleTab.CntElements; i++)
        {
          int n1Pos = eleTab.GetNode1(i);
          int n2Pos = eleTab.GetNode2(i);
          int n3Pos = eleTab.GetNode3(i);
          FemVector hlp1 = coordtab.GetNodeVector(n1Pos);
          FemVector hlp2 = coordtab.GetNodeVector(n2Pos);
          FemVector hlp3 = coordtab.GetNodeVector(n3Pos);
          TriangleElement element = new TriangleElement(i, n1Pos, n2Pos, n3Pos, hlp1.DistanceTo(hlp2), hlp2.DistanceTo(hlp3), hlp3.DistanceTo(hlp1));
          elements.Add(element);
        }
        //bestimme die Nachbarbeziehungen
        List<TriangleElement> elementsHelp1 = new List<TriangleElement>(elements);
        // Two triangles are neighbours when one has edge a→b and the other b→a. This matches
        // shared edges only when the elements are oriented consistently. Each pair is compared
        // once because the outer element leaves the helper list afterwards.
        foreach (TriangleElement et in elements)
        {
          foreach (TriangleElement etHlp in elementsHelp1)
          {
            if (et.Equals(etHlp) == false)
            {
              foreach (TriangleEdge mi1 in et.Edges)
              {
                foreach (TriangleEdge mi2 in etHlp.Edges)
                {
                  if (mi1.Node1 == mi2.Node2 && mi1.Node2 == mi2.Node1)
                  {
                    mi1.NeighbourEdge = mi2;
                    mi2.NeighbourEdge = mi1;
                  }
                }
              }
            }
          }
          bool hlp = elementsHelp1.Remove(et);
        }

        List<NodePair> IJTab = new List<NodePair>();

        List<TriangleElement> lokalerand = new List<TriangleElement>(elements);//beinhaltet die Elemente der Randlinie

        int elementCount = elements.Count;
        int iteration = 0;
        int lastIteration;
        // Each pass numbers one chain and returns the elements it did not visit. The loop stops
        // when none are left, or after as many passes as there are elements.
        do
        {
          lokalerand = NumberBoundaryRow(lokalerand, IJTab);
          if (lokalerand.Count <= 0)
            break;
          lastIteration = iteration;
          iteration++;
        }
        while (lastIteration < elementCount);

        // Nodes that belong to no element are never numbered, so the counts differ and the
        // renumbering is abandoned.
        if (IJTab.Count != coordtab.CntNodes)
        {
          return false;
        }
        //optimiere die Reihenfolge der Knoten.
        //und passe alle davon abhõngigen anderen Werte im Modell an.
        //Die Elemente und Koordinatentabelle. In der Elemente-Tabelle stehen nur die alten Index der Knoten drin.
        //die neuen Indizes haben sie jetzt in der Elementtabelle(bzw. der Liste elements)
        CoordinateTable hlpTab = new CoordinateTable();
        // Reads from a copy because SetNode overwrites coordtab in place, and a later move could
        // otherwise read a node that was already moved.
        hlpTab.CopyFrom(coordtab);
        foreach (NodePair itir in IJTab)
        {
          // Node1 is the old number and Node2 the new one; coordinates and the Dirichlet flag move
          // together.
          if (itir.Node1 != itir.Node2)
          {
            coordtab.SetNode(itir.Node2, hlpTab.GetX(itir.Node1), hlpTab.GetY(itir.Node1), (byte)hlpTab.GetDirichletFlag(itir.Node1));
          }
        }
        // elements[i − 1] is element i, because the list was filled in element order and is never
        // reordered here.
        for (int i = 1; i <= eleTab.CntElements; i++)
        {
          TriangleElement element = elements[i - 1];
          // The TriangleElement edges already carry the new node numbers, because NumberBoundaryRow rewrote
          // them.
          eleTab.AddTriangle(i, element.Edges[0].Node1, element.Edges[1].Node1, element.Edges[2].Node1);
        }
        //und die Randelementetabelle
        for (int i = 1; i <= boundaryTable.CntBlocks; i++)
        {
          int k1 = boundaryTable.GetStartNode(i);
          int k2 = boundaryTable.GetEndNode(i);
          // A block is only renumbered when both of its nodes are found in the mapping.
          NodePair jk1 = FindMapping(k1, IJTab);
          NodePair jk2 = FindMapping(k2, IJTab);
          if (jk1 != null && jk2 != null)
          {
            boundaryTable.SetBlockNodes(i, jk1.Node2, jk2.Node2);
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

    /// <summary>
    /// Picks a start element in the given list that has a node with the smallest x; among nodes
    /// within 1e-6 of that x, the one with the smallest y wins, and a later tie replaces an earlier
    /// one. From there it walks to the first neighbour still unvisited and repeats until none is
    /// left. Every node met for the first time gets the number mapping.Count + 1. Returns the
    /// elements this chain did not reach.
    /// </summary>
    private List<TriangleElement> NumberBoundaryRow(List<TriangleElement> border, List<NodePair> mapping)
    {
      List<TriangleElement> remaining = new List<TriangleElement>(border);
      FemVector start;
      FemVector end;
      double minX = Double.MaxValue;
      double minY = double.MaxValue;
      double tolerance = 0.000001;
      int newIndex = mapping.Count + 1;
      TriangleElement first = null;
      if (first == null)
      {
        foreach (TriangleElement element in border)
        {
          foreach (TriangleEdge edge in element.Edges)
          {
            start = coordtab.GetNodeVector(edge.Node1);
            end = coordtab.GetNodeVector(edge.Node2);
            if (start[1] < minX + tolerance)
            {
              if (start[2] < minY + tolerance)
              {
                first = element;
                minX = start[1];
                minY = start[2];
              }
            }
            if (end[1] < minX + tolerance)
            {
              if (end[2] < minY + tolerance)
              {
                first = element;
                minX = end[1];
                minY = end[2];
              }
            }
          }
        }
      }
      remaining.Remove(first);
      TriangleElement current = first;

      do
      {
        // Rewrites the edges of the current element to the new numbers. The edges of elements not
        // yet visited still hold old numbers, which FindMapping matches against Node1.
        foreach (TriangleEdge edge in current.Edges)
        {
          NodePair startMapping = FindMapping(edge.Node1, mapping);
          if (startMapping == null)
          {
            newIndex = mapping.Count + 1;
            mapping.Add(new NodePair(edge.Node1, newIndex));
            // The TriangleElement edge is rewritten to the new number, so its old number is gone from here on.
            edge.Node1 = newIndex;
          }
          else
          {
            edge.Node1 = startMapping.Node2;
          }
          NodePair endMapping = FindMapping(edge.Node2, mapping);
          if (endMapping == null)
          {
            newIndex = mapping.Count + 1;
            mapping.Add(new NodePair(edge.Node2, newIndex));
            edge.Node2 = newIndex;
          }
          else
          {
            edge.Node2 = endMapping.Node2;
          }
        }
        TriangleElement nextHlp = null;
        // Follows only the first unvisited neighbour, so the walk forms one chain and stops at the
        // first dead end.
        foreach (TriangleEdge edge in current.Edges)
        {
          if (edge.NeighbourEdge != null)
          {
            if (remaining.Contains(edge.NeighbourEdge.Triangle))
            {
              nextHlp = edge.NeighbourEdge.Triangle;
              bool removed = remaining.Remove(edge.NeighbourEdge.Triangle);
              break;
            }
          }
        }
        current = nextHlp;
      }
      while (current != null);
      return remaining;
    }
    /// <summary>
    /// Returns the first element with an edge whose start node is already in the mapping, or null
    /// if there is none.
    /// </summary>
    private static TriangleElement FindNumberedElement(List<TriangleElement> elements, List<NodePair> mapping)
    {
      foreach (TriangleElement element in elements)
      {
        foreach (TriangleEdge edge in element.Edges)
        {
          if (FindMapping(edge.Node1, mapping) != null)
          {
            return element;
          }
        }
      }
      return null;
    }
    /// <summary>
    /// Chooses the element whose mapped start node gives the smallest index − new number. The
    /// difference is signed, so higher mapped numbers are preferred.
    /// </summary>
    private static TriangleElement FindNearestNumberedElement(List<TriangleElement> elements, List<NodePair> mapping, int index)
    {
      TriangleElement nearest = null;
      int minDistance = int.MaxValue;
      foreach (TriangleElement element in elements)
      {
        foreach (TriangleEdge edge in element.Edges)
        {
          NodePair found = FindMapping(edge.Node1, mapping);
          if (found != null)
          {
            int distance = index - found.Node2;
            if (distance < minDistance)
            {
              nearest = element;
              minDistance = distance;
            }
          }
        }
      }
      return nearest;
    }
    /// <summary>
    /// Linear search on the old number (Node1), so renumbering a net with n nodes costs on the
    /// order of n² lookups.
    /// </summary>
    private static NodePair FindMapping(int oldIndex, List<NodePair> mapping)
    {
      foreach (NodePair entry in mapping)
      {
        if (oldIndex == entry.Node1)
        {
          return entry;
        }
      }
      return null;
    }
    #endregion

    /// <summary>
    /// Get the max needed width of the bands in the &quot;band-matrix&quot; A[m*m]. The real need of memory will be only 
    /// A[width][m]. The max needed width is here x+1. Because it is a bandsimmetric matrix x must onlybe th valoue in 
    /// positiv x-axis(eq. in the second and the third quadrant of the cartesian coordinate system.
    /// </summary>
    /// <returns></returns>
    public int CalcBandWidth()
    {
      return eleTab.ComputeBandwidth();
    }
    /// <summary>
    /// Groups boundary blocks by section id and, per section, accumulates edge length, heat flow
    /// and the coldest node. Only type-3 blocks with |α| &gt; 1e-8 produce a flow. The type,
    /// reference temperature and resistance of a section come from its first block. Returns an
    /// empty list on error.
    /// </summary>
    public List<BoundaryFlowEntry> CalcBoundaryFlowList()
    {
      try
      {
        List<BoundaryFlowEntry> faceFlows = new List<BoundaryFlowEntry>();
        for (int i = 1; i <= boundaryTable.CntBlocks; i++)
        {
          int nd1 = boundaryTable.GetStartNode(i);
          int nd2 = boundaryTable.GetEndNode(i);
          double L1 = coordtab.GetX(nd2) - coordtab.GetX(nd1);
          double L2 = coordtab.GetY(nd2) - coordtab.GetY(nd1);
          double L3 = Math.Sqrt(L1 * L1 + L2 * L2);
          int cod = boundaryTable.GetElementInTriangle(i);
          double faceFlow = 0;
          double val1 = boundaryTable.GetParameter1(i);
          double val2 = boundaryTable.GetParameter2(i);

          double rsURS = 0;
          // Reference temperature: parameter 2, the ambient temperature, for convection blocks,
          // and parameter 1 for any other type.
          double temRu = val1;
          if (cod == 3)
            temRu = val2;

          if (cod == 3)
          {
            if(Math.Abs(val1) > 1e-8)
            {
              // rsURS = 1/α is a surface resistance, so flow per unit length = (T∞ − mean edge
              // temperature)/rsURS. Example: α = 8, T∞ = 20 and node temperatures 15 and 17 give
              // 4·8 = 32, positive when heat enters from outside.
              rsURS = 1 / val1;
              double tem = (vh[nd1] + vh[nd2]) / 2;
              faceFlow = (temRu - tem) / rsURS;//Der Wõrmestrom der von der Wand durch die Gasschicht zur Wand... 
              //fliesst(bei Wõrmeïbergang ist das der Wõrmestrom von auãen nach innen(positiv)™Eingeheitsbetrachtung...(W/K)/M
            }
            
          }


          //suche diese Flùøche in der FlùSchenverzeichnisliste. Gibt es eine nicht fortfahren, sonst neu anlegen
          int sec = boundaryTable.GetBoundaryNode(i);
          BoundaryFlowEntry face = null;
          foreach (BoundaryFlowEntry entry in faceFlows)
          {
            if (entry.sec == sec)
            {
              face = entry;
              break;
            }
          }
          if (face == null)
          {
            face = new BoundaryFlowEntry(sec,cod,0,0,temRu,rsURS);
            faceFlows.Add(face);
          }
          // Summed over the section's blocks: total length and total flow, with the flow per unit
          // length multiplied by each block's length.
          face.len += L3;
          face.q += faceFlow * L3;
          // Both end nodes are checked because blocks in a chain share nodes. The entry also
          // records which node was coldest.
          if (vh[nd1] < face.minFaceTemp)
          {
            face.minFaceTemp = vh[nd1];
            face.minFaceTempNode = nd1;
          }
          if (vh[nd2] < face.minFaceTemp)
          {
            face.minFaceTemp = vh[nd2];
            face.minFaceTempNode = nd2;
          }
        }
        return faceFlows;
      }
      catch (Exception ex)
      {
        excepion = ex;
        return new List<BoundaryFlowEntry>();
      }
    }
    /// <summary>
    /// exFem = false reads a net file and a separate material/boundary file, both named by adding a
    /// suffix to filename. exFem = true reads a single file that also carries the materials.
    /// Returns false if a reader reports failure or throws.
    /// </summary>
    public bool ReadNetFromFile(string filename, bool exFem)
    {
      try
      {
        this.CollectGarbage();
        heatFlowQ = 0;
        excepion = null;
        if (!exFem)
        {
          string NetPfad = filename + GI.L(374);
          string RandPfad = filename + GI.L(383);
          if(!FemFileReader.ReadFemFile(NetPfad, S, vh, lv, coordtab, eleTab, boundaryTable))
          {
            return false;
          }
          if(!FemFileReader.ReadMaterialAndBoundaryFile(RandPfad, materialtab, boundaryTable))
          {
            return false;
          }
        }
        else
        {
          if (!FemFileReader.ReadFemFile(filename + GI.L(392), S, vh, lv, coordtab, eleTab, boundaryTable, materialtab))
          {
            return false;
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
    public bool WriteResultsToFile(string name)
    {
      // The thread culture is switched while writing so that number formatting follows a fixed
      // culture; finally restores the caller's culture even on failure.
      CultureInfo culture = Thread.CurrentThread.CurrentCulture;
      try
      {
        using (StreamWriter sw = new StreamWriter(name))
        {
          Thread.CurrentThread.CurrentCulture = new CultureInfo(GI.L(401), false);
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(525));
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(638));
          sw.WriteLine(GI.L(641));
          sw.WriteLine(GI.L(680));
          global::System.Globalization.NumberFormatInfo numberFormat = Thread.CurrentThread.CurrentCulture.NumberFormat;
          // A CultureInfo created with new is writable, so this sets four decimals for formats
          // that use the culture's default precision.
          if (numberFormat.IsReadOnly == false)
          {
            numberFormat.NumberDecimalDigits = 4;
          }
          for (int i = 1; i <= coordtab.CntNodes; i++)
          {
            string s1 = String.Format(GI.L(727), i, vh[i]);
            sw.WriteLine(s1);
          }
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(756));
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(638));
          sw.WriteLine(GI.L(869));
          sw.WriteLine(GI.L(976));
          sw.WriteLine(GI.L(1087));
          double q_all = 0;
          double q_all_Hlp = 0;

          // Sections whose resistance is below 1e-8 are skipped, which covers every section whose
          // first block is not a convection block. fixQ is the flow per unit length when the
          // section has a length.
          foreach (BoundaryFlowEntry bfr in this.CalcBoundaryFlowList())
          {
            if (bfr.rs < 1e-08)
              continue;
            double fixQ = bfr.q;
            if (bfr.len > 1e-08)
            {
              fixQ = bfr.q / bfr.len;
            }
            string s1 = String.Format(GI.L(1202), bfr.sec, fixQ, bfr.q, bfr.len, bfr.tem, bfr.rs);
            sw.WriteLine(s1);
            // q_all is the net boundary flow; q_all_Hlp adds only positive values, which by
            // CalcBoundaryFlowList's sign are flows entering the body.
            q_all = q_all + bfr.q;
            if (bfr.q > 0)
            {
              q_all_Hlp = q_all_Hlp + bfr.q;
            }
          }
          sw.WriteLine(GI.L(1293));
          string q_all_s = String.Format(GI.L(1406), q_all);
          string q_all_Hlp_s = String.Format(GI.L(1406), q_all_Hlp);
          sw.WriteLine(GI.L(1427) + q_all_s + GI.L(1460));
          sw.WriteLine(GI.L(1473) + q_all_Hlp_s + GI.L(1460));
          sw.Close();
        }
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
    /// Writes the model as text in this order: node coordinates with eight decimals, elements,
    /// boundary blocks grouped by section, then materials. Each material is written as the larger
    /// of λx and λy, so a material with different λx and λy is written as one value. Returns false
    /// on any exception and always restores the thread culture.
    /// </summary>
    public bool WriteToFile(string name)
    {
      CultureInfo culture = Thread.CurrentThread.CurrentCulture;
      try
      {
        using (StreamWriter sw = new StreamWriter(name))
        {
          Thread.CurrentThread.CurrentCulture = new CultureInfo(GI.L(401), false);
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(1506));
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(638));
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(1619));
          sw.WriteLine(GI.L(412));
          sw.WriteLine(coordtab.CntNodes+ GI.L(1732)+eleTab.CntElements);
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(1735));
          sw.WriteLine(GI.L(1848));
          sw.WriteLine(GI.L(680));
          global::System.Globalization.NumberFormatInfo numberFormat = Thread.CurrentThread.CurrentCulture.NumberFormat;
          if (numberFormat.IsReadOnly == false)
          {
            numberFormat.NumberDecimalDigits = 8;
          }
          for (int i = 1; i <= coordtab.CntNodes; i++)
          {
            string s1 = String.Format(GI.L(1895), i, coordtab.GetX(i), coordtab.GetY(i));
            sw.WriteLine(s1);
          }
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(1942));
          sw.WriteLine(GI.L(2055));
          sw.WriteLine(GI.L(2132));
          for (int i = 1; i <= eleTab.CntElements; i++)
          {
            string s1 = String.Format(GI.L(2209), i, eleTab.GetNode1(i), eleTab.GetNode2(i), eleTab.GetNode3(i), eleTab.GetMaterial(i));
            sw.WriteLine(s1);
          }
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(2268));
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(2381));
          sw.WriteLine(boundaryTable.CntBlocks);
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(2416));
          sw.WriteLine(GI.L(2529));
          sw.WriteLine(GI.L(2604));
          sw.WriteLine(GI.L(2695));
          if (numberFormat.IsReadOnly == false)
          {
            numberFormat.NumberDecimalDigits = 4;
          }
          //schreibe die Randelemente section weise raus.
          if (boundaryTable.CntBlocks > 0)
          {
            #region Schreibe die Randelemente wenn es welche gibt
            // Collects the distinct section ids in order of first appearance, so each section's
            // blocks can be written together.
            List<int> hlpSec = new List<int>();
            for (int i = 1; i <= boundaryTable.CntBlocks; i++)
            {
              int n1 = boundaryTable.GetBoundaryNode(i);
              int ok = -1;
              // ok stays −1 until a match is found, which also ends the search.
              for (int j = 0; j < hlpSec.Count && ok < 0; j++)
              {
                if (hlpSec[j] == n1)
                {
                  ok = n1;
                }
              }
              if (ok < 0)
              {
                hlpSec.Add(n1);
              }
            }
            int k = 0;
            int bereich;
            while (k < hlpSec.Count)
            {
              bereich = -1;
              for (int i = 1; i <= boundaryTable.CntBlocks; i++)
              {
                if (boundaryTable.GetBoundaryNode(i) == hlpSec[k])
                {
                  // The header for a section is chosen once, from the type of the first block
                  // found; types other than 1–3 get no header.
                  if (bereich < 0)//fassung am anfung des durchlaufs
                  {
                    bereich = boundaryTable.GetElementInTriangle(i);
                    switch (bereich)
                    {
                        //Temperaturrandbedingung
                      case 1:
                        sw.WriteLine(GI.L(2786));
                        break;
                        //Wõrmeflu3randbedingung
                      case 2:
                        sw.WriteLine(GI.L(2879));
                        break;
                        //drittklãssige Randbedingung
                      case 3:
                        sw.WriteLine(GI.L(2910));
                        sw.WriteLine(GI.L(3003));
                        break;
                    }
                  }
                  string ds1 = String.Format(GI.L(3096), boundaryTable.GetBoundaryNode(i), boundaryTable.GetStartNode(i), boundaryTable.GetEndNode(i), boundaryTable.GetElementInTriangle(i), boundaryTable.GetParameter1(i), boundaryTable.GetParameter2(i));
                  sw.WriteLine(ds1);
                }
              }
              k++;
            }
            #endregion
          }

          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(3175));
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(3288));
          sw.WriteLine(materialtab.CntMaterials +GI.L(3349));
          sw.WriteLine(GI.L(412));
          sw.WriteLine(GI.L(3356));
          sw.WriteLine(GI.L(3469));
          sw.WriteLine(GI.L(3502));
          sw.WriteLine(GI.L(3535));
          if (numberFormat.IsReadOnly == false)
          {
            numberFormat.NumberDecimalDigits = 4;
          }
          for (int i = 1; i <= materialtab.CntMaterials; i++)
          {
            double dataW = Math.Max(materialtab.lamXX(i), materialtab.lamYY(i));
            string dataS = String.Format(GI.L(3574), i, dataW);
            sw.WriteLine(dataS);
          }
          sw.Close();
        }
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
    /// Zeroes S, vh and lv first, because the element and boundary steps only add to them.
    /// Fixed temperatures are applied after all other boundaries, and an unknown boundary type throws.
    /// </summary>
    public bool CreateStiffnessMatrix(bool withBoundarys)
    {
      //stelle zuerst die Matrix auf Null. Ebenso die Lasten und die Temperaturen
      S.fill_zero();
      vh.fill_zero();
      lv.fill_zero();
      areaA = 0;
      heatFlowQ = 0;
      this.RaiseOnCalculate(GI.L(3603), null);
      // Each call adds one element's conduction matrix to S and its area to areaA. The returned
      // status is not used.
      for (int i = 1; i <= eleTab.CntElements; i++)
      {
        int ele = AddElementStiffness(i, ref areaA);
      }
      // Without boundaries, S holds conduction only. Its rows sum to zero, so the system has no
      // unique solution.
      if (withBoundarys)
      {
        for (int i = 1; i <= boundaryTable.CntBlocks; i++)
        {
          switch (boundaryTable.GetElementInTriangle(i))
          {
            case 1:
              break;
            case 2:
              ApplyHeatFlux(i);
              break;
            case 3:
              ApplyConvection(i);
              break;
            default:
              throw new Exception(GI.L(3660) + i.ToString());
          }
        }
        // Fixed temperatures come last because elimination clears their rows and sets lv[node] =
        // T. A flux or convection term added afterwards would refill that row or change lv[node].
        for (int i = 1; i <= boundaryTable.CntBlocks; i++)
        {
          if (boundaryTable.GetElementInTriangle(i) == 1)
          {
            ApplyFixedTemperature(i, 1, 2);
          }
        }
      }

      this.RaiseOnCalculate(GI.L(3729), null);
      return true;
    }
    /// <summary>
    /// Solves the stiffness problematic. Note that the stiffness (S),the heat flow (lv) and the temperature field 
    /// (vh) need not be fill with zeros.This is all done in this function.
    /// </summary>
    /// <returns></returns>
    public bool Solve()
    {
      try
      {
        excepion = null;
        this.RaiseOnCalculate(GI.L(3792), null);
        // Assembly also resets vh, lv, areaA and heatFlowQ. An unknown boundary type throws there,
        // and the catch below turns that into a false result.
        bool ok = CreateStiffnessMatrix(true);

        // vh is cleared before the solve; the temperatures read from vh afterwards come from
        // S.Solve, which runs with tolerance 1e-5.
        vh.fill_zero();
        //LGS lõsen
        if (OnCalculate != null)
        {
          // Removing before adding keeps the current handler subscribed to S once, even if Solve
          // runs several times.
          S.OnCalculate -= OnCalculate;
          S.OnCalculate += OnCalculate;
        }
        // Iteration cap: at least 10000, or twice the node count for larger nets; 8000 nodes give
        // 16000.
        int iterationCount = Math.Max(10000, coordtab.CntNodes * 2);
        int en=  S.Solve(vh, lv, 1e-05, iterationCount, false);

        this.RaiseOnCalculate(GI.L(3813), null);

        //Wõrmestromsumme Randbedingungen mit Werten==0. Das ist relativ einfach. Wir durchlaufen einmal die Elemente.
        heatFlowQ = CalcTotalHeatFlow();
        this.RaiseOnCalculate(GI.L(3852), null);
        this.RaiseOnCalculate(GI.L(3897), null);
        return true;
      }
      catch (Exception ex)
      {
        excepion = ex;
        return false;
      }
    }
    /// <summary>
    /// Builds the temperature plot. It finds the temperature range (scaleT maps it to 0…1000), the
    /// bounding box and one HeatNode per node, then one plot triangle per element carrying its flow
    /// vector, then one element per boundary block. Example: temperatures 20 to 70 give scaleT =
    /// 1000/50 = 20. On error it returns an empty list.
    /// </summary>
    public DraraLio.Fem2DHeat.Plot.PlotElementList GetSolutionToDraw()
    {
      try
      {
        //erstelle zuallererst die Arrays
        excepion = null;
        PlotList<PlotElementBase> elements = new PlotList<PlotElementBase>();
        PlotList<PlotElementBase> boundaryElements = new PlotList<PlotElementBase>();
        List<DraraLio.Fem2DHeat.Plot.HeatNode> nodes = new List<DraraLio.Fem2DHeat.Plot.HeatNode>();
        int fillColorType = 0;
        float minT = 0;
        float maxT = 0;
        // Without a solution, the range stays 0 to 0 and scaleT stays 1.
        if (!vh.IsEmpty)
        {
          minT = Convert.ToSingle(vh[1]);
          maxT = Convert.ToSingle(vh[1]);
          for (int k = 1; k <= coordtab.CntNodes; k++)
          {
            minT = Math.Min(minT, Convert.ToSingle(vh[k]));
            maxT = Math.Max(maxT, Convert.ToSingle(vh[k]));
          }
        }
        float deltaT = maxT - minT;
        float scaleT = 1;
        if (Math.Abs(deltaT) > 1e-06f)
        {
          scaleT = 1000f / deltaT;
        }
        float minX;
        float maxX;
        float minY;
        float maxY;
        //Trage nun die die Stùtzstellen im Knoten in der Knotentabelle ein.Diese ist fertig und wird nun zwischendurch 
        //nicht mehr verãndert.
        minX = (float)coordtab.GetX(1);
        maxX = (float)coordtab.GetX(1);
        minY = (float)coordtab.GetY(1);
        maxY = (float)coordtab.GetY(1);
        for (int k = 1; k <= coordtab.CntNodes; k++)
        {
          float hlp1 = (float)coordtab.GetX(k);
          float hlp2 = (float)coordtab.GetY(k);
          minX = Math.Min(minX, hlp1);
          maxX = Math.Max(maxX, hlp1);
          minY = Math.Min(minY, hlp2);
          maxY = Math.Max(maxY, hlp2);
          // The node list is 0-based, so node k sits at index k − 1, which the element and
          // boundary loops below rely on. Nodes get temperature 0 when nothing is solved.
          if (vh.IsEmpty)
            nodes.Add(new DraraLio.Fem2DHeat.Plot.HeatNode(hlp1, hlp2, 0f));
          else
            nodes.Add(new DraraLio.Fem2DHeat.Plot.HeatNode((double)hlp1, (double)hlp2, vh[k]));
        }
        // Under 7500 elements each one is drawn with PlotTriangleElement16 (type 2). From 7500 to
        // 14999 the type is 1, and from 15000 on it stays 0; both of those use
        // PlotTriangleElement.
        if (eleTab.CntElements < 7500)
        {
          fillColorType = 2;
        }
        else if (eleTab.CntElements < 15000)
        {
          fillColorType = 1;
        }
        for (int k = 1; k <= eleTab.CntElements; k++)
        {
          double length;
          double elementDeltaT;
          double lambda;
          double height;
          double flow;
          double area;
          FemVector direction;
          bool hlp = CalcElementFlow(k, out length, out elementDeltaT, out lambda, out height, out flow, out area, out direction);
          DraraLio.Fem2DHeat.Plot.HeatNode intervalnode;
          if (direction != null)
          {
            intervalnode = new HeatNode(Convert.ToSingle(direction[1]), Convert.ToSingle(direction[2]), Convert.ToSingle(direction[3]));
          }
          else
          {
            intervalnode = new HeatNode(0f, 0f, 0f);
          }
          int n1 = eleTab.GetNode1(k);
          int n2 = eleTab.GetNode2(k);
          int n3 = eleTab.GetNode3(k);
          PlotElementBase pe=null;
          if (fillColorType == 2)
          {
            pe = new PlotTriangleElement16(nodes[n1 - 1], nodes[n2 - 1], nodes[n3 - 1], intervalnode, eleTab.GetMaterial(k));
            elements.Add(pe);
          }
          else
          {
            pe = new PlotTriangleElement(nodes[n1 - 1], nodes[n2 - 1], nodes[n3 - 1], intervalnode, eleTab.GetMaterial(k));
            elements.Add(pe);
          }
        }
        //Jetzt ist es nõtig die Randelemente zu hinterlegen. Wenn ich das ganz am Ende mache, dann sind sie ganz
        //Oben in dem Element drin
        for (int k = 1; k <= boundaryTable.CntBlocks; k++)
        {
          DraraLio.Fem2DHeat.Plot.HeatNode NodeS = nodes[boundaryTable.GetStartNode(k) - 1];
          DraraLio.Fem2DHeat.Plot.HeatNode NodeE = nodes[boundaryTable.GetEndNode(k) - 1];
          // The block's type code is cast straight to eBCType, so the enum values must equal the
          // codes 1–3.
          DraraLio.Fem2DHeat.Plot.PlotBCElement.eBCType rB1 = (DraraLio.Fem2DHeat.Plot.PlotBCElement.eBCType)boundaryTable.GetElementInTriangle(k);
          float rB2 = (float)boundaryTable.GetParameter1(k);
          float rB3 = (float)boundaryTable.GetParameter2(k);
          DraraLio.Fem2DHeat.Plot.PlotBCElement bcElement = new DraraLio.Fem2DHeat.Plot.PlotBCElement(NodeS, NodeE, rB1, rB2, rB3);
          boundaryElements.Add(bcElement);
        }

        //setze nun die Parameter fest
        PlotElementList re = new PlotElementList(elements);
        re.AddRangeBC(boundaryElements);
        re.fillColorType = fillColorType;
        re.scaleT = scaleT;
        re.minT = minT;
        re.maxT = maxT;
        re.sizeX = maxX - minX;
        re.sizeY = maxY - minY;
        re.minX = minX;
        re.minY = minY;
        return re;
      }
      catch (Exception ex)
      {
        excepion = ex;
        return new PlotElementList(new PlotList<PlotElementBase>());
      }
    }
    public DraraLio.Fem2DHeat.Plot.PlotElementList GetSolutionToDraw(float isoThermDistance, float[] fixTemperatures)
    {
      // GetSolutionToDraw returns an empty list rather than null on error. Isotherms are computed
      // only for spacings above 0.001.
      PlotElementList plotList = this.GetSolutionToDraw();
      if (plotList != null)
      {
        if (isoThermDistance > 0.001f)
        {
          bool ok = plotList.CalcIsoThermes(isoThermDistance, fixTemperatures);
        }
      }
      return plotList;
    }



    /// <summary>
    /// Builds a plot of heat flow in which every node carries the average flow of the adjacent
    /// elements of one material. Elements are grouped by material first so that averaging never
    /// crosses a material border. The colour scale starts at 0 and ends at the largest per-element
    /// average. A material id outside 1…CntMaterials throws here and yields an empty result.
    /// </summary>
    public DraraLio.Fem2DHeat.Plot.PlotHeatFlow GetFlowGetSolutionToDraw(DraraLio.Fem2DHeat.Plot.PlotElementList femPlot)
    {
      try
      {
        ElementGroup[] groups = new ElementGroup[this.materialtab.CntMaterials + 1];
        for (int i = 1; i <= this.materialtab.CntMaterials; i++)
        {
          groups[i] = new ElementGroup();
        }
        //Sortiere alle Elemente nach dem Materialtype
        for (int i = 1; i <= this.eleTab.CntElements; i++)
        {
          groups[this.eleTab.GetMaterial(i)].Elements.Add(i);
        }
        List<DraraLio.Fem2DHeat.Plot.HeatNode> nodes = new List<DraraLio.Fem2DHeat.Plot.HeatNode>();
        float minX;
        float maxX;
        float minY;
        float maxY;
        //Trage nun die die Stùtzstellen im Knoten in der Knotentabelle ein.
        minX = (float)this.coordtab.GetX(1);
        maxX = (float)this.coordtab.GetX(1);
        minY = (float)this.coordtab.GetY(1);
        maxY = (float)this.coordtab.GetY(1);
        for (int i = 1; i <= this.coordtab.CntNodes; i++)
        {
          float hlp1 = (float)this.coordtab.GetX(i);
          float hlp2 = (float)this.coordtab.GetY(i);
          minX = Math.Min(minX, hlp1);
          maxX = Math.Max(maxX, hlp1);
          minY = Math.Min(minY, hlp2);
          maxY = Math.Max(maxY, hlp2);
          nodes.Add(new DraraLio.Fem2DHeat.Plot.HeatNode(hlp1, hlp2, 0f));
        }

        PlotList<PlotElementBase> flowElements = new PlotList<PlotElementBase>();
        for (int i = 1; i <= materialtab.CntMaterials; i++)
        {
          this.AddFlowElements(groups[i], femPlot, nodes, flowElements);
        }
        float minFlow = 0f;
        float maxFlow = 0f;
        if (flowElements.Count > 0)
        {
          minFlow = float.MaxValue;
          maxFlow = float.MinValue;
          foreach (PlotElementBase plotElement in flowElements)
          {
            // Only plot elements with more than two nodes count toward the range; each is
            // represented by the mean of its node values.
            if (plotElement.nodes.Length > 2)
            {
              float sum = 0f;
              foreach (HeatNode heatNode in plotElement.nodes)
              {
                sum = sum + heatNode.temperature;
              }
              float average = sum / plotElement.nodes.Length;
              minFlow = Math.Min(minFlow, average);
              maxFlow = Math.Max(maxFlow, average);
            }
          }
        }
        // Forces the scale to start at 0 whatever the smallest flow was.
        minFlow = 0f;
        float flowDelta = maxFlow - minFlow;
        float scaleT = 1;
        if (Math.Abs(flowDelta) > 0.001f)
        {
          scaleT = 1000f / flowDelta;
        }
        DraraLio.Fem2DHeat.Plot.PlotHeatFlow result = new DraraLio.Fem2DHeat.Plot.PlotHeatFlow(flowElements);
        result.fillColorType = 0;
        result.scaleT = scaleT;
        result.minT = minFlow;
        result.maxT = maxFlow;
        result.sizeX = maxX - minX;
        result.sizeY = maxY - minY;
        result.minX = minX;
        result.minY = minY;
        return result;
      }
      catch (Exception ex)
      {
        this.excepion = ex;
        return new DraraLio.Fem2DHeat.Plot.PlotHeatFlow(new PlotList<PlotElementBase>());
      }
    }
    /// <summary>
    /// For one material group: computes each element's flow and adds it to the element's three
    /// nodes, then divides by the number of contributions. Example: a node shared by elements with
    /// flows 3 and 5 gets 4. It then emits one plot triangle per element with those node values and
    /// the element's (direction, flow) vector. An exception is stored, and triangles already added
    /// stay in the list.
    /// </summary>
    private void AddFlowElements(ElementGroup group, PlotElementList femPlot, List<DraraLio.Fem2DHeat.Plot.HeatNode> nodes, PlotList<PlotElementBase> flowElements)
    {
      try
      {
        if (group == null)
        {
          return;
        }
        int[] nodeCounts = new int[nodes.Count];
        float[] nodeFlows = new float[nodes.Count];
        for (int i = 0; i < nodeCounts.Length; i++)
        {
          nodeFlows[i] = 0;
          nodeCounts[i] = 0;
        }
        DraraLio.Fem2DHeat.Plot.HeatNode elementNode = null;
        // Indexed by element number. An element with uniform temperature keeps a null entry here
        // and adds nothing to its nodes.
        HeatNode[] elementNodes = new HeatNode[this.eleTab.CntElements + 1];
        for (int i = 0; i < group.Elements.Count; i++)
        {
          int i1 = group.Elements[i];
          int n1 = this.eleTab.GetNode1(i1);
          int n2 = this.eleTab.GetNode2(i1);
          int n3 = this.eleTab.GetNode3(i1);
          double length;
          double dT;
          double lambda;
          double height;
          double qe;
          double area;
          FemVector q;
          bool hlp = CalcElementFlow(i1, out length, out dT, out lambda, out height,
                       out qe, out area, out q);
          if (q != null)
          {
            elementNode = new DraraLio.Fem2DHeat.Plot.HeatNode((float)q[1], (float)q[2], (float)q[3]);
          }
          else
          {
            elementNode = new DraraLio.Fem2DHeat.Plot.HeatNode(0f, 0f, 0f);
          }
          if (q != null)
          {
            float f = (float)q[3];
            nodeFlows[n1 - 1] += f;
            nodeFlows[n2 - 1] += f;
            nodeFlows[n3 - 1] += f;
            nodeCounts[n1 - 1]++;
            nodeCounts[n2 - 1]++;
            nodeCounts[n3 - 1]++;
            elementNodes[i1] = elementNode;
          }
        }
        for (int i = 0; i < nodeCounts.Length; i++)
        {
          if (nodeCounts[i] > 0)
          {
            nodeFlows[i] = nodeFlows[i] / nodeCounts[i];
          }
        }
        for (int i = 0; i < group.Elements.Count; i++)
        {
          int i1 = group.Elements[i];
          int n1 = this.eleTab.GetNode1(i1);
          int n2 = this.eleTab.GetNode2(i1);
          int n3 = this.eleTab.GetNode3(i1);
          DraraLio.Fem2DHeat.Plot.PlotElementBase pe = new PlotTriangleElement(new DraraLio.Fem2DHeat.Plot.HeatNode(nodes[n1 - 1].coords[0], nodes[n1 - 1].coords[1], nodeFlows[n1 - 1]),
                                                                                new DraraLio.Fem2DHeat.Plot.HeatNode(nodes[n2 - 1].coords[0], nodes[n2 - 1].coords[1], nodeFlows[n2 - 1]),
                                                                                new DraraLio.Fem2DHeat.Plot.HeatNode(nodes[n3 - 1].coords[0], nodes[n3 - 1].coords[1], nodeFlows[n3 - 1]),
                                                                                elementNodes[i1], this.eleTab.GetMaterial(i1));
          flowElements.Add(pe);
        }
      }
      catch (Exception ex)
      {
        excepion = ex;
      }
    }






    public DraraLio.Fem2DHeat.Plot.PlotHeatFlow GetFlowGetSolutionToDraw(DraraLio.Fem2DHeat.Plot.PlotElementList femPlot, float isoThermDistance)
    {
      DraraLio.Fem2DHeat.Plot.PlotHeatFlow result = this.GetFlowGetSolutionToDraw(femPlot);
      if (result != null)
      {
        if (isoThermDistance > 0.001f)
        {
          bool ok = result.CalcIsoThermes(isoThermDistance);
        }
      }
      return result;
    }
    /// <summary>
    /// Creates a more refined net simmilarily to the source net(the topologie will still the same)
    /// </summary>
    /// <returns></returns>
    public HeatConduction2D CreateRefinedNetE4()
    {
      try
      {
        HeatConduction2D result = new HeatConduction2D(this.solveType);
        result.RefineAll(this);
        return result;
      }
      catch (Exception ex)
      {
        excepion = ex;
        return null;
      }
    }
    /// <summary>
    /// Creates a more refined net simmilarily to the source net(the topologie will still the same)
    /// </summary>
    /// <returns></returns>
    public HeatConduction2D CreateRefinedNetE2()
    {
      try
      {
        return HeatConduction2D.CreateRefinedNet(this);
      }
      catch (Exception ex)
      {
        excepion = ex;
        return null;
      }
    }
    /// <summary>
    /// Creates a more refined net with maximal N nodes(based onthe heart flux of the actual element net)
    /// </summary>
    /// <param name="factorMaxNodes"></param>
    /// <returns></returns>
    public HeatConduction2D CreateRefinedNetOnHeartFlow(double factorMaxNodes)
    {
      // The node budget is truncated toward zero: 120 nodes × 1.5 gives 180.
      try
      {
        int maxNodes = (int)(this.CntNodes * factorMaxNodes);
        return HeatConduction2D.CreateRefinedNetByFlow(this, maxNodes);
      }
      catch (Exception ex)
      {
        excepion = ex;
        return null;
      }
    }
    /// <summary>
    /// Creates a more refined net with maximal N nodes(based on the temperature differences of the actual element net)
    /// </summary>
    /// <param name="factorMaxNodes"></param>
    /// <returns></returns>
    public HeatConduction2D CreateRefinedNetOnTemperature(double factorMaxNodes)
    {
      try
      {
        int maxNodes = (int)(this.CntNodes * factorMaxNodes);
        return HeatConduction2D.CreateRefinedNetByTemperature(this, maxNodes);
      }
      catch (Exception ex)
      {
        excepion = ex;
        return null;
      }
    }
    /// <summary>
    /// Rotate the net around the origin.
    /// </summary>
    /// <param name="angleGRAD"></param>
    public void Rotate(double angleGRAD)
    {
      try
      {
        double cos = Math.Cos(angleGRAD * Math.PI / 180);
        double sin = Math.Sin(angleGRAD * Math.PI / 180);
        for (int i = 1; i <= coordtab.CntNodes; i++)
        {
          double x = coordtab.GetX(i);
          double y = coordtab.GetY(i);
          int r1 = coordtab.SetNode(i, x * cos - y * sin, x * sin + y * cos);
        }
        this.CollectGarbage();
        int anz = coordtab.CntNodes;
        this.S.Init(anz, anz);
        this.vh.Init(anz);
        this.lv.Init(anz);
      }
      catch (Exception ex)
      {
        excepion = ex;
      }
    }
    #region Zugriffsporozeduren auf die internen Tabellen
    /// <summary>
    /// Get the area of the total net.
    /// </summary>
    /// <value></value>
    /// <returns></returns>
    public double AreaA
    {
      // Valid only after CreateStiffnessMatrix, which recomputes it.
      get
      {
        return areaA;
      }
    }
    /// <summary>
    /// Gets the count of the Nodes(Knoten)
    /// </summary>
    /// <value></value>
    /// <returns></returns>
    public int CntNodes
    {
      get
      {
        return coordtab.CntNodes;
      }
    }
    /// <summary>
    /// Gets the count of the Elements(Elemente)
    /// </summary>
    /// <value></value>
    /// <returns></returns>
    public int CntElements
    {
      get
      {
        return eleTab.CntElements;
      }
    }
    /// <summary>
    /// Get the flow in W/(K*m).If the element is cilindrical or circular then this flow is 2*PI*r*lambda times bigger thenthe real flow in W.
    /// </summary>
    /// <value></value>
    /// <returns></returns>
    public double HeatFlowPerMeter
    {
      get
      {
        // Set by Solve; ReadNetFromFile and CreateStiffnessMatrix reset it to 0.
        return heatFlowQ;
      }
    }
    public StiffnessMatrixBase StiffnessMatrix
    {
      get
      {
        // The live matrix, not a copy. It is null after a successful ExternStep005_Solve.
        return S;
      }
    }
    public StiffnessMatrixBase.SolverType SolveType
    {
      get
      {
        return solveType;
      }
      set
      {
        solveType = value;
        // Replaces S with a new matrix of the chosen type, so any assembled values are discarded.
        InitStiffnessMatrix();
      }
    }
    #endregion

    /// <summary>
    /// Voraussetzung, daã es triangelElements sind.
    /// </summary>
    /// <param name="source"></param>
    /// <param name="sourceElement"></param>
    /// <param name="p1"></param>
    /// <param name="p2"></param>
    /// <param name="p3"></param>
    /// <returns></returns>
    private int AddElement(HeatConduction2D source, int sourceElement, FemVector p1, FemVector p2, FemVector p3)
    {
      // Node numbers come from this net's coordinate table through FindNode. They are also stored
      // in each vector's tag so callers can read them.
      int n1 = coordtab.FindNode(p1);
      int n2 = coordtab.FindNode(p2);
      int n3 = coordtab.FindNode(p3);
      int material = source.eleTab.GetMaterial(sourceElement);
      object value = source.eleTab.GetTag(sourceElement);
      bool toRefine = source.eleTab.GetToRefine(sourceElement);
      // The count is raised first and the triangle is stored at the new count, so elements are
      // numbered 1, 2, 3… in the order they are added. Material, tag and refine flag are inherited
      // from the source element.
      this.eleTab.CntElements++;
      this.eleTab.AddTriangle(this.eleTab.CntElements, n1, n2, n3, material, value, toRefine);
      p1.tag = n1;
      p2.tag = n2;
      p3.tag = n3;
      return this.eleTab.CntElements;
    }
    /// <summary>
    /// Finds the first source block lying on edge node1–node2 in either direction. Block numbers
    /// start at 1, so 0 means the edge has no boundary condition.
    /// </summary>
    private int FindBoundary(HeatConduction2D source, int node1, int node2)
    {
      for (int i = 1; i <= source.boundaryTable.CntBlocks; i++)
      {
        int start = source.boundaryTable.GetStartNode((int)i);
        int end = source.boundaryTable.GetEndNode((int)i);
        if (node1 == start && node2 == end)
        {
          return i;
        }

        if (node1 == end && node2 == start)
        {
          return i;
        }
      }
      return 0;
    }
    /// <summary>
    /// An element not flagged for refinement is copied with its boundary blocks. A flagged one is
    /// split at the edge midpoints into three corner triangles and a centre triangle (m31, m12,
    /// m23), all oriented like the parent. A boundary block on a parent edge becomes two blocks on
    /// its halves.
    /// </summary>
    private void RefineElement(HeatConduction2D source, int element)
    {
      if (!(bool)source.eleTab.GetToRefine(element))
      {
        int n1 = source.eleTab.GetNode1(element);
        int n2 = source.eleTab.GetNode2(element);
        int n3 = source.eleTab.GetNode3(element);
        FemVector p1 = source.coordtab.GetNodeVector(n1);
        FemVector p2 = source.coordtab.GetNodeVector(n2);
        FemVector p3 = source.coordtab.GetNodeVector(n3);
        int newElement = this.AddElement(source, element, (FemVector)p1, (FemVector)p2, (FemVector)p3);
        int boundary12 = this.FindBoundary(source, n1, n2);
        int boundary23 = this.FindBoundary(source, n2, n3);
        int boundary31 = this.FindBoundary(source, n3, n1);
        if (boundary12 != 0)
        {
          this.AddBoundary(boundary12, source, this.eleTab.GetNode1(newElement), this.eleTab.GetNode2(newElement));
        }
        if (boundary23 != 0)
        {
          this.AddBoundary(boundary23, source, this.eleTab.GetNode2(newElement), this.eleTab.GetNode3(newElement));
        }
        if (boundary31 != 0)
        {
          this.AddBoundary(boundary31, source, this.eleTab.GetNode3(newElement), this.eleTab.GetNode1(newElement));
        }
      }
      else
      {
        int n1 = source.eleTab.GetNode1(element);
        int n2 = source.eleTab.GetNode2(element);
        int n3 = source.eleTab.GetNode3(element);
        FemVector p1 = source.coordtab.GetNodeVector(n1);
        FemVector p2 = source.coordtab.GetNodeVector(n2);
        FemVector p3 = source.coordtab.GetNodeVector(n3);
        FemVector m12 = p1.CreateMiddel(p2);
        FemVector m23 = p2.CreateMiddel(p3);
        FemVector m31 = p3.CreateMiddel(p1);
        int element1 = this.AddElement(source, element, (FemVector)p1, (FemVector)m12, (FemVector)m31);
        int element2 = this.AddElement(source, element, (FemVector)m12, (FemVector)p2, (FemVector)m23);
        int element3 = this.AddElement(source, element, (FemVector)m31, (FemVector)m12, (FemVector)m23);
        int element4 = this.AddElement(source, element, (FemVector)m31, (FemVector)m23, (FemVector)p3);
        int boundary12 = this.FindBoundary(source, n1, n2);
        int boundary23 = this.FindBoundary(source, n2, n3);
        int boundary31 = this.FindBoundary(source, n3, n1);
        if (boundary12 != 0)
        {
          // Element 1 starts with p1→m12 and element 2 with m12→p2, which are exactly the two
          // halves of edge 1–2.
          this.AddSplitBoundary(boundary12, source, this.eleTab.GetNode1(element1), this.eleTab.GetNode2(element1), this.eleTab.GetNode1(element2), this.eleTab.GetNode2(element2));
        }
        if (boundary23 != 0)
        {
          // Element 2's p2→m23 and element 4's m23→p3 form edge 2–3; for edge 3–1 the halves are
          // element 4's p3→m31 and element 1's m31→p1.
          this.AddSplitBoundary(boundary23, source, this.eleTab.GetNode2(element2), this.eleTab.GetNode3(element2), this.eleTab.GetNode2(element4), this.eleTab.GetNode3(element4));
        }
        if (boundary31 != 0)
        {
          this.AddSplitBoundary(boundary31, source, this.eleTab.GetNode3(element4), this.eleTab.GetNode1(element4), this.eleTab.GetNode3(element1), this.eleTab.GetNode1(element1));
        }
      }
    }
    /// <summary>
    /// Appends two blocks, one per half edge, each copying the source block's section, type and
    /// both parameters. The refine methods reserve three times the source block count, which leaves
    /// room for this.
    /// </summary>
    private void AddSplitBoundary(int boundary, HeatConduction2D source, int n1, int n2, int n3, int n4)
    {
      if (boundary != 0)
      {
        int sec = source.boundaryTable.GetBoundaryNode(boundary);
        double value1 = source.boundaryTable.GetParameter1(boundary);
        double value2 = source.boundaryTable.GetParameter2(boundary);
        int type = source.boundaryTable.GetElementInTriangle(boundary);
        int count = this.boundaryTable.CntBlocks + 1;
        this.boundaryTable.CntBlocks = count;
        int first = count;
        this.boundaryTable.SetBlockNodes(first, n1, n2);
        this.boundaryTable.SetBlockConditions(first, sec, type, value1, value2);
        count = this.boundaryTable.CntBlocks + 1;
        this.boundaryTable.CntBlocks = count;
        int second = count;
        this.boundaryTable.SetBlockNodes((int)second, n3, n4);
        this.boundaryTable.SetBlockConditions(second, sec, type, value1, value2);
      }
    }
    /// <summary>
    /// Appends one block on the given edge, copying the source block's section, type and
    /// parameters.
    /// </summary>
    private void AddBoundary(int boundary, HeatConduction2D source, int n1, int n2)
    {
      if (boundary != 0)
      {
        int sec = source.boundaryTable.GetBoundaryNode(boundary);
        double value1 = source.boundaryTable.GetParameter1(boundary);
        double value2 = source.boundaryTable.GetParameter2(boundary);
        int type = source.boundaryTable.GetElementInTriangle(boundary);
        int count = this.boundaryTable.CntBlocks + 1;
        this.boundaryTable.CntBlocks = count;
        int index = count;
        this.boundaryTable.SetBlockNodes(index, n1, n2);
        this.boundaryTable.SetBlockConditions(index, sec, type, value1, value2);
      }
    }







    #region Solution
    /// <summary>
    /// Copies only the four tables into a new instance with the same solver type; temperatures,
    /// loads and matrix contents are not copied.
    /// </summary>
    public HeatConduction2D CloneTopologie()
    {
      HeatConduction2D result = new HeatConduction2D(this.solveType);
      result.coordtab.CopyFrom(this.coordtab);
      result.eleTab.CopyFrom(this.eleTab);
      result.materialtab.CopyFrom(this.materialtab);
      result.boundaryTable.CopyFrom(this.boundaryTable);
      return result;
    }
    #endregion

    #region For the Extern Solver
    public FemVector Extern_GetCoordinate(int number)
    {
      return this.coordtab.GetNodeVector(number);
    }
    public double Extern_GetTemperature(int number)
    {
      return this.vh[number];
    }
    /// <summary>
    /// Returns the number of the node closest to (x, y) within catchRadius, or −1 when no node is
    /// that close. Example: nodes at distances 0.3 and 0.1 with radius 0.2 give the second node.
    /// </summary>
    public int Extern_FindNearestNode(double x, double y, double catchRadius)
    {
      int pos = -1;
      double nearestR = 1E+99;
      for (int i = 1; i <= coordtab.CntNodes; i++)
      {
        double x_D = x - this.coordtab.GetX(i);
        double y_D = y - this.coordtab.GetY(i);
        double r = Math.Sqrt(x_D * x_D + y_D * y_D);
        if (r <= catchRadius && r < nearestR)
        {
          nearestR = r;
          pos = i;
        }
      }






      return pos;
    }
    /// <summary>
    /// Intended order: ExternStep001_Init, node coordinates, materials, elements and boundaries,
    /// then ExternStep005_Solve. The Allocate calls size the four tables before they are filled.
    /// </summary>
    public void ExternStep001_Init(int cntNodes, int cntElements, int cntMaterials, int cntBoundarys)
    {
      this.coordtab.Allocate(cntNodes);
      this.eleTab.Allocate(cntElements);
      this.boundaryTable.Allocate(cntBoundarys);
      this.materialtab.Allocate(cntMaterials);

    }
    public void ExternStep001_InitBoundaryTable()
    {
      this.boundaryTable.Initialize();
    }
    public void ExternStep002_SetNodeCoord(int i, double x, double y)
    {
      int status = this.coordtab.SetNode(i, x, y);
    }
    public void ExternStep003_SetMaterial(int i, double lambda)
    {
      // A single conductivity is used for all three material components; the two-value overload
      // passes 0 as the third.
      this.materialtab.SetMaterial(i, lambda, lambda, lambda);
    }
    public void ExternStep003_SetMaterial(int i, double lambdaX, double lambdaY)
    {
      this.materialtab.SetMaterial(i, lambdaX, lambdaY, 0);
    }
    public void ExternStep004_SetElement(int i, int n1, int n2, int n3, int matID, bool toRefine)
    {
      this.eleTab.AddTriangle(i, n1, n2, n3, matID, toRefine);
    }
    public void ExternStep004_SetBoundary(int i, int sec, int n1, int n2, int type, double value1, double value2)
    {
      this.boundaryTable.SetBlockNodes(i, n1, n2);
      this.boundaryTable.SetBlockConditions(i, sec, type, value1, value2);
    }

    /// <summary>
    /// Solves the net and afterwards releases the memory which is no longer needed.
    /// </summary>
    /// <returns></returns>
    public bool ExternStep005_Solve()
    {
      this.CollectGarbage();
      int cntNodes = this.coordtab.CntNodes;
      // S, vh and lv are sized to the node count before Solve, because the Extern steps fill only
      // the tables.
      this.S.Init(cntNodes, cntNodes);
      this.vh.Init(cntNodes);
      this.lv.Init(cntNodes);

      if (this.Solve() == true)
      {
        // After a successful solve only the temperatures remain. With S and lv released, the
        // instance answers temperature queries but cannot be assembled again.
        this.S = null;
        this.lv = null;
        this.CollectGarbage();//clean the memory;
        return true;
      }
      return false;
    }
    #endregion

    #region Ermittele das Vernetzungsmass und weiteres




    /// <summary>
    /// Starts this net empty: four times the source's node and element counts and three times its
    /// block count are reserved, and the counts are reset to 0. It then copies the materials and
    /// passes every source element through RefineElement. Nodes enter the new net only through the
    /// elements added. Finally S, vh and lv are sized to the resulting node count.
    /// </summary>
    private void RefineAll(HeatConduction2D source)
    {
      this.coordtab.Allocate(source.coordtab.CntNodes * 4);
      this.eleTab.Allocate(source.eleTab.CntElements * 4);
      this.boundaryTable.Allocate(source.boundaryTable.CntBlocks * 3);
      this.eleTab.CntElements = 0;
      this.coordtab.CntNodes = 0;
      this.boundaryTable.CntBlocks = 0;
      this.materialtab.Allocate(source.materialtab.CntMaterials);
      int nodeCount;
      int material = 1;
      while (material <= source.materialtab.CntMaterials)
      {
        this.materialtab.SetMaterial(material, source.materialtab.lamXX(material), source.materialtab.lamYY(material));
        material++;
      }
      int element = 1;
      while (element <= source.eleTab.CntElements)
      {
        this.RefineElement(source, element);
        element++;
      }
      this.CollectGarbage();
      nodeCount = this.coordtab.CntNodes;
      this.S.Init(nodeCount, nodeCount);
      this.vh.Init(nodeCount);
      this.lv.Init(nodeCount);
    }
    /// <summary>
    /// Number &lt; 0 marks an element that has already been written to the new net. Finds the
    /// longest edge (the first one wins a tie). A boundary edge is simply bisected. If the
    /// neighbour across that edge is already written, this element is copied unchanged, so no
    /// midpoint appears on an edge the neighbour lacks. Otherwise both triangles are bisected along
    /// the shared edge, so the midpoint belongs to both.
    /// </summary>
    private void RefineLongestEdge(HeatConduction2D source, TriangleElement element)
    {
      int elementIndex = element.Number;
      if (elementIndex < 0)
      {
        return;
      }
      TriangleEdge longest = element.Edges[0];
      double maxLength = element.Edges[0].Value;
      for (int i = 1; i < 3; i++)
      {
        if (element.Edges[i].Value > maxLength)
        {
          longest = element.Edges[i];
          maxLength = element.Edges[i].Value;
        }
      }
      if (longest.NeighbourEdge == null)
      {
        this.SplitEdge(source, elementIndex, element, longest);
        element.Number = -1;
      }
      else
      {
        TriangleEdge neighbourEdge = longest.NeighbourEdge;
        TriangleElement neighbour = neighbourEdge.Triangle;
        if (neighbour.Number < 0)
        {
          this.CopyElement(source, element.Number);
          element.Number = -1;
        }
        else
        {
          this.SplitEdge(source, element.Number, element, longest);
          this.SplitEdge(source, neighbour.Number, neighbour, neighbourEdge);
          element.Number = -1;
          neighbour.Number = -1;
        }
      }
    }
    /// <summary>
    /// Writes one source element unchanged, together with a block for each of its edges that has a
    /// boundary condition.
    /// </summary>
    private void CopyElement(HeatConduction2D source, int element)
    {
      int n1 = source.eleTab.GetNode1(element);
      int n2 = source.eleTab.GetNode2(element);
      int n3 = source.eleTab.GetNode3(element);
      FemVector p1 = source.coordtab.GetNodeVector(n1);
      FemVector p2 = source.coordtab.GetNodeVector(n2);
      FemVector p3 = source.coordtab.GetNodeVector(n3);
      int newElement = this.AddElement(source, element, (FemVector)p1, (FemVector)p2, (FemVector)p3);
      int boundary12 = this.FindBoundary(source, n1, n2);
      int boundary23 = this.FindBoundary(source, n2, n3);
      int boundary31 = this.FindBoundary(source, n3, n1);
      if (boundary12 != 0)
      {
        this.AddBoundary(boundary12, source, this.eleTab.GetNode1(newElement), this.eleTab.GetNode2(newElement));
      }
      if (boundary23 != 0)
      {
        this.AddBoundary(boundary23, source, this.eleTab.GetNode2(newElement), this.eleTab.GetNode3(newElement));
      }
      if (boundary31 != 0)
      {
        this.AddBoundary(boundary31, source, this.eleTab.GetNode3(newElement), this.eleTab.GetNode1(newElement));
      }
    }
    /// <summary>
    /// The edge after the split one ends at the opposite vertex. Example: for edge 0 (n1→n2), edge
    /// 1 runs n2→n3, so its Node2 is n3. The children (p1, m, p3) and (m, p2, p3) keep the parent's
    /// orientation. A block on the split edge becomes two, and each of the two other edges keeps
    /// one block.
    /// </summary>
    private void SplitEdge(HeatConduction2D source, int elementIndex, TriangleElement element, TriangleEdge edge)
    {
      int next = (element.IndexOf(edge) + 1) % 3;
      int n1 = edge.Node1;
      int n2 = edge.Node2;
      int n3 = element.Edges[next].Node2;
      FemVector p1 = source.coordtab.GetNodeVector(n1);
      FemVector p2 = source.coordtab.GetNodeVector(n2);
      FemVector p3 = source.coordtab.GetNodeVector(n3);
      FemVector middle = p1.CreateMiddel(p2);
      int element1 = this.AddElement(source, elementIndex, (FemVector)p1, (FemVector)middle, (FemVector)p3);
      int element2 = this.AddElement(source, elementIndex, (FemVector)middle, (FemVector)p2, (FemVector)p3);
      int boundary12 = this.FindBoundary(source, n1, n2);
      int boundary23 = this.FindBoundary(source, n2, n3);
      int boundary31 = this.FindBoundary(source, n3, n1);
      if (boundary12 != 0)
      {
        this.AddSplitBoundary(boundary12, source, this.eleTab.GetNode1(element1), this.eleTab.GetNode2(element1), this.eleTab.GetNode1(element2), this.eleTab.GetNode2(element2));
      }
      if (boundary23 != 0)
      {
        this.AddBoundary(boundary23, source, this.eleTab.GetNode2(element2), this.eleTab.GetNode3(element2));
      }
      if (boundary31 != 0)
      {
        this.AddBoundary(boundary31, source, this.eleTab.GetNode3(element1), this.eleTab.GetNode1(element1));
      }
    }

    /// <summary>
    /// The target is twice the original node count. Up to ten passes of longest-edge bisection
    /// follow, each taking the previous pass's result as its source, and the loop stops once the
    /// target is reached. Example: 100 nodes stop at the first pass reaching 200 or more. The final
    /// result gets S, vh and lv sized to its nodes.
    /// </summary>
    private static HeatConduction2D CreateRefinedNet(HeatConduction2D source)
    {
      HeatConduction2D result = new HeatConduction2D(source.SolveType);
      int maxNodes = source.coordtab.CntNodes * 2;
      for (int i = 0; i < 10; i++)
      {
        result.RefineByEdgeLength(source, maxNodes);
        if (result.coordtab.CntNodes >= maxNodes)
        {
          break;
        }

        source = result;
        result = new HeatConduction2D(source.SolveType);
      }
      source.CollectGarbage();
      int nodeCount = result.coordtab.CntNodes;
      result.S.Init(nodeCount, nodeCount);
      result.vh.Init(nodeCount);
      result.lv.Init(nodeCount);
      return result;
    }
    /// <summary>
    /// Tags every source element with its flow. An element gets −1 when Calc_qe fails or when areaA
    /// ≤ 1e-8, which means the net was never assembled. Children inherit their parent's tag through
    /// AddElement, so later passes rank by the original flows.
    /// </summary>
    private static HeatConduction2D CreateRefinedNetByFlow(HeatConduction2D source, int maxNodes)
    {
      HeatConduction2D result = new HeatConduction2D(source.SolveType);
      double qe, area, fraction;
      int element = 1;
      while (element <= source.eleTab.CntElements)
      {
        double value = -1;
        if (source.Calc_qe(element, out qe, out area))
        {
          if (source.areaA > 1e-8)
          {
            value = qe;
          }
        }
        source.eleTab.SetTag(element, (object)value);
        element++;
      }
      // The fraction falls from 0.65 to 0.35 to 0.05 and then to −0.25. From the fourth pass on,
      // plain edge-length bisection is used. A pass whose tags are all within 1e-8 falls back to
      // edge length at once.
      fraction = 0.65;
      for (int i = 0; i < 10; i++)
      {
        if (fraction > 0.0001)
        {
          if (!result.RefineByFlow(source, maxNodes, fraction))
          {
            result.RefineByEdgeLength(source, maxNodes);
          }

        }
        else
        {
          result.RefineByEdgeLength(source, maxNodes);
        }
        if (result.coordtab.CntNodes >= maxNodes)
        {
          break;
        }

        if (fraction > 0.049)
        {
          fraction = fraction - 0.3;
        }

        source = result;
        result = new HeatConduction2D(source.SolveType);
      }
      source.CollectGarbage();
      int nodeCount = result.coordtab.CntNodes;
      result.S.Init(nodeCount, nodeCount);
      result.vh.Init(nodeCount);
      result.lv.Init(nodeCount);
      return result;
    }
    private static HeatConduction2D CreateRefinedNetByTemperature(HeatConduction2D source, int maxNodes)
    {
      HeatConduction2D result = new HeatConduction2D(source.SolveType);
      double area = 0;
      double deltaT = 0;
      int element = 1;
      while (element <= source.eleTab.CntElements)
      {
        // Tags each element with the normal length from Calc_DeltaTF, which grows with both
        // element area and temperature gradient. Elements where that call fails keep their earlier
        // tag.
        if (source.Calc_DeltaTF(element, out area, out deltaT))
        {
          double value = deltaT;

          source.eleTab.SetTag(element, (object)value);
        }
        element++;
      }
      // The fraction runs 0.3, 0.0, −0.3. The first two passes use RefineByTemperature and later
      // ones use edge length. RefineByTemperature does not read the fraction, so the fraction only
      // decides which method runs.
      double fraction = 0.3;
      for (int i = 0; i < 10; i++)
      {
        if (fraction > -0.0001)
        {
          if (!result.RefineByTemperature(source, maxNodes, fraction))
          {
            result.RefineByEdgeLength(source, maxNodes);
          }

        }
        else
        {
          result.RefineByEdgeLength(source, maxNodes);
        }
        if (result.coordtab.CntNodes >= maxNodes)
        {
          break;
        }

        if (fraction > -0.0001)
        {
          fraction = fraction - 0.3;
        }

        source = result;
        result = new HeatConduction2D(source.SolveType);
      }
      source.CollectGarbage();
      int nodeCount = result.coordtab.CntNodes;
      result.S.Init(nodeCount, nodeCount);
      result.vh.Init(nodeCount);
      result.lv.Init(nodeCount);
      return result;
    }
    /// <summary>
    /// Copies the materials and all source nodes under their old numbers, so new midpoints are
    /// numbered after them. Elements are sorted by M in descending order and refined from the top
    /// while M ≥ min + fraction·range, or until the node budget is reached; every element not yet
    /// handled is then copied. Example: tags 0…10 with fraction 0.65 give a limit of 6.5. Returns
    /// false, having added no elements, when the tags span less than 1e-8.
    /// </summary>
    private bool RefineByFlow(HeatConduction2D source, int maxNodes, double fraction)
    {
      this.coordtab.Allocate(source.coordtab.CntNodes * 4);
      this.eleTab.Allocate(source.eleTab.CntElements * 4);
      this.boundaryTable.Allocate(source.boundaryTable.CntBlocks * 3);
      this.eleTab.CntElements = 0;
      this.coordtab.CntNodes = 0;
      this.boundaryTable.CntBlocks = 0;
      this.materialtab.Allocate(source.materialtab.CntMaterials);
      for (int i = 1; i <= source.materialtab.CntMaterials; i++)
      {
        this.materialtab.SetMaterial(i, source.materialtab.lamXX(i), source.materialtab.lamYY(i));
      }

      this.coordtab.CntNodes = source.CntNodes;
      for (int i = 1; i <= source.CntNodes; i++)
      {
        this.coordtab.SetNode(i, source.coordtab.GetX(i), source.coordtab.GetY(i));
      }

      double minValue = 1e+300;
      double maxValue = -1e+300;
      List<TriangleElement> elements = new List<TriangleElement>();
      for (int i = 1; i <= source.eleTab.CntElements; i++)
      {
        int n1Pos = source.eleTab.GetNode1(i);
        int n2Pos = source.eleTab.GetNode2(i);
        int n3Pos = source.eleTab.GetNode3(i);
        FemVector hlp1 = source.coordtab.GetNodeVector(n1Pos);
        FemVector hlp2 = source.coordtab.GetNodeVector(n2Pos);
        FemVector hlp3 = source.coordtab.GetNodeVector(n3Pos);
        double diff = (double)source.eleTab.GetTag(i);
        minValue = Math.Min(minValue, diff);
        maxValue = Math.Max(maxValue, diff);
        TriangleElement element = new TriangleElement(i, n1Pos, n2Pos, n3Pos, hlp1.DistanceTo(hlp2), hlp2.DistanceTo(hlp3), hlp3.DistanceTo(hlp1), diff);
        elements.Add(element);
      }
      double range = maxValue - minValue;
      if (range < 1e-8)
      {
        return false;
      }

      double limit = minValue + fraction * range;
      int count = elements.Count;
      int gap = count / 2;
      int j;
      // Shell sort with a halving gap; the comparison puts larger M first, and values within 1e-6
      // of each other are not swapped.
      while (gap > 0)
      {
        for (int i = gap; i < count; i++)
        {
          for (j = i - gap; j >= 0 && elements[j].M < elements[j + gap].M - 1e-6; j -= gap)
          {
            int other = j + gap;
            TriangleElement swap = elements[j];
            elements[j] = elements[other];
            elements[other] = swap;
          }
        }
        gap = gap / 2;
      }
      List<TriangleElement> remaining = new List<TriangleElement>(elements);
      foreach (TriangleElement element in elements)
      {
        foreach (TriangleElement other in remaining)
        {
          if (element.Equals(other) == false)
          {
            foreach (TriangleEdge edge in element.Edges)
            {
              foreach (TriangleEdge otherEdge in other.Edges)
              {
                if (edge.Node1 == otherEdge.Node2 && edge.Node2 == otherEdge.Node1)
                {
                  edge.NeighbourEdge = otherEdge;
                  otherEdge.NeighbourEdge = edge;
                }
              }
            }
          }
        }
        bool removed = remaining.Remove(element);
      }
      int refined = 0;
      foreach (TriangleElement element in elements)
      {
        if (element.M < limit)
        {
          break;
        }

        this.RefineLongestEdge(source, element);
        refined++;
        if (coordtab.CntNodes >= maxNodes)
        {
          break;
        }
      }
      // Elements handed to RefineLongestEdge are marked −1, so only the ones the loop never
      // reached, with Number > 0, are copied here.
      if (refined < elements.Count)
      {
        for (int i = 0; i < elements.Count; i++)
        {
          int elementIndex = elements[i].Number;
          if (elementIndex > 0)
          {
            this.CopyElement(source, elementIndex);
          }
        }
      }
      return true;
    }
    /// <summary>
    /// Same procedure as RefineByFlow, except that the order comes from P and the limit is fixed at
    /// min + 10 % of the range, minus 1e-8 so that elements exactly at that value still count.
    /// </summary>
    private bool RefineByTemperature(HeatConduction2D source, int maxNodes, double fraction)
    {
      this.coordtab.Allocate(source.coordtab.CntNodes * 4);
      this.eleTab.Allocate(source.eleTab.CntElements * 4);
      this.boundaryTable.Allocate(source.boundaryTable.CntBlocks * 3);
      this.eleTab.CntElements = 0;
      this.coordtab.CntNodes = 0;
      this.boundaryTable.CntBlocks = 0;
      this.materialtab.Allocate(source.materialtab.CntMaterials);
      for (int i = 1; i <= source.materialtab.CntMaterials; i++)
      {
        this.materialtab.SetMaterial(i, source.materialtab.lamXX(i), source.materialtab.lamYY(i));
      }

      this.coordtab.CntNodes = source.CntNodes;
      for (int i = 1; i <= source.CntNodes; i++)
      {
        int status = this.coordtab.SetNode(i, source.coordtab.GetX(i), source.coordtab.GetY(i));
      }

      double minValue = 1e+300;
      double maxValue = -1e+300;
      List<TriangleElement> elements = new List<TriangleElement>();
      for (int i = 1; i <= source.eleTab.CntElements; i++)
      {
        int n1Pos = source.eleTab.GetNode1(i);
        int n2Pos = source.eleTab.GetNode2(i);
        int n3Pos = source.eleTab.GetNode3(i);
        FemVector hlp1 = source.coordtab.GetNodeVector(n1Pos);
        FemVector hlp2 = source.coordtab.GetNodeVector(n2Pos);
        FemVector hlp3 = source.coordtab.GetNodeVector(n3Pos);
        double diff = (double)source.eleTab.GetTag(i);
        minValue = Math.Min(minValue, diff);
        maxValue = Math.Max(maxValue, diff);
        TriangleElement element = new TriangleElement(i, n1Pos, n2Pos, n3Pos, hlp1.DistanceTo(hlp2), hlp2.DistanceTo(hlp3), hlp3.DistanceTo(hlp1), diff);
        elements.Add(element);
      }
      double range = maxValue - minValue;
      if (range < 1e-8)
      {
        return false;
      }

      double limit = minValue + 0.1 * range - 1e-8;
      int count = elements.Count;
      int gap = count / 2;
      int j;
      while (gap > 0)
      {
        for (int i = gap; i < count; i++)
        {
          for (j = i - gap; j >= 0 && elements[j].P < elements[j + gap].P - 1e-6; j -= gap)
          {
            int other = j + gap;
            TriangleElement swap = elements[j];
            elements[j] = elements[other];
            elements[other] = swap;
          }
        }
        gap = gap / 2;
      }
      List<TriangleElement> remaining = new List<TriangleElement>(elements);
      foreach (TriangleElement element in elements)
      {
        foreach (TriangleElement other in remaining)
        {
          if (element.Equals(other) == false)
          {
            foreach (TriangleEdge edge in element.Edges)
            {
              foreach (TriangleEdge otherEdge in other.Edges)
              {
                if (edge.Node1 == otherEdge.Node2 && edge.Node2 == otherEdge.Node1)
                {
                  edge.NeighbourEdge = otherEdge;
                  otherEdge.NeighbourEdge = edge;
                }
              }
            }
          }
        }
        bool removed = remaining.Remove(element);
      }
      int refined = 0;
      foreach (TriangleElement element in elements)
      {
        if (element.P < limit)
        {
          break;
        }

        this.RefineLongestEdge(source, element);
        refined++;
        if (coordtab.CntNodes >= maxNodes)
        {
          break;
        }
      }
      if (refined < elements.Count)
      {
        for (int i = 0; i < elements.Count; i++)
        {
          int elementIndex = elements[i].Number;
          if (elementIndex > 0)
          {
            this.CopyElement(source, elementIndex);
          }
        }
      }
      return true;
    }



    /// <summary>
    /// Keeps the source nodes, sorts elements by h_ in descending order and bisects the longest
    /// edge of each in turn until the node budget is reached. The rest are copied unchanged. Unlike
    /// the tag-based variants it always produces a full net.
    /// </summary>
    private void RefineByEdgeLength(HeatConduction2D source, int maxNodes)
    {
      this.coordtab.Allocate(source.coordtab.CntNodes * 4);
      this.eleTab.Allocate(source.eleTab.CntElements * 4);
      this.boundaryTable.Allocate(source.boundaryTable.CntBlocks * 3);
      this.eleTab.CntElements = 0;
      this.coordtab.CntNodes = 0;
      this.boundaryTable.CntBlocks = 0;
      this.materialtab.Allocate(source.materialtab.CntMaterials);
      for (int i = 1; i <= source.materialtab.CntMaterials; i++)
      {
        this.materialtab.SetMaterial(i, source.materialtab.lamXX(i), source.materialtab.lamYY(i));
      }

      this.coordtab.CntNodes = source.CntNodes;
      for (int i = 1; i <= source.CntNodes; i++)
      {
        this.coordtab.SetNode(i, source.coordtab.GetX(i), source.coordtab.GetY(i));
      }

      List<TriangleElement> elements = new List<TriangleElement>();
      for (int i = 1; i <= source.eleTab.CntElements; i++)
      {
        int n1Pos = source.eleTab.GetNode1(i);
        int n2Pos = source.eleTab.GetNode2(i);
        int n3Pos = source.eleTab.GetNode3(i);
        FemVector hlp1 = source.coordtab.GetNodeVector(n1Pos);
        FemVector hlp2 = source.coordtab.GetNodeVector(n2Pos);
        FemVector hlp3 = source.coordtab.GetNodeVector(n3Pos);
        TriangleElement element = new TriangleElement(i, n1Pos, n2Pos, n3Pos, hlp1.DistanceTo(hlp2), hlp2.DistanceTo(hlp3), hlp3.DistanceTo(hlp1));
        elements.Add(element);
      }
      int count = elements.Count;
      int gap = count / 2;
      int j;
      while (gap > 0)
      {
        for (int i = gap; i < count; i++)
        {
          for (j = i - gap; j >= 0 && elements[j].h_ < elements[j + gap].h_ - 1e-6; j -= gap)
          {
            int other = j + gap;
            TriangleElement swap = elements[j];
            elements[j] = elements[other];
            elements[other] = swap;
          }
        }
        gap = gap / 2;
      }
      List<TriangleElement> remaining = new List<TriangleElement>(elements);
      foreach (TriangleElement element in elements)
      {
        foreach (TriangleElement other in remaining)
        {
          if (element.Equals(other) == false)
          {
            foreach (TriangleEdge edge in element.Edges)
            {
              foreach (TriangleEdge otherEdge in other.Edges)
              {
                if (edge.Node1 == otherEdge.Node2 && edge.Node2 == otherEdge.Node1)
                {
                  edge.NeighbourEdge = otherEdge;
                  otherEdge.NeighbourEdge = edge;
                }
              }
            }
          }
        }
        bool removed = remaining.Remove(element);
      }
      int refined = 0;
      foreach (TriangleElement element in elements)
      {
        this.RefineLongestEdge(source, element);
        refined++;
        if (coordtab.CntNodes >= maxNodes)
        {
          break;
        }
      }
      if (refined < elements.Count)
      {
        for (int i = 0; i < elements.Count; i++)
        {
          int elementIndex = elements[i].Number;
          if (elementIndex > 0)
          {
            this.CopyElement(source, elementIndex);
          }
        }
      }
    }
    #endregion

    #region HilfsProzeduren
    /// <summary>
    /// Forces a full collection, runs pending finalizers and collects again, so objects freed by
    /// finalizers are reclaimed too. When total memory changed, the new total is sent with an
    /// OnCalculate message.
    /// </summary>
    private void CollectGarbage()
    {
      long before = GC.GetTotalMemory(true);
      GC.Collect();
      GC.WaitForPendingFinalizers();
      GC.Collect();
      long after = GC.GetTotalMemory(true);
      if (before != after)
      {
        this.RaiseOnCalculate(GI.L(3926), after);
      }
    }
    #endregion


    /// <summary>
    /// Last exception stored by a public method. Methods that fail this way report it through their
    /// return value (false, null or an empty list) instead of throwing.
    /// </summary>
    public Exception Exception
    {
      get
      {
        return this.excepion;
      }
    }

  }
}
