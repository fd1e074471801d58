namespace Brivelin.CyCatalog.Resources {
    /// <summary>
    ///   Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    /// </summary>
    // Diese Klasse wurde von der StronglyTypedResourceBuilder automatisch generiert
    // -Klasse über ein Tool wie ResGen oder Visual Studio automatisch generiert.
    // Um Änderungen hinzuzufügen oder zu entfernen, bearbeiten Sie die .ResX-Datei und führen dann ResGen
    // mit der /str-Option erneut aus, oder Sie erstellen Ihr VS-Projekt neu.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Strings {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Strings() {
        }
        
        /// <summary>
        ///   Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Brivelin.CyCatalog.Resources.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        ///   Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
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
        ///   Sucht eine lokalisierte Zeichenfolge, die Möchten Sie tatsächlich &apos;{0}&apos; in den Katalog importieren? ähnelt.
        /// </summary>
        public static string msgConfirmChunkAdd {
            get {
                return ResourceManager.GetString("msgConfirmChunkAdd", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Importbestätigung ähnelt.
        /// </summary>
        public static string msgConfirmChunkAddTitle {
            get {
                return ResourceManager.GetString("msgConfirmChunkAddTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dieser Eintrag kommt bereits im Katalog vor. Bitte prüfen Sie! Treten weitere Fehler während der Registrierung auf, wird der Import abgebrochen! ähnelt.
        /// </summary>
        public static string msgDuplicateChunks {
            get {
                return ResourceManager.GetString("msgDuplicateChunks", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Jede Textur erhält die maximale Größe ({0} x {0}), sofern die Originalgröße nicht kleiner ist. ähnelt.
        /// </summary>
        public static string msgTextureSizeAssign {
            get {
                return ResourceManager.GetString("msgTextureSizeAssign", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Adresse aller Kategorien ähnelt.
        /// </summary>
        public static string strAddressAllCategories {
            get {
                return ResourceManager.GetString("strAddressAllCategories", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Alle Länder ähnelt.
        /// </summary>
        public static string strAllCountries {
            get {
                return ResourceManager.GetString("strAllCountries", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die [Alle Positionen] ähnelt.
        /// </summary>
        public static string strAllEntries {
            get {
                return ResourceManager.GetString("strAllEntries", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kategorien: ähnelt.
        /// </summary>
        public static string strCategories {
            get {
                return ResourceManager.GetString("strCategories", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Diese Zeichen sind bereits im Katalog vorhanden.\n\nBitte prüfen Sie! ähnelt.
        /// </summary>
        public static string strChunkExisting {
            get {
                return ResourceManager.GetString("strChunkExisting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Beschreibung des Eintrags: ähnelt.
        /// </summary>
        public static string strChunkInfoDescription {
            get {
                return ResourceManager.GetString("strChunkInfoDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Diese Zeichen sind im Katalog nicht vorhanden.\n\nBitte prüfen Sie! ähnelt.
        /// </summary>
        public static string strChunkNotExisting {
            get {
                return ResourceManager.GetString("strChunkNotExisting", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neue Zeichen hinzufügen ähnelt.
        /// </summary>
        public static string strChunkOperationAdd {
            get {
                return ResourceManager.GetString("strChunkOperationAdd", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Vorhandene Zeichen ersetzen, neue hinzufügen ähnelt.
        /// </summary>
        public static string strChunkOperationAddReplace {
            get {
                return ResourceManager.GetString("strChunkOperationAddReplace", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Keine Änderungen am Katalog vornehmen ähnelt.
        /// </summary>
        public static string strChunkOperationNone {
            get {
                return ResourceManager.GetString("strChunkOperationNone", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Vorhandene gleiche Zeichen entfernen ähnelt.
        /// </summary>
        public static string strChunkOperationRemove {
            get {
                return ResourceManager.GetString("strChunkOperationRemove", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Vorhandene gleiche Zeichen ersetzen ähnelt.
        /// </summary>
        public static string strChunkOperationReplace {
            get {
                return ResourceManager.GetString("strChunkOperationReplace", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Je nach PDF-Datei et. 5 und mehr MBytes ähnelt.
        /// </summary>
        public static string strChunkPDFDescription {
            get {
                return ResourceManager.GetString("strChunkPDFDescription", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Je nach Objekt et. 100KByte bis et. 2 Megabytes ähnelt.
        /// </summary>
        public static string strChunkSymbolDescription {
            get {
                return ResourceManager.GetString("strChunkSymbolDescription", resourceCulture);
            }
        }
        
        public static string strDefaultObjectCompany {
            get {
                return ResourceManager.GetString("strDefaultObjectCompany", resourceCulture);
            }
        }
        
        public static string strDefaultObjectCompanyLink {
            get {
                return ResourceManager.GetString("strDefaultObjectCompanyLink", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Internationales Forum und Vertrieb für CAD-3D ähnelt.
        /// </summary>
        public static string strDefaultObjectCompanyLinkText {
            get {
                return ResourceManager.GetString("strDefaultObjectCompanyLinkText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Snappunkt bearbeiten ähnelt.
        /// </summary>
        public static string strEditSnapPointTitle {
            get {
                return ResourceManager.GetString("strEditSnapPointTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eingebettete Datei ähnelt.
        /// </summary>
        public static string strEmbeddedFile {
            get {
                return ResourceManager.GetString("strEmbeddedFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Angestellt ähnelt.
        /// </summary>
        public static string strEmployed {
            get {
                return ResourceManager.GetString("strEmployed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefax ähnelt.
        /// </summary>
        public static string strFaxNumber {
            get {
                return ResourceManager.GetString("strFaxNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Informationen ähnelt.
        /// </summary>
        public static string strInformation {
            get {
                return ResourceManager.GetString("strInformation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Internetanschrift ähnelt.
        /// </summary>
        public static string strInternetAddress {
            get {
                return ResourceManager.GetString("strInternetAddress", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verzeichniseigenschaften ähnelt.
        /// </summary>
        public static string strMenuFolderProps {
            get {
                return ResourceManager.GetString("strMenuFolderProps", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Materialeigenschaften ähnelt.
        /// </summary>
        public static string strMenuMaterialProps {
            get {
                return ResourceManager.GetString("strMenuMaterialProps", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zeichen bearbeiten ähnelt.
        /// </summary>
        public static string strMenuObjectChunkEdit {
            get {
                return ResourceManager.GetString("strMenuObjectChunkEdit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zeicheneigenschaften ähnelt.
        /// </summary>
        public static string strMenuObjectProps {
            get {
                return ResourceManager.GetString("strMenuObjectProps", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Snappunkte bearbeiten ähnelt.
        /// </summary>
        public static string strMenuObjectSnapEdit {
            get {
                return ResourceManager.GetString("strMenuObjectSnapEdit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Texturgrößen zuweisen ähnelt.
        /// </summary>
        public static string strMenuTextureSizeAssign {
            get {
                return ResourceManager.GetString("strMenuTextureSizeAssign", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Nam:e ähnelt.
        /// </summary>
        public static string strNameWithColon {
            get {
                return ResourceManager.GetString("strNameWithColon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neuen Snappunkt hinzufügen ähnelt.
        /// </summary>
        public static string strNewSnapPointTitle {
            get {
                return ResourceManager.GetString("strNewSnapPointTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Keine Daten ähnelt.
        /// </summary>
        public static string strNoData {
            get {
                return ResourceManager.GetString("strNoData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kein Eintrag verfügbar ähnelt.
        /// </summary>
        public static string strNoEntriesAvailable {
            get {
                return ResourceManager.GetString("strNoEntriesAvailable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Artikel verfügbar ähnelt.
        /// </summary>
        public static string strNoEntriesAvailableShort {
            get {
                return ResourceManager.GetString("strNoEntriesAvailableShort", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die keine ähnelt.
        /// </summary>
        public static string strNoEntry {
            get {
                return ResourceManager.GetString("strNoEntry", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kein Bild zugewiesen ähnelt.
        /// </summary>
        public static string strNoImageAssigned {
            get {
                return ResourceManager.GetString("strNoImageAssigned", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PDF-Datei ähnelt.
        /// </summary>
        public static string strPDFFile {
            get {
                return ResourceManager.GetString("strPDFFile", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Telefon ähnelt.
        /// </summary>
        public static string strPhoneNumber {
            get {
                return ResourceManager.GetString("strPhoneNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PLZ ähnelt.
        /// </summary>
        public static string strPostalCodeBegin {
            get {
                return ResourceManager.GetString("strPostalCodeBegin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bevorzugte Hersteller ähnelt.
        /// </summary>
        public static string strPreferredCompanies {
            get {
                return ResourceManager.GetString("strPreferredCompanies", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Vorschauen ähnelt.
        /// </summary>
        public static string strPresentation {
            get {
                return ResourceManager.GetString("strPresentation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &lt;Präsentation enthalten&gt; ähnelt.
        /// </summary>
        public static string strPreviewDescriptionInTreeView {
            get {
                return ResourceManager.GetString("strPreviewDescriptionInTreeView", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Herstellerstammdaten ähnelt.
        /// </summary>
        public static string strProducerInformation {
            get {
                return ResourceManager.GetString("strProducerInformation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Hersteller ähnelt.
        /// </summary>
        public static string strProducerTreeName {
            get {
                return ResourceManager.GetString("strProducerTreeName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Such-Resultat ähnelt.
        /// </summary>
        public static string strSearchResult {
            get {
                return ResourceManager.GetString("strSearchResult", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Selbstständig ähnelt.
        /// </summary>
        public static string strSelfEmployed {
            get {
                return ResourceManager.GetString("strSelfEmployed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verzeichnis ähnelt.
        /// </summary>
        public static string strShowInfo {
            get {
                return ResourceManager.GetString("strShowInfo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kanten anzeigen ähnelt.
        /// </summary>
        public static string strSnapEdge {
            get {
                return ResourceManager.GetString("strSnapEdge", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Snappunkte anzeigen ähnelt.
        /// </summary>
        public static string strSnapPoints {
            get {
                return ResourceManager.GetString("strSnapPoints", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die inkl. Leerzeichen ist ähnelt.
        /// </summary>
        public static string strToIncludeSpaces {
            get {
                return ResourceManager.GetString("strToIncludeSpaces", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Snappunkt löschen ähnelt.
        /// </summary>
        public static string tipSnapEditDelete {
            get {
                return ResourceManager.GetString("tipSnapEditDelete", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Snappunkt bearbeiten ähnelt.
        /// </summary>
        public static string tipSnapEditEdit {
            get {
                return ResourceManager.GetString("tipSnapEditEdit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neuen Snappunkt hinzufügen ähnelt.
        /// </summary>
        public static string tipSnapEditNew {
            get {
                return ResourceManager.GetString("tipSnapEditNew", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Snap an Ecken ähnelt.
        /// </summary>
        public static string tipSnapEditNewSnap {
            get {
                return ResourceManager.GetString("tipSnapEditNewSnap", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Snap-Optionen ähnelt.
        /// </summary>
        public static string tipSnapOptions {
            get {
                return ResourceManager.GetString("tipSnapOptions", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sichtoptionen ähnelt.
        /// </summary>
        public static string tipVisuSettings {
            get {
                return ResourceManager.GetString("tipVisuSettings", resourceCulture);
            }
        }
    }
}
