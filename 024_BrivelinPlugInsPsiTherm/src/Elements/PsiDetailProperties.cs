using System;
using System.Collections.Generic;
using System.IO;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using static DraraLio.FemMath.StiffnessMatrixBase;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyMath;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Printout;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;


namespace Brivelin.PlugIns.PsiTherm.Elements
{
	/// <summary>
	/// Properties-Klasse für das DetailView.
	/// Es wird vom <see cref="Brivelin.CyAEC.Elements.AECProperties">AECProperties</see> abgeleitet.
	/// </summary>
	/// <remarks>
	/// Dafür verwendet es sein Hauptelement <see cref="PsiDetailObject" />.
	/// </remarks>
	[Serializable]
	public class PsiDetailProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Data fields 

		private int modus;
		internal bool ItIsPossibleToShowStandartSaveButton = true;
		private string genePosNum = "";
		private string genePosName1 = "";
		private double geneLength;
		private string remarkText1 = "";
		private string remarkText2 = "";
		private string remarkText3 = "";
		private string remarkText4 = "";
		/// <summary>
		/// Die Größe des Detailausschnitts.
		/// </summary>
		private double size = 3;
		/// <summary>
		/// Die Lage des linken oberen Randpunkts des Detailausschnitts.
		/// </summary>
		private Vector2 origin = new Vector2();
		private eDrawElementScale drawElementScale;
		private bool drawBoundary = true;
		private BoundaryDrawProperties drawLetteringProps = new BoundaryDrawProperties();
		private bool drawDetailBox = true;
		private bool drawEleNum = true;
		private bool drawFEMElements = true;
		private bool drawFillColor = true;
		private bool drawMatNum = true;
		private bool drawSuperElements = true;
		private bool drawSchematicRepresentation = true;
		private bool drawFillElements = true;
		private bool drawMacroElements;
		private bool drawUValueSectionElements = true;
		private bool drawHeatSourceElements = true;
		private bool drawHeatSourceLetterings = true;
		private double drawFillTransparentFactor = 1.0;
		private bool drawLabels = true;

		private bool drawPrintBox = true;
		private bool drawColorBar = true;
		private bool drawMateriallegend = true;
		private bool drawBoundaryLegend = true;
		private bool drawHeatFlow = false;
		private double drawHeatFlowTransparentFactor = 1.0;
		private bool drawHeatFlowIsotherms = false;
		private bool drawHeatFlowArrows = false;
		private double drawHeatFlowArrowMaxLen = 0.05;
		private double drawHeatFlowArrowGridDist = 0.05;
		private int drawHeatFlowIsoStepCount = 10;
		private bool drawHeatFlowColorBar = true;
		private bool drawIsotherms = true;
		private double drawIsoStepDistance = 2.5;
		private bool drawIsoColored = true;
		private bool drawIsoWithLettering = false;
		private double drawIsoLetteringHeight = 0.05;

		private double drawFreeIsoLineWidth = 0.35;
		/// <summary>
		/// Soll die bestimmte Isotherme gezeichnet werden oder nicht
		/// </summary>
		private bool[]  drawFreeIsoWith = new bool[]{false,false};
		/// <summary>
		/// Temperaturwert der bestimmte Isotherme
		/// </summary>
		private double[] drawFreeIsoTemp= new double[]{12.6,0};
		/// <summary>
		/// Farbe der bestimmte Isotherme
		/// </summary>
		private Color[] drawFreeIsoColor = new Color[]{Color.Red,Color.Blue};

		private PictureSettingProperties pictureHatched = new PictureSettingProperties( typeof( PictureSettingProperties), 0, (PictureSetting.BitmapType)A.PrintoutPicture.Measure); //SurfaceType.Hatched
		private PictureSettingProperties pictureGradient = new PictureSettingProperties( typeof( PictureSettingProperties), 0, (PictureSetting.BitmapType)A.PrintoutPicture.ThermalMesh); //SurfaceType.Gradient
		private PictureSettingProperties pictureBoundary = new PictureSettingProperties( typeof( PictureSettingProperties), 0, (PictureSetting.BitmapType)A.PrintoutPicture.Layout); //SurfaceType.Boundary
		private PictureSettingProperties pictureIsotherm = new PictureSettingProperties( typeof( PictureSettingProperties), 0, (PictureSetting.BitmapType)A.PrintoutPicture.PsiResults); //SurfaceType.IsothermColored
		private PictureSettingProperties pictureHeatFlow = new PictureSettingProperties( typeof( PictureSettingProperties), 0, (PictureSetting.BitmapType)A.PrintoutPicture.HeatFlow); //SurfaceType.HeatFlowOneColor
		
		private bool calcCheckConvergence = true;
		private bool calcAdaptiveTopologyOptimization = true;
		private ePsiThermTypeOfCalculation calcType;
		private ePsiThermTypeOfDeltaTemperature calcPsiDeltaTemType = ePsiThermTypeOfDeltaTemperature.din4108;
		private double calcPsiDeltaTemValue = 25.0;
		private double calcClimaticOutsideTemperature = -5.0;
		private double calcClimaticInsideTemperature = 20.0;
		private bool calcWithFemCalculation = true;
		private double calcLimitConvergence = 1.0;
		private bool calcWithAutoRefine = true;
		private bool calcWithMultiTemp = false;
		private BaseList<string> calcProtocolStrings = new BaseList<string>();
		private int calcMaxCntRefinesPerElement = 4;
		private SolverType solveType;
		private double calcMaxFiniteElementSize = 0.05;
		private bool calcUnsteady = false;

		private bool fRsiAutoTsi = true;
		private double fRsiPosX = 0; 
		private double fRsiPosY = 0;
		private double fRsiTsi  = 12.6; 
		private bool fRsiAutoTiTe = true; 
		private double fRsiTi   = 20.0; 
		private double fRsiTe   = -5.0;
		private double fRsiCalcPosX = 0;
		private double fRsiCalcPosY = 0;
		private double fRsiCalcTsi  = 0; 
		private double fRsiCalcTi   = 0;
		private double fRsiCalcTe   = 5.0;
		private double fRsiMinValue  = 0.70;

		private L2DRoomMatrix roomMatrix = new L2DRoomMatrix();

		private double printBorderTop = 0.15;
		private bool printDependedFromScale = false;
		private int printPixelWidth1 = 1024;
		private int printPixelHeight1 = 1024;
		private bool printWithDataSheet = true;
		private bool printWithInputData = true;
		private bool printWithCalcProtocol = true;
		private int printStartNumber = 0;
		private string printPageUnitText = "";
		private string printTemplateFilenamePsi = "";
		private string printTemplateFilenamefRSI = "";
		private string printTemplateFilenameL2DMat = "";

		private ePsiThermModuleCalcType moduleCalcType;
		private ePsiThermModuleFrameMat moduleFrameMat = ePsiThermModuleFrameMat.Holz_KST;
		private ePsiThermModuleFrameTyp moduleFrameTyp = ePsiThermModuleFrameTyp.Bruestung;
		private int moduleNum = 219;
		private string moduleName = String.Empty;
		private double modulePsiRefErs = 0.04;
		private double modulePsiRefDet = 0.12;
		private double moduleFRSiCorr = 0.00;


		#endregion Data fields

		#region Constructors 
		/// <summary>
		/// Für Laden des Plug-Ins vorgesehen.
		/// </summary>
		/// <param name="baseObjectType">
		/// Der Laufzeit-Typ des zugehörigen
		/// <see cref="Brivelin.CyCore.Elements.BaseObject1D">BaseObject1D</see>.
		/// </param>
		/// <param name="subType">
		/// Der Typ zur Unterscheidung von anderen Properties-Objekten der gleichen
		/// Laufzeit-Typs.
		/// </param>
		public PsiDetailProperties( Type baseObjectType, int subType) : base( baseObjectType, subType)
		{
			// New instances start in element drawing mode 3. That call sets drawDetailBox to
			// false, so the field's initial true only lasts until here.
			this.DataVersion = 6;
			this.SetDrawingElementsModus( 3);
		}

		/// <summary>
		/// Kopierkonstruktor, der <paramref name="source" /> in eine neue Instanz kopiert.
		/// </summary>
		/// <param name="source">Quelle, aus der die Daten kopiert werden.</param>
		public PsiDetailProperties( PsiDetailProperties source) : base( source)
		{
			this.CopyValuesFrom( source);
		}

