/*
 * Holds the settings of one 3D thermal detail: drawing switches, isotherm options, finite-element
 * calculation limits, print layout, and the U-value and psi-value tables. Values move along four
 * paths. Binary serialization has GetObjectData write named keys and the protected constructor
 * read them back in version-gated groups, each caught on its own. Copying has Clone and
 * CopyValuesTo both end in CopyProperties. ReadDefaults and WriteDefaults exchange a subset of
 * drawing keys with a configuration category, and AddDialogPages raises the dialog page events.
 * Key strings must match exactly between writer and reader, because a mismatch is swallowed and
 * leaves the field at its default.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;

using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyNcStruct;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PlugIns.PsiTherm3D.ChiValue;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue;
using NineRays.Obfuscator;

using Color = System.Drawing.Color;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
    #region PsiDetail3DProperties Class

    /// <summary>
    /// Property set for a detail element, built on AECProperties with the PsiDetail3DElement type
    /// passed to the base. It also answers dialog page requests and the reading and writing of
    /// configuration defaults.
    /// </summary>
    [Serializable]
    public class PsiDetail3DProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
    {
        #region private Variables

        #region Inputdaten

        #region Drawing

        /// <summary>
        /// genePosNum, genePosName1 and geneLength are read as one group on load. If any of the
        /// three fails, all three are reset to "1", "" and 10.0, not to the field defaults shown
        /// here.
        /// </summary>
        [NotObfuscate]
        string genePosNum = "";
        string genePosName1 = "";
        /// <summary>
        /// The same field is also exposed as ValuePsiLenght, so writes through either property are
        /// seen by both.
        /// </summary>
        double geneLength;
        string remarkText1 = "";
        string remarkText2 = "";
        string remarkText3 = "";
        string remarkText4 = "";
        /// <summary>
        /// size and niveau are the only values read outside any version check or try block, so a
        /// stream lacking either key makes the whole load fail.
        /// </summary>
        double size = 3.0;
        double niveau = 3.0;
        /// <summary>
        /// Changed through SetDrawingElementsModus. It is not among the serialized keys, so a
        /// loaded instance starts at replacementRepresentation, while CopyProperties does carry it
        /// to copies.
        /// </summary>
        eDrawingElementRepresentationMode repMode = eDrawingElementRepresentationMode.replacementRepresentation;
        /// <summary>
        /// Starts at the enum's zero value. GetElementScale turns it into a text scale factor.
        /// </summary>
        eDrawElementScale drawElementScale;
        bool drawMacroElements;
        /// <summary>
        /// Has no serialization or configuration key. Only CopyProperties carries this value to
        /// another instance.
        /// </summary>
        bool drawMacroElementSolids;
        bool drawMacroBoundElements;
        bool drawBoundarysOfMacLocal;
        bool drawBoundary = true;
        bool drawDetailBox = true;
        bool drawEleNum = true;
        bool drawFEMElements = true;
        bool drawFillColor = true;
        bool drawHeatFlow = true;
        bool drawMatNum = true;
        bool drawSuperElements = true;
        bool drawSchematicRepresentation = true;
        bool drawFillElements = true;
        /// <summary>
        /// Exposed as DrawUValueAreaElements. It is stored under the key
        /// "drawUValueSectionElements".
        /// </summary>
        bool drawUValueSectionElements = true;
        /// <summary>
        /// No range check is made here; whatever a caller or the stream supplies is kept.
        /// </summary>
        double drawFillTransparentFactor = 1.0;
        bool drawLabels = true;
        bool drawPrintBox = true;
        bool drawHoleElements = true;
        bool drawCollisionSolids = true;
        bool drawSectionViewSymbols = true;

        /// <summary>
        /// Starts false, unlike most of the other drawing switches, which default to true.
        /// </summary>
        bool drawIsoWithLettering = false;
        
        /// <summary>
        /// Read in the version 2 drawing group; configuration defaults can override it too.
        /// </summary>
        bool drawIsotherms = true;
        /// <summary>
        /// Only set from the stream and the property. It has no configuration default key.
        /// </summary>
        double drawIsoStepDistance = 2.5;
        bool drawIsoColored = true;
        double drawIsoLetteringHeight = 0.05;

        double drawFreeIsoLineWidth = 0.35;
        /// <summary>
        /// The three free-isotherm arrays are parallel: entry 0 and entry 1 each describe one free
        /// isotherm by its enabled flag, temperature and color. A new bool array is all false, so
        /// both start disabled and GetFreeIsothermesTemperatures returns null until one is switched
        /// on.
        /// </summary>
        bool[] drawFreeIsoWith = new bool[2];
        /// <summary>
        /// Default temperatures for the two free isotherms, matched by index to drawFreeIsoWith and
        /// drawFreeIsoColor.
        /// </summary>
        double[] drawFreeIsoTemp = new double[2] { 12.6, 0.0 };
        Color[] drawFreeIsoColor = new Color[2] { Color.Red, Color.Blue };

        #endregion
        #region IsoValues

        #endregion
        #region Calc

        /// <summary>
        /// The calc flags below are read in the version 2 calc group. A missing key there leaves
        /// the later ones in that group at these defaults.
        /// </summary>
        bool calcCheckConvergence = true;
        bool calcAdaptiveTopologyOptimization = true;
        /// <summary>
        /// Read in its own try block, so a missing key only affects this flag.
        /// </summary>
        bool calcSewElements;
        /// <summary>
        /// Although it is a calc setting, it is read at the end of the print group on load. Any
        /// print key that fails before it leaves it false.
        /// </summary>
        bool calcWithMultiTemp;

        // Modeltyp L|Lambda Psi oder X|Uebertragungs Koeffizienten         
        ePsiTherm3DTypeOfCalculation calcType = ePsiTherm3DTypeOfCalculation.fValue;

        // Berechnungsart : True Normale Finite Elemente Berechnung wie bisher;
        // False Isotropen Rechnung bei Koeffizienten-Waermeuebergang
        bool calcWithFemCalculation = true;
        // Grenzwert für Konvergenz Kalkulation [W/mC]
        double calcLimitConvergence = 1.0;
        /// <summary>
        /// Read together with calcCheckConvergence and calcLimitConvergence in the same group.
        /// </summary>
        bool calcWithAutoRefine = true;
        // Berechnungsprotoklll
        BaseList<string> calcProtocolStrings = new BaseList<string>();
        /// <summary>
        /// Upper bound handed on by the property; this class does not check the range.
        /// </summary>
        int calcMaxCntRefinesPerElement = 4;

        /// <summary>
        /// Also used as the fallback when the stream has no "calcMaxFiniteElementSize" entry, so
        /// old and new data agree on 0.05.
        /// </summary>
        double calcMaxFiniteElementSize = 0.05;
        /// <summary>
        /// Stored under "calcWithVariableFiniteElementSize", not under the field name.
        /// </summary>
        bool calcWithVariableElementSize = true;
        /// <summary>
        /// Stored under "calcMaxFiniteElementSizeOnBorder", spelled without the extra "i" of the
        /// field name.
        /// </summary>
        double calcMaxiFiniteElementSizeOnBorder = 3.0;
        /// <summary>
        /// Read in the same group as the two fields above. A failure there leaves all three at
        /// these defaults.
        /// </summary>
        double calcIndicatorVariableElementSize = 64.0;
        /// <summary>
        /// New instances default to true, but data that lacks the "calcQuadraticFiniteElements" key
        /// loads as false.
        /// </summary>
        bool calcWith8NodeElements = true;
        
        #endregion
        #region Printing

        /// <summary>
        /// The print fields are read as one version 2 group. A missing key leaves the remaining
        /// print fields, and calcWithMultiTemp, at their defaults.
        /// </summary>
        bool printDependedFromScale;
        /// <summary>
        /// Written and read under the key "printBorderTop".
        /// </summary>
        double printBorderTop = 0.15;
        /// <summary>
        /// Width and height both default to 1024 and are only stored, not checked, here.
        /// </summary>
        int printPixelWidth1 = 1024;
        int printPixelHeight1 = 1024;
        /// <summary>
        /// Serialized with the other print switches; not part of the configuration defaults.
        /// </summary>
        bool printWithDataSheet = true;
        bool printWithInputData = true;
        bool printWithCalcProtocol = true;
        
        // start nr für seiten zaehler - default = 0
        int printStartNumber;
        // optionaler Einheiten-Text beim Druck seitlich in den SeitenRand
        string printPageUnitText = "";
        #endregion
        #region ChiParameters

        // Methode zu Permluw Berechnung
        bool chiWithCalculation;
        // Uebertragungskoeffizienten
        private UValueTable uValueTable = new UValueTable();
        // Aussenluftbeziehungen
        private UValueList chiUValueList = new UValueList();
        // Temperaturbezuege
        private PsiValueList chiPsiValueList = new PsiValueList();

        #endregion
        #endregion
        #endregion
        #region Public Properties
        #region Inputdaten

        #region Drawing

        /// <summary>
        /// Plain accessor over genePosNum. The value takes part in serialization and copying, but
        /// not in configuration defaults.
        /// </summary>
        public string GenePosNum
        {
            get { return genePosNum; }
            set { genePosNum = value; }
        }
        public string GenePosName1
        {
            get { return genePosName1; }
            set { genePosName1 = value; }
        }
        public double GeneLength
        {
            get { return geneLength; }
            set { geneLength = value; }
        }
        public string RemarkText1
        {
            get { return remarkText1; }
            set { remarkText1 = value; }
        }
        public string RemarkText2
        {
            get { return remarkText2; }
            set { remarkText2 = value; }
        }
        public string RemarkText3
        {
            get { return remarkText3; }
            set { remarkText3 = value; }
        }
        public string RemarkText4
        {
            get { return remarkText4; }
            set { remarkText4 = value; }
        }
        /// <summary>
        /// Plain accessor for size. No range check is made, and the value is stored under the key
        /// "size".
        /// </summary>
        public double Size
        {
            get { return size; }
            set { size = value; }
        }
        public double Niveau
        {
            get { return niveau; }
            set { niveau = value; }
        }
        /// <summary>
        /// Direct setter for the representation mode. SetDrawingElementsModus offers a
        /// range-checked alternative from an integer index.
        /// </summary>
        public eDrawingElementRepresentationMode RepMode
        {
            get { return repMode; }
            set { repMode = value; }
        }
        /// <summary>
        /// The value read by GetElementScale when it picks the text scale factor.
        /// </summary>
        public eDrawElementScale DrawElementScale
        {
            get { return drawElementScale; }
            set { drawElementScale = value; }
        }
        public bool DrawBoundary
        {
            get { return drawBoundary; }
            set { drawBoundary = value; }
        }
        public bool DrawDetailBox
        {
            get { return drawDetailBox; }
            set { drawDetailBox = value; }
        }
        public bool DrawEleNum
        {
            get { return drawEleNum; }
            set { drawEleNum = value; }
        }
        public bool DrawFEMElements
        {
            get { return drawFEMElements; }
            set { drawFEMElements = value; }
        }
        public bool DrawFillColor
        {
            get { return drawFillColor; }
            set { drawFillColor = value; }
        }
        public bool DrawHeatFlow
        {
            get { return drawHeatFlow; }
            set { drawHeatFlow = value; }
        }
        public bool DrawMatNum
        {
            get { return drawMatNum; }
            set { drawMatNum = value; }
        }
        public bool DrawSuperElements
        {
            get { return drawSuperElements; }
            set { drawSuperElements = value; }
        }
        public bool DrawSchematicRepresentation
        {
            get { return drawSchematicRepresentation; }
            set { drawSchematicRepresentation = value; }
        }
        public bool DrawFillElements
        {
            get { return drawFillElements; }
            set { drawFillElements = value; }
        }
        /// <summary>
        /// Serialized under "drawMacroElements" and also read from and written to the configuration
        /// defaults.
        /// </summary>
        public bool DrawMacroElements
        {
            get { return drawMacroElements; }
            set { drawMacroElements = value; }
        }
        public bool DrawMacroElementSolids
        {
            get { return drawMacroElementSolids; }
            set { drawMacroElementSolids = value; }
        }
        public bool DrawMacroBoundElements
        {
            get { return drawMacroBoundElements; }
            set { drawMacroBoundElements = value; }
        }
        public bool DrawBoundarysOfMacLocal
        {
            get { return drawBoundarysOfMacLocal; }
            set { drawBoundarysOfMacLocal = value; }
        }
        /// <summary>
        /// Backed by drawUValueSectionElements. The serialized key uses the "Section" name.
        /// </summary>
        public bool DrawUValueAreaElements
        {
            get { return drawUValueSectionElements; }
            set { drawUValueSectionElements = value; }
        }
        /// <summary>
        /// Copied in CopyProperties straight from the backing field of the source.
        /// </summary>
        public double DrawFillTransparentFactor
        {
            get { return drawFillTransparentFactor; }
            set { drawFillTransparentFactor = value; }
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
        public bool DrawHoleElements
        {
            get { return drawHoleElements; }
            set { drawHoleElements = value; }
        }
        public bool DrawCollisionSolids
        {
            get { return drawCollisionSolids; }
            set { drawCollisionSolids = value; }
        }
        public bool DrawSectionViewSymbols
        {
            get { return drawSectionViewSymbols; }
            set { drawSectionViewSymbols = value; }
        }
        /// <summary>
        /// Serialized and part of configuration defaults under "drawIsotherms".
        /// </summary>
        public bool DrawIsotherms
        {
            get { return drawIsotherms; }
            set { drawIsotherms = value; }
        }
        public double DrawIsoStepDistance
        {
            get { return drawIsoStepDistance; }
            set { drawIsoStepDistance = value; }
        }
        public bool DrawIsoColored
        {
            get { return drawIsoColored; }
            set { drawIsoColored = value; }
        }
        /// <summary>
        /// Read from the stream only when DataVersion is at least 5; older data keeps the false
        /// default.
        /// </summary>
        public bool DrawIsoWithLettering
        {
            get { return drawIsoWithLettering; }
            set { drawIsoWithLettering = value; }
        }
        public double DrawIsoLetteringHeight
        {
            get { return drawIsoLetteringHeight; }
            set { drawIsoLetteringHeight = value; }
        }
        /// <summary>
        /// Stored under "drawFreeIsotherms.'LineWidth" in both the stream and the configuration
        /// category.
        /// </summary>
        public double DrawFreeIsoLineWidth
        {
            get { return drawFreeIsoLineWidth; }
            set { drawFreeIsoLineWidth = value; }
        }
        /// <summary>
        /// Returns the live array, not a copy, and has no setter, so callers switch isotherms on or
        /// off by assigning its elements.
        /// </summary>
        public bool[] DrawFreeIsoWith
        {
            get { return drawFreeIsoWith; }
        }
        /// <summary>
        /// Live array of the two free-isotherm temperatures. Change elements in place and keep them
        /// index-aligned with DrawFreeIsoWith.
        /// </summary>
        public double[] DrawFreeIsoTemp
        {
            get { return drawFreeIsoTemp; }
        }
        /// <summary>
        /// Live array of the two free-isotherm colors, indexed the same way as the temperature
        /// array.
        /// </summary>
        public Color[] DrawFreeIsoColor
        {
            get { return drawFreeIsoColor; }
        }

        #endregion

        #region Calc

        /// <summary>
        /// Read alone in its own try block on load, so its absence does not disturb other calc
        /// fields.
        /// </summary>
        public bool CalcSewElements
        {
            get { return calcSewElements; }
            set { calcSewElements = value; }
        }

        public bool CalcCheckConvergence
        {
            get { return calcCheckConvergence; }
            set { calcCheckConvergence = value; }
        }
        public bool CalcAdaptiveTopologyOptimization
        {
            get { return calcAdaptiveTopologyOptimization; }
            set { calcAdaptiveTopologyOptimization = value; }
        }
        /// <summary>
        /// Decides which resource text GetCalcViewTypeName returns, and so how SetViewName renames
        /// views.
        /// </summary>
        public ePsiTherm3DTypeOfCalculation CalcType
        {
            get { return calcType; }
            set { calcType = value; }
        }
        public bool CalcWithFemCalculation
        {
            get { return calcWithFemCalculation; }
            set { calcWithFemCalculation = value; }
        }
        public double CalcLimitConvergence
        {
            get { return calcLimitConvergence; }
            set { calcLimitConvergence = value; }
        }
        public bool CalcWithAutoRefine
        {
            get { return calcWithAutoRefine; }
            set { calcWithAutoRefine = value; }
        }
        public bool CalcWithMultiTemp
        {
            get { return calcWithMultiTemp; }
            set { calcWithMultiTemp = value; }
        }
        /// <summary>
        /// Returns the current list instance with no setter. The reading constructor assigns a new
        /// instance, while CopyProperties clears and refills the existing one.
        /// </summary>
        public BaseList<string> CalcProtocolStrings
        {
            get { return calcProtocolStrings; }
        }




        /// <summary>
        /// Second name for geneLength, the same field behind GeneLength.
        /// </summary>
        public double ValuePsiLenght
        {
            get { return geneLength; }
            set { geneLength = value; }
        }

        
        /// <summary>
        /// Read in the version 2 calc group after calcProtocolStrings, so a failing protocol entry
        /// leaves this at 4.
        /// </summary>
        public int CalcMaxCntRefinesPerElement 
        {
            get { return calcMaxCntRefinesPerElement; }
            set { calcMaxCntRefinesPerElement = value; }
        }
        public double CalcMaxFiniteElementSize
        {
            get { return calcMaxFiniteElementSize; }
            set { calcMaxFiniteElementSize = value; }
        }
        public bool CalcWithVariableElementSize
        {
            get { return calcWithVariableElementSize; }
            set { calcWithVariableElementSize = value; }
        }
        public double CalcMaxiFiniteElementSizeOnBorder
        {
            get { return calcMaxiFiniteElementSizeOnBorder; }
            set { calcMaxiFiniteElementSizeOnBorder = value; }
        }
        public double CalcIndicatorVariableElementSize
        {
            get { return calcIndicatorVariableElementSize; }
            set { calcIndicatorVariableElementSize = value; }
        }
        /// <summary>
        /// Serialized as "calcQuadraticFiniteElements"; see the load fallback to false.
        /// </summary>
        public bool CalcWith8NodeElements
        {
            get { return calcWith8NodeElements; }
            set { calcWith8NodeElements = value; }
        }

        #endregion
        #region Printing

        public double PrintBorderTop
        {
            get { return printBorderTop; }
            set { printBorderTop = value; }
        }
        /// <summary>
        /// Stored in the print group under "printDependedFromScale".
        /// </summary>
        public bool PrintDependedFromScale
        {
            get { return printDependedFromScale; }
            set { printDependedFromScale = value; }
        }
        public int PrintPixelWidth1
        {
            get { return printPixelWidth1; }
            set { printPixelWidth1 = value; }
        }
        public int PrintPixelHeight1
        {
            get { return printPixelHeight1; }
            set { printPixelHeight1 = value; }
        }
        /// <summary>
        /// The three print switches below are stored side by side and read in the same group.
        /// </summary>
        public bool PrintWithDataSheet
        {
            get { return printWithDataSheet; }
            set { printWithDataSheet = value; }
        }
        public bool PrintWithInputData
        {
            get { return printWithInputData; }
            set { printWithInputData = value; }
        }
        public bool PrintWithCalcProtocol
        {
            get { return printWithCalcProtocol; }
            set { printWithCalcProtocol = value; }
        }

        // start nr für seiten zaehler - default = 0
        public int PrintStartNumber
        {
            get { return printStartNumber; }
            set { printStartNumber = value; }
        }
        // optionaler Einheiten-Text beim Druck seitlich in den SeitenRand
        public string PrintPageUnitText
        {
            get { return printPageUnitText; }
            set { printPageUnitText = value; }
        }

        #endregion
        #region ChiParameter

        // Methode zu Psi/Luw Berechnung
        public bool ChiWithCalculation
        {
            // Read only when DataVersion is at least 5, in the same group as the value tables.
            get { return chiWithCalculation; }
            set { chiWithCalculation = value; }
        }
        
        // Uebertragungskoeffizienten
        internal UValueTable UValueTable
        {
            // Internal and settable, unlike the two chi lists, which can only be read. The reading
            // constructor replaces the instance, while copying fills the existing one.
            get { return uValueTable; }
            set { uValueTable = value; }
        }
        // Aussenluftbeziehungen
        public UValueList ChiUValueList
        {
            // Exposes the instance held by this object; CopyProperties updates it through
            // CopyValuesFrom.
            get { return chiUValueList; }
        }
        // Temperaturbezuege
        public PsiValueList ChiPsiValueList
        {
            // Like ChiUValueList, a read-only reference to a list that copying updates in place.
            get { return chiPsiValueList; }
        }

        #endregion
        #endregion
        #endregion
        #region Constructor
        
        /// <summary>
        /// Default construction. Any exception from CreateDefaultMaterials is logged as fatal with
        /// its stack trace and swallowed, so the object still exists, possibly without materials.
        /// ReadDefaults creates them later if the collection is empty.
        /// </summary>
        public PsiDetail3DProperties() : base(typeof(PsiDetail3DElement),0)
        {
            try
            {
                this.CreateDefaultMaterials();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Fatal);
            }
        }
        /// <summary>
        /// Used by Clone. The base part is built from source first, then CopyValuesFrom takes over
        /// the remaining values.
        /// </summary>
        public PsiDetail3DProperties(PsiDetail3DProperties source)
            : base(source)
        {
            CopyValuesFrom(source);
        }
        /// <summary>
        /// Serialization constructor. Fields not found in the stream keep their initializer values,
        /// except where a catch block assigns an explicit fallback.
        /// </summary>
        protected PsiDetail3DProperties(SerializationInfo info, StreamingContext context) : base(info, context)
        {

            // Read without a try block. A missing "size" or "niveau" key throws out of the
            // constructor.
            this.size = (double)info.GetValue("size", typeof(double));
            this.niveau = (double)info.GetValue("niveau", typeof(double));
            
            // Each try block below is one group. An exception stops the rest of that group only,
            // so earlier assignments in it stay. For example, if "drawEleNum" is missing,
            // drawBoundary and drawDetailBox keep their stream values, while drawFEMElements
            // through drawBoundarysOfMacLocal stay at their defaults.
            if (DataVersion >= 2)
            {
                try
                {
                    // All three are in one try, so the catch resets them together even if only the
                    // last read failed.
                    this.genePosNum = (string)info.GetValue("genePosNum", typeof(string));
                    this.genePosName1 = (string)info.GetValue("genePosName1", typeof(string));
                    this.geneLength = (double)info.GetValue("geneLength", typeof(double));
                }
                catch
                {
                    this.genePosNum = "1";
                    this.genePosName1 = "";
                    this.geneLength = 10.0;
                }

                try
                {
                    // A failure here leaves the remaining remark fields as empty strings, without
                    // any other fallback.
                    remarkText1 = (string)info.GetValue("remarkText1", typeof(string));
                    remarkText2 = (string)info.GetValue("remarkText2", typeof(string));
                    remarkText3 = (string)info.GetValue("remarkText3", typeof(string));
                    remarkText4 = (string)info.GetValue("remarkText4", typeof(string));
                }
                catch
                {
                }

                try
                {
                    // The first entries go through property setters and the later ones through
                    // fields. The setters are plain assignments, so the effect is the same.
                    this.DrawBoundary = (bool)info.GetValue("drawBoundary", typeof(bool));
                    this.DrawDetailBox = (bool)info.GetValue("drawDetailBox", typeof(bool));
                    this.DrawEleNum = (bool)info.GetValue("drawEleNum", typeof(bool));
                    this.DrawFEMElements = (bool)info.GetValue("drawFEMElements", typeof(bool));
                    this.DrawFillColor = (bool)info.GetValue("drawFillColor", typeof(bool));
                    this.DrawHeatFlow = (bool)info.GetValue("drawHeatFlow", typeof(bool));
                    this.DrawIsotherms = (bool)info.GetValue("drawIsotherms", typeof(bool));
                    this.DrawMatNum = (bool)info.GetValue("drawMatNum", typeof(bool));
                    this.DrawSuperElements = (bool)info.GetValue("drawSuperElements", typeof(bool));
                    this.DrawSchematicRepresentation = (bool)info.GetValue("drawSchematicRepresentation", typeof(bool));
                    // The enum is read with its own type; a stored value of another type breaks
                    // the rest of this group.
                    this.DrawElementScale = (eDrawElementScale)info.GetValue("drawElementScale", typeof(eDrawElementScale));
                    this.DrawFillElements = (bool)info.GetValue("drawFillElements", typeof(bool));
                    this.DrawMacroElements = (bool)info.GetValue("drawMacroElements", typeof(bool));
                    this.drawUValueSectionElements = (bool)info.GetValue("drawUValueSectionElements", typeof(bool));
                    this.drawIsoStepDistance = (double)info.GetValue("drawIsoStepDistance", typeof(double));
                    this.drawFillTransparentFactor = (double)info.GetValue("drawFillTransparentFactor", typeof(double));
                    this.drawLabels = (bool)info.GetValue("drawLabels", typeof(bool));
                    this.drawPrintBox = (bool)info.GetValue("drawPrintBox", typeof(bool));
                    this.drawHoleElements = (bool)info.GetValue("drawHoleElements", typeof(bool));
                    this.drawMacroBoundElements = (bool)info.GetValue("drawMacroBoundElements", typeof(bool));
                    this.drawBoundarysOfMacLocal = (bool)info.GetValue("drawBoundarysOfMacLocal", typeof(bool));
                }
                catch
                {
                }
                #region Calc

                try
                {
                    calcCheckConvergence = (bool)info.GetValue("calcCheckConvergence", typeof(bool));
                    calcAdaptiveTopologyOptimization = (bool)info.GetValue("calcAdaptiveTopologyOptimization", typeof(bool));
                    calcLimitConvergence = (double)info.GetValue("calcLimitConvergence", typeof(double));
                    calcWithAutoRefine = (bool)info.GetValue("calcWithAutoRefine", typeof(bool));
                    calcType = (ePsiTherm3DTypeOfCalculation)info.GetValue("calcType", typeof(ePsiTherm3DTypeOfCalculation));
                    calcWithFemCalculation = (bool)info.GetValue("calcWithFemCalculation", typeof(bool));
                    // Replaces the list instance with the one from the stream, so earlier
                    // references to the old list no longer see changes.
                    calcProtocolStrings = (BaseList<string>)info.GetValue("calcProtocolStrings", typeof(BaseList<string>));
                    calcMaxCntRefinesPerElement = (int)info.GetValue("calcMaxCntRefinesPerElement", typeof(int));
                }
                catch
                {
                }
                // Has its own try block so that a missing size key can fall back to 0.05 without
                // touching the calc group above.
                try
                {
                    this.calcMaxFiniteElementSize = (double)info.GetValue("calcMaxFiniteElementSize", typeof(double));
                }
                catch
                {
                    // Goes through the property setter, which writes the same field.
                    this.CalcMaxFiniteElementSize = 0.05;
                }
                try
                {
                    this.calcSewElements = (bool)info.GetValue("calcSewElements", typeof(bool));
                }
                catch
                {
                }
                // The reader keys must stay exactly as GetObjectData writes them:
                // "calcWithVariableFiniteElementSize" and "calcMaxFiniteElementSizeOnBorder"
                // differ from the field names.
                try
                {
                    calcWithVariableElementSize = (bool)info.GetValue("calcWithVariableFiniteElementSize", typeof(bool)); //V7
                    calcMaxiFiniteElementSizeOnBorder = (double)info.GetValue("calcMaxFiniteElementSizeOnBorder", typeof(double));
                    calcIndicatorVariableElementSize = (double)info.GetValue("calcIndicatorVariableElementSize", typeof(double));
                }
                catch
                {
                }
                try
                {
                    // The key is "calcQuadraticFiniteElements". When it is absent, the catch sets
                    // false instead of the field default of true.
                    calcWith8NodeElements = (bool)info.GetValue("calcQuadraticFiniteElements", typeof(bool));
                }
                catch
                {
                    calcWith8NodeElements = false;
                }
                // calcWithMultiTemp is read last in this print group, so it only loads when every
                // print key before it is present.
                try
                {
                    printBorderTop = (double)info.GetValue("printBorderTop", typeof(double));
                    printDependedFromScale = (bool)info.GetValue("printDependedFromScale", typeof(bool));
                    printPixelWidth1 = (int)info.GetValue("printPixelWidth1", typeof(int));
                    printPixelHeight1 = (int)info.GetValue("printPixelHeight1", typeof(int));
                    printWithDataSheet = (bool)info.GetValue("printWithDataSheet", typeof(bool));
                    printWithInputData = (bool)info.GetValue("printWithInputData", typeof(bool));
                    printWithCalcProtocol = (bool)info.GetValue("printWithCalcProtocol", typeof(bool));
                    // The key is spelled "printStartNummer" on both the writing and the reading
                    // side.
                    printStartNumber = (int)info.GetValue("printStartNummer", typeof(int));
                    printPageUnitText = (string)info.GetValue("printPageUnitText", typeof(string));
                    calcWithMultiTemp = (bool)info.GetValue("calcWithMultiTemp", typeof(bool));
                    
                    
                }
                catch
                {
                }
                #endregion
            }
            // Version 4 adds the collision switch, stored as "drawCollisions".
            if (DataVersion >= 4)
            {
                try
                {
                    drawCollisionSolids = (bool)info.GetValue("drawCollisions", typeof(bool));
                }
                catch
                {
                }
            }
            // From version 5, the free-isotherm arrays are replaced by the arrays in the stream,
            // whose length comes from the stream. CopyProperties, ReadDefaults and WriteDefaults
            // all index these arrays assuming two entries.
            if (DataVersion >= 5)
            {
                try
                {
                    this.drawIsoColored = (bool)info.GetValue("drawIsoColored", typeof(bool));
                    this.drawIsoWithLettering = (bool)info.GetValue("drawIsoWithLettering", typeof(bool));
                    this.drawIsoLetteringHeight = (double)info.GetValue("drawIsoLetteringHeight", typeof(double));
                    // The "drawFreeIsotherms.'…" key names are shared with GetObjectData and must
                    // be changed together with it.
                    this.drawFreeIsoLineWidth = (double)info.GetValue("drawFreeIsotherms.'LineWidth", typeof(double));
                    this.drawFreeIsoWith = (bool[])info.GetValue("drawFreeIsotherms.'none", typeof(bool[]));
                    this.drawFreeIsoTemp = (double[])info.GetValue("drawFreeIsotherms.'temp", typeof(double[]));
                    this.drawFreeIsoColor = (Color[])info.GetValue("drawFreeIsotherms.'color", typeof(Color[]));
                }
                catch
                {
                }
                try
                {
                    // The table and both chi lists are replaced by the instances in the stream. A
                    // failure leaves the later ones as the empty instances created by the field
                    // initializers.
                    this.uValueTable = (Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue.UValueTable)info.GetValue("uValueTable", typeof(Brivelin.PlugIns.PsiTherm3D.Elements3D.UValue.UValueTable));
                    this.chiWithCalculation = (bool)info.GetValue("chiWithCalculation", typeof(bool));
                    this.chiUValueList = (Brivelin.PlugIns.PsiTherm3D.ChiValue.UValueList)info.GetValue("chiUValueList", typeof(Brivelin.PlugIns.PsiTherm3D.ChiValue.UValueList));
                    this.chiPsiValueList = (Brivelin.PlugIns.PsiTherm3D.ChiValue.PsiValueList)info.GetValue("chiPsiValueList", typeof(Brivelin.PlugIns.PsiTherm3D.ChiValue.PsiValueList));
                }
                catch
                {
                }
                try
                {
                    // Read in its own block, so its absence does not undo the value tables above.
                    drawSectionViewSymbols = (bool)info.GetValue("drawSectionViewSymbols", typeof(bool));
                }
                catch
                {
                }
            }
        }
        #endregion
        #region Serializing
        
        /// <summary>
        /// Writes every serialized field under a fixed key. The reading constructor looks up these
        /// same keys, so renaming one here without renaming it there makes old and new data load
        /// with defaults.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Set before the base call. The reading constructor compares DataVersion against 2, 4
            // and 5, so data stored as version 6 takes every branch there.
            this.DataVersion = 6;

            // Base values come first; this class adds its own keys afterwards into the same
            // SerializationInfo.
            base.GetObjectData(info, context);

            // Written unconditionally and read unconditionally, which is why a missing value fails
            // the whole load.
            info.AddValue("size", this.size);
            info.AddValue("niveau", this.niveau);
            info.AddValue("genePosNum", this.genePosNum);
            info.AddValue("genePosName1", this.genePosName1);
            info.AddValue("geneLength", this.geneLength);
            info.AddValue("remarkText1", this.remarkText1);
            info.AddValue("remarkText2", this.remarkText2);
            info.AddValue("remarkText3", this.remarkText3);
            info.AddValue("remarkText4", this.remarkText4);
            info.AddValue("drawBoundary", this.drawBoundary);
            info.AddValue("drawDetailBox", this.drawDetailBox);
            info.AddValue("drawEleNum", this.drawEleNum);
            info.AddValue("drawFEMElements", this.drawFEMElements);
            info.AddValue("drawFillColor", this.drawFillColor);
            info.AddValue("drawHeatFlow", this.drawHeatFlow);
            info.AddValue("drawMatNum", this.drawMatNum);
            info.AddValue("drawSuperElements", this.drawSuperElements);
            info.AddValue("drawFillElements", this.drawFillElements);
            info.AddValue("drawSchematicRepresentation", this.drawSchematicRepresentation);
            info.AddValue("drawElementScale", this.drawElementScale);
            info.AddValue("drawMacroElements", this.drawMacroElements);
            info.AddValue("drawMacroBoundElements", this.drawMacroBoundElements);
            info.AddValue("drawBoundarysOfMacLocal", this.drawBoundarysOfMacLocal);
            info.AddValue("drawUValueSectionElements", this.drawUValueSectionElements);
            info.AddValue("drawFillTransparentFactor", this.drawFillTransparentFactor);
            info.AddValue("drawLabels", this.drawLabels);
            info.AddValue("drawPrintBox", this.drawPrintBox);
            // The field is drawCollisionSolids, but the key is "drawCollisions", matching the
            // version 4 read.
            info.AddValue("drawCollisions", this.drawCollisionSolids);
            info.AddValue("drawHoleElements", this.drawHoleElements);
            info.AddValue("drawSectionViewSymbols", this.drawSectionViewSymbols);
            info.AddValue("drawIsotherms", this.drawIsotherms);
            info.AddValue("drawIsoStepDistance", this.drawIsoStepDistance);
            // The arrays are stored whole. Their length on reload is whatever length is stored
            // here.
            info.AddValue("drawFreeIsotherms.'LineWidth", this.drawFreeIsoLineWidth);
            info.AddValue("drawFreeIsotherms.'none", this.drawFreeIsoWith);
            info.AddValue("drawFreeIsotherms.'temp", this.drawFreeIsoTemp);
            info.AddValue("drawFreeIsotherms.'color", this.drawFreeIsoColor);
            info.AddValue("drawIsoColored", drawIsoColored);
            info.AddValue("drawIsoWithLettering", drawIsoWithLettering);
            info.AddValue("drawIsoLetteringHeight", drawIsoLetteringHeight);
            info.AddValue("calcCheckConvergence", this.calcCheckConvergence);
            info.AddValue("calcAdaptiveTopologyOptimization", this.calcAdaptiveTopologyOptimization);
            info.AddValue("calcLimitConvergence", this.calcLimitConvergence);
            info.AddValue("calcWithAutoRefine", this.calcWithAutoRefine);
            info.AddValue("calcType", this.calcType);
            info.AddValue("calcWithFemCalculation", this.calcWithFemCalculation);
            // The protocol list is stored as one object and restored as a new list instance.
            info.AddValue("calcProtocolStrings", this.calcProtocolStrings);
            info.AddValue("calcMaxCntRefinesPerElement", this.calcMaxCntRefinesPerElement);
            info.AddValue("calcWithMultiTemp", this.calcWithMultiTemp);
            info.AddValue("calcMaxFiniteElementSize", this.calcMaxFiniteElementSize);
            info.AddValue("calcSewElements", this.calcSewElements);
            info.AddValue("calcWithVariableFiniteElementSize", this.calcWithVariableElementSize);
            info.AddValue("calcMaxFiniteElementSizeOnBorder", this.calcMaxiFiniteElementSizeOnBorder);
            info.AddValue("calcIndicatorVariableElementSize", this.calcIndicatorVariableElementSize);
            // The key "calcQuadraticFiniteElements" carries the 8-node element flag.
            info.AddValue("calcQuadraticFiniteElements", this.calcWith8NodeElements);
            info.AddValue("printBorderTop", this.printBorderTop);
            info.AddValue("printDependedFromScale", this.printDependedFromScale);
            info.AddValue("printPixelWidth1", this.printPixelWidth1);
            info.AddValue("printPixelHeight1", this.printPixelHeight1);
            info.AddValue("printWithDataSheet", this.printWithDataSheet);
            info.AddValue("printWithInputData", this.printWithInputData);
            info.AddValue("printWithCalcProtocol", this.printWithCalcProtocol);
            // The key spelling "printStartNummer" must match the reader.
            info.AddValue("printStartNummer", this.printStartNumber);
            info.AddValue("printPageUnitText", this.printPageUnitText);
            info.AddValue("chiWithCalculation", this.chiWithCalculation);
            // The value tables are written last and read in the version 5 group.
            info.AddValue("uValueTable", this.uValueTable);
            info.AddValue("chiUValueList", chiUValueList);
            info.AddValue("chiPsiValueList", chiPsiValueList);
        }
        #endregion
        /// <summary>
        /// Returns a new instance through the copy constructor, so the copy gets its own arrays,
        /// protocol list and value tables.
        /// </summary>
        public override object Clone()
        {
            return new PsiDetail3DProperties(this);
        }
        // von .. auf kopie werte, beide muessen von PsiDetail3DProperties sein
        static void CopyProperties(PsiDetail3DProperties toProperties, PsiDetail3DProperties fromProperties)
        {
            // Copies field by field from fromProperties into toProperties. Value types and strings
            // are assigned directly. Arrays, the protocol list and the value tables are filled
            // into the instances the destination already holds, so the two objects never share
            // them.
            toProperties.size = fromProperties.size;
            toProperties.niveau = fromProperties.niveau;
            toProperties.genePosNum = fromProperties.genePosNum;
            toProperties.genePosName1 = fromProperties.genePosName1;
            toProperties.geneLength = fromProperties.geneLength;
            toProperties.remarkText1 = fromProperties.remarkText1;
            toProperties.remarkText2 = fromProperties.remarkText2;
            toProperties.remarkText3 = fromProperties.remarkText3;
            toProperties.remarkText4 = fromProperties.remarkText4;
            toProperties.RepMode = fromProperties.RepMode;
            toProperties.DrawBoundary = fromProperties.DrawBoundary;
            toProperties.DrawDetailBox = fromProperties.DrawDetailBox;
            toProperties.DrawEleNum = fromProperties.DrawEleNum;
            toProperties.DrawFEMElements = fromProperties.DrawFEMElements;
            toProperties.DrawFillColor = fromProperties.DrawFillColor;
            toProperties.DrawHeatFlow = fromProperties.DrawHeatFlow;
            toProperties.DrawIsotherms = fromProperties.DrawIsotherms;
            toProperties.DrawIsoStepDistance = fromProperties.drawIsoStepDistance;
            toProperties.drawFreeIsoLineWidth = fromProperties.drawFreeIsoLineWidth;
            // Array.CopyTo writes into the destination's own arrays starting at index 0. A source
            // array longer than the destination's throws, and a shorter one leaves the
            // destination's extra entries unchanged.
            fromProperties.drawFreeIsoWith.CopyTo(toProperties.drawFreeIsoWith, 0);
            fromProperties.drawFreeIsoTemp.CopyTo(toProperties.drawFreeIsoTemp, 0);
            fromProperties.drawFreeIsoColor.CopyTo(toProperties.drawFreeIsoColor, 0);
            toProperties.drawIsoColored = fromProperties.drawIsoColored;
            toProperties.drawIsoWithLettering = fromProperties.drawIsoWithLettering;
            toProperties.drawIsoLetteringHeight = fromProperties.drawIsoLetteringHeight;
            toProperties.drawSectionViewSymbols = fromProperties.drawSectionViewSymbols;
            toProperties.DrawMatNum = fromProperties.DrawMatNum;
            toProperties.DrawSuperElements = fromProperties.DrawSuperElements;
            toProperties.DrawFillElements = fromProperties.DrawFillElements;
            toProperties.DrawSchematicRepresentation = fromProperties.DrawSchematicRepresentation;
            toProperties.DrawElementScale = fromProperties.DrawElementScale;
            toProperties.DrawMacroElements = fromProperties.DrawMacroElements;
            toProperties.DrawMacroElementSolids = fromProperties.drawMacroElementSolids;
            toProperties.DrawMacroBoundElements = fromProperties.DrawMacroBoundElements;
            toProperties.DrawBoundarysOfMacLocal = fromProperties.DrawBoundarysOfMacLocal;
            toProperties.DrawUValueAreaElements = fromProperties.DrawUValueAreaElements;
            toProperties.DrawFillTransparentFactor = fromProperties.drawFillTransparentFactor;
            toProperties.DrawLabels = fromProperties.DrawLabels;
            toProperties.DrawPrintBox = fromProperties.DrawPrintBox;
            toProperties.DrawHoleElements = fromProperties.DrawHoleElements;
            toProperties.drawCollisionSolids = fromProperties.drawCollisionSolids;
            toProperties.calcCheckConvergence = fromProperties.calcCheckConvergence;
            toProperties.calcAdaptiveTopologyOptimization = fromProperties.calcAdaptiveTopologyOptimization;
            toProperties.calcLimitConvergence = fromProperties.calcLimitConvergence;
            toProperties.calcWithAutoRefine = fromProperties.calcWithAutoRefine;
            toProperties.calcWithMultiTemp = fromProperties.calcWithMultiTemp;
            toProperties.calcType = fromProperties.calcType;
            toProperties.calcWithFemCalculation = fromProperties.calcWithFemCalculation;
            // The destination list is cleared before refilling, so it ends with exactly the
            // source's entries in the same order.
            toProperties.calcProtocolStrings.Clear();
            foreach (string sValue in fromProperties.calcProtocolStrings)
            {
                toProperties.calcProtocolStrings.Add(sValue.Clone() as string);
            }
            toProperties.calcMaxCntRefinesPerElement = fromProperties.calcMaxCntRefinesPerElement;
            toProperties.calcMaxFiniteElementSize = fromProperties.calcMaxFiniteElementSize;
            toProperties.calcSewElements = fromProperties.calcSewElements;
            toProperties.calcWithVariableElementSize = fromProperties.calcWithVariableElementSize;
            toProperties.calcMaxiFiniteElementSizeOnBorder = fromProperties.calcMaxiFiniteElementSizeOnBorder;
            toProperties.calcIndicatorVariableElementSize = fromProperties.calcIndicatorVariableElementSize;
            toProperties.calcWith8NodeElements = fromProperties.calcWith8NodeElements;
            toProperties.printBorderTop = fromProperties.printBorderTop;
            toProperties.printDependedFromScale = fromProperties.printDependedFromScale;
            toProperties.printPixelWidth1 = fromProperties.printPixelWidth1;
            toProperties.printPixelHeight1 = fromProperties.printPixelHeight1;
            toProperties.printWithDataSheet = fromProperties.printWithDataSheet;
            toProperties.printWithInputData = fromProperties.printWithInputData;
            toProperties.printWithCalcProtocol = fromProperties.printWithCalcProtocol;
            toProperties.printStartNumber = fromProperties.printStartNumber;
            toProperties.printPageUnitText = fromProperties.printPageUnitText;
            toProperties.chiWithCalculation = fromProperties.chiWithCalculation;
            // The nested table and lists copy through their own CopyValuesFrom. The destination
            // keeps its instances, and references to them stay valid.
            toProperties.uValueTable.CopyValuesFrom(fromProperties.uValueTable);
            toProperties.chiPsiValueList.CopyValuesFrom(fromProperties.chiPsiValueList);
            toProperties.chiUValueList.CopyValuesFrom(fromProperties.chiUValueList);
        }
        #region ICyDialog Members

        /// <summary>
        /// Dialog-data copy from this object into destination. It throws on null, does nothing for
        /// itself or for a destination of another type, and otherwise copies base values followed
        /// by this class's fields.
        /// </summary>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }
            // Copying onto itself is skipped, so CopyProperties never clears the protocol list it
            // is about to read from.
            if (destination == this)
            {
                return; // Nothing to do.
            }

            // An incompatible destination returns before the base copy, so such a destination
            // receives no values at all.
            PsiDetail3DProperties p = destination as PsiDetail3DProperties;
            if (p == null)
            {
                return; // Incompatible types.
            }

            // The base copy runs before CopyProperties, so this class's own values are written
            // last.
            base.CopyValuesTo(destination);

            CopyProperties(p, this);
        }

        #endregion
        #region ICyDialogPageProvider Members

        /// <summary>
        /// Wraps args in one event-args object and raises the adding and added events in that
        /// order, so handlers see the same args in both phases. It returns true in every case.
        /// </summary>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);

            this.FireAddingDialogPages(eventArgs);
            this.FireAddedDialogPages(eventArgs);
            return true;
        }

        #endregion
        #region ICyDialogDefaultsProvider
        /// <summary>
        /// Loads the configured drawing defaults into the fields. It returns false when no category
        /// is supplied, but still creates default materials when needed. Any exception is logged as
        /// fatal, and the method returns true.
        /// </summary>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            try
            {
                CyConfigCategory CC = eventArgs.ConfigCategory;
                bool rValue = true;
                // The ref overloads write straight into the fields. The object overloads return
                // null when there is nothing to use, and the null checks then keep the current
                // value.
                if (CC != null)
                {
                    CC.ReadEntry("drawBoundary", ref this.drawBoundary);
                    CC.ReadEntry("drawDetailBox", ref this.drawDetailBox);
                    CC.ReadEntry("drawEleNum", ref this.drawEleNum);
                    CC.ReadEntry("drawFEMElements", ref this.drawFEMElements);
                    CC.ReadEntry("drawFillColor", ref this.drawFillColor);
                    CC.ReadEntry("drawIsotherms", ref this.drawIsotherms);
                    CC.ReadEntry("drawMatNum", ref this.drawMatNum);
                    CC.ReadEntry("drawSuperElements", ref this.drawSuperElements);
                    CC.ReadEntry("drawSchematicRepresentation", ref this.drawSchematicRepresentation);
                    // Enum, double and Color entries use the object overload so that a null result
                    // leaves the field unchanged.
                    object oDeDrawElementScale = CC.ReadEntry("drawElementScale", typeof(eDrawElementScale));
                    if (oDeDrawElementScale != null)
                    {
                        this.DrawElementScale = (eDrawElementScale)oDeDrawElementScale;
                    }
                    CC.ReadEntry("drawMacroElements", ref this.drawMacroElements);
                    CC.ReadEntry("drawIsoColored", ref this.drawIsoColored);
                    CC.ReadEntry("drawIsoWithLettering", ref drawIsoWithLettering);
                    object objValue = CC.ReadEntry("drawIsoLetteringHeight", typeof(double));
                    if (objValue != null)
                    {
                        drawIsoLetteringHeight = (double)objValue;
                    }
                    CC.ReadEntry("drawHeatFlow", ref this.drawHeatFlow);
                    objValue = CC.ReadEntry("drawFreeIsotherms.'LineWidth", typeof(double));
                    if (objValue != null)
                    {
                        drawFreeIsoLineWidth = (double)objValue;
                    }
                    // Configuration keys are numbered 1 and 2, while the arrays are indexed 0 and
                    // 1. For example, "drawFreeIsotherms.'temp2" lands in drawFreeIsoTemp[1].
                    // These keys differ from the serialization keys.
                    for (int index = 1; index <= 2; index++)
                    {
                        CC.ReadEntry(String.Format("drawFreeIsotherms.'useIso{0}", index), ref this.drawFreeIsoWith[index - 1]);
                        objValue = CC.ReadEntry(String.Format("drawFreeIsotherms.'temp{0}", index), typeof(double));
                        if (objValue != null)
                        {
                            this.drawFreeIsoTemp[index - 1] = (double)objValue;
                        }
                        objValue = CC.ReadEntry(String.Format("drawFreeIsotherms.'color{0}", index), typeof(Color));
                        if (objValue != null)
                        {
                            this.drawFreeIsoColor[index - 1] = (Color)objValue;
                        }
                    }
                }
                else
                {
                    // No category means nothing was read. The material check below still runs.
                    rValue = false;
                }
                // Default materials are created only when the collection exists and is empty,
                // which covers a constructor whose own attempt failed.
                if (this.Materials != null)
                {
                    if (this.Materials.Count == 0)
                    {
                        this.CreateDefaultMaterials();
                    }
                }
                return rValue;
            }
            catch (Exception fatal)
            {
                // The failure is logged with its stack trace, and the caller still gets true.
                Logging.Log(this, fatal.StackTrace, LoggingType.Fatal);
                return true;
            }
        }
        /// <summary>
        /// Writes the same drawing keys that ReadDefaults reads, so a write followed by a read
        /// restores them. Returns false when no category is supplied. Exceptions are not caught
        /// here.
        /// </summary>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool rValue = true;
            CyConfigCategory CC = eventArgs.ConfigCategory;
            if (CC != null)
            {
                // Values are taken through properties for the plain switches and from fields for
                // the isotherm settings; both give the same values.
                CC.WriteEntry("drawBoundary", this.DrawBoundary);
                CC.WriteEntry("drawDetailBox", this.DrawDetailBox);
                CC.WriteEntry("drawEleNum", this.DrawEleNum);
                CC.WriteEntry("drawFEMElements", this.DrawFEMElements);
                CC.WriteEntry("drawFillColor", this.DrawFillColor);
                CC.WriteEntry("drawHeatFlow", this.DrawHeatFlow);
                CC.WriteEntry("drawIsotherms", this.DrawIsotherms);
                CC.WriteEntry("drawMatNum", this.DrawMatNum);
                CC.WriteEntry("drawSuperElements", this.DrawSuperElements);
                CC.WriteEntry("drawSchematicRepresentation", this.DrawSchematicRepresentation);
                CC.WriteEntry("drawElementScale", this.DrawElementScale);
                CC.WriteEntry("drawMacroElements", this.DrawMacroElements);
                CC.WriteEntry("drawIsoColored", this.drawIsoColored);
                CC.WriteEntry("drawIsoWithLettering", this.drawIsoWithLettering);
                CC.WriteEntry("drawIsoLetteringHeight", this.drawIsoLetteringHeight);
                CC.WriteEntry("drawFreeIsotherms.'LineWidth", this.drawFreeIsoLineWidth);
                // Writes indices 0 and 1 of each free-isotherm array under the numbered keys 1 and
                // 2. It assumes each array holds at least two entries.
                for (int index = 1; index <= 2; index++)
                {
                    CC.WriteEntry(String.Format("drawFreeIsotherms.'useIso{0}", index), this.drawFreeIsoWith[index - 1]);
                    CC.WriteEntry(String.Format("drawFreeIsotherms.'temp{0}", index), this.drawFreeIsoTemp[index - 1]);
                    CC.WriteEntry(String.Format("drawFreeIsotherms.'color{0}", index), this.drawFreeIsoColor[index - 1]);
                }
            }
            else
            {
                rValue = false;
            }
            return rValue;
        }

        #endregion
        #region Functions
        // scalen von Text fuer Zeichenelemente
        public double GetElementScale()
        {
            // Text scale factor for drawing elements. toNine gives 0.9, toEight gives 0.8, and any
            // other DrawElementScale value keeps 1.0.
            double f = 1.0;
            switch (this.DrawElementScale)
            {
                case eDrawElementScale.toNine:
                    f = 0.9;
                    break;
                case eDrawElementScale.toEight:
                    f = 0.8;
                    break;
            }
            return f;
        }
        #region SetView

        /// <summary>
        /// Builds a view name from an existing name and the calculation type text, or returns null
        /// when anything throws.
        /// </summary>
        string GetViewname(string name)
        {
            string newName = "";

            try
            {
                // Looks for the first dash, using the current culture and ignoring case.
                int pos = name.IndexOf("-", 0, System.StringComparison.CurrentCultureIgnoreCase);
                // A dash at position 2 or later keeps the name up to the dash and one character
                // after it. For example, with "AB-Xyz" the dash is at 2, Remove(4) leaves "AB-X",
                // and the type text plus " Detail" follows. With "AB-" the Remove is past the end
                // and throws, so the method returns null.
                if (pos > 1)
                {
                    // String ist am spaeren begrenzt um spaeter auch ein FE-Berechnung machen zu koennen
                    newName = name.Remove(pos + 2);
                    newName += this.GetCalcViewTypeName();
                    newName += " Detail";
                }
                else
                {
                    // No dash, or a dash in the first two characters, appends a dash, the type
                    // text and " Detail" to the whole name. For example, "Plan" becomes "Plan-"
                    // plus the type text plus " Detail".
                    newName = name + "-" + this.GetCalcViewTypeName() + " Detail";
                }
            }
            catch
            {
                // A null name or a Remove past the end lands here. The null tells SetViewName to
                // keep the old name.
                return null;
            }
            return newName;
        }

        /// <summary>
        /// Renames a graphic view and its 2D view object by passing each of their names through
        /// GetViewname. Non-graphic views, other map types or foil types, and any exception all
        /// leave the names unchanged.
        /// </summary>
        public void SetViewName(IView psiView)
        {
            BView2D view2D = null;

            try
            {
                // Only graphic views are renamed; others return before any lookup.
                if (psiView.IsGraphicView == false)
                {
                    return;
                }

                // The view must have a ViewMap2D whose foil is a BView2D. Otherwise there is no
                // object name to update, and the method returns.
                ViewMap2D map = psiView.ViewMap as ViewMap2D;
                if (map == null)
                {
                    return;
                }
                view2D = map.ViewFoil as BView2D;
                if (view2D == null)
                {
                    return;
                }
                string name = null;
                // Each name is replaced only when GetViewname produced a result, so a failed
                // conversion keeps the existing name.
                if ((name = GetViewname(psiView.ViewName)) != null)
                {
                    psiView.ViewName = name;
                }
                // The 2D object name is converted on its own, so it can be renamed even when the
                // view name was not.
                if ((name = GetViewname(view2D.ViewProps.ObjectName)) != null)
                {
                    view2D.ViewProps.ObjectName = name;
                }
            }
            catch
            {
            }
        }

        #endregion
        #region Isothermes

        /// <summary>
        /// Returns the temperatures of the enabled free isotherms as floats, in array order. For
        /// example, drawFreeIsoWith = {false, true} with temperatures {12.6, 0.0} gives {0.0f}.
        /// Returns null when none are enabled or an exception occurs.
        /// </summary>
        public float[] GetFreeIsothermesTemperatures()
        {
            try
            {
                int count = 0;
                // First pass counts the enabled entries so the result array has exactly that
                // length.
                foreach (bool isoUsed in this.drawFreeIsoWith)
                {
                    if (isoUsed)
                        count++;
                }
                // Returns null rather than an empty array when nothing is enabled, so callers must
                // check for null.
                if (count < 1)
                    return null;
                float[] result = new float[count];
                count = 0;
                // Second pass fills the result in index order. It relies on drawFreeIsoTemp being
                // at least as long as drawFreeIsoWith; a shorter one throws and gives null.
                for (int index = 0; index < drawFreeIsoWith.Length; index++)
                {
                    if (drawFreeIsoWith[index])
                    {
                        result[count] = (float)drawFreeIsoTemp[index];
                        count++;
                    }
                }
                return result;
            }
            catch
            {
                return null;
            }
        }

        #endregion
        #region General Functions
        /// <summary>
        /// Returns the resource text for psiValue or fValue. Any other calculation type gives an
        /// empty string, so GetViewname then adds only the dash and " Detail".
        /// </summary>
        public string GetCalcViewTypeName()
        {
            string aString = "";
            switch (this.calcType)
            {
                case ePsiTherm3DTypeOfCalculation.psiValue:
                    aString = ResourceHelper.GetString(".1775");
                    break;
                case ePsiTherm3DTypeOfCalculation.fValue:
                    aString = ResourceHelper.GetString(".1776");
                    break;
            }
            return aString;
        }
        /// <summary>
        /// Sets repMode from an integer only when it lies in 0 to 4. For example, index 2 becomes
        /// (eDrawingElementRepresentationMode)2, while -1 or 5 leaves repMode as it was.
        /// </summary>
        public static void SetDrawingElementsModus(int index, ref eDrawingElementRepresentationMode repMode)
        {
            if (index >= 0)
            {
                if (index <= 4)
                {
                    repMode = (eDrawingElementRepresentationMode)index;
                }
            }
        }
        /// <summary>
        /// Instance form of the range-checked setter, applied to this object's repMode field.
        /// </summary>
        public void SetDrawingElementsModus(int index)
        {
            PsiDetail3DProperties.SetDrawingElementsModus(index, ref this.repMode);
        }
        /// <summary>
        /// Appends the text as one more protocol line; there is no limit on the list length.
        /// </summary>
        public void AddProtoStr(string txt)
        {
            calcProtocolStrings.Add(txt);
        }
        /// <summary>
        /// Appends the resource string looked up by key; only the key decides the text added.
        /// </summary>
        public void AddProtoStr(string txt, string key)
        {
            calcProtocolStrings.Add(ResourceHelper.GetString(key));
        }
        #endregion
        #endregion
    }

    #endregion
}
