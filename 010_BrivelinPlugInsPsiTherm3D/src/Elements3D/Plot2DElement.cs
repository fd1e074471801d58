/*
 * Plot2DProperties holds the display settings for a two-dimensional temperature plot and writes
 * them with a version number, so older data can still be read. Plot2DElement is a document element
 * that builds its plot data only when first needed. It takes a PlotElementList from the active
 * PsiDetail3DElement, computes isotherms at the configured step distance, and cuts gaps into the
 * isotherm polylines where lettering text boxes are placed. The element refuses move, rotate,
 * mirror and transform modifications. Its 2D outline is the plot's extent rectangle, or a tiny
 * square when there is no plot data.
 */
namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Windows.Forms;
	using System.Runtime.Serialization;

	using Brivelin.CyMath;
	using Brivelin.PrilaZo;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Collections;
	using Brivelin.CyCore.UndoRedo;
	using Brivelin.PrilaZo.Configuration;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyAEC;
	using Brivelin.CyAEC.Elements;

	using DraraLio.Fem2DHeat.Plot;
	using ResourceHelper = Brivelin.PlugIns.PsiTherm3D.ResourceHelper;


	#region class Plot2DProperties

	/// <summary>
	/// Display settings for the plot. New fields must be added in three places: GetObjectData, the
	/// deserialization constructor under a new DataVersion check, and CopyTransientMembers.
	/// </summary>
	[Serializable()] 
	public class Plot2DProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
			{
		#region members

		private bool drawFEMElements;
		private bool drawFillColor;
		private eDrawingElementRepresentationMode repMode = eDrawingElementRepresentationMode.replacementRepresentation;
		private	bool drawIsotherms = true;
		/// <summary>
		/// These defaults are what data from an older DataVersion keeps for any fields it does not
		/// contain.
		/// </summary>
		private double drawFillTransparentFactor = 1.0;
		/// <summary>
		/// Step between neighbouring isotherms, passed as a float to CalcIsoThermes in
		/// Plot2DElement.
		/// </summary>
		private	double drawIsoStepDistance = 2.0;
		private bool drawLabels = true;
		private bool drawPrintBox = true;
		private bool drawSectionViewSymbols = true;
		private bool drawColorBar = true;
		private bool drawMaterialLegend = true;
		private bool drawBoundaryLegend = true;

		#endregion members


		#region ctor

		public Plot2DProperties(Type baseObjectType, int subType)
			: base(baseObjectType, subType)
		{
		}


		/// <summary>
		/// The base copy is made first, then all twelve display settings are copied from the
		/// source.
		/// </summary>
		public Plot2DProperties(Plot2DProperties source)
			: base(source)
		{
			CopyTransientMembers(this, source);
		}


		/// <summary>
		/// Fields are read in stages keyed on DataVersion, so data saved with an older version
		/// keeps the defaults for fields added later. For example, DataVersion 3 reads the first
		/// seven values and leaves repMode, the section symbols, the colour bar and both legends at
		/// their defaults.
		/// </summary>
		protected Plot2DProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			if (DataVersion > 1)
			{
				DrawFEMElements = (bool)info.GetValue("DrawFEMElements", typeof(bool));
				DrawFillColor = (bool)info.GetValue("DrawFillColor", typeof(bool));
				DrawIsotherms = (bool)info.GetValue("DrawIsotherms", typeof(bool));
				drawIsoStepDistance = (double)info.GetValue("drawIsoStepDistance", typeof(double));
				drawFillTransparentFactor = (double)info.GetValue("drawFillTransparentFactor", typeof(double));
			}
			if (DataVersion > 2)
			{
				drawLabels = (bool)info.GetValue("drawLabels", typeof(bool));
				drawPrintBox = (bool)info.GetValue("drawPrintBox", typeof(bool));
			}
			if (DataVersion > 3)
			{
				repMode = (eDrawingElementRepresentationMode)info.GetValue("repMode", typeof(eDrawingElementRepresentationMode));
			}
			if (DataVersion > 4)
			{
				// This read is outside the try, so only the colour bar flag below falls back to
				// its default when its entry is missing.
				drawSectionViewSymbols = (bool)info.GetValue("drawSectionViewSymbols", typeof(bool));

				// catch exceptions to avoid crashes when loading old data
				try
				{
					drawColorBar = (bool)info.GetValue("drawColorBar", typeof(bool));
				}
				catch (Exception)
				{
				}
			}
			if (DataVersion > 5)
			{
				// catch exceptions to avoid crashes when loading old data
				try
				{
					// Both legend flags share one try. If the material entry is missing, the
					// boundary flag is not read either and stays true.
					drawMaterialLegend = (bool)info.GetValue("drawMaterialLegend", typeof(bool));
					drawBoundaryLegend = (bool)info.GetValue("drawBoundaryLegend", typeof(bool));
				}
				catch (Exception)
				{
				}
			}
		}

		#endregion ctor


		#region properties

		public eDrawingElementRepresentationMode RepMode
		{
			get { return repMode; }
			set { repMode = value; }
		}


		public bool DrawFEMElements
		{
			get { return drawFEMElements; }
			set { drawFEMElements = value; }
		}


		public bool DrawIsotherms
		{
			get { return drawIsotherms; }
			set { drawIsotherms = value; }
		}


		public bool DrawFillColor
		{
			get { return drawFillColor; }
			set { drawFillColor = value; }
		}


		public double DrawFillTransparentFactor
		{
			get { return drawFillTransparentFactor; }
			set { drawFillTransparentFactor = value; }
		}


		public double DrawIsoStepDistance
		{
			get { return drawIsoStepDistance; }
			set { drawIsoStepDistance = value; }
		}


		public bool DrawLabels
		{
			get { return drawLabels; }
			set { drawLabels = value; }
		}


		public bool DrawPrintBox
		{
			get { return drawPrintBox; }
			set { drawPrintBox = value; }
		}


		public bool DrawSectionViewSymbols
		{
			get { return drawSectionViewSymbols; }
			set { drawSectionViewSymbols = value; }
		}


		public bool DrawColorBar
		{
			get { return drawColorBar; }
			set { drawColorBar = value; }
		}


		public bool DrawMaterialLegend
		{
			get { return drawMaterialLegend; }
			set { drawMaterialLegend = value; }
		}


		public bool DrawBoundaryLegend
		{
			get { return drawBoundaryLegend; }
			set { drawBoundaryLegend = value; }
		}

		#endregion properties




		#region methods

		/// <summary>
		/// Every field is written under DataVersion 6, so reading the data back passes all five
		/// version checks in the deserialization constructor.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			this.DataVersion = 6;
			base.GetObjectData(info, context);
			info.AddValue("DrawFEMElements", drawFEMElements);
			info.AddValue("DrawFillColor", drawFillColor);
			info.AddValue("DrawIsotherms", drawIsotherms);
			info.AddValue("drawIsoStepDistance", drawIsoStepDistance);
			info.AddValue("drawFillTransparentFactor", drawFillTransparentFactor);
			info.AddValue("drawLabels", drawLabels);
			info.AddValue("drawPrintBox", drawPrintBox);
			info.AddValue("repMode", repMode);
			info.AddValue("drawSectionViewSymbols", drawSectionViewSymbols);
			info.AddValue("drawColorBar", drawColorBar);
			info.AddValue("drawMaterialLegend", drawMaterialLegend);
			info.AddValue("drawBoundaryLegend", drawBoundaryLegend);
		}


		public override object Clone()
		{
			return new Plot2DProperties(this);
		}

		/// <summary>
		/// Shared by the copy constructor and CopyValuesTo. A mix of properties and fields is used
		/// here, but the setters only assign, so the effect is the same.
		/// </summary>
		static private void CopyTransientMembers(Plot2DProperties self, Plot2DProperties source)
		{
			self.RepMode = source.RepMode;
			self.DrawFEMElements = source.DrawFEMElements;
			self.DrawFillColor = source.DrawFillColor;
			self.DrawIsotherms = source.DrawIsotherms;
			self.DrawIsoStepDistance = source.drawIsoStepDistance;
			self.DrawFillTransparentFactor = source.drawFillTransparentFactor;
			self.DrawLabels = source.DrawLabels;
			self.DrawPrintBox = source.DrawPrintBox;
			self.drawSectionViewSymbols = source.drawSectionViewSymbols;
			self.DrawColorBar = source.DrawColorBar;
			self.DrawMaterialLegend = source.DrawMaterialLegend;
			self.DrawBoundaryLegend = source.DrawBoundaryLegend;
		}



		/// <summary>
		/// Copies into another Plot2DProperties. A null destination throws, copying onto itself
		/// does nothing, and base values are copied before the plot settings.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (null == destination)
				throw new BaseArgumentNullException("destination");

			if (destination == this) return;

			Plot2DProperties self = ((Plot2DProperties)destination);
			if (null == self)
			{
				throw new BaseArgumentException(Brivelin.PlugIns.PsiTherm3D.Resources.LoadString("CyUtil", 8), "destination");
			}

			base.CopyValuesTo (destination);
			CopyTransientMembers(self, this);
		}


		/// <summary>
		/// An exception from the base reconstruction is logged at debug level with its stack trace
		/// and is not passed on.
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences ();
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
			}
		}




		#region ICyDialogPageProvider Members

		/// <summary>
		/// Raises the adding and added events with the same arguments so handlers can contribute
		/// pages, then reports success.
		/// </summary>
		public bool AddDialogPages(Brivelin.CyGUI.Base.CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs e1 = new AddDialogPagesEventArgs(args);
			this.FireAddingDialogPages(e1);
			this.FireAddedDialogPages(e1);
			return true;
		}

		#endregion


		#region ICyDialogDefaultsProvider

		/// <summary>
		/// The result only tells whether the event supplied a configuration category; no values are
		/// read from it.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				bool done = false;
				CyConfigCategory configCategory = eventArgs.ConfigCategory;
				if (null != configCategory)
				{
				done = true;
				}
				return done;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
				return false;
			}
		}

		
		/// <summary>
		/// Returns false on every path.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory configCategory = eventArgs.ConfigCategory;
				return false;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
				return false;
			}
		}

		#endregion ICyDialogDefaultsProvider


		/// <summary>
		/// The helper in PsiDetail3DProperties maps the index to a representation mode and writes
		/// it into repMode by reference.
		/// </summary>
		public void SetDrawingElementsModus(int index)
		{
			PsiDetail3DProperties.SetDrawingElementsModus(index, ref repMode);
		}

		#endregion methods

	}

	#endregion class Plot2DProperties




	#region class Plot2DElement

	/// <summary>
	/// Document element showing the 2D temperature plot. Its plot data is cached in ownPlot and
	/// rebuilt on demand from the active detail element.
	/// </summary>
	[Serializable()] 
	public class Plot2DElement : AECElement, ICloneable, ISerializable, IPsiTherm3DElement, IPsiTherm3DPlotElement
	{
		#region members

		/// <summary>
		/// Cached plot data. A null or empty value makes OwnPlotForViewManager rebuild it;
		/// ConstructSolidGeometry sets it to null.
		/// </summary>
		private PlotElementList ownPlot;

		#endregion members




		#region ctor

		/// <summary>
		/// Stores a clone of the given properties, so later changes to the caller's object do not
		/// reach this element.
		/// </summary>
		public Plot2DElement(Document doc, Plot2DProperties properties)
			: base(doc)
		{
			DrawingPriority = 5;
			int dataIndex = Properties.Add(properties.Clone() as AECProperties);
		}


		/// <summary>
		/// ownPlot is not copied here, so the copy builds its own plot data the first time it is
		/// needed.
		/// </summary>
		public Plot2DElement(Plot2DElement source)
			: base(source)
		{
		}


		/// <summary>
		/// Missing or unreadable plot data is left null and rebuilt later on demand.
		/// </summary>
		protected Plot2DElement(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			try
			{
				ownPlot = (PlotElementList)info.GetValue("ownPlot", typeof(PlotElementList));
			}
			catch
			{
				ownPlot = null;
			}
		}

		#endregion ctor




		#region properties

		public PlotElementList OwnPlot
		{
			get { return ownPlot; }
			set { ownPlot = value;}
		}
		#endregion properties




		#region methods

		/// <summary>
		/// The clone gets a fresh guid so it is a separate object in the document, unlike the copy
		/// made by CloneUndo.
		/// </summary>
		public override object Clone()
		{
			Plot2DElement newElement = new Plot2DElement(this);
			newElement.objectGuid = Guid.NewGuid();
			return newElement;
		}


		public override bool SaveToSymbolFile
		{
			get { return false; }
		}


		/// <summary>
		/// Any of the four geometric modification flags makes the element immutable; all other
		/// modifications are allowed.
		/// </summary>
		public override bool IsMutableBy(Modifications modification)
		{
			if (FlagSet.AnyFlagsSet(modification, Modifications.Mirrorered |
												  Modifications.Rotated |
												  Modifications.Transformed |
												  Modifications.Moved))
				return false;

			return true;
		}


		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
		}

		protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs)
		{
			base.OnBaseObjectNotification (eventArgs);
		}


		/// <summary>
		/// Only records an undo entry; the element's position is not changed.
		/// </summary>
		public override void Move(Vector3 translation, bool createUndoEntry)
		{
			if (createUndoEntry)
				Document.DocUndoManager.AddElement(this);
		}


		/// <summary>
		/// Records undo, then removes and re-inserts the element in the view managers so its
		/// representation is refreshed. No geometry of this class changes.
		/// </summary>
		public override void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry)
		{
			if (createUndoEntry)
			{
				bool result = Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.bObjModifiedByCommand, this, ResourceHelper.GetString("FirstPageTitle"));
			}
			Document.ViewManRemove(this, true);
			Document.ViewManInsert(this, true);
		}


		/// <summary>
		/// Like Rotate: records undo and re-registers the element with the view managers.
		/// </summary>
		public override void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry)
		{
			if (createUndoEntry)
			{
				bool result = Document.DocUndoManager.AddOneEntry(UndoManager.UndoType.bObjModifiedByCommand, this, ResourceHelper.GetString("FirstPageTitle"));
			}
		
			Matrix4 mirror = new Matrix4();
			mirror.InitMirrored(center, axis);
			Document.ViewManRemove(this, true);
			Document.ViewManInsert(this, true);
		}


		public override void Mirror(Plane plane, bool createUndoEntry)
		{
		}


		public override void Transform(Matrix4 matrix, bool createUndoEntry)
		{
		}


		/// <summary>
		/// Skips view managers whose view-specific preference differs from the element's
		/// IsViewSpecific, then makes sure plot data exists. Errors are logged, not thrown.
		/// </summary>
		public override void Insert2DRep(ViewMan2D viewMan)
		{
			try
			{
				if ( (viewMan.PrefersViewSpecific && this.IsViewSpecific == false) || ((viewMan.PrefersViewSpecific == false) && this.IsViewSpecific == true) )
				{
					return;
				}

				OwnPlotForViewManager(viewMan);
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
			}
		}


		/// <summary>
		/// Clearing the cache after the base call makes the next 2D request fetch and recalculate
		/// the plot data.
		/// </summary>
		public override void ConstructSolidGeometry()
		{
			base.ConstructSolidGeometry ();
			try
			{
				ownPlot = null;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
			}
		}


		public override void Insert3DRep(ViewMan3D viewMan)
		{
		}



		public override Poly2 GetPoly2D(ViewMan2D viewMan)
		{
			return InsertEEPlotData2DPoly2(viewMan, this);
		}



		/// <summary>
		/// Outline from the plot extents, for example minX 1, minY 2 and size 3 by 4 give (1,2),
		/// (4,2), (4,6), (1,6). Without plot data, with no elements, or after an exception, a
		/// 0.02-wide square centred on the origin is returned.
		/// </summary>
		internal static Poly2 InsertEEPlotData2DPoly2(ViewMan2D viewMan, Plot2DElement eePlot2D)
		{
			try
			{
				Poly2 rect = new Poly2();
				PlotElementList femPlot = eePlot2D.OwnPlotForViewManager(viewMan);
				if (femPlot != null && femPlot.EleList.Count > 0)
				{
					rect.AddPoint(new Vector2(femPlot.minX, femPlot.minY));
					rect.AddPoint(new Vector2(femPlot.minX + femPlot.sizeX, femPlot.minY));
					rect.AddPoint(new Vector2(femPlot.minX + femPlot.sizeX, femPlot.minY + femPlot.sizeY));
					rect.AddPoint(new Vector2(femPlot.minX, femPlot.minY + femPlot.sizeY));
				}
				else
				{
					rect.AddPoint(new Vector2(-0.01, -0.01));
					rect.AddPoint(new Vector2(0.01, -0.01));
					rect.AddPoint(new Vector2(0.01, 0.01));
					rect.AddPoint(new Vector2(-0.01, 0.01));
				}
				return rect;
			}
			catch
			{
				Poly2 rect = new Poly2();
				rect.AddPoint(new Vector2(-0.01, -0.01));
				rect.AddPoint(new Vector2(0.01, -0.01));
				rect.AddPoint(new Vector2(0.01, 0.01));
				rect.AddPoint(new Vector2(-0.01, 0.01));
				return rect;
			}
		}


		public override void OnReconstructSolidGeometry()
		{
			base.OnReconstructSolidGeometry ();
		}


		protected override void OnDocumentBaseObjectModified(Document sender, BaseObjectEventArgs eventArgs)
		{
			base.OnDocumentBaseObjectModified (sender, eventArgs);
		}


		public override object CloneUndo()
		{
			Plot2DElement theData = new Plot2DElement(this);
			return theData;
		}


		/// <summary>
		/// A null page dialog yields null. Otherwise the title is set, pages are added, and the
		/// dialog is set to copy and use the page data.
		/// </summary>
		public override IList PreparePageDialog(CyDialogPageArgs args)
		{
			if (args.PageDialog == null)
				return null;

			args.PageDialog.Text = ResourceHelper.GetString("FirstPageTitle");
			IList newPages = AddDialogPages(args);

			args.PageDialog.DataEventHandling = PageEventHandlingType.Copy | PageEventHandlingType.Uses;
			return newPages;
		}


		/// <summary>
		/// ownPlot is written before the base data under object version 2; the deserialization
		/// constructor reads it by name.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			this.ObjectVersion = 2;
			info.AddValue("ownPlot", ownPlot);
			base.GetObjectData (info, context);
		}

		public bool IsPartOfPsiTherm
		{
			get { return true; }
		}


		/// <summary>
		/// Returns the first Plot2DProperties in the element's property list, or null if there is
		/// none.
		/// </summary>
		public Plot2DProperties Plot2DProps
		{
			get
			{
				IBasePropertiesEnumerator ienum = this.Properties.GetEnumerator();
				{
					while (ienum.MoveNext())
					{
						BaseProperties baseProperties = (BaseProperties)ienum.Current;
						if (baseProperties is Plot2DProperties)
						{
							return baseProperties as Plot2DProperties;
						}
					}
				}
				return null;
			}
		}


		/// <summary>
		/// Ignores null and adds a reference only once per object.
		/// </summary>
		internal void AddReferenceTo(BaseObject bo)
		{
			if (bo != null)
			{
				if (this.HasReferenceTo(bo))
					return;

				base.AddReferenceTo(bo);
			}
		}


		/// <summary>
		/// Looks up the temperature in three steps: a node within 0.002, then the element
		/// containing the point, which writes the temperature itself, then a node within 0.1.
		/// Returns false when there is no plot or all three fail.
		/// </summary>
		internal bool GetPlotTemperature(Vector2 coordinates, ref double temperature)
		{
			if (ownPlot != null)
			{
				HeatNode fmn = ownPlot.FindNearestNode(coordinates.x, coordinates.y, 0.002) as HeatNode;
				if (fmn != null)
				{
					temperature = fmn.temperature;
					return true;
				}
				else
				{
					if (ownPlot.FindElement(coordinates.x, coordinates.y, ref temperature) != null)
					{
						return true;
					}
					else
					{
						fmn = ownPlot.FindNearestNode(coordinates.x, coordinates.y, 0.1) as HeatNode;
						if (fmn != null)
						{
							temperature = fmn.temperature;
							return true;
						}
					}
				}
			}
			return false;
		}


		/// <summary>
		/// Returns the first Plot2DElement in the list, or null for a null list or when none is
		/// found.
		/// </summary>
		internal static Plot2DElement GetPlotData2DFromList(Brivelin.CyCore.Collections.BaseObjectCollList baseObjects)
		{
			if (baseObjects == null)
				return null;

			IIBaseObjectEnumerator ienum = baseObjects.GetEnumerator();
			{
				while(ienum.MoveNext())
				{
					object obj = ienum.Current;
					if (obj is Plot2DElement)
					{
						return obj as Plot2DElement;
					}
				}
			}
			return null;			
		}

		/// <summary>The detail the plot of the foil belongs to; null without a plot or detail.</summary>
		internal static PsiDetail3DElement GetParentDetailElement(BFoil foil)
		{
			return PsiDetail3DElement.GetParentFromPlotElement(GetPlotData2DFromFoil(foil));
		}

		/// <summary>
		/// Any exception, such as from a null foil, yields null.
		/// </summary>
		internal static Plot2DElement GetPlotData2DFromFoil(BFoil baseObject)
		{
			try
			{
				return GetPlotData2DFromList(baseObject.BaseObjectList);
			}
			catch
			{
				return null;
			}
		}


		#region ++++++++++++++ Isolinien und Isothermentexte ++++++++++++++++++

		/// <summary>
		/// Clears the previous lettering so repeated calls do not pile up text boxes. The search
		/// length h is 0.6 × 5 × lettering height, for example a height of 0.5 gives 1.5. The fixed
		/// isotherms are processed before the regular ones, so they get first claim on text
		/// positions.
		/// </summary>
		static private void CutIsoLetteringSegments(PlotElementList ownPlot, PsiDetail3DElement psiSubProject)
		{
			try
			{
				ownPlot.IsoLetteringList.Clear();
				ownPlot.IsoTextBoxList.Clear();
				PsiDetail3DProperties properties = psiSubProject.DetailProps;
				if (properties.DrawIsoWithLettering)
				{
					float h = (float)(properties.DrawIsoLetteringHeight * 0.6 * (1.0 + 4.0));
					CutIsoLetteringSegmentsProcess(ownPlot, properties, h, ownPlot.IsoThermListFix);
					CutIsoLetteringSegmentsProcess(ownPlot, properties, h, ownPlot.IsoThermList);
				}
			}
			catch
			{
			}
		}


		/// <summary>
		/// Opens a gap in each lettered isotherm. The nodes up to the lettering start stay in the
		/// original polyline, and the nodes from the lettering end become a new polyline in the
		/// list. For example, 20 nodes lettered over indices 8 to 12 leave nodes 0 to 8 and add
		/// nodes 12 to 19. A part with fewer than two nodes is dropped.
		/// </summary>
		static private void CutIsoLetteringSegmentsProcess(PlotElementList ownPlot, PsiDetail3DProperties properties, float h, PlotList<PlotIsoThermPoly> locIsoList)
		{
			List<PlotIsoThermPoly> scannedIsoThermPolys = FillIsoLettering(ownPlot, properties, h, locIsoList);

			if (scannedIsoThermPolys.Count > 0)
			{
				foreach (PlotIsoThermPoly baseIso in scannedIsoThermPolys)
				{
					try
					{
						List<PlotTextBox> subItem = baseIso.tag as List<PlotTextBox>;
						if (subItem != null)
						{
							PlotIsoThermPoly isoLetteringLine = subItem[0].tag as PlotIsoThermPoly;
							int letteringLettingStart = baseIso.nodes.IndexOf(isoLetteringLine.nodes[0]);
							int letteringLettingEnd = baseIso.nodes.IndexOf(
							isoLetteringLine.nodes[isoLetteringLine.nodes.Count - 1]);

							PlotIsoThermPoly part1 = new PlotIsoThermPoly();
							PlotIsoThermPoly part2 = new PlotIsoThermPoly();
							for (int i = 0; i <= letteringLettingStart; i++)
							{
								part1.nodes.Add(baseIso.nodes[i]);
							}
							for (int i = letteringLettingEnd; i < baseIso.nodes.Count; i++)
							{
								part2.nodes.Add(baseIso.nodes[i]);
							}

							baseIso.nodes.Clear();

							if (part1.nodes.Count > 1)
							{
								baseIso.nodes.AddRange(part1.nodes);
							}
							if (part2.nodes.Count > 1)
							{
								locIsoList.Add(part2);
							}
						}
					}
					catch
					{
					}
				}
			}
		}

		/// <summary>
		/// Places at most one text box per isotherm and tags each isotherm with its list of text
		/// boxes. Only isotherms that received a box are returned.
		/// </summary>
		static private List<PlotIsoThermPoly> FillIsoLettering(PlotElementList ownPlot, PsiDetail3DProperties properties, float h, PlotList<PlotIsoThermPoly> locIsoList)
		{
			List<PlotIsoThermPoly> scannedIsoThermPolys = new List<PlotIsoThermPoly>();
			int plotNumber = 0;
			int letteringOffset = 8;

			int measureStart = 0;
			int measureEnd = 0;

			foreach (PlotIsoThermPoly iso in locIsoList)
			{
				int isoLength = iso.nodes.Count;

				// The divisor for this isotherm is taken before the rotation below. It cycles 8,
				// 6, 4, 3, so a first isotherm with 24 nodes gets 3, and the second uses 6.
				int memoryCount = isoLength / letteringOffset;

				List<PlotTextBox> textList = new List<PlotTextBox>();
				iso.tag = textList;

				if (letteringOffset == 8)
				{
					letteringOffset = 6;
				}
				else if (letteringOffset == 6)
				{
					letteringOffset = 4;
				}
				else if (letteringOffset == 4)
				{
					letteringOffset = 3;

				}
				else
				{
					letteringOffset = 8;
				}

				// FindSegment returns the start and end node indices of a stretch suitable for the
				// text; those nodes become the lettering polyline.
				if (iso.FindSegment(memoryCount, h, ref measureStart, ref measureEnd))
				{
					PlotIsoThermPoly pList = new PlotIsoThermPoly();
					for (int j = measureStart; j <= measureEnd; j++)
					{
						pList.nodes.Add(iso.nodes[j]);
					}
		
					HeatNode firstNode = pList.nodes[0] as HeatNode;
					HeatNode lastNode = pList.nodes[pList.nodes.Count - 1] as HeatNode;

					PlotTextBox tBox = new PlotTextBox(firstNode, lastNode, (float)properties.DrawIsoLetteringHeight);

					// IsoTextBoxList keeps growing across both isotherm lists, so a box
					// overlapping any earlier box is dropped and that isotherm stays uncut.
					if (ownPlot.FindOverlappedTextBox(tBox) == null)
					{
						ownPlot.IsoTextBoxList.Add(tBox);
						ownPlot.IsoLetteringList.Add(pList);
						tBox.tag = pList;
						textList.Add(tBox);
						scannedIsoThermPolys.Add(iso);
					}
				}
				plotNumber++;
			}
			return scannedIsoThermPolys;
		}


		/// <summary>
		/// Rebuilds only when the cache is null or empty: it takes the plot from the active detail
		/// element, computes isotherms with the step distance and free temperatures, then cuts the
		/// lettering gaps. A filled cache is returned without recalculation, and without an active
		/// detail element the cache stays as it was.
		/// </summary>
		internal PlotElementList OwnPlotForViewManager(ViewMan2D viewMan)
		{
			if (ownPlot == null || ownPlot.EleList.Count < 1)
			{
				PsiDetail3DElement psiSubProject = PsiTherm3D.GetActivePsiDetail3DElement();
				if (psiSubProject != null)
				{
					ownPlot = psiSubProject.OwnPlotForViewManager(viewMan);
					if (null != ownPlot)
					{
						float isoSpacing = (float)Plot2DProps.DrawIsoStepDistance;
						float[] freeIsoTemperatures = psiSubProject.DetailProps.GetFreeIsothermesTemperatures();
						ownPlot.CalcIsoThermes( isoSpacing, freeIsoTemperatures);
						CutIsoLetteringSegments(ownPlot, psiSubProject);
					}
				}
			}
			return ownPlot;
		}


		/// <summary>
		/// Unlike OwnPlotForViewManager, this always recomputes isotherms and lettering on the
		/// current plot. Without an active detail element, the free temperatures are null and the
		/// lettering lists end up empty, because CutIsoLetteringSegments fails after clearing them.
		/// </summary>
		internal void CreatePlotWithCutLettering(ViewMan2D viewMan)
		{
			PlotElementList plot2DData = OwnPlotForViewManager(viewMan);
			if (plot2DData != null)
			{
				float isoSpacing = (float)Plot2DProps.DrawIsoStepDistance;

				float[] freeIsoTemperatures = null;
				PsiDetail3DElement psiSubProject = PsiTherm3D.GetActivePsiDetail3DElement();
				if (psiSubProject != null)
				{
					freeIsoTemperatures = psiSubProject.DetailProps.GetFreeIsothermesTemperatures();
				}
				bool result = plot2DData.CalcIsoThermes( isoSpacing, freeIsoTemperatures);

				CutIsoLetteringSegments(plot2DData, psiSubProject);
			}
		}


		#endregion ++++++++++++++ Isolinien und Isotherment-Texte ++++++++++++++++++


		/// <summary>
		/// Plot elements get their parent links restored before the base completes deserialization.
		/// </summary>
		public override void OnDeserializationFinished()
		{
			if (ownPlot != null)
				ownPlot.ElementsSetParent();
			base.OnDeserializationFinished();
		}


		#region IPsiTherm3DElement Members

		public bool IsPlotElement
		{
			get
			{
				return true;
			}
		}


		#endregion

		#endregion methods
	}

	#endregion class Plot2DElement
}