		/// <summary>
		/// Der Deserialisationskonstruktor ist vorgesehen, um eine serialisierte
		/// Instanz seiner selbst wieder herzustellen.
		/// </summary>
		/// <param name="info">
		/// <see cref="System.Runtime.Serialization.SerializationInfo">SerializationInfo</see>
		/// enthält die benötigten Daten in Form siner Schlüssel-Wert-Liste.
		/// </param>
		/// <param name="context">
		/// <see cref="System.Runtime.Serialization.StreamingContext">StreamingContext</see>
		/// enthält das Ziel der serialisierten Daten.
		/// </param>
		protected PsiDetailProperties( SerializationInfo info, StreamingContext context) : base( info, context)
		{
			// Size and Origin are read without a try block, so a stream missing either key makes
			// deserialization throw. Every later key is optional.
			this.size = ( double)info.GetValue( "Size", typeof( double));
			this.origin = ( Vector2)info.GetValue( "Origin", typeof( Vector2));

			//Test ob modus vorhanden, ist erst seit Version 6 verfügbar
			try
			{
				// The modus is stored as a plain int, which is why GetInt32 is used. A stream
				// without the key falls back to the plain psiTherm mode.
				this.modus = info.GetInt32( "Modus");
			}
			catch
			{
				this.Modus = ePsiThermModus.psiTherm;
			}

			//Test ob AufgabenNummer vorhanden, ist erst seit Version 6 verfügbar
			try
			{
				// These three keys share one try block. If any is missing, all three take the
				// fallback values below, even if the earlier keys were read.
				this.genePosNum = ( string)info.GetValue( "GenePosNum", typeof( string));  //AufgabenNummer
				this.genePosName1 = ( string)info.GetValue( "GenePosName1", typeof( string));   //Titel 1
				this.geneLength = ( double)info.GetValue( "GeneLength", typeof( double));  //Length
			}
			catch
			{
				// These fallbacks differ from the field initializers ("" and 0). A stream without
				// these keys therefore loads with position "2" and length 10.0, not with the
				// values of a new instance.
				this.genePosNum = "2";
				this.genePosName1 = "";
				this.geneLength = 10.0;
			}

			//Test ob RemarkTexts vorhanden, ist erst seit Version 6 verfügbar
			try
			{
				// There is no fallback. Missing remark keys leave the initial empty strings, and a
				// partly present set keeps whatever was read before the failing key.
				this.remarkText1 = ( string)info.GetValue( "RemarkText1", typeof( string));  //Bemerkung1
				this.remarkText2 = ( string)info.GetValue( "RemarkText2", typeof( string));  //Bemerkung2
				this.remarkText3 = ( string)info.GetValue( "RemarkText3", typeof( string));  //Bemerkung3
				this.remarkText4 = ( string)info.GetValue( "RemarkText4", typeof( string));  //Bemerkung4
			}
			catch
			{
			}

			//Test ob DrawBoundary vorhanden, ist erst seit Version 7 verfügbar
			try
			{
				// The detail box flag is stored under the key "DrawCover". The writer and the
				// defaults methods use the same key, so all of them must change together.
				this.DrawBoundary = ( bool)info.GetValue( "DrawBoundary", typeof( bool));
				this.DrawDetailBox = ( bool)info.GetValue( "DrawCover", typeof( bool));
				this.DrawEleNum = ( bool)info.GetValue( "DrawEleNum", typeof( bool));
				this.DrawFEMElements = ( bool)info.GetValue( "DrawFEMElements", typeof( bool));
				this.DrawFillColor = ( bool)info.GetValue( "DrawFillColor", typeof( bool));
				this.DrawIsotherms = ( bool)info.GetValue( "DrawIsotherms", typeof( bool));
				this.DrawMatNum = ( bool)info.GetValue( "DrawMatNum", typeof( bool));
				this.DrawSuperElements = ( bool) info.GetValue( "DrawSuperElements", typeof( bool));
				this.DrawSchematicRepresentation = ( bool) info.GetValue( "DrawSchematicRepresentation", typeof( bool));
				this.DrawElementScale = ( eDrawElementScale) info.GetValue( "DrawElementScale", typeof( eDrawElementScale));
			}
			catch
			{
			}

			//Test ob AddDrawHeatFlow und AddHeatFlowTransparentFactor vorhanden, ist erst seit Version 8 verfügbar
			try
			{
				// Only DrawHeatFlow and DrawHeatFlowIsotherms are reset on failure. The other heat
				// flow values keep either their initializers or whatever was read before the
				// missing key.
				this.DrawHeatFlow = ( bool)info.GetValue( "DrawHeatFlow", typeof( bool));
				this.DrawHeatFlowTransparentFactor = ( double)info.GetValue( "DrawHeatFlowTransparentFactor", typeof( double));
				this.DrawHeatFlowIsotherms = ( bool) info.GetValue( "DrawHeatFlowIsotherms", typeof( bool));
				this.DrawHeatFlowIsoStepCount = ( int) info.GetValue( "DrawHeatFlowIsoStepCount", typeof( int));
				this.DrawHeatFlowColorBar = ( bool) info.GetValue( "DrawHeatFlowColorBar", typeof( bool));
			}
			catch
			{
				this.DrawHeatFlow = false;
				this.DrawHeatFlowIsotherms = false;
			}			
			try
			{
				// The arrow settings are read separately from the block above, so streams with
				// heat flow but without arrows still load the heat flow flags.
				this.DrawHeatFlowArrows = ( bool) info.GetValue( "DrawHeatFlowArrows", typeof( bool));
				this.DrawHeatFlowArrowMaxLen = ( double)info.GetValue( "DrawHeatFlowArrowMaxLen", typeof( double));
				this.DrawHeatFlowArrowGridDist = ( double)info.GetValue( "DrawHeatFlowArrowGridDist", typeof( double));
			}
			catch
			{
			}

			//FillElements
			try
			{
				this.DrawFillElements = ( bool) info.GetValue( "DrawFillElements", typeof( bool));
			}
			catch
			{
			}
			//MacroElemente
			try
			{
				this.DrawMacroElements = ( bool) info.GetValue( "DrawMacroElements", typeof( bool));
			}
			catch
			{
			}
			//Abschnittselemente
			try
			{
				// All three values are in one block. A missing DrawUValueSectionElements key also
				// skips the iso step distance and fill transparency, which then keep 2.5 and 1.0.
				this.drawUValueSectionElements = ( bool) info.GetValue( "DrawUValueSectionElements", typeof( bool));
				this.drawIsoStepDistance = ( double) info.GetValue( "DrawIsoStepDistance", typeof( double));
				this.drawFillTransparentFactor = ( double) info.GetValue( "DrawFillTransparentFactor", typeof( double));
			}
			catch
			{
			}
			//Wärmequellen
			try
			{
				this.drawHeatSourceElements = ( bool) info.GetValue( "DrawHeatSourceElements", typeof( bool));
			}
			catch
			{
			}
			//Wärmequellenbeschriftungen
			try
			{
				this.drawHeatSourceLetterings = ( bool) info.GetValue( "DrawHeatSourceLetterings", typeof( bool));
			}
			catch
			{
			}
			//DrawLabels
			try
			{
				this.drawLabels = ( bool) info.GetValue( "DrawLabels", typeof( bool));
			}
			catch
			{
			}
			//DrawPrintBox
			try
			{
				this.drawPrintBox = ( bool) info.GetValue( "DrawPrintBox", typeof( bool));
			}
			catch
			{
			}
			//DrawIso
			try
			{
				this.drawIsoColored = ( bool) info.GetValue( "DrawIsoColored", typeof( bool));
				this.drawIsoWithLettering = ( bool) info.GetValue( "DrawIsoWithLettering", typeof( bool));
				this.drawIsoLetteringHeight = ( double) info.GetValue( "DrawIsoLetteringHeight", typeof( double));
			}
			catch
			{
				// drawIsoColored is already true by its initializer. Lettering flag and height
				// keep their initializers unless they were read before the failing key.
				this.drawIsoColored = true;
			}
			//Isotherme frei
			try
			{
				this.drawFreeIsoLineWidth = ( double) info.GetValue( "DrawFreeIsoLineWidth", typeof( double));
				// The stored arrays replace the two-element defaults, so their length comes from
				// the stream. ReadDefaults, WriteDefaults and GetFreeIsothermesTemperatures index
				// the temperature and colour arrays with the indices of drawFreeIsoWith, so all
				// three arrays must keep the same length.
				this.drawFreeIsoWith = ( bool[]) info.GetValue( "DrawFreeIsoWith", typeof( bool[]));
				this.drawFreeIsoTemp = ( double[]) info.GetValue( "DrawFreeIsoTemp", typeof( double[]));
				this.drawFreeIsoColor = ( Color[]) info.GetValue( "DrawFreeIsoColor", typeof( Color[]));
			}
			catch
			{
			}
			//BarListBox
			try 
			{
				// On failure all three legend flags are set back to true, even if one was read as
				// false before the missing key.
				this.drawColorBar = ( bool) info.GetValue( "DrawColorBar", typeof( bool));
				this.drawMateriallegend = ( bool) info.GetValue( "DrawMateriallegend", typeof( bool));
				this.drawBoundaryLegend = ( bool) info.GetValue( "DrawBoundaryLegend", typeof( bool));
			}
			catch
			{
				this.drawColorBar = true;
				this.drawMateriallegend = true;
				this.drawBoundaryLegend = true;
			}
			//ShowParams2
			try
			{
				// The picture settings are replaced by the stored instances. Any picture missing
				// from the stream keeps the instance created by the field initializer.
				this.pictureHatched = ( PictureSettingProperties)info.GetValue( "PictureHatched", typeof( PictureSettingProperties));
				this.pictureGradient = ( PictureSettingProperties)info.GetValue( "PictureGradient", typeof( PictureSettingProperties));
				this.pictureBoundary = ( PictureSettingProperties)info.GetValue( "PictureBoundary", typeof( PictureSettingProperties));
				this.pictureIsotherm = ( PictureSettingProperties)info.GetValue( "PictureIsotherm", typeof( PictureSettingProperties));
				this.pictureHeatFlow = ( PictureSettingProperties)info.GetValue( "PictureHeatFlow", typeof( PictureSettingProperties));
			}
			catch
			{
			}

			//Test ob CalcCheckConvergence vorhanden, ist erst seit Version 7 verfügbar
			try
			{
				this.calcCheckConvergence = ( bool)info.GetValue( "CalcCheckConvergence", typeof( bool));
				this.calcAdaptiveTopologyOptimization = (bool)info.GetValue("CalcAdaptiveTopologyOptimization", typeof(bool));
			}
			catch
			{
			}

			//Test ob AddCalcLimitConvergence und calcWithAutoRefine vorhanden, ist erst seit Version 7.1 verfügbar
			try
			{
				this.calcLimitConvergence = ( double)info.GetValue( "CalcLimitConvergence", typeof( double));
				this.calcWithAutoRefine = ( bool)info.GetValue( "CalcWithAutoRefine", typeof( bool));
			}
			catch
			{
			}			

			//Test ob CalcType und CalcWithFemCalculation vorhanden, ist erst seit Version 7 verfügbar
			try
			{
				// calcProtocolStrings is in the same block as the calculation type. If the
				// protocol is missing, the type and FEM flag still count as read, because they
				// come first.
				this.calcType = ( ePsiThermTypeOfCalculation)info.GetValue( "CalcType", typeof( ePsiThermTypeOfCalculation));
				this.calcWithFemCalculation = ( bool)info.GetValue( "CalcWithFemCalculation", typeof( bool));
				this.calcProtocolStrings = ( BaseList<string>) info.GetValue( "CalcProtocolStrings", typeof( BaseList<string>));
			}
			catch
			{
			}

			//Test ob CalcPsiDeltaTemType und CalcPsiDeltaTemValue vorhanden, ist erst seit Version 11 verfügbar
			try
			{
				this.calcPsiDeltaTemType = ( ePsiThermTypeOfDeltaTemperature)info.GetValue(
					"CalcPsiDeltaTemType", typeof( ePsiThermTypeOfDeltaTemperature));
				this.calcPsiDeltaTemValue = ( double)info.GetValue( "CalcPsiDeltaTemValue", typeof( double));
			}
			catch
			{
				// Files without a delta temperature type load as automatic, while new instances
				// start with din4108. The value keeps its initial 25.0 unless it was read.
				this.CalcPsiDeltaTemType = ePsiThermTypeOfDeltaTemperature.automatic;
			}

			//Test ob CalcMaxCntRefinesPerElement vorhanden, ist erst seit Version 7.1 verfügbar
			try
			{
				this.calcMaxCntRefinesPerElement = ( int)info.GetValue( "CalcMaxCntRefinesPerElement", typeof( int));
			}
			catch
			{
				// The solver type is set to Skyline only when the refine count key is missing and
				// the plug-in version is at least 3. The CalcSolveType read below runs afterwards,
				// so a stored solver type always wins over this fallback.
				if ( PsiTherm.ag >= 3)
				{
					this.solveType = SolverType.Skyline;
				}
			}

			//Test ob CalcSolveType vorhanden, ist erst seit Version 7.3 verfügbar
			try
			{
				// This must stay after the refine count block, or the stored solver type would be
				// overwritten by the Skyline fallback.
				this.solveType = ( SolverType)info.GetValue( "CalcSolveType", typeof( SolverType));
			}
			catch
			{
			}

			#region AddCalcMaxFiniteElementSize, calcUnsteady
			//Test ob CalcMaxFiniteElementSize, calcUnsteady vorhanden, ist erst seit Version 7.3 verfügbar
			try
			{
				// The unsteady flag and the element size have separate blocks, so either one can
				// be missing on its own.
				this.calcUnsteady = ( bool)info.GetValue( "CalcUnsteady", typeof( bool));
			}
			catch
			{
			}
			try
			{
				this.calcMaxFiniteElementSize = ( double)info.GetValue( "CalcMaxFiniteElementSize", typeof( double));
			}
			catch 
			{
				// The fallback equals the field initializer of 0.05 m.
				this.CalcMaxFiniteElementSize = 0.05;
			}
			#endregion

			#region Ausdruck-Layout
			try
			{
				// The four layout values share one block. A missing top border leaves all four at
				// their initializers (0.15, false, 1024, 1024).
				this.printBorderTop = ( double)info.GetValue( "PrintBorderTop", typeof( double));
				this.printDependedFromScale = ( bool)info.GetValue( "PrintDependedFromScale", typeof( bool));
				this.printPixelWidth1 = ( int)info.GetValue( "PrintPixelWidth1", typeof( int));
				this.printPixelHeight1 = ( int)info.GetValue( "PrintPixelHeight1", typeof( int));
			}
			catch
			{
			}
			
			try
			{

				// The print options share one block. A missing later key leaves the options after
				// it at their initializers.
				this.printWithDataSheet = ( bool)info.GetValue( "PrintWithDataSheet", typeof( bool));
				this.printWithInputData = ( bool)info.GetValue( "PrintWithInputData", typeof( bool));
				this.printWithCalcProtocol = ( bool)info.GetValue( "PrintWithCalcProtocol", typeof( bool));
				this.printStartNumber = ( int)info.GetValue( "PrintStartNumber", typeof( int)); ;
				this.printPageUnitText = ( string)info.GetValue( "PrintPageUnitText", typeof( string));
			}
			catch
			{
			}
			#endregion

			//Test ob CalcWithMultiTemp vorhanden, ist erst seit Version 9.8 verfügbar
			try
			{
				this.calcWithMultiTemp = ( bool)info.GetValue( "CalcWithMultiTemp", typeof( bool));
			}
			catch
			{
			}

			#region PrintTemplateFilenames
			//Test ob PrintTemplateFilename vorhanden, ist erst seit Version 9.9.1 verfügbar
			try
			{

				// All three template paths are read together. A missing one leaves it and the
				// paths after it at the initial empty string.
				this.printTemplateFilenamePsi = ( string)info.GetValue( "PrintTemplateFilenamePsi", typeof( string));
				this.printTemplateFilenameL2DMat = ( string)info.GetValue( "PrintTemplateFilenameL2DMat", typeof( string));
				this.printTemplateFilenamefRSI = ( string)info.GetValue( "PrintTemplateFilenamefRSI", typeof( string));
			}
			catch
			{
			}
			#endregion

			#region AddCalcClimaticTemperature
			//Test ob auch die jeweiligen Temperaturen vorhanden sind, oder nur der Temperatur-Typ
			try
			{
				// Older streams may hold only the delta temperature type. In that case the climate
				// temperatures keep 20.0 inside and -5.0 outside.
				this.calcClimaticInsideTemperature = ( double)info.GetValue(
					"CalcClimaticInsideTemperature", typeof( double));
				this.calcClimaticOutsideTemperature = ( double)info.GetValue(
					"CalcClimaticOutsideTemperature", typeof( double));
			}
			catch
			{
			}
			#endregion

			//Test ob DrawLetteringProps vorhanden, ist erst seit Version 9.10.3 verfügbar
			try
			{
				// A missing key gets a fresh instance. The field initializer already created one,
				// so this only matters if the stored value was partly read.
				this.drawLetteringProps = ( BoundaryDrawProperties)info.GetValue( "DrawLetteringProps",
					typeof( BoundaryDrawProperties));
			}
			catch
			{
				this.drawLetteringProps = new BoundaryDrawProperties();
			}


			//Test ob auch die L2D-Raumdaten vorhanden sind, ist ab Version 9.9.7 möglich
			try
			{
				// If the key is missing, the room matrix keeps the empty instance from the
				// initializer. A stored null is taken as is, which is why the copy code and
				// OnDeserializationFinished both check for null.
				this.roomMatrix = ( L2DRoomMatrix)info.GetValue( "RoomMatrix", typeof( L2DRoomMatrix));
			}
			catch
			{
			}

			//Test ob auch die fRSi-Daten vorhanden sind, ist ab Version 9.9.8 möglich
			try
			{
				// All twelve fRsi values share one block. A stream missing a later key keeps the
				// read values for the earlier keys and the initializers for the rest. For example
				// the computed Te stays 5.0 and the computed Ti stays 0.
				this.fRsiAutoTsi = ( bool)info.GetValue( "FRsiAutoTsi", typeof( bool));
				this.fRsiPosX = ( double)info.GetValue( "FRsiPosX", typeof( double));
				this.fRsiPosY = ( double)info.GetValue( "FRsiPosY", typeof( double));
				this.fRsiTsi = ( double)info.GetValue( "FRsiTsi", typeof( double));
				this.fRsiAutoTiTe = ( bool)info.GetValue( "FRsiAutoTiTe", typeof( bool));
				this.fRsiTi = ( double)info.GetValue( "FRsiTi", typeof( double));
				this.fRsiTe = ( double)info.GetValue( "FRsiTe", typeof( double));
				this.fRsiCalcPosX = ( double)info.GetValue( "FRsiCalcPosX", typeof( double));
				this.fRsiCalcPosY = ( double)info.GetValue( "FRsiCalcPosY", typeof( double));
				this.fRsiCalcTsi = ( double)info.GetValue( "FRsiCalcTsi", typeof( double));
				this.fRsiCalcTi = ( double)info.GetValue( "FRsiCalcTi", typeof( double));
				this.fRsiCalcTe = ( double)info.GetValue( "FRsiCalcTe", typeof( double));
			}
			catch
			{
			}

			//Test ob FRsiMinValue vorhanden, ist erst seit Version 11.00g verfügbar
			try
			{
				// The minimum fRsi is read on its own so that files with fRsi data but without a
				// limit get 0.70.
				this.fRsiMinValue = ( double)info.GetValue( "FRsiMinValue", typeof( double));
			}
			catch
			{
				this.fRsiMinValue = 0.70;
			}	
			
			//Test ob auch die Modul-Daten vorhanden sind, ist ab Version 9.9.18 möglich
			try
			{
				// ModuleNum is not among these keys, and GetObjectData does not write it either.
				// After loading a project file it always holds the initial 219; only copies carry
				// another value over.
				this.moduleCalcType = ( ePsiThermModuleCalcType)info.GetValue( "ModuleCalcType",
					typeof( ePsiThermModuleCalcType));
				this.moduleFrameMat = ( ePsiThermModuleFrameMat)info.GetValue( "ModuleFrameMat",
					typeof( ePsiThermModuleFrameMat));
				this.moduleFrameTyp = ( ePsiThermModuleFrameTyp)info.GetValue( "ModuleFrameTyp",
					typeof( ePsiThermModuleFrameTyp));
				this.moduleName = info.GetString( "ModuleName");
				this.modulePsiRefDet = info.GetDouble( "ModulePsiRefDet");
				this.modulePsiRefErs = info.GetDouble( "ModulePsiRefErs");
				this.moduleFRSiCorr = info.GetDouble( "ModuleFRSiCorr");
			}
			catch
			{
			}					

		}//PsiDetailProperties( SerializationInfo, StreamingContext)

		#endregion Constructors

		#region Data Properties 

		/// <summary>
		/// Gets and sets the modus
		/// </summary>
		public ePsiThermModus Modus
		{
			get
			{ 
				// This is an unchecked cast, so an int with no matching enum member from a file
				// comes back as that raw value.
				return ( ePsiThermModus)this.modus;
			}
			set
			{
				this.modus = ( int)value;
			}
		}//Modus

