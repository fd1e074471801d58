/*
 * Provides the PsiTherm toolbar handlers and document helpers, plus a small event-argument type.
 * Each button handler checks that the active view exists, is a graphic view and has a document. It
 * then builds a tool on the view's active foil and pushes it onto the document's ToolStack; a null
 * or non-graphic view does nothing. The colour bar and legend handlers also ask the static
 * mainControl whether to act, and they find the detail through its view foil. Import_pressed loads
 * a 2D graphics file as a module and starts the insert tool only on a type and version match.
 * CreatePsiThermView opens a document when none is active and copies the view when the detail
 * already holds geometry.
 */
using System;
using System.Resources;
using System.Windows.Forms;
using System.Diagnostics;

using Brivelin.CyCore;
using Brivelin.CyCore.PlugIn;

using Brivelin.CyMath;
using Brivelin.CyCore.Licensing;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;

using Brivelin.DalraVel;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Win32;

using Brivelin.CyGUI;


using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Tools;
using Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend;
using Brivelin.PlugIns.PsiTherm.Elements.ColorBar;
using Brivelin.PlugIns.PsiTherm.Elements.MaterialLegend;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PlugIns.PsiTherm.Resources;


namespace Brivelin.PlugIns.PsiTherm
{
	/// <summary>
	/// Holds the arguments for the OnChange delegates below. It does not derive from
	/// System.EventArgs, and every field is public and writable. returnedData starts as null and is
	/// not set by either constructor.
	/// </summary>
	public class PsiEventArgs
	{
		public object sender = null;
		public object data = null;

		public object returnedData = null;
		public ePsiEventArgsDescription description;

		/// <summary>
		/// This overload leaves description at the enum's default value, which is zero.
		/// </summary>
		public PsiEventArgs(object sender, object data)
		{
			this.sender = sender;
			this.data = data;
		}

		public PsiEventArgs(object sender, object data,ePsiEventArgsDescription des)
		{
			this.sender = sender;
			this.data = data;
			description = des;
		}

	}	
	
	/// <summary>
	/// Only declares the two delegate types; it holds no events or state.
	/// </summary>
	public class PsiThermEvents
	{
		public delegate void OnChangeCalculatePropertiesEventHandler(PsiEventArgs args);
		public delegate void OnChangeDrawingPropertiesEventHandler(PsiEventArgs args);
		public PsiThermEvents()
		{
		}
	}

	public partial class PsiTherm : IPlugIn, ILicenseComponent, ILicenseComponentDialog, IPsiTherm
	{
		/// <summary>
		/// Pairs the start modus with the module calc type. Both hold their enum defaults (zero)
		/// until they are set.
		/// </summary>
		internal class StartMode
		{
			private ePsiThermModus modus;
			private ePsiThermModuleCalcType moduleCalcTyp;
			public StartMode()
			{
			}
			public ePsiThermModus Modus
			{
				get
				{
					return modus;
				}
				set
				{
					modus = value;
				}
			}
			public ePsiThermModuleCalcType ModuleCalcTyp
			{
				get
				{
					return moduleCalcTyp;
				}
				set
				{
					moduleCalcTyp = value;
				}
			}
		}

		/// <summary>
		/// Gives a draw priority for each element kind. Several kinds share a value: Boundary and
		/// InsulationLine are 10, MaterialLegend, ColorEle and ColorBarEle are 16, and PrintBoxEle
		/// and DetailEle are 0. The trailing underscores only pad the names.
		/// </summary>
		public class DrawPrio
		{
			public const int Boundary_______ = 10;
			public const int InsulationLine_ = 10;
			public const int MaterialLegend_ = 16;
			public const int ColorEle_______ = 16;
			public const int ColorBarEle____ = 16;
			public const int NetEle_________ = 19;
			public const int IsoThermEle____ = 18;
			public const int HeatFlowArrow__ = 17;
			public const int HeatSourceEle__ = 15;
			public const int TemperatureLabe = 17;
			public const int Superele_______ = 7;
			public const int PrintBoxEle____ = 0;
			public const int DetailEle______ = 0;
			public const int UValue_________ = 20;
		}
		/// <summary>
		/// Always reports feature1 alone as a ulong bit mask, with no check of the lock.
		/// </summary>
		internal static ulong LicensedFeatures
		{
			get
			{
				return (ulong)(eLicenseFeature.feature1); 
			}
		}

