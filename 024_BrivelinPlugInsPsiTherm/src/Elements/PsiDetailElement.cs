/*
 * Acts as the container for one thermal detail: it builds child elements through its parent view's
 * map and holds the results of a heat calculation. The creation methods insert area polygons,
 * boundaries, U-value sections and printout boxes, and LastObject reports the most recent one. The
 * boundary contour, the FEM plot, the heat-flow plot, the psi and f results, the position of the
 * minimum inside temperature and the count of temperature boundary conditions are written under
 * keys "#1" to "#16" and read back one group at a time. Change notifications from child area,
 * boundary, heat-source and module-symbol elements can erase these results, then recompute the
 * contour and redraw. CreateHeatArea sets a flag so that the next CreateHeatBoundary recomputes
 * the contour before it snaps.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.Forms;
using Brivelin.PlugIns.PsiTherm.Printout;
using Brivelin.PlugIns.PsiTherm.Properties;
using DraraLio;
using DraraLio.Fem2DHeat.Plot;
using DraraLio.FVM;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	[Serializable]
	public partial class PsiDetailElement : AECElement, ICloneable, ISerializable, IPsiThermElement, IPsiDetailElement
	{
		/// <summary>
		/// Stores clones of both property sets, detail properties first and then 2D properties, so
		/// later edits never reach the caller's objects; the element is also marked view-specific.
		/// </summary>
		public PsiDetailElement(Document doc, Filled2DProperties properties2D, PsiDetailProperties properties)
			: base(doc)
		{
			ObjectVersion = 3;
			objectProps.Add(properties.Clone() as BaseProperties);
			objectProps.Add(properties2D.Clone() as BaseProperties);
			objectViewSpecific = true;
		}

		/// <summary>
		/// Only the base state is copied; result fields stay null or zero, so Clone and CloneUndo
		/// copies start without calculation results.
		/// </summary>
		public PsiDetailElement(PsiDetailElement source)
			: base(source)
		{
			ObjectVersion = 3;
		}

		/// <summary>
		/// Each group is read in its own try, so a missing key only leaves that group empty. Plots
		/// are read only when the stored version is above 2, and the version is forced to 3
		/// afterwards whatever happened.
		/// </summary>
		protected PsiDetailElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			try
			{
				boundContur = (Poly2ExList)info.GetValue("#1", typeof(Poly2ExList));
			}
			catch
			{
				boundContur = null;
			}
			try
			{
				if (base.ObjectVersion > 2)
				{
					femPlot = (PlotElementList)info.GetValue("#7", typeof(PlotElementList));
				}
				else
				{
					femPlot = null;
				}
			}
			catch
			{
				femHeat = null;
				fvmHeat = null;
			}
			try
			{
				if (base.ObjectVersion > 2)
				{
					flowPlot = (PlotHeatFlow)info.GetValue("#12", typeof(PlotHeatFlow));
				}
				else
				{
					flowPlot = null;
				}
			}
			catch
			{
				femHeat = null;
			}
			try
			{
				// Both results share one try, so when "#13" is missing, "#14" is never read.
				resultsPsiCalc = (ResultPsiValuesClass)info.GetValue("#13", typeof(ResultPsiValuesClass));
				resultsFValCalc = (ResultFValuesClass)info.GetValue("#14", typeof(ResultFValuesClass));
			}
			catch
			{
			}
			try
			{
				posOfMinTempInside = (Vector2)info.GetValue("#15", typeof(Vector2));
			}
			catch
			{
			}
			try
			{
				countOfDifferentTemperatureBCs = (int)info.GetValue("#16", typeof(int));
			}
			catch
			{
			}
			finally
			{
				ObjectVersion = 3;
			}
		}

		public Poly2ExList BoundContur
		{
			get
			{
				return boundContur;
			}
		}

		public PlotElementList FemPlot
		{
			get
			{
				return femPlot;
			}
			set
			{
				femPlot = value;
			}
		}

		public PlotHeatFlow FlowPlot
		{
			get
			{
				return flowPlot;
			}
			set
			{
				flowPlot = value;
			}
		}

		internal ResultPsiValuesClass ResultsPsiCalc
		{
			get
			{
				return resultsPsiCalc as ResultPsiValuesClass;
			}
			set
			{
				resultsPsiCalc = value as ResultPsiValuesClass;
			}
		}

		internal ResultFValuesClass ResultsFValCalc
		{
			get
			{
				return resultsFValCalc as ResultFValuesClass;
			}
			set
			{
				resultsFValCalc = value as ResultFValuesClass;
			}
		}

		public Vector2 PosOfMinTempInside
		{
			get
			{
				return posOfMinTempInside as Vector2;
			}
			set
			{
				posOfMinTempInside = value;
			}
		}

		public int CountOfDifferentTemperatureBCs
		{
			get
			{
				return countOfDifferentTemperatureBCs;
			}
			set
			{
				countOfDifferentTemperatureBCs = value;
			}
		}

		/// <summary>
		/// A fresh Guid makes the copy a distinct document object rather than an alias of this one.
		/// </summary>
		public override object Clone()
		{
			return new PsiDetailElement(this)
			{
				objectGuid = Guid.NewGuid()
			};
		}

		public bool IsPartOfPsiTherm
		{
			get
			{
				return true;
			}
		}

		public bool NewCalculationIsNecessary
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// The type is cast by numeric value. Only freeDefination copies the temperatures, and the
		/// delta is inside minus outside: inside 20 and outside -5 give 25. Any exception is
		/// swallowed.
		/// </summary>
		public void SetClimateData(eTypeOfClimateData typ, double t_outside, double t_inside)
		{
			try
			{
				PsiDetailProperties PdetP = PsiProps;
				PdetP.CalcPsiDeltaTemType = (ePsiThermTypeOfDeltaTemperature)typ;
				if (PdetP.CalcPsiDeltaTemType == ePsiThermTypeOfDeltaTemperature.freeDefination)
				{
					PdetP.CalcClimaticInsideTemperature = t_inside;
					PdetP.CalcClimaticOutsideTemperature = t_outside;
					PdetP.CalcPsiDeltaTemValue = t_inside - t_outside;
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Defaults are looked up first and built new if absent; the cloned copy is edited so
		/// shared defaults are left untouched. On any failure it returns false and clears
		/// LastObject.
		/// </summary>
		public bool CreateHeatArea(Poly2 poly, IAECMaterial material, bool asHole, eMeshDensity typ, bool asWindow)
		{
			try
			{
				// Set first so that the next CreateHeatBoundary recomputes the contour, which now
				// includes this new area.
				isNeedToCalcSuperElementBoundarys = true;
				Filled2DProperties superElePolygonProps = Application.BaseProps.FindBaseProperties(typeof(SuperElementPoly), 0, typeof(Filled2DProperties)) as Filled2DProperties;
				if (superElePolygonProps == null)
				{
					superElePolygonProps = new Filled2DProperties(typeof(SuperElementPoly), 0, Filled2DType.fill);
				}
				SuperElementBaseProperties superEleBaseProps = Application.BaseProps.FindBaseProperties(typeof(SuperElementPoly), 0, typeof(SuperElementBaseProperties)) as SuperElementBaseProperties;
				if (superEleBaseProps == null)
				{
					superEleBaseProps = new SuperElementBaseProperties(typeof(SuperElementPoly), 0);
				}
				SuperElementBaseProperties superProps = superEleBaseProps.Clone() as SuperElementBaseProperties;
				// Each of the four densities maps to its namesake; any other value becomes
				// tenuous.
				switch (typ)
				{
					case eMeshDensity.veryTenuous:
					superProps.MeshDensity = eSuperEleMeshDensity.veryTenuous;
					break;
					case eMeshDensity.tenuous:
					superProps.MeshDensity = eSuperEleMeshDensity.tenuous;
					break;
					case eMeshDensity.middle:
					superProps.MeshDensity = eSuperEleMeshDensity.middle;
					break;
					case eMeshDensity.gross:
					superProps.MeshDensity = eSuperEleMeshDensity.gross;
					break;
					default:
					superProps.MeshDensity = eSuperEleMeshDensity.tenuous;
					break;
				}
				(superProps.Material as AECMaterial).CopyValuesFrom(material as AECMaterial);
				// A failure while copying the material fill is ignored, and the element is built
				// with whatever fill properties the step reached.
				try
				{
					superElePolygonProps = superElePolygonProps.Clone() as Filled2DProperties;
				    superElePolygonProps.FillProps.CopyValuesFrom(superProps.Material.FillStyle);
				}
				catch
				{
				}
				superProps.IsHole = asHole;
				superProps.IsWindow4108 = asWindow;
				Poly3 poly2D = new Poly3(poly);
				SuperElementPoly newElement = new SuperElementPoly(Document, true, poly2D, superElePolygonProps, superProps);
				// The parent is set before AddReferenceToSuperelement because that call is reached
				// through ParentObj.
				newElement.ParentObj = this;
				newElement.ParentObj.AddReferenceToSuperelement(newElement);
				lastCreatedObject = newElement;
				Document.InsertExclusively(newElement, ParentView.ViewMap, Document.UndoMode.CreateItem);
				return true;
			}
			catch
			{
				lastCreatedObject = null;
				return false;
			}
		}

		/// <summary>
		/// Only the first two points are used for snapping, so a polygon with fewer than two points
		/// throws and returns false. LastObject is not updated here.
		/// </summary>
		public bool CreateHeatBoundary(BoundaryType type, Poly2 poly, Color color, string text, double psiTemp, double psiRs, double fTemp, double fRs)
		{
			try
			{
				Poly3 poly2 = new Poly3(poly);
				// The contour is recomputed at most once after any number of CreateHeatArea calls,
				// and only if one of those calls happened.
				if (isNeedToCalcSuperElementBoundarys)
				{
					CalcBoundContour(null);
					isNeedToCalcSuperElementBoundarys = false;
				}
				Vector2 s = new Vector2(poly2.Points[0]);
				Vector2 x = new Vector2(poly2.Points[1]);
				Line2 line = FindSnapLine(this, s, x);
				SetDuplicationElementDirection(s, x, poly2, line);
				BoundaryType bound = BoundaryType.free;
				// Inside types collapse to insideFree and outside types to outsideFree; every
				// other value, adiabat included, leaves bound at free.
				switch (type)
				{
					case BoundaryType.inside:
					case BoundaryType.insideFree:
					bound = BoundaryType.insideFree;
					break;
					case BoundaryType.outside:
					case BoundaryType.outsideFree:
					bound = BoundaryType.outsideFree;
					break;
					case BoundaryType.adiabat:
					break;
					default:
					bound = BoundaryType.free;
					break;
				}
				// The boundary type's numeric value serves as the property index for both property
				// objects.
				int inum = (int)bound;
				Filled2DProperties BoundaryFillProps = new Filled2DProperties(typeof(BoundaryElement), (int)bound, Filled2DType.fill);
				BoundaryPropertries BoundaryProps = new BoundaryPropertries(typeof(BoundaryElement), inum, bound)
				{
					Data = 
					{
						color = color,
						name2 = text,
						psiTemp = psiTemp,
						psiRs = psiRs,
						fTemp = fTemp,
						fRs = fRs
					}
				};
				bool FillPolygon = true;
				BoundaryElement element = new BoundaryElement(Document, FillPolygon, poly2, BoundaryFillProps, BoundaryProps);
				element.ParentObj = this;
				element.ParentObj.AddReferenceToSuperelement(element);
				Document.InsertExclusively(element, ParentView.ViewMap, Document.UndoMode.CreateItem);
				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Builds a section whose U-value is computed (IsFreeUValue false). It is numbered one past
		/// the sections counted before the insert, so two existing sections give number 3. Calc
		/// runs only after insertion.
		/// </summary>
		public bool CreateUValueSection(Vector2 p1, Vector2 p2, string text, double lenght, double FxValue)
		{
			try
			{
				UValueSectionProperties UProps = Application.BaseProps.FindBaseProperties(typeof(UValueSectionElement), 0) as UValueSectionProperties;
				if (UProps == null)
				{
					UProps = new UValueSectionProperties(typeof(UValueSectionElement), 0);
				}
				UProps = UProps.Clone() as UValueSectionProperties;
				UProps.IsFreeUValue = false;
				UProps.Lettering = text;
				UProps.UValueLenght = lenght;
				UProps.FxTypeIndex = 0;
				UProps.FxValue = FxValue;
				bool fillPolygon = true;
				UValueSectionElement element = new UValueSectionElement(Document, fillPolygon, new Vector3(p1), new Vector3(p2), UProps);
				lastCreatedObject = element;
				BaseObjectCollList ValueSections = GetUValSectionElements();
				element.UValProps.SetLettering2(ValueSections.Count + 1);
				Document.InsertExclusively(element, ParentView.ViewMap, Document.UndoMode.CreateItem);
				element.Calc(element.UValProps);
				return true;
			}
			catch
			{
				lastCreatedObject = null;
				return false;
			}
		}

		/// <summary>
		/// Same as the computed overload, except that the U-value is fixed by the caller
		/// (IsFreeUValue true). The Calc result is not used.
		/// </summary>
		public bool CreateUValueSection(Vector2 p1, Vector2 p2, string text, double lenght, double FxValue, double uValue)
		{
			try
			{
				UValueSectionProperties UProps = Application.BaseProps.FindBaseProperties(typeof(UValueSectionElement), 0) as UValueSectionProperties;
				if (UProps == null)
				{
					UProps = new UValueSectionProperties(typeof(UValueSectionElement), 0);
				}
				UProps = UProps.Clone() as UValueSectionProperties;
				UProps.IsFreeUValue = true;
				UProps.Lettering = text;
				UProps.UValueLenght = lenght;
				UProps.UValue = uValue;
				UProps.FxTypeIndex = 0;
				UProps.FxValue = FxValue;
				bool fillPolygon = true;
				UValueSectionElement element = new UValueSectionElement(Document, fillPolygon, new Vector3(p1), new Vector3(p2), UProps);
				lastCreatedObject = element;
				BaseObjectCollList ValueSections = GetUValSectionElements();
				element.UValProps.SetLettering2(ValueSections.Count + 1);
				Document.InsertExclusively(element, ParentView.ViewMap, Document.UndoMode.CreateItem);
				bool refrahUValElements = element.Calc(element.UValProps);
				return true;
			}
			catch
			{
				lastCreatedObject = null;
				return false;
			}
		}

		public bool CreatePrintoutArea(double minX, double minY, double maxX, double maxY)
		{
			try
			{
				// Normalizes reversed corners: (5,1,2,4) gives x 2 to 5 and y 1 to 4. The points
				// run top-left, bottom-left, bottom-right, top-right at z 0.
				double xmin = Math.Min(minX, maxX);
				double ymin = Math.Min(minY, maxY);
				double x1 = Math.Max(minX, maxX);
				double y1 = Math.Max(minY, maxY);
				Vector3 p1 = new Vector3(xmin, y1, 0.0);
				Vector3 p2 = new Vector3(xmin, ymin, 0.0);
				Vector3 p3 = new Vector3(x1, ymin, 0.0);
				Vector3 p4 = new Vector3(x1, y1, 0.0);
				Filled2DProperties fillPropertries = Application.BaseProps.FindBaseProperties(typeof(PsiPrintBoxElement), 0, typeof(Filled2DProperties)) as Filled2DProperties;
				if (fillPropertries == null)
				{
					fillPropertries = new Filled2DProperties(typeof(PsiPrintBoxElement), 0, Filled2DType.fill);
				}
				bool FillPolygon = true;
				PsiPrintBoxElement element = new PsiPrintBoxElement(Document, FillPolygon, p1, p2, p3, p4, fillPropertries);
				lastCreatedObject = element;
				Document.InsertExclusively(element, ParentView.ViewMap, Document.UndoMode.CreateItem);
				return true;
			}
			catch
			{
				lastCreatedObject = null;
				return false;
			}
		}

		public BaseObject LastObject
		{
			get
			{
				return lastCreatedObject;
			}
		}

		/// <summary>
		/// Returns error when the properties are missing or the calculation type is neither f nor
		/// psi.
		/// </summary>
		public eCalculationType CalculationType
		{
			get
			{
				try
				{
					if (PsiProps == null)
					{
						return eCalculationType.error;
					}
					if (PsiProps.CalcType == ePsiThermTypeOfCalculation.fValue)
					{
						return eCalculationType.fRSI;
					}
					if (PsiProps.CalcType == ePsiThermTypeOfCalculation.psiValue)
					{
						return eCalculationType.psiValue;
					}
					return eCalculationType.error;
				}
				catch
				{
					return eCalculationType.error;
				}
			}
			set
			{
				// Only psiValue and fRSI change the type and refresh the main control; other
				// values are ignored.
				if (PsiProps != null)
				{
					switch (value)
					{
						case eCalculationType.psiValue:
						PsiProps.CalcType = ePsiThermTypeOfCalculation.psiValue;
						PsiTherm.UpdateMainControl();
						break;
						case eCalculationType.fRSI:
						PsiProps.CalcType = ePsiThermTypeOfCalculation.fValue;
						PsiTherm.UpdateMainControl();
						break;
					}
				}
			}
		}

		/// <summary>
		/// Zooms only when the view map is 2D; a null ParentView throws inside the try and does
		/// nothing.
		/// </summary>
		public void ZoomAll()
		{
			try
			{
				ViewMap2D map = ParentView.ViewMap as ViewMap2D;
				if (map != null)
				{
					map.ZoomAll();
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Returns null when the foil is not a 2D view, and the creation methods then fail and
		/// return false.
		/// </summary>
		public IView ParentView
		{
			get
			{
				BView2D parentFoil = Foil as BView2D;
				if (parentFoil != null)
				{
					return parentFoil.View;
				}
				return null;
			}
		}

		public Document ParentDocument
		{
			get
			{
				return Document;
			}
		}

		public BFoil ParentFoil
		{
			get
			{
				return Foil;
			}
		}

		public void SetPostionLettering(string posNum, string posName)
		{
			if (PsiProps != null)
			{
				PsiProps.GenePosNum = posNum;
				PsiProps.GenePosName1 = posName;
				PsiTherm.UpdateMainControl();
			}
		}

		/// <summary>
		/// Refuses hand edits, selection changes and view navigation.
		/// </summary>
		public override bool IsMutableBy(Modifications modification)
		{
			return !FlagSet.AnyFlagsSet(modification, Modifications.Hand) && 
			       !FlagSet.AnyFlagsSet(modification, Modifications.ModifySelection | Modifications.ViewNavigation) && true;
		}

		/// <summary>
		/// Lists are cleared before being dropped. After this, GetPoly2D falls back to the border
		/// polygon and Insert2DRep draws the dotted gray outline. Heat flows in the room matrix and
		/// clipped bounds of module symbols on the foil are also cleared.
		/// </summary>
		internal void EraseCalculationResults()
		{
			if (mesh2D != null)
			{
				mesh2D.Clear();
				mesh2D = null;
			}
			if (boundContur != null)
			{
				boundContur.Clear();
				boundContur = null;
			}
			if (femHeat != null)
			{
				femHeat = null;
			}
			if (fvmHeat != null)
			{
				fvmHeat = null;
			}
			if (femPlot != null)
			{
				femPlot = null;
			}
			flowPlot = null;
			if (PsiProps.RoomMatrix != null)
			{
				PsiProps.RoomMatrix.ClearHeatFlows();
			}
			if (Foil != null)
			{
				foreach (PsiModuleSymbol symbol in CollectModuleSymbols(((BGroup)Foil).BaseObjectList))
				{
					if (symbol.clippedBounds != null)
					{
						symbol.clippedBounds.Clear();
					}
				}
			}
			resultsFValCalc = null;
			resultsPsiCalc = null;
			posOfMinTempInside = null;
			countOfDifferentTemperatureBCs = 0;
		}

		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification(eventArgs);
			// Only the five child element types are handled; notifications from other senders
			// reach the base handler alone.
			if (eventArgs.Sender is SuperElementPoly || eventArgs.Sender is SuperElementRect || eventArgs.Sender is BoundaryElement || eventArgs.Sender is HeatSourceElement || eventArgs.Sender is PsiModuleSymbol)
			{
				switch (eventArgs.Description)
				{
					case BaseObjectEventDescription.BaseDataChanging:
					case BaseObjectEventDescription.BaseDataChanged:
					case BaseObjectEventDescription.ModObjPropChanging:
					case BaseObjectEventDescription.ModObjPropChanged:
					case BaseObjectEventDescription.ModObjPropChangedBalanced:
					case BaseObjectEventDescription.ScaleTransforming:
					case BaseObjectEventDescription.ScaleTransformed:
					case BaseObjectEventDescription.RepTransforming:
					case BaseObjectEventDescription.RepTransformed:
					case BaseObjectEventDescription.PropertiesBalanced:
					{
						IntegerObject intObj2;
						// FindElement resolves the sender's owning detail; this branch runs only
						// when that detail is this element.
						if (Equals(FindElement(eventArgs.Sender)))
						{
							if (((IPsiThermElement)eventArgs.Sender).NewCalculationIsNecessary)
							{
								EraseCalculationResults();
							}
							// Data is read as a depth value, and missing data counts as 1. A value
							// of 2 or more erases results if needed but skips recalculating the
							// contour and redrawing.
							intObj2 = eventArgs.Data as IntegerObject;
							if ((intObj2 != null ? intObj2.Value : 1) >= 2)
							{
								return;
							}
							CalcBoundContour(null);
							UpdateDrawing(null, PsiProps);
							return;
						}
						// When FindElement did not match, the detail found on this foil is tried
						// instead, with no depth check.
						PsiDetailElement detail = Find(Foil);
						if (detail != null && this == detail)
						{
							if (((IPsiThermElement)eventArgs.Sender).NewCalculationIsNecessary)
							{
								EraseCalculationResults();
							}
							CalcBoundContour(null);
							UpdateDrawing(null, PsiProps);
							return;
						}
						return;
					}
					case BaseObjectEventDescription.NotSpecified:
					case BaseObjectEventDescription.CreationStarted:
					case BaseObjectEventDescription.CreationContinued:
					case BaseObjectEventDescription.MovingStarted:
					case BaseObjectEventDescription.MovingContinued:
					case BaseObjectEventDescription.DeletingStarted:
					case BaseObjectEventDescription.ModifyingStarted:
					case BaseObjectEventDescription.DeletingCanceled:
					case BaseObjectEventDescription.DeletingContinued:
					case BaseObjectEventDescription.SelectingStarted:
					case BaseObjectEventDescription.SelectingContinued:
					case BaseObjectEventDescription.ReferenceAdded:
					case BaseObjectEventDescription.ReferenceRemoved:
					case BaseObjectEventDescription.AppliedData:
					break;
					// A BaseObject event from an owned child erases results only when a FEM plot
					// exists, whether or not the child asks for recalculation.
					case BaseObjectEventDescription.BaseObject:
					if (Equals(FindElement(eventArgs.Sender)) && femPlot != null)
					{
						EraseCalculationResults();
						CalcBoundContour(null);
						UpdateDrawing(null, PsiProps);
					}
					break;
					default:
					break;
				}
			}
		}

		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
		}

		public override object CloneUndo()
		{
			return new PsiDetailElement(this);
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The version is set to 3 before the base writes, so the stored version exceeds 2 and
			// the deserializing constructor reads the plots back. The keys must match that
			// constructor.
			ObjectVersion = 3;
			base.GetObjectData(info, context);
			info.AddValue("#1", boundContur);
			info.AddValue("#7", femPlot);
			info.AddValue("#12", flowPlot);
			info.AddValue("#13", resultsPsiCalc);
			info.AddValue("#14", resultsFValCalc);
			info.AddValue("#15", posOfMinTempInside);
			info.AddValue("#16", countOfDifferentTemperatureBCs);
		}

		/// <summary>
		/// Missing detail properties are replaced by defaults before the base finishes
		/// deserializing. The plots then get their element parent links set, and the heat-flow plot
		/// is unlocked.
		/// </summary>
		public override void OnDeserializationFinished()
		{
			if (PsiProps == null)
			{
				PsiDetailProperties Props = Application.BaseProps.FindBaseProperties(typeof(PsiDetailElement), 0, typeof(PsiDetailProperties)) as PsiDetailProperties;
				if (Props == null)
				{
					Props = new PsiDetailProperties(typeof(PsiDetailElement), 0);
				}
				int num = Properties.Add(Props);
			}
			base.OnDeserializationFinished();
			if (femPlot != null)
			{
				femPlot.ElementsSetParent();
			}
			if (flowPlot != null)
			{
				flowPlot.Unlock();
				flowPlot.ElementsSetParent();
			}
		}

		/// <summary>
		/// In non-section views, a contour with exactly one entry gives its first polygon, and
		/// otherwise the border polygon is used. Section views and exceptions, which are logged,
		/// fall back to the base.
		/// </summary>
		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			try
			{
				if (!(viewMan is ViewManSection))
				{
					if (boundContur != null && boundContur.Count == 1)
					{
						return boundContur[0].Contours[0];
					}
					return GetBorderPoly();
				}
			}
			catch (Exception exc)
			{
				Logging.Log(this, exc.StackTrace, LoggingType.Error);
			}
			return base.GetPoly2D(viewMan);
		}

		public override void Insert2DRep(ViewMan2D viewMan)
		{
			// Nothing is drawn unless the element is view-specific.
			if (!IsViewSpecific)
			{
				return;
			}
			// The border polygon is cached once at z 0 and is not rebuilt on later calls.
			if (poly == null)
			{
				poly = new Poly3(GetBorderPoly(), 0.0);
			}
			if (!(viewMan is ViewManSection))
			{
				var Props = PsiProps;
				if (boundContur != null)
				{
					Insert2DRepBoundaryCurve(this, boundContur, viewMan, FillProps.LineProps);
				}
				else
				{
					// These assignments change the element's own fill properties, so the dotted
					// light-gray style stays after this call.
					FillProps.FillProps.FillStyle = FillStyle.transparent;
					FillProps.LineProps.PenStyle = PenStyle.dot;
					FillProps.LineProps.LineColor = Color.LightGray;
					viewMan.InsertPoly3(this, poly, FillProps.LineProps, FillProps.FillProps, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.ModifySelection | V2DObjectBehaviorFlags.ViewNavigation);
				}
				// Cleared after every non-section draw, with or without a contour.
				Props.DrawMacroElements = false;
			}
		}

		/// <summary>
		/// Draws each contour as separate segments with snapping enabled. The modulo closes the
		/// ring: 4 points give segments 0-1, 1-2, 2-3 and 3-0.
		/// </summary>
		internal static void Insert2DRepBoundaryCurve(BaseObject obj, Poly2ExList list, ViewMan2D viewMan, LineProperties line)
		{
			foreach (var poly2Ex in list)
			{
				foreach (Poly2 poly3 in poly2Ex.Contours)
				{
					for (int i = 0; i < poly3.Points.Count; i++)
					{
						int num = (i + 1) % poly3.Points.Count;
						viewMan.InsertLineSegment(obj, poly3.Points[i], poly3.Points[num], line, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.ModifySelection | V2DObjectBehaviorFlags.ViewNavigation | V2DObjectBehaviorFlags.Snap);
					}
				}
			}
		}

		/// <summary>
		/// Returns the first line that contains the point within 1e-5, or null when no line does.
		/// </summary>
		private Line2 FindLine2Of2DPointNumbers(Line2List p, Vector2 P7)
		{
			foreach (Line2 line in p)
			{
				if (Vector2.IsPointOnLine(P7, line.p1, line.p2, 1e-5))
				{
					return line;
				}
			}
			return null;
		}

		internal const double MinGap = 0.005;

		/// <summary>
		/// Larger than MinGap by 0.0001.
		/// </summary>
		internal const double MinGapTolerance = 0.0051;

		private Poly3 poly;

		private Poly2ExList boundContur;

		private PlotElementList femPlot;

		private PlotHeatFlow flowPlot;

		private ResultPsiValuesClass resultsPsiCalc;

		private ResultFValuesClass resultsFValCalc;

		private Vector2 posOfMinTempInside;

		private int countOfDifferentTemperatureBCs;

		private HeatConduction2D femHeat;

		private IFvmHeat2D fvmHeat;

		private Mesh.Mesh2D mesh2D;

		private PsiThermCalcProtocol protoForm;

		/// <summary>
		/// True from CreateHeatArea until CreateHeatBoundary recomputes the contour.
		/// </summary>
		private bool isNeedToCalcSuperElementBoundarys;

		/// <summary>
		/// Set by the area, U-value and printout creation methods, cleared when they fail, and
		/// exposed through LastObject.
		/// </summary>
		private BaseObject lastCreatedObject;
	}
}
