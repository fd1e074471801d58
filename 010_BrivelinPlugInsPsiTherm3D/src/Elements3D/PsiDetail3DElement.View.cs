using System;
using System.Collections.Generic;
using System.IO;
using System.Globalization;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyCore.Views;
using Brivelin.CyAEC.Elements;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CySolid;
using Brivelin.PrilaZo.Collections;
using DraraLio.Fem2DHeat.Plot;
using DortaRo.Elements.SlabElements;

using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Text;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue;
using Brivelin.PlugIns.PsiTherm3D.Forms;
using Brivelin.PlugIns.PsiTherm3D.Mesh;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
	/// <summary>
	/// The detail's view members (what its views show, its child views, the solid manager) and
	/// the files of its mesh, after the shape of 024's PsiDetailElement.
	/// </summary>
	public partial class PsiDetail3DElement
	{
		/// <summary>The detail's definitions (super elements, boundaries) are closed.</summary>
		[NonSerialized]
		private bool definitionsFinished;
		/// <summary>The detail holds the results of a calculation.</summary>
		[NonSerialized]
		private bool psiTherm3DCalced;

		#region View
		/// <summary>
		/// Shows or hides the detail and its child types in the view as the detail's settings say.
		/// </summary>
		public static void UpdateDrawing(IView psiView, PsiDetail3DProperties p)
		{
			try
			{
				if (psiView == null)
				{
					psiView = Brivelin.CyCore.Application.ActiveView;
				}
				SetTypeVisibilities(psiView.ViewMap.ViewMan.ViewVisibilities, p);
				// The objects are removed and inserted again after the visibility changes, so that
				// the view rebuilds its display lists.
				psiView.ViewMap.ViewMan.AdjustVisibility();
				psiView.ViewMap.ViewMan.RemoveAllObjects(false);
				psiView.ViewMap.ViewMan.InsertAllObjects();
			}
			catch (Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.Error);
			}
		}

		private static void SetTypeVisibilities(Visibility visi, PsiDetail3DProperties p)
		{
			SetTypeVisibility(visi, p.DrawDetailBox, typeof(PsiDetail3DElement));
			SetTypeVisibility(visi, p.DrawSuperElements, typeof(SuperSlabElement));
			SetTypeVisibility(visi, p.DrawSuperElements, typeof(SuperBarElement));
			SetTypeVisibility(visi, p.DrawSuperElements, typeof(GuideRoofElement));
			SetTypeVisibility(visi, p.DrawBoundary, typeof(BoundaryAreaElement));
			SetTypeVisibility(visi, p.DrawBoundary, typeof(BoundarySlabElement));
			SetTypeVisibility(visi, p.DrawUValueAreaElements, typeof(UValueAreaElement));
			SetTypeVisibility(visi, p.DrawFEMElements, typeof(PsiNetElement));
			SetTypeVisibility(visi, p.DrawFillColor, typeof(PsiColorElement));
			SetTypeVisibility(visi, p.DrawIsotherms, typeof(PsiIsoElement));
			SetTypeVisibility(visi, p.DrawLabels, typeof(TemperatureLabel));
			SetTypeVisibility(visi, p.DrawPrintBox, typeof(PsiPrintBoxElement));
			SetTypeVisibility(visi, p.DrawCollisionSolids, typeof(PsiCollisionElement));
		}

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
		/// A new view manager of the detail (a section or perspective) shows what the detail's
		/// settings say.
		/// </summary>
		public void ViewManChanged(ViewMan viewMan, bool firstcreate = false)
		{
			if (viewMan == null)
				return;
			SetTypeVisibilities(viewMan.ViewVisibilities, this.DetailProps);
			if (!firstcreate)
				viewMan.AdjustVisibility();
		}

		/// <summary>The 2D views of the document whose plot belongs to this detail.</summary>
		public List<BView2D> GetChildViews()
		{
			List<BView2D> views = new List<BView2D>();
			foreach (object obj in this.Document.DocumentGroup.BaseObjectList)
			{
				BView2D view2D = obj as BView2D;
				if (view2D == null)
					continue;
				Plot2DElement plot = Plot2DElement.GetPlotData2DFromFoil(view2D);
				if (plot != null && GetParentFromPlotElement(plot) == this)
					views.Add(view2D);
			}
			return views;
		}

		/// <summary>The detail's visualization is made again in each view (with its geometry on request).</summary>
		public void UpdateVisualization(bool withSolidGeometry)
		{
			if (withSolidGeometry)
				this.ConstructSolidGeometry();
			this.DisposeVisualizationObject(false);
			UpdateInSolidManager();
		}

		/// <summary>Removes the detail from the view managers and inserts it again.</summary>
		public void UpdateInSolidManager()
		{
			this.Document.ViewManRemove(this, false);
			this.Document.ViewManInsert(this, false);
		}

		/// <summary>The detail's 3D view (the plug-in's detail view manager), else the active view.</summary>
		public IView GetViewContainer()
		{
			foreach (object obj in this.Document.Views)
			{
				IView view = obj as IView;
				if (view != null && view.ViewMap != null && view.ViewMap.ViewMan.ViewManKey == PsiTherm3D.VIEMAN_PSIDETAIL3D_GUID)
					return view;
			}
			return Brivelin.CyCore.Application.ActiveView;
		}

		/// <summary>A changed detail: its geometry made again on request, the views updated.</summary>
		public void SetModified(bool withSolidGeometry)
		{
			UpdateVisualization(withSolidGeometry);
		}

		public void DefinitionsFinished(bool finished)
		{
			definitionsFinished = finished;
		}

		public void PsiTherm3DCalced(bool calced)
		{
			psiTherm3DCalced = calced;
		}
		#endregion

		/// <summary>The lines of the last calculation's protocol.</summary>
		[NonSerialized]
		private List<string> protocolLines = new List<string>();

		/// <summary>Shows the protocol of the detail's last calculation.</summary>
		public void ShowCalculationProtocol()
		{
			using (PsiTherm3DCalcProtocol dlg = new PsiTherm3DCalcProtocol())
			{
				if (protocolLines != null)
					dlg.Lines.AddRange(protocolLines);
				dlg.ButtonBreakShow = false;
				dlg.FillListView();
				dlg.ShowDialog();
			}
		}

		/// <summary>
		/// The box around the detail's super elements, in world coordinates or (inViewManCoordinates)
		/// in those of the view manager.
		/// </summary>
		public BBox3 GetBBox(ViewMan2D viewMan, bool inViewManCoordinates)
		{
			Vector3List points = new Vector3List();
			foreach (ISuperElement3D superElement in GetISuperElement3DCollection())
			{
				if (superElement.Solids == null)
					continue;
				foreach (Solid solid in superElement.Solids)
				{
					foreach (Poly3Ex face in solid.FacesPolys())
					{
						foreach (Vector3 p in face.Points)
							points.Add(inViewManCoordinates && viewMan != null ? viewMan.WCtoViewManC(p) : new Vector3(p));
					}
				}
			}
			return points.Count > 0 ? points.GetBBox() : new BBox3();
		}

		/// <summary>
		/// The temperature plot of the detail in a 2D view: each mesh element of the calculated
		/// detail cut with the view manager's plane (z = 0 in its coordinates), the cut polygon
		/// made of triangles whose corners carry the temperatures interpolated along the cut
		/// edges. Null before a calculation.
		/// </summary>
		internal PlotElementList OwnPlotForViewManager(ViewMan2D viewMan)
		{
			if (viewMan == null || !IsCalculated())
				return null;
			BaseList<MeshNode> coords = dataMacroMesh.coords;
			PlotList<PlotElementBase> elements = new PlotList<PlotElementBase>();
			float minX = float.MaxValue, minY = float.MaxValue, maxX = float.MinValue, maxY = float.MinValue;
			float minT = float.MaxValue, maxT = float.MinValue;
			foreach (MacroBaseEle ele in GetMacroElements())
			{
				int n = ele.nodes.Length;
				Vector3[] p = new Vector3[n];
				for (int i = 0; i < n; i++)
					p[i] = viewMan.WCtoViewManC(coords[ele.nodes[i]].coord);
				// The points where the element's node pairs cross the plane, in the plane's x/y.
				List<HeatNode> cut = new List<HeatNode>();
				for (int i = 0; i < n; i++)
				{
					for (int j = i + 1; j < n; j++)
					{
						double zi = p[i].z, zj = p[j].z;
						if ((zi > 0 && zj > 0) || (zi < 0 && zj < 0) || zi == zj)
							continue;
						double f = zi / (zi - zj);
						double ti = coords[ele.nodes[i]].temperature, tj = coords[ele.nodes[j]].temperature;
						cut.Add(new HeatNode(p[i].x + f * (p[j].x - p[i].x), p[i].y + f * (p[j].y - p[i].y), ti + f * (tj - ti)));
					}
				}
				List<HeatNode> hull = ConvexHull(cut);
				for (int i = 1; i + 1 < hull.Count; i++)
					elements.Add(new PlotTriangleElement(hull[0], hull[i], hull[i + 1], new HeatNode(0f, 0f, 0f), ele.matID));
				foreach (HeatNode node in hull)
				{
					minX = Math.Min(minX, node.X); maxX = Math.Max(maxX, node.X);
					minY = Math.Min(minY, node.Y); maxY = Math.Max(maxY, node.Y);
					minT = Math.Min(minT, node.temperature); maxT = Math.Max(maxT, node.temperature);
				}
			}
			if (elements.Count < 1)
				return null;
			PlotElementList plot = new PlotElementList(elements);
			plot.fillColorType = 1;
			plot.minT = minT;
			plot.maxT = maxT;
			// The colour scale spans 1000 steps over the temperature range, as 015's 2D plot has it.
			plot.scaleT = maxT > minT ? 1000f / (maxT - minT) : 1f;
			plot.minX = minX;
			plot.minY = minY;
			plot.sizeX = maxX - minX;
			plot.sizeY = maxY - minY;
			return plot;
		}

		/// <summary>
		/// The tool tip of the detail's elements in a 2D view with a temperature plot: the place
		/// under the cursor and the temperature of the plot's nearest node (as 024's detail has
		/// it); null elsewhere.
		/// </summary>
		public ObjectToolTipInfo GetSuperElementToolTipInfo(System.Drawing.Point point, ViewMapGeo viewMap)
		{
			ViewMap2D viewMap2D = viewMap as ViewMap2D;
			if (viewMap2D == null)
				return null;
			Plot2DElement plot = Plot2DElement.GetPlotData2DFromFoil(viewMap2D.ViewFoil);
			PlotElementList femPlot = plot == null ? null : plot.OwnPlotForViewManager(viewMap2D.ViewMan2D);
			if (femPlot == null)
				return null;
			Vector2 vector = viewMap2D.DCtoViewManC(point);
			HeatNode heatNode = femPlot.FindNearestNode(vector.x, vector.y, 0.1);
			if (heatNode == null)
				return null;
			ObjectToolTipInfo info = new ObjectToolTipInfo();
			info.ToolTipText = string.Format("{0:F3} / {1:F3}: {2:F2} °C", vector.x, vector.y, heatNode.temperature);
			return info;
		}

		/// <summary>The convex hull of the points, counter-clockwise (monotone chain); fewer than three give none.</summary>
		private static List<HeatNode> ConvexHull(List<HeatNode> points)
		{
			List<HeatNode> hull = new List<HeatNode>();
			if (points.Count < 3)
				return hull;
			points.Sort((a, b) => a.X != b.X ? a.X.CompareTo(b.X) : a.Y.CompareTo(b.Y));
			for (int pass = 0; pass < 2; pass++)
			{
				int start = hull.Count;
				for (int k = 0; k < points.Count; k++)
				{
					HeatNode pt = points[pass == 0 ? k : points.Count - 1 - k];
					while (hull.Count >= start + 2 && Cross(hull[hull.Count - 2], hull[hull.Count - 1], pt) <= 0)
						hull.RemoveAt(hull.Count - 1);
					hull.Add(pt);
				}
				hull.RemoveAt(hull.Count - 1);
			}
			return hull.Count < 3 ? new List<HeatNode>() : hull;
		}

		private static double Cross(HeatNode o, HeatNode a, HeatNode b)
		{
			return (a.X - o.X) * (b.Y - o.Y) - (a.Y - o.Y) * (b.X - o.X);
		}

		/// <summary>
		/// The detail's point value from its stored chi lists: L3D (heat flow from inside per
		/// kelvin) less the sums U*A*F and psi*l*F. False while the calculation gives no L3D.
		/// </summary>
		public bool CalculatePsiValueFromChi()
		{
			PsiDetail3DProperties props = this.DetailProps;
			resultsPsiCalc.SumUxAxF = props.ChiUValueList.Sum;
			resultsPsiCalc.SumPSIxLxF = props.ChiPsiValueList.Sum;
			double l3D = resultsPsiCalc.L3D;
			if (l3D == -999)
				return false;
			resultsPsiCalc.ChiValue = l3D - resultsPsiCalc.SumUxAxF - resultsPsiCalc.SumPSIxLxF;
			return true;
		}

		/// <summary>The edges of the box around the detail's super elements (guides of the 3D tools).</summary>
		public Line3List GridLines
		{
			get
			{
				Line3List lines = new Line3List();
				BBox3 box = GetBBox(null, false);
				if (box.min.GetDistanceTo(box.max) < 1E-09)
					return lines;
				double[] xs = { box.min.x, box.max.x }, ys = { box.min.y, box.max.y }, zs = { box.min.z, box.max.z };
				foreach (double y in ys)
					foreach (double z in zs)
						lines.Add(new Line3(xs[0], y, z, xs[1], y, z));
				foreach (double x in xs)
					foreach (double z in zs)
						lines.Add(new Line3(x, ys[0], z, x, ys[1], z));
				foreach (double x in xs)
					foreach (double y in ys)
						lines.Add(new Line3(x, y, zs[0], x, y, zs[1]));
				return lines;
			}
		}

		/// <summary>The coordinate axes through the origin, over the box around the detail (guides of the 3D tools).</summary>
		public Line3List AxisLines
		{
			get
			{
				Line3List lines = new Line3List();
				BBox3 box = GetBBox(null, false);
				if (box.min.GetDistanceTo(box.max) < 1E-09)
					return lines;
				lines.Add(new Line3(box.min.x, 0, 0, box.max.x, 0, 0));
				lines.Add(new Line3(0, box.min.y, 0, 0, box.max.y, 0));
				lines.Add(new Line3(0, 0, box.min.z, 0, 0, box.max.z));
				return lines;
			}
		}

		#region Macro elements
		/// <summary>The macro elements of the detail's super elements that are no holes.</summary>
		public List<MacroBaseEle> GetMacroElements()
		{
			return GetMacroElements(false);
		}

		/// <summary>The macro elements of the detail's hole super elements.</summary>
		public List<MacroBaseEle> GetMacroHoleElements()
		{
			return GetMacroElements(true);
		}

		private List<MacroBaseEle> GetMacroElements(bool holes)
		{
			List<MacroBaseEle> list = new List<MacroBaseEle>();
			foreach (ISuperElement3D superElement in GetISuperElement3DCollection())
			{
				if (superElement.SuperProps == null || superElement.SuperProps.IsHole != holes || superElement.MeshMacroEleList == null)
					continue;
				foreach (MacroBaseEle ele in superElement.MeshMacroEleList)
					list.Add(ele);
			}
			return list;
		}

		/// <summary>The boundary areas and boundary slabs of the detail.</summary>
		public List<AECElement> GetMacroBoundingElements()
		{
			List<AECElement> list = new List<AECElement>();
			foreach (AECElement child in this.Children)
			{
				if (child is BoundaryAreaElement || child is BoundarySlabElement)
					list.Add(child);
			}
			return list;
		}
		#endregion

		#region Files
		/// <summary>
		/// The base name of the mesh files: beside the document (in the temp folder for a
		/// document not saved yet), the generator's part the mesh files replace at its end.
		/// </summary>
		public string GetMeshFileName(bool parabolic)
		{
			return GetFileBase(true) + MESH3DC.ResString[8724];
		}

		/// <summary>
		/// The result file of the detail: in the working folder (true) or beside the document
		/// (false).
		/// </summary>
		public string psi60OutPath(bool working)
		{
			return GetFileBase(working) + A.CLL.L(0x2214);
		}

		private string GetFileBase(bool working)
		{
			string docFile = this.Document.DocumentFileName;
			string name = string.IsNullOrEmpty(docFile) ? this.ObjectGuid.ToString() : Path.GetFileNameWithoutExtension(docFile);
			string folder = working || string.IsNullOrEmpty(docFile) ? Path.GetTempPath() : Path.GetDirectoryName(docFile);
			return Path.Combine(folder, name + "_" + this.ObjectGuid.ToString("N"));
		}

		/// <summary>
		/// The solver's input files of the mesh (nodes, elements, materials: the names the mesh
		/// generator writes), the boundary file FileOut writes and the result file the mesh reads
		/// back.
		/// </summary>
		public string[] GetResultFromNodalNetwork(bool parabolic)
		{
			string postfix = GetMeshFileName(parabolic);
			return new string[]
			{
				postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[28789]),
				postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[28814]),
				postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[28845]),
				psi60OutPath(true),
				postfix.Replace(MESH3DC.ResString[8724], MESH3DC.ResString[8737])
			};
		}

		/// <summary>
		/// Writes the boundary file of the solver (015's reader: the sections by their table id,
		/// then the boundary faces of the mesh): an adiabatic section takes no flux, a section
		/// with a surface resistance its coefficient and temperature, one without a resistance its
		/// temperature (of the psi or the f calculation). A face of the mesh border that lies on a
		/// boundary area or slab gets that boundary's first section; other faces stay adiabatic.
		/// </summary>
		public bool FileOut(bool parabolic)
		{
			if (dataMacroMesh == null)
				return false;
			bool fValue = DetailProps.CalcType == ePsiTherm3DTypeOfCalculation.fValue;
			List<SlabNcBaseElement> boundaries = new List<SlabNcBaseElement>();
			List<Boundary4108Entry> sections = new List<Boundary4108Entry>();
			foreach (AECElement child in this.Children)
			{
				Boundary4108Entry[] entries = child is BoundaryAreaElement ? ((BoundaryAreaElement)child).GetBoundaryEntries()
					: child is BoundarySlabElement ? ((BoundarySlabElement)child).GetBoundaryEntries() : null;
				if (entries == null || entries.Length < 1 || entries[0].id < 1)
					continue;
				boundaries.Add((SlabNcBaseElement)child);
				sections.Add(entries[0]);
			}
			int count = 0;
			foreach (Boundary4108Entry entry in sections)
				count = Math.Max(count, entry.id);
			List<string> faces = new List<string>();
			foreach (MacroBaseEle ele in GetMacroElements())
			{
				MacroSolidSurface[] eleFaces = ele.GetFaces();
				if (eleFaces == null)
					continue;
				foreach (MacroSolidSurface face in eleFaces)
				{
					if (!dataMacroMesh.IsOnBoundary(face))
						continue;
					Vector3 center = new Vector3();
					foreach (int i in face.indexList)
						center += dataMacroMesh.coords[i].coord;
					center /= face.indexList.Length;
					for (int b = 0; b < boundaries.Count; b++)
					{
						if (MacroBaseEle.IsPointOnPolyEx(center, boundaries[b].FacesPolys) == null)
							continue;
						string line = (faces.Count + 1).ToString(CultureInfo.InvariantCulture) + " " + sections[b].id.ToString(CultureInfo.InvariantCulture);
						foreach (int i in face.indexList)
							line += " " + (i + 1).ToString(CultureInfo.InvariantCulture);
						faces.Add(line);
						break;
					}
				}
			}
			using (StreamWriter sw = new StreamWriter(psi60OutPath(true)))
			{
				sw.WriteLine(count.ToString(CultureInfo.InvariantCulture));
				for (int id = 1; id <= count; id++)
				{
					Boundary4108Entry entry = sections.Find(e => e.id == id);
					double temp = entry == null ? 0 : (fValue ? entry.fTemp : entry.psiTemp);
					double rs = entry == null ? 0 : (fValue ? entry.fRs : entry.psiRs);
					if (entry == null || entry.type == BoundaryType.adiabat)
						sw.WriteLine(string.Format(CultureInfo.InvariantCulture, "{0} 2 0 0", id));
					else if (rs > 1E-09)
						sw.WriteLine(string.Format(CultureInfo.InvariantCulture, "{0} 3 {1} {2}", id, 1.0 / rs, temp));
					else
						sw.WriteLine(string.Format(CultureInfo.InvariantCulture, "{0} 1 {1} 0", id, temp));
				}
				sw.WriteLine(faces.Count.ToString(CultureInfo.InvariantCulture));
				foreach (string line in faces)
					sw.WriteLine(line);
			}
			return true;
		}

		/// <summary>Writes the mesh of the detail to its files; false without a mesh.</summary>
		public bool MashFileOut(bool parabolic)
		{
			if (mesh3D == null || dataMacroMesh == null)
				return false;
			return mesh3D.WriteMeshToFiles(dataMacroMesh, parabolic);
		}

		/// <summary>
		/// The model step PsiTherm3D.CalculateHeatFlow runs after the mesh and boundary files are
		/// written and before the heat flow (its result unchecked). Nothing in the sources says what
		/// the model computes; this reports whether the detail's calculation model is ready: it has
		/// its mesh and the solver's input files (GetResultFromNodalNetwork without the result file).
		/// </summary>
		public bool CalculateKbKepsModell()
		{
			if (mesh3D == null || dataMacroMesh == null)
				return false;
			string[] files = GetResultFromNodalNetwork(true);
			for (int i = 0; i < files.Length - 1; i++)
				if (!File.Exists(files[i]))
					return false;
			return true;
		}
		#endregion
	}
}
