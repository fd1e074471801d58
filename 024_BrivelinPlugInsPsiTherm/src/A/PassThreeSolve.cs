/*
 * Builds a rectilinear finite-volume grid from the corner points of material polygons and turns it
 * into a configured 2D heat solver. Generate must run first: it collects point coordinates into a
 * shared FullGrid, gives each material a PartialGrid that points at the same line objects, sorts
 * both, then derives plane positions from per-gap division counts. CreateFVMSolver then pads those
 * planes, registers materials and cells, and assigns boundary conditions to boundary cells crossed
 * by boundary lines. GridLineObject instances are shared between the full grid and every partial
 * grid, so Index and division data set on one are seen by all.
 */
namespace A {
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm;
using Brivelin.PlugIns.PsiTherm.Elements;
using DraraLio;
using DraraLio.FVM;

using Euklid = Brivelin.CyMath.Geo2D;
using ResourceHelper = Brivelin.PlugIns.PsiTherm.ResourceHelper;


//////////////////////////////
// Grid helper
//
abstract class Grid {
	/// <summary>
	/// Despite the name, FullGrid fills this list with x coordinates of points, and the 'x'
	/// direction reads from it.
	/// </summary>
	protected List<GridLineObject> HorizontalLines = new List<GridLineObject>();
	protected List<GridLineObject> VerticalLines = new List<GridLineObject>();

  public Grid() {
  }
	
	public void Clear() {
		HorizontalLines.Clear();
		VerticalLines.Clear();
	}
	
  // returns array of planes in separation order positive directed towards greater values 
  public virtual double[] GetPlaneValues(char direction, int start, int end) {
    return null;
  }

  /// <summary>
  /// Builds plane coordinates for the gaps between lines start and end: each gap contributes
  /// AmountOfDivisions planes and line end adds the closing one, so the result holds the sum of
  /// divisions plus one. Example with uniform spacing: lines at 0 and 0.1 with 2 divisions and
  /// SpacingValue 0.05 give [0, 0.05, 0.1]. Lines must already be sorted and have divisions
  /// calculated.
  /// </summary>
  protected static double[] GetPlaneValues(int start, int end, List<GridLineObject> GridLines) {
    int nPlanes = 0;
    int i;
    for (i=start; i<end; i++) {
      nPlanes += GridLines[i].AmountOfDivisions;
    }
    
    // No divisions in range, including an empty or single-line list, yields a one-element array
    // holding 0.
    if (nPlanes < 1) {
      return new double[1];
    }

    double[] result = new double[nPlanes+1];

    int n0 = 0;
    for (i=start; i<end; i++) {
      GridLineObject gl1 = GridLines[i];
      GridLineObject gl2 = GridLines[i+1];
      if (gl1.HasGradientSpacing && !gl2.HasGradientSpacing) {
        double pdif = gl2.Value-gl1.Value;
        double spacing = gl1.MinimumSpacing;
        // n3 becomes the triangular number of n2, so the step change dif is spread over the graded
        // steps; steps start at MinimumSpacing and change by -dif each time, an arithmetic
        // sequence.
        int n2 = gl1.AmountOfDivisions-2;
        int n3 = 0;
        for (int j=1; j<=n2; j++) {
          n3 += j;
        }
        double dif = (n2*gl1.MinimumSpacing-(pdif-gl1.MinimumSpacing-gl1.MaximumSpacing))/n3;
        double nextValue = gl1.MinimumSpacing;
        double val = gl1.Value;
        for (int k=0; k<gl1.AmountOfDivisions; k++) {
          result[n0] = val;
          val += nextValue;
          nextValue -= dif;
          n0++;
        }
      } else if (!gl1.HasGradientSpacing && gl2.HasGradientSpacing) {
        double pdif = gl2.Value-gl1.Value;
        double spacing = gl1.MinimumSpacing;
        int n2 = gl1.AmountOfDivisions-2;
        int n3 = 0;
        for (int l=1; l<=n2; l++) {
          n3 += l;
        }
        double dif = (n2*gl1.MinimumSpacing-(pdif-gl1.MinimumSpacing-gl1.MaximumSpacing))/n3;
        double nextValue = gl1.MinimumSpacing;
        // Mirrors the branch above but fills backwards from gl2's value, so the smallest step sits
        // next to the line that has gradient spacing.
        double val = gl2.Value;
        // n0 is advanced past this gap first, so the next gap starts writing after it.
        n0 += gl1.AmountOfDivisions;
        int n4 = n0;
        for (int m=0; m<gl1.AmountOfDivisions; m++) {
          result[n4] = val;
          val -= nextValue;
          nextValue -= dif;
          n4--;
        }
      } else {
        for (int n=0; n<gl1.AmountOfDivisions; n++) {
          result[n0] = gl1.Value + n * gl1.SpacingValue;
          n0++;
        }
      }
    }

    // The closing plane is always the exact value of the last line, not an accumulated sum.
    GridLineObject last = GridLines[end];
    result[n0] = last.Value;

    return result;
  }