		/// <summary>
		/// None of these handlers read toolId. This one makes an inside-boundary polygon tool whose
		/// last constructor argument is 2.
		/// </summary>
		private static void button_boundaryPolygon_pressed(IView activeView,System.Guid toolId)
		{
			// An exception from building or pushing the tool is logged with its stack trace and
			// swallowed, so the button handler does not throw.
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							Tool newTool = new ToolBoundaryNPts(activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(9295)),
								ToolPolygon.PolyType.polygon,BoundaryType.inside,2);
							activeView.Document.ToolStack.Push(newTool,true);
						}
					}

				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
		}
		/// <summary>
		/// Same as button_boundaryPolygon_pressed, except that the last constructor argument is
		/// 9999 instead of 2.
		/// </summary>
		private static void button_boundaryPolygon_pressed2(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							Tool newTool = new ToolBoundaryNPts(activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(9295)),
								ToolPolygon.PolyType.polygon,BoundaryType.inside,9999);
							activeView.Document.ToolStack.Push(newTool,true);
						}
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
		}
		/// <summary>
		/// Free-boundary counterpart of the inside-boundary handler: BoundaryType.free, a different
		/// title resource, and 2 as the last argument.
		/// </summary>
		private static void button_FreeboundaryPolygon_pressed(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							Tool newTool = new ToolBoundaryNPts(activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(9346)),
								ToolPolygon.PolyType.polygon,BoundaryType.free,2);
							activeView.Document.ToolStack.Push(newTool,true);
						}
					}

				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
		}
		/// <summary>
		/// Free-boundary tool with 9999 as the last argument; otherwise the same as the handler
		/// above.
		/// </summary>
		private static void button_FreeboundaryPolygon_pressed2(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							Tool newTool = new ToolBoundaryNPts(activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(9346)),
								ToolPolygon.PolyType.polygon,BoundaryType.free,9999);
							activeView.Document.ToolStack.Push(newTool,true);
						}
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
		}
		private static void button_heatSourceArrow_pressed(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							// The heat source tool needs only the document, the foil and a title.
							Tool newTool = new ToolHeatSource(	activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(9393)));
							activeView.Document.ToolStack.Push(newTool,true);
						}
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
		}
		private static void button_heatTempLabel_pressed(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							// The temperature label tool keeps its own type and is cast to Tool
							// only for the push.
							ToolTemperatureLabel newTool = new ToolTemperatureLabel(activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(9448)));
							activeView.Document.ToolStack.Push(newTool as Tool,true);
						}
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
		}
		private static void button_heatPrintBox_pressed(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							// The print box tool is an orthogonal rectangle, with 2 passed to the
							// tool unchanged.
							Tool newTool = new ToolPrintBox(activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(9056)), 2,
								ToolRectangle.RectType.orthogonal);
							activeView.Document.ToolStack.Push(newTool,true);
						}
					}																		
				}
				
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
			
		}
		/// <summary>
		/// Does nothing when mainControl reports no colouring. The detail is found through mainControl's view foil,
		/// not through activeView, so both must refer to the same view or the bar attaches to
		/// another detail.
		/// </summary>
		private static void button_drawTemperatureColorBar(IView activeView,System.Guid toolId)
		{
			try
			{
				if(!mainControl.isNoColoring(true))
				{
					if(activeView != null)
					{
						if(activeView.IsGraphicView)
						{
							if (activeView.Document!=null)
							{
								// The cast to BFoil throws when the view foil is of another type;
								// the catch logs it and no tool is pushed. singleActive is passed
								// as the tool's exclusive mode.
								Tool newTool = new ToolColorBar(PsiDetailElement.Find((BFoil)mainControl.TheViewRef.ViewMap.ViewFoil),
									activeView.Document,activeView.ActiveFoil,
									ResourceHelper.GetString(A.TF.L(9517)),Tool.ExclusiveMode.singleActive);
								activeView.Document.ToolStack.Push(newTool as Tool,true);
							}
						}
					}
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
		}
		/// <summary>
		/// Exceptions here are logged and not rethrown, like most other handlers.
		/// </summary>
		private static void button_drawMaterialLegend(IView activeView,System.Guid toolId)
		{
			try
			{
				if(!mainControl.isNoLegend(true))
				{
					if(activeView != null)
					{
						if(activeView.IsGraphicView)
						{
							if (activeView.Document!=null)
							{
								// As with the colour bar, the detail comes from mainControl's view
								// foil and not from activeView.
								Tool newTool = new ToolMaterialLegend(PsiDetailElement.Find((BFoil)mainControl.TheViewRef.ViewMap.ViewFoil),
									activeView.Document,activeView.ActiveFoil,
									ResourceHelper.GetString(A.TF.L(4042)),Tool.ExclusiveMode.singleActive);
								activeView.Document.ToolStack.Push(newTool as Tool,true);
							}
						}
					}
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
		}
     
		/// <summary>
		/// Uses the same isNoLegend gate as the material legend, so when that check holds, both
		/// legend buttons do nothing.
		/// </summary>
		private static void button_drawBoundaryLegend(IView activeView,System.Guid toolId)
		{
			try
			{
				if(!mainControl.isNoLegend(true))
				{
					if(activeView != null)
					{
						if(activeView.IsGraphicView)
						{
							if (activeView.Document!=null)
							{
								Tool newTool = new ToolBoundaryLegend(PsiDetailElement.Find((BFoil)mainControl.TheViewRef.ViewMap.ViewFoil),
									activeView.Document,activeView.ActiveFoil,
									ResourceHelper.GetString(A.TF.L(4284)),Tool.ExclusiveMode.singleActive);
								activeView.Document.ToolStack.Push(newTool,true);
							}
						}
					}
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}	
		}

		
		private static void button_extendPsiDetail_pressed(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							// Extends the detail by a free rectangle with every handle type. The
							// values 5 and true are passed to the tool unchanged.
							Tool newTool = new ExtendPsiDetailTool(activeView.ViewMap,activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(4526)),null,Tool.ExclusiveMode.singleActive,
								5,
								Brivelin.CyCore.Tools.ToolRectangle.RectType.free,true,
								ExtendPsiDetailTool.ePsiDetailExtendType.rectFree,
								ExtendPsiDetailTool.ePsiDetailHandleType.all);

							activeView.Document.ToolStack.Push(newTool, true);
						}
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}
		}

		/// <summary>
		/// Differs from button_extendPsiDetail_pressed only in its title resource and the
		/// pointsInSlope extend type.
		/// </summary>
		private static void button_extendPsiDetailPointinSlope_pressed(IView activeView,Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							Tool newTool = new ExtendPsiDetailTool(activeView.ViewMap,activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(4693)),null,Tool.ExclusiveMode.singleActive,
								5,
								Brivelin.CyCore.Tools.ToolRectangle.RectType.free,true,
								ExtendPsiDetailTool.ePsiDetailExtendType.pointsInSlope,
								ExtendPsiDetailTool.ePsiDetailHandleType.all);

							activeView.Document.ToolStack.Push(newTool, true);
						}
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}
		}
		private static void button_extendPsiDetail4Points_pressed(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							// Point-based extend tool with every handle type.
							// button_extendPsiDetail4PointU_pressed builds the same tool, with the
							// same title, but limited to boundaryAndUValues handles.
							Tool newTool = new ExtendPsiDetailToolPoint(activeView.ViewMap,activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(4811)),null,Tool.ExclusiveMode.singleActive,
								2,false,ExtendPsiDetailToolPoint.ePsiDetailHandleType.all);

							activeView.Document.ToolStack.Push(newTool, true);
						}
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}
		}
		/// <summary>
		/// Unlike the other handlers, this one has no try/catch, so an exception from the tool
		/// constructor or the push reaches the caller.
		/// </summary>
		private static void button_extendPsiDetail2linesAdd_pressed(IView activeView,System.Guid toolId)
		{
			if(activeView != null)
			{
				if(activeView.IsGraphicView)
				{
					if (activeView.Document!=null)
					{
						Tool newTool = new ExtendPsiDetailToolAddPoint(activeView.ViewMap,activeView.Document,activeView.ActiveFoil,
							ResourceHelper.GetString(A.TF.L(4929)),null,Tool.ExclusiveMode.singleActive,2);

						activeView.Document.ToolStack.Push(newTool, true);
					}
				}																		
			}
		}

		/// <summary>
		/// Same as button_extendPsiDetail4Points_pressed, except that the tool handles only
		/// boundaryAndUValues.
		/// </summary>
		private static void button_extendPsiDetail4PointU_pressed(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if (activeView.Document!=null)
						{
							Tool newTool = new ExtendPsiDetailToolPoint(activeView.ViewMap,activeView.Document,activeView.ActiveFoil,
								ResourceHelper.GetString(A.TF.L(4811)),null,Tool.ExclusiveMode.singleActive,
								2,false,ExtendPsiDetailToolPoint.ePsiDetailHandleType.boundaryAndUValues);

							activeView.Document.ToolStack.Push(newTool, true);
						}
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}
		}
		private static void button_extendPsiDetail4CyPointU_pressed(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						Document document = activeView.Document;
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}
		}

		private static void button_extendPsiDetail4CyLineU_pressed(IView activeView,System.Guid toolId)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						Document document = activeView.Document;
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}
		}

		/// <summary>
		/// Finds a loader in the Graphics2D registry by the file's extension. An unknown extension,
		/// a loader that is not an IGraphics2DLoader, or a load that returns null each leave the
		/// call doing nothing, with no message.
		/// </summary>
		internal static void Import_pressed(IView activeView ,string filepath,ePsiThermModuleCalcType moduleCalcType)
		{
			try
			{
				if(activeView != null)
				{
					if(activeView.IsGraphicView)
					{
						if(activeView.Document!=null)
						{
							V2DObjectList list  = null;

							IGraphics2DLoader gridLoader = (IOManager.IORegistry[CyFileType.Graphics2D].FindLoaderByExtension(filepath)) as IGraphics2DLoader;
							if (gridLoader!=null)
							{
								list = gridLoader.Load(filepath);
								if(list!=null)
								{
									PsiModuleSymbol psiModul = new PsiModuleSymbol(activeView.Document,list,filepath);
									// The module must match both the requested calc type and a
									// fixed version string. A mismatch in either shows an error
									// box and returns without pushing a tool; for example, a
									// module built for another calc type is rejected even when its
									// version matches.
									if((psiModul.PsiModuleProperties.ModuleCalcType!=moduleCalcType)||(psiModul.PsiModuleProperties.Version != A.TF.L(9572)))
									{
										MessageBox.Show(Strings.strWrongModuleTyp,Strings.strModuleInsert,MessageBoxButtons.OK,MessageBoxIcon.Error);
										return;
									}
									Tool newTool = new ToolModule(psiModul,activeView.Document,activeView.ActiveFoil,
										Strings.strModuleInsert,Tool.ExclusiveMode.singleActive);
									activeView.Document.ToolStack.Push(newTool,true);
								}
							}
						}
					}																		
				}
			}
			catch(Exception e) { Logging.Log(null,e.StackTrace,LoggingType.Error);}		
		}

		/// <summary>
		/// The MDI parent is passed as the owner window, and saveAs is passed through. An exception
		/// is logged with its message, not its stack trace.
		/// </summary>
		public void SaveDocument(bool saveAs)
		{
			try
			{
				bool result = CyCore.Application.DocManager.SaveDocument(CyCore.Application.MDIParent as System.Windows.Forms.IWin32Window,saveAs);
			}
			catch (Exception exp)
			{
				Logging.Log(this, A.TF.L(9575),exp.Message,LoggingType.Error);
			}
		}

		public void ActivateCatalogPage()
		{
			CyCore.Application.MDIParent.ShowCatalogPage();
		}

		/// <summary>
		/// Calls the three-argument overload with false as its middle argument, and shows the
		/// catalog page only when that call reports success.
		/// </summary>
		public bool Calculate(IView activeView, bool showResults)
		{

			bool retVal;
			retVal = Calculate(activeView,false,showResults);
			if(retVal)
			{
				CyCore.Application.MDIParent.ShowCatalogPage();
			}
			return retVal;
		}

		/// <summary>
		/// Returns null when the view, its map or its foil is null, or when the foil is not a
		/// BFoil, because every exception is swallowed. It also returns null when Find finds no
		/// detail.
		/// </summary>
		public IPsiDetailElement GetCurrentDetail(IView activeView)
		{
			try{
				return PsiDetailElement.Find((BFoil)(activeView.ViewMap.ViewFoil));
			}
			catch{}
			return null;
		}
		public IPsiDetailElement CreatePsiThermView(IView activeView, double scale)
		{
			PsiDetailElement detailElement = null;
			IView v;
			
			//if the Document return null(not exist)-> create one
			if(CyCore.Application.ActiveDocument == null)
			{
				ProjectStartCategorie start = new ProjectStartCategorie(ResourceHelper.GetString(A.TF.L(6482)),scale,true);
				start.projectStartCategorieEventHandler+=new ProjectStartCategorieEventHandler(this.StartPsiTherm);

				CyCore.Application.DocManager.NewDocument(true,start);
				v = CyCore.Application.ActiveView;
				detailElement = PsiDetailElement.Find((BFoil)(CyCore.Application.ActiveView.ViewMap.ViewFoil));
			}
			else
			{
				v = activeView;
				detailElement = PsiDetailElement.Find((BFoil)(activeView.ViewMap.ViewFoil));
			}

			bool bHasGeometry = false;
			// SplitObjects sorts the detail foil's objects into two lists. Any entry in either
			// list counts as existing geometry; with no detail, bHasGeometry stays false.
			if(detailElement!=null)//detail allready exist?
			{
				BaseObjectCollList list = new BaseObjectCollList();
				BaseObjectCollList lineList = new BaseObjectCollList();
				PsiDetailElement.SplitObjects(((BGroup)((BaseObject)detailElement).Foil).BaseObjectList,
					list,lineList);
				bHasGeometry  = ((list.Count>0)||(lineList.Count>0));
			}
			// A detail that already has geometry is not reused. The view is copied under a
			// resource-based name, the copy's graphics scale is set when its view manager is
			// ViewManGraphics, and the copy's detail is returned. A detail without geometry is
			// returned as found, which may be null.
			if(bHasGeometry)//detail
			{
				string detailName = ResourceHelper.GetString(A.TF.L(7265));
				IView newView = CopyView(v,detailName,false);
				ViewManGraphics vm = newView.ViewMap.ViewMan as ViewManGraphics;
				if(vm!=null)
				{
					vm.Scale = scale;
				}
				detailElement = PsiDetailElement.Find((BFoil)(newView.ViewMap.ViewFoil));
			}
			return detailElement;
		}

		/// <summary>
		/// Forwards to ResourceHelper.GetString, which returns the key itself when no resource text
		/// matches.
		/// </summary>
		public static string GetString(string key)
		{
			return ResourceHelper.GetString(key);
		}
		
		internal static Document getActiveDocument()
		{
			return CyCore.Application.ActiveDocument; 
		}

		internal static BFoil getActiveFoil()
		{
			return CyCore.Application.ActiveFoil;
		}
	}
}
