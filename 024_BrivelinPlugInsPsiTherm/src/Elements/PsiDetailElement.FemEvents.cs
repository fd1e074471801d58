/*
 * Reports the progress of a heat-conduction solve to an attached protocol form, and builds drawing
 * data from the solved model. femCalcEvent picks an action by the event's description string, and
 * it hands iterative solver events to FiEvent, which writes an iteration count only at fixed
 * intervals. GetFemPlot builds the isotherm plot from femHeat or fvmHeat and caches it in femPlot.
 * GetFlowPlot builds the heat-flow plot from that isotherm plot and caches it in flowPlot.
 * PsiProps and FillProps each scan objectProps for the first entry of their type.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;

using Brivelin.CyCore.Graphics2D;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyAEC.Elements;
using Brivelin.CyGUI;

using Brivelin.PlugIns.PsiTherm.Forms;

using DraraLio;
using DraraLio.Fem2DHeat;
using DraraLio.Fem2DHeat.Plot;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	public partial class PsiDetailElement : Brivelin.CyAEC.Elements.AECElement, ICloneable, ISerializable, IPsiThermElement, IPsiDetailElement
	{
		#region handle MakeFem Events 

		private void femCalcEvent(MeFemEventArgs e)
		{
			
			// When no protocol form is attached, every event is ignored.
			if (protoForm != null) 
			{
				string evDescription = e.description;

				switch (evDescription)
				{	
					case MessagesFemIq.FemIq_GenerateGrid :
					{
						protoForm.ResWrLn(MessagesFemIq.FemIq_MakeGrid,"success");
						protoForm.ResWrLn(MessagesFemIq.FemIq_GridInfo,"success");
					}

						break;

					case MessagesFemIq.FemIq_EliminateDirichletBoundary :
					{
						// The event sender is read as the heat model so that its node count can be
						// written as the size of the equation system.
						HeatConduction2D heatConduction2D = e.sender as HeatConduction2D;
						protoForm.ResWr(MessagesFemIq.FemIq_SolveLSE,"stop");
						protoForm.Write(heatConduction2D.CntNodes.ToString());
						protoForm.ResWrLn(MessagesFemIq.FemIq_EquationSystemName,"success");
					}

						break;

					case MessagesFemIq.FemIq_EliminateNeumannDirichletBoundary :
					{
						protoForm.ResWr(MessagesFemIq.FemIq_Finalize,"stop");
					}

						break;
						
					case MessagesFemIq.FemIq_LSE_SLI_MatrixEvent :
					{
						FiEvent(e);
					}

						break;

					case MessagesFemIq.FemIq_SteadyStateFEM :
					{
						protoForm.ResWrLn(MessagesFemIq.FemIq_CalcSoultion,"stop");
					}

						break;

					case MessagesFemIq.FemIq_AssembleSystem :
					{
						protoForm.ResWrLn(MessagesFemIq.FemIq_AssembleSystemName,"success");
					}

						break;

					case MessagesFemIq.FemIq_SLIasGaussSeidel :
					{
						protoForm.ResWrLn(MessagesFemIq.FemIq_1_LSE_Name,"success");
						try
						{
							// The count written is two less than the boxed value, so data 52 is
							// shown as 50. If the cast fails, the empty catch skips only this line
							// and the closing message is still written.
							int endIter = ((int)e.data)-2;
							protoForm.ResWrLn(MessagesFemIq.FemIq_LSE_IterCountColon, MessagesFemIq.FemIq_LSE_EndTime, endIter.ToString());
						}
						catch
						{
						}
						protoForm.ResWrLn(MessagesFemIq.FemIq_2_LSEName,"success");
					}

						break;

					case MessagesFemIq.FemIq_SLIasConjugatedGradientMethod :
					{
						protoForm.ResWrLn(MessagesFemIq.FemIq_11_LSE_Name,"success");
						protoForm.Writeln("");
					}

						break;
						
					default:
						break;
				}
			}
		}

		/// <summary>
		/// Limits per-iteration output so that long solves do not flood the protocol form.
		/// </summary>
		private void FiEvent(MeFemEventArgs e)
		{
			try
			{
				string iterCountStr = ResourceHelper.GetString(MessagesFemIq.FemIqIterCountEnd);

				if (e.sender is DraraLio.FemMath.StiffnessMatrixSLI)
				{
					int ii = 100;

					int iter = ((int)e.data); 

					// For this sender, a line is written only on every 100th iteration above 1:
					// iteration 200 prints, while 150 and 0 print nothing.
					if ((iter % ii == 0) && (iter > 1))
					{
						string mesageStr = SpecialString.MessageColon+iter.ToString() + iterCountStr;
						protoForm.Writeln(mesageStr);
					}
				}
				else
				{
					int ii = 75;
					// For other senders, the iteration is the value minus two. Every 75th
					// iteration writes a new line, and any other iteration writes a single point,
					// so a row of progress dots builds up between count lines.
					int iter = ((int) e.data)-2;

					if (iter%ii==0)
					{
						// Iteration 0 (data 2) ends the line without a count; data 77 gives 75 and
						// writes the count.
						if (iter > 1)
						{
							string mStr = MessagesFemIq.FemIqIterCountColon+iter.ToString() + iterCountStr;
							protoForm.Write(mStr);
						}

						protoForm.Writeln(MessagesFemIq.FemIqIterAnzeig);
					}
					else
					{	
						protoForm.Write(MessagesFemIq.Point);
					}
				}
			}
			catch{}
		}
		
		#endregion

		// ----------------------------------------------------
		public Brivelin.CyMath.Geo2D.Poly2 GetBorderPoly()
		{
			// Builds a closed square with side Size, centred on Origin. For example, Size 2 at
			// (0,0) gives (-1,-1), (1,-1), (1,1), (-1,1). On an exception it logs the stack trace
			// and returns null.
			try
			{
				PsiDetailProperties prop = this.PsiProps;
				Poly2 pol = new Poly2();
				Double h = 0.5*prop.Size;

				bool res =  pol.AddPoint(new Vector2(prop.Origin.x-h, prop.Origin.y-h));
				res =  pol.AddPoint(new Vector2(prop.Origin.x+h, prop.Origin.y-h));
				res =  pol.AddPoint(new Vector2(prop.Origin.x+h, prop.Origin.y+h));
				res =  pol.AddPoint(new Vector2(prop.Origin.x-h, prop.Origin.y+h));

				pol.Closed = true;
				return pol;
			}
			catch(Exception ex)
			{
				Logging.Log(this, ex.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
			}

			return null;
		}

		// ----------------------------------------------------
		public PlotElementList GetFemPlot()
		{
			// The plot is computed only while femPlot is null, so later calls return the cached
			// object.
			if (femPlot == null)
			{
				if (femHeat != null)
				{
					float step =      (float) PsiProps.DrawIsoStepDistance;
					femPlot = femHeat.GetSolutionToDraw(step, PsiProps.GetFreeIsothermesTemperatures()); 

					PsiDetailProperties psiProps = PsiProps;
				
					for (int i=0; i<2; i++)
					{	
						if (psiProps.DrawFreeIsoWith[i])
						{
							float freeIso =	(float) psiProps.DrawFreeIsoTemp[i];
							bool found = false;

							foreach (PlotIsoThermPoly tp in femPlot.IsoThermList)
							{
								if (Math.Abs(freeIso - tp.nodes[0].temperature) < 0.0999f)
								{
									found = true;
									break;
								}
							}
						}
					}
				}

				// When fvmHeat is also set, its result replaces the one built from femHeat.
				if (fvmHeat != null)
				{
					float step =      (float) PsiProps.DrawIsoStepDistance;
					femPlot = fvmHeat.GetSolutionToDraw(step, PsiProps.GetFreeIsothermesTemperatures()); 
				}
			}

			return femPlot;
		}

		// ----------------------------------------------------
		public PlotHeatFlow GetFlowPlot()
		{
			if (flowPlot == null)
			{
				if (femHeat != null) 
				{
					double isoGrid =  PsiProps.DrawIsoStepDistance;
					// Calls GetFemPlot, so the isotherm plot is built and cached first if it is
					// missing.
					flowPlot =  femHeat.GetFlowGetSolutionToDraw(GetFemPlot()	);

					if (flowPlot != null)
					{
						double deltaTemp = flowPlot.maxT - flowPlot.minT;

						// Uses at least two steps. A temperature range of 20 over 4 steps gives an
						// isotherm spacing of 5.
						int cnt = Math.Max(2, PsiProps.DrawHeatFlowIsoStepCount);

						// Isotherms are skipped for a nearly constant field, so the spacing is
						// never close to zero.
						if (deltaTemp > 0.001)
							flowPlot.CalcIsoThermes((float)(deltaTemp / cnt));

						float grid  = (float)PsiProps.DrawHeatFlowArrowGridDist;
						float maxLen = (float) PsiProps.DrawHeatFlowArrowMaxLen;

						flowPlot.CalcHeatFlowVectors(grid, maxLen);
					}
				}
			}

			return flowPlot;
		}

		// ----------------------------------------------------
		public DraraLio.HeatConduction2D FemHeat2D
		{
			get{return femHeat;}  
			set{femHeat=value;}
		}

		// ----------------------------------------------------
		public DraraLio.FVM.IFvmHeat2D FvmHeat2D
		{
			get{return fvmHeat;}  
			set{fvmHeat=value;}
		}

		// ----------------------------------------------------
		public PsiDetailProperties PsiProps 
		{ get
			{
				// Scans the list on each access and returns the first matching entry, or null when
				// there is none.
				foreach (BaseProperties prop in this.objectProps)
				{
					if (prop is PsiDetailProperties) 
						return prop as PsiDetailProperties;
				}

				return null;
			}
		}

		// ----------------------------------------------------
		internal Mesh.Mesh2D Mesh 
		{ 
			get{ return mesh2D;}  
			set{ mesh2D = value;}
		}

		// ----------------------------------------------------
		public Filled2DProperties FillProps 
		{ get
			{
				// Works the same way as PsiProps, but looks for the fill properties.
				foreach (BaseProperties prop in this.objectProps)
				{
					if (prop is Filled2DProperties) 
						return prop as Filled2DProperties;
				}

				return null;
			}
		}


	}
}