  /// <summary>
  /// Wraps each plane value in a Plane whose normal is the unit axis of the given direction.
  /// </summary>
  public Plane[] GetPlanes(char direction, int start, int end) {
		double[] values = GetPlaneValues(direction, start, end);
		if (values != null) {
			Plane[] planes = new Plane[values.Length];
			switch (direction) {
			case 'x':
			case 'X':
				Vector3 xUnity = new Vector3(1.0, 0, 0);
				for (int i=0; i<planes.Length; i++) {
					planes[i] = new Plane(xUnity, values[i]);					
				}
				return planes;
			case 'y':
			case 'Y':
				Vector3 yUnity = new Vector3(0, 1.0, 0);
				for (int i=0; i<planes.Length; i++) {
					planes[i] = new Plane(yUnity, values[i]);					
				}
				return planes;
			case 'z':
			case 'Z':
				Vector3 zUnity = new Vector3(0, 0, 1.0);
				for (int i=0; i<planes.Length; i++) {
					planes[i] = new Plane(zUnity, values[i]);					
				}
				return planes;
			}
		}

		// Reached when the values are null or the direction is not x, y or z; the caller gets a
		// single default element instead of null.
		return new Plane[1];
  }
}



//////////////////////////////
// FullGrid
class FullGrid : Grid {
	/// <summary>
	/// Filled only by CalculateDivisions; null until it has run.
	/// </summary>
	private double[] HorizontalPlaneValues;
	private double[] VerticalPlaneValues;

  public FullGrid() {
  }
	
	public double[] HorizontalPlanes {
		get { 
			return HorizontalPlaneValues;
		}
	}
	
	public double[] VerticalPlanes {
		get { 
			return VerticalPlaneValues;
		}
	}

  public GridLineObject AddHorizontalGridLine(double value) {
		return AddGridLine(value, HorizontalLines);
	}	
	
  public GridLineObject AddVerticalGridLine(double value) {
		return AddGridLine(value, VerticalLines);
	}	
	
  public GridLineObject AddHorizontalGridLine(double value, double eps) {
		return AddGridLine(value, HorizontalLines, eps);
	}

  public GridLineObject AddVerticalGridLine(double value, double eps) {
		return AddGridLine(value, VerticalLines, eps);
	}

	/// <summary>
	/// Returns the first existing line within GridLinesRange of the value, so nearby coordinates
	/// merge into one line; only otherwise is a new line appended.
	/// </summary>
	private static GridLineObject AddGridLine(double value, List<GridLineObject> lines) {
		foreach (GridLineObject l in lines) {
			if (Math.Abs(l.Value-value) < GridCollectorBase.GridLinesRange) {
				return l;
			}
		}

    GridLineObject newl = new GridLineObject(value);
    lines.Add(newl);
    return newl;
  }

