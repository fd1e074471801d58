using System;
using System.Collections.Generic;
using A;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
    public partial class PsiDetailElement
    {
        /// <summary>
        /// The kinds of condition the solver reports a section with (BoundaryFlowEntry.typ): a fixed
        /// temperature, a heat flux (the adiabatic edges), convection. The protocol's tests read
        /// them under BoundaryType values of another version's numbering (outside, adiabat,
        /// insideFree).
        /// </summary>
        private const int ConditionTemperature = 1, ConditionFlux = 2, ConditionConvection = 3;

        /// <summary>
        /// The condition of a boundary line as both solvers read it: a surface resistance of
        /// (nearly) zero fixes the temperature (kind 1, value1 the temperature); else convection
        /// (kind 3, value1 the conductance 1/Rs, value2 the air temperature). The data set names
        /// which values (psi or f) are meant; calcType picks nothing more.
        /// </summary>
        internal void CalculateSurfaceResistance(ePsiThermTypeOfCalculation calcType, double rs, double temperature, ref int type, ref double value1, ref double value2)
        {
            if (Math.Abs(rs) < 1e-08)
            {
                type = 1;
                value1 = temperature;
                value2 = 0.0;
            }
            else
            {
                type = 3;
                value1 = 1.0 / rs;
                value2 = temperature;
            }
        }

        /// <summary>
        /// Snaps a boundary point onto the detail's contour: the nearest contour point when it lies
        /// within distance (two ends that snap together make the caller drop the line). Null when
        /// no contour lies that near (or there is no contour), so the point stays as drawn.
        /// </summary>
        private Vector2 CalculateShiftedPoint(Vector2 point, double distance)
        {
            if (this.boundContur == null)
            {
                return null;
            }
            Vector2 nearest = null;
            double best = distance;
            foreach (Poly2Ex polygon in this.boundContur)
            {
                foreach (Poly2 contour in polygon.Contours)
                {
                    for (int i = 0; i < contour.Points.Count; i++)
                    {
                        Vector2 foot = Tools.LocationHelper.NearestPointOnSegment(contour.Points[i], contour.Points[(i + 1) % contour.Points.Count], point);
                        double dist = point.GetDistanceTo(foot);
                        if (dist <= best)
                        {
                            best = dist;
                            nearest = foot;
                        }
                    }
                }
            }
            return nearest;
        }

        /// <summary>The U-value sections on the detail's foil (the same list the FEM input reads).</summary>
        internal BaseObjectCollList GetUValSectionElements()
        {
            BaseObjectCollList areas = new BaseObjectCollList();
            BaseObjectCollList bounds = new BaseObjectCollList();
            BaseObjectCollList sections = new BaseObjectCollList();
            SplitObjectsWithUValues(this.Foil.BaseObjectList, areas, bounds, sections);
            return sections;
        }

        /// <summary>
        /// The detail's outline (BoundContur), built as the FEM input builds it: the union of its
        /// zones that are no holes.
        /// </summary>
        internal void CalcBoundContour(IView view)
        {
            this.PrepareFemInput(this.mesh2D, view);
        }

        /// <summary>This detail when it holds a reference to the element (AddReferenceToSuperelement), else null.</summary>
        private PsiDetailElement FindElement(object element)
        {
            BaseObject obj = element as BaseObject;
            return obj != null && this.HasReferenceTo(obj) ? this : null;
        }

        /// <summary>The first edge the point lies on (within 1E-05), else null.</summary>
        private Line2 FindEdgeAtPoint(Line2List edges, Vector2 point)
        {
            foreach (Line2 edge in edges)
            {
                if (point.OnLineSegment(edge.p1, edge.p2, 1E-05))
                {
                    return edge;
                }
            }
            return null;
        }

        /// <summary>
        /// Takes out of the list the zones that repeat an earlier one: the same type with the same
        /// box and area.
        /// </summary>
        private void DeleteDoubledElements(BaseObjectCollList elements)
        {
            BaseObjectCollList doubled = new BaseObjectCollList();
            for (int i = 0; i < elements.Count; i++)
            {
                ISuperElement zone = elements[i] as ISuperElement;
                for (int j = 0; zone != null && j < i; j++)
                {
                    ISuperElement other = elements[j] as ISuperElement;
                    if (other != null && other.GetType() == zone.GetType() && !doubled.Contains(elements[j]))
                    {
                        BBox2 a = zone.GetBBox2D();
                        BBox2 b = other.GetBBox2D();
                        if (a != null && b != null && a.min.GetDistanceTo(b.min) < 1e-06 && a.max.GetDistanceTo(b.max) < 1e-06
                            && Math.Abs(zone.BoundPolys.Area - other.BoundPolys.Area) < 1e-08)
                        {
                            doubled.Add(elements[i]);
                            break;
                        }
                    }
                }
            }
            foreach (BaseObject obj in doubled)
            {
                elements.Remove(obj);
            }
        }

        /// <summary>Makes this detail the parent of a zone (ISuperElement.ParentObj).</summary>
        internal void SetParentObj(BaseObject obj)
        {
            ISuperElement zone = obj as ISuperElement;
            if (zone != null)
            {
                zone.ParentObj = this;
            }
        }

        /// <summary>
        /// Shows the protocol of the last calculation (PsiProps.CalcProtocolStrings, which ExternCalc
        /// stores) in the protocol window, as ExternCalc's end shows it.
        /// </summary>
        internal void ShowCalculationProtocol()
        {
            PsiThermCalcProtocol protocol = new PsiThermCalcProtocol();
            protocol.Lines.AddRange(this.PsiProps.CalcProtocolStrings);
            protocol.ShowInteractiv = false;
            protocol.ButtonBreakShow = false;
            protocol.ButtonContinueShow = true;
            protocol.FillListView();
            protocol.ShowDialog();
        }

        /// <summary>
        /// The unsteady calculation (PsiProps.CalcUnsteady) is of another version: no file holds its
        /// time loop or its results, so the detail is not calculated.
        /// </summary>
        private void ExternCalcUnsteady(IView view)
        {
        }

        /// <summary>
        /// Brings another version's power elements (heat sources given by their power) up to date
        /// before a run. This version's heat sources are temperature boundaries that PrepareFemInput
        /// lays on their outlines whenever the mesh is built, so there is nothing to update.
        /// </summary>
        private void ExternPowerElementUpdate()
        {
        }

        /// <summary>
        /// Limits the window cavities' conductivities by the convection EvaluateAreaHeatFlow finds in
        /// them (another version's cavity model). No zone of this version is a cavity (MeshZone.Material is
        /// its building material, never a WindowArea), so nothing is limited and the calculation goes
        /// on with the heat flow as solved.
        /// </summary>
        private bool LimitAreaConductivities(bool isHeatFlowConverged, ref double heatFlowPerMeter)
        {
            return true;
        }

        /// <summary>
        /// The coupling coefficients of the room matrix (CalcWithMultiTemp; in no file, written from
        /// the matrix's readers: the L2D page's grid and room picture, L2DPsi.CalcSumL2Dij,
        /// IsCalculated). For each room of the matrix its boundaries are set to 1 K and every other
        /// boundary with a temperature to 0 K, and the psi mesh is solved again: the room's own slot
        /// takes its whole coupling, a neighbour's slot the flow arriving at that room's boundaries,
        /// both per kelvin and negative where the flow leaves the room (as the matrix keeps them);
        /// the room keeps the temperature picture of its run. The boundaries' own temperatures are
        /// put back afterwards.
        /// </summary>
        private void CalcRoomMatrix()
        {
            L2DRoomMatrix matrix = this.PsiProps.RoomMatrix;
            if (matrix == null || this.mesh2D == null)
            {
                return;
            }
            List<double> ownTemperatures = new List<double>();
            // the room of each solver section (its first line's), the same for every room's run
            Dictionary<int, int> sectionRooms = new Dictionary<int, int>();
            foreach (BoundaryLine line in this.mesh2D.Boundaries)
            {
                ownTemperatures.Add(line.Type == 1 ? line.Value1 : line.Value2);
                if (!sectionRooms.ContainsKey(line.BoundaryNumber))
                {
                    sectionRooms.Add(line.BoundaryNumber, RoomOf(line));
                }
            }
            try
            {
                for (int i = 0; i < matrix.RoomList.Count; i++)
                {
                    L2DRoomData room = matrix.RoomList[i];
                    foreach (BoundaryLine line in this.mesh2D.Boundaries)
                    {
                        SetLineTemperature(line, RoomOf(line) == room.RoomID ? 1.0 : 0.0);
                    }
                    DraraLio.HeatConduction2D heat = this.mesh2D.CreateHeatConduction(A.SolverValue.PsiValue);
                    if (heat == null || !heat.ExternStep005_Solve())
                    {
                        continue;
                    }
                    Dictionary<int, double> roomFlows = new Dictionary<int, double>();
                    foreach (DraraLio.Fem2DHeat.BoundaryFlowEntry entry in heat.CalcBoundaryFlowList())
                    {
                        int roomOfSection;
                        if (sectionRooms.TryGetValue(entry.sec, out roomOfSection))
                        {
                            double flow;
                            roomFlows.TryGetValue(roomOfSection, out flow);
                            roomFlows[roomOfSection] = flow + entry.q;
                        }
                    }
                    while (room.HeatFlowList.Count < room.NeigIdList.Count)
                    {
                        room.HeatFlowList.Add(0.0);
                    }
                    for (int j = 0; j < room.NeigIdList.Count; j++)
                    {
                        double flow = 0.0;
                        if (room.NeigIdList[j] >= 0)
                        {
                            roomFlows.TryGetValue(room.NeigIdList[j], out flow);
                        }
                        else if (j == i)
                        {
                            roomFlows.TryGetValue(room.RoomID, out flow);
                            flow = -flow;
                        }
                        room.HeatFlowList[j] = flow;
                    }
                    room.FemPlot = heat.GetSolutionToDraw((float)this.PsiProps.DrawIsoStepDistance, this.PsiProps.GetFreeIsothermesTemperatures());
                }
            }
            finally
            {
                for (int k = 0; k < this.mesh2D.Boundaries.Count; k++)
                {
                    SetLineTemperature(this.mesh2D.Boundaries[k], ownTemperatures[k]);
                }
            }
        }

        /// <summary>The room number of a boundary line's element (-1 for none, adiabatic lines included).</summary>
        private static int RoomOf(BoundaryLine line)
        {
            BoundaryElement boundary = line.Element as BoundaryElement;
            if (boundary == null || boundary.BoundProps == null || boundary.BoundProps.BoundType == BoundaryType.adiabat)
            {
                return -1;
            }
            return boundary.BoundProps.RoomNumber;
        }

        /// <summary>The temperature of a line: the fixed one, or the air's under convection.</summary>
        private static void SetLineTemperature(BoundaryLine line, double temperature)
        {
            if (line.Type == 1)
            {
                line.Value1 = temperature;
            }
            else if (line.Type == 3)
            {
                line.Value2 = temperature;
            }
        }

        /// <summary>
        /// Drops every reference the detail holds: a clone keeps its source's, and the view copy
        /// links the copied detail anew to the copied zones and boundaries.
        /// </summary>
        internal void RemoveAllReferences()
        {
            if (this.Document == null)
            {
                return;
            }
            foreach (Guid guid in new GuidCollList(this.ReferencedGuids))
            {
                BaseObject obj = this.Document.FindBaseObjectByGuid(guid) as BaseObject;
                if (obj != null)
                {
                    this.RemoveReferenceTo(obj);
                }
            }
        }

        /// <summary>
        /// The FEM solver of the detail's mesh made anew for its calculation type (as ExternCalc
        /// makes it; CreateFvmHeat2D is its grid twin), kept as FemHeat2D; null without a mesh.
        /// </summary>
        internal DraraLio.HeatConduction2D CreateHeatConduction2D()
        {
            if (this.Mesh == null)
            {
                return null;
            }
            switch (PsiProps.CalcType)
            {
                case ePsiThermTypeOfCalculation.psiValue:
                    this.FemHeat2D = this.Mesh.CreateHeatConduction(A.SolverValue.PsiValue);
                    break;
                case ePsiThermTypeOfCalculation.fValue:
                    this.FemHeat2D = this.Mesh.CreateHeatConduction(A.SolverValue.FValue);
                    break;
            }
            return this.FemHeat2D;
        }
    }
}