		/// <summary>
		/// Gets and sets Number of Project Plotting for Printing
		/// </summary>
		public string GenePosNum
		{
			get
			{ 
				return this.genePosNum;
			}
			set
			{
				this.genePosNum = value;
			}
		}//GenePosNum

		/// <summary>
		/// Gets and sets Title Plotting for Printing
		/// </summary>
		public string GenePosName1
		{
			get
			{ 
				return this.genePosName1;
			}
			set
			{
				this.genePosName1 = value;
			}
		}//GenePosName1

		/// <summary>
		/// Gets and sets Length of the Detailobject
		/// </summary>
		public double GeneLength
		{
			get
			{ 
				return this.geneLength;
			}
			set
			{
				this.geneLength = value;
			}
		}//GeneLength

		/// <summary>
		/// Gets and sets Remark for Printing
		/// </summary>
		public string RemarkText1
		{
			get
			{ 
				return this.remarkText1;
			}
			set
			{
				this.remarkText1 = value;
			}
		}//RemarkText1

		/// <summary>
		/// Gets and sets Remark for Printing
		/// </summary>
		public string RemarkText2
		{
			get
			{ 
				return this.remarkText2;
			}
			set
			{
				this.remarkText2 = value;
			}
		}//RemarkText2

		/// <summary>
		/// Gets and sets Remark for Printing
		/// </summary>
		public string RemarkText3
		{
			get
			{ 
				return this.remarkText3;
			}
			set
			{
				this.remarkText3 = value;
			}
		}//RemarkText3

		/// <summary>
		/// Gets and sets Remark for Printing
		/// </summary>
		public string RemarkText4
		{
			get
			{ 
				return this.remarkText4;
			}
			set
			{
				this.remarkText4 = value;
			}
		}//RemarkText4

		/// <summary>
		/// Die Größe des Detailausschnitts.
		/// </summary>
		public double Size
		{
			get
			{
				return this.size;
			}
			set
			{
				this.size = value;
			}
		}

		/// <summary>
		/// Die Lage des linken oberen Randpunkts des Detailausschnitts.
		/// </summary>
		public Vector2 Origin
		{
			get
			{
				return this.origin;
			}
			set
			{
				this.origin = value;
			}
		}//Origin

		/// <summary>
		/// Skalierungsfaktor für die Darstellung der Elemente
		/// </summary>
		public eDrawElementScale DrawElementScale
		{
			get
			{
				return this.drawElementScale;
			}
			set
			{
				this.drawElementScale = value;
			}
		}//ElementScale


		/// <summary>
		/// Gets and sets the DrawBoundary attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die äußere Modellierungsberandung bereits mit
        /// PsiTherm 3 gelesen wurde. <c>false</c> wenn keine Daten zum
        /// Wert vorhanden sind.
        /// </value>
		public bool DrawBoundary
		{
			get
			{
				return this.drawBoundary;
			}
			set
			{
				this.drawBoundary = value;
			}
		}//DrawBoundary

		/// <summary>
		/// Gets Parameters for Draw Lettering
		/// </summary>
		public BoundaryDrawProperties DrawLetteringProps
		{
			get
			{
				return this.drawLetteringProps;
			}
			set
			{
				this.drawLetteringProps = value;
			}
		}//DrawLetteringProps

		/// <summary>
		/// Gets and sets the DrawDetailBox attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn das Rahmenelement geplottet wird,
        /// <c>false</c> wenn das Rahmenelement nicht geplottet wird.
        /// </value>
		public bool DrawDetailBox
		{
			get
			{
				return this.drawDetailBox;
			}
			set
			{
				this.drawDetailBox = value;
			}
		}//DrawDetailBox

		/// <summary>
		/// Gets and sets the DrawEleNum attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Elementnummerm geplottet werden,
        /// <c>false</c> wenn die Elementnummern nicht geplottet werden.
        /// </value>
		public bool DrawEleNum
		{
			get
			{
				return this.drawEleNum;
			}
			set
			{
				this.drawEleNum = value;
			}
		}//DrawEleNum

		/// <summary>
		/// Gets and sets the DrawFEMElements attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Modellierungsgeometrie geplottet wird,
        /// <c>false</c> wenn die Modellierungsgeometrie nicht geplottet wird.
        /// </value>
		public bool DrawFEMElements
		{
			get
			{
				return this.drawFEMElements;
			}
			set
			{
				this.drawFEMElements = value;
			}
		}//DrawFEMElements

		/// <summary>
		/// Gets and sets the DrawFillColor attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Elementflächen farblich geplottet werden,
        /// <c>false</c> wenn die Elementflächen nicht gefüllt geplottet werden.
        /// </value>
		public bool DrawFillColor
		{
			get
			{
				return this.drawFillColor;
			}
			set
			{
				this.drawFillColor = value;
			}
		}//DrawFillColor

		/// <summary>
		/// Gets and sets the DrawMatNum attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Materialnummern geplottet werden,
        /// <c>false</c> wenn die Materialnummern nicht geplottet werden.
        /// </value>
		public bool DrawMatNum
		{
			get
			{
				return this.drawMatNum;
			}
			set
			{
				this.drawMatNum = value;
			}
		}//DrawMatNum

		/// <summary>
		/// Gets and sets the DrawSuperElements attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Superelemente geplottet werden,
        /// <c>false</c> wenn die Superelemente nicht geplottet werden.
        /// </value>
		public bool DrawSuperElements
		{
			get
			{
				return this.drawSuperElements;
			}
			set
			{
				this.drawSuperElements = value;
			}
		}//DrawSuperElements

		/// <summary>
		/// Gets and sets the DrawSchematicRepresentation attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die schematische Detailzeichnung geplottet wird,
        /// <c>false</c> wenn die schematische Detailzeichnung nicht geplottet wird.
        /// </value>
		public bool DrawSchematicRepresentation
		{
			get
			{
				return this.drawSchematicRepresentation;
			}
			set
			{
				this.drawSchematicRepresentation = value;
			}
		}//DrawSchematicRepresentation

		/// <summary>
		/// Gets and sets the DrawFillElements attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Fuellelemente geplottet werden,
        /// <c>false</c> wenn die Fuellelemente nicht geplottet werden.
        /// </value>
		public bool DrawFillElements
		{
			get
			{
				return this.drawFillElements;
			}
			set
			{
				this.drawFillElements = value;
			}
		}//DrawFillElements

		/// <summary>
		/// Gets and sets the DrawMacroElements attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die MacroElemente geplottet werden,
        /// <c>false</c> wenn die MacroElemente nicht geplottet werden.
        /// </value>
		public bool DrawMacroElements
		{
			get
			{
				return this.drawMacroElements;
			}
			set
			{
				this.drawMacroElements = value;
			}
		}//DrawMacroElements

		/// <summary>
		/// Gets and sets the DrawUValueSectionElements attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die UValueSectionElements geplottet werden,
        /// <c>false</c> wenn die UValueSectionElements nicht geplottet werden.
        /// </value>
		public bool DrawUValueSectionElements
		{
			get
			{
				return this.drawUValueSectionElements;
			}
			set
			{
				this.drawUValueSectionElements = value;
			}
		} //DrawUValueSectionElements

		/// <summary>
		/// Gets and sets the DrawHeatSourceElements attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die HeatSourceElements geplottet werden,
        /// <c>false</c> wenn die HeatSourceElements nicht geplottet werden.
        /// </value>
		public bool DrawHeatSourceElements
		{
			get
			{
				return this.drawHeatSourceElements;
			}
			set
			{
				this.drawHeatSourceElements = value;
			}
		} //DrawHeatSourceElements

		/// <summary>
		/// Gets and sets the DrawHeatSourceLetterings attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Beschriftungen der HeatSourceElemente
		/// geplottet werden, <c>false</c> wenn die HeatSourceLetterings 
		/// nicht geplottet werden.
        /// </value>
		public bool DrawHeatSourceLetterings
		{
			get
			{
				return this.drawHeatSourceLetterings;
			}
			set
			{
				this.drawHeatSourceLetterings = value;
			}
		} //DrawHeatSourceLetterings

		/// <summary>
		/// Gets and sets the DrawFillTransparentFactor attribute.
		/// </summary>
		/// <value>
        /// Transparentfaktor für die Fuellelemente
        /// </value>
		public double DrawFillTransparentFactor
		{
			get
			{
				return this.drawFillTransparentFactor;
			}
			set
			{
				this.drawFillTransparentFactor = value;
			}
		} //DrawFillTransparentFactor	

		/// <summary>
		/// Gets and sets the DrawLabels attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Elemente-Labels geplottet werden,
        /// <c>false</c> wenn die Elemente-Labels nicht geplottet werden.
        /// </value>
		public bool DrawLabels
		{
			get
			{
				return this.drawLabels;
			}
			set
			{
				this.drawLabels = value;
			}
		}//DrawLabels

		/// <summary>
		/// Gets and sets the DrawPrintBox attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Plotterrahmen geplottet werden,
        /// <c>false</c> wenn die Plotterrahmen nicht geplottet werden.
        /// </value>
		public bool DrawPrintBox
		{
			get
			{
				return this.drawPrintBox;
			}
			set
			{
				this.drawPrintBox = value;
			}
		}//DrawPrintBox

		/// <summary>
		/// Gets and sets the DrawColorBar attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Farbskalen geplottet werden,
        /// <c>false</c> wenn die Farbskalen nicht geplottet werden.
        /// </value>
		public bool DrawColorBar
		{
			get
			{
				return this.drawColorBar;
			}
			set
			{
				this.drawColorBar = value;
			}
		}//DrawColorBar

		/// <summary>
		/// Gets and sets the DrawMateriallegend attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Materialliste geplottet werden,
        /// <c>false</c> wenn die Materialliste nicht geplottet werden.
        /// </value>
		public bool DrawMateriallegend
		{
			get
			{
				return this.drawMateriallegend;
			}
			set
			{
				this.drawMateriallegend = value;
			}
		}//DrawMateriallegend

		/// <summary>
		/// Gets and sets the DrawBoundaryLegend attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Berandungsliste geplottet werden,
        /// <c>false</c> wenn die Berandungsliste nicht geplottet werden.
        /// </value>
		public bool DrawBoundaryLegend
		{
			get
			{
				return this.drawBoundaryLegend;
			}
			set
			{
				this.drawBoundaryLegend = value;
			}
		}//DrawBoundaryLegend

		/// <summary>
		/// Gets and sets the DrawHeatFlow attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn der Wärmefluss berechnet und grafisch dargestellt werden soll
        /// <c>false</c> wenn der Wärmefluss nicht berechnet werden soll
        /// </value>
		public bool DrawHeatFlow
		{
			get
			{
				return this.drawHeatFlow;
			}
			set
			{
				this.drawHeatFlow = value;
			}
		} //DrawHeatFlow

		/// <summary>
		/// Gets and sets the DrawHeatFlowTransparentFactor attribute.
		/// </summary>
		/// <value>
        /// Transparentfaktor für die schematischen Darstellung des Wärmeflusses
        /// </value>
		public double DrawHeatFlowTransparentFactor
		{
			get
			{
				return this.drawHeatFlowTransparentFactor;
			}
			set
			{
				this.drawHeatFlowTransparentFactor = value;
			}
		} // DrawHeatFlowTransparentFactor	
		
		/// <summary>
		/// Gets and sets the DrawHeatFlowIsotherms attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Iso-Wärmefluss-Linien geplottet werden,
        /// <c>false</c> wenn die Iso-Wärmefluss-Linien nicht geplottet werden.
        /// </value>
		public bool DrawHeatFlowIsotherms
		{
			get
			{
				return this.drawHeatFlowIsotherms;
			}
			set
			{
				this.drawHeatFlowIsotherms = value;
			}
		} //DrawHeatFlowIsotherms
		
		/// <summary>
		/// Gets and sets the DrawHeatFlowArrows attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Wärmeflusspfeile geplottet werden,
        /// <c>false</c> wenn die Wärmeflusspfeile nicht geplottet werden.
        /// </value>
		public bool DrawHeatFlowArrows
		{
			get
			{
				return this.drawHeatFlowArrows;
			}
			set
			{
				this.drawHeatFlowArrows = value;
			}
		}//DrawHeatFlowArrows
		
		/// <summary>
		/// Gets and sets the DrawHeatFlowArrowMaxLen attribute.
		/// </summary>
		/// <value>
        /// Maximale Länge eines Wärmflußpfeiles im Punkt 1 (unbenötigter Parameter)
        /// </value>
		public double DrawHeatFlowArrowMaxLen
		{
			get
			{
				return this.drawHeatFlowArrowMaxLen;
			}
			set
			{
				this.drawHeatFlowArrowMaxLen = value;
			}
		}//DrawHeatFlowArrowMaxLen

		/// <summary>
		/// Gets and sets the DrawHeatFlowArrowGridDist attribute.
		/// </summary>
		/// <value>
        /// Mindestabstand zweier Wärmeflusspfeile im Punkt 1
        /// </value>
		public double DrawHeatFlowArrowGridDist
		{
			get
			{
				return this.drawHeatFlowArrowGridDist;
			}
			set
			{
				this.drawHeatFlowArrowGridDist = value;
			}
		}//DrawHeatFlowArrowGridDist

		/// <summary>
		/// Gets and sets the DrawHeatFlowIsoStepCount attribute.
		/// </summary>
		/// <value>
        /// Anzahl der Wärmflußisolinien
        /// </value>
		public int DrawHeatFlowIsoStepCount
		{
			get
			{
				return this.drawHeatFlowIsoStepCount;
			}
			set
			{
				this.drawHeatFlowIsoStepCount = value;
			}
		}//DrawHeatFlowIsoStepCount

		/// <summary>
		/// Gets and sets the DrawHeatFlowColorBar attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Farbskala des Wärmeflusses geplottet werden,
        /// <c>false</c> wenn die Farbskala des Wärmeflusses nicht geplottet werden.
        /// </value>
		public bool DrawHeatFlowColorBar
		{
			get
			{
				return this.drawHeatFlowColorBar;
			}
			set
			{
				this.drawHeatFlowColorBar = value;
			}
		}//DrawHeatFlowColoBar

		/// <summary>
		/// Gets and sets the DrawIsotherms attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Isothermen geplottet werden,
        /// <c>false</c> wenn die Isothermen nicht geplottet werden.
        /// </value>
		public bool DrawIsotherms
		{
			get
			{
				return this.drawIsotherms;
			}
			set
			{
				this.drawIsotherms = value;
			}
		} //DrawIsotherms