	/// <summary>
	/// Same merge rule with a caller-chosen tolerance; Generate uses 1e-5.
	/// </summary>
	private static GridLineObject AddGridLine(double value, List<GridLineObject> lines, double eps) {
		foreach (GridLineObject l in lines) {
			if (Math.Abs(l.Value-value) < eps) {
				return l;
			}
		}

    GridLineObject newl = new GridLineObject(value);
    lines.Add(newl);
    return newl;
  }

	/// <summary>
	/// Marks a line for gradient spacing only if it has flags and every flag is true. It then drops
	/// the flag list, so no flags can be added afterwards.
	/// </summary>
	private static void FinishGridLine(List<GridLineObject> lines) {
		foreach (GridLineObject l in lines) {
			l.HasGradientSpacing = false;
      if (l.ChildObjectList.Count > 0) {
        int i=0;
        int j=0;
        foreach (bool b in l.ChildObjectList) {
          if (b) {
            i++;
          }
          j++;
        }
        // test if all objects overlap this grid  => set grid spacing gradient
        l.HasGradientSpacing = (l.ChildObjectList.Count == i);
      }
				
      l.ChildObjectList.Clear();
			l.ChildObjectList = null;
		}
	}

  public void FinishGridLines() {
    FinishGridLine(HorizontalLines);
    FinishGridLine(VerticalLines);
  }
	
	/// <summary>
	/// Shell sort by Value, ascending, with halving gaps. The renumbering that follows makes Index
	/// the sorted position, which PartialGrid sorting and plane-start lookup rely on.
	/// </summary>
	private static void Sort(List<GridLineObject> lines) {
		int count = lines.Count;
		for (int gap=count/2; gap > 0; gap /= 2) {
			for (int i=gap; i < count; i++)	{
				for (int j=i-gap; j >= 0; j -= gap) {
					if (lines[j].Value <= lines[j+gap].Value) {
						break;
					}
							
					GridLineObject swap = lines[j];
					lines[j] = lines[j+gap];
					lines[j+gap] = swap;
				}
			}
		}
		
    // Linenummerierung neu
		for (int k=0; k<count; k++) {
			lines[k].Index = k;
		}
	}

	public void Sort() {
    Sort(HorizontalLines);
    Sort(VerticalLines);
  }
	
  /// <summary>
  /// Picks a division count for each gap so the spacing stays near the limit. Example: gap 0.23 and
  /// limit 0.05 give floor 4 and spacing 0.0575; that exceeds 1.01 times the limit, so 5 divisions
  /// of 0.046 are used. A gap touching a gradient line uses the mean of both limits and stores them
  /// on the left line.
  /// </summary>
  private static void CalculateDivisions(double maximalSpacing, double minimalSpacing, List<GridLineObject> lines) {
    int count = lines.Count;
    for (int i=0; i<count-1; i++) {
      GridLineObject l = lines[i];
      GridLineObject r = lines[i+1];
      double dif = (r.Value-l.Value);
      double localMax = maximalSpacing;
      if (l.HasGradientSpacing || r.HasGradientSpacing) {
        localMax = (maximalSpacing+minimalSpacing) / 2;
        l.MinimumSpacing = minimalSpacing;
        l.MaximumSpacing = maximalSpacing;
      }
      // Count is at least one, so even a gap narrower than the limit gets one division.
      int count2 = (int)(dif/localMax);
      if (count2 < 1) {
        count2 = 1;
      }
			double newSpacing = dif/count2;
			if (newSpacing > 1.01*localMax) {
				count2++;
				newSpacing = dif/count2;
			}
      l.AmountOfDivisions = count2;
      l.SpacingValue = newSpacing;
    }
  }

	public void CalculateDivisions(double maximalSpacing, double minimalSpacing) {
    CalculateDivisions(maximalSpacing, minimalSpacing, HorizontalLines);
    CalculateDivisions(maximalSpacing, minimalSpacing, VerticalLines);
    HorizontalPlaneValues = GetPlaneValues(0, HorizontalLines.Count-1, HorizontalLines);
    VerticalPlaneValues = GetPlaneValues(0, VerticalLines.Count-1, VerticalLines);
	}

