/*
 * Geometry and collection helpers for a detail element: they relate lines and polygons to the
 * element's boundary contours, sort a foil's objects into area, boundary, module and U-value
 * lists, and drive meshing and solver creation. FindSnapLine, FindContourPoint, IsPointOnBorder
 * and ClipLineToBorder all walk the same nested structure: each Poly2Ex in the boundary contour,
 * each of its contours, and each edge from point i to point (i+1) mod count, so the closing edge
 * is included. ClipPolygonToBorder builds on ClipLineToBorder edge by edge and reads its integer
 * state code. ConvertModuleSymbols turns the V2D content of module symbols into real module and
 * boundary objects placed with each symbol's transformation. The mesh methods run PrepareFemInput
 * before Mesh, and CreateFvmHeat2D both returns the solver and stores it in FvmHeat2D.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.V2D;
using DraraLio.FVM;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
  public partial class PsiDetailElement
  {
    /// <summary>
    /// Returns the boundary edge that lies on the segment p1-p2, or null when self is null or no
    /// edge matches. An edge matches if it is parallel to p1-p2 and overlaps it within the given
    /// tolerances. When several edges match, the one whose length is closest to |p1-p2| wins; for
    /// example, with |p1-p2| = 2 and candidates of length 1.5 and 2.1, the 2.1 edge is chosen
    /// (difference 0.1 versus 0.5).
    /// </summary>
    internal static Brivelin.CyMath.Geo2D.Line2 FindSnapLine(PsiDetailElement self,
                                                  Brivelin.CyMath.Vector2 p1, Brivelin.CyMath.Vector2 p2)
    {
      Brivelin.CyMath.Geo2D.Line2 SnapLine = null;
      if (self != null)
      {
        Vector2 Normal = Vector2.Normalize(p2 - p1);
        List<Line2> LLines = new List<Line2>();
        foreach (Poly2Ex pl in self.BoundContur)
        {
          int ContourCnt = -1;
          foreach (Poly2 pCont in pl.Contours)
          {
            ContourCnt++;
            for (int i = 0; i < pCont.Points.Count; i++)
            {
              int j = (i + 1) % pCont.Points.Count;
              Vector2 a = new Vector2(pCont.Points[i]);
              Vector2 b = new Vector2(pCont.Points[j]);
              Vector2 Dir = Vector2.Normalize(b - a);
              // Parallel in either direction: |dot| of two unit vectors is 1 when they point the
              // same way or opposite ways, so reversed edges also pass.
              if (Math.Abs(Math.Abs(Normal.DotProduct(Dir)) - 1) < 1e-5)
              {
                if (Vector2.OverlapingTwoLines(p1, p2, a, b, 0.01, 1e-4))
                {
                  // Hole edges are stored reversed, so every returned line follows the same
                  // orientation convention as the outer contour.
                  if (pl.ContourIsHole(ContourCnt))
                    LLines.Add(new Line2(b, a));
                  else
                    LLines.Add(new Line2(a, b));
                }
              }
            }
          }
        }
        if (LLines.Count == 1)
          return LLines[0];
        else if (LLines.Count > 1)
        {
          double d1 = p1.GetDistanceTo(p2);
          double MinLaenge = 1e99;
          foreach (Line2 l in LLines)
          {
            // Ties keep the first edge found, because only a strictly smaller difference replaces
            // the current choice.
            double len = Math.Abs(d1 - l.Length);
            if (len < MinLaenge)
            {
              MinLaenge = len;
              SnapLine = l;
            }
          }
          return SnapLine;
        }
        else
          return null;
      }
      else
        return SnapLine;
    }

    /// <summary>
    /// Returns the first contour vertex closer than maxDist to p, in contour order, not the nearest
    /// one; returns null if none is that close.
    /// </summary>
    Vector2 FindContourPoint(Vector2 p, double maxDist)
    {
      foreach (Poly2Ex pl in boundContur)
        foreach (Poly2 pCont in pl.Contours)
          foreach (Vector2 pnt in pCont.Points)
            if (pnt.GetDistanceTo(p) < maxDist)
              return pnt;
      return null;
    }

    /// <summary>
    /// True if pt lies on any contour edge, including the edge that closes each contour; the
    /// on-segment test is delegated to OnLineSegment.
    /// </summary>
    public bool IsPointOnBorder(Vector2 pt)
    {
      foreach (Poly2Ex pl in boundContur)
        foreach (Poly2 pCont in pl.Contours)
          for (int i = 0; i < pCont.Points.Count; i++)
          {
            int j = (i + 1) % pCont.Points.Count;
            if (pt.OnLineSegment(pCont.Points[i], pCont.Points[j]))
              return true;
          }
      return false;
    }
    /// <summary>
    /// Returns the pieces of pLine that run along the boundary edges. state is 2 when the line is
    /// too short or no piece is found. It is 0 when both endpoints are outside and exactly two edge
    /// crossings exist; the result list is then empty. It is 1 when pieces are returned.
    /// </summary>
    List<Line2> ClipLineToBorder(Line2 pLine,
                   double tolerance,
                   out int state)
    {
      int area_Count = 0;
      state = 0;
      bool p1InArea = false;
      bool p2InArea = false;
      double Laenge = pLine.p1.GetDistanceTo(pLine.p2);
      // Lines shorter than 2.1 times the tolerance are rejected. For example, with tolerance 0.5,
      // a line of length 1 fails because 1 < 1.05.
      if (Laenge < 2.1 * tolerance)
      {
        state = 2;
        return new List<Line2>();
      }

      // An endpoint counts as inside if it is inside any single contour, holes included, since
      // contours are tested one by one.
      foreach (Poly2Ex pl in boundContur)
        foreach (Poly2 ark in pl.Contours)
        {
          if (ark.IsPointInside(pLine.p1, false, false))
            p1InArea = true;
          if (ark.IsPointInside(pLine.p2, false, false))
            p2InArea = true;
        }

      List<Vector2> InterSectionPoints = new List<Vector2>();
      foreach (Poly2Ex pl in boundContur)
        foreach (Poly2 pCont in pl.Contours)
        {
          area_Count = pCont.Points.Count;
          for (int i = 0; i < area_Count;  i++ )
          {
            int j = (i + 1) % area_Count;
            Vector2 PA = pCont.Points[i];
            Vector2 Pb = pCont.Points[j];
            Vector2 InterSection = Vector2.InterSectionTwoRays(pLine.p1, pLine.p2,PA, Pb);
            if (InterSection != null)
            {
              double LP12 = PA.GetDistanceTo(Pb);
              // Both lambdas are scaled by their segment lengths, so the range check below is done
              // in length units. The intersection is accepted only if it lies on pLine and on the
              // edge, allowing tolerance past either end.
              double LamP = Vector2.CalcLambdaPlumb(
                InterSection, pLine.p1, pLine.p2) * Laenge;
              double LamP12 = Vector2.CalcLambdaPlumb(
                InterSection, PA, Pb) * LP12;

              if (LamP > -tolerance && LamP < Laenge + tolerance
                 && LamP12 > -tolerance && LamP12 < LP12 + tolerance)
                InterSectionPoints.Add(InterSection);
            }
          }
        }
      // With both ends outside and exactly two crossings, the line is taken as passing through the
      // area. No border pieces are produced, and state 0 tells ClipPolygonToBorder to keep the
      // whole edge.
      if (!p1InArea && !p2InArea)
      {
        if (InterSectionPoints.Count == 2)
        {
          state = 0;
          return new List<Line2>();
        }
      }
      // Endpunkte anhängen 
      InterSectionPoints.Add(new Vector2(pLine.p1));
      // Adding the endpoints lets the first and last stretches of pLine become candidate pieces
      // after sorting.
      InterSectionPoints.Add(new Vector2(pLine.p2));

      // Sortieren (klassisch)
      List<double> VecLambda = new List<double>();
      foreach (Vector2 point in InterSectionPoints)
      {
        double Lam = Vector2.CalcLambdaPlumb(point, pLine.p1, pLine.p2);
        VecLambda.Add(Lam);
      }

      area_Count = InterSectionPoints.Count;
      // Shell sort on the lambda values, swapping points and lambdas together so the two lists
      // stay aligned. With 5 points the gaps are 2 and then 1, which leaves the points ordered
      // along pLine from p1 toward p2.
      for (int shell = area_Count / 2; shell > 0;
               shell /= 2)
        for (int i = shell; i < area_Count; i++)
        {
          int j = i - shell;
          while (j >= 0 && VecLambda[j] > VecLambda[j + shell])
          {
            int add = j + shell;
            Vector2 tmp1 = InterSectionPoints[j];
            InterSectionPoints[j] = InterSectionPoints[add];
            InterSectionPoints[add] = tmp1;
            double tmp3 = VecLambda[j];
            VecLambda[j] = VecLambda[add];
            VecLambda[add] = tmp3;
            j = j - shell;
          }
        }
      List<Line2> Result = new List<Line2>();
      // Each pair of consecutive sorted points forms a candidate piece. Pieces no longer than the
      // tolerance are dropped, so duplicate crossings at the same spot add nothing.
      for (int i = 0; i < InterSectionPoints.Count - 1; i++)
      {
        int j = i + 1;
        if (InterSectionPoints[i].GetDistanceTo(InterSectionPoints[j]) > tolerance)
        {
          Line2 LLine = new Line2(new Vector2(InterSectionPoints[i]),
                                   new Vector2(InterSectionPoints[j]));
          Vector2 LMitte = (LLine.p1 + LLine.p2) * 0.5;
          // A piece is kept only if its midpoint lies on a boundary edge, which keeps the parts
          // that run along the border and drops the parts that merely cross the area.
          if (IsPointOnBorder(LMitte))
            Result.Add(LLine);
        }
      }
      if (Result.Count > 0)
        state = 1;
      else
        state = 2;
      return Result;
    }
    /// <summary>
    /// Clips every edge of pPoly3 with ClipLineToBorder and gathers the results. Returns an empty
    /// list if every edge had state 2, and null if every edge had state 0 (kept whole, no pieces).
    /// Otherwise it returns the mix of whole edges and clipped pieces.
    /// </summary>
    private List<Line2> ClipPolygonToBorder(Poly3 pPoly3,
                          double tolerance)
    {
      List<Line2> RL = new List<Line2>();
      int RK = 0;
      int incompleteCnt = 0;
      int intersectCnt = 0;
      Line3List llist = pPoly3.GetEdges();
      foreach (Line3 l3 in llist)
      {
        Line2 ZL = new Line2(l3);
        List<Line2> SL = ClipLineToBorder(ZL, tolerance, out RK);
        // State 2 edges add nothing to RL; they only raise incompleteCnt.
        switch (RK)
        {
          case 0:
            RL.Add(ZL);
            break;
          case 1:
            {
              intersectCnt++;
              RL.AddRange(SL);
              break;
            }
          case 2:
            incompleteCnt++;
            break;
        }
      }
      if(incompleteCnt == llist.Count)
        return new List<Line2>();
      // RL can only reach the edge count with no intersections when every edge took case 0, which
      // is the "unchanged" result signalled by null.
      if(RL.Count == llist.Count && intersectCnt == 0)
        return null;
      else
        return RL;
    }
    /// <summary>
    /// Removes degenerate objects from the list: area elements whose bound polygons and own polygon
    /// both have an absolute area below 1e-8, and boundary elements that have any two consecutive
    /// points closer than 1e-6.
    /// </summary>
    internal static void RemoveDegenerateObjects(BaseObjectCollList pBObjectList)
    {
      BaseObjectCollList RemObjList = new BaseObjectCollList();
      foreach (BaseObject pObj in pBObjectList)
      {
        SuperElementPoly PP = pObj as SuperElementPoly;
        if (PP != null)
        {
          if (Math.Abs(PP.BoundPolys.Area) < 1E-8)
          {
            if (Math.Abs(PP.Polygon.Area) < 1e-8)
              RemObjList.Add(PP);
          }
        }
        SuperElementRect RP = pObj as SuperElementRect;
        if (RP != null)
        {
          if (Math.Abs(RP.BoundPolys.Area) < 1E-8)
          {
            if (Math.Abs(RP.GetPoly2D().Area) < 1e-8)
              RemObjList.Add(RP);
          }
        }
        BoundaryElement BE = pObj as BoundaryElement;
        if (BE != null)
        {
          bool haveE = false;
          // Only neighbouring points are compared, from index 0 to the last one; the pair made of
          // the last and first points is not checked.
          for (int co = 1; co < BE.Polygon.Points.Count; co++)
            if (BE.Polygon.Points[co - 1].GetDistanceTo(BE.Polygon.Points[co]) < 1e-6)
              haveE = true;
          if (haveE)
            RemObjList.Add(pObj);
        }
      }
      // Removal happens in a second pass so that pBObjectList is not changed while it is being
      // enumerated.
      foreach (BaseObject b in RemObjList)
        pBObjectList.Remove(b);
    }

    /// <summary>
    /// Appends polygon and rectangle area elements to pAreaList and boundary elements to
    /// pBoundList; other objects are ignored, and the target lists are not cleared first.
    /// </summary>
    internal static void SplitObjects(BaseObjectCollList pAllList,
                            BaseObjectCollList pAreaList,
                            BaseObjectCollList pBoundList)
    {
      foreach (BaseObject pObj in pAllList)
      {
        SuperElementPoly PP = pObj as SuperElementPoly;
        if (PP != null)
        {
          pAreaList.Add(PP);
        }
        SuperElementRect RP = pObj as SuperElementRect;
        if (RP != null)
          pAreaList.Add(RP);
        if (pObj is BoundaryElement)
          pBoundList.Add(pObj);
      }
    }

    /// <summary>
    /// Returns the first PsiModuleElement that FindChildren reports, or null when there is none.
    /// </summary>
    internal PsiModuleElement GetModuleElement()
    {
      BaseObjectCollList pList = this.FindChildren(typeof(PsiModuleElement), false);
      if (pList.Count > 0)
        return pList[0] as PsiModuleElement;
      return null;
    }
    internal List<PsiModuleSymbol> GetModuleSymbols()
    {
      return PsiDetailElement.CollectModuleSymbols(this.Foil.BaseObjectList);
    }
    /// <summary>
    /// Uses an "as" cast, so subclasses of PsiModuleSymbol are collected too.
    /// </summary>
    internal static List<PsiModuleSymbol> CollectModuleSymbols(BaseObjectCollList pAllList)
    {
      List<PsiModuleSymbol> PL = new List<PsiModuleSymbol>();
      foreach (BaseObject pObj in pAllList)
      {
        PsiModuleSymbol MS = pObj as PsiModuleSymbol;
        if (MS != null)
          PL.Add(MS);
      }
      return PL;
    }

    /// <summary>
    /// Compares the exact runtime type, so unlike CollectModuleSymbols this ignores subclasses of
    /// PsiModuleSymbol.
    /// </summary>
    internal bool HasModuleSymbols()
    {
      foreach (BaseObject bo in this.Foil.BaseObjectList)
        if (bo.GetType() == typeof(PsiModuleSymbol))
          return true;
      return false;
    }

    /// <summary>
    /// Convertiert ein V2DModul in PsiModul
    /// </summary>
    /// <param name="pAllList"></param>
    /// <param name="pAreaList"></param>
    /// <param name="pBoundList"></param>
    /// <param name="pView"></param>
    /// <returns></returns>
    internal static List<PsiModuleSymbol> ConvertModuleSymbols(BaseObjectCollList pAllList,
                                             BaseObjectCollList pAreaList,
                                             BaseObjectCollList pBoundList, IView pView)
    {
      // Objects are created through the given view's 2D view manager, or through the application's
      // active one when no view is passed.
      ViewMan2D pMan = null;
      if (pView != null)
        pMan = pView.ViewMap.ViewMan as ViewMan2D;
      else
        pMan = Application.ActiveViewMan as ViewMan2D;

      List<PsiModuleSymbol> RL = PsiDetailElement.CollectModuleSymbols(pAllList);

      if (RL.Count < 1)
        return RL;

      foreach (PsiModuleSymbol ps in RL)
      {
        // Each call rebuilds the symbol's clippedBounds from scratch, so repeated conversion does
        // not accumulate boundaries.
        ps.clippedBounds.Clear();
        V2DObjectList pAreaList2 = new V2DObjectList();
        V2DObjectList pBoundList2 = new V2DObjectList();
        V2DObjectList pModulList2 = new V2DObjectList();
        foreach (V2DObject v in ps.V2DObjects)
        {
          if (v is PlugIns.PsiTherm.V2D.V2DModuleElement)
            pModulList2.Add(v);
          if (v is V2DSuperElementPoly)
            pAreaList2.Add(v);
          if (v is V2DBoundaryElement)
            pBoundList2.Add(v);
        }
        // Only the first V2D module element of a symbol is converted; its V2D area polygons become
        // super elements of that module rather than separate entries in pAreaList.
        if (pModulList2.Count > 0)
        {
          PsiModuleElement ME = (pModulList2[0] as PlugIns.PsiTherm.V2D.V2DModuleElement)
            .CreateAsPsiModuleElement(pMan);
          if (ME != null)
          {
            // Every created object is moved by the symbol's transformation matrix so it sits where
            // the symbol is placed.
            ME.Transform(ps.Transformation.Matrix, false);
            foreach (V2DObject o in pAreaList2)
            {
              SuperElementPoly sp =
                o.CreateBaseObject(pMan) as SuperElementPoly;
              if (sp != null)
              {
                sp.Transform(ps.Transformation.Matrix, false);
                ME.SuperElements.Add(sp);
              }
            }
            pAreaList.Add(ME);
          }
        }
        if (pBoundList2.Count > 0)
        {
          foreach (V2DObject o in pBoundList2)
          {
            BoundaryElement be =
              o.CreateBaseObject(pMan) as BoundaryElement;
            if (be != null)
            {
              // Boundaries with a polygon length of 1e-4 or less are skipped; the length is
              // measured before the symbol's transformation is applied.
              if (be.Polygon.Length > 1e-4)
              {
                be.Transform(ps.Transformation.Matrix, false);
                pBoundList.Add(be);
                ps.clippedBounds.Add(be);
              }
            }
          }
        }
      }
      return RL;
    }
    /// <summary>
    /// Same sorting as SplitObjects, with U-value section elements also appended to pUValeList.
    /// </summary>
    internal static void SplitObjectsWithUValues(BaseObjectCollList pAllList,
                            BaseObjectCollList pAreaList,
                            BaseObjectCollList pBoundList,
                            BaseObjectCollList pUValeList)
    {
      foreach (BaseObject pObj in pAllList)
      {
        SuperElementPoly PP = pObj as SuperElementPoly;
        if (PP != null)
        {
          pAreaList.Add(PP);
        }
        SuperElementRect RP = pObj as SuperElementRect;
        if (RP != null)
          pAreaList.Add(RP);
        if (pObj is BoundaryElement)
          pBoundList.Add(pObj);
        UValueSectionElement US = pObj as UValueSectionElement;
        if (US != null)
          pUValeList.Add(US);
      }
    }
    /// <summary>
    /// Counts the temperature groups of non-adiabatic boundaries. A boundary joins the first group
    /// whose representative temperature (psiTemp or fTemp, depending on the calculation type) is
    /// within 1.0; otherwise it starts a new group. Returns -1 on an exception.
    /// </summary>
    internal int CountTemperatureGroups()
    {
      try
      {
        List<BoundaryElement> BL = GetBoundaryElements();
        List<BoundaryElement> BLPsi = new List<BoundaryElement>();
        foreach (BoundaryElement tB in BL)
        {
          if (tB.BoundProps.BoundType != BoundaryType.adiabat)
          {
            BoundaryElement CB = null;
            switch (PsiProps.CalcType)
            {
              case ePsiThermTypeOfCalculation.psiValue:
                foreach (BoundaryElement be in BLPsi)
                {
                  // Comparison is against each group's first member only, so the result depends on
                  // order. For example, temperatures 0, 0.9 and 1.8 give 2 groups: 1.8 is compared
                  // with 0, not with 0.9.
                  if (Math.Abs(tB.BoundProps.Data.psiTemp - be.BoundProps.Data.psiTemp) <= 1.0)
                  {
                    CB = be;
                    break;
                  }
                }
                break;
              case ePsiThermTypeOfCalculation.fValue:
                {
                  foreach (BoundaryElement be in BLPsi)
                    if (Math.Abs(tB.BoundProps.Data.fTemp - be.BoundProps.Data.fTemp) <= 1.0)
                    {
                      CB = be;
                      break;
                    }
                }
                break;
            }
            // For a calculation type not handled above, CB stays null, so each non-adiabatic
            // boundary counts as its own group.
            if (CB == null)
              BLPsi.Add(tB);
          }
        }
        return BLPsi.Count;
      }
      catch (Exception pEx)
      {
        // Only the stack trace is logged, and callers see the failure as the -1 return value.
        Logging.Log(this, pEx.StackTrace, LoggingType.Error);
        return -1;
      }
    }
    internal List<BoundaryElement> GetBoundaryElements()
    {
      List<BoundaryElement> PL = new List<BoundaryElement>();
      foreach (BaseObject pObj in this.Foil.BaseObjectList)
      {
        BoundaryElement MS = pObj as BoundaryElement;
        if (MS != null)
          PL.Add(MS);
      }
      return PL;
    }
    /// <summary>
    /// Returns adiabatic boundaries when adiabatic is true, and all other boundaries when it is
    /// false.
    /// </summary>
    internal List<BoundaryElement> GetBoundaryElements(bool adiabatic)
    {
      List<BoundaryElement> PL = new List<BoundaryElement>();
      foreach (BaseObject pObj in this.Foil.BaseObjectList)
      {
        BoundaryElement BE = pObj as BoundaryElement;
        if (BE != null)
        {
          if ((BE.BoundProps.BoundType == BoundaryType.adiabat) == adiabatic)
            PL.Add(BE);
        }
      }
      return PL;
    }
    /// <summary>
    /// Sends a start message, prepares the FEM input and meshes, returning false as soon as either
    /// step fails; the closing message is sent only on success.
    /// </summary>
    bool BuildMesh(IView pView)
    {
      mesh2D.SendMeshInfo(A.TF.L(53913), null);
      if (!this.PrepareFemInput(mesh2D, pView))
        return false;
      if (!mesh2D.Mesh())
        return false;
      mesh2D.SendMeshInfo(A.TF.L(53944), null);
      return true;
    }
    bool BuildOptimizedMesh(IView pView)
    {
      mesh2D.SendMeshInfo(A.TF.L(53913), null);
      if (!this.PrepareFemInput(mesh2D, pView))
        return false;
      if (!mesh2D.Mesh())
        return false;
      // Refinement runs only when adaptive topology optimization is enabled, and a failed
      // refinement aborts with false.
      if (PsiProps.CalcAdaptiveTopologyOptimization)
      {
        if (!mesh2D.RefineMesh())
          return false;
      }
      // FixElements runs after the optional refinement, so it applies to the final mesh.
      mesh2D.FixElements();
      mesh2D.SendMeshInfo(A.TF.L(53944), null);
      return true;
    }
    /// <summary>
    /// Prepares the FEM input without meshing; the success flag from PrepareFemInput is not passed
    /// on.
    /// </summary>
    internal void PrepareMesh(IView pView)
    {
      bool f = this.PrepareFemInput(mesh2D, pView);
    }
    /// <summary>
    /// Recomputes the boundary contour that the border helpers above read, passing no view.
    /// </summary>
    internal void UpdateBoundContur()
    {
      this.CalcBoundContour(null);
    }

    /// <summary>
    /// Creates the heat solver for the current calculation type, stores it in FvmHeat2D and returns
    /// it. For any other calculation type it returns null and leaves FvmHeat2D unchanged.
    /// </summary>
    internal IFvmHeat2D CreateFvmHeat2D()
    {
      IFvmHeat2D RT = null;
      switch (PsiProps.CalcType)
      {
        case ePsiThermTypeOfCalculation.psiValue:
          RT = FvmHeat2D = this.Mesh.CreateFvmHeat(A.SolverValue.PsiValue);
          break;
        case ePsiThermTypeOfCalculation.fValue:
          RT = FvmHeat2D = this.Mesh.CreateFvmHeat(A.SolverValue.FValue);
          break;
      }
      return RT;
    }

  }
}