		/// <summary>
		/// Gets and sets the DrawIsoStepDistance attribute.
		/// </summary>
		/// <value>
		/// Isoschrittweite in Grad
		/// </value>
		public double DrawIsoStepDistance
		{
			get
			{
				return this.drawIsoStepDistance;
			}
			set
			{
				this.drawIsoStepDistance = value;
			}
		} //DrawIsoStepDistance

		/// <summary>
		/// Gets and sets the DrawIsoColored attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Temperaturisothermen farblich gekennzeichnet werden sollen,
        /// <c>false</c> wenn die Temperaturisothermen nur Temperaturisolinien sind.
        /// </value>
		public bool DrawIsoColored
		{
			get
			{				
				return this.drawIsoColored;
			}
			set
			{
				this.drawIsoColored = value;
			}
		}//DrawIsoColored

		/// <summary>
		/// Gets and sets the DrawIsoWithLettering attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Temperaturisothermen beschriftet werden sollen,
        /// <c>false</c> wenn die Temperaturisothermen nicht beschriftet werden sollen.
        /// </value>
		public bool DrawIsoWithLettering
		{
			get
			{				
				return this.drawIsoWithLettering;
			}
			set
			{
				this.drawIsoWithLettering = value;
			}
		} //DrawIsoWithLettering

		/// <summary>
		/// Gets and sets the DrawIsoLetteringHeight attribute.
		/// </summary>
		/// <value>
        /// Schriftgröße der Isothermenbeschriftung
        /// </value>
		public double DrawIsoLetteringHeight
		{
			get
			{
				return this.drawIsoLetteringHeight;
			}
			set
			{
				this.drawIsoLetteringHeight = value;
			}
		} //DrawIsoLetteringHeight

		/// <summary>
		/// Gets and sets the DrawFreeIsoLineWidth attribute.
		/// </summary>
		/// <value>
        /// Linienbreite zweier bestimmter Isolinie
        /// </value> 
        public double DrawFreeIsoLineWidth
		{
			get
			{
				return this.drawFreeIsoLineWidth;
			}
			set
			{
				this.drawFreeIsoLineWidth = value;
			}
		} //DrawFreeIsoLineWidth

		/// <summary>
		/// Gets and sets the DrawFreeIsoWith attribute.
		/// </summary>
		/// <value>
        /// <c>true</c> wenn die Isothermen geplottet werden
        /// <c>false</c> wenn die Isothermen nicht geplottet werden
        /// </value>
		public bool[] DrawFreeIsoWith
		{
			get
			{ 
				// There is no setter, but callers can still change the elements of the returned
				// array. Keep its length equal to DrawFreeIsoTemp and DrawFreeIsoColor.
				return this.drawFreeIsoWith;
			}
		} //DrawFreeIsoWith

		/// <summary>
		/// Gets and sets the DrawFreeIsoTemp attribute.
		/// </summary>
		/// <value>
        /// Temperaturwert der Isotherme
        /// </value>
		public double[] DrawFreeIsoTemp
		{
			get
			{ 
				// Index i here belongs to entry i of DrawFreeIsoWith and DrawFreeIsoColor.
				return this.drawFreeIsoTemp;
			}
		} //DrawFreeIsoTemp

		/// <summary>
		/// Gets and sets the DrawFreeIsoColor attribute.
		/// </summary>
		/// <value>
        /// Farbe der Isotherme
        /// </value>
		public Color[] DrawFreeIsoColor
		{
			get
			{ 
				return this.drawFreeIsoColor;
			}
		} //DrawFreeIsoColor

		/// <summary>
		/// Gets and sets the PictureHatched attribute.
		/// </summary>
		public PictureSettingProperties PictureHatched
		{
			get
			{ 
				return this.pictureHatched;
			}
			set
			{
				this.pictureHatched = value;
			}
		} //PictureHatched

		/// <summary>
		/// Gets and sets the PictureGradient attribute.
		/// </summary>
		public PictureSettingProperties PictureGradient
		{
			get
			{ 
				return this.pictureGradient;
			}
			set
			{
				this.pictureGradient = value;
			}
		} //PictureGradient		

		/// <summary>
		/// Gets and sets the PictureBoundary attribute.
		/// </summary>
		public PictureSettingProperties PictureBoundary
		{
			get
			{ 
				return this.pictureBoundary;
			}
			set
			{
				this.pictureBoundary = value;
			}
		} //PictureBoundary

		/// <summary>
		/// Gets and sets the PictureIsotherm attribute.
		/// </summary>
		public PictureSettingProperties PictureIsotherm
		{
			get
			{ 
				return this.pictureIsotherm;
			}
			set
			{
				this.pictureIsotherm = value;
			}
		} //PictureIsotherm

		/// <summary>
		/// Gets and sets the PictureHeatFlow attribute.
		/// </summary>
		public PictureSettingProperties PictureHeatFlow
		{
			get
			{ 
				return this.pictureHeatFlow;
			}
			set
			{
				this.pictureHeatFlow = value;
			}
		} //PictureHeatFlow

		/// <summary>
		/// Gibt an, ob die Konvergenzkontrolle geprüft werden soll
		/// </summary>
		public bool CalcCheckConvergence
		{
			get
			{ 
				return this.calcCheckConvergence;
			}
			set
			{
				this.calcCheckConvergence = value;
			}
		} //CalcCheckConvergence

		/// <summary>
		/// Gets and sets whether AdaptiveTopologyOptimization should be used or not.
		/// </summary>
		public bool CalcAdaptiveTopologyOptimization
		{
			get
			{
				return this.calcAdaptiveTopologyOptimization;
			}
			set
			{
				this.calcAdaptiveTopologyOptimization = value;
			}
		}

		/// <summary>
		/// Gets and sets the type of Calculation 
		/// </summary>
		public ePsiThermTypeOfCalculation CalcType
		{
			get
			{ 
				return this.calcType;
			}
			set
			{
				this.calcType = value;
			}
		} //CalcType

		/// <summary>
		/// Gets and Problem Types
		/// </summary>
		public ePsiThermTypeOfDeltaTemperature CalcPsiDeltaTemType
		{
			get
			{ 
				return this.calcPsiDeltaTemType;
			}
			set
			{
				this.calcPsiDeltaTemType = value;
			}
		} //CalcPsiDeltaTemType

		/// <summary>
		/// Gets and Maximum PsiValue	
		/// </summary>
		public double CalcPsiDeltaTemValue
		{
			get
			{ 
				return this.calcPsiDeltaTemValue;
			}
			set
			{
				this.calcPsiDeltaTemValue = value;
			}
		} //CalcPsiDeltaTemValue

		/// <summary>
		/// Gets the Climatic Temperature of the Outside
		/// </summary>
		public double CalcClimaticOutsideTemperature
		{
			get
			{ 
				return this.calcClimaticOutsideTemperature;
			}
			set
			{
				this.calcClimaticOutsideTemperature = value;
			}
		}//KlimaTaussen

		/// <summary>
		/// Gets the Climatic Temperature of the Inside
		/// </summary>
		public double CalcClimaticInsideTemperature 
		{
			get
			{ 
				return this.calcClimaticInsideTemperature;
			}
			set
			{
				this.calcClimaticInsideTemperature = value;
			}
		}//KlimaTinnen

		/// <summary>
		/// Gets the execute flag for the finite element calculation
		/// <c>true</c> isoTherm and psi calculation will be executed
		/// <c>false</c> only rsi calculation will be executed
		/// </summary>
		public bool CalcWithFemCalculation
		{
			get
			{ 
				return this.calcWithFemCalculation;
			}
			set
			{
				this.calcWithFemCalculation = value;
			}
		} //CalcWithFemCalculation		
		
		/// <summary>
		/// Gets and sets the limit convergence the finite element calculation
		/// </summary>
		public double CalcLimitConvergence
		{
			get
			{ 
				return this.calcLimitConvergence;
			}
			set
			{
				this.calcLimitConvergence = value;
			}
		} //CalcLimitConvergence

		public bool CalcWithAutoRefine
		{
			get
			{ 
				return this.calcWithAutoRefine;
			}
			set
			{
				this.calcWithAutoRefine = value;
			}
		} //CalcWithAutoRefine

		/// <summary>
		/// Gets and sets the flag CalcWithMultiTemp
		/// </summary>
		public bool CalcWithMultiTemp
		{
			get
			{ 
				return this.calcWithMultiTemp;
			}
			set
			{
				this.calcWithMultiTemp = value;
			}
		} //CalcWithMultiTemp
				
		/// <summary>
		/// Gets the ProtokollStrings
		/// </summary>
		public BaseList<string> CalcProtocolStrings
		{
			get
			{ 
				// There is only a getter. Callers change the list in place, and CopyValuesTo
				// refills the same list instead of replacing it.
				return this.calcProtocolStrings;
			}
		} //CalcProtocolStrings

		/// <summary>
		/// Gets and sets the value psi Lenght
		/// </summary>
		public double ValuePsiLenght
		{
			get
			{ 
				// This is the same field as GeneLength. Setting either property changes both.
				return this.geneLength;
			}
			set
			{
				this.geneLength = value;
			}
		} //ValuePsiLenght

		/// <summary>
		/// How Often Is The Optimize Action Executed
		/// </summary>
		public int CalcMaxCntRefinesPerElement
		{
			get
			{ 
				return this.calcMaxCntRefinesPerElement;
			}
			set
			{
				this.calcMaxCntRefinesPerElement = value;
			}
		} //CalcMaxCntRefinesPerElement

		public SolverType SolveType
		{
			get
			{ 
				return this.solveType;
			}
			set
			{
				this.solveType = value;
			}
		} //SolveType

		/// <summary>
		/// Gets and sets the max. Size of a Finite Element in m
		/// </summary>
		public double CalcMaxFiniteElementSize
		{
			get
			{ 
				return this.calcMaxFiniteElementSize;
			}
			set
			{
				this.calcMaxFiniteElementSize = value;
			}
		} //CalcMaxFiniteElementSize

		/// <summary>
		/// Gets and sets the berechnungsart unsteady calculation (instationär, NaturalConvection) 
		/// </summary>
		public bool CalcUnsteady
		{
			get
			{ 
				return this.calcUnsteady;
			}
			set
			{
				this.calcUnsteady = value;
			}
		} //CalcUnsteady

		/// <summary>
		/// Gets and sets the fRsiAutoTsi attribute.
		/// </summary>
		public bool FRsiAutoTsi
		{
			get
			{ 
				return this.fRsiAutoTsi;
			}
			set
			{
				this.fRsiAutoTsi = value;
			}
		} //FRsiAutoTsi

		/// <summary>
		/// Gets and sets the fRsiPosX attribute.
		/// </summary>
		public double FRsiPosX
		{
			get
			{ 
				return this.fRsiPosX;
			}
			set
			{
				this.fRsiPosX = value;
			}
		} //FRsiPosX

		/// <summary>
		/// Gets and sets the fRsiPosY attribute.
		/// </summary>
		public double FRsiPosY
		{
			get
			{ 
				return this.fRsiPosY;
			}
			set
			{
				this.fRsiPosY = value;
			}
		} //FRsiPosY

		/// <summary>
		/// Gets and sets the fRsiTsi attribute.
		/// </summary>
		public double FRsiTsi
		{
			get
			{ 
				return this.fRsiTsi;
			}
			set
			{
				this.fRsiTsi = value;
			}
		} //FRsiTsi

		/// <summary>
		/// Gets and sets the fRsiAutoTiTe attribute.
		/// </summary>
		public bool FRsiAutoTiTe
		{
			get
			{ 
				return this.fRsiAutoTiTe;
			}
			set
			{
				this.fRsiAutoTiTe = value;
			}
		} //FRsiAutoTiTe

		/// <summary>
		/// Gets and sets the fRsiTi attribute.
		/// </summary>
		public double FRsiTi
		{
			get
			{ 
				return this.fRsiTi;
			}
			set
			{
				this.fRsiTi = value;
			}
		} //FRsiTi

		/// <summary>
		/// Gets and sets the fRsiTe attribute.
		/// </summary>
		public double FRsiTe
		{
			get
			{ 
				return this.fRsiTe;
			}
			set
			{
				this.fRsiTe = value;
			}
		} //FRsiTe

		/// <summary>
		/// Gets und sets the fRsiCalcPosX attribute
		/// </summary>
		public double FRsiCalcPosX
		{
			get
			{
				return this.fRsiCalcPosX;
			}
			set
			{
				this.fRsiCalcPosX = value;
			}
		} //FRsiCalcPosX

		/// <summary>
		/// Gets und sets the fRsiCalcPosY attribute
		/// </summary>
		public double FRsiCalcPosY
		{
			get
			{
				return this.fRsiCalcPosY;
			}
			set
			{
				this.fRsiCalcPosY = value;
			}
		} //FRsiCalcPosY

		/// <summary>
		/// Gets und sets the fRsiCalcTsi attribute
		/// </summary>
		public double FRsiCalcTsi
		{
			get
			{
				return this.fRsiCalcTsi;
			}
			set
			{
				this.fRsiCalcTsi = value;
			}
		} //FRsiCalcTsi

		/// <summary>
		/// Gets und sets the fRsiCalcTi attribute
		/// </summary>
		public double FRsiCalcTi
		{
			get
			{
				return this.fRsiCalcTi;
			}
			set
			{
				this.fRsiCalcTi = value;
			}
		} //FRsiCalcTi

		/// <summary>
		/// Gets und sets the fRsiCalcTe attribute
		/// </summary>
		public double FRsiCalcTe
		{
			get
			{
				return this.fRsiCalcTe;
			}
			set
			{
				this.fRsiCalcTe = value;
			}
		} //FRsiCalcTe

		/// <summary>
		/// Gets und sets the fRsiMinValue attribute
		/// </summary>
		public double FRsiMinValue
		{
			get
			{
				return this.fRsiMinValue;
			}
			set
			{
				this.fRsiMinValue = value;
			}
		} //fRsiMinValue

		/// <summary>
		/// Gets and sets the Rsaumdaten attribute.
		/// </summary>
		public L2DRoomMatrix RoomMatrix
		{
			get
			{ 
				return this.roomMatrix;
			}
			set
			{
				this.roomMatrix = value;
			}
		} //RoomMatrix

		/// <summary>
		/// Gets, sets the printBorderTop attribute
		/// Breite des oberen Ausdruckrandes für die Textinformationen
		/// </summary>
		public double PrintBorderTop
		{
			get
			{ 
				return this.printBorderTop;
			}
			set
			{
				this.printBorderTop = value;
			}
		} //PrintBorderTop

		/// <summary>
		/// Gets, sets the PrintDependedFromScale attribute
		/// true	Vorgabe der Bildgröße in Pixel, die Auflösung
		///			(dpi und Darstellungsmaßstab(dm)) wird berechnet
		/// false	Vorgabe der Auflösung, die Bildgröße in Pixel wird berechnet
		/// </summary>
		public bool PrintDependedFromScale
		{
			get
			{ 
				return this.printDependedFromScale;
			}
			set
			{
				this.printDependedFromScale = value;
			}
		} //PrintDependedFromScale