  /// <summary>
  /// Only x and y are served; any other direction returns null, which GetPlanes turns into a
  /// one-element array.
  /// </summary>
  public override double[] GetPlaneValues(char direction, int start, int end) {
    switch (direction) {
    case 'x':
    case 'X':
      return GetPlaneValues(start, end, HorizontalLines);
    case 'y':
    case 'Y':
      return GetPlaneValues(start, end, VerticalLines);
    }
    return null;
  }

  public List<GridLineObject> HorizontalLinesList {
    get {
      return HorizontalLines;
    }
  }

  public List<GridLineObject> VerticalLinesList {
    get {
      return VerticalLines;
    }
  }
}


//////////////////////////////
// PartialGrid
class PartialGrid : Grid {
	/// <summary>
	/// Line objects are taken from this grid and its division data, so it must be sorted and
	/// divided before plane values are asked for.
	/// </summary>
	private FullGrid SourceGrid;
	public int IndexHorizontalStart = -1;
	public int IndexVerticalStart = -1;

  public PartialGrid(FullGrid fg) {
		SourceGrid = fg;
	}
 
  public void AddHorizontalGridLine(GridLineObject line) {
    AddGridLine(line, HorizontalLines);
  }

  public void AddVerticalGridLine(GridLineObject line) {
    AddGridLine(line, VerticalLines);
  }

  /// <summary>
  /// Contains compares by reference here, so the same shared line object is stored once even when
  /// several points hit it.
  /// </summary>
  private static void AddGridLine(GridLineObject line, List<GridLineObject> lines) {
		if (!lines.Contains(line)) {
			lines.Add(line);
		}
  }

  /// <summary>
  /// Sorts by the Index assigned in FullGrid.Sort, so the full grid must be sorted first; before
  /// that every Index is -1.
  /// </summary>
  private static void Sort(List<GridLineObject> lines) {
    int count = lines.Count;
    for (int gap=count/2; gap > 0; gap /= 2) {
      for (int i=gap; i < count; i++) {
        for (int j=i-gap; j >= 0; j -= gap) {
          if (lines[j].Index <= lines[j+gap].Index) {
            break;
          }
          GridLineObject swap = lines[j];
          lines[j] = lines[j+gap];
          lines[j+gap] = swap;
        }
      }
    }
  }
	
	public void Sort() {
		Sort(HorizontalLines);
		Sort(VerticalLines);
	}

  /// <summary>
  /// After sorting, this is the first line's full-grid index, or -1 for an empty list.
  /// </summary>
  private int GetStart(List<GridLineObject> lines) {
    if (lines.Count > 0) {
      return lines[0].Index;
    }
    return -1;		
	}
	
  private int GetEnd(List<GridLineObject> lines) {
    if (lines.Count > 0) {
      return lines[lines.Count-1].Index;
    }
    return -1;
  }
	
	public int IndexStartHorizontal {
		get {
			return GetStart(HorizontalLines);
		}
	}
	
	public int IndexEndHorizontal {
		get {
			return GetEnd(HorizontalLines);
		}
  }

	public int IndexStartVertical {
		get {
			return GetStart(VerticalLines);
		}
	}
	
	public int IndexEndVertical {
		get {
			return GetEnd(VerticalLines);
		}
  }
 
  public Plane GetHorizontalPlane(double value) {
    return new Plane(new Vector3(0.0, 0.0, 1.0), value);
  }

  public Plane GetVerticalHeightPlane(double value) {
    return new Plane(new Vector3(0.0, 1.0, 0.0), value);
  }

  public Plane GetVerticalWidthPlane(double value) {
    return new Plane(new Vector3(1.0, 0.0, 0.0), value);
  }
 
  /// <summary>
  /// Reads from the source grid's VerticalLinesList, which holds y coordinates.
  /// </summary>
  public GridLineObject GetVerticalWidthGridLine(int index) {
    return SourceGrid.VerticalLinesList[index];
	}
	
  public GridLineObject GetVerticalHeightGridLine(int index) {
    return SourceGrid.HorizontalLinesList[index];
	}

