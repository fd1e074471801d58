namespace Brivelin.PlugIns.PsiTherm.Resources {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    // Ein StronglyTypedResourceBuilder hat diese Klasse über ein Tool wie ResGen oder Visual Studio automatisch generiert.
    // Um einen Member hinzuzufügen oder zu entfernen, bearbeiten Sie die ResX-Datei und führen Sie dann ResGen
    // mit der Option /str erneut aus, oder Sie erstellen Ihr VS-Projekt neu.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class Strings {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Strings() {
        }
        
        /// <summary>
        ///   Gibt die vom System.Resources.ResourceManager Klasse zwischengespeicherte ressourcen zurück.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Brivelin.PlugIns.PsiTherm.Resources.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Setzt für alle Threads in der aktuellen Threadressource die CurrentUICulture Eigenschaft
        ///   an allen Ressourcefallzuordnungen die mit dieser stark typisierten Ressourcenklasse ausgeführt
        ///   werden, außer Kraft.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Administrator-Module (Bsp. U-Wert,Pic,Legenden) ähnelt.
        /// </summary>
        public static string licAdminModules {
            get {
                return ResourceManager.GetString("licAdminModules", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eigene Module (Bsp: Wand, Fenster,Randbedingung) ähnelt.
        /// </summary>
        public static string licOwnModules {
            get {
                return ResourceManager.GetString("licOwnModules", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Professionelle Module (Bsp Wellen, Wärmequellen,PSI-Detail) ähnelt.
        /// </summary>
        public static string licProfModules {
            get {
                return ResourceManager.GetString("licProfModules", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gemeinsame Ecken vernetzen ähnelt.
        /// </summary>
        public static string meshBordersTogether {
            get {
                return ResourceManager.GetString("meshBordersTogether", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die komprimieren ähnelt.
        /// </summary>
        public static string meshCompress {
            get {
                return ResourceManager.GetString("meshCompress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gemeinsame Punkte vernetzen ähnelt.
        /// </summary>
        public static string meshCoordsTogether {
            get {
                return ResourceManager.GetString("meshCoordsTogether", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kantenelemente ähnelt.
        /// </summary>
        public static string meshElements {
            get {
                return ResourceManager.GetString("meshElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Globaler Bezug ähnelt.
        /// </summary>
        public static string meshGlobalRef {
            get {
                return ResourceManager.GetString("meshGlobalRef", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sichtbare Randkanten ähnelt.
        /// </summary>
        public static string meshJoinBorder {
            get {
                return ResourceManager.GetString("meshJoinBorder", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Vernetzen ähnelt.
        /// </summary>
        public static string meshMeshing {
            get {
                return ResourceManager.GetString("meshMeshing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Elementtypen für Löcher ohne Bezug ähnelt.
        /// </summary>
        public static string meshPartSlimElements {
            get {
                return ResourceManager.GetString("meshPartSlimElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dopplete Elemente entfernen ähnelt.
        /// </summary>
        public static string meshRemoveDoubleEle {
            get {
                return ResourceManager.GetString("meshRemoveDoubleEle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sehr kurze Elementkanten anpassen ähnelt.
        /// </summary>
        public static string meshRemoveShortEdges {
            get {
                return ResourceManager.GetString("meshRemoveShortEdges", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Abstände zu globlaen Bezügen ähnelt.
        /// </summary>
        public static string meshTransform {
            get {
                return ResourceManager.GetString("meshTransform", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Element hat die Fläche null ähnelt.
        /// </summary>
        public static string msgBoxZeroSize {
            get {
                return ResourceManager.GetString("msgBoxZeroSize", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randwert-Bereich ähnelt.
        /// </summary>
        public static string str_pictureBoundary {
            get {
                return ResourceManager.GetString("str_pictureBoundary", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gradientenbereich ähnelt.
        /// </summary>
        public static string str_pictureGradient {
            get {
                return ResourceManager.GetString("str_pictureGradient", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schattenbereich ähnelt.
        /// </summary>
        public static string str_pictureHatched {
            get {
                return ResourceManager.GetString("str_pictureHatched", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wärmestrom-Darstellung ähnelt.
        /// </summary>
        public static string str_pictureHeatFlow {
            get {
                return ResourceManager.GetString("str_pictureHeatFlow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Isothermen-Bereich ähnelt.
        /// </summary>
        public static string str_pictureIsotherm {
            get {
                return ResourceManager.GetString("str_pictureIsotherm", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string named strBaseName (the net element's undo text).
        /// </summary>
        public static string strBaseName {
            get {
                return ResourceManager.GetString("strBaseName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fügt Wert der „aktuellen Position“ zum Polygon hinzu ähnelt.
        /// </summary>
        public static string strAddPointToPoly {
            get {
                return ResourceManager.GetString("strAddPointToPoly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zeile hinzufügen ähnelt.
        /// </summary>
        public static string strAddRow {
            get {
                return ResourceManager.GetString("strAddRow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ein Ausdruck gibt, droht verloren zu gehen! ähnelt.
        /// </summary>
        public static string strAPrintoutIsAvailable {
            get {
                return ResourceManager.GetString("strAPrintoutIsAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Als Loch ohne Bezug ähnelt.
        /// </summary>
        public static string strAsHole {
            get {
                return ResourceManager.GetString("strAsHole", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lufttemperaturen zuweisen ähnelt.
        /// </summary>
        public static string strAutoTemp {
            get {
                return ResourceManager.GetString("strAutoTemp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fassade ähnelt.
        /// </summary>
        public static string strBB2E_Facade {
            get {
                return ResourceManager.GetString("strBB2E_Facade", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dachfenster ähnelt.
        /// </summary>
        public static string strBB2E_RoofWindow {
            get {
                return ResourceManager.GetString("strBB2E_RoofWindow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dachkuppel ähnelt.
        /// </summary>
        public static string strBB2E_SkylineDome {
            get {
                return ResourceManager.GetString("strBB2E_SkylineDome", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fenster ähnelt.
        /// </summary>
        public static string strBB2E_Window {
            get {
                return ResourceManager.GetString("strBB2E_Window", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die BB2E- Module ähnelt.
        /// </summary>
        public static string strBB2Modules {
            get {
                return ResourceManager.GetString("strBB2Modules", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die angrenzendes Raum. ähnelt.
        /// </summary>
        public static string strBoundAdiabat {
            get {
                return ResourceManager.GetString("strBoundAdiabat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Am Rand hinzugefügt wird. ähnelt.
        /// </summary>
        public static string strBoundaryData {
            get {
                return ResourceManager.GetString("strBoundaryData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zeichnungseigenschaften ähnelt.
        /// </summary>
        public static string strBoundaryDrawProperties {
            get {
                return ResourceManager.GetString("strBoundaryDrawProperties", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die der Randlinie ähnelt.
        /// </summary>
        public static string strBoundaryGenitive {
            get {
                return ResourceManager.GetString("strBoundaryGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die der Randlinie ähnelt.
        /// </summary>
        public static string strBoundaryInsGenitive {
            get {
                return ResourceManager.GetString("strBoundaryInsGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randbedingungen ähnelt.
        /// </summary>
        public static string strBoundaryInsPlural {
            get {
                return ResourceManager.GetString("strBoundaryInsPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randbedingung ähnelt.
        /// </summary>
        public static string strBoundaryInsSingular {
            get {
                return ResourceManager.GetString("strBoundaryInsSingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randlinie ähnelt.
        /// </summary>
        public static string strBoundaryLegend {
            get {
                return ResourceManager.GetString("strBoundaryLegend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die [Ω] ähnelt.
        /// </summary>
        public static string strBoundaryLegendOmega {
            get {
                return ResourceManager.GetString("strBoundaryLegendOmega", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randlinien ähnelt.
        /// </summary>
        public static string strBoundaryLegendPlural {
            get {
                return ResourceManager.GetString("strBoundaryLegendPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die [W/m²] ähnelt.
        /// </summary>
        public static string strBoundaryLegendQ {
            get {
                return ResourceManager.GetString("strBoundaryLegendQ", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Phys. Größen RB:
        ///Übergangswiderstände [m²K/W] Temperaturen [°C] ähnelt.
        /// </summary>
        public static string strBoundaryLegendTemperatureResistance {
            get {
                return ResourceManager.GetString("strBoundaryLegendTemperatureResistance", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die RB-Linie (innen, adiabat, Achse) liegt nicht auf Außeneckenlinie. ähnelt.
        /// </summary>
        public static string strBoundaryLiesOnNoOutside {
            get {
                return ResourceManager.GetString("strBoundaryLiesOnNoOutside", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Randbedingungsnummer darf außen und
        ///innen nicht gleich sein. ähnelt.
        /// </summary>
        public static string strBoundaryNumber {
            get {
                return ResourceManager.GetString("strBoundaryNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Linie mit den Randbedingung innen ähnelt.
        /// </summary>
        public static string strBoundaryOutGenitive {
            get {
                return ResourceManager.GetString("strBoundaryOutGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Linien mit den Randbedingungen innen ähnelt.
        /// </summary>
        public static string strBoundaryOutPlural {
            get {
                return ResourceManager.GetString("strBoundaryOutPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Linie mit der Randbedingung innen ähnelt.
        /// </summary>
        public static string strBoundaryOutSingular {
            get {
                return ResourceManager.GetString("strBoundaryOutSingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eine der Außenlinie wurde keinem
        ///Element zugeordnet. ähnelt.
        /// </summary>
        public static string strBoundaryPartLiesOnNoOutside {
            get {
                return ResourceManager.GetString("strBoundaryPartLiesOnNoOutside", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ränder ähnelt.
        /// </summary>
        public static string strBoundaryPlural {
            get {
                return ResourceManager.GetString("strBoundaryPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rand ähnelt.
        /// </summary>
        public static string strBoundarySingular {
            get {
                return ResourceManager.GetString("strBoundarySingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Nicht an Luft ähnelt.
        /// </summary>
        public static string strBoundFree {
            get {
                return ResourceManager.GetString("strBoundFree", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die an adiabaten Linien ähnelt.
        /// </summary>
        public static string strBoundInsideFree {
            get {
                return ResourceManager.GetString("strBoundInsideFree", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ränder an Achsen ähnelt.
        /// </summary>
        public static string strBoundOutsideFree {
            get {
                return ResourceManager.GetString("strBoundOutsideFree", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die f-Rsi ähnelt.
        /// </summary>
        public static string strCalcTypeNamefValue {
            get {
                return ResourceManager.GetString("strCalcTypeNamefValue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ψ Innenseite ähnelt.
        /// </summary>
        public static string strCalcTypeNamePsiValue {
            get {
                return ResourceManager.GetString("strCalcTypeNamePsiValue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ψ Seitenität ähnelt.
        /// </summary>
        public static string strCalcTypeNamePsiValueWallSole {
            get {
                return ResourceManager.GetString("strCalcTypeNamePsiValueWallSole", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eine Berechnung existiert bereits. Wollen Sie diese ersetzen ähnelt.
        /// </summary>
        public static string strCalculateIsExist {
            get {
                return ResourceManager.GetString("strCalculateIsExist", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ansichtskasten mit Randbeschriftung einfügen ähnelt.
        /// </summary>
        public static string strCapCreateDetailViewBox {
            get {
                return ResourceManager.GetString("strCapCreateDetailViewBox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die vorhandene Berechnungsart wechselt automatisch in adaptive Geometrie ähnelt.
        /// </summary>
        public static string strChangeExistCalculate {
            get {
                return ResourceManager.GetString("strChangeExistCalculate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Berechnungsart in den PSI-Detail ändern ähnelt.
        /// </summary>
        public static string strChangeModuleCalcType {
            get {
                return ResourceManager.GetString("strChangeModuleCalcType", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zu adaptiver Geometrie wechseln ähnelt.
        /// </summary>
        public static string strChangeToAdaptivGeo {
            get {
                return ResourceManager.GetString("strChangeToAdaptivGeo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Farbe ähnelt.
        /// </summary>
        public static string strColor {
            get {
                return ResourceManager.GetString("strColor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die der Farbskala ähnelt.
        /// </summary>
        public static string strColorBarGenitive {
            get {
                return ResourceManager.GetString("strColorBarGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die neue Farbskala erzeugen ähnelt.
        /// </summary>
        public static string strColorBarHow1 {
            get {
                return ResourceManager.GetString("strColorBarHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Farbskalen ähnelt.
        /// </summary>
        public static string strColorBarPlural {
            get {
                return ResourceManager.GetString("strColorBarPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Farbskala ähnelt.
        /// </summary>
        public static string strColorBarSingular {
            get {
                return ResourceManager.GetString("strColorBarSingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kontur ähnelt.
        /// </summary>
        public static string strContour {
            get {
                return ResourceManager.GetString("strContour", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Koordinate ähnelt.
        /// </summary>
        public static string strCoordinate {
            get {
                return ResourceManager.GetString("strCoordinate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Farbskala festlegen ähnelt.
        /// </summary>
        public static string strDefineColorBar {
            get {
                return ResourceManager.GetString("strDefineColorBar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ansichtskasten definieren ähnelt.
        /// </summary>
        public static string strDefinePrintoutBox {
            get {
                return ResourceManager.GetString("strDefinePrintoutBox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Detail Module ähnelt.
        /// </summary>
        public static string strDetailedModules {
            get {
                return ResourceManager.GetString("strDetailedModules", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Diese Funktionaliät ist deaktiviert
        ///Ausserdem funktioniert sie wenn mehrere PSI-Detail-Elemente ausgeählt sind ähnelt.
        /// </summary>
        public static string strDisabledToolTipText {
            get {
                return ResourceManager.GetString("strDisabledToolTipText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Abstand des Messlinie ändern ähnelt.
        /// </summary>
        public static string strDistanceMeasureLine {
            get {
                return ResourceManager.GetString("strDistanceMeasureLine", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI_Detail Randlinien ähnelt.
        /// </summary>
        public static string strDlgBoundaryElement {
            get {
                return ResourceManager.GetString("strDlgBoundaryElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI_Detail Wärmequellen ähnelt.
        /// </summary>
        public static string strDlgHeatsourceElement {
            get {
                return ResourceManager.GetString("strDlgHeatsourceElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI_Detail 2D-Objekt ähnelt.
        /// </summary>
        public static string strDlgShape2DElement {
            get {
                return ResourceManager.GetString("strDlgShape2DElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI_Detail Oberbauteil-Rechteck- oder Polygonspitze ähnelt.
        /// </summary>
        public static string strDlgSuperCrossSecElement {
            get {
                return ResourceManager.GetString("strDlgSuperCrossSecElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI_Detail Oberbauteil-Rechteck- oder Polygonspitze ähnelt.
        /// </summary>
        public static string strDlgSuperElement {
            get {
                return ResourceManager.GetString("strDlgSuperElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kopierschutz fehlt! ähnelt.
        /// </summary>
        public static string strDongleNotExist {
            get {
                return ResourceManager.GetString("strDongleNotExist", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die es existieren gleiche Oberbauteilpolygone. ähnelt.
        /// </summary>
        public static string strDoubleSuperElements {
            get {
                return ResourceManager.GetString("strDoubleSuperElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Erste Position wählen ähnelt.
        /// </summary>
        public static string strEditPsiDetailHow1 {
            get {
                return ResourceManager.GetString("strEditPsiDetailHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zweite Position wählen ähnelt.
        /// </summary>
        public static string strEditPsiDetailHow2 {
            get {
                return ResourceManager.GetString("strEditPsiDetailHow2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Quadratische Position wählen ähnelt.
        /// </summary>
        public static string strEditPsiDetailHow3 {
            get {
                return ResourceManager.GetString("strEditPsiDetailHow3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Erste Position wählen (Ellipse) ähnelt.
        /// </summary>
        public static string strEditPsiDetailHow4 {
            get {
                return ResourceManager.GetString("strEditPsiDetailHow4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spiegeln in X-Richtung ähnelt.
        /// </summary>
        public static string strEditPsiDetailMirrowX {
            get {
                return ResourceManager.GetString("strEditPsiDetailMirrowX", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spiegeln in Y-Richtung ähnelt.
        /// </summary>
        public static string strEditPsiDetailMirrowY {
            get {
                return ResourceManager.GetString("strEditPsiDetailMirrowY", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bearbeiten ähnelt.
        /// </summary>
        public static string strEditPsiDetailToolName {
            get {
                return ResourceManager.GetString("strEditPsiDetailToolName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Punkt hinzufügen, letzte Position mit der Maustaste halten
        ///und neue Position wählen.ROT: Refernzpunkt  GELB: Selektierte Elemente (Punkt, Polygon) ähnelt.
        /// </summary>
        public static string strExtendPsiDetailAddPointStep1 {
            get {
                return ResourceManager.GetString("strExtendPsiDetailAddPointStep1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Referenzelement(e) wählen! Falls es keine Elmente gibt dann linke Maustaste drücken
        ///um Dialog abzubrechen. ähnelt.
        /// </summary>
        public static string strExtendPsiDetailAddPointStep2 {
            get {
                return ResourceManager.GetString("strExtendPsiDetailAddPointStep2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wählen von Hilfspunkt für Dehnung mittel Maustaste ähnelt.
        /// </summary>
        public static string strExtendPsiDetailCatchPoint {
            get {
                return ResourceManager.GetString("strExtendPsiDetailCatchPoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bitte einen Referenz-Punkt (Knotenpunkt) wählen ähnelt.
        /// </summary>
        public static string strExtendPsiDetailReferencePoint {
            get {
                return ResourceManager.GetString("strExtendPsiDetailReferencePoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die f-Rsi-Wert ähnelt.
        /// </summary>
        public static string strFactorFx {
            get {
                return ResourceManager.GetString("strFactorFx", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die f-Rsi-Wert wird von den Randbedingungen ausgerechnet ähnelt.
        /// </summary>
        public static string strFactorFxAdjustFromBC {
            get {
                return ResourceManager.GetString("strFactorFxAdjustFromBC", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Summe der Wärmeübertragungskoeffizienten [W/(mK)] ähnelt.
        /// </summary>
        public static string strFEMCalc1 {
            get {
                return ResourceManager.GetString("strFEMCalc1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Linienelemente ähnelt.
        /// </summary>
        public static string strFEMCalc10 {
            get {
                return ResourceManager.GetString("strFEMCalc10", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die von Innenwand ähnelt.
        /// </summary>
        public static string strFEMCalc100 {
            get {
                return ResourceManager.GetString("strFEMCalc100", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die von Außenrahmen links oben ähnelt.
        /// </summary>
        public static string strFEMCalc101 {
            get {
                return ResourceManager.GetString("strFEMCalc101", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die von Außenrahmen rechts oben ähnelt.
        /// </summary>
        public static string strFEMCalc102 {
            get {
                return ResourceManager.GetString("strFEMCalc102", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die von Außenrahmen links unten ähnelt.
        /// </summary>
        public static string strFEMCalc103 {
            get {
                return ResourceManager.GetString("strFEMCalc103", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die von Außenrahmen rechts unten ähnelt.
        /// </summary>
        public static string strFEMCalc104 {
            get {
                return ResourceManager.GetString("strFEMCalc104", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die von Innenwand- Ecke innen ähnelt.
        /// </summary>
        public static string strFEMCalc105 {
            get {
                return ResourceManager.GetString("strFEMCalc105", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ziegelsteingroesse ähnelt.
        /// </summary>
        public static string strFEMCalc11 {
            get {
                return ResourceManager.GetString("strFEMCalc11", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Holzverkleidung ähnelt.
        /// </summary>
        public static string strFEMCalc12 {
            get {
                return ResourceManager.GetString("strFEMCalc12", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unterkonstruktion ähnelt.
        /// </summary>
        public static string strFEMCalc13 {
            get {
                return ResourceManager.GetString("strFEMCalc13", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Blindsicherung ähnelt.
        /// </summary>
        public static string strFEMCalc14 {
            get {
                return ResourceManager.GetString("strFEMCalc14", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wechsel ähnelt.
        /// </summary>
        public static string strFEMCalc15 {
            get {
                return ResourceManager.GetString("strFEMCalc15", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die horizontale Fenstersprossen ähnelt.
        /// </summary>
        public static string strFEMCalc16 {
            get {
                return ResourceManager.GetString("strFEMCalc16", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die vertikale Fenstersprossen ähnelt.
        /// </summary>
        public static string strFEMCalc17 {
            get {
                return ResourceManager.GetString("strFEMCalc17", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zweifachisolierverglasung ähnelt.
        /// </summary>
        public static string strFEMCalc18 {
            get {
                return ResourceManager.GetString("strFEMCalc18", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sonnenschutz ähnelt.
        /// </summary>
        public static string strFEMCalc19 {
            get {
                return ResourceManager.GetString("strFEMCalc19", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bewegungsmelder ähnelt.
        /// </summary>
        public static string strFEMCalc2 {
            get {
                return ResourceManager.GetString("strFEMCalc2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gasgedämpft ähnelt.
        /// </summary>
        public static string strFEMCalc20 {
            get {
                return ResourceManager.GetString("strFEMCalc20", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rolladengehäuseansteg ähnelt.
        /// </summary>
        public static string strFEMCalc21 {
            get {
                return ResourceManager.GetString("strFEMCalc21", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rolladenhaltewinkel ähnelt.
        /// </summary>
        public static string strFEMCalc22 {
            get {
                return ResourceManager.GetString("strFEMCalc22", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fenster-Kämpfer ähnelt.
        /// </summary>
        public static string strFEMCalc23 {
            get {
                return ResourceManager.GetString("strFEMCalc23", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aluminiumschwelle ähnelt.
        /// </summary>
        public static string strFEMCalc24 {
            get {
                return ResourceManager.GetString("strFEMCalc24", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Stahlschwelle ähnelt.
        /// </summary>
        public static string strFEMCalc25 {
            get {
                return ResourceManager.GetString("strFEMCalc25", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PVC-Schwelle ähnelt.
        /// </summary>
        public static string strFEMCalc26 {
            get {
                return ResourceManager.GetString("strFEMCalc26", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Außen Luft ähnelt.
        /// </summary>
        public static string strFEMCalc27 {
            get {
                return ResourceManager.GetString("strFEMCalc27", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Klemmdichtung ähnelt.
        /// </summary>
        public static string strFEMCalc28 {
            get {
                return ResourceManager.GetString("strFEMCalc28", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sprossenfenster ähnelt.
        /// </summary>
        public static string strFEMCalc29 {
            get {
                return ResourceManager.GetString("strFEMCalc29", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Leichtbauwand ähnelt.
        /// </summary>
        public static string strFEMCalc3 {
            get {
                return ResourceManager.GetString("strFEMCalc3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rahmentür ähnelt.
        /// </summary>
        public static string strFEMCalc30 {
            get {
                return ResourceManager.GetString("strFEMCalc30", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rolladenkegel ähnelt.
        /// </summary>
        public static string strFEMCalc31 {
            get {
                return ResourceManager.GetString("strFEMCalc31", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Holzkaste ähnelt.
        /// </summary>
        public static string strFEMCalc32 {
            get {
                return ResourceManager.GetString("strFEMCalc32", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Trittblech ähnelt.
        /// </summary>
        public static string strFEMCalc33 {
            get {
                return ResourceManager.GetString("strFEMCalc33", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spandeckenplatte ähnelt.
        /// </summary>
        public static string strFEMCalc34 {
            get {
                return ResourceManager.GetString("strFEMCalc34", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die melaminharziertes Dekorpaier ähnelt.
        /// </summary>
        public static string strFEMCalc35 {
            get {
                return ResourceManager.GetString("strFEMCalc35", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die magnetisierte Oberflächenbeschichtung (d <= 1.9 mm) ähnelt.
        /// </summary>
        public static string strFEMCalc36 {
            get {
                return ResourceManager.GetString("strFEMCalc36", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Hartfaserplatte ähnelt.
        /// </summary>
        public static string strFEMCalc37 {
            get {
                return ResourceManager.GetString("strFEMCalc37", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die melaminharziertes Dekorpaier ähnelt.
        /// </summary>
        public static string strFEMCalc38 {
            get {
                return ResourceManager.GetString("strFEMCalc38", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einbruchschutz ähnelt.
        /// </summary>
        public static string strFEMCalc39 {
            get {
                return ResourceManager.GetString("strFEMCalc39", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Heizung ähnelt.
        /// </summary>
        public static string strFEMCalc4 {
            get {
                return ResourceManager.GetString("strFEMCalc4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Drehflügelbeschlag ähnelt.
        /// </summary>
        public static string strFEMCalc40 {
            get {
                return ResourceManager.GetString("strFEMCalc40", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Drehkippbeschlag ähnelt.
        /// </summary>
        public static string strFEMCalc41 {
            get {
                return ResourceManager.GetString("strFEMCalc41", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Scherengelenk groß ähnelt.
        /// </summary>
        public static string strFEMCalc42 {
            get {
                return ResourceManager.GetString("strFEMCalc42", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Scherengelenk klein ähnelt.
        /// </summary>
        public static string strFEMCalc43 {
            get {
                return ResourceManager.GetString("strFEMCalc43", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die sonstiger Beschlag ähnelt.
        /// </summary>
        public static string strFEMCalc44 {
            get {
                return ResourceManager.GetString("strFEMCalc44", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wasserbehälter ähnelt.
        /// </summary>
        public static string strFEMCalc45 {
            get {
                return ResourceManager.GetString("strFEMCalc45", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Stahlkonstruktion ähnelt.
        /// </summary>
        public static string strFEMCalc46 {
            get {
                return ResourceManager.GetString("strFEMCalc46", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Isolator ähnelt.
        /// </summary>
        public static string strFEMCalc47 {
            get {
                return ResourceManager.GetString("strFEMCalc47", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kunststoff ähnelt.
        /// </summary>
        public static string strFEMCalc48 {
            get {
                return ResourceManager.GetString("strFEMCalc48", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Luftsäcke (20mm) ähnelt.
        /// </summary>
        public static string strFEMCalc49 {
            get {
                return ResourceManager.GetString("strFEMCalc49", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schmuckelement ähnelt.
        /// </summary>
        public static string strFEMCalc5 {
            get {
                return ResourceManager.GetString("strFEMCalc5", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Weichfaserplatte ähnelt.
        /// </summary>
        public static string strFEMCalc50 {
            get {
                return ResourceManager.GetString("strFEMCalc50", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Polystyrol-Partikelschaum ähnelt.
        /// </summary>
        public static string strFEMCalc51 {
            get {
                return ResourceManager.GetString("strFEMCalc51", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Perfobleche ähnelt.
        /// </summary>
        public static string strFEMCalc52 {
            get {
                return ResourceManager.GetString("strFEMCalc52", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dampfbrems-/ Mehrschichtleichtbauplatten ähnelt.
        /// </summary>
        public static string strFEMCalc53 {
            get {
                return ResourceManager.GetString("strFEMCalc53", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Poraver ähnelt.
        /// </summary>
        public static string strFEMCalc54 {
            get {
                return ResourceManager.GetString("strFEMCalc54", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Siliciumdioxidpulver ähnelt.
        /// </summary>
        public static string strFEMCalc55 {
            get {
                return ResourceManager.GetString("strFEMCalc55", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Feinkleber Polymerkunststoff ähnelt.
        /// </summary>
        public static string strFEMCalc56 {
            get {
                return ResourceManager.GetString("strFEMCalc56", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einfach-Isolierglas ähnelt.
        /// </summary>
        public static string strFEMCalc57 {
            get {
                return ResourceManager.GetString("strFEMCalc57", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gläser SZR2x24,16 ähnelt.
        /// </summary>
        public static string strFEMCalc58 {
            get {
                return ResourceManager.GetString("strFEMCalc58", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gläser SZR2x16 ähnelt.
        /// </summary>
        public static string strFEMCalc59 {
            get {
                return ResourceManager.GetString("strFEMCalc59", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Isolierverglasung ähnelt.
        /// </summary>
        public static string strFEMCalc6 {
            get {
                return ResourceManager.GetString("strFEMCalc6", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Perfopaneel ähnelt.
        /// </summary>
        public static string strFEMCalc60 {
            get {
                return ResourceManager.GetString("strFEMCalc60", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die poliertes Blech ähnelt.
        /// </summary>
        public static string strFEMCalc61 {
            get {
                return ResourceManager.GetString("strFEMCalc61", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Salzablagerungen ähnelt.
        /// </summary>
        public static string strFEMCalc62 {
            get {
                return ResourceManager.GetString("strFEMCalc62", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gewebe ähnelt.
        /// </summary>
        public static string strFEMCalc63 {
            get {
                return ResourceManager.GetString("strFEMCalc63", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fensterrahmen ähnelt.
        /// </summary>
        public static string strFEMCalc64 {
            get {
                return ResourceManager.GetString("strFEMCalc64", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Segelrahmen ähnelt.
        /// </summary>
        public static string strFEMCalc65 {
            get {
                return ResourceManager.GetString("strFEMCalc65", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Behangtextil ähnelt.
        /// </summary>
        public static string strFEMCalc66 {
            get {
                return ResourceManager.GetString("strFEMCalc66", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Falzverlust ähnelt.
        /// </summary>
        public static string strFEMCalc67 {
            get {
                return ResourceManager.GetString("strFEMCalc67", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fensterfront ähnelt.
        /// </summary>
        public static string strFEMCalc68 {
            get {
                return ResourceManager.GetString("strFEMCalc68", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rollladenführungsschiene ähnelt.
        /// </summary>
        public static string strFEMCalc69 {
            get {
                return ResourceManager.GetString("strFEMCalc69", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schutzwand ähnelt.
        /// </summary>
        public static string strFEMCalc7 {
            get {
                return ResourceManager.GetString("strFEMCalc7", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sturzkasten ähnelt.
        /// </summary>
        public static string strFEMCalc70 {
            get {
                return ResourceManager.GetString("strFEMCalc70", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schutzgitter ähnelt.
        /// </summary>
        public static string strFEMCalc71 {
            get {
                return ResourceManager.GetString("strFEMCalc71", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dichtung ähnelt.
        /// </summary>
        public static string strFEMCalc72 {
            get {
                return ResourceManager.GetString("strFEMCalc72", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rahmenteil ähnelt.
        /// </summary>
        public static string strFEMCalc73 {
            get {
                return ResourceManager.GetString("strFEMCalc73", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schweißverbindung ähnelt.
        /// </summary>
        public static string strFEMCalc74 {
            get {
                return ResourceManager.GetString("strFEMCalc74", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die U-Wert-Abschnitt ähnelt.
        /// </summary>
        public static string strFEMCalc75 {
            get {
                return ResourceManager.GetString("strFEMCalc75", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Laibungsblech ähnelt.
        /// </summary>
        public static string strFEMCalc76 {
            get {
                return ResourceManager.GetString("strFEMCalc76", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Falzverlust ähnelt.
        /// </summary>
        public static string strFEMCalc77 {
            get {
                return ResourceManager.GetString("strFEMCalc77", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fensterrahmen ähnelt.
        /// </summary>
        public static string strFEMCalc78 {
            get {
                return ResourceManager.GetString("strFEMCalc78", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rollladen - Paneele ähnelt.
        /// </summary>
        public static string strFEMCalc79 {
            get {
                return ResourceManager.GetString("strFEMCalc79", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Tür ähnelt.
        /// </summary>
        public static string strFEMCalc8 {
            get {
                return ResourceManager.GetString("strFEMCalc8", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Versteifungsprofile ähnelt.
        /// </summary>
        public static string strFEMCalc80 {
            get {
                return ResourceManager.GetString("strFEMCalc80", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unterkonstruktion ähnelt.
        /// </summary>
        public static string strFEMCalc81 {
            get {
                return ResourceManager.GetString("strFEMCalc81", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unterkonstruktion &lt;=60mm ähnelt.
        /// </summary>
        public static string strFEMCalc81a {
            get {
                return ResourceManager.GetString("strFEMCalc81a", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unterkonstruktion &gt;60mm und &lt;=90mm ähnelt.
        /// </summary>
        public static string strFEMCalc81b {
            get {
                return ResourceManager.GetString("strFEMCalc81b", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unterkonstruktion &gt;90mm ähnelt.
        /// </summary>
        public static string strFEMCalc81c {
            get {
                return ResourceManager.GetString("strFEMCalc81c", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Terrassenaufbau ähnelt.
        /// </summary>
        public static string strFEMCalc82 {
            get {
                return ResourceManager.GetString("strFEMCalc82", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Doppelboden ähnelt.
        /// </summary>
        public static string strFEMCalc83 {
            get {
                return ResourceManager.GetString("strFEMCalc83", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Hohlboden ähnelt.
        /// </summary>
        public static string strFEMCalc84 {
            get {
                return ResourceManager.GetString("strFEMCalc84", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dielung ähnelt.
        /// </summary>
        public static string strFEMCalc85 {
            get {
                return ResourceManager.GetString("strFEMCalc85", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Heizestrich ähnelt.
        /// </summary>
        public static string strFEMCalc86 {
            get {
                return ResourceManager.GetString("strFEMCalc86", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randstreifen ähnelt.
        /// </summary>
        public static string strFEMCalc87 {
            get {
                return ResourceManager.GetString("strFEMCalc87", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wärmedämmschicht ähnelt.
        /// </summary>
        public static string strFEMCalc88 {
            get {
                return ResourceManager.GetString("strFEMCalc88", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zwischenschicht ähnelt.
        /// </summary>
        public static string strFEMCalc89 {
            get {
                return ResourceManager.GetString("strFEMCalc89", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Holzlager. ähnelt.
        /// </summary>
        public static string strFEMCalc9 {
            get {
                return ResourceManager.GetString("strFEMCalc9", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ausgleichschicht ähnelt.
        /// </summary>
        public static string strFEMCalc90 {
            get {
                return ResourceManager.GetString("strFEMCalc90", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Trittschalldämmung ähnelt.
        /// </summary>
        public static string strFEMCalc91 {
            get {
                return ResourceManager.GetString("strFEMCalc91", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spannbetonplatte ähnelt.
        /// </summary>
        public static string strFEMCalc92 {
            get {
                return ResourceManager.GetString("strFEMCalc92", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Stahlblech ähnelt.
        /// </summary>
        public static string strFEMCalc93 {
            get {
                return ResourceManager.GetString("strFEMCalc93", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Hohldiele ähnelt.
        /// </summary>
        public static string strFEMCalc94 {
            get {
                return ResourceManager.GetString("strFEMCalc94", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Balken ähnelt.
        /// </summary>
        public static string strFEMCalc95 {
            get {
                return ResourceManager.GetString("strFEMCalc95", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schüttung Papier ähnelt.
        /// </summary>
        public static string strFEMCalc96 {
            get {
                return ResourceManager.GetString("strFEMCalc96", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Luftschichtt stehend ähnelt.
        /// </summary>
        public static string strFEMCalc97 {
            get {
                return ResourceManager.GetString("strFEMCalc97", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Luftschichtt liegend ähnelt.
        /// </summary>
        public static string strFEMCalc98 {
            get {
                return ResourceManager.GetString("strFEMCalc98", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Mauerpfeiler ähnelt.
        /// </summary>
        public static string strFEMCalc99 {
            get {
                return ResourceManager.GetString("strFEMCalc99", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Das Rechenkern ist nicht in der Lage gültige Ergebnisse
        ///anzugeben. Das Problem kann sein, ein falsches FEM-Netz oder eine unzureichend starken Hardware ist.
        ///Bitte stellen Sie sicher, ob die Eigenschaften der FEM-Netz (Elementtypen, Maximale Netzdichte
        ///etc.) oder ersetzen der Rechner Hardware und starten Sie die Berechnung erneut.
        /// </summary>
        public static string strFemCantSolve {
            get {
                return ResourceManager.GetString("strFemCantSolve", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Das Rechenkern ist nicht in der Lage gültige Ergebnisse
        ///anzugeben. Das Problem kann sein, ein falsches FEM-Netz oder eine unzureichend starken Hardware ist.
        ///Bitte stellen Sie sicher, ob die Eigenschaften der FEM-Netz (Elementtypen, Maximale Netzdichte
        ///etc.) oder ersetzen der Rechner Hardware und starten Sie die Berechnung erneut. ähnelt.
        /// </summary>
        public static string strFemCantSolve2 {
            get {
                return ResourceManager.GetString("strFemCantSolve2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die FEM Netz kann nicht erstellt werden. Bitte ändern Sie die FEM Einstellungen oder kontaktieren
        ///Sie Ihren Dienstleister. ähnelt.
        /// </summary>
        public static string strFemMeshCantCreate {
            get {
                return ResourceManager.GetString("strFemMeshCantCreate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eigenschaften füllen ähnelt.
        /// </summary>
        public static string strFillProperties {
            get {
                return ResourceManager.GetString("strFillProperties", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Das FVM Netz Konnte nicht erzeugt können, überprüfen Sie den Hausdurchgang Figur.
        /// </summary>
        public static string strFvmMeshCantCreate {
            get {
                return ResourceManager.GetString("strFvmMeshCantCreate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ges&amp;amp;amp;amp;amp;amp;amp;uuml;htes Umfeld eines PSI-Detailbildes erzeugen ähnelt.
        /// </summary>
        public static string strGenerateFemNet {
            get {
                return ResourceManager.GetString("strGenerateFemNet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Länge des Plans: &amp;lt; mit Randbedingung innen &amp;gt; (&amp;lt;Länge des Plans&amp;gt;) bzw. außen &amp;lt; mit der Randbedingung &amp;gt; (&amp;lt;Länge Kontur einen&amp;gt;) [m] ähnelt.
        /// </summary>
        public static string strGetUValueLengthPoint1 {
            get {
                return ResourceManager.GetString("strGetUValueLengthPoint1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die 		Länge an der ersten Profilseite: &amp;lt;&amp;lt;Länge&amp;gt;&amp;gt; bzw. an der zweiten Profilseite: &amp;lt;&amp;lt;Länge&amp;gt;&amp;gt; [m] ähnelt.
        /// </summary>
        public static string strGetUValueLengthPoint2 {
            get {
                return ResourceManager.GetString("strGetUValueLengthPoint2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Pfeile ähnelt.
        /// </summary>
        public static string strHeatFlowArrowElementPlural {
            get {
                return ResourceManager.GetString("strHeatFlowArrowElementPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Farben ähnelt.
        /// </summary>
        public static string strHeatFlowColorElementPlural {
            get {
                return ResourceManager.GetString("strHeatFlowColorElementPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Isotherme ähnelt.
        /// </summary>
        public static string strHeatFlowIsoElementPlural {
            get {
                return ResourceManager.GetString("strHeatFlowIsoElementPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wärmequelle ähnelt.
        /// </summary>
        public static string strHeatSourceEle {
            get {
                return ResourceManager.GetString("strHeatSourceEle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die der Wärmequelle ähnelt.
        /// </summary>
        public static string strHeatSourceGenitive {
            get {
                return ResourceManager.GetString("strHeatSourceGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die neue Wärmequelle einfügen ähnelt.
        /// </summary>
        public static string strHeatSourceHow1 {
            get {
                return ResourceManager.GetString("strHeatSourceHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wärmequellen ähnelt.
        /// </summary>
        public static string strHeatSourcePlural {
            get {
                return ResourceManager.GetString("strHeatSourcePlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wärmequelle ähnelt.
        /// </summary>
        public static string strHeatSourceSingular {
            get {
                return ResourceManager.GetString("strHeatSourceSingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Uw ähnelt.
        /// </summary>
        public static string strHeatTransferCoefficientShort {
            get {
                return ResourceManager.GetString("strHeatTransferCoefficientShort", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bitte schließen Sie die PsiTherm® CAA zuerst. ähnelt.
        /// </summary>
        public static string strHelpCAADone {
            get {
                return ResourceManager.GetString("strHelpCAADone", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SelvarenPsiTherm.pag ähnelt.
        /// </summary>
        public static string strHelpFile {
            get {
                return ResourceManager.GetString("strHelpFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Loch ähnelt.
        /// </summary>
        public static string strHole {
            get {
                return ResourceManager.GetString("strHole", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wählen Sie zunächst den Startpunkt der Linie aus. Danach einen weiteren, .... Abschließende beenden
        ///Sie die Eingabe mit einem Rechtsklick. ähnelt.
        /// </summary>
        public static string strHowLineNPoints {
            get {
                return ResourceManager.GetString("strHowLineNPoints", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zweite Position wählen. ähnelt.
        /// </summary>
        public static string strHowLineTwoPoints {
            get {
                return ResourceManager.GetString("strHowLineTwoPoints", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die die Datei existiert nicht. ähnelt.
        /// </summary>
        public static string strIsNotExist {
            get {
                return ResourceManager.GetString("strIsNotExist", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Art der Randbedingung ähnelt.
        /// </summary>
        public static string strKindOfBoundary {
            get {
                return ResourceManager.GetString("strKindOfBoundary", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Warning: Das berechsnete Ergebnis ist nicht aktuellen!
        ///Um aktuelle Ergebis wird dringend eine neue Berechnung durchgeführt werden, bevor Sie das Alarm.
        /// </summary>
        public static string strL2dNewCalcularionIsRequired {
            get {
                return ResourceManager.GetString("strL2dNewCalcularionIsRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lambda ähnelt.
        /// </summary>
        public static string strLambda {
            get {
                return ResourceManager.GetString("strLambda", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Legenden in PSI-Detail ähnelt.
        /// </summary>
        public static string strLegends {
            get {
                return ResourceManager.GetString("strLegends", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es ist keine Unternehmens Lizenz verfügbar. ähnelt.
        /// </summary>
        public static string strLicenseLowerEnterprise {
            get {
                return ResourceManager.GetString("strLicenseLowerEnterprise", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es ist keine Profi-Lizenz verfügbar. ähnelt.
        /// </summary>
        public static string strLicenseLowerProfessionel {
            get {
                return ResourceManager.GetString("strLicenseLowerProfessionel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Module &lt;&lt;&lt;szModulName&gt;&gt;&gt; benötigt eine Unternehmens-Lizenz.ähnelt.
        /// </summary>
        public static string strLicenseModuleLowerEnterprise {
            get {
                return ResourceManager.GetString("strLicenseModuleLowerEnterprise", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Module &lt;&lt;&lt;szModulName&gt;&gt;&gt; benötigt eine Profi-Lizenz. ähnelt.
        /// </summary>
        public static string strLicenseModuleLowerProfessionel {
            get {
                return ResourceManager.GetString("strLicenseModuleLowerProfessionel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Linieneigenschaften in PSI-Detail ähnelt.
        /// </summary>
        public static string strLineProperties {
            get {
                return ResourceManager.GetString("strLineProperties", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Projekt ähnelt.
        /// </summary>
        public static string strMainCategoryName {
            get {
                return ResourceManager.GetString("strMainCategoryName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die im Bibliothek existiert noch nicht ein Material mit demselben Name ähnelt.
        /// </summary>
        public static string strMaterial {
            get {
                return ResourceManager.GetString("strMaterial", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Materiallegenden ähnelt.
        /// </summary>
        public static string strMaterialLegend {
            get {
                return ResourceManager.GetString("strMaterialLegend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die [W/(mK)] ähnelt.
        /// </summary>
        public static string strMaterialLegendLambda {
            get {
                return ResourceManager.GetString("strMaterialLegendLambda", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Liste der zur Verfügung stehenden Legenden ähnelt.
        /// </summary>
        public static string strMaterialLegendPlural {
            get {
                return ResourceManager.GetString("strMaterialLegendPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die die kleinste Knotenabstand ähnelt.
        /// </summary>
        public static string strMeshDensity {
            get {
                return ResourceManager.GetString("strMeshDensity", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die mindest Wärmeschutz ähnelt.
        /// </summary>
        public static string strMinHeatProtection {
            get {
                return ResourceManager.GetString("strMinHeatProtection", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die BBSR FASSADE DATEN (*.BBX) ähnelt.
        /// </summary>
        public static string strModuleBB2FileDescription {
            get {
                return ResourceManager.GetString("strModuleBB2FileDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SelvarenStruct® BBSR FASSADE DATEN (*.BBX) ähnelt.
        /// </summary>
        public static string strModuleBB2Format {
            get {
                return ResourceManager.GetString("strModuleBB2Format", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unbekannt ähnelt.
        /// </summary>
        public static string strModuleBB2Unknown {
            get {
                return ResourceManager.GetString("strModuleBB2Unknown", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die reale Geometrie  ähnelt.
        /// </summary>
        public static string strModuleCalcTypeRealGeometry {
            get {
                return ResourceManager.GetString("strModuleCalcTypeRealGeometry", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Referenzgeometrie ähnelt.
        /// </summary>
        public static string strModuleCalcTypeReference {
            get {
                return ResourceManager.GetString("strModuleCalcTypeReference", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die rahmenmaterial ähnelt.
        /// </summary>
        public static string strModuleFrameMat {
            get {
                return ResourceManager.GetString("strModuleFrameMat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Holz ähnelt.
        /// </summary>
        public static string strModuleFrameMat1 {
            get {
                return ResourceManager.GetString("strModuleFrameMat1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kunststoff ähnelt.
        /// </summary>
        public static string strModuleFrameMat2 {
            get {
                return ResourceManager.GetString("strModuleFrameMat2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rahmen-Art ähnelt.
        /// </summary>
        public static string strModuleFrameTyp {
            get {
                return ResourceManager.GetString("strModuleFrameTyp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die fügen Sie der Module ähnelt.
        /// </summary>
        public static string strModuleGenitive {
            get {
                return ResourceManager.GetString("strModuleGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Module einfügen ähnelt.
        /// </summary>
        public static string strModuleInsert {
            get {
                return ResourceManager.GetString("strModuleInsert", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fensterbrüstungen ähnelt.
        /// </summary>
        public static string strModuleParapet {
            get {
                return ResourceManager.GetString("strModuleParapet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Module ähnelt.
        /// </summary>
        public static string strModulePlural {
            get {
                return ResourceManager.GetString("strModulePlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Module Eigenschaften ähnelt.
        /// </summary>
        public static string strModuleProperties {
            get {
                return ResourceManager.GetString("strModuleProperties", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die die PSI-Detaileigenschaften ähnelt.
        /// </summary>
        public static string strModuleSingular {
            get {
                return ResourceManager.GetString("strModuleSingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es kann nur eine BBSR-Berechnungsart in einen Wärmebrücken-Detail einfügen. ähnelt.
        /// </summary>
        public static string strModuleTypBB2 {
            get {
                return ResourceManager.GetString("strModuleTypBB2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es kann nur selbstgemäße Module eingefügt werden. ähnelt.
        /// </summary>
        public static string strModuleTypOwn {
            get {
                return ResourceManager.GetString("strModuleTypOwn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Stur ähnelt.
        /// </summary>
        public static string strModuleWindowLintel {
            get {
                return ResourceManager.GetString("strModuleWindowLintel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fensterlaibung ähnelt.
        /// </summary>
        public static string strModuleWindowReveal {
            get {
                return ResourceManager.GetString("strModuleWindowReveal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Mehrere Randbedingungenlegenden werden nicht unterstützt. ähnelt.
        /// </summary>
        public static string strMsgOnlyOneBoundaryLegend {
            get {
                return ResourceManager.GetString("strMsgOnlyOneBoundaryLegend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Nur eine Farbskala kann pro PSI-Detailbild verwendet werden. Entweder wird die neue Farbskala
        ///dem bestehenden hinzugefügt oder die alte Farbskala ersetzt werden soll. ähnelt.
        /// </summary>
        public static string strMsgOnlyOneColorBarIsPosibility {
            get {
                return ResourceManager.GetString("strMsgOnlyOneColorBarIsPosibility", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Nur eine Materiallegende kann pro PSI-Detailbild verwendet werden. Entweder wird die neue Legende
        ///der bestehenden hinzugefügt oder der vorhandenen Legende soll ersetzt werden ähnelt.
        /// </summary>
        public static string strMsgOnlyOneMaterialLegend {
            get {
                return ResourceManager.GetString("strMsgOnlyOneMaterialLegend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;b&gt;Schritt 1 - Temperaturangabe für Randbedingungen innen&lt;/b&gt;&lt;br&gt;Bitte geben Sie die Lufttemperatur für alle Randbedingungen innen an.&lt;br&gt;Diese Temperatur sollte mit der verwendeten Lufttemperatur für die Randbedingungen außen übereinstimmen. ähnelt.
        /// </summary>
        public static string strMultiTempCalcStep1Note1 {
            get {
                return ResourceManager.GetString("strMultiTempCalcStep1Note1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;b&gt;Schritt 1 - Temperaturangabe für Randbedingungen innen&lt;/b&gt;&lt;br&gt;Hinweis: Falls ein Zeilenumbruch angegeben wird, bleiben die Temperaturen in der Spalte erhalten. D.h. durch Angabe von zwei Temperaturen durch einen Zeilenumbruch wäre die Anforderung an die Temperaturangabe erfüllt. ähnelt.
        /// </summary>
        public static string strMultiTempCalcStep1Note2 {
            get {
                return ResourceManager.GetString("strMultiTempCalcStep1Note2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;b&gt;Schritt 1 - Temperaturangabe für Randbedingungen innen&lt;/b&gt;&lt;br&gt;Es können sowohl PSI-Detail-Randlinien als auch einzelne Wärmebrücken-Module zur Temperaturangabe ausgewählt werden. В ähnelt.
        /// </summary>
        public static string strMultiTempCalcStep1Note3 {
            get {
                return ResourceManager.GetString("strMultiTempCalcStep1Note3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;b&gt;Schritt 2 - Temperaturangabe für Randbedingungen außen&lt;/b&gt;&lt;br&gt;Bitte geben Sie die Lufttemperatur für alle Randbedingungen außen an.&lt;br&gt; ähnelt.
        /// </summary>
        public static string strMultiTempCalcStep2Note1 {
            get {
                return ResourceManager.GetString("strMultiTempCalcStep2Note1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;b&gt;Schritt 2 - Temperaturangabe für Randbedingungen außen&lt;/b&gt;&lt;br&gt;Hinweis: Falls ein Zeilenumbruch angegeben wird, bleiben die Temperaturen in der Spalte erhalten. D.h. durch Angabe von zwei Temperaturen durch einen Zeilenumbruch wäre die Anforderung an die Temperaturangabe erfüllt. ähnelt.
        /// </summary>
        public static string strMultiTempCalcStep2Note2 {
            get {
                return ResourceManager.GetString("strMultiTempCalcStep2Note2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;b&gt;Schritt 2 - Temperaturangabe für Randbedingungen außen&lt;/b&gt;&lt;br&gt;Es können sowohl PSI-Detail-Randlinien als auch einzelne Wärmebrücken-Module zur Temperaturangabe ausgewählt werden. ähnelt.
        /// </summary>
        public static string strMultiTempCalcStep2Note3 {
            get {
                return ResourceManager.GetString("strMultiTempCalcStep2Note3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Mehrfachtemperaturberechnung ähnelt.
        /// </summary>
        public static string strMultiTempCalculation {
            get {
                return ResourceManager.GetString("strMultiTempCalculation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schritt  ähnelt.
        /// </summary>
        public static string strMultiTempCalculationStep {
            get {
                return ResourceManager.GetString("strMultiTempCalculationStep", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die von   ähnelt.
        /// </summary>
        public static string strMultiTempCalculationToCntStep {
            get {
                return ResourceManager.GetString("strMultiTempCalculationToCntStep", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eine vorhandene Berechnung müssen Sie erst löschen, bevor Sie den Gerechnung Ihrer neuen ähnelt.
        ///PSI-Detail-Änderungen starten ... ähnelt.
        /// </summary>
        public static string strNewCalculationIsRequired {
            get {
                return ResourceManager.GetString("strNewCalculationIsRequired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Setzen neuer Wärmebrücken-Detail ähnelt.
        /// </summary>
        public static string strNewPsiThermDetail {
            get {
                return ResourceManager.GetString("strNewPsiThermDetail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neu Thermal BridgeView einfügen ähnelt.
        /// </summary>
        public static string strNewPsiThermDetailView {
            get {
                return ResourceManager.GetString("strNewPsiThermDetailView", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es wurde kein Wärmestrom für den Ansichtskasten nach der Berechnung gefunden! ähnelt.
        /// </summary>
        public static string strNoHeatFlowAfterCalculation {
            get {
                return ResourceManager.GetString("strNoHeatFlowAfterCalculation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bitte wählen Sie nur eine Berechnungsart vom Typ PSI-Wert aus! ähnelt.
        /// </summary>
        public static string strOnlyEffectiveValueCalculationsPsi {
            get {
                return ResourceManager.GetString("strOnlyEffectiveValueCalculationsPsi", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bilddarstellung von Randlinien ähnelt.
        /// </summary>
        public static string strPictureBoundary {
            get {
                return ResourceManager.GetString("strPictureBoundary", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bildde rstellung Gradient ähnelt.
        /// </summary>
        public static string strPictureGradient {
            get {
                return ResourceManager.GetString("strPictureGradient", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bilddarstellung schraffiert ähnelt.
        /// </summary>
        public static string strPictureHatched {
            get {
                return ResourceManager.GetString("strPictureHatched", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bilddarstellung Temperaturlinien ähnelt.
        /// </summary>
        public static string strPictureHeatFlow {
            get {
                return ResourceManager.GetString("strPictureHeatFlow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bilddarstellung Isothermen ähnelt.
        /// </summary>
        public static string strPictureIsotherm {
            get {
                return ResourceManager.GetString("strPictureIsotherm", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Berechung hat keine Objekte definiert. Sie werden auf der nächsten Seite angeboten zu speichern. Hier geben
        ///Sie ein unverwechselbaren Namen für die Berechnung. Wenn Sie Module ausblenden, dann sie nicht intern berechnet. ähnelt.
        /// </summary>
        public static string strPictureSettingPropertyDlgText {
            get {
                return ResourceManager.GetString("strPictureSettingPropertyDlgText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI Detail Rand Bezeichnung platzieren ähnelt.
        /// </summary>
        public static string strPlaceBoundaryLegend {
            get {
                return ResourceManager.GetString("strPlaceBoundaryLegend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Position der Randbeschriftungsfläche wählen ähnelt.
        /// </summary>
        public static string strPlaceBoundaryLegendHow1 {
            get {
                return ResourceManager.GetString("strPlaceBoundaryLegendHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anzeige der Materiallegende ähnelt.
        /// </summary>
        public static string strPlaceMaterialLegend {
            get {
                return ResourceManager.GetString("strPlaceMaterialLegend", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einfügungspunkt wählen ähnelt.
        /// </summary>
        public static string strPlaceMaterialLegendHow1 {
            get {
                return ResourceManager.GetString("strPlaceMaterialLegendHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PsiTherm® Auswertung anzeigen starten ähnelt.
        /// </summary>
        public static string strPleaseSelectAPsiThermView {
            get {
                return ResourceManager.GetString("strPleaseSelectAPsiThermView", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Punkt des PSI-Detail -Ansicht / SelvarenStruct Anfang ähnelt.
        /// </summary>
        public static string strPointAtTheBeginning {
            get {
                return ResourceManager.GetString("strPointAtTheBeginning", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Punkt des PSI-Detail -Ansicht / SelvarenStruct, Ende ähnelt.
        /// </summary>
        public static string strPointAtTheEnd {
            get {
                return ResourceManager.GetString("strPointAtTheEnd", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bitte beachten Sie, dass die gewählte Polygon zu schneiden sich, um Selbst.
        ///Wählen Sie einen gültigen Polygon durch Setzen weniger Punkte. ähnelt.
        /// </summary>
        public static string strPolygonIsSelfIntersecting {
            get {
                return ResourceManager.GetString("strPolygonIsSelfIntersecting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bildausschnitt ähnelt.
        /// </summary>
        public static string strPrintBoxGenitive {
            get {
                return ResourceManager.GetString("strPrintBoxGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ansichtskästen ähnelt.
        /// </summary>
        public static string strPrintBoxPlural {
            get {
                return ResourceManager.GetString("strPrintBoxPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die drittes Element: Oberer linke Position wählen ähnelt.
        /// </summary>
        public static string strPrintBoxRectHow1 {
            get {
                return ResourceManager.GetString("strPrintBoxRectHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ansichtskasten ähnelt.
        /// </summary>
        public static string strPrintBoxSingular {
            get {
                return ResourceManager.GetString("strPrintBoxSingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kein Randtyp ähnelt.
        /// </summary>
        public static string strPrintoutBoundaryTypUnknow {
            get {
                return ResourceManager.GetString("strPrintoutBoundaryTypUnknow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PsiTherm Ausdruck ähnelt.
        /// </summary>
        public static string strPrintoutCalculation {
            get {
                return ResourceManager.GetString("strPrintoutCalculation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PsiTherm Projekte ähnelt.
        /// </summary>
        public static string strProjectStartCategorieName {
            get {
                return ResourceManager.GetString("strProjectStartCategorieName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die keine PSI-Detail-Elemente können nicht berechnet werden. ähnelt.
        /// </summary>
        public static string strPsiCalcNoDetail {
            get {
                return ResourceManager.GetString("strPsiCalcNoDetail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI-Detail kann nicht mit Oberbauteilrechteck oder Oberbauteilpolygone gerechnet werden ähnelt.
        /// </summary>
        public static string strPsiCalcNoSuperElements {
            get {
                return ResourceManager.GetString("strPsiCalcNoSuperElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die die kleinste Knotenabstand ist zu klein. Eine Berechnung wird nicht möglich sein. Die Einstellungen
        ///für Netzeigenschaften müssen Sie anpassen. Klicken Sie auf &quot;Netzgenerierung für PSI-Detail&quot; ähnelt.
        /// </summary>
        public static string strPsiCalcToManyElements {
            get {
                return ResourceManager.GetString("strPsiCalcToManyElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Farbfläche den Temperaturen Wert ähnelt.
        /// </summary>
        public static string strPsiColorElement {
            get {
                return ResourceManager.GetString("strPsiColorElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bilddarstellungen für Temperaturfarben ähnelt.
        /// </summary>
        public static string strPsiColorElementPlural {
            get {
                return ResourceManager.GetString("strPsiColorElementPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Temperaturlinien ähnelt.
        /// </summary>
        public static string strPsiIsoElement {
            get {
                return ResourceManager.GetString("strPsiIsoElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bilddarstellung für Temperaturlinien ähnelt.
        /// </summary>
        public static string strPsiIsoElementPlural {
            get {
                return ResourceManager.GetString("strPsiIsoElementPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI-Detail-Eigenschaften ähnelt.
        /// </summary>
        public static string strPsiModuleProps {
            get {
                return ResourceManager.GetString("strPsiModuleProps", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Elementnetz ähnelt.
        /// </summary>
        public static string strPsiNetElement {
            get {
                return ResourceManager.GetString("strPsiNetElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Elementnetze ähnelt.
        /// </summary>
        public static string strPsiNetElementPlural {
            get {
                return ResourceManager.GetString("strPsiNetElementPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ansichtskasten ähnelt.
        /// </summary>
        public static string strPsiPrintBoxElement {
            get {
                return ResourceManager.GetString("strPsiPrintBoxElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ansichtskästen ähnelt.
        /// </summary>
        public static string strPsiPrintBoxElementPlural {
            get {
                return ResourceManager.GetString("strPsiPrintBoxElementPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Temperaturen ähnelt.
        /// </summary>
        public static string strPsiTemp {
            get {
                return ResourceManager.GetString("strPsiTemp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PsiTherm® 8 Release 000 (Built on {0}) ähnelt.
        /// </summary>
        public static string strPsiTermProgramInfo {
            get {
                return ResourceManager.GetString("strPsiTermProgramInfo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI-Detail-Objekt ähnelt.
        /// </summary>
        public static string strPsiThermDetailElement {
            get {
                return ResourceManager.GetString("strPsiThermDetailElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die psi-Wert ähnelt.
        /// </summary>
        public static string strPsiValue {
            get {
                return ResourceManager.GetString("strPsiValue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Referenzmodule ähnelt.
        /// </summary>
        public static string strReferenceModules {
            get {
                return ResourceManager.GetString("strReferenceModules", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Raumluft ähnelt.
        /// </summary>
        public static string strRoom {
            get {
                return ResourceManager.GetString("strRoom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lokale Daten können nicht gespeichert werden da keine Berechnung existiert. ähnelt.
        /// </summary>
        public static string strSavingIsNotPossibleNoCalculation {
            get {
                return ResourceManager.GetString("strSavingIsNotPossibleNoCalculation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schematische Darstellung  ähnelt.
        /// </summary>
        public static string strSchematicRep {
            get {
                return ResourceManager.GetString("strSchematicRep", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Doppel-T ähnelt.
        /// </summary>
        public static string strShape2DdoubleT {
            get {
                return ResourceManager.GetString("strShape2DdoubleT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Mitte, da das große Radius wählen ähnelt.
        /// </summary>
        public static string strShape2DEllipse {
            get {
                return ResourceManager.GetString("strShape2DEllipse", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberer Radius, linke Ecke wählen ähnelt.
        /// </summary>
        public static string strShape2DRect {
            get {
                return ResourceManager.GetString("strShape2DRect", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Materialdatenbank anzeigen ähnelt.
        /// </summary>
        public static string strShowMaterialDataBase {
            get {
                return ResourceManager.GetString("strShowMaterialDataBase", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Berechnung erzeugen ähnelt.
        /// </summary>
        public static string strStartCalculation {
            get {
                return ResourceManager.GetString("strStartCalculation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Mehrfachtemperaturberechnung starten ähnelt.
        /// </summary>
        public static string strStartMultiTempCalculation {
            get {
                return ResourceManager.GetString("strStartMultiTempCalculation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wärmequelle ändern ähnelt.
        /// </summary>
        public static string strStatusToolHeatSource {
            get {
                return ResourceManager.GetString("strStatusToolHeatSource", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unterkonstruktion OberBauteilPolygon/-Rechteck ändern ähnelt.
        /// </summary>
        public static string strStatusToolSuperCrossSec {
            get {
                return ResourceManager.GetString("strStatusToolSuperCrossSec", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Summe_Psi= ähnelt.
        /// </summary>
        public static string strSumL2D {
            get {
                return ResourceManager.GetString("strSumL2D", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Summe_Psi= ähnelt.
        /// </summary>
        public static string strSumUValue {
            get {
                return ResourceManager.GetString("strSumUValue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unterkonstruktion Eigenschaften ähnelt.
        /// </summary>
        public static string strSuperCrossProperties {
            get {
                return ResourceManager.GetString("strSuperCrossProperties", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteil-Rechteck- oder Polygonspitze ähnelt.
        /// </summary>
        public static string strSuperCrossSecEle {
            get {
                return ResourceManager.GetString("strSuperCrossSecEle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die der Unterkonstruktion ähnelt.
        /// </summary>
        public static string strSuperCrossSecGenitive {
            get {
                return ResourceManager.GetString("strSuperCrossSecGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die 2. Punkt wählen ähnelt.
        /// </summary>
        public static string strSuperCrossSecHow1 {
            get {
                return ResourceManager.GetString("strSuperCrossSecHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unterkonstruktionen ähnelt.
        /// </summary>
        public static string strSuperCrossSecPlural {
            get {
                return ResourceManager.GetString("strSuperCrossSecPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unterkonstruktion ähnelt.
        /// </summary>
        public static string strSuperCrossSecSingular {
            get {
                return ResourceManager.GetString("strSuperCrossSecSingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bezeichnung für das Oberbauteil für die f-Rsi-Wertberechnung im Namen ähnelt.
        /// </summary>
        public static string strSuperEleField {
            get {
                return ResourceManager.GetString("strSuperEleField", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteilpolygon ähnelt.
        /// </summary>
        public static string strSuperElePoly {
            get {
                return ResourceManager.GetString("strSuperElePoly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die des Oberbauteilpolygonß ähnelt.
        /// </summary>
        public static string strSuperElePolyGenitive {
            get {
                return ResourceManager.GetString("strSuperElePolyGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wählen Sie zunächst den Startpunkt  des Polygons aus. Danach einen weiteren, ... Abschließende
        ///wählen Sie den letzten Punkt und  beenden Sie die Eingabe mit einem Rechtsklick.. ähnelt.
        /// </summary>
        public static string strSuperElePolyHow1 {
            get {
                return ResourceManager.GetString("strSuperElePolyHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteilpolygone ähnelt.
        /// </summary>
        public static string strSuperElePolyPlural {
            get {
                return ResourceManager.GetString("strSuperElePolyPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteilpolygon ähnelt.
        /// </summary>
        public static string strSuperElePolySingular {
            get {
                return ResourceManager.GetString("strSuperElePolySingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteilrechteck ähnelt.
        /// </summary>
        public static string strSuperEleRect {
            get {
                return ResourceManager.GetString("strSuperEleRect", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die des Oberbauteilrechteckß ähnelt.
        /// </summary>
        public static string strSuperEleRectGenitive {
            get {
                return ResourceManager.GetString("strSuperEleRectGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wählen Sie zunächst den Mittelpunkt des Rechtecks wählen. Danach ziehen Sieden Punkt auf das Ende
        ///von eine der beiden Seiten oder auf die Ecke des Rechtecks. Die Eingabe wird mit Freigabe der linken Maustaste abgeschlossen. ähnelt.
        /// </summary>
        public static string strSuperEleRectHow1 {
            get {
                return ResourceManager.GetString("strSuperEleRectHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteilrechtecke ähnelt.
        /// </summary>
        public static string strSuperEleRectPlural {
            get {
                return ResourceManager.GetString("strSuperEleRectPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteilrechteck ähnelt.
        /// </summary>
        public static string strSuperEleRectSingular {
            get {
                return ResourceManager.GetString("strSuperEleRectSingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Temperaturmarke ähnelt.
        /// </summary>
        public static string strTemperature {
            get {
                return ResourceManager.GetString("strTemperature", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Temperaturmarke ähnelt.
        /// </summary>
        public static string strTemperatureLabelElement {
            get {
                return ResourceManager.GetString("strTemperatureLabelElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die der Temperaturangabe ähnelt.
        /// </summary>
        public static string strTemperatureLabelElementGenitive {
            get {
                return ResourceManager.GetString("strTemperatureLabelElementGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Temperaturangaben ähnelt.
        /// </summary>
        public static string strTemperatureLabelElementPlural {
            get {
                return ResourceManager.GetString("strTemperatureLabelElementPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Temperaturangabe ähnelt.
        /// </summary>
        public static string strTemperatureLabelElementSingular {
            get {
                return ResourceManager.GetString("strTemperatureLabelElementSingular", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einfügungspunkt der Temperaturangabe wählen ähnelt.
        /// </summary>
        public static string strTemperatureLabelHow1 {
            get {
                return ResourceManager.GetString("strTemperatureLabelHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bau-Details ähnelt.
        /// </summary>
        public static string strTextVarDescipt {
            get {
                return ResourceManager.GetString("strTextVarDescipt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die fRsi ähnelt.
        /// </summary>
        public static string strTextVarFRSIVal {
            get {
                return ResourceManager.GetString("strTextVarFRSIVal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lage ähnelt.
        /// </summary>
        public static string strTextVarPosition {
            get {
                return ResourceManager.GetString("strTextVarPosition", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Psi-Wert ähnelt.
        /// </summary>
        public static string strTextVarPSIVal {
            get {
                return ResourceManager.GetString("strTextVarPSIVal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anmerkung 1 ähnelt.
        /// </summary>
        public static string strTextVarRemark1 {
            get {
                return ResourceManager.GetString("strTextVarRemark1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anmerkung 2 ähnelt.
        /// </summary>
        public static string strTextVarRemark2 {
            get {
                return ResourceManager.GetString("strTextVarRemark2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anmerkung 3 ähnelt.
        /// </summary>
        public static string strTextVarRemark3 {
            get {
                return ResourceManager.GetString("strTextVarRemark3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anmerkung 4 ähnelt.
        /// </summary>
        public static string strTextVarRemark4 {
            get {
                return ResourceManager.GetString("strTextVarRemark4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Datei: ähnelt.
        /// </summary>
        public static string strTheFile {
            get {
                return ResourceManager.GetString("strTheFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wärmebrücke ähnelt.
        /// </summary>
        public static string strThermalBridge {
            get {
                return ResourceManager.GetString("strThermalBridge", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Diese Funktion sollte in SelvarenStructMesh implementiert werden. Derzeit ist sie in SelvarenStruct
        ///implementiert. ähnelt.
        /// </summary>
        public static string strThisFeatureWasNotImplemented {
            get {
                return ResourceManager.GetString("strThisFeatureWasNotImplemented", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dieses Feature wurde nicht in den Standard [S15020-6:2011] implementiert. ähnelt.
        /// </summary>
        public static string strThisFeatureWasNotInStandard {
            get {
                return ResourceManager.GetString("strThisFeatureWasNotInStandard", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die an Luft ähnelt.
        /// </summary>
        public static string strToolBoundaryFree {
            get {
                return ResourceManager.GetString("strToolBoundaryFree", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randlinie an Luft rückgängig ähnelt.
        /// </summary>
        public static string strToolBoundaryFreeUndo {
            get {
                return ResourceManager.GetString("strToolBoundaryFreeUndo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randlinie innen ähnelt.
        /// </summary>
        public static string strToolBoundaryInside {
            get {
                return ResourceManager.GetString("strToolBoundaryInside", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randlinie innen rückgängig ähnelt.
        /// </summary>
        public static string strToolBoundaryInsideUndo {
            get {
                return ResourceManager.GetString("strToolBoundaryInsideUndo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randlinie außen ähnelt.
        /// </summary>
        public static string strToolBoundaryOutside {
            get {
                return ResourceManager.GetString("strToolBoundaryOutside", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Randlinie außen rückgängig ähnelt.
        /// </summary>
        public static string strToolBoundaryOutsideUndo {
            get {
                return ResourceManager.GetString("strToolBoundaryOutsideUndo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Farbskala rückgängig ähnelt.
        /// </summary>
        public static string strToolColorBarOnePointUndo {
            get {
                return ResourceManager.GetString("strToolColorBarOnePointUndo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wärmequelle rückgängig ähnelt.
        /// </summary>
        public static string strToolHeatSourceUndo {
            get {
                return ResourceManager.GetString("strToolHeatSourceUndo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteil-Rechteck- oder Polygonspitze rückgängig ähnelt.
        /// </summary>
        public static string strToolSuperCrossSecUndo {
            get {
                return ResourceManager.GetString("strToolSuperCrossSecUndo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteilpolygon rückgängig ähnelt.
        /// </summary>
        public static string strToolSuperElePolyUndo {
            get {
                return ResourceManager.GetString("strToolSuperElePolyUndo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Oberbauteilrechteck rückgängig ähnelt.
        /// </summary>
        public static string strToolSuperEleRectUndo {
            get {
                return ResourceManager.GetString("strToolSuperEleRectUndo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Disallowed Zeichen ähnelt.
        /// </summary>
        public static string strToolTipDisallowedChar {
            get {
                return ResourceManager.GetString("strToolTipDisallowedChar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dieser Button aktiviert die Mehrfachberechnung.
        ///Die Mehrfachberechnung bietet die Möglichkeit verschiedene Temperaturen für unterschiedliche Ränder aus beliebigen
        ///PSI-Detailbilder anzugeben. Die Berechnung wird für viele verschiedene Temperaturkombinationen durchgeführt ähnelt.
        /// </summary>
        public static string strTooltipPsiMultitemp {
            get {
                return ResourceManager.GetString("strTooltipPsiMultitemp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Beschriebene Ansichtskasten einfügen ähnelt.
        /// </summary>
        public static string strTxtCreateDetailViewBox {
            get {
                return ResourceManager.GetString("strTxtCreateDetailViewBox", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Beschriftete Ansichtskasten erzeugen ähnelt.
        /// </summary>
        public static string strTxtCreateDetailViewBoxWithBoundarys {
            get {
                return ResourceManager.GetString("strTxtCreateDetailViewBoxWithBoundarys", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die [W/mK] ähnelt.
        /// </summary>
        public static string strUnitL2D {
            get {
                return ResourceManager.GetString("strUnitL2D", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Überprüfung der Benutzereingabe ähnelt.
        /// </summary>
        public static string strUserValidationTitle {
            get {
                return ResourceManager.GetString("strUserValidationTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die U-Wert-Berechnung ähnelt.
        /// </summary>
        public static string strUValueDialog {
            get {
                return ResourceManager.GetString("strUValueDialog", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fensterprofillänge darf nicht 0 m sein. ähnelt.
        /// </summary>
        public static string strUValueLenghtZero {
            get {
                return ResourceManager.GetString("strUValueLenghtZero", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die U-Wert-Schnitt.  ähnelt.
        /// </summary>
        public static string strUValueSectionElement {
            get {
                return ResourceManager.GetString("strUValueSectionElement", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fenster ähnelt.
        /// </summary>
        public static string strUValueSectionElementPlural {
            get {
                return ResourceManager.GetString("strUValueSectionElementPlural", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die U-Wert-Abschnitt rückgängig ähnelt.
        /// </summary>
        public static string strUValueSectionElementUndo {
            get {
                return ResourceManager.GetString("strUValueSectionElementUndo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Obere linke Position wählen ähnelt.
        /// </summary>
        public static string strUValueSectionHow1 {
            get {
                return ResourceManager.GetString("strUValueSectionHow1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;b&gt;Schritt 1 - Anzahl der zu berücksichtigenden Bodenplatten&lt;/b&gt;&lt;br&gt;Bitte wählen Sie die unrelevant werdenden Bodenplatten aus.&lt;/br&gt; ähnelt.
        /// </summary>
        public static string strWallSoleCalcStep1Note1 {
            get {
                return ResourceManager.GetString("strWallSoleCalcStep1Note1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;b&gt;Schritt 1 - Anzahl der zu berücksichtigenden Bodenplatten&lt;/b&gt;&lt;br&gt;Hinweis: Falls ein Zeilenumbruch angegeben wird, bleiben die Temperaturen in der Spalte erhalten. D.h. durch Angabe von zwei Temperaturen durch einen Zeilenumbruch wäre die Anforderung an die Temperaturangabe erfüllt. ähnelt.
        /// </summary>
        public static string strWallSoleCalcStep1Note2 {
            get {
                return ResourceManager.GetString("strWallSoleCalcStep1Note2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;b&gt;Schritt 1 - Anzahl der zu berücksichtigenden Bodenplatten&lt;/b&gt;&lt;br&gt;Es können sowohl PSI-Detail-Randlinien als auch einzelne Wärmebrücken-Module zur Temperaturangabe ausgewählt werden. ähnelt.
        /// </summary>
        public static string strWallSoleCalcStep1Note3 {
            get {
                return ResourceManager.GetString("strWallSoleCalcStep1Note3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PSI-Wert als Fensterprofil gemäß Tabelle 6. ähnelt.
        /// </summary>
        public static string strWindosAsDIN4108 {
            get {
                return ResourceManager.GetString("strWindosAsDIN4108", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Einstellungen können Sie hier konfigurieren. Falls angegeben wird, dass ein Export im PsiTherm-Projekt vorhanden
        ///sein muss (zutreffend für  SelvarenSratchPad-Plug-In ä,BB2 und BBX) und ein neues Projekt angelegt wird, so wird es angeboten, das
        ///Projekt zu classifizieren. (Child Projektstruktur, was einfacher sein kann die Ergebnisse zu verwalten, als normale
        ///Projektstruktur). ähnelt.
        /// </summary>
        public static string strWorksSettingToolTip {
            get {
                return ResourceManager.GetString("strWorksSettingToolTip", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die An dieser Stelle müssen die Module &quot;von Außenraum&quot; oder &quot;am Außenrahmen&quot; sein. ähnelt.
        /// </summary>
        public static string strWrongModuleTyp {
            get {
                return ResourceManager.GetString("strWrongModuleTyp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Im Bibliothek existiert noch kein Material/Modul mit demselben Name. Prüfen Sie, ob Sie die Bibliothek eingestellt haben oder füllen Sie die neue Datenbank aus. ähnelt.
        /// </summary>
        public static string strWrongNumber {
            get {
                return ResourceManager.GetString("strWrongNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strBorderLegPage.
        /// </summary>
        public static string strBorderLegPage {
            get {
                return ResourceManager.GetString("strBorderLegPage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strClassificationBoundary.
        /// </summary>
        public static string strClassificationBoundary {
            get {
                return ResourceManager.GetString("strClassificationBoundary", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strClassificationSuperElements.
        /// </summary>
        public static string strClassificationSuperElements {
            get {
                return ResourceManager.GetString("strClassificationSuperElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strColorBarSetup.
        /// </summary>
        public static string strColorBarSetup {
            get {
                return ResourceManager.GetString("strColorBarSetup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strCommandGetGenISOPos.
        /// </summary>
        public static string strCommandGetGenISOPos {
            get {
                return ResourceManager.GetString("strCommandGetGenISOPos", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strCommandInsertExternBoundaryLine.
        /// </summary>
        public static string strCommandInsertExternBoundaryLine {
            get {
                return ResourceManager.GetString("strCommandInsertExternBoundaryLine", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strCommandWindowRect.
        /// </summary>
        public static string strCommandWindowRect {
            get {
                return ResourceManager.GetString("strCommandWindowRect", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strCyPsiThermHelp.
        /// </summary>
        public static string strCyPsiThermHelp {
            get {
                return ResourceManager.GetString("strCyPsiThermHelp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strDetailLbl.
        /// </summary>
        public static string strDetailLbl {
            get {
                return ResourceManager.GetString("strDetailLbl", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strGeometrieSetting.
        /// </summary>
        public static string strGeometrieSetting {
            get {
                return ResourceManager.GetString("strGeometrieSetting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strHeatSource.
        /// </summary>
        public static string strHeatSource {
            get {
                return ResourceManager.GetString("strHeatSource", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strHeatSourceHeadType1.
        /// </summary>
        public static string strHeatSourceHeadType1 {
            get {
                return ResourceManager.GetString("strHeatSourceHeadType1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strMatLegendCaption.
        /// </summary>
        public static string strMatLegendCaption {
            get {
                return ResourceManager.GetString("strMatLegendCaption", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strNewElementLbl.
        /// </summary>
        public static string strNewElementLbl {
            get {
                return ResourceManager.GetString("strNewElementLbl", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strPsiDetail.
        /// </summary>
        public static string strPsiDetail {
            get {
                return ResourceManager.GetString("strPsiDetail", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strToolTipUse.
        /// </summary>
        public static string strToolTipUse {
            get {
                return ResourceManager.GetString("strToolTipUse", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strToolTipUseNotAvailable.
        /// </summary>
        public static string strToolTipUseNotAvailable {
            get {
                return ResourceManager.GetString("strToolTipUseNotAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge für strUSctionProp.
        /// </summary>
        public static string strUSctionProp {
            get {
                return ResourceManager.GetString("strUSctionProp", resourceCulture);
            }
        }
    }
}