		/// <summary>
		/// Gets, sets the PrintPixelWidth1 attribute
		/// Breite der gesamten Ansicht für ONLINE-Anzeige soviele Pixel
		/// </summary>
		public int PrintPixelWidth1
		{
			get
			{ 
				return this.printPixelWidth1;
			}
			set
			{
				this.printPixelWidth1 = value;
			}
		} //PrintPixelWidth1

		/// <summary>
		/// Gets, sets the PrintPixelHeight1 attribute
		/// Höhe der gesamten Ansicht für ONLINE-Anzeige soviele Pixel
		/// </summary>
		public int PrintPixelHeight1
		{
			get
			{ 
				return this.printPixelHeight1;
			}
			set
			{
				this.printPixelHeight1 = value;
			}
		} //PrintPixelHeight1

		/// <summary>
		/// Gets, sets the PrintWithDataSheet attribute
		/// true	Ausdruck mit Resultatsblatt
		/// false	Ausdruck ohne Resultatsblatt
		/// </summary>
		public bool PrintWithDataSheet
		{
			get
			{ 
				return this.printWithDataSheet;
			}
			set
			{
				this.printWithDataSheet = value;
			}
		} //PrintWithDataSheet

		/// <summary>
		/// Gets, sets the PrintWithInputData attribute
		/// true	Ausdruck mit Eingabedaten
		/// false	Ausdruck ohne Eingabedaten
		/// </summary>
		public bool PrintWithInputData
		{
			get
			{ 
				return this.printWithInputData;
			}
			set
			{
				this.printWithInputData = value;
			}
		} //PrintWithInputData

		/// <summary>
		/// Gets, sets the PrintWithCalcProtocol attribute
		/// true	Ausdruck mit Protokoll der durchgeführten Optimierungsaktionen
		/// false	Ausdruck ohne Protokoll
		/// </summary>
		public bool PrintWithCalcProtocol
		{
			get
			{ 
				return this.printWithCalcProtocol;
			}
			set
			{
				this.printWithCalcProtocol = value;
			}
		} //PrintWithCalcProtocol

		/// <summary>
		/// Gets, sets the PrintStartNumber attribute
		/// Starnummer der Seite für den Ausdruck
		/// </summary>
		public int PrintStartNumber
		{
			get
			{ 
				return this.printStartNumber;
			}
			set
			{
				this.printStartNumber = value;
			}
		} //PrintStartNumber

		/// <summary>
		/// Gets, sets the PrintPageUnitText attribute
		/// Seitenkürzel für den Ausdruck
		/// </summary>
		public string PrintPageUnitText
		{
			get
			{ 
				return this.printPageUnitText;
			}
			set
			{
				this.printPageUnitText = value;
			}
		} //PrintPageUnitText

		/// <summary>
		/// Gets, sets the PrintTemplateFilenamePsi attribute.
		/// </summary>
		public string PrintTemplateFilenamePsi
		{
			get
			{ 
				return this.printTemplateFilenamePsi;
			}
			set
			{
				this.printTemplateFilenamePsi = value;
			}
		} //PrintTemplateFilenamePsi

		/// <summary>
		/// Gibt den absoluten Pfadnamen der zuletzt zum Ausdruck verwendeten
		/// Vorlage für den fRsi-Werte-Ausdruck an.
		/// </summary>
		public string PrintTemplateFilenamefRSI
		{
			get
			{ 
				return this.printTemplateFilenamefRSI;
			}
			set
			{
				this.printTemplateFilenamefRSI = value;
			}
		} //PrintTemplateFilenamefRSI

		/// <summary>
		/// Gets, sets the PrintTemplateFilenameL2DMat attribute.
		/// </summary>
		public string PrintTemplateFilenameL2DMat
		{
			get
			{ 
				return this.printTemplateFilenameL2DMat;
			}
			set
			{
				this.printTemplateFilenameL2DMat = value;
			}
		} //PrintTemplateFilenameL2DMat

		/// <summary>
		/// Gets and sets the type of Calculation 
		/// </summary>
		public ePsiThermModuleCalcType ModuleCalcType
		{
			get
			{ 
				return this.moduleCalcType;
			}
			set
			{
				this.moduleCalcType = value;
			}
		} //ModuleCalcType

		/// <summary>
		/// Gets and sells the ePsiThermModuleFrameMat
		/// </summary>
		public ePsiThermModuleFrameMat ModuleFrameMat
		{
			get
			{ 
				return this.moduleFrameMat;
			}
			set
			{
				this.moduleFrameMat = value;
			}
		} //ModuleFrameMat

		/// <summary>
		/// Gets and sells the ePsiThermModuleFrameTyp
		/// </summary>
		public ePsiThermModuleFrameTyp ModuleFrameTyp
		{
			get
			{ 
				return this.moduleFrameTyp;
			}
			set
			{
				this.moduleFrameTyp = value;
			}
		} //ModuleFrameTyp

		/// <summary>
		/// Gets and sells the ModuleNum
		/// </summary>
		public int ModuleNum
		{
			get
			{ 
				return this.moduleNum;
			}
			set
			{
				this.moduleNum = value;
			}
		} //ModuleNum

		/// <summary>
		/// Gets and sells the ModuleName
		/// </summary>
		public string ModuleName
		{
			get
			{ 
				return this.moduleName;
			}
			set
			{
				this.moduleName = value;
			}
		} //ModuleName

		/// <summary>
		/// Gets and sells the ModulePsiRefErs
		/// </summary>
		public double ModulePsiRefErs
		{
			get
			{ 
				return this.modulePsiRefErs;
			}
			set
			{
				this.modulePsiRefErs = value;
			}
		} //ModulePsiRefErs

		/// <summary>
		/// Gets and sells the ModulePsiRefDet
		/// </summary>
		public double ModulePsiRefDet
		{
			get
			{ 
				return this.modulePsiRefDet;
			}
			set
			{
				this.modulePsiRefDet = value;
			}
		} //ModulePsiRefDet

		/// <summary>
		/// Gets the ModulePsiCorr
		/// </summary>
		public double ModulePsiCorr
		{
			get
			{ 
				// This is derived and not stored. With the defaults it is 0.12 - 0.04 = 0.08.
				return modulePsiRefDet - modulePsiRefErs;
			}
		} //ModulePsiCorr

		/// <summary>
		/// Gets and sells the ModuleFRSiCorr
		/// </summary>
		public double ModuleFRSiCorr
		{
			get
			{ 
				return this.moduleFRSiCorr;
			}
			set
			{
				this.moduleFRSiCorr = value;
			}
		} //ModuleFRSiCorr

		#endregion Data Properties

		#region Data Methods 

		/// <summary>
		/// Schreibt die Objektdaten in <paramref name="info" /> bzw. sein Ziel.
		/// </summary>
		/// <param name="info">
		/// Zu speichernde Daten als
		/// <see cref="SerializationInfo">SerializationInfo</see>.
		/// </param>
		/// <param name="context">
		/// Der <param name="context" />-Parameter definiert den Ort im Stream, an den
		/// mittels <paramref name="info" />-Parameter auszugebenden Daten gespeichert
		/// werden.
		/// </param>
		public override void GetObjectData( SerializationInfo info, StreamingContext context)
		{
			// The version is set before calling the base so that the base writes 6 into the
			// stream.
			this.DataVersion = 6;
			base.GetObjectData( info, context);
			
			info.AddValue( "Size", this.size);
			info.AddValue( "Origin", this.origin);

			// The modus is written as int to match the GetInt32 read in the deserialization
			// constructor.
			info.AddValue( "Modus", this.modus);

			info.AddValue( "GenePosNum", this.genePosNum);
			info.AddValue( "GenePosName1", this.genePosName1);
			info.AddValue( "GeneLength", this.geneLength);

			info.AddValue( "RemarkText1", this.remarkText1);
			info.AddValue( "RemarkText2", this.remarkText2);
			info.AddValue( "RemarkText3", this.remarkText3);
			info.AddValue( "RemarkText4", this.remarkText4);

			info.AddValue( "DrawBoundary", this.drawBoundary);
			// The key name differs from the property name. The reader, ReadDefaults and
			// WriteDefaults all use "DrawCover".
			info.AddValue( "DrawCover", this.drawDetailBox);
			info.AddValue( "DrawEleNum", this.drawEleNum);
			info.AddValue( "DrawFEMElements", this.drawFEMElements);
			info.AddValue( "DrawFillColor", this.drawFillColor);
			info.AddValue( "DrawIsotherms", this.drawIsotherms);
			info.AddValue( "DrawMatNum", this.drawMatNum);
			info.AddValue( "DrawSuperElements", this.drawSuperElements);
			info.AddValue( "DrawFillElements", this.drawFillElements);
			info.AddValue( "DrawSchematicRepresentation", this.drawSchematicRepresentation);
			info.AddValue( "DrawHeatFlow", this.drawHeatFlow);
			info.AddValue( "DrawHeatFlowTransparentFactor", this.DrawHeatFlowTransparentFactor);
			info.AddValue( "DrawHeatFlowIsotherms", this.DrawHeatFlowIsotherms);
			info.AddValue( "DrawHeatFlowArrows", this.DrawHeatFlowArrows);
			info.AddValue( "DrawHeatFlowArrowMaxLen", this.DrawHeatFlowArrowMaxLen);
			info.AddValue( "DrawHeatFlowArrowGridDist", this.DrawHeatFlowArrowGridDist);
			info.AddValue( "DrawHeatFlowIsoStepCount", this.DrawHeatFlowIsoStepCount);
			info.AddValue( "DrawHeatFlowColorBar", this.DrawHeatFlowColorBar);
			info.AddValue( "DrawFreeIsoLineWidth", this.drawFreeIsoLineWidth);
			// The arrays are written whole, so their length travels with the file and replaces the
			// default length on load.
			info.AddValue( "DrawFreeIsoWith", this.drawFreeIsoWith);
			info.AddValue( "DrawFreeIsoTemp", this.drawFreeIsoTemp);
			info.AddValue( "DrawFreeIsoColor", this.drawFreeIsoColor);
			info.AddValue( "DrawElementScale", this.drawElementScale);
			info.AddValue( "DrawMacroElements", this.drawMacroElements);
			info.AddValue( "DrawUValueSectionElements", this.drawUValueSectionElements);
			info.AddValue( "DrawHeatSourceElements", this.drawHeatSourceElements);
			info.AddValue( "DrawHeatSourceLetterings", this.drawHeatSourceLetterings);
			info.AddValue( "DrawIsoStepDistance", this.drawIsoStepDistance);
			info.AddValue( "DrawFillTransparentFactor", this.drawFillTransparentFactor);
			info.AddValue( "DrawLabels", this.drawLabels);
			info.AddValue( "DrawPrintBox", this.drawPrintBox);
			info.AddValue( "DrawIsoColored", this.drawIsoColored);
			info.AddValue( "DrawIsoWithLettering", this.drawIsoWithLettering);
			info.AddValue( "DrawIsoLetteringHeight", this.drawIsoLetteringHeight);
			info.AddValue( "DrawColorBar", this.drawColorBar);
			info.AddValue( "DrawMateriallegend", this.drawMateriallegend);
			info.AddValue( "DrawBoundaryLegend", this.drawBoundaryLegend);
			
			info.AddValue( "DrawLetteringProps", this.drawLetteringProps);

			info.AddValue( "CalcCheckConvergence", this.calcCheckConvergence);
			info.AddValue("CalcAdaptiveTopologyOptimization", this.calcAdaptiveTopologyOptimization);
			info.AddValue( "CalcLimitConvergence", this.calcLimitConvergence);
			info.AddValue( "CalcWithAutoRefine", this.calcWithAutoRefine);
			info.AddValue( "CalcType", this.calcType);
			info.AddValue( "CalcWithFemCalculation", this.calcWithFemCalculation);
			// The protocol list is serialized with the settings, so project files carry the
			// messages of the last calculation.
			info.AddValue( "CalcProtocolStrings", this.calcProtocolStrings);
			info.AddValue( "CalcMaxCntRefinesPerElement", this.calcMaxCntRefinesPerElement);
			info.AddValue( "CalcSolveType", this.solveType);
			info.AddValue( "CalcWithMultiTemp", this.calcWithMultiTemp);
			info.AddValue( "CalcPsiDeltaTemType", this.calcPsiDeltaTemType);
			info.AddValue( "CalcPsiDeltaTemValue", this.calcPsiDeltaTemValue);
			info.AddValue( "CalcUnsteady", this.calcUnsteady);
			info.AddValue( "CalcMaxFiniteElementSize", this.calcMaxFiniteElementSize);
			
			info.AddValue( "CalcClimaticInsideTemperature", this.calcClimaticInsideTemperature);
			info.AddValue( "CalcClimaticOutsideTemperature", this.calcClimaticOutsideTemperature);

			info.AddValue( "PrintBorderTop", this.printBorderTop);
			info.AddValue( "PrintDependedFromScale", this.printDependedFromScale);
			info.AddValue( "PrintPixelWidth1", this.printPixelWidth1);
			info.AddValue( "PrintPixelHeight1", this.printPixelHeight1);
			info.AddValue( "PrintWithDataSheet", this.printWithDataSheet);
			info.AddValue( "PrintWithInputData", this.printWithInputData);
			info.AddValue( "PrintWithCalcProtocol", this.printWithCalcProtocol);
			info.AddValue( "PrintStartNumber", this.printStartNumber);
			info.AddValue( "PrintPageUnitText", this.printPageUnitText);			
			info.AddValue( "PrintTemplateFilenamePsi", this.printTemplateFilenamePsi);
			info.AddValue( "PrintTemplateFilenameL2DMat", this.printTemplateFilenameL2DMat);
			info.AddValue( "PrintTemplateFilenamefRSI", this.printTemplateFilenamefRSI);
			
			info.AddValue( "PictureHatched", this.pictureHatched);
			info.AddValue( "PictureGradient", this.pictureGradient);
			info.AddValue( "PictureBoundary", this.pictureBoundary);
			info.AddValue( "PictureIsotherm", this.pictureIsotherm);
			info.AddValue( "PictureHeatFlow", this.pictureHeatFlow);
			
			// A null room matrix is written as null. The reader then keeps null instead of the
			// initializer's instance.
			info.AddValue( "RoomMatrix", this.roomMatrix);

			info.AddValue( "FRsiAutoTsi", this.fRsiAutoTsi);
			info.AddValue( "FRsiPosX", this.fRsiPosX);
			info.AddValue( "FRsiPosY", this.fRsiPosY);
			info.AddValue( "FRsiTsi", this.fRsiTsi);
			info.AddValue( "FRsiAutoTiTe", this.fRsiAutoTiTe);
			info.AddValue( "FRsiTi", this.fRsiTi);
			info.AddValue( "FRsiTe", this.fRsiTe);

			info.AddValue( "FRsiCalcPosX", this.fRsiCalcPosX);
			info.AddValue( "FRsiCalcPosY", this.fRsiCalcPosY);
			info.AddValue( "FRsiCalcTsi", this.fRsiCalcTsi);
			info.AddValue( "FRsiCalcTi", this.fRsiCalcTi);
			info.AddValue( "FRsiCalcTe", this.fRsiCalcTe);
			info.AddValue( "FRsiMinValue", this.fRsiMinValue);

			info.AddValue( "ModuleCalcType", this.moduleCalcType);
			info.AddValue( "ModuleFrameMat", this.moduleFrameMat);
			info.AddValue( "ModuleFrameTyp", this.moduleFrameTyp);
			info.AddValue( "ModuleName", this.moduleName);
			info.AddValue( "ModulePsiRefDet", this.modulePsiRefDet);
			info.AddValue( "ModulePsiRefErs", this.modulePsiRefErs);
			info.AddValue( "ModuleFRSiCorr", this.moduleFRSiCorr);

		}//GetObjectData( SerializationInfo, StreamingContext)