  // returns position index
  private static int GetPlaneValuesStart(int AddIndex, List<GridLineObject> lines) {
    int last = 0;
    for (int i=0; i<AddIndex; i++) {
      last += lines[i].AmountOfDivisions;
    }
    return last;
  }

  /// <summary>
  /// Besides returning values, records the start offset in IndexHorizontalStart or
  /// IndexVerticalStart as a side effect.
  /// </summary>
  public override double[] GetPlaneValues(char direction, int start, int end) {
    switch (direction) {
    case 'x':
    case 'X':
      IndexHorizontalStart = GetPlaneValuesStart(IndexStartHorizontal, SourceGrid.HorizontalLinesList);
      return GetPlaneValues(start, end, SourceGrid.HorizontalLinesList);
    case 'y':
    case 'Y':
      IndexVerticalStart = GetPlaneValuesStart(IndexStartVertical, SourceGrid.VerticalLinesList);
      return GetPlaneValues(start, end, SourceGrid.VerticalLinesList);
    }
    return null;
  }
 
}

/// <summary>
/// Integer cell coordinates; CreateFVMSolver shifts both by 2 when it sets solver cells.
/// </summary>
class CellPair {
	public int I;
	public int J;
	
	public CellPair(int i, int j) {
		I = i;
		J = j;
	}
}

class GridLineObject {
	public double Value;
	public Plane GridPlane;
	public int AmountOfDivisions;
	public double SpacingValue;
	public bool HasGradientSpacing;
	public double MinimumSpacing;
	public double MaximumSpacing;
	public int Index = -1;
	/// <summary>
	/// Per-point flags that FinishGridLine reads to decide on gradient spacing; set to null after
	/// that.
	/// </summary>
	public List<bool> ChildObjectList = new List<bool>();

	public GridLineObject(double value) {
		Value = value;
	}
}

/////////////////////////////
// Collect data in Grid
class GridCollectorBase : ConductionTask {
	
  /// <summary>
  /// Default merge tolerance for grid lines and the lower bound for MaximalSpacing in Generate.
  /// </summary>
  public const double GridLinesRange = 0.001;

  private DoWorkEventArgs eventArgs;
  private double MaximalSpacing = 0.05;
  private double MinimalSpacing = 0.05;
	
	/// <summary>
	/// Shared full grid; Generate rebuilds it and CreateFVMSolver reads its plane arrays.
	/// </summary>
	private FullGrid RaumGrid = new FullGrid();
		
  public GridCollectorBase(PsiDetailElement el, IView view, DoWorkEventArgs e): base(el) {
    ActView = view;
    eventArgs = e;
  }

  internal DoWorkEventArgs WorkEventArgs {
    get {
      return eventArgs;
    }
  }

  public override HeatConduction2D CreateSolver2D2Mats(SolverValue side) {
    throw new Exception(ProgID.L(32747));
  }

  public override HeatConduction2D CreateSolver2D2Mats(SolverValue side, bool checkOnly, out List<MeshEdge> errMsgs) {
    throw new Exception(ProgID.L(32747));
  }

