/*
 * Derives isotherm lettering, heat-flow arrows and heat-flow isolines from the two finite-element
 * plots femPlot and flowPlot. It also answers temperature and tooltip queries at a point and
 * switches whole element types visible or invisible in a view. CalcIsotherms collects the end
 * nodes of each isotherm that land on an outer contour edge but not on a boundary element, and
 * groups them per edge through the edge's Tag. It then sorts each group along its edge by
 * projection parameter and adds it to IsoLetteringList. Temperature queries pass through
 * IsCalculated and then the FEM plot's node and element lookups, while every visibility helper
 * routes through SetTypeVisibility.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.Serialization;
using System.Drawing;
using System.Threading;

using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Guides;
using Brivelin.CyCore.Measurement;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using DraraLio.Fem2DHeat.Plot;

using Brivelin.PlugIns.PsiTherm.Printout;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	/// <summary>
	/// The detail element is the center of all elements, which are actuall used by psitherm in this drawing.
	/// </summary>
	public partial class PsiDetailElement : AECElement, ICloneable, ISerializable, IPsiThermElement, IPsiDetailElement
	{
		/// <summary>
		/// Lifts the point to z = 0 and tests it against each segment formed by consecutive stored
		/// points of each boundary polygon, with a tolerance of 1E-05, returning true at the first
		/// hit. Only consecutive points are paired; no segment from the last point back to the
		/// first is formed here. An empty list, or polygons with fewer than two points, yield
		/// false.
		/// </summary>
		private bool IsPointOnBoundary(List<Brivelin.PlugIns.PsiTherm.Elements.Boundarys.BoundaryElement> boundaries, Vector2 point)
		{
			Vector3 point3 = new Vector3(point.x, point.y, 0.0);
			using (List<Brivelin.PlugIns.PsiTherm.Elements.Boundarys.BoundaryElement>.Enumerator enumerator = boundaries.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					Brivelin.PlugIns.PsiTherm.Elements.Boundarys.BoundaryElement boundary = enumerator.Current;
					Poly3 polygon = boundary.Polygon;
					int index = 0;
					while (index < polygon.Points.Count - 1)
					{
						if (Brivelin.CyMath.Vector3.OnLineSegment(point3, polygon.Points[index], polygon.Points[index + 1], 1E-05))
						{
							return true;
						}
						index++;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Returns t such that lineStart + t * (lineEnd - lineStart) is the orthogonal projection
		/// of point onto the line, so t runs from 0 at lineStart to 1 at lineEnd. Example: start
		/// (0,0), end (2,0), point (1,5) gives dot = 2 and lengthSquared = 4, so t = 0.5. A
		/// degenerate line with squared length up to 1E-14 returns 1E+99, which sorts such nodes
		/// after all others in CalcIsotherms.
		/// </summary>
		internal static double GetProjectionParameter(Vector2 point, Vector2 lineStart, Vector2 lineEnd)
		{
			Vector2 direction = new Vector2(lineEnd - lineStart);
			double dot = direction.x * (point.x - lineStart.x) + direction.y * (point.y - lineStart.y);
			double lengthSquared = direction.x * direction.x + direction.y * direction.y;
			if (lengthSquared > 1E-14)
			{
				return dot / lengthSquared;
			}
			return 1E+99;
		}

		internal void CalcHeatFlowVectors()
		{
			// The plot is created only when the flow plot does not exist yet; GetFlowPlot then
			// calculates its arrows.
			if (flowPlot == null)
			{
				this.GetFlowPlot();
			}
			else
			{
				// An existing plot only recalculates its arrows, using the grid spacing and
				// maximum arrow length from PsiProps narrowed to float.
				float drawHeatFlowArrowGridDist = (float)PsiProps.DrawHeatFlowArrowGridDist;
				float drawHeatFlowArrowMaxLen = (float)PsiProps.DrawHeatFlowArrowMaxLen;
				flowPlot.CalcHeatFlowVectors(drawHeatFlowArrowGridDist, drawHeatFlowArrowMaxLen);
			}
		}

		/// <summary>
		/// Recalculates femPlot isotherms and, when lettering is on, rebuilds IsoLetteringList from
		/// isotherm end points lying on contour edges. Afterwards it recalculates flowPlot isolines
		/// independently of femPlot.
		/// </summary>
		internal void CalcIsotherms()
		{
			// Reused for the first and last node of every isotherm in the loop below.
			Vector2 start = new Vector2();
			Vector2 end = new Vector2();
			if (femPlot != null)
			{
				femPlot.CalcIsoThermes((float)PsiProps.DrawIsoStepDistance, PsiProps.GetFreeIsothermesTemperatures());
				if (PsiProps != null && PsiProps.DrawIsoWithLettering)
				{
					// Cleared first so repeated calls do not accumulate lettering entries.
					femPlot.IsoLetteringList.Clear();
					List<Brivelin.PlugIns.PsiTherm.Elements.Boundarys.BoundaryElement> boundaries = this.GetBoundaryElements(false);
					// One flat edge list is built from every contour of every BoundContur polygon,
					// so an endpoint is matched against edges regardless of which polygon they
					// came from.
					Line2List edges = new Line2List();
					foreach (Poly2Ex poly in BoundContur)
					{
						foreach (Poly2 contour in poly.Contours)
						{
							edges.AddRange(contour.GetEdges());
						}
					}
					// Both the regular and the fixed isotherms take part in the lettering.
					List<global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly> isotherms = new PlotList<global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly>();
					isotherms.AddRange(femPlot.IsoThermList);
					isotherms.AddRange(femPlot.IsoThermListFix);
					using (List<global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly>.Enumerator enumerator = isotherms.GetEnumerator())
					{
						while (enumerator.MoveNext())
						{
							global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly isotherm = enumerator.Current;
							// Isotherms with a single node have no distinct ends and are skipped.
							if (isotherm.nodes.Count > 1)
							{
								global::DraraLio.Fem2DHeat.Plot.HeatNode firstNode = isotherm.nodes[0];
								global::DraraLio.Fem2DHeat.Plot.HeatNode heatNode = isotherm.nodes[isotherm.nodes.Count - 1];
								start.x = firstNode.X;
								start.y = firstNode.Y;
								end.x = heatNode.X;
								end.y = heatNode.Y;
								// Only the two end nodes are considered. An end is recorded on the
								// edge that FindEdgeAtPoint returns for it, unless it lies on a
								// boundary element segment.
								global::Brivelin.CyMath.Geo2D.Line2 edge = this.FindEdgeAtPoint(edges, start);
								if (edge != null && !this.IsPointOnBoundary(boundaries, start))
								{
									// The edge's Tag is created lazily as a PlotIsoThermPoly that
									// serves as a bucket. All isotherm ends found on the same edge
									// are collected in that one bucket.
									if (edge.Tag == null)
									{
										edge.Tag = new global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly();
									}
									((global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly)edge.Tag).nodes.Add(firstNode);
								}
								edge = this.FindEdgeAtPoint(edges, end);
								if (edge != null)
								{
									if (!this.IsPointOnBoundary(boundaries, end))
									{
										if (edge.Tag == null)
										{
											edge.Tag = new global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly();
										}
										((global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly)edge.Tag).nodes.Add(heatNode);
									}
								}
							}
						}
					}
					// Keeps only the edges that received at least one isotherm end.
					Line2List line2List = new Line2List();
					foreach (Line2 edge in edges)
					{
						if (edge.Tag is global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly)
						{
							line2List.Add(edge);
						}
					}
					foreach (Line2 line in line2List)
					{
						global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly plotIsoThermPoly = line.Tag as global::DraraLio.Fem2DHeat.Plot.PlotIsoThermPoly;
						if (plotIsoThermPoly != null)
						{
							// Holds each node's projection parameter on the edge, index for index
							// with the bucket's nodes.
							List<double> list = new List<double>();
							using (List<global::DraraLio.Fem2DHeat.Plot.HeatNode>.Enumerator nodeEnumerator = plotIsoThermPoly.nodes.GetEnumerator())
							{
								while (nodeEnumerator.MoveNext())
								{
									global::DraraLio.Fem2DHeat.Plot.HeatNode heatNode2 = nodeEnumerator.Current;
									Vector2 item = new Vector2((double)heatNode2.X, (double)heatNode2.Y);
									list.Add(PsiDetailElement.GetProjectionParameter(item, line.p1, line.p2));
								}
							}
							int count = plotIsoThermPoly.nodes.Count;
							// Shell sort with halving gaps. Nodes and parameters are swapped
							// together, so they stay aligned and end in ascending order from p1 to
							// p2. Example: 5 nodes use gaps 2 and then 1; a final gap of 1 is a
							// plain insertion sort, so the order is complete.
							for (int gap = count / 2; gap > 0; gap /= 2)
							{
								for (int k = gap; k < count; k++)
								{
									int position = k - gap;
									while (position >= 0 && list[position] > list[position + gap])
									{
										int index = position + gap;
										global::DraraLio.Fem2DHeat.Plot.HeatNode value = plotIsoThermPoly.nodes[position];
										plotIsoThermPoly.nodes[position] = plotIsoThermPoly.nodes[index];
										plotIsoThermPoly.nodes[index] = value;
										double value2 = list[position];
										list[position] = list[index];
										list[index] = value2;
										position -= gap;
									}
								}
							}
							// Each lettering entry is one edge's bucket, holding that edge's
							// isotherm ends in sorted order.
							femPlot.IsoLetteringList.Add(plotIsoThermPoly);
						}
					}
				}
			}
			if (flowPlot != null)
			{
				// The flow isoline step is the temperature range divided by the step count.
				// Example: minT -10 and maxT 20 with 6 steps gives a step of 5. A count of zero or
				// less skips the calculation, which also avoids a division by zero.
				float range = flowPlot.maxT - flowPlot.minT;
				if (PsiProps.DrawHeatFlowIsoStepCount > 0)
				{
					flowPlot.CalcIsoThermes(range / (float)PsiProps.DrawHeatFlowIsoStepCount);
				}
			}
		}

		/// <summary>
		/// Indicates whether this detail element is calculated or not.
		/// </summary>
		/// <returns></returns>
		public bool IsCalculated()
		{
			bool result;
			try
			{
				// For psi calculations without multiple temperatures, the base total heat flow
				// must exceed 0.001 in magnitude. With multiple temperatures, a room matrix with
				// heat flow is required. Any other calculation type tests the f-value results
				// instead. Any exception, such as missing properties or results, makes the answer
				// false.
				if (PsiProps.CalcType == ePsiThermTypeOfCalculation.psiValue)
				{
					if (!PsiProps.CalcWithMultiTemp)
					{
						if (System.Math.Abs(ResultsPsiCalc.TotalHeatFlowBase) > 0.001)
						{
							result = true;
							return result;
						}
					}
					else if (PsiProps.RoomMatrix != null && !PsiProps.RoomMatrix.IsEmptyHeatflow)
					{
						result = true;
						return result;
					}
				}
				else if (System.Math.Abs(ResultsFValCalc.TotalHeatFlowBase) > 0.001)
				{
					result = true;
					return result;
				}
				result = false;
			}
			catch
			{
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Gets the temperature result under a point. The function returns false if the position is not inside the calculated area.
		/// </summary>
		/// <param name="pt">Point in the model view.</param>
		/// <param name="temp">Temperature at given point.</param>
		/// <returns></returns>
		public bool GetTemperatureUnderPoint(Vector2 pt, ref double temp)
		{
			if (!IsCalculated())
			{
				return false;
			}
			// Makes sure femPlot is available before it is queried.
			GetFemPlot();
			if (femPlot != null)
			{
				// Tries three lookups in order. First a nearest node with the tight value 0.002,
				// then the element containing the point, which writes temp itself through the ref
				// parameter, and last a nearest node with the wider value 0.1.
				global::DraraLio.Fem2DHeat.Plot.HeatNode heatNode = femPlot.FindNearestNode(pt.x, pt.y, 0.002);
				if (heatNode != null)
				{
					temp = heatNode.temperature;
					return true;
				}
				if (femPlot.FindElement(pt.x, pt.y, ref temp) != null)
				{
					return true;
				}
				heatNode = femPlot.FindNearestNode(pt.x, pt.y, 0.1);
				if (heatNode != null)
				{
					temp = heatNode.temperature;
					return true;
				}
			}
			return false;
		}

		internal System.Drawing.Color GetFRsiColor()
		{
			System.Drawing.Color result = System.Drawing.Color.Empty;
			if (ResultsFValCalc != null)
			{
				// The minimum is lowered by 1E-05 so values equal to it up to rounding still pass.
				// Example: minimum 0.7 and f_Rsi 0.69999 give green. Missing f-value results fall
				// through to red.
				if (ResultsFValCalc.Value_f_Rsi >= PsiProps.FRsiMinValue - 1E-05)
				{
					result = System.Drawing.Color.Green;
					return result;
				}
			}
			result = System.Drawing.Color.Red;
			return result;
		}

		/// <summary>
		/// Returns a customized ToolTipInfo, because we want the temperature under the mouse cursor in the tool tip.
		/// </summary>
		/// <param name="point"></param>
		/// <param name="viewMap"></param>
		/// <returns></returns>
		public override ObjectToolTipInfo GetToolTipInfoCustomize(System.Drawing.Point point, ViewMapGeo viewMap)
		{
			ViewMap2D viewMap2D = viewMap as ViewMap2D;
			if (viewMap2D != null)
			{
				// Converts the device point to view coordinates, which are used both for the
				// coordinate text and for the node lookup.
				Vector2 vector = viewMap2D.DCtoViewManC(point);
				ObjectToolTipInfo objectToolTipInfo = new ObjectToolTipInfo();
				objectToolTipInfo.ToolTipText = string.Format(A.TF.L(53655), ResourceHelper.GetString(A.TF.L(8477)), ResourceHelper.GetString(A.TF.L(15285)), vector.x, vector.y);
				// This is the current thread culture's own NumberFormatInfo. Setting three decimal
				// digits applies to later formatting on this thread as well, not only to this
				// tooltip.
				NumberFormatInfo numberFormat = Thread.CurrentThread.CurrentCulture.NumberFormat;
				if (!numberFormat.IsReadOnly)
				{
					numberFormat.NumberDecimalDigits = 3;
				}
				if (femPlot != null)
				{
					// The temperature of the nearest node, using the value 0.1, is appended only
					// when such a node exists; otherwise the tooltip shows coordinates alone. View
					// maps that are not 2D use the base tooltip.
					global::DraraLio.Fem2DHeat.Plot.HeatNode heatNode = femPlot.FindNearestNode(vector.x, vector.y, 0.1);
					if (heatNode != null)
					{
						string text = string.Format(A.TF.L(53708), heatNode.temperature);
						objectToolTipInfo.ToolTipText += text;
					}
				}
				return objectToolTipInfo;
			}
			return base.GetToolTipInfoCustomize(point, viewMap);
		}

		/// <summary>
		/// Returns the tool tip info.
		/// </summary>
		/// <returns></returns>
		public override ObjectToolTipInfo GetToolTipInfo()
		{
			// Any failure reading the cursor or the active view is ignored, and the base tooltip
			// is always returned.
			try
			{
				System.Drawing.Point position = System.Windows.Forms.Cursor.Position;
				Brivelin.CyCore.Application.ActiveView.ViewMap.ViewForm.PointToClient(position);
			}
			catch
			{
			}
			return base.GetToolTipInfo();
		}

		/// <summary>
		/// ToolTipObjectText.
		/// </summary>
		/// <returns></returns>
		public override string GetToolTipInfoObjectText()
		{
			return base.GetToolTipInfoObjectText();
		}

		/// <summary>
		/// Adds a reference to the given object, if it is not referenced yet.
		/// </summary>
		/// <param name="obj"></param>
		public void AddReferenceToSuperelement(BaseObject obj)
		{
			// A null object is ignored, and the HasReferenceTo check keeps the reference list free
			// of duplicates.
			if (obj != null)
			{
				if (base.HasReferenceTo(obj))
				{
					return;
				}
				base.AddReferenceTo(obj);
			}
		}

		/// <summary>
		/// Returns the first detail element in the list or null.
		/// </summary>
		/// <param name="list"></param>
		/// <returns></returns>
		public static PsiDetailElement Find(BaseObjectCollList list)
		{
			if (list == null)
			{
				return null;
			}
			PsiDetailElement result = null;
			// Returns the first match in enumeration order. An empty list, or one without a detail
			// element, returns null.
			foreach (BaseObject obj in list)
			{
				result = obj as PsiDetailElement;
				if (result != null)
				{
					break;
				}
			}
			return result;
		}

		/// <summary>
		/// Returns the first detail element on the foil or null.
		/// </summary>
		/// <param name="foil"></param>
		/// <returns></returns>
		public static PsiDetailElement Find(BFoil foil)
		{
			// A null foil, or a failure reading its object list, is caught and returns null.
			try
			{
				return Find(foil.BaseObjectList);
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Sets the detailBox to invisible and the superelements to visible.
		/// </summary>
		/// <param name="visi"></param>
		/// <param name="detailProps"></param>
		/// <param name="picSettingProps"></param>
		public static void SetVisibleObjectTypesByPictureSettingProperties(Visibility visi, PsiDetailProperties detailProps, PictureSettingProperties picSettingProps)
		{
			// PsiModuleSymbol is always made visible. The BaseLine setting also governs BaseArc,
			// and the Measure setting also governs BMeasureText.
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.SuperElementPoly, typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementPoly));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.SuperElementRect, typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementRect));
			PsiDetailElement.SetTypeVisibility(visi, true, typeof(PsiModuleSymbol));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.BoundaryElement, typeof(Brivelin.PlugIns.PsiTherm.Elements.Boundarys.BoundaryElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.PsiColorElement, typeof(PsiColorElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.UvValueSectionElement, typeof(UValueSectionElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.TemperatureLabel, typeof(Brivelin.PlugIns.PsiTherm.Elements.Text.TemperatureLabel));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.ColorBarElement, typeof(Brivelin.PlugIns.PsiTherm.Elements.ColorBar.ColorBarElement));
			// Heat source elements are shown only for f-value calculations and only when the
			// picture setting allows them.
			bool visible = detailProps.CalcType == ePsiThermTypeOfCalculation.fValue && picSettingProps.HeatSourceElement;
			PsiDetailElement.SetTypeVisibility(visi, visible, typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.PsiDetailElement, typeof(PsiDetailElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.PsiIsoElement, typeof(PsiIsoElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.PsiNetElement, typeof(PsiNetElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.HeatFlowArrowElement, typeof(HeatFlowArrowElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.HeatFlowColorElement, typeof(HeatFlowColorElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.HeatFlowIsoElement, typeof(HeatFlowIsoElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.BoundaryLegendElement, typeof(Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend.BoundaryLegendElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.MaterialLegendElement, typeof(Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend.MaterialLegendElement));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.BaseLine, typeof(BaseLine));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.BaseLine, typeof(BaseArc));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.GuideLine, typeof(BGuide));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.BText, typeof(Brivelin.CyCore.Text.BText));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.Measure, typeof(BMeasure));
			PsiDetailElement.SetTypeVisibility(visi, picSettingProps.Measure, typeof(BMeasureText));
		}

		/// <summary>
		/// Maps the flag onto the matching Visibility call, so every caller sets one type per call.
		/// </summary>
		private static void SetTypeVisibility(Visibility visibility, bool visible, Type type)
		{
			if (visible)
			{
				visibility.SetBaseObjectTypeVisible(type);
				return;
			}
			visibility.SetBaseObjectTypeInvisible(type);
		}

		/// <summary>
		/// Parent get detail element.
		/// </summary>
		/// <param name="plotEle"></param>
		/// <returns></returns>
		public static PsiDetailElement GetParentFromPlotElement(AECElement plotEle)
		{
			// The direct parent is preferred. Otherwise the first detail element on the element's
			// foil is used, and the plot element is registered as its child if it is not one
			// already, so the next lookup finds it as a child.
			PsiDetailElement result = plotEle.Parent as PsiDetailElement;
			if (result == null && plotEle.Foil != null)
			{
				result = PsiDetailElement.Find(plotEle.Foil.BaseObjectList);
				if (result != null)
				{
					if (!result.Children.Contains(plotEle))
					{
						result.AddChildElement(plotEle, false);
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Set detail box and all childs visible or invisible depending on the PsiDetailProperties.
		/// </summary>
		public static void UpdateDrawing(IView psiView, PsiDetailProperties p)
		{
			try
			{
				// A null view falls back to the active application view.
				if (psiView == null)
				{
					psiView = Brivelin.CyCore.Application.ActiveView;
				}
				Visibility viewVisibilities = psiView.ViewMap.ViewMan.ViewVisibilities;
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawDetailBox, typeof(PsiDetailElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawSuperElements, typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementPoly));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawSuperElements, typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementRect));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawHeatSourceElements, typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.HeatSourceElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawBoundary, typeof(Brivelin.PlugIns.PsiTherm.Elements.Boundarys.BoundaryElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawUValueSectionElements, typeof(UValueSectionElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawFEMElements, typeof(PsiNetElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawFillColor, typeof(PsiColorElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawIsotherms, typeof(PsiIsoElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawLabels, typeof(Brivelin.PlugIns.PsiTherm.Elements.Text.TemperatureLabel));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawPrintBox, typeof(PsiPrintBoxElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawColorBar, typeof(Brivelin.PlugIns.PsiTherm.Elements.ColorBar.ColorBarElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawMateriallegend, typeof(Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend.MaterialLegendElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawBoundaryLegend, typeof(Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend.BoundaryLegendElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawHeatFlow, typeof(HeatFlowColorElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawHeatFlowIsotherms, typeof(HeatFlowIsoElement));
				PsiDetailElement.SetTypeVisibility(viewVisibilities, p.DrawHeatFlowArrows, typeof(HeatFlowArrowElement));
				// After the type visibilities change, the view's objects are removed and inserted
				// again so the drawing reflects the new set. Any exception is logged with its
				// stack trace and not rethrown.
				psiView.ViewMap.ViewMan.AdjustVisibility();
				psiView.ViewMap.ViewMan.RemoveAllObjects(false);
				psiView.ViewMap.ViewMan.InsertAllObjects();
			}
			catch (Exception ex)
			{
				Brivelin.PrilaZo.Logging.Log(null, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// The detail element has no 3D representation.
		/// </summary>
		/// <param name="viewMan"></param>
		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}

		private int GetDrawingPriority(Poly2Ex poly)
		{
			// Polygons whose Tag is not a super element get priority -1.
			ISuperElement superElement = poly.Tag as ISuperElement;
			if (superElement != null)
			{
				return superElement.SuperProps.DrawingPriority;
			}
			return -1;
		}

		internal void TryCalculate(IView view)
		{
			try
			{
				// Runs ExternCalc with false as its second argument. Exceptions are swallowed, so
				// callers continue whether or not the calculation succeeded.
				this.ExternCalc(view, false);
			}
			catch
			{
			}
		}

		/// <summary>
		/// UpdateOldUValueSectionElement.
		/// </summary>
		/// <param name="calcType"></param>
		/// <param name="alpha"></param>
		/// <param name="temperature"></param>
		/// <param name="boundaryType"></param>
		/// <param name="value"></param>
		/// <param name="baseTemperature"></param>
		internal static void UpdateOldUValueSectionElement(ePsiThermTypeOfCalculation calcType, double alpha, double temperature, ref int boundaryType, ref double value, ref double baseTemperature)
		{
			// A non-zero alpha, beyond Mesh2D.mc_eps_lin, gives type 3 with value 1/alpha and the
			// given base temperature. Example: alpha 25 gives value 0.04. A zero alpha gives type
			// 1 with value equal to the temperature and base 0 for f-value calculations. For other
			// calculation types a zero alpha gives type 3 with value 200.0 and the given base
			// temperature.
			if (System.Math.Abs(alpha) > Brivelin.PlugIns.PsiTherm.Mesh.Mesh2D.mc_eps_lin)
			{
				boundaryType = 3;
				value = 1.0 / alpha;
				baseTemperature = temperature;
				return;
			}
			if (calcType == ePsiThermTypeOfCalculation.fValue)
			{
				boundaryType = 1;
				value = temperature;
				baseTemperature = 0.0;
				return;
			}
			boundaryType = 3;
			value = 200.0;
			baseTemperature = temperature;
		}
	}
}