		/// <summary>
		/// Gibt eine neue Instanz dieses Objekts zurück, dessen Wert- und Membervariablen
		/// als Kopie dieses Objekts gesetzt sind.
		/// </summary>
		/// <remarks>
		/// Dieses Objekt muss die Schnittstelle <see cref="System.ICloneable">ICloneable</see>
		/// implementieren.
		/// </remarks>
		/// <returns>Neue Instanz dieses Objekts.</returns>
		public override object Clone()
		{
			return new PsiDetailProperties( this);
		}//Clone

		/// <summary>
		/// Kopiert die Eigenschaften mittels <c>Inline</c> code.
		/// </summary>
		private static void PsiDetailPropertysInlineCopyValuesTo( PsiDetailProperties dest, PsiDetailProperties orig)
		{
			dest.size = orig.size;
			// The origin is copied into the existing Vector2 of dest, so dest never shares the
			// instance of orig.
			dest.origin.CopyValuesFrom( orig.origin);

			dest.modus = orig.modus;

			dest.genePosNum = orig.genePosNum;
			dest.genePosName1 = orig.genePosName1;
			dest.geneLength = orig.geneLength;
			
			dest.remarkText1 = orig.remarkText1;
			dest.remarkText2 = orig.remarkText2;
			dest.remarkText3 = orig.remarkText3;
			dest.remarkText4 = orig.remarkText4;

			dest.DrawBoundary = orig.DrawBoundary;
			// Lettering settings are copied in place through the local copy method. The property
			// reference of dest stays its own instance.
			dest.drawLetteringProps.CopyValuesLocalFrom( orig.DrawLetteringProps);
			dest.DrawDetailBox = orig.DrawDetailBox;
			dest.DrawEleNum = orig.DrawEleNum;
			dest.DrawFEMElements = orig.DrawFEMElements;
			dest.DrawFillColor = orig.DrawFillColor;
			dest.DrawIsotherms = orig.DrawIsotherms;
			dest.DrawMatNum = orig.DrawMatNum;
			dest.DrawSuperElements = orig.DrawSuperElements;
			dest.DrawFillElements = orig.DrawFillElements;
			dest.DrawSchematicRepresentation = orig.DrawSchematicRepresentation;
			dest.DrawHeatFlow = orig.DrawHeatFlow;
			dest.drawHeatFlowColorBar = orig.DrawHeatFlowColorBar;
			dest.drawHeatFlowIsoStepCount = orig.DrawHeatFlowIsoStepCount;
			dest.drawHeatFlowIsotherms = orig.DrawHeatFlowIsotherms;
			dest.drawHeatFlowArrows = orig.drawHeatFlowArrows;
			dest.drawHeatFlowArrowMaxLen = orig.drawHeatFlowArrowMaxLen; 
			dest.drawHeatFlowArrowGridDist = orig.drawHeatFlowArrowGridDist; 
			dest.drawHeatFlowTransparentFactor = orig.DrawHeatFlowTransparentFactor;
			dest.drawFreeIsoLineWidth = orig.drawFreeIsoLineWidth;
			// CopyTo writes into the existing arrays of dest, which needs dest arrays at least as
			// long as the source arrays. After a load with longer stored arrays, copying into a
			// new two-element instance would throw.
			orig.drawFreeIsoWith.CopyTo( dest.drawFreeIsoWith, 0);
			orig.drawFreeIsoTemp.CopyTo( dest.drawFreeIsoTemp, 0);
			orig.drawFreeIsoColor.CopyTo( dest.drawFreeIsoColor, 0);
			
			dest.DrawElementScale = orig.DrawElementScale;
			dest.DrawMacroElements = orig.DrawMacroElements;
			dest.DrawUValueSectionElements = orig.drawUValueSectionElements;
			dest.DrawHeatSourceElements = orig.drawHeatSourceElements;
			dest.DrawHeatSourceLetterings = orig.drawHeatSourceLetterings;
			dest.DrawIsoStepDistance = orig.drawIsoStepDistance;
			dest.DrawFillTransparentFactor = orig.drawFillTransparentFactor;
			dest.DrawLabels = orig.DrawLabels;

			dest.DrawPrintBox = orig.DrawPrintBox;
			dest.drawIsoColored = orig.drawIsoColored;
			dest.drawIsoWithLettering = orig.drawIsoWithLettering;
			dest.drawIsoLetteringHeight = orig.drawIsoLetteringHeight;
			dest.drawColorBar = orig.drawColorBar;
			dest.drawMateriallegend = orig.drawMateriallegend;
			dest.drawBoundaryLegend = orig.drawBoundaryLegend;
			
			dest.calcCheckConvergence = orig.calcCheckConvergence;
			dest.calcAdaptiveTopologyOptimization = orig.calcAdaptiveTopologyOptimization;
			dest.calcLimitConvergence = orig.calcLimitConvergence;
			dest.calcWithAutoRefine = orig.calcWithAutoRefine;
			dest.calcWithMultiTemp = orig.calcWithMultiTemp;
			dest.CalcType = orig.CalcType;
			dest.CalcWithFemCalculation = orig.CalcWithFemCalculation;
			// The list is cleared before refilling, so old protocol lines of dest do not survive
			// the copy.
			dest.calcProtocolStrings.Clear();
			foreach ( string s in orig.calcProtocolStrings)
			{
				// Each line is added as an element of dest's own list, so later changes to the
				// source list do not show in dest.
				dest.calcProtocolStrings.Add( s.Clone() as string);
			}
			dest.calcMaxCntRefinesPerElement = orig.calcMaxCntRefinesPerElement;
			dest.calcMaxFiniteElementSize = orig.calcMaxFiniteElementSize;
			dest.solveType = orig.solveType;
			//v11
			dest.calcPsiDeltaTemType = orig.calcPsiDeltaTemType;
			dest.calcPsiDeltaTemValue = orig.calcPsiDeltaTemValue;
			dest.calcUnsteady = orig.calcUnsteady;
			
			dest.calcClimaticInsideTemperature = orig.calcClimaticInsideTemperature;
			dest.calcClimaticOutsideTemperature = orig.calcClimaticOutsideTemperature;

			dest.fRsiAutoTsi = orig.fRsiAutoTsi;
			dest.fRsiPosX = orig.fRsiPosX;
			dest.fRsiPosY = orig.fRsiPosY;
			dest.fRsiTsi = orig.fRsiTsi;
			dest.fRsiAutoTiTe = orig.fRsiAutoTiTe;
			dest.fRsiTi = orig.fRsiTi;
			dest.fRsiTe = orig.fRsiTe;

			dest.fRsiCalcPosX = orig.fRsiCalcPosX;
			dest.fRsiCalcPosY = orig.fRsiCalcPosY;
			dest.fRsiCalcTsi = orig.fRsiCalcTsi;
			dest.fRsiCalcTi = orig.fRsiCalcTi;
			dest.fRsiCalcTe = orig.fRsiCalcTe;
			dest.fRsiMinValue = orig.fRsiMinValue;
						
			dest.printBorderTop = orig.printBorderTop;
			dest.printDependedFromScale = orig.printDependedFromScale;
			dest.printPixelWidth1 = orig.printPixelWidth1;
			dest.printPixelHeight1 = orig.printPixelHeight1;
			dest.printWithDataSheet = orig.printWithDataSheet;
			dest.printWithInputData = orig.printWithInputData;
			dest.printWithCalcProtocol = orig.printWithCalcProtocol;

			dest.printStartNumber = orig.printStartNumber;
			dest.printPageUnitText = orig.printPageUnitText;
			dest.printTemplateFilenamePsi	 = orig.printTemplateFilenamePsi;			
			dest.printTemplateFilenameL2DMat = orig.printTemplateFilenameL2DMat;	
			dest.printTemplateFilenamefRSI	 = orig.printTemplateFilenamefRSI;	

			// The pictures are copied in place, so dest keeps its own PictureSettingProperties
			// instances.
			dest.pictureHatched.CopyValuesFrom( orig.pictureHatched);
			dest.pictureGradient.CopyValuesFrom( orig.pictureGradient);
			dest.pictureBoundary.CopyValuesFrom( orig.pictureBoundary);
			dest.pictureIsotherm.CopyValuesFrom( orig.pictureIsotherm);
			dest.pictureHeatFlow.CopyValuesFrom( orig.pictureHeatFlow);

			// dest may hold a null room matrix after loading a stream with a stored null. A fresh
			// instance is created so the in-place copy has a target. A null matrix in orig is
			// passed on unchanged to CopyValuesFrom.
			if ( dest.roomMatrix == null)
			{
				dest.roomMatrix = new L2DRoomMatrix();
			}
			dest.roomMatrix.CopyValuesFrom( orig.roomMatrix);


			// ModuleNum is copied here even though it is not serialized, so clones keep a number
			// set at run time.
			dest.moduleNum = orig.moduleNum;
			dest.moduleCalcType = orig.moduleCalcType;
			dest.moduleFrameMat = orig.moduleFrameMat;
			dest.moduleFrameTyp = orig.moduleFrameTyp;
			dest.moduleName = orig.moduleName;
			dest.modulePsiRefDet = orig.modulePsiRefDet;
			dest.modulePsiRefErs = orig.modulePsiRefErs;
			dest.moduleFRSiCorr = orig.moduleFRSiCorr;

		}//PsiDetailPropertysInlineCopyValuesTo

		/// <summary>
		/// Kopieren der Werte und Einstellungen der Klasse, aus der die Methode
		/// aufgerufen wird in eine bestimmte Zielobjekt.
		/// </summary>
		/// <param name="destination">
		/// Das Ziel besser gesagt die Zielklasse, in die die Werte geschrieben
		/// werden sollen.
		/// </param>
		public override void CopyValuesTo( CyDialogData destination)
		{
			if ( destination == null)
			{
				// A null destination is an error, whereas copying onto itself is silently skipped
				// below.
				throw new BaseArgumentNullException( "destination");
			}

			if ( destination == this)
			{
				return;
			}

			// Only another PsiDetailProperties can receive these values. Any other dialog data
			// type throws before anything is copied.
			PsiDetailProperties dest = destination as PsiDetailProperties;			
			if ( dest == null)
			{
				throw new BaseArgumentException( "Argument.TypeMissmatch",
					"destination");
			}

			// The base values are copied first, then this class's own fields. A failure in the
			// inline copy leaves dest with new base values but partly old local values.
			base.CopyValuesTo( destination);

			PsiDetailPropertysInlineCopyValuesTo( dest, this);

		}//CopyValuesTo

		/// <summary>
		/// Überschrieben zum manuellen Wiederherstellen von Referenzen, deren
		/// Objektnamen nicht anderweitig abgerufen werden kann. Ein Beispiel
		/// für solche Referenzobjekte sind IRemarkable-Objekte, die mittels
		/// <see cref="Brivelin.CyAEC.Elements.AECProperties.Remarks">Remarks</see> 
		/// abgerufen werden können.
		/// </summary>
		/// 
		/// <remarks>
		/// Diese Routine wird aufgerufen, bevor das Projekt komplett geladen wird.
		/// </remarks>
		public override void OnReconstructReferences()
		{
			// Errors from the base reconstruction are only logged with their stack trace and not
			// passed on, so loading continues with references that may be incomplete.
			try
			{
				base.OnReconstructReferences();
			}
			catch ( Exception ex)
			{
				Logging.Log( this, ex.StackTrace, LoggingType.Error);
			}
		}//OnReconstructReferences


		#region ICyDialogPageProvider Members
                
		/// <summary>
		/// Fügt weitere Seiten in den Einstellungsdialog ein.
		/// </summary>
		/// <param name="args"><see cref="Brivelin.CyGUI.Base.CyDialogPageArgs">CyDialogPageArgs</see> mit
		/// de Argumenten, die beim Hinzufügen der Seiten zu beachten sind.</param>
		/// <returns><c>true</c>, falls die Einstellungsseiten hinzugefügt werden konnten.</returns>
		public bool AddDialogPages( CyDialogPageArgs args)
		{
            // The adding event fires before the added event with the same arguments, so handlers
            // of the second event see the pages inserted by the first. The method always reports
            // success.
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs( args);
            this.FireAddingDialogPages( eventArgs);
            this.FireAddedDialogPages( eventArgs);
			return true;
		}//AddDialogPages

		#endregion ICyDialogPageProvider Members		

		#region ICyDialogDefaultsProvider Members