  /// <summary>
  /// Relies on Generate having filled the plane arrays; otherwise the null arrays throw and the
  /// catch returns null. Any failure during setup also yields null rather than an exception.
  /// </summary>
  public override IFvmHeat2D CreateFVMSolver(SolverValue side) {
    try {
      IFvmHeat2D solver = FvmHeat.CreateHeatSolver2D();
      
      // Two extra slots pad the grid with one cell of MaximalSpacing on each side. Example: planes
      // [0, 0.05, 0.1] with spacing 0.05 become [-0.05, 0, 0.05, 0.1, 0.15].
      double[] planePositions = new double[RaumGrid.HorizontalPlanes.Length+2];
      double[] verticalPlanePositions = new double[RaumGrid.VerticalPlanes.Length+2];
      
      int HorCount = RaumGrid.HorizontalPlanes.Length;
      planePositions[0] = RaumGrid.HorizontalPlanes[0]-MaximalSpacing;
      for (int i=0; i<HorCount; i++) {
        planePositions[i+1] = RaumGrid.HorizontalPlanes[i];
      }
      planePositions[HorCount+1] = planePositions[HorCount]+MaximalSpacing;
      
      int VertCount = RaumGrid.VerticalPlanes.Length;
      verticalPlanePositions[0] = RaumGrid.VerticalPlanes[0]-MaximalSpacing;
      for (int i=0; i<VertCount; i++) {
        verticalPlanePositions[i+1] = RaumGrid.VerticalPlanes[i];
      }
      verticalPlanePositions[VertCount+1] = verticalPlanePositions[VertCount]+MaximalSpacing;
      
      solver.Step002_SetGrid(planePositions, verticalPlanePositions);
      
			foreach (MaterialInfoStore t in MaterialInfos) {
				// Material erzeugen und zuordnen Achtuung im Index wird verschoben      
        
				IFvmMaterial FvmMat = FvmHeat.CreateMaterial();

				if (!t.MaterialInfo.IsOrthotropic) {
					// Isotropic materials use one conductivity for both axes; orthotropic ones
					// take separate x and y values.
					FvmMat.LambdaX = FvmMat.LambdaY = t.MaterialInfo.LambdaMaterial;
				} else {
					FvmMat.LambdaX = t.MaterialInfo.Lambda;
					FvmMat.LambdaY = t.MaterialInfo.LambdaY;
				}
					  
        FvmMat.FillColor = ((Brivelin.CyGUI.Drawing.FillProperties)((IMaterialInfo)t.MaterialInfo.Material).FillStyleSchematicRep).FillColor;
        // The solver returns the index used when setting cells, so it is stored rather than
        // assumed.
        int matIndex = solver.Step001_AddMaterial(FvmMat);
        
        foreach (CellPair cp in t.CellList) {
          solver.Step003_SetCell(cp.I+2, cp.J+2, matIndex);
        }
			}
      
      // use common tangential and normal unit vector for lines 
      List<BoundaryLine> currLines = null;
      // The boundary line set depends on the solved side; these BoundaryLine lists are distinct
      // from the grid's own line lists.
      if (side == SolverValue.FValue) {
        currLines = VerticalLines;
      } else {
        currLines = HorizontalLines;
      }
      foreach (BoundaryLine neLine in currLines) {
        neLine.BC_CellPairList.Clear();
        // The line direction p2 - p1 gives the boundary its tangential and normal orientation.
        Vector2 richt = neLine.myLine.p2-neLine.myLine.p1;
        IFvmBoundary bc = FvmHeat.CreateBoundary(richt.x, richt.y);
        int propertySet = neLine.ToolIf;
        switch (propertySet) {
        case 1: 
          // Convection
          bc.SetAsRobin(neLine.MyAlpha, 0.0);
          break;
        case 3:
          // Film
          double denominator = 0.0;
          // Alphas at or below 1e-7 in magnitude pass 0 instead of dividing by a near-zero value.
          if (Math.Abs(neLine.MyAlpha) > 1e-7) {
            denominator = 1.0/neLine.MyAlpha;
          }
          bc.SetAsRobin(neLine.Thicknesss, denominator);
          break;
        default:
          // Adiabat
          bc.SetAsAdiabat();
          break;
        }
        // The returned index is kept on the line so matching boundary cells can refer to it below.
        neLine.BC_Index = solver.Step004_AddBoundary(bc);
      }      
      
      // An extra adiabatic condition is registered for use on boundary cells.
      IFvmBoundary bCAdiabat = FvmHeat.CreateBoundary(1,0);
      bCAdiabat.SetAsAdiabat();
      int BCA_Index = solver.Step004_AddBoundary(bCAdiabat);
      
      List<DraraLio.FVM.Topology.IFvmBCCellPair> BoundaryCells = solver.GetBoundaryCells();
      Vector2[] BCCoords = new Vector2[]{new Vector2(), new Vector2(), new Vector2(), new Vector2()};
      foreach (DraraLio.FVM.Topology.IFvmBCCellPair aBoundCell in BoundaryCells) {
        // GetCoords gives two diagonal corners in slots 0 and 2; slots 1 and 3 are filled so the
        // four points go around the rectangle in order for edge tests.
        aBoundCell.GetCoords(solver, out BCCoords[0].x, out BCCoords[0].y, out BCCoords[2].x, out BCCoords[2].y);
        BCCoords[1].x = BCCoords[2].x;
        BCCoords[1].y =  BCCoords[0].y;
        BCCoords[3].x = BCCoords[0].x;
        BCCoords[3].y = BCCoords[2].y;
        // Every boundary line crossing the cell sets its index, so when several cross, the last
        // line in the list is set last.
        foreach (BoundaryLine neLine in currLines) {
          if (NEPointIntersection(neLine.myLine, BCCoords)) {
            solver.Step005_SetBoundaryCell(aBoundCell.BCCell.I, aBoundCell.BCCell.J, neLine.BC_Index);
          }
        }
      }
      
      // A second pass calls the setter with the adiabatic index for every boundary cell.
      foreach (DraraLio.FVM.Topology.IFvmBCCellPair aBoundCell in BoundaryCells) {
        solver.Step005_SetBoundaryCell(aBoundCell.BCCell.I, aBoundCell.BCCell.J, BCA_Index);
      }
      
      return solver;
    } catch {
      return null;
    }
  }

