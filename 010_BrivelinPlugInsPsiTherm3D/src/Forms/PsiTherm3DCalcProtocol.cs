/*
 * Runs a 3D heat-conduction calculation for a parent PsiDetail3DElement on a BackgroundWorker and
 * shows its progress as lines in a list box. Load creates and wires the worker only when a parent
 * is set. A timer then starts the worker once. DoWork builds and solves a HeatConduction3D, copies
 * node temperatures and boundary heat flows into the parent's MacroMesh, and stores the flow
 * totals in ResultsPsiCalc. Each progress report carries a MeFemEventArgs, and its description
 * string selects which localized line the UI thread writes; the last report passes the parent back
 * so the results table and summaries get printed.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Brivelin.PlugIns.PsiTherm3D.Mesh;
using Brivelin.CyGUI;
using DraraLio;
using DraraLio.Fem3DHeat;
using DraraLio.FemTopology;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Brivelin.PlugIns.PsiTherm3D.Elements3D;
using Brivelin.PlugIns.PsiTherm3D.Printout;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using System.ComponentModel;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
	public class PsiTherm3DCalcProtocol : System.Windows.Forms.Form
	{
		public PsiTherm3DCalcProtocol()
		{
			InitializeComponent();
			// The label's designer text is kept as the prefix for the "Schritt 2/2" temperature
			// display, and the label stays empty until that report arrives.
			strCalculationRunning = ultraLabelCalculationRunning.Text;
			ultraLabelCalculationRunning.Text = "";
		}		

		/// <summary>
		/// Variablendefinitionen
		/// </summary>		
		private bool m_ShowInteractiv = false;					
		/// <summary>
		/// Only FillListView reads this list, and callers fill it through Lines to show a stored
		/// protocol rather than a running calculation.
		/// </summary>
		private List<string> m_stringLines = new List<string>();
		/// <summary>
		/// Both visibility flags are applied to the buttons in the Layout handler, so they must be
		/// set before the form lays itself out.
		/// </summary>
		private bool m_ButtonBreakShow = true; 
		private bool m_ButtonContinueShow = true;
		private string strCalculationRunning = "";

		/// <summary>
		/// Only a form built with a parent creates and starts a worker in Load.
		/// </summary>
		public PsiTherm3DCalcProtocol(PsiDetail3DElement parentDetail)
			: this()
		{
			m_parent = parentDetail;
		}


		PsiDetail3DElement m_parent = null;
		System.ComponentModel.BackgroundWorker worker = null;
		/// <summary>
		/// Set at the start of DoCalculation, so the DoWorkEventArgs property is null until the
		/// worker has started.
		/// </summary>
		private DoWorkEventArgs m_e;
		public BackgroundWorker Worker { get { return worker; } }
		internal DoWorkEventArgs DoWorkEventArgs { get { return m_e; } }
		/// <summary>
		/// lStart and MaxTemperature are static, so every instance of the form shares them. lStart
		/// is set by the "Start" report and read when the elapsed time is printed. MaxTemperature
		/// is set by "Solver fortschritt" and shown by "Schritt 2/2".
		/// </summary>
		static long lStart;
		static double MaxTemperature = 0;
		void worker_DoWork(object sender, DoWorkEventArgs e)
		{
			// Exceptions from the calculation are passed on, so RunWorkerCompleted gets them
			// as Error.
			bool b = DoCalculation(e);
			// A false return from DoCalculation marks the run as cancelled, and RunWorkerCompleted
			// then takes its Cancelled branch.
			if (!b)
				e.Cancel = true;
		}
		void worker_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			MeFemEventArgs ea = e.UserState as MeFemEventArgs;
			// Reports whose UserState is not a MeFemEventArgs are ignored.
			if (ea == null)
				return;
			string strDescr = ea.description;
			switch (strDescr)
			{
				case "Start":
					lStart = DateTime.Now.Ticks;
					// ResWrLn displays only the resource text found by the number or key; the
					// German first argument is never written to the list.
					ResWrLn("Die Berechnung wird gestartet", 79);
					ResWrLn("Netz wird erstellt", 80);
					break;
				case "Daten eingelesen":
					ResWrLn("Daten eingelesen", 81);				
					break;
				case "Netz erstellt":
					ResWrLn("Netz erstellt", 82);
					break;
				case "Gleichungssystem aufstellen":
					ResWrLn("Gleichungssystem aufstellen", 83);
					break;
				case "NextSkip":
					Writeln("");
					break;
				case "Gleichungssystem aufgestellt":
					ResWrLn("Die Gleichungssystemmatrix ist aufgestellt. Die Gleichungssystem werden jetzt gelöst. Dies kann einige Minuten dauern.", "GleichungssystemWirdGeloest");
					ResWrLn("Die Lösung folgt direkt. Das Schreiben der Ergebnisse in das AutoCAD-Projekt kann dann noch einige Zeit dauern.", "LoesungFolgtDirekt");
					break;
				case "Matrix solver prepared":
					FemBaseStructure fbs = ea.sender as FemBaseStructure;
					if (fbs != null)
					{
						// ResWr and Write append to the last existing line, so an empty line is
						// added first. The two counts are then joined between resource fragments
						// on that line.
						Writeln("");
						ResWr("Das aktuelle Netz besteht aus ", "NetzBestehtAus");
						Write(fbs.CntNodes.ToString());
						ResWrLn(" Elementen und ", 84);
						Write(fbs.CntElements.ToString());
						ResWrLn(" Knoten.", "ElementeUndKnoten");
						ScrollToLastLine();
					}
					break;
				case "Solver next step":
					// ResWr appends to the current last line, so repeated reports lengthen one
					// line instead of adding new ones.
					ResWr("Berechnung läuft ", "BerechnungLaeuft");
					ScrollToLastLine();
					break;
				case "Gleichungssystem geloest":
					ResWrLn("Das Gleichungssystem ist gelöst.", "GleichungssystemGeloest");
					break;
				case "Solver fortschritt":
					// The unboxing cast needs ea.data to be a boxed double.
					MaxTemperature = (double)ea.data;
					break;
				case "Schritt 1/2":
					annotateProgress(ea);
					ScrollToLastLine();
					break;
				case "Schritt 2/2":
					try
					{
						double dMaxSecTemp = (double)ea.data;
						// With dMaxSecTemp 21.456 and MaxTemperature 20, the label reads "<prefix>
						// 21.46 °C / 20.00 °C". A data value that is not a boxed double is
						// swallowed by the empty catch.
						ultraLabelCalculationRunning.Text = String.Format("{0} {1:0.00} °C / {2:0.00} °C", new object[] { strCalculationRunning, dMaxSecTemp, MaxTemperature });
					}
					catch
					{
					}
					break;
				case "Daten auf 3D geschriebeng":
					try
					{
						// The reported count is reduced by 2 before display; for example, 1002 is
						// shown as "1000" appended to the resource text.
						int outputIntervist = (int)ea.data - 2;
						ResWrLn("Netzwerte werden auf Zeichnungselemente mit insgesamt {0} Einzelpunkten", "ZeichnungselementeMit", outputIntervist.ToString());
						ScrollToLastLine();
					}
					catch
					{
					}
					break;
				case "Ergebnisse werden ausgewertet.":
					ResWrLn("Auswertung der Ergebnisse.", "AuswertungErgebnisse");
					Writeln("");
					ScrollToLastLine();
					break;
				case "Ergebnisse auf Zeichnung geschrieben":
					// ea.data is the PsiDetail3DElement sent by the final report in DoCalculation.
					// This case prints the boundary table, the flow sum, both psi totals and the
					// elapsed time.
					PsiDetail3DElement psiDetail = ea.data as PsiDetail3DElement;
					WriteResultsToOutlog(psiDetail.DataMacroMesh.heatFlows);
					WriteSummaryIntoOutlog(psiDetail.DataMacroMesh.heatFlows);
					WriteResultsTheCalculationPsiTherm(psiDetail.ResultsPsiCalc.TotalHeatFlowBase, psiDetail.ResultsPsiCalc.TotalHeatFlowFromInside);
					// The elapsed time is measured from lStart in 100-ns ticks. A 90-second run
					// prints 0 days, 0 hours, 1 minute and 30 seconds.
					TimeSpan tsdt = new TimeSpan(DateTime.Now.Ticks - lStart);
					string strtt = string.Format(ResourceHelper.GetString("Die Berechnung dauerte ") + "{0} Tage {1} Stunden {2} Minuten {3} Sekunden", new object[] { tsdt.Days.ToString(), tsdt.Hours.ToString(), tsdt.Minutes.ToString(), tsdt.Seconds.ToString() });
					this.Writeln(strtt);
					Writeln("");
					ScrollToLastLine();
					break;
				case "NextStructStep":
					// The selection only moves once the list holds more than 10 lines, the same
					// rule ScrollToLastLine uses.
					if (ultraListViewLines.Items.Count > 10)
						ultraListViewLines.SelectedIndex = ultraListViewLines.Items.Count - 1;
					break;
				case "Write(text)":
					Writeln(ea.data as string);
					break;
			}
		}



		/// <summary>
		/// Writes a line only when the interval count is a multiple of 100 and greater than 1. For
		/// example, 300 gives ".300" followed by the resource text, while 0 and 150 print nothing.
		/// Data that is not a boxed int is swallowed by the catch.
		/// </summary>
		private void annotateProgress(MeFemEventArgs eventArgs)
		{
			try
			{
				string strText = ResourceHelper.GetString("IntervallBerechnet");
				double intervall = (int)eventArgs.data;
				if (intervall % 100 == 0)
				{
					if (intervall > 1)
					{
						this.Writeln("." + intervall.ToString() + strText);
					}
				}
			}
			catch
			{
			}
		}

		void worker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			// One message is shown for each outcome, and the error text is added when the work
			// threw. A successful run enables the continue button and disables break; an error or
			// a cancel leaves break enabled.
			if (e.Error != null)
			{
				MessageBox.Show(ResourceHelper.GetString("mog ") + " " + e.Error.Message);
			}
			else if (e.Cancelled)
			{
				MessageBox.Show(ResourceHelper.GetString("mog "));
			}
			else
			{
				MessageBox.Show(ResourceHelper.GetString("mog "));
			}
			bool bSucceeded = e.Error == null && !e.Cancelled;
			ultraButtonBreakPsiCalc.Enabled = !bSucceeded;
			ultraButtonContinueToCAD.Enabled = bSucceeded;
		}

		private void WriteResultsToOutlog(List<BoundaryFlowEntry3D> list)
		{
			try
			{
				// Flows and areas use scientific notation with 4 decimals. The medium temperature
				// uses 3 fixed decimals and Rsi uses 5. Adiabatic entries omit the last two
				// columns.
				string format = " {0} / {1} / Wärmestrom {2,10:E4} [W] / Fläche {3,10:E4} [m2] / T Medium {4,13:f3} [°C] / Rsi {5,10:f5} [m2K/W]";
				string formatAdiabat = " {0} / {1} / Wärmestrom {2,10:E4} [W] / Fläche {3,10:E4} [m2]";

				ResWrLn("Wärmestromberechnung über die 2D-Randflächen:", "WaermestromDie2DRandfl");
				ResWrLn("Sec  Typ   Wärmestrom       Fläche     T Medium    Rsi", "SecTypWaermestrom");
				ResWrLn("-----------------------------------------------------", "_____________________________________________________");


				// Any exception ends the table silently at the failing entry, because of the outer
				// empty catch.
				foreach (BoundaryFlowEntry3D item in list)
				{
					if (item.typ == (int)BoundaryType.adiabat)
					{
						Writeln(String.Format(formatAdiabat, new object[] {
							item.sec,
							item.GetTypName(),
							item.q, 
							item.area}));
					}
					else
					{
						Writeln(String.Format(format, new object[] {
							item.sec,
							item.GetTypName(),
							item.q, 
							item.area,
							item.tem,
							item.rs}));
					}
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Sums q over every entry, adiabatic ones included. For example, flows 3.0, -2.5 and 0
		/// print 0.5 W. Nothing is printed if any entry has type N.
		/// </summary>
		private void WriteSummaryIntoOutlog(List<BoundaryFlowEntry3D> list)
		{
			try
			{
				// wir werten nur aus, wenn keine "N" Elemente gegeben sind.
				bool NElement = false;
				
				double gesStrom = 0;
				foreach (BoundaryFlowEntry3D item in list)
				{
					gesStrom += item.q;
					if ((int)item.typ == (int)BoundaryType.N)
					{
						NElement = true;
					}
				}
				if (NElement)
					return;
				Writeln(String.Format(ResourceHelper.GetString("Gesamtsummer aller Wärmeströme {0} [W]"), gesStrom));
				Writeln("");
			}
			catch
			{
			}
		}

		/// <summary>
		/// value is TotalHeatFlowBase (all positive non-adiabatic flows), and value2 is
		/// TotalHeatFlowFromInside (positive flows of inside-type sections only).
		/// </summary>
		private void WriteResultsTheCalculationPsiTherm(double value, double value2)
		{
			try
			{
				Writeln(String.Format(ResourceHelper.GetString("Psi-Berechnung nach Basis Ti-Te {0} [W]"), value));
				Writeln("");
				Writeln(String.Format(ResourceHelper.GetString("Psi-Berechnung nach Basis innen {0} [W]"), value2));
				Writeln(String.Format(ResourceHelper.GetString(""), new object[0]));
			}
			catch
			{
			}
		}

		/// <summary>
		/// Runs on the worker thread. It reads the network, solves, copies results into the mesh
		/// and computes totals, then reports to the UI thread. Each false return means the run ends
		/// as cancelled.
		/// </summary>
		private bool DoCalculation(DoWorkEventArgs e)
		{
			m_e = e;
			PsiDetail3DElement psiDetail = m_parent;
			HeatConduction3D hc = new HeatConduction3D(worker, e);
			if (hc.ReadFromPsiTherm3D(m_parent.GetResultFromNodalNetwork(true)) == false)
				return false;

			if (hc.Solve() == false)
				return false;

			MacroMesh mesh = psiDetail.DataMacroMesh;
			if (mesh != null)
			{
				for (int k = 0; k < mesh.coords.Count; k++)
				{
					// Solver nodes are numbered from 1, so mesh coordinate k takes the temperature
					// of node k + 1.
					mesh.coords[k].temperature = hc.GetTemperature(k + 1);
				}
			}


			// A missing mesh ends the run as cancelled even though solving succeeded.
			if (mesh == null)
				return false;

			// generiere die Liste der WaermestroemeInPsi-Report
			mesh.heatFlows.Clear();

			// Boundary sections are numbered 1..n, and their entries are appended to heatFlows in
			// that order.
			int n = hc.CntBoundarySections;
			for (int i = 1; i <= n; i++)
			{
				mesh.heatFlows.Add(hc.GetBoundaryFlowEntry3D(i));
			}

			bool bwrit = hc.WriteResults();

			double sumHeat = 0;
			double areaFromInside = 0;
			double areaOutside = 0;
			double areaToOutside = 0;
			double areaNeutral = 0;

			double qposAll = 0;

			foreach (BoundaryFlowEntry3D item in mesh.heatFlows)			
			{ // die Psis nach der Temperautr berechnen				
				if (item.typ == (int)BoundaryType.adiabat)
					continue;

				sumHeat += item.q;
				// Adiabatic entries are skipped. A q above 1E-08 adds q to areaFromInside and
				// qposAll, and adds the area to areaOutside. A q below -1E-06 adds the area to
				// areaToOutside. Anything in between, such as 5E-07, counts as neutral area.
				if (item.q > 1E-08) // Fluss nach Innen
				{
					areaFromInside += item.q; 
					qposAll += item.q;
					areaOutside += item.area;
				}
				else if (item.q < -0.000001) // Fluss nach außen
				{
					areaToOutside += item.area;
				}
				else
				{
					areaNeutral += item.area;
				}
			}

			List<Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys.BoundaryTypesTemp> boundaryPsiDefs;
			boundaryPsiDefs = psiDetail.GetBoundaryDefinitions();
			double PsiWaerme = 0;
			// PsiWaerme adds positive q only for entries whose section belongs to an inside or
			// insideFree definition. Entries with no matching definition add nothing.
			foreach (BoundaryFlowEntry3D bfe2 in mesh.heatFlows)
			{
				Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys.BoundaryTypesTemp bt = findBoundaryType(boundaryPsiDefs, bfe2);
				if (bt != null)
				{
					switch (bt.BoundType)
					{
						case BoundaryType.inside:
						case BoundaryType.insideFree:
							if (bfe2.q > 0.00000001)
								PsiWaerme += bfe2.q;
							break;
						case BoundaryType.rsValue:
						case BoundaryType.outsideFree:
						case BoundaryType.outside:
						case BoundaryType.outsidet:
						case BoundaryType.adiabat:
						case BoundaryType.N:
						case BoundaryType.notDefined:
							break;
						default:
							// Any boundary type not listed above trips the assertion in debug
							// builds.
							System.Diagnostics.Debug.Assert(false);
							break;
					}

				}
				continue;
			}
			psiDetail.ResultsPsiCalc.TotalHeatFlowBase = areaFromInside;
			psiDetail.ResultsPsiCalc.TotalHeatFlowFromInside = PsiWaerme;

			// Appends one Boundary3DItem per heat-flow entry to BoundaryListPsiValues, sorted by
			// section number.
			printSortedAgainstPsiBoundaryDef(mesh.heatFlows, psiDetail.ResultsPsiCalc.BoundaryListPsiValues);

			double dMinTemp = double.MaxValue;
			double dMaxTemp = double.MinValue;
			// The spread covers non-adiabatic entries only. Temperatures 20 and -5 give 25, and a
			// list with no such entries gives 0.
			foreach (var boundaryTemp in psiDetail.ResultsPsiCalc.BoundaryListPsiValues)
			{
				if(!boundaryTemp.IsAdiabat)
				{
					dMinTemp = Math.Min(dMinTemp, boundaryTemp.Temperature);
					dMaxTemp = Math.Max(dMaxTemp, boundaryTemp.Temperature);
				}
			}
			if (dMinTemp < double.MaxValue && dMaxTemp > double.MinValue)
			{
                psiDetail.ResultsPsiCalc.MaxDeltaTemperature = dMaxTemp - dMinTemp;
			}
			else
			{
				psiDetail.ResultsPsiCalc.MaxDeltaTemperature = 0;
			}

			// Sent from the worker thread; the UI handler uses psiDetail to print the results.
			worker.ReportProgress(0, new MeFemEventArgs("Ergebnisse auf Zeichnung geschrieben", this, psiDetail));
			hc.ClearData();
			hc = null;
			MeshSuperElement.ClearGCMemory();
			return true;
		}


		/// <summary>
		/// Copies each heat-flow entry into a Boundary3DItem, then shell-sorts the whole list by
		/// Number. The gaps run from n/2 down to 1, so n = 5 uses gaps 2 and 1. The sort is not
		/// stable, so entries with equal numbers may swap.
		/// </summary>
		private static void printSortedAgainstPsiBoundaryDef(List<BoundaryFlowEntry3D> heatFlows, BaseList<Brivelin.PlugIns.PsiTherm3D.Printout.Boundary3DItem> pListBoundary)
		{
			foreach (BoundaryFlowEntry3D bfe in heatFlows)
			{
				Boundary3DItem bfeTemp = new Boundary3DItem();
				bfeTemp.HeatFlow_q = bfe.q;
				bfeTemp.Area = bfe.area;
				bfeTemp.Number = bfe.sec;
				bfeTemp.Rs = bfe.rs;
				bfeTemp.Temperature = bfe.tem;
				bfeTemp.Typ = bfe.GetTypName();
				bfeTemp.IsAdiabat = (bfe.typ == (int)BoundaryType.adiabat);
				pListBoundary.Add(bfeTemp);
			}

			// sort by .Number
			int n = pListBoundary.Count;
			for (int gap = n / 2; gap > 0; gap /= 2)
			{
				for (int i = gap; i < n; i++)
				{
					for (int j = i - gap; j >= 0 && pListBoundary[j].Number > pListBoundary[j + gap].Number; j -= gap)
					{
						int k = j + gap;
						Boundary3DItem tmp = pListBoundary[j];
						pListBoundary[j] = pListBoundary[k];
						pListBoundary[k] = tmp;
					}
				}
			}
		}


		/// <summary>
		/// Returns the first definition whose WL() entries contain an id equal to the section
		/// number, so earlier definitions win when two list the same id. A negative section returns
		/// null, and so does a section no definition lists.
		/// </summary>
		private static Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys.BoundaryTypesTemp findBoundaryType(
			List<Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys.BoundaryTypesTemp> boundaryPsiDefs, BoundaryFlowEntry3D bfe2)
		{
			if (bfe2.sec < 0)
				return null;	// keine echte Sektion, sondern eine von außen gesetzte Temperatur auf einem Knoten
			foreach (Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys.BoundaryTypesTemp bt in boundaryPsiDefs)
			{
				foreach (Boundary4108Entry entry in bt.WL())
				{
					if (entry.id == bfe2.sec)
						return bt;
				}
			}
			return null;
		}

		private void ultraButtonBreakPsiCalc_Click(object sender, EventArgs e)
		{
			if (worker != null)
			{//unmangaged Abbruch der Berechnung
				// CancelAsync only sets a request flag; the work stops only where the running
				// calculation checks CancellationPending.
				worker.CancelAsync();
			}
			Close();
			this.DialogResult = DialogResult.Abort;
		}

		private void ultraButtonContinueToCAD_Click(object sender, EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
		}

		private void ultraButtonSkipPsiCalc_Click(object sender, EventArgs e)
		{
			// The continue button is wired to this handler. It requests a cancel and closes the
			// form with OK.
			if (worker != null)
			{//unmangaged Abbruch der Berechnung
				worker.CancelAsync();
			}
			Close();
			this.DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Copies the list box items that are strings, in display order.
		/// </summary>
		public List<string> GetProtoLines()
		{
			List<string> list = new List<string>();
			for (int i = 0; i < ultraListViewLines.Items.Count; i++)
			{
				string str = ultraListViewLines.Items[i] as String;
				if (str != null)
					list.Add(str);
			}
			return list;
		}


		/// <summary>
		/// Replaces the displayed lines with Lines and selects the last one. For an empty list the
		/// index is -1, which leaves nothing selected.
		/// </summary>
		public void FillListView()
		{
			ultraListViewLines.Items.Clear();
			ultraListViewLines.ScrollAlwaysVisible = true;
			foreach (string text in m_stringLines)
			{
				ultraListViewLines.Items.Add(text);
			}
			int n;
			n = ultraListViewLines.Items.Count - 1;
			ultraListViewLines.SelectedIndex = n;
		}

		private void PsiTherm3DCalcProtocolForm_FormClosing(object sender, FormClosingEventArgs e)
		{
			// Closing the form in any way requests a cancel of a running calculation.
			if (worker != null)
			{//unmangaged Abbruch der Berechnung
				worker.CancelAsync();
			}
		}

		private void PsiTherm3DCalcProtocol_Load(object sender, EventArgs e)
		{
			// Without a parent, no worker is created and the timer never starts, so the form only
			// shows lines.
			if (m_parent != null) // Worker kann dann nur bei Parent aufgerufen werden
			{
				ultraButtonBreakPsiCalc.Enabled = true;
				ultraButtonContinueToCAD.Enabled = false;
				worker = new BackgroundWorker();
				worker.WorkerReportsProgress = true;
				worker.WorkerSupportsCancellation = true;
				worker.DoWork += new DoWorkEventHandler(worker_DoWork);
				worker.ProgressChanged += new ProgressChangedEventHandler(worker_ProgressChanged);
				worker.RunWorkerCompleted +=
					new RunWorkerCompletedEventHandler(worker_RunWorkerCompleted);
				// The run starts on the first tick, about 500 ms after Load. The tick handler
				// stops the timer, so it starts only once.
				timer1.Interval = 500;
				timer1.Start();
			}
		}

		private void timer1_Tick(object sender, EventArgs e)
		{
			this.timer1.Stop();
			this.worker.RunWorkerAsync();
		}

		private void PsiTherm3DCalcProtocol_Layout(object sender, LayoutEventArgs e)
		{
			ultraButtonBreakPsiCalc.Visible = m_ButtonBreakShow;
			ultraButtonContinueToCAD.Visible = m_ButtonContinueShow;
		}

		private void ScrollToLastLine()
		{
			if (ultraListViewLines.Items.Count > 10)
				ultraListViewLines.SelectedIndex = ultraListViewLines.Items.Count - 1;
			// Refresh repaints at once, so new lines appear while progress handlers keep arriving.
			ultraListViewLines.Refresh();
		}


		public void ResWrLn(string s, string strKey)
		{
			string strS = ResourceHelper.GetString(strKey);
			int i = ultraListViewLines.Items.Add(strS);
		}

		public void ResWrLn(string s, int keyNum)
		{
			string strKeyN;
			// Builds the resource key from the number; for example, 80 gives "CalcProt80".
			strKeyN = "CalcProt" + keyNum.ToString();
			ResWrLn(s, strKeyN);
		}

		public void ResWrLn(string s, string strKey, string strAdd1)
		{
			// The extra text is appended directly after the resource text, with no separator.
			string strS = ResourceHelper.GetString(strKey) + strAdd1;
			ultraListViewLines.Items.Add(strS);
		}

		public void ResWrLn(string s, int keyNum, string strAdd1)
		{
			string strKeyN;
			strKeyN = "CalcProt" + keyNum.ToString();
			ResWrLn(s, strKeyN, strAdd1);
		}

		public void ResWr(string comment, string strKey)
		{
			Write(ResourceHelper.GetString(strKey));
		}


		public void Writeln(string s)
		{
			ultraListViewLines.Items.Add(s);
		}

		/// <summary>
		/// Appends to the last line; if the list is empty, the text is dropped.
		/// </summary>
		public void Write(string s)
		{
			int ai = ultraListViewLines.Items.Count - 1;
			if (ai >= 0)
			{ultraListViewLines.Items[ai] += s;
			}
		}

		public List<string> Lines
		{
			get { return m_stringLines; }
		}

		public bool ButtonContinueShow
		{
			get { return m_ButtonContinueShow; }
			set { m_ButtonContinueShow = value; }
		}

		public bool ButtonBreakShow
		{
			get { return m_ButtonBreakShow; }
			set { m_ButtonBreakShow = value; }
		}

		public bool ShowInteractiv
		{
			get { return m_ShowInteractiv; }
			set { m_ShowInteractiv = value; }
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Vom Windows Form-Designer generierter Code

		/// <summary>
		/// Erforderliche Methode für die Designerunterstützung. Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiTherm3DCalcProtocol));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			this.ultraButtonBreakPsiCalc = new Infragistics.Win.Misc.UltraButton();
			this.ultraButtonContinueToCAD = new Infragistics.Win.Misc.UltraButton();
			this.ultraListViewLines = new System.Windows.Forms.ListBox();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.ultraLabelCalculationRunning = new Infragistics.Win.Misc.UltraLabel();
			this.SuspendLayout();
			// 
			// ultraButtonBreakPsiCalc
			// 
			resources.ApplyResources(this.ultraButtonBreakPsiCalc, "ultraButtonBreakPsiCalc");
			this.ultraButtonBreakPsiCalc.Name = "ultraButtonBreakPsiCalc";
			this.ultraButtonBreakPsiCalc.Click += new System.EventHandler(this.ultraButtonBreakPsiCalc_Click);
			// 
			// ultraButtonContinueToCAD
			// 
			resources.ApplyResources(this.ultraButtonContinueToCAD, "ultraButtonContinueToCAD");
			this.ultraButtonContinueToCAD.Name = "ultraButtonContinueToCAD";
			this.ultraButtonContinueToCAD.Click += new System.EventHandler(this.ultraButtonSkipPsiCalc_Click);
			// 
			// ultraListViewLines
			// 
			resources.ApplyResources(this.ultraListViewLines, "ultraListViewLines");
			this.ultraListViewLines.FormattingEnabled = true;
			this.ultraListViewLines.Name = "ultraListViewLines";
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// ultraLabelCalculationRunning
			// 
			resources.ApplyResources(appearance1, "appearance1");
			resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
			appearance1.ForceApplyResources = "FontData|";
			this.ultraLabelCalculationRunning.Appearance = appearance1;
			resources.ApplyResources(this.ultraLabelCalculationRunning, "ultraLabelCalculationRunning");
			this.ultraLabelCalculationRunning.Name = "ultraLabelCalculationRunning";
			// 
			// PsiTherm3DCalcProtocol
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.ultraLabelCalculationRunning);
			this.Controls.Add(this.ultraButtonBreakPsiCalc);
			this.Controls.Add(this.ultraButtonContinueToCAD);
			this.Controls.Add(this.ultraListViewLines);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "PsiTherm3DCalcProtocol";
			this.ShowIcon = false;
			this.Load += new System.EventHandler(this.PsiTherm3DCalcProtocol_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.PsiTherm3DCalcProtocolForm_FormClosing);
			this.Layout += new System.Windows.Forms.LayoutEventHandler(this.PsiTherm3DCalcProtocol_Layout);
			this.ResumeLayout(false);

		}

		#endregion

		#region Vom Windows Form-Designer generierte Variablen
		private System.ComponentModel.IContainer components;
		private Infragistics.Win.Misc.UltraButton ultraButtonBreakPsiCalc;
		private Infragistics.Win.Misc.UltraButton ultraButtonContinueToCAD;
		private System.Windows.Forms.ListBox ultraListViewLines;
		private System.Windows.Forms.Timer timer1;
		private Infragistics.Win.Misc.UltraLabel ultraLabelCalculationRunning;
		
		#endregion
	}
}