		/// <summary>
		/// Liest die Einstellungsdaten von der Benutzeroberfläche.
		/// </summary>
		/// <param name="eventArgs"><see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs">CyDialogDefaultsEventArgs</see> mit
		/// de Defaultwerten.</param>
		/// <returns><c>true</c>, falls die Einstellungsdaten von der Benutzeroberfläche
		/// gelesen werden konnten.</returns>
		public bool ReadDefaults( CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory cat = eventArgs.ConfigCategory;
				// Without a config category only the lettering defaults are read. The method still
				// returns false, and the return value of that read is not used.
				if ( cat == null)
				{
					bool bdp = this.drawLetteringProps.ReadDefaults( eventArgs);
					return false;
				}

				cat.ReadEntry( "DrawBoundary", ref this.drawBoundary);
				cat.ReadEntry( "DrawCover", ref this.drawDetailBox);
				cat.ReadEntry( "DrawEleNum", ref this.drawEleNum);
				cat.ReadEntry( "DrawFEMElements", ref this.drawFEMElements);
				cat.ReadEntry( "DrawFillColor", ref this.drawFillColor);
				cat.ReadEntry( "DrawIsotherms", ref this.drawIsotherms);
				cat.ReadEntry( "DrawMatNum", ref this.drawMatNum);
				cat.ReadEntry( "DrawSuperElements", ref this.drawSuperElements);
				cat.ReadEntry( "DrawSchematicRepresentation", ref this.drawSchematicRepresentation);

				// Entries read by type come back as null when they cannot be read. Only a non-null
				// result replaces the current value.
				object defElementScale = cat.ReadEntry( "DrawElementScale", typeof( eDrawElementScale));
				if ( defElementScale != null)
				{
					this.DrawElementScale = ( eDrawElementScale)defElementScale;
				}
				
				cat.ReadEntry( "DrawMacroElements", ref this.drawMacroElements);

				//Isotherme
				cat.ReadEntry( "DrawIsoColored", ref this.drawIsoColored);				
				cat.ReadEntry( "DrawIsoWithLettering", ref this.drawIsoWithLettering);				
				object defDrawIsoLetteringHeight = cat.ReadEntry( "DrawIsoLetteringHeight", typeof( double));
				if ( defDrawIsoLetteringHeight != null)
				{
					this.drawIsoLetteringHeight = ( double)defDrawIsoLetteringHeight;
				}

				//Wärmeflußdefaultdaten				
				cat.ReadEntry( "DrawHeatFlow", ref this.drawHeatFlow);
				object defHeatFlowTransparentFactor = cat.ReadEntry( "DrawHeatFlowTransparentFactor", typeof( double));
				if ( defHeatFlowTransparentFactor != null)
				{
					this.DrawHeatFlowTransparentFactor = ( double)defHeatFlowTransparentFactor;
				}
				cat.ReadEntry( "DrawHeatFlowIsotherms", ref this.drawHeatFlowIsotherms);
				cat.ReadEntry( "DrawHeatFlowArrows", ref this.drawHeatFlowArrows);
				cat.ReadEntry( "DrawHeatFlowArrowMaxLen", ref this.drawHeatFlowArrowMaxLen);
				cat.ReadEntry( "DrawHeatFlowArrowGridDist", ref this.drawHeatFlowArrowGridDist);
				object defHeatFlowIsoStepCount = cat.ReadEntry( "DrawHeatFlowIsoStepCount", typeof( int));
				if ( defHeatFlowIsoStepCount != null)
				{
					this.drawHeatFlowIsoStepCount = ( int)defHeatFlowIsoStepCount;
				}
				cat.ReadEntry( "DrawHeatFlowColorBar", ref this.drawHeatFlowColorBar);

				//Isothermendefaultdaten
				object defFreeIsoLineWidth = cat.ReadEntry( string.Format( "DrawFreeIsoLineWidth"), typeof( double));
				if ( defFreeIsoLineWidth != null)
				{
					this.drawFreeIsoLineWidth = ( double)defFreeIsoLineWidth;
				}
				// The stored keys are numbered from 1 ("DrawFreeIsoWith1" is element 0). The loop
				// length comes from drawFreeIsoWith, so the temperature and colour arrays must be
				// at least as long.
				for ( int i = 1; i <= this.drawFreeIsoWith.Length; i++)
				{
					cat.ReadEntry( string.Format( "DrawFreeIsoWith{0}", i), ref this.drawFreeIsoWith[ i - 1]);
					object defFreeIsoTemp = cat.ReadEntry( string.Format( "DrawFreeIsoTemp{0}", i), typeof( double));
					if ( defFreeIsoTemp != null)
					{
						this.drawFreeIsoTemp[ i - 1] = ( double)defFreeIsoTemp;
					}
					object defFreeIsoColor = cat.ReadEntry( string.Format( "DrawFreeIsoColor{0}", i), typeof( Color));
					if ( defFreeIsoColor != null)
					{
						this.drawFreeIsoColor[ i - 1] = ( Color)defFreeIsoColor;
					}				
				}				

				//TemplateFilename
				object defPrintTemplateFilenamePsi = cat.ReadEntry( "PrintTemplateFilenamePsi", typeof( string));
				if ( defPrintTemplateFilenamePsi != null)
				{
					this.printTemplateFilenamePsi = ( string)defPrintTemplateFilenamePsi;
				}
				object defPrintTemplateFilenameL2DMat = cat.ReadEntry( "PrintTemplateFilenameL2DMat", typeof( string));
				if ( defPrintTemplateFilenameL2DMat != null)
				{
					this.printTemplateFilenameL2DMat = ( string)defPrintTemplateFilenameL2DMat;
				}
				object defPrintTemplateFilenamefRSI = cat.ReadEntry( "PrintTemplateFilenamefRSI", typeof( string));
				if ( defPrintTemplateFilenamefRSI != null)
				{
					this.printTemplateFilenamefRSI = ( string)defPrintTemplateFilenamefRSI;
				}
				
				//Berechnung.
				int inttype;
				// Enums go through an int. The current value is loaded into inttype first, so the
				// int read can keep it when no entry exists. The cast back happens only after the
				// value has been read.
				inttype = (int)this.calcPsiDeltaTemType;
				cat.ReadEntry( "CalcPsiDeltaTemType", ref inttype);
				cat.ReadEntry( "CalcPsiDeltaTemValue", ref this.calcPsiDeltaTemValue);
				this.calcPsiDeltaTemType = ( ePsiThermTypeOfDeltaTemperature)inttype;
				cat.ReadEntry( "CalcClimaticInsideTemperature", ref this.calcClimaticInsideTemperature);
				cat.ReadEntry( "CalcClimaticOutsideTemperature", ref this.calcClimaticOutsideTemperature);

				//	modulcalculations
				inttype = ( int)this.moduleCalcType;
				cat.ReadEntry( "ModuleCalcType", ref inttype);
				this.moduleCalcType = ( ePsiThermModuleCalcType)inttype;

				inttype = ( int)this.moduleFrameMat;
				cat.ReadEntry( "ModuleFrameMat", ref inttype);
				this.moduleFrameMat = ( ePsiThermModuleFrameMat)inttype;

				inttype = ( int)this.moduleFrameTyp;
				cat.ReadEntry( "ModuleFrameTyp", ref inttype);
				this.moduleFrameTyp = ( ePsiThermModuleFrameTyp)inttype;

				cat.ReadEntry( "ModuleName", ref this.moduleName);
				cat.ReadEntry( "ModulePsiRefDet", ref this.modulePsiRefDet);
				cat.ReadEntry( "ModulePsiRefErs", ref this.modulePsiRefErs);
				cat.ReadEntry( "ModuleFRSiCorr", ref this.moduleFRSiCorr);

				//	frsicalculations
				cat.ReadEntry( "FRsiAutoTsi", ref this.fRsiAutoTsi);
				cat.ReadEntry( "FRsiAutoTiTe", ref this.fRsiAutoTiTe);
				cat.ReadEntry( "FRsiTsi", ref this.fRsiTsi);
				cat.ReadEntry( "FRsiTi", ref this.fRsiTi);
				cat.ReadEntry( "FRsiTe", ref this.fRsiTe);
				cat.ReadEntry( "FRsiMinValue", ref this.fRsiMinValue);

				// The return values of the picture default reads are not checked. A failing
				// picture does not change this method's result.
				bool bpHatched = this.pictureHatched.ReadDefaults( eventArgs);
				bool bpGradient = this.pictureGradient.ReadDefaults( eventArgs);
				bool bpBoundary = this.pictureBoundary.ReadDefaults( eventArgs);
				bool bpIsHot = this.pictureIsotherm.ReadDefaults( eventArgs);
				bool bpHFHot = this.pictureHeatFlow.ReadDefaults( eventArgs);

				//Darstellungsparameters für die Temperaturrandbedingungsvisualisierung
				this.drawLetteringProps.ReadDefaults( eventArgs);
			}
			catch ( Exception ex)
			{
				// An exception leaves every value read before it in place. Only the return value
				// reports the failure.
				Logging.Log( this, ex.StackTrace, LoggingType.Error);
				return false;
			}
			return true;
		}//ReadDefaults

		/// <summary>
		/// Schreibt die Einstellungsdaten von der Benutzeroberfläche.
		/// </summary>
		/// <param name="eventArgs"><see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs">CyDialogDefaultsEventArgs</see> mit
		/// de Defaultwerten.</param>
		/// <returns><c>true</c>, falls die Einstellungsdaten auf die Benutzeroberfläche
		/// geschrieben werden konnten.</returns>
		public bool WriteDefaults( CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory cat = eventArgs.ConfigCategory;
				// Without a category nothing is written, but the method still returns true, unlike
				// ReadDefaults.
				if ( cat != null)
				{
					cat.WriteEntry( "DrawBoundary", this.DrawBoundary);										
					cat.WriteEntry( "DrawCover", this.DrawDetailBox);
					cat.WriteEntry( "DrawEleNum", this.DrawEleNum);
					cat.WriteEntry( "DrawFEMElements", this.DrawFEMElements);
					cat.WriteEntry( "DrawFillColor", this.DrawFillColor);
					cat.WriteEntry( "DrawHeatFlow", this.DrawHeatFlow);
					cat.WriteEntry( "DrawIsotherms", this.DrawIsotherms);
					cat.WriteEntry( "DrawMatNum", this.DrawMatNum);
					cat.WriteEntry( "DrawSuperElements", this.DrawSuperElements);
					cat.WriteEntry( "DrawSchematicRepresentation", this.DrawSchematicRepresentation);
					cat.WriteEntry( "DrawElementScale", this.DrawElementScale);
					cat.WriteEntry( "DrawMacroElements", this.DrawMacroElements);
	
					// DrawHeatFlow is written a second time with the same key and the same value,
					// so the stored entry is the same either way.
					cat.WriteEntry( "DrawHeatFlow", this.drawHeatFlow);
					cat.WriteEntry( "DrawHeatFlowTransparentFactor", this.DrawHeatFlowTransparentFactor);
					cat.WriteEntry( "DrawHeatFlowIsotherms", this.DrawHeatFlowIsotherms);
					cat.WriteEntry( "DrawHeatFlowArrows", this.DrawHeatFlowArrows);
					cat.WriteEntry( "DrawHeatFlowArrowMaxLen", this.DrawHeatFlowArrowMaxLen);
					cat.WriteEntry( "DrawHeatFlowArrowGridDist", this.DrawHeatFlowArrowGridDist);
					cat.WriteEntry( "DrawHeatFlowIsoStepCount", this.DrawHeatFlowIsoStepCount);
					cat.WriteEntry( "DrawHeatFlowColorBar", this.DrawHeatFlowColorBar);

					//Isotherme
					cat.WriteEntry( "DrawIsoColored", this.drawIsoColored);				
					cat.WriteEntry( "DrawIsoWithLettering", this.drawIsoWithLettering);				
					cat.WriteEntry( "DrawIsoLetteringHeight", this.drawIsoLetteringHeight);		

					//Isothermendefaultdaten
					cat.WriteEntry( string.Format( "DrawFreeIsoLineWidth"), this.drawFreeIsoLineWidth);
					// The keys are numbered from 1, matching the read loop in ReadDefaults. A
					// length mismatch between the three arrays throws here and returns false after
					// some entries have already been written.
					for ( int i = 1; i <= this.drawFreeIsoWith.Length; ++i)
					{
						cat.WriteEntry( string.Format( "DrawFreeIsoWith{0}", i), this.drawFreeIsoWith[ i - 1]);
						cat.WriteEntry( string.Format( "DrawFreeIsoTemp{0}", i), this.drawFreeIsoTemp[ i - 1]);
						cat.WriteEntry( string.Format( "DrawFreeIsoColor{0}", i), this.drawFreeIsoColor[ i - 1]);
					}
					//Darstellungsparameters für die Temperaturrandbedingungsvisualisierung
					this.drawLetteringProps.WriteDefaults( eventArgs);
					
					//Schraffuren
					bool bpHatched = this.pictureHatched.WriteDefaults( eventArgs);
					bool bpGradient = this.pictureGradient.WriteDefaults( eventArgs);
					bool bpBoundary = this.pictureBoundary.WriteDefaults( eventArgs);
					bool bpIsHot = this.pictureIsotherm.WriteDefaults( eventArgs);
					bool bpHFHot = this.pictureHeatFlow.WriteDefaults( eventArgs);

					//TemplateFilename
					cat.WriteEntry( "PrintTemplateFilenamePsi", this.printTemplateFilenamePsi);
					cat.WriteEntry( "PrintTemplateFilenameL2DMat", this.printTemplateFilenameL2DMat);
					cat.WriteEntry( "PrintTemplateFilenamefRSI", this.printTemplateFilenamefRSI);
					
					//Berechnung
					cat.WriteEntry( "CalcPsiDeltaTemType", this.calcPsiDeltaTemType);
					cat.WriteEntry( "CalcPsiDeltaTemValue", this.calcPsiDeltaTemValue);
					cat.WriteEntry( "CalcClimaticInsideTemperature", this.calcClimaticInsideTemperature);
					cat.WriteEntry( "CalcClimaticOutsideTemperature", this.calcClimaticOutsideTemperature);
					
					//	frsicalculations
					cat.WriteEntry( "FRsiAutoTsi", this.fRsiAutoTsi);
					cat.WriteEntry( "FRsiAutoTiTe", this.fRsiAutoTiTe);
					cat.WriteEntry( "FRsiTsi", this.fRsiTsi);
					cat.WriteEntry( "FRsiTi", this.fRsiTi);
					cat.WriteEntry( "FRsiTe", this.fRsiTe);
					cat.WriteEntry( "FRsiMinValue", this.fRsiMinValue);

					//	modulcalculations
					cat.WriteEntry( "ModuleCalcType", this.moduleCalcType);
					cat.WriteEntry( "ModuleFrameMat", this.moduleFrameMat);
					cat.WriteEntry( "ModuleFrameTyp", this.moduleFrameTyp);
					cat.WriteEntry( "ModuleName", this.moduleName);
					cat.WriteEntry( "ModulePsiRefDet", this.modulePsiRefDet);
					cat.WriteEntry( "ModulePsiRefErs", this.modulePsiRefErs);
					cat.WriteEntry( "ModuleFRSiCorr", this.moduleFRSiCorr);
				}
			}
			catch ( Exception ex)
			{
				Logging.Log( this, ex.StackTrace, LoggingType.Error);
				return false;
			}
			return true;
		}//WriteDefaults

		#endregion ICyDialogDefaultsProvider Members

		/// <summary>
		/// Erzeuge aus den Anzeigeelement-Einstellungen den Zeichenmodus für 
		/// die Elementanzeige.
		/// </summary>
		/// <returns>index auf den Anzeigemodus der Elementliste.</returns>
		/// <remarks>
		/// Der Elementmodus ergibt sich aus den Einstellungen
		/// der Anzeige:
		/// drawDetailBox
		/// drawSuperElements
		/// drawSchematicRepresentation
		/// drawFillElements
		/// </remarks>
		public int GetDrawingElementsModus()
		{
			// The checks run in order, and the first match wins. Each result matches the flags
			// that SetDrawingElementsModus sets for the same index, so modes 0 to 3 round-trip.
			// drawDetailBox is only tested in the first check.
			if ( this.drawDetailBox == false && this.drawSuperElements == false)
			{
				//mode nur das Rechengebiet
				return 0;
			}
			else if ( this.drawSuperElements == true && this.drawFillElements == false)
			{
				//mode nur Rechengebiet und die Superelemente anzeigen
				return 1;
			}
			else if ( this.drawSchematicRepresentation == false)
			{
				//mode Rechengebiet + Modell ohne die Fühlelemente anzeigen
				return 2;
			}

			//mode Rechengebiet + Modell mit Fuellelementen anzeigen
			return 3;
		}//GetDrawingElementsModus

		/// <summary>
		/// Setzt die Modul-Bauteil-Einstellungen.
		/// </summary>
		/// <param name="m">ePsiThermModuleFrameMat.</param>
		/// <param name="t">ePsiThermModuleFrameTyp.</param>
		public void SetModuleFrameInfo( ePsiThermModuleFrameMat m, ePsiThermModuleFrameTyp t)
		{
			this.moduleFrameMat = m;
			this.moduleFrameTyp = t;
			// The frame correction is always recomputed from the new material and type, so any
			// value set earlier through ModuleFRSiCorr is overwritten.
			this.moduleFRSiCorr = GetModuleFRsiCorr();
			return;
		}//SetModuleFrameInfo

		/// <summary>
		/// Liefert die Standardkorrektur des Modulbauteils aus dem aktuellen
		/// Frame-Bauteiles.
		/// </summary>
		/// <returns>fRsiCorr aus dem aktuellen Bauteil.</returns>
		public double GetModuleFRsiCorr()
		{
			// Material and frame type combinations outside the table return 0.0. For example,
			// Metall with Laibung gives -3.0, while Holz_KST with Laibung gives -0.5.
			double corr = 0.0;
			switch ( this.moduleFrameMat)
			{
				case ePsiThermModuleFrameMat.Holz_KST:
				switch ( this.moduleFrameTyp)
				{
					case ePsiThermModuleFrameTyp.Bruestung:
						corr = -1.5;
						break;
					case ePsiThermModuleFrameTyp.Laibung:
						corr = -0.5;
						break;
					case ePsiThermModuleFrameTyp.Sturz:
						corr = -0.5;
						break;
					default:
						break;
				}
				break;
				case ePsiThermModuleFrameMat.Metall:
				switch ( this.moduleFrameTyp)
				{
					case ePsiThermModuleFrameTyp.Bruestung:
						corr = -0.5;
						break;
					case ePsiThermModuleFrameTyp.Laibung:
						corr = -3.0;
						break;
					case ePsiThermModuleFrameTyp.Sturz:
						corr = -3.0;
						break;
					default:
						break;
				}
				break;
				default:
				break;
			}

			return corr;
		} //GetModuleFRsiCorr

		/// <summary>
		/// Setet die drawDetailBox, drawSuperElements, drawSchematicRepresentation und drawFillElements.
		/// </summary>
		/// <param name="index">Index aus der ComboBox "cboDrawElements".</param>
		public void SetDrawingElementsModus( int index)
		{
			// Indices above 3 or below 0 behave like 0. Modes 0 and the default case leave
			// drawFillElements unchanged.
			switch ( index)
			{
				case 0:
				//mode nur das Rechengebiet
				this.drawDetailBox = false;
				this.drawSuperElements = false;
				this.drawSchematicRepresentation = false;
				return;

				case 1:
				//mode nur Rechengebiet und die Superelemente anzeigen
				this.drawDetailBox = true;
				this.drawSuperElements = true ;
				this.drawSchematicRepresentation = true ;
				this.drawFillElements = false;
				return;

				case 2:
				//mode Rechengebiet + Modell ohne die Fühlelemente anzeigen
				this.drawDetailBox = false;
				this.drawSuperElements = true;
				this.drawSchematicRepresentation = false ;
				this.drawFillElements = true;
				return;

				case 3:
				//mode Rechengebiet + Modell mit Fuellelementen anzeigen
				this.drawDetailBox = false;
				this.drawSuperElements = true;
				this.drawSchematicRepresentation = true ;
				this.drawFillElements = true;
				return;

				default:
				//mode nur das Rechengebiet 
				this.drawDetailBox = false;
				this.drawSuperElements = false;
				this.drawSchematicRepresentation = false;
				return;
			}

		}//SetDrawingElementsModus


		/// <summary>
		/// Hängt bei einem Psi-Typ "<![CDATA[ - Kältebrücke]]>" bzw. bei einem fRsi-Typ "<![CDATA[ - Ecke]]>" an 
		/// den übergebenen String an. 
		/// Falls der Originaltext bereits einen Berechnungstyp aufweist, wird dieser ersetzt.
		/// Falls das Element vom PsiTherm Modul kommt wird es nur umbenannt und zugewiesen
		/// </summary>
		/// <param name="m"><see cref="System.String">String</see> mit dem Typ 
		/// <c>"<![CDATA[ - Kältebrücke]]>" bzw. "<![CDATA[ - Ecke]]>"</c>
		/// </param>
		private string NameStringMerge( string m)
		{
			string str = "";
			try
			{
				// In module mode the incoming text is ignored and the name consists only of the
				// calculation type.
				if ( this.Modus == ePsiThermModus.psiTherm_Module)
				{
					str = GetCalcViewTypeName();
				}
				else
				{
					// i > 1 means a separator at position 0 or 1 counts as absent, so a new " - "
					// suffix is appended instead of replacing the old one.
					int i = m.IndexOf( " - ", 0, StringComparison.CurrentCultureIgnoreCase);
				
					if ( i > 1)
					{
						//Löschen des Moduscodes falls vorhanden
						str = m.Remove( i + 3);
						str += GetCalcViewTypeName();
						str += Properties.Resources.PsiDetailProperties_CalcViewTypeName_mm;
					}
					else
					{
						str = m + " - " + GetCalcViewTypeName()+ Properties.Resources.PsiDetailProperties_CalcViewTypeName_mm;
					}
				}
			}
			catch
			{
				// Any exception, for example a null input text, gives null. SetViewName treats
				// null as "keep the old name".
				return null;
			}
			return str;
		}//NameStringMerge

		/// <summary>
		/// Speichert den neuen Namen für jede Ansicht, die diesen anzeigen bzw. jedes Objekt,
		/// für die diese Properties verwendet wird 
		/// (DetailView.ViewName und PsiDetailObject.ObjectName).
		/// </summary>
		/// <param name="psiView">die aktuelle <c>DetailView</c> für die Sprache</param>
		public void SetViewName( IView psiView)
		{
			BView2D v = null;
			try
			{
				// Non-graphic views, view maps that are not ViewMap2D and foils that are not
				// BView2D are all skipped without a message.
				if ( !psiView.IsGraphicView)
				{
					//wenn die view nicht zum UI gehoert, dann nicht
					return;
				}

				ViewMap2D vm = psiView.ViewMap as ViewMap2D;
				if ( vm == null)
				{
					return;
				}				

				v = vm.ViewFoil as BView2D;
				if ( v == null)
				{
					return;
				}

				//Name der View aendern
				string Name = null;
				// The view name and the object name are merged independently, so a failure on one
				// still lets the other be renamed.
				if ( ( Name = this.NameStringMerge( psiView.ViewName)) != null)
				{
					psiView.ViewName = Name;
				}
				//Name auch vom Objekt in der View aendern
				if ( ( Name = this.NameStringMerge( v.ViewProps.ObjectName)) != null)
				{
					v.ViewProps.ObjectName = Name;
				}
			}
			catch
			{
			}
			return;
		}//SetViewName

		/// <summary>
		/// Hilfsfunktion für die Berechnung des Temperaurfaktors fRsi.
		/// </summary>
		/// <returns>tsi-Wert</returns>
		public double CalcFRsiValue()
		{
			double fRsi = 0.0;
			// With the auto flags the calculated values are used, otherwise the values typed in.
			// The two flags are independent, so a manual tsi can be combined with calculated Ti
			// and Te.
			double tsi = this.fRsiCalcTsi;
			if ( !this.fRsiAutoTsi)
			{
				tsi = this.fRsiTsi;
			}
			double te = this.fRsiCalcTe;
			double ti = this.fRsiCalcTi;
			if ( !this.FRsiAutoTiTe)
			{
				te = this.fRsiTe;
				ti = this.fRsiTi;				
			}
			double dt = ti - te;
			double dtsi = tsi - te;
			// A temperature difference of 1e-4 or less, including a negative one, gives 0 instead
			// of dividing. Example: Ti 20, Te -5 and tsi 12.6 give 17.6 / 25 = 0.704. The return
			// value is this factor, not tsi.
			if ( dt > 1e-4)
			{
				fRsi = dtsi / dt;
			}
			return fRsi;
		}//CalcFRsiValue

		/// <summary>
		/// Hilfsfunktion für die Ermittlung der mindestens zuerreichenden Oberflächentemperatur
		/// tsi.
		/// </summary>
		/// <returns>Mindestens zu erreichende Oberflächentemperatur</returns>
		public double CalcFRsiPermittedTsi()
		{
			double te = this.fRsiCalcTe;
			double ti = this.fRsiCalcTi;
			if ( !this.FRsiAutoTiTe)
			{
				te = this.fRsiTe;
				ti = this.fRsiTi;
			}
			// This solves the factor formula for tsi at the minimum factor. With 0.70, Ti 20 and
			// Te -5 the result is 0.70 * 25 - 5 = 12.5. With the initial calculated values (Ti 0,
			// Te 5) it is 1.5, because the difference is negative.
			return this.fRsiMinValue * ( ti - te) + te;
		}//CalcFRsiPerimittedTsi

		/// <summary>
		/// Ermittelt die Werte der Isotherme für Ausdruck
		/// </summary>
		/// <returns>Wert der Isotherme</returns>
		public float[] GetFreeIsothermesTemperatures()
		{
			try
			{				
				// The first pass counts the enabled isotherms so the result array has exactly that
				// size.
				int cnt = 0;				
				foreach (bool b in this.drawFreeIsoWith)
				{
					if (true == b)
					{
						cnt += 1;
					}
				}
				// No enabled isotherm gives null, not an empty array. Callers must handle null.
				if (0 >= cnt)
				{
					return null;
				}
				
				float[] ret = new float[cnt];

				cnt = 0;				
				// The result keeps the order of the array. With both entries enabled and the
				// defaults it is [12.6f, 0f].
				for (int i = 0; i < drawFreeIsoWith.Length; i++)
				{
					if ( drawFreeIsoWith[i] == true)
					{
						ret[cnt] = (float)drawFreeIsoTemp[i];
						cnt += 1;
					}
				}

				return ret;
			}
			catch
			{
				// Any exception, for example a temperature array shorter than the flag array, also
				// gives null.
				return null;
			}
			
		}//GetFreeIsothermesTemperatures

		/// <summary>
		/// Liefert einen programmweiten eindeutigen Namen des zuletzt ausgeführten
		/// Modus für diese Zeichnung.
		/// </summary>
		public string GetCalcViewTypeName()
		{
			string name = "";
			if ( this.Modus == ePsiThermModus.psiTherm_Module)
			{
				switch ( this.ModuleCalcType)
				{
					case ePsiThermModuleCalcType.reference:
						name = ResourceHelper.GetString( "Msg.CalcType.Ref");
						break;
					case ePsiThermModuleCalcType.real_geometry:
						name = ResourceHelper.GetString( "Msg.CalcType.Table");
						break;
					// In module mode, every calculation type other than reference and real
					// geometry uses the same resource key as the psi calculation.
					default:
						//Kältebrücke
						name = ResourceHelper.GetString( "Rep.ValErgnNom.1");
						break;
				}
			}
			else
			{
				switch( this.calcType)
				{						
					case ePsiThermTypeOfCalculation.psiValue:
					{
						name = ResourceHelper.GetString( "Rep.ValErgnNom.1");
						break;
					}
					case ePsiThermTypeOfCalculation.fValue:
					{
						name = ResourceHelper.GetString( "Rep.ValErgnNom.3");
						break;
					}
					case ePsiThermTypeOfCalculation.psiValueWallSole:
					{
						name = ResourceHelper.GetString( "Rep.ValErgnNom.4");
						break;
					}
					// Calculation types without a case give an empty name. NameStringMerge then
					// appends only the separator and the unit text.
					default:
						break;
				}//switch
			}//else			
			return name;
		}//GetCalcViewTypeName

		/// <summary>
		/// Liefert den Skalierungsfaktor für die Darstellung.
		/// </summary>
		/// <returns>Skalierungsfaktor</returns>
		public double GetElementScale()
		{
			// Scale values other than toNine and toEight give 1.0.
			double eScale = 1.0;
			switch( this.DrawElementScale)
			{
				case eDrawElementScale.toNine:
					eScale = 0.9;
					break;
				case eDrawElementScale.toEight:
					eScale = 0.8;
					break;
				default:
					break;
			}
			return eScale;
		}//GetElementScale

		/// <summary>
		/// Ermittelt die Pictureinformationen
		/// </summary>
		/// <returns>pictures-Informationen</returns>
		public List<PictureSettingProperties> GetPictureSettingProperties()
		{
			List<PictureSettingProperties> pictures = new List<PictureSettingProperties>();
			// The list is new, but it holds the live instances in a fixed order: hatched,
			// gradient, boundary, isotherm, heat flow. Changes through it reach these properties.
			pictures.AddRange( new PictureSettingProperties[]{ this.pictureHatched, this.pictureGradient,
				this.pictureBoundary, this.pictureIsotherm, this.pictureHeatFlow});
			return pictures;
		}//GetPictureSettingProperties

		#region Deserialisation

		/// <summary>
		/// Überschriebenen um eigene Referenzabhängigkeiten wiederherzustellen.
		/// </summary>
		/// <remarks>
		/// Diese Routine wird aufgerufen, bevor das Projekt komplett geladen wird.
		/// </remarks>
		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();
			
			//Überprüfung der Elementverweise
			if ( this.roomMatrix != null)
			{
				//alle Modle intialisieren
				foreach ( L2DRoomData r in this.roomMatrix.RoomList)
				{
					// Each stored FEM plot has its element parent links restored after loading.
					// Rooms without a plot are skipped.
					if ( r.FemPlot != null)
					{
						r.FemPlot.ElementsSetParent();
					}
				}
			}
			return;
		} //OnDeserializationFinished

		#endregion Deserialisation

		#endregion Data Methods
	}//PsiDetailProperties
}//Brivelin.PlugIns.PsiTherm.Elements