  /// <summary>
  /// Returns the parameter of p along a to b, using whichever component of the direction is larger.
  /// Example: a (0,0), b (2,1), p (1,0.5) gives 0.5 from x. A zero-length segment gives 0.
  /// </summary>
  private double Intersection(Brivelin.CyMath.Vector2 p, Brivelin.CyMath.Vector2 a, Brivelin.CyMath.Vector2 b) {
    double dif=0;
    Brivelin.CyMath.Vector2 rn = new Brivelin.CyMath.Vector2(b.x-a.x, b.y-a.y);
    if (Math.Abs(rn.x) > 1e-99) {
      dif = (p.x-a.x)/rn.x;
    }
    if (Math.Abs(rn.x) < Math.Abs(rn.y)) {
      dif = (p.y-a.y)/rn.y;
    }
    return dif;
  }

  // test if NELine myLine intersects the Rectangel defined by 
  // two diagonal points in BCCoords
  private bool NEPointIntersection(Brivelin.CyMath.Geo2D.Line2 myline, Brivelin.CyMath.Vector2[] BCCoords) {
		// Quick rejection: the segment lies fully left, below, right or above the rectangle, with
		// 1e-5 slack.
		if (myline.p1.x < BCCoords[0].x-1e-5) {
		  if (myline.p2.x < BCCoords[0].x-1e-5) {
				return false;
			}
		}
    if (myline.p1.y < BCCoords[0].y-1e-5 && myline.p2.y < BCCoords[0].y-1e-5) {
      return false;
    }
		if (myline.p1.x > BCCoords[2].x+1e-5 && myline.p2.x > BCCoords[2].x+1e-5) {
			return false;
		}
    if (myline.p1.y > BCCoords[2].y+1e-5 && myline.p2.y > BCCoords[2].y+1e-5) {
      return false;
    }

		// ab hier kann Intersection stattfinden
		// test nach allen Seiten einzeln
		const double eps = 0.00001;
		const double epsr = 1.0-eps;

    // Tests the segment against edges 0-1, 1-2, 2-3 and 3-0. A hit counts only when it is strictly
    // inside both segments, so touching at endpoints or corners does not count. A line lying
    // wholly inside a cell without crossing an edge returns false.
    for (int p=0; p<4; p++) {
      int q = (p+1)%4;
      Brivelin.CyMath.Vector2 inter = Brivelin.CyMath.Vector2.InterSectionTwoRays(myline.p1, myline.p2, BCCoords[p], BCCoords[q]);
      if (inter != null) {
        double t1 = Intersection(inter, myline.p1, myline.p2);
        double t2 = Intersection(inter, BCCoords[p], BCCoords[q]);
        if (t1 > eps && t1 < epsr && t2 > eps && t2 < epsr) {
          return true;
        }
      }
    }
    return false;
  }
 
  /// <summary>
  /// Rebuilds the grid from scratch; CreateFVMSolver depends on it. Returns false on an exception
  /// or on too many cells.
  /// </summary>
  public override bool Generate() {
    try {
			// Spacing never falls below the merge tolerance, so divisions stay coarser than the
			// distance at which lines merge.
			MaximalSpacing = Math.Max(GridLinesRange, This.PsiProps.CalcMaxFiniteElementSize);
			MinimalSpacing = 0.01;

			bool couldChoose = false;
	
			RaumGrid.Clear();
			
				// create all fine positions
			foreach (MaterialInfoStore t in MaterialInfos) {
				PartialGrid gc = new PartialGrid(RaumGrid);
				t.GC = gc;
				bool first = false;
				// Point x values go to the horizontal list and y values to the vertical list.
				// Since couldChoose is false, no flags are added, so gradient spacing is never
				// enabled through this path.
				foreach (var poly in t.OP) {
					foreach (Euklid.Poly2 ct in poly.Contours) {
						foreach (Vector2 p in ct.Points) {
							GridLineObject nv = RaumGrid.AddHorizontalGridLine(p.x, 1e-5);
							GridLineObject nh = RaumGrid.AddVerticalGridLine(p.y, 1e-5);

							if (couldChoose) {
                nv.ChildObjectList.Add(first);
                nh.ChildObjectList.Add(first);
							}

              gc.AddHorizontalGridLine(nv);
              gc.AddVerticalGridLine(nh);
            }
          }
				}
			}
			// Full grid first: it assigns the Index values that each partial grid sorts by.
			RaumGrid.Sort();
			foreach (MaterialInfoStore t in MaterialInfos) {
				t.GC.Sort();
			}

			RaumGrid.CalculateDivisions(MaximalSpacing, MinimalSpacing);
			
      // The plane counts are multiplied as an estimate of cell count; above five million the grid
      // is cleared and generation stops.
      if ((RaumGrid.HorizontalPlanes.Length)*(RaumGrid.VerticalPlanes.Length) > 5000*1000) {
				MessageBox.Show(ResourceHelper.GetString("MessTooManySolverCells"), "", MessageBoxButtons.OK, MessageBoxIcon.Information);
				RaumGrid.Clear();
        return false;
      }
		
      WriteMessage(ProgID.L(32824));
      WriteMessage("GlobalMethVoll", "MStartAnalyse");
      WriteMessage(ProgID.L(32824));

			int globalPos = 0;
			// Each material finds its cells on the finished grid; the summed count is reported as
			// the total.
			foreach (MaterialInfoStore t in MaterialInfos) {
				t.FindCells();
				globalPos += t.CellList.Count;
			}
      WriteMessage(ProgID.L(32824));
			ProgUtil("", "Tot", "" + globalPos);
      WriteMessage("");
      WriteMessage("GZ1StartZAnalyse", "TAnalyse");
      WriteMessage("");
      return true;
    } catch (Exception ex) {
			WriteMessage(ex.Message);
			return false;
		}
	}
	
	internal void WriteMessage(string msg) {
		base.WriteLine(ProgID.L(33160), msg);
	}

	/// <summary>
	/// Only msg2 is looked up in the resources and written; msg1 does not affect the output.
	/// </summary>
	internal void WriteMessage(string msg1, string msg2) {
    string m2 = ResourceHelper.GetString(msg2);
		base.WriteLine(ProgID.L(33160), m2);
	}

	/// <summary>
	/// Appends post to the resource text for msg; pre does not affect the output.
	/// </summary>
	internal void ProgUtil(string pre, string msg, string post) {
    string m2 = ResourceHelper.GetString(msg) + post;
    base.WriteLine(ProgID.L(33160), m2);
  }
}
}
