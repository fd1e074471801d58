/*
 * Exposes several hundred localized strings as static read-only properties, each of which looks up
 * a fixed key through one lazily created ResourceManager under the culture in a shared static
 * field. The first read of any property builds a KeyResourceManager over this assembly's embedded
 * resources and caches it for all later reads. Every lookup passes resourceCulture, so assigning
 * Culture redirects all later reads, and null leaves the choice to the calling thread's
 * CurrentUICulture. KeyResourceManager returns the key itself, instead of throwing, when no
 * resources can be found at all.
 */
namespace Brivelin.CyAEC.Resources {
    /// <summary>
    ///   Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    /// </summary>
    // Diese Klasse wurde von der StronglyTypedResourceBuilder automatisch generiert
    // -Klasse über ein Tool wie ResGen oder Visual Studio automatisch generiert.
    // Um Änderungen hinzuzufügen oder zu entfernen, bearbeiten Sie die ResX-Datei und führen Sie dann ResGen
    // mit der Option /str erneut aus, oder Sie erstellen Ihr VS-Projekt neu.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class Strings {
        
        /// <summary>
        /// Caches the manager. It is null until the first read of ResourceManager creates it, and
        /// it is never reset afterwards.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;
        
        /// <summary>
        /// Holds the culture passed to every lookup. It is null by default, which makes GetString
        /// use the thread's CurrentUICulture. Because the field is static, one assignment affects
        /// reads on every thread.
        /// </summary>
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        /// <summary>
        /// All members are static, so no instance is ever needed. The constructor is internal,
        /// which lets only this assembly create one, and the attribute silences the analyzer rule
        /// on uncalled private code for it.
        /// </summary>
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Strings() {
        }
        
        /// <summary>
        ///   Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            // Every string property reads this getter, so whichever property is read first
            // triggers the creation below.
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    // The base name string alone decides which embedded resources are searched in
                    // typeof(Strings).Assembly. Moving or renaming this class does not change it,
                    // and here it differs from the class's namespace Brivelin.CyAEC.Resources.
                    global::System.Resources.ResourceManager temp = new KeyResourceManager("Brivelin.CaltaRa.Resources.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                // Later reads return the cached instance, so any resource sets it has already
                // loaded are reused rather than read again.
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Stand-in while the resx of this class is not in the sources: a lookup gives its key back.
        /// </summary>
        sealed class KeyResourceManager : global::System.Resources.ResourceManager {
            /// <summary>
            /// Only forwards to the base constructor; the one behavioural difference lies in the
            /// GetString override below.
            /// </summary>
            internal KeyResourceManager(string baseName, global::System.Reflection.Assembly assembly) : base(baseName, assembly) {
            }
            /// <summary>
            /// Every string property calls this two-argument overload with resourceCulture, so each
            /// lookup passes through the catch. GetObject and the other members are not overridden
            /// and keep their base behaviour.
            /// </summary>
            public override string GetString(string name, global::System.Globalization.CultureInfo culture) {
                // base.GetString throws MissingManifestResourceException when no resources exist
                // for the culture or any fallback, and that case returns the key, so strWall reads
                // as "strWall". A key missing from resources that do exist is no exception:
                // base.GetString returns null, and null passes through. Other exceptions are not
                // caught.
                try { return base.GetString(name, culture); }
                catch (global::System.Resources.MissingManifestResourceException) { return name; }
            }
        }
        
        /// <summary>
        ///   Überschreibt die CurrentUICulture-Eigenschaft des aktuellen
        ///   Threads für alle Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            // Returns the stored culture, which stays null until a caller assigns one.
            get {
                return resourceCulture;
            }
            // Assigning null restores lookups under each calling thread's CurrentUICulture. A
            // non-null value is used by all threads from then on, until it is replaced.
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        /// This is the first string property. Like all that follow, it reads ResourceManager, so a
        /// first call from anywhere creates the cached manager.
        /// </summary>
        public static string ErrCantCreateHandOrFoodrail {
            get {
                return ResourceManager.GetString("ErrCantCreateHandOrFoodrail", resourceCulture);
            }
        }
        
        /// <summary>
        /// Each read performs a fresh lookup and nothing is cached per property. A change of
        /// Culture between two reads can therefore give two different texts.
        /// </summary>
        public static string ErrCantCreateReplacementPolys {
            get {
                return ResourceManager.GetString("ErrCantCreateReplacementPolys", resourceCulture);
            }
        }
        
        /// <summary>
        /// ErrCantCreateReplacementSolid and ErrCantCreateReplacementPolys are separate keys that
        /// can hold different texts; neither getter falls back to the other.
        /// </summary>
        public static string ErrCantCreateReplacementSolid {
            get {
                return ResourceManager.GetString("ErrCantCreateReplacementSolid", resourceCulture);
            }
        }
        
        /// <summary>
        /// When the embedded resources exist but lack this key, the result is null rather than an
        /// exception. A caller passing it as a format to String.Format would then get
        /// ArgumentNullException.
        /// </summary>
        public static string ErrStairCurveCrossing {
            get {
                return ResourceManager.GetString("ErrStairCurveCrossing", resourceCulture);
            }
        }
        
        /// <summary>
        /// The key repeats the property name exactly, including this spelling. ResourceManager keys
        /// are case-sensitive by default, so an entry stored under any other spelling or casing is
        /// not found.
        /// </summary>
        public static string ErrStairDivisionCurveNotPosible {
            get {
                return ResourceManager.GetString("ErrStairDivisionCurveNotPosible", resourceCulture);
            }
        }
        
        /// <summary>
        /// ErrStairElementNoSideEndCutpoint and ErrStairElementNoSideStartCutpoint differ only in
        /// End and Start. They are two entries and each must exist on its own.
        /// </summary>
        public static string ErrStairElementNoSideEndCutpoint {
            get {
                return ResourceManager.GetString("ErrStairElementNoSideEndCutpoint", resourceCulture);
            }
        }
        
        public static string ErrStairElementNoSideStartCutpoint {
            get {
                return ResourceManager.GetString("ErrStairElementNoSideStartCutpoint", resourceCulture);
            }
        }
        
        /// <summary>
        /// The getter returns whatever text is stored, unformatted. If the entry holds format
        /// items, the caller has to fill them.
        /// </summary>
        public static string ErrStairFlightLengthToShort {
            get {
                return ResourceManager.GetString("ErrStairFlightLengthToShort", resourceCulture);
            }
        }
        
        /// <summary>
        /// With Culture set to de-DE, this read first searches the de-DE resources, then de, then
        /// the neutral ones, and takes the first entry found under the key.
        /// </summary>
        public static string ErrStairLandingCantCreate {
            get {
                return ResourceManager.GetString("ErrStairLandingCantCreate", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns null when only the key is absent. It returns the key text only when no resources
        /// can be found at all.
        /// </summary>
        public static string ErrStairRiseCantComputed {
            get {
                return ResourceManager.GetString("ErrStairRiseCantComputed", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns text read from resources like the other properties; the getter neither touches
        /// the file system nor checks that a file of that name exists.
        /// </summary>
        public static string filAecTables {
            get {
                return ResourceManager.GetString("filAecTables", resourceCulture);
            }
        }
        
        /// <summary>
        /// filDefaultDoorObject, filDefaultOpeningObject and filDefaultRoofWindowObject are three
        /// independent keys. A missing or empty entry for one does not affect the other two.
        /// </summary>
        public static string filDefaultDoorObject {
            get {
                return ResourceManager.GetString("filDefaultDoorObject", resourceCulture);
            }
        }
        
        public static string filDefaultOpeningObject {
            get {
                return ResourceManager.GetString("filDefaultOpeningObject", resourceCulture);
            }
        }
        
        public static string filDefaultRoofWindowObject {
            get {
                return ResourceManager.GetString("filDefaultRoofWindowObject", resourceCulture);
            }
        }
        
        /// <summary>
        /// A caption is fetched on each read, so a menu built once keeps the text of the culture
        /// current at that moment. A later Culture change reaches it only if the caption is read
        /// again.
        /// </summary>
        public static string mnuChangeOpeningDirection {
            get {
                return ResourceManager.GetString("mnuChangeOpeningDirection", resourceCulture);
            }
        }
        
        /// <summary>
        /// mnuChangeOpeningHinge and mnuChangeOpeningDirection are distinct keys with no shared
        /// fallback.
        /// </summary>
        public static string mnuChangeOpeningHinge {
            get {
                return ResourceManager.GetString("mnuChangeOpeningHinge", resourceCulture);
            }
        }
        
        public static string mnuCreateWallSection {
            get {
                return ResourceManager.GetString("mnuCreateWallSection", resourceCulture);
            }
        }
        
        /// <summary>
        /// The msg-prefixed keys follow the same lookup path as the labels; the prefix is part of
        /// the key and carries no special handling.
        /// </summary>
        public static string msgBadFrameParameter {
            get {
                return ResourceManager.GetString("msgBadFrameParameter", resourceCulture);
            }
        }
        
        public static string msgComputeFrameFailed {
            get {
                return ResourceManager.GetString("msgComputeFrameFailed", resourceCulture);
            }
        }
        
        /// <summary>
        /// msgFrameParameterNotApplied is separate from msgParameterNotApplied further down. Each
        /// is looked up under its own full name.
        /// </summary>
        public static string msgFrameParameterNotApplied {
            get {
                return ResourceManager.GetString("msgFrameParameterNotApplied", resourceCulture);
            }
        }
        
        /// <summary>
        /// No duplicate names are inserted here. Any item list in the text has to be added by the
        /// caller after the read.
        /// </summary>
        public static string msgMatDuplicateNames {
            get {
                return ResourceManager.GetString("msgMatDuplicateNames", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the raw stored text. No character is checked or escaped by the getter.
        /// </summary>
        public static string msgMatInvalidCharacter {
            get {
                return ResourceManager.GetString("msgMatInvalidCharacter", resourceCulture);
            }
        }
        
        /// <summary>
        /// msgParameterNotAllowed and msgParameterNotApplied are two lookups; a null result for one
        /// says nothing about the other.
        /// </summary>
        public static string msgParameterNotAllowed {
            get {
                return ResourceManager.GetString("msgParameterNotAllowed", resourceCulture);
            }
        }
        
        public static string msgParameterNotApplied {
            get {
                return ResourceManager.GetString("msgParameterNotApplied", resourceCulture);
            }
        }
        
        /// <summary>
        /// RoomLabelApartment and strRoomLabelApartment further down are different keys and so
        /// different entries. The str prefix is part of the key.
        /// </summary>
        public static string RoomLabelApartment {
            get {
                return ResourceManager.GetString("RoomLabelApartment", resourceCulture);
            }
        }
        
        /// <summary>
        /// RoomLabelFloorArea and strRoomLabelFloorArea are separate entries in the same way;
        /// neither getter tries the other name.
        /// </summary>
        public static string RoomLabelFloorArea {
            get {
                return ResourceManager.GetString("RoomLabelFloorArea", resourceCulture);
            }
        }
        
        /// <summary>
        /// RoomLabelFormulaFloorArea has no str-prefixed twin in this class; its key is read
        /// exactly as written.
        /// </summary>
        public static string RoomLabelFormulaFloorArea {
            get {
                return ResourceManager.GetString("RoomLabelFormulaFloorArea", resourceCulture);
            }
        }
        
        /// <summary>
        /// RoomLabelName and strRoomLabelName are likewise two entries and may hold different text.
        /// </summary>
        public static string RoomLabelName {
            get {
                return ResourceManager.GetString("RoomLabelName", resourceCulture);
            }
        }
        
        /// <summary>
        /// RoomLabelVolume is distinct from strRoomLabelContourVolume and
        /// strRoomLabelDin277NetVolume; each of the three has its own key.
        /// </summary>
        public static string RoomLabelVolume {
            get {
                return ResourceManager.GetString("RoomLabelVolume", resourceCulture);
            }
        }
        
        /// <summary>
        /// Owner, Planner and Site each have their own Address1, Address2, Name and Town keys. A
        /// text stored for one party is never returned for another.
        /// </summary>
        public static string strAddress1Owner {
            get {
                return ResourceManager.GetString("strAddress1Owner", resourceCulture);
            }
        }
        
        public static string strAddress1Planner {
            get {
                return ResourceManager.GetString("strAddress1Planner", resourceCulture);
            }
        }
        
        /// <summary>
        /// ProjectSiteAdressData.AddDialogPages takes its page title through
        /// ResourceHelper.GetString, not through these properties. Editing the Site entries
        /// therefore does not change that title.
        /// </summary>
        public static string strAddress1Site {
            get {
                return ResourceManager.GetString("strAddress1Site", resourceCulture);
            }
        }
        
        public static string strAddress2Owner {
            get {
                return ResourceManager.GetString("strAddress2Owner", resourceCulture);
            }
        }
        
        public static string strAddress2Planner {
            get {
                return ResourceManager.GetString("strAddress2Planner", resourceCulture);
            }
        }
        
        public static string strAddress2Site {
            get {
                return ResourceManager.GetString("strAddress2Site", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the database caption text only; no database is opened or located by this getter.
        /// </summary>
        public static string strAECMaterialDatabase {
            get {
                return ResourceManager.GetString("strAECMaterialDatabase", resourceCulture);
            }
        }
        
        /// <summary>
        /// The dialog title is read under resourceCulture at the moment of the call, so a dialog
        /// opened after a Culture change shows the new text.
        /// </summary>
        public static string strAECMaterialDialogTitle {
            get {
                return ResourceManager.GetString("strAECMaterialDialogTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// Each object kind (apartment, bar, building, ceiling and others below) has separate
        /// Genitive, Plural and Singular keys. The getter never derives one form from another, so
        /// each form must exist in the resources.
        /// </summary>
        public static string strApartmentGenitive {
            get {
                return ResourceManager.GetString("strApartmentGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        /// strApartmentNotAssigned and strNoApartment further down are two keys; neither getter
        /// substitutes the other's text.
        /// </summary>
        public static string strApartmentNotAssigned {
            get {
                return ResourceManager.GetString("strApartmentNotAssigned", resourceCulture);
            }
        }
        
        public static string strApartmentPlural {
            get {
                return ResourceManager.GetString("strApartmentPlural", resourceCulture);
            }
        }
        
        public static string strApartmentSingular {
            get {
                return ResourceManager.GetString("strApartmentSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// The application settings title and strProjectSettingsTitle are separate lookups that may
        /// differ in text.
        /// </summary>
        public static string strAppSettingsDialogTitle {
            get {
                return ResourceManager.GetString("strAppSettingsDialogTitle", resourceCulture);
            }
        }
        
        public static string strAreaProps {
            get {
                return ResourceManager.GetString("strAreaProps", resourceCulture);
            }
        }
        
        /// <summary>
        /// strAutoElementFloorOffset and strElementFloorOffset are distinct keys; the Auto prefix
        /// is part of the key rather than a flag.
        /// </summary>
        public static string strAutoElementFloorOffset {
            get {
                return ResourceManager.GetString("strAutoElementFloorOffset", resourceCulture);
            }
        }
        
        /// <summary>
        /// strAutoHeight, strFixedHeight and strWallAutoHeight are three separate entries and may
        /// be worded differently.
        /// </summary>
        public static string strAutoHeight {
            get {
                return ResourceManager.GetString("strAutoHeight", resourceCulture);
            }
        }
        
        /// <summary>
        /// The plural-looking spelling is kept exactly in the key; a lookup under another spelling
        /// would not match.
        /// </summary>
        public static string strBalconys {
            get {
                return ResourceManager.GetString("strBalconys", resourceCulture);
            }
        }
        
        /// <summary>
        /// The name ends in Format, but the getter returns the raw text; any arguments are inserted
        /// by the caller.
        /// </summary>
        public static string strBarArrangementDetailsFormat {
            get {
                return ResourceManager.GetString("strBarArrangementDetailsFormat", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the file description text only; no file filter is built here.
        /// </summary>
        public static string strBarArrangementFileDescription {
            get {
                return ResourceManager.GetString("strBarArrangementFileDescription", resourceCulture);
            }
        }
        
        /// <summary>
        /// strBarArrangementUnknown, strLayoutUnknown and strOpeningConstructionUnknown are
        /// separate keys, one for each kind of item.
        /// </summary>
        public static string strBarArrangementUnknown {
            get {
                return ResourceManager.GetString("strBarArrangementUnknown", resourceCulture);
            }
        }
        
        /// <summary>
        /// Read on each access, so a title set once on a window does not follow a later Culture
        /// change.
        /// </summary>
        public static string strBarEditorTitle {
            get {
                return ResourceManager.GetString("strBarEditorTitle", resourceCulture);
            }
        }
        
        public static string strBarGenitive {
            get {
                return ResourceManager.GetString("strBarGenitive", resourceCulture);
            }
        }
        
        public static string strBarPlural {
            get {
                return ResourceManager.GetString("strBarPlural", resourceCulture);
            }
        }
        
        /// <summary>
        /// strBarSingular, strBarPlural and strBarGenitive form one three-key set; a missing form
        /// returns null on its own.
        /// </summary>
        public static string strBarSingular {
            get {
                return ResourceManager.GetString("strBarSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// Page texts such as this one are read when a page is labelled; a null result leaves the
        /// caller to handle an empty caption.
        /// </summary>
        public static string strBaseMaterialDataPageText {
            get {
                return ResourceManager.GetString("strBaseMaterialDataPageText", resourceCulture);
            }
        }
        
        public static string strBearers {
            get {
                return ResourceManager.GetString("strBearers", resourceCulture);
            }
        }
        
        /// <summary>
        /// strBearerUnderBeam and strBearerUpstandBeam are separate from strWallTypeUnderBeam and
        /// strWallTypeUpstandBeam below; the four keys do not share entries.
        /// </summary>
        public static string strBearerUnderBeam {
            get {
                return ResourceManager.GetString("strBearerUnderBeam", resourceCulture);
            }
        }
        
        public static string strBearerUpstandBeam {
            get {
                return ResourceManager.GetString("strBearerUpstandBeam", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the label text; the getter carries no unit or value.
        /// </summary>
        public static string strBearingDepth {
            get {
                return ResourceManager.GetString("strBearingDepth", resourceCulture);
            }
        }
        
        /// <summary>
        /// The key is strbeheat with a lower-case b. With the default case-sensitive lookup, an
        /// entry stored as strBeheat would not be found.
        /// </summary>
        public static string strbeheat {
            get {
                return ResourceManager.GetString("strbeheat", resourceCulture);
            }
        }
        
        /// <summary>
        /// strBottom and strTop are plain direction texts, separate from the strRabbetBottom and
        /// strRabbetTop keys further down.
        /// </summary>
        public static string strBottom {
            get {
                return ResourceManager.GetString("strBottom", resourceCulture);
            }
        }
        
        /// <summary>
        /// Same Genitive/Plural/Singular pattern as the apartment keys, here for buildings.
        /// </summary>
        public static string strBuildingGenitive {
            get {
                return ResourceManager.GetString("strBuildingGenitive", resourceCulture);
            }
        }
        
        public static string strBuildingPlural {
            get {
                return ResourceManager.GetString("strBuildingPlural", resourceCulture);
            }
        }
        
        public static string strBuildingSingular {
            get {
                return ResourceManager.GetString("strBuildingSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// strBuildingTypeGarage, strBuildingTypeMain and strBuildingTypeShed each return their own
        /// entry; the getter maps no enum value.
        /// </summary>
        public static string strBuildingTypeGarage {
            get {
                return ResourceManager.GetString("strBuildingTypeGarage", resourceCulture);
            }
        }
        
        public static string strBuildingTypeMain {
            get {
                return ResourceManager.GetString("strBuildingTypeMain", resourceCulture);
            }
        }
        
        public static string strBuildingTypeShed {
            get {
                return ResourceManager.GetString("strBuildingTypeShed", resourceCulture);
            }
        }
        
        /// <summary>
        /// strCasement is separate from the strCasementArch, Circle, Polygon and Rectangle keys
        /// that follow, and from the strCasementType keys.
        /// </summary>
        public static string strCasement {
            get {
                return ResourceManager.GetString("strCasement", resourceCulture);
            }
        }
        
        public static string strCasementArch {
            get {
                return ResourceManager.GetString("strCasementArch", resourceCulture);
            }
        }
        
        public static string strCasementArchHalf {
            get {
                return ResourceManager.GetString("strCasementArchHalf", resourceCulture);
            }
        }
        
        /// <summary>
        /// strCasementArchHalfPointed contains both Half and Pointed in one key; it is neither
        /// strCasementArchHalf nor strCasementArchPointed.
        /// </summary>
        public static string strCasementArchHalfPointed {
            get {
                return ResourceManager.GetString("strCasementArchHalfPointed", resourceCulture);
            }
        }
        
        public static string strCasementArchPointed {
            get {
                return ResourceManager.GetString("strCasementArchPointed", resourceCulture);
            }
        }
        
        public static string strCasementCircle {
            get {
                return ResourceManager.GetString("strCasementCircle", resourceCulture);
            }
        }
        
        public static string strCasementPolygon {
            get {
                return ResourceManager.GetString("strCasementPolygon", resourceCulture);
            }
        }
        
        public static string strCasementRectangle {
            get {
                return ResourceManager.GetString("strCasementRectangle", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strCasementType keys return one text each. Which of them a caller shows is decided
        /// outside this class.
        /// </summary>
        public static string strCasementTypeAwning {
            get {
                return ResourceManager.GetString("strCasementTypeAwning", resourceCulture);
            }
        }
        
        public static string strCasementTypeFixed {
            get {
                return ResourceManager.GetString("strCasementTypeFixed", resourceCulture);
            }
        }
        
        public static string strCasementTypeFold {
            get {
                return ResourceManager.GetString("strCasementTypeFold", resourceCulture);
            }
        }
        
        public static string strCasementTypeHopper {
            get {
                return ResourceManager.GetString("strCasementTypeHopper", resourceCulture);
            }
        }
        
        public static string strCasementTypeHoriPivot {
            get {
                return ResourceManager.GetString("strCasementTypeHoriPivot", resourceCulture);
            }
        }
        
        public static string strCasementTypeLiftSlide {
            get {
                return ResourceManager.GetString("strCasementTypeLiftSlide", resourceCulture);
            }
        }
        
        /// <summary>
        /// strCasementTypeLiftSlideTilt is a key of its own, not built from
        /// strCasementTypeLiftSlide and strCasementTypeSlideTilt.
        /// </summary>
        public static string strCasementTypeLiftSlideTilt {
            get {
                return ResourceManager.GetString("strCasementTypeLiftSlideTilt", resourceCulture);
            }
        }
        
        public static string strCasementTypeLiftTurn {
            get {
                return ResourceManager.GetString("strCasementTypeLiftTurn", resourceCulture);
            }
        }
        
        public static string strCasementTypeSlide {
            get {
                return ResourceManager.GetString("strCasementTypeSlide", resourceCulture);
            }
        }
        
        public static string strCasementTypeSlideTilt {
            get {
                return ResourceManager.GetString("strCasementTypeSlideTilt", resourceCulture);
            }
        }
        
        public static string strCasementTypeSwing {
            get {
                return ResourceManager.GetString("strCasementTypeSwing", resourceCulture);
            }
        }
        
        public static string strCasementTypeTurn {
            get {
                return ResourceManager.GetString("strCasementTypeTurn", resourceCulture);
            }
        }
        
        public static string strCasementTypeTurnTilt {
            get {
                return ResourceManager.GetString("strCasementTypeTurnTilt", resourceCulture);
            }
        }
        
        /// <summary>
        /// strCasementTypeVertPivot and strCasementTypeHoriPivot are the abbreviated key forms and
        /// must appear in the resources with exactly these letters.
        /// </summary>
        public static string strCasementTypeVertPivot {
            get {
                return ResourceManager.GetString("strCasementTypeVertPivot", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strCategory keys return category captions; nothing in the getter groups or orders
        /// them.
        /// </summary>
        public static string strCategoryConstruction {
            get {
                return ResourceManager.GetString("strCategoryConstruction", resourceCulture);
            }
        }
        
        public static string strCategoryFinishings {
            get {
                return ResourceManager.GetString("strCategoryFinishings", resourceCulture);
            }
        }
        
        public static string strCategoryRoofConstruction {
            get {
                return ResourceManager.GetString("strCategoryRoofConstruction", resourceCulture);
            }
        }
        
        public static string strCategoryTerrain {
            get {
                return ResourceManager.GetString("strCategoryTerrain", resourceCulture);
            }
        }
        
        public static string strCeilingGenitive {
            get {
                return ResourceManager.GetString("strCeilingGenitive", resourceCulture);
            }
        }
        
        public static string strCeilingPlural {
            get {
                return ResourceManager.GetString("strCeilingPlural", resourceCulture);
            }
        }
        
        /// <summary>
        /// strCeilings and strCeilingPlural are two keys and may hold different text; neither
        /// getter consults the other.
        /// </summary>
        public static string strCeilings {
            get {
                return ResourceManager.GetString("strCeilings", resourceCulture);
            }
        }
        
        public static string strCeilingSingular {
            get {
                return ResourceManager.GetString("strCeilingSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// strCentrePurlin, strCommonPurlin, strInferiorPurlin and strRidgePurlin are four
        /// independent entries.
        /// </summary>
        public static string strCentrePurlin {
            get {
                return ResourceManager.GetString("strCentrePurlin", resourceCulture);
            }
        }
        
        /// <summary>
        /// strChimney and strChimneys differ by one letter and are two entries.
        /// </summary>
        public static string strChimney {
            get {
                return ResourceManager.GetString("strChimney", resourceCulture);
            }
        }
        
        public static string strChimneys {
            get {
                return ResourceManager.GetString("strChimneys", resourceCulture);
            }
        }
        
        /// <summary>
        /// strChunkOpeningDescription and strChunkOpeningElementDescription are separate keys, even
        /// though one name contains the other.
        /// </summary>
        public static string strChunkOpeningDescription {
            get {
                return ResourceManager.GetString("strChunkOpeningDescription", resourceCulture);
            }
        }
        
        public static string strChunkOpeningElementDescription {
            get {
                return ResourceManager.GetString("strChunkOpeningElementDescription", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns only the label text; no height value is read or converted here.
        /// </summary>
        public static string strClearanceHeight {
            get {
                return ResourceManager.GetString("strClearanceHeight", resourceCulture);
            }
        }
        
        public static string strCollar {
            get {
                return ResourceManager.GetString("strCollar", resourceCulture);
            }
        }
        
        /// <summary>
        /// strCommonProps and the other Props keys, such as strAreaProps and strLabelProps, each
        /// name their own entry.
        /// </summary>
        public static string strCommonProps {
            get {
                return ResourceManager.GetString("strCommonProps", resourceCulture);
            }
        }
        
        public static string strCommonPurlin {
            get {
                return ResourceManager.GetString("strCommonPurlin", resourceCulture);
            }
        }
        
        public static string strConstruction {
            get {
                return ResourceManager.GetString("strConstruction", resourceCulture);
            }
        }
        
        /// <summary>
        /// ResourceHelper.strContourLineProps in Brivelin.CyAEC has the same name but returns the
        /// literal key without any lookup. Only this property reads the embedded resources and
        /// honours Culture.
        /// </summary>
        public static string strContourLineProps {
            get {
                return ResourceManager.GetString("strContourLineProps", resourceCulture);
            }
        }
        
        public static string strContourShapeType {
            get {
                return ResourceManager.GetString("strContourShapeType", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the text without applying any format; a caller using it as a format string
        /// supplies the arguments.
        /// </summary>
        public static string strCopyFormatText {
            get {
                return ResourceManager.GetString("strCopyFormatText", resourceCulture);
            }
        }
        
        /// <summary>
        /// strCopyMaterial differs from copyMaterial in Properties.Resources, which returns its own
        /// name without a lookup.
        /// </summary>
        public static string strCopyMaterial {
            get {
                return ResourceManager.GetString("strCopyMaterial", resourceCulture);
            }
        }
        
        /// <summary>
        /// A null result for a missing key is passed straight to the caller, which decides what to
        /// show instead.
        /// </summary>
        public static string strCopyMaterialFirstMessage {
            get {
                return ResourceManager.GetString("strCopyMaterialFirstMessage", resourceCulture);
            }
        }
        
        /// <summary>
        /// The CutOut set follows the same three-form pattern as the other object kinds.
        /// </summary>
        public static string strCutOutGenitive {
            get {
                return ResourceManager.GetString("strCutOutGenitive", resourceCulture);
            }
        }
        
        public static string strCutOutPlural {
            get {
                return ResourceManager.GetString("strCutOutPlural", resourceCulture);
            }
        }
        
        public static string strCutOutSingular {
            get {
                return ResourceManager.GetString("strCutOutSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strDefault keys give default names as stored text. Each read can return a different
        /// text after a Culture change, so a name taken once keeps the old one.
        /// </summary>
        public static string strDefaultApartmentName {
            get {
                return ResourceManager.GetString("strDefaultApartmentName", resourceCulture);
            }
        }
        
        public static string strDefaultBuildingName {
            get {
                return ResourceManager.GetString("strDefaultBuildingName", resourceCulture);
            }
        }
        
        public static string strDefaultLayerName {
            get {
                return ResourceManager.GetString("strDefaultLayerName", resourceCulture);
            }
        }
        
        /// <summary>
        /// strDefaultLowerStoryName, strDefaultNewStoryName, strDefaultStoryName and
        /// strDefaultUpperStoryName are four separate entries.
        /// </summary>
        public static string strDefaultLowerStoryName {
            get {
                return ResourceManager.GetString("strDefaultLowerStoryName", resourceCulture);
            }
        }
        
        public static string strDefaultMaterialAdminPassword {
            get {
                return ResourceManager.GetString("strDefaultMaterialAdminPassword", resourceCulture);
            }
        }
        
        public static string strDefaultMaterialName {
            get {
                return ResourceManager.GetString("strDefaultMaterialName", resourceCulture);
            }
        }
        
        public static string strDefaultNewStoryName {
            get {
                return ResourceManager.GetString("strDefaultNewStoryName", resourceCulture);
            }
        }
        
        /// <summary>
        /// The opening construction default name is read like any other label; no counter or suffix
        /// is appended by the getter.
        /// </summary>
        public static string strDefaultOpeningConstructionName {
            get {
                return ResourceManager.GetString("strDefaultOpeningConstructionName", resourceCulture);
            }
        }
        
        public static string strDefaultStoryName {
            get {
                return ResourceManager.GetString("strDefaultStoryName", resourceCulture);
            }
        }
        
        public static string strDefaultUpperStoryName {
            get {
                return ResourceManager.GetString("strDefaultUpperStoryName", resourceCulture);
            }
        }
        
        /// <summary>
        /// strDeleteListOfUsedfMaterials and strDeleteListOfUsedfMaterials2 are two keys; the
        /// trailing 2 makes a separate entry, and the getters do not join the texts.
        /// </summary>
        public static string strDeleteListOfUsedfMaterials {
            get {
                return ResourceManager.GetString("strDeleteListOfUsedfMaterials", resourceCulture);
            }
        }
        
        public static string strDeleteListOfUsedfMaterials2 {
            get {
                return ResourceManager.GetString("strDeleteListOfUsedfMaterials2", resourceCulture);
            }
        }
        
        /// <summary>
        /// strDeleteMaterial and strDelMaterialLink are separate keys; the abbreviated spelling is
        /// part of the second key.
        /// </summary>
        public static string strDeleteMaterial {
            get {
                return ResourceManager.GetString("strDeleteMaterial", resourceCulture);
            }
        }
        
        public static string strDelMaterialLink {
            get {
                return ResourceManager.GetString("strDelMaterialLink", resourceCulture);
            }
        }
        
        public static string strDepth {
            get {
                return ResourceManager.GetString("strDepth", resourceCulture);
            }
        }
        
        /// <summary>
        /// The digits are part of the key, so an entry under any other number would not match.
        /// </summary>
        public static string strDIN18599 {
            get {
                return ResourceManager.GetString("strDIN18599", resourceCulture);
            }
        }
        
        /// <summary>
        /// Read in the same way as strDIN18599; the two keys share nothing but their prefix.
        /// </summary>
        public static string strDIN4108 {
            get {
                return ResourceManager.GetString("strDIN4108", resourceCulture);
            }
        }
        
        /// <summary>
        /// The DivideRoomWall set has the same three forms as the other object kinds.
        /// </summary>
        public static string strDivideRoomWallGenitive {
            get {
                return ResourceManager.GetString("strDivideRoomWallGenitive", resourceCulture);
            }
        }
        
        public static string strDivideRoomWallPlural {
            get {
                return ResourceManager.GetString("strDivideRoomWallPlural", resourceCulture);
            }
        }
        
        public static string strDivideRoomWallSingular {
            get {
                return ResourceManager.GetString("strDivideRoomWallSingular", resourceCulture);
            }
        }
        
        public static string strDoorGenitive {
            get {
                return ResourceManager.GetString("strDoorGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        /// strDoorOverlap and strDoorRebate are labels separate from the door Genitive, Plural and
        /// Singular forms.
        /// </summary>
        public static string strDoorOverlap {
            get {
                return ResourceManager.GetString("strDoorOverlap", resourceCulture);
            }
        }
        
        public static string strDoorPlural {
            get {
                return ResourceManager.GetString("strDoorPlural", resourceCulture);
            }
        }
        
        public static string strDoorRebate {
            get {
                return ResourceManager.GetString("strDoorRebate", resourceCulture);
            }
        }
        
        public static string strDoorSingular {
            get {
                return ResourceManager.GetString("strDoorSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Dormer set repeats the three-form pattern; a missing form returns null on its own.
        /// </summary>
        public static string strDormerGenitive {
            get {
                return ResourceManager.GetString("strDormerGenitive", resourceCulture);
            }
        }
        
        public static string strDormerPlural {
            get {
                return ResourceManager.GetString("strDormerPlural", resourceCulture);
            }
        }
        
        public static string strDormerSingular {
            get {
                return ResourceManager.GetString("strDormerSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// strDormerTool2P1 and strDormerTool2P2 differ only in their last digit; each is an entry
        /// of its own.
        /// </summary>
        public static string strDormerTool2P1 {
            get {
                return ResourceManager.GetString("strDormerTool2P1", resourceCulture);
            }
        }
        
        public static string strDormerTool2P2 {
            get {
                return ResourceManager.GetString("strDormerTool2P2", resourceCulture);
            }
        }
        
        /// <summary>
        /// strDoubleLeaf is distinct from strSingleLeafLeftHinge and strSingleLeafRightHinge
        /// further down.
        /// </summary>
        public static string strDoubleLeaf {
            get {
                return ResourceManager.GetString("strDoubleLeaf", resourceCulture);
            }
        }
        
        /// <summary>
        /// strEditContourPointTitle and strNewContourPointTitle are separate titles.
        /// </summary>
        public static string strEditContourPointTitle {
            get {
                return ResourceManager.GetString("strEditContourPointTitle", resourceCulture);
            }
        }
        
        public static string strEditMaterial {
            get {
                return ResourceManager.GetString("strEditMaterial", resourceCulture);
            }
        }
        
        public static string strElementFloorOffset {
            get {
                return ResourceManager.GetString("strElementFloorOffset", resourceCulture);
            }
        }
        
        /// <summary>
        /// strElementFrameExtension and strElementFrameExtensionExternal are two keys, although one
        /// name contains the other.
        /// </summary>
        public static string strElementFrameExtension {
            get {
                return ResourceManager.GetString("strElementFrameExtension", resourceCulture);
            }
        }
        
        public static string strElementFrameExtensionExternal {
            get {
                return ResourceManager.GetString("strElementFrameExtensionExternal", resourceCulture);
            }
        }
        
        /// <summary>
        /// strElementFrameMullion and strElementFrameTransom each return their own text.
        /// </summary>
        public static string strElementFrameMullion {
            get {
                return ResourceManager.GetString("strElementFrameMullion", resourceCulture);
            }
        }
        
        public static string strElementFrameTransom {
            get {
                return ResourceManager.GetString("strElementFrameTransom", resourceCulture);
            }
        }
        
        /// <summary>
        /// strEnEV, strEnEVSuperStructure and strEnEVWindows use an upper-case EV, while
        /// strEnevCeilProps and its neighbours use Enev. With case-sensitive lookup, each entry
        /// must match its own casing.
        /// </summary>
        public static string strEnEV {
            get {
                return ResourceManager.GetString("strEnEV", resourceCulture);
            }
        }
        
        public static string strEnevCeilProps {
            get {
                return ResourceManager.GetString("strEnevCeilProps", resourceCulture);
            }
        }
        
        /// <summary>
        /// ResourceHelper.strEnevCeilType returns the bare key without a lookup; only this property
        /// reads resources under Culture.
        /// </summary>
        public static string strEnevCeilType {
            get {
                return ResourceManager.GetString("strEnevCeilType", resourceCulture);
            }
        }
        
        /// <summary>
        /// strEnevGg, strEnevGw, strEnevUf, strEnevUg and strEnevUw are short keys that must match
        /// exactly, casing included.
        /// </summary>
        public static string strEnevGg {
            get {
                return ResourceManager.GetString("strEnevGg", resourceCulture);
            }
        }
        
        public static string strEnevGw {
            get {
                return ResourceManager.GetString("strEnevGw", resourceCulture);
            }
        }
        
        public static string strEnevObstacle {
            get {
                return ResourceManager.GetString("strEnevObstacle", resourceCulture);
            }
        }
        
        /// <summary>
        /// The SuperStructure keys for Ceil, Floor and Wall are three entries beside
        /// strEnEVSuperStructure itself.
        /// </summary>
        public static string strEnEVSuperStructure {
            get {
                return ResourceManager.GetString("strEnEVSuperStructure", resourceCulture);
            }
        }
        
        public static string strEnEVSuperStructureCeil {
            get {
                return ResourceManager.GetString("strEnEVSuperStructureCeil", resourceCulture);
            }
        }
        
        public static string strEnEVSuperStructureFloor {
            get {
                return ResourceManager.GetString("strEnEVSuperStructureFloor", resourceCulture);
            }
        }
        
        public static string strEnEVSuperStructureWall {
            get {
                return ResourceManager.GetString("strEnEVSuperStructureWall", resourceCulture);
            }
        }
        
        public static string strEnevUf {
            get {
                return ResourceManager.GetString("strEnevUf", resourceCulture);
            }
        }
        
        public static string strEnevUg {
            get {
                return ResourceManager.GetString("strEnevUg", resourceCulture);
            }
        }
        
        public static string strEnevUw {
            get {
                return ResourceManager.GetString("strEnevUw", resourceCulture);
            }
        }
        
        /// <summary>
        /// strEnevWallType is distinct from strWallType further down.
        /// </summary>
        public static string strEnevWallType {
            get {
                return ResourceManager.GetString("strEnevWallType", resourceCulture);
            }
        }
        
        public static string strEnEVWindows {
            get {
                return ResourceManager.GetString("strEnEVWindows", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the stored text as is, with no culture-specific formatting applied by the
        /// getter.
        /// </summary>
        public static string strEnevWindowsIsoNorm {
            get {
                return ResourceManager.GetString("strEnevWindowsIsoNorm", resourceCulture);
            }
        }
        
        public static string strEnvironment {
            get {
                return ResourceManager.GetString("strEnvironment", resourceCulture);
            }
        }
        
        /// <summary>
        /// EstatePropertiesPage labels its name box through ResourceHelper, not through strEstate,
        /// so this entry does not change that label.
        /// </summary>
        public static string strEstate {
            get {
                return ResourceManager.GetString("strEstate", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFilling is separate from its variants Empty, Fins, Object and Solid, which follow as
        /// individual keys.
        /// </summary>
        public static string strFilling {
            get {
                return ResourceManager.GetString("strFilling", resourceCulture);
            }
        }
        
        public static string strFillingEmpty {
            get {
                return ResourceManager.GetString("strFillingEmpty", resourceCulture);
            }
        }
        
        public static string strFillingFins {
            get {
                return ResourceManager.GetString("strFillingFins", resourceCulture);
            }
        }
        
        public static string strFillingObject {
            get {
                return ResourceManager.GetString("strFillingObject", resourceCulture);
            }
        }
        
        public static string strFillingSolid {
            get {
                return ResourceManager.GetString("strFillingSolid", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFillPropertiesPageText and strFillSchematicRepPropertiesPageText are separate page
        /// texts.
        /// </summary>
        public static string strFillPropertiesPageText {
            get {
                return ResourceManager.GetString("strFillPropertiesPageText", resourceCulture);
            }
        }
        
        public static string strFillSchematicRepPropertiesPageText {
            get {
                return ResourceManager.GetString("strFillSchematicRepPropertiesPageText", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFixedHeight is one entry; its counterpart strAutoHeight is looked up independently.
        /// </summary>
        public static string strFixedHeight {
            get {
                return ResourceManager.GetString("strFixedHeight", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Floor set is one more three-form group of keys.
        /// </summary>
        public static string strFloorGenitive {
            get {
                return ResourceManager.GetString("strFloorGenitive", resourceCulture);
            }
        }
        
        public static string strFloorPlural {
            get {
                return ResourceManager.GetString("strFloorPlural", resourceCulture);
            }
        }
        
        public static string strFloorSingular {
            get {
                return ResourceManager.GetString("strFloorSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFluesCount and strFluesDimension return labels only; no count or size is computed.
        /// </summary>
        public static string strFluesCount {
            get {
                return ResourceManager.GetString("strFluesCount", resourceCulture);
            }
        }
        
        public static string strFluesDimension {
            get {
                return ResourceManager.GetString("strFluesDimension", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFoil, strFoilPlanView, strMaterialFoil and strNewFoil are four distinct keys.
        /// </summary>
        public static string strFoil {
            get {
                return ResourceManager.GetString("strFoil", resourceCulture);
            }
        }
        
        public static string strFoilPlanView {
            get {
                return ResourceManager.GetString("strFoilPlanView", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFolderCreate, strFolderDelete and strFolderEdit are action texts read separately.
        /// </summary>
        public static string strFolderCreate {
            get {
                return ResourceManager.GetString("strFolderCreate", resourceCulture);
            }
        }
        
        public static string strFolderDelete {
            get {
                return ResourceManager.GetString("strFolderDelete", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Formatted part of the name is not acted on here. The raw text is returned, and the
        /// caller inserts the folder name if the text expects it.
        /// </summary>
        public static string strFolderDeleteFormattedQuestion {
            get {
                return ResourceManager.GetString("strFolderDeleteFormattedQuestion", resourceCulture);
            }
        }
        
        public static string strFolderEdit {
            get {
                return ResourceManager.GetString("strFolderEdit", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFolderExistsMessage and strFolderExistsMessageTitle pair a message with its caption
        /// as two separate lookups. Either can be null without the other.
        /// </summary>
        public static string strFolderExistsMessage {
            get {
                return ResourceManager.GetString("strFolderExistsMessage", resourceCulture);
            }
        }
        
        public static string strFolderExistsMessageTitle {
            get {
                return ResourceManager.GetString("strFolderExistsMessageTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFolderName and strFolderNameModify are two entries; strNewFolder is a third.
        /// </summary>
        public static string strFolderName {
            get {
                return ResourceManager.GetString("strFolderName", resourceCulture);
            }
        }
        
        public static string strFolderNameModify {
            get {
                return ResourceManager.GetString("strFolderNameModify", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFormulaArea is separate from RoomLabelFormulaFloorArea above.
        /// </summary>
        public static string strFormulaArea {
            get {
                return ResourceManager.GetString("strFormulaArea", resourceCulture);
            }
        }
        
        public static string strFoundations {
            get {
                return ResourceManager.GetString("strFoundations", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strFrame keys (Depth, Material, TexTransform, Type, Width) each return their own
        /// label.
        /// </summary>
        public static string strFrameDepth {
            get {
                return ResourceManager.GetString("strFrameDepth", resourceCulture);
            }
        }
        
        public static string strFrameMaterial {
            get {
                return ResourceManager.GetString("strFrameMaterial", resourceCulture);
            }
        }
        
        /// <summary>
        /// strFrameTexTransform and strTextureTransform further down are separate entries.
        /// </summary>
        public static string strFrameTexTransform {
            get {
                return ResourceManager.GetString("strFrameTexTransform", resourceCulture);
            }
        }
        
        public static string strFrameType {
            get {
                return ResourceManager.GetString("strFrameType", resourceCulture);
            }
        }
        
        public static string strFrameWidth {
            get {
                return ResourceManager.GetString("strFrameWidth", resourceCulture);
            }
        }
        
        /// <summary>
        /// strHeight, strLength, strWidth and strDepth are plain dimension labels, each under its
        /// own key.
        /// </summary>
        public static string strHeight {
            get {
                return ResourceManager.GetString("strHeight", resourceCulture);
            }
        }
        
        public static string strHeightPositionType {
            get {
                return ResourceManager.GetString("strHeightPositionType", resourceCulture);
            }
        }
        
        /// <summary>
        /// strHinged and strLeftHinge are distinct keys.
        /// </summary>
        public static string strHinged {
            get {
                return ResourceManager.GetString("strHinged", resourceCulture);
            }
        }
        
        /// <summary>
        /// Roof member labels such as this, strRafter, strValleyRafter and strValleyBoard are
        /// independent entries.
        /// </summary>
        public static string strHipRafter {
            get {
                return ResourceManager.GetString("strHipRafter", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Hole set follows the three-form pattern.
        /// </summary>
        public static string strHoleGenitive {
            get {
                return ResourceManager.GetString("strHoleGenitive", resourceCulture);
            }
        }
        
        public static string strHolePlural {
            get {
                return ResourceManager.GetString("strHolePlural", resourceCulture);
            }
        }
        
        public static string strHoleSingular {
            get {
                return ResourceManager.GetString("strHoleSingular", resourceCulture);
            }
        }
        
        public static string strHollowSpace {
            get {
                return ResourceManager.GetString("strHollowSpace", resourceCulture);
            }
        }
        
        /// <summary>
        /// The digits belong to the key, so strHollowSpace10077 and strHollowSpace are unrelated
        /// lookups.
        /// </summary>
        public static string strHollowSpace10077 {
            get {
                return ResourceManager.GetString("strHollowSpace10077", resourceCulture);
            }
        }
        
        public static string strInferiorPurlin {
            get {
                return ResourceManager.GetString("strInferiorPurlin", resourceCulture);
            }
        }
        
        /// <summary>
        /// strInsertCopyMaterial and strInsertMaterial are two keys; neither is built from the
        /// other.
        /// </summary>
        public static string strInsertCopyMaterial {
            get {
                return ResourceManager.GetString("strInsertCopyMaterial", resourceCulture);
            }
        }
        
        public static string strInsertMaterial {
            get {
                return ResourceManager.GetString("strInsertMaterial", resourceCulture);
            }
        }
        
        /// <summary>
        /// strInsertStoryAbove and strInsertStoryAboveCurrent are separate, as are the two Below
        /// keys that follow.
        /// </summary>
        public static string strInsertStoryAbove {
            get {
                return ResourceManager.GetString("strInsertStoryAbove", resourceCulture);
            }
        }
        
        public static string strInsertStoryAboveCurrent {
            get {
                return ResourceManager.GetString("strInsertStoryAboveCurrent", resourceCulture);
            }
        }
        
        public static string strInsertStoryBelow {
            get {
                return ResourceManager.GetString("strInsertStoryBelow", resourceCulture);
            }
        }
        
        public static string strInsertStoryBelowCurrent {
            get {
                return ResourceManager.GetString("strInsertStoryBelowCurrent", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the label for this key alone; no material data is attached.
        /// </summary>
        public static string strInternalCladding {
            get {
                return ResourceManager.GetString("strInternalCladding", resourceCulture);
            }
        }
        
        public static string strLabelProps {
            get {
                return ResourceManager.GetString("strLabelProps", resourceCulture);
            }
        }
        
        /// <summary>
        /// strLabels and strLabelProps differ in key and may differ in text.
        /// </summary>
        public static string strLabels {
            get {
                return ResourceManager.GetString("strLabels", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strLayerName keys return stored layer names. A name taken when a layer is created
        /// keeps the text of the culture in force at that time.
        /// </summary>
        public static string strLayerNameBatton {
            get {
                return ResourceManager.GetString("strLayerNameBatton", resourceCulture);
            }
        }
        
        public static string strLayerNameCeiling {
            get {
                return ResourceManager.GetString("strLayerNameCeiling", resourceCulture);
            }
        }
        
        public static string strLayerNameConstructionBelow {
            get {
                return ResourceManager.GetString("strLayerNameConstructionBelow", resourceCulture);
            }
        }
        
        public static string strLayerNameDamping {
            get {
                return ResourceManager.GetString("strLayerNameDamping", resourceCulture);
            }
        }
        
        /// <summary>
        /// strLayerNameDefault is distinct from strDefaultLayerName above; the word order is part
        /// of each key.
        /// </summary>
        public static string strLayerNameDefault {
            get {
                return ResourceManager.GetString("strLayerNameDefault", resourceCulture);
            }
        }
        
        public static string strLayerNamePlasterCarton {
            get {
                return ResourceManager.GetString("strLayerNamePlasterCarton", resourceCulture);
            }
        }
        
        public static string strLayerNameStoneFloor {
            get {
                return ResourceManager.GetString("strLayerNameStoneFloor", resourceCulture);
            }
        }
        
        /// <summary>
        /// Like the other Format keys, this returns raw text for the caller to fill.
        /// </summary>
        public static string strLayoutDetailsFormat {
            get {
                return ResourceManager.GetString("strLayoutDetailsFormat", resourceCulture);
            }
        }
        
        public static string strLayoutFileDescription {
            get {
                return ResourceManager.GetString("strLayoutFileDescription", resourceCulture);
            }
        }
        
        public static string strLayoutProps {
            get {
                return ResourceManager.GetString("strLayoutProps", resourceCulture);
            }
        }
        
        public static string strLayoutUnknown {
            get {
                return ResourceManager.GetString("strLayoutUnknown", resourceCulture);
            }
        }
        
        /// <summary>
        /// strLeft and strRight are direction labels separate from the rabbet and hinge keys.
        /// </summary>
        public static string strLeft {
            get {
                return ResourceManager.GetString("strLeft", resourceCulture);
            }
        }
        
        public static string strLeftHinge {
            get {
                return ResourceManager.GetString("strLeftHinge", resourceCulture);
            }
        }
        
        public static string strLength {
            get {
                return ResourceManager.GetString("strLength", resourceCulture);
            }
        }
        
        /// <summary>
        /// ResourceHelper.strLevel has the same name but returns "strLevel" directly; this one
        /// looks the key up.
        /// </summary>
        public static string strLevel {
            get {
                return ResourceManager.GetString("strLevel", resourceCulture);
            }
        }
        
        public static string strLineProps {
            get {
                return ResourceManager.GetString("strLineProps", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the label only; no load-bearing state is read or changed.
        /// </summary>
        public static string strLoadBearing {
            get {
                return ResourceManager.GetString("strLoadBearing", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the stored text; the getter records or checks no login state.
        /// </summary>
        public static string strLoggedIn {
            get {
                return ResourceManager.GetString("strLoggedIn", resourceCulture);
            }
        }
        
        /// <summary>
        /// ResourceHelper.strMaterial shares the name but skips any lookup; code that reads the two
        /// gets the same text only when the entry holds its own key.
        /// </summary>
        public static string strMaterial {
            get {
                return ResourceManager.GetString("strMaterial", resourceCulture);
            }
        }
        
        /// <summary>
        /// The material admin keys (Fail, PasswordLabel, PasswordTitle) are separate texts. None of
        /// these getters compares or checks anything.
        /// </summary>
        public static string strMaterialAdminFail {
            get {
                return ResourceManager.GetString("strMaterialAdminFail", resourceCulture);
            }
        }
        
        public static string strMaterialAdminPasswordLabel {
            get {
                return ResourceManager.GetString("strMaterialAdminPasswordLabel", resourceCulture);
            }
        }
        
        public static string strMaterialAdminPasswordTitle {
            get {
                return ResourceManager.GetString("strMaterialAdminPasswordTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// Material names such as this, strMaterialBuildWood and strMaterialMineralWool are read as
        /// display text and can differ per culture.
        /// </summary>
        public static string strMaterialAirStationary {
            get {
                return ResourceManager.GetString("strMaterialAirStationary", resourceCulture);
            }
        }
        
        public static string strMaterialBuildWood {
            get {
                return ResourceManager.GetString("strMaterialBuildWood", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns a file name read from resources, so it can differ per culture. The getter
        /// neither builds a path nor checks the file.
        /// </summary>
        public static string strMaterialDatabaseFileName {
            get {
                return ResourceManager.GetString("strMaterialDatabaseFileName", resourceCulture);
            }
        }
        
        public static string strMaterialDatabaseRootName {
            get {
                return ResourceManager.GetString("strMaterialDatabaseRootName", resourceCulture);
            }
        }
        
        /// <summary>
        /// strMaterialDefaultsFileName, strMaterialDatabaseFileName and
        /// strMaterialUserDatabaseFileName are three independent keys.
        /// </summary>
        public static string strMaterialDefaultsFileName {
            get {
                return ResourceManager.GetString("strMaterialDefaultsFileName", resourceCulture);
            }
        }
        
        /// <summary>
        /// The raw question text is returned, and any material name is inserted by the caller.
        /// </summary>
        public static string strMaterialDeleteFormattedQuestion {
            get {
                return ResourceManager.GetString("strMaterialDeleteFormattedQuestion", resourceCulture);
            }
        }
        
        /// <summary>
        /// strMaterialDeleteLinkFormattedQuestion is its own key, separate from
        /// strMaterialDeleteFormattedQuestion.
        /// </summary>
        public static string strMaterialDeleteLinkFormattedQuestion {
            get {
                return ResourceManager.GetString("strMaterialDeleteLinkFormattedQuestion", resourceCulture);
            }
        }
        
        /// <summary>
        /// Pairs with strFolderExistsMessageTitle only by the caller's choice; no title key with
        /// the material prefix exists in this class.
        /// </summary>
        public static string strMaterialExistsMessage {
            get {
                return ResourceManager.GetString("strMaterialExistsMessage", resourceCulture);
            }
        }
        
        public static string strMaterialFoil {
            get {
                return ResourceManager.GetString("strMaterialFoil", resourceCulture);
            }
        }
        
        public static string strMaterialForm {
            get {
                return ResourceManager.GetString("strMaterialForm", resourceCulture);
            }
        }
        
        /// <summary>
        /// strMaterialInside and strMaterialOutside are two entries, distinct from strSillInside
        /// and strSillOutside.
        /// </summary>
        public static string strMaterialInside {
            get {
                return ResourceManager.GetString("strMaterialInside", resourceCulture);
            }
        }
        
        public static string strMaterialMineralWool {
            get {
                return ResourceManager.GetString("strMaterialMineralWool", resourceCulture);
            }
        }
        
        public static string strMaterialOutside {
            get {
                return ResourceManager.GetString("strMaterialOutside", resourceCulture);
            }
        }
        
        public static string strMaterialUserDatabaseFileName {
            get {
                return ResourceManager.GetString("strMaterialUserDatabaseFileName", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strMatWallFace keys (Bottom, Inner, Outer, Top) are separate from the WallFace keys
        /// near the end, which lack the prefix.
        /// </summary>
        public static string strMatWallFaceBottom {
            get {
                return ResourceManager.GetString("strMatWallFaceBottom", resourceCulture);
            }
        }
        
        public static string strMatWallFaceInner {
            get {
                return ResourceManager.GetString("strMatWallFaceInner", resourceCulture);
            }
        }
        
        public static string strMatWallFaceOuter {
            get {
                return ResourceManager.GetString("strMatWallFaceOuter", resourceCulture);
            }
        }
        
        public static string strMatWallFaceTop {
            get {
                return ResourceManager.GetString("strMatWallFaceTop", resourceCulture);
            }
        }
        
        /// <summary>
        /// strMitreLeftAllowed and strMitreRightAllowed are two labels read independently.
        /// </summary>
        public static string strMitreLeftAllowed {
            get {
                return ResourceManager.GetString("strMitreLeftAllowed", resourceCulture);
            }
        }
        
        public static string strMitreRightAllowed {
            get {
                return ResourceManager.GetString("strMitreRightAllowed", resourceCulture);
            }
        }
        
        /// <summary>
        /// strName is separate from strObjectName and strVisuName.
        /// </summary>
        public static string strName {
            get {
                return ResourceManager.GetString("strName", resourceCulture);
            }
        }
        
        /// <summary>
        /// strNameOwner, strNamePlanner and strNameSite complete the per-party keys started by the
        /// Address entries.
        /// </summary>
        public static string strNameOwner {
            get {
                return ResourceManager.GetString("strNameOwner", resourceCulture);
            }
        }
        
        public static string strNamePlanner {
            get {
                return ResourceManager.GetString("strNamePlanner", resourceCulture);
            }
        }
        
        public static string strNameSite {
            get {
                return ResourceManager.GetString("strNameSite", resourceCulture);
            }
        }
        
        /// <summary>
        /// strNetAreaLower and strNetAreaUpper differ from the Din277 net area keys further down.
        /// </summary>
        public static string strNetAreaLower {
            get {
                return ResourceManager.GetString("strNetAreaLower", resourceCulture);
            }
        }
        
        public static string strNetAreaUpper {
            get {
                return ResourceManager.GetString("strNetAreaUpper", resourceCulture);
            }
        }
        
        /// <summary>
        /// strNewBar and tipBarEditorNewBar are separate entries; one name does not stand for the
        /// other.
        /// </summary>
        public static string strNewBar {
            get {
                return ResourceManager.GetString("strNewBar", resourceCulture);
            }
        }
        
        public static string strNewContourPointTitle {
            get {
                return ResourceManager.GetString("strNewContourPointTitle", resourceCulture);
            }
        }
        
        public static string strNewFoil {
            get {
                return ResourceManager.GetString("strNewFoil", resourceCulture);
            }
        }
        
        public static string strNewFolder {
            get {
                return ResourceManager.GetString("strNewFolder", resourceCulture);
            }
        }
        
        /// <summary>
        /// strNewStory and strDefaultNewStoryName are separate texts.
        /// </summary>
        public static string strNewStory {
            get {
                return ResourceManager.GetString("strNewStory", resourceCulture);
            }
        }
        
        public static string strNoApartment {
            get {
                return ResourceManager.GetString("strNoApartment", resourceCulture);
            }
        }
        
        /// <summary>
        /// strNoVisuMatLink and strSelVisuMatLink are two keys; the getter decides nothing about
        /// links.
        /// </summary>
        public static string strNoVisuMatLink {
            get {
                return ResourceManager.GetString("strNoVisuMatLink", resourceCulture);
            }
        }
        
        public static string strObjectFile {
            get {
                return ResourceManager.GetString("strObjectFile", resourceCulture);
            }
        }
        
        public static string strObjectName {
            get {
                return ResourceManager.GetString("strObjectName", resourceCulture);
            }
        }
        
        /// <summary>
        /// strOneZone and strTwoZone are labels only; no zone count is held.
        /// </summary>
        public static string strOneZone {
            get {
                return ResourceManager.GetString("strOneZone", resourceCulture);
            }
        }
        
        /// <summary>
        /// Same raw-format behaviour as the other DetailsFormat keys.
        /// </summary>
        public static string strOpeningConstructionDetailsFormat {
            get {
                return ResourceManager.GetString("strOpeningConstructionDetailsFormat", resourceCulture);
            }
        }
        
        public static string strOpeningConstructionFileDescription {
            get {
                return ResourceManager.GetString("strOpeningConstructionFileDescription", resourceCulture);
            }
        }
        
        public static string strOpeningConstructionUnknown {
            get {
                return ResourceManager.GetString("strOpeningConstructionUnknown", resourceCulture);
            }
        }
        
        public static string strOpeningProps {
            get {
                return ResourceManager.GetString("strOpeningProps", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the label text alone.
        /// </summary>
        public static string strPackingPiece {
            get {
                return ResourceManager.GetString("strPackingPiece", resourceCulture);
            }
        }
        
        public static string strPanelingThickness {
            get {
                return ResourceManager.GetString("strPanelingThickness", resourceCulture);
            }
        }
        
        /// <summary>
        /// strParameter, strParameterFrame and strParameterRaster are three separate keys.
        /// </summary>
        public static string strParameter {
            get {
                return ResourceManager.GetString("strParameter", resourceCulture);
            }
        }
        
        public static string strParameterFrame {
            get {
                return ResourceManager.GetString("strParameterFrame", resourceCulture);
            }
        }
        
        public static string strParameterRaster {
            get {
                return ResourceManager.GetString("strParameterRaster", resourceCulture);
            }
        }
        
        public static string strParapetHeight {
            get {
                return ResourceManager.GetString("strParapetHeight", resourceCulture);
            }
        }
        
        /// <summary>
        /// strProfile and its Bars, Casement and Frame variants each read their own entry.
        /// </summary>
        public static string strProfile {
            get {
                return ResourceManager.GetString("strProfile", resourceCulture);
            }
        }
        
        public static string strProfileBars {
            get {
                return ResourceManager.GetString("strProfileBars", resourceCulture);
            }
        }
        
        public static string strProfileCasement {
            get {
                return ResourceManager.GetString("strProfileCasement", resourceCulture);
            }
        }
        
        public static string strProfileFrame {
            get {
                return ResourceManager.GetString("strProfileFrame", resourceCulture);
            }
        }
        
        /// <summary>
        /// strProjectOwner, strProjectPlanner and strProjectSite are section captions separate from
        /// the per-party address keys.
        /// </summary>
        public static string strProjectOwner {
            get {
                return ResourceManager.GetString("strProjectOwner", resourceCulture);
            }
        }
        
        public static string strProjectPlanner {
            get {
                return ResourceManager.GetString("strProjectPlanner", resourceCulture);
            }
        }
        
        public static string strProjectSettingsTitle {
            get {
                return ResourceManager.GetString("strProjectSettingsTitle", resourceCulture);
            }
        }
        
        public static string strProjectSite {
            get {
                return ResourceManager.GetString("strProjectSite", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strRabbet keys (Bottom, Depth, Left, Right, Top, Type) are six independent entries.
        /// </summary>
        public static string strRabbetBottom {
            get {
                return ResourceManager.GetString("strRabbetBottom", resourceCulture);
            }
        }
        
        public static string strRabbetDepth {
            get {
                return ResourceManager.GetString("strRabbetDepth", resourceCulture);
            }
        }
        
        public static string strRabbetLeft {
            get {
                return ResourceManager.GetString("strRabbetLeft", resourceCulture);
            }
        }
        
        public static string strRabbetRight {
            get {
                return ResourceManager.GetString("strRabbetRight", resourceCulture);
            }
        }
        
        public static string strRabbetTop {
            get {
                return ResourceManager.GetString("strRabbetTop", resourceCulture);
            }
        }
        
        public static string strRabbetType {
            get {
                return ResourceManager.GetString("strRabbetType", resourceCulture);
            }
        }
        
        public static string strRafter {
            get {
                return ResourceManager.GetString("strRafter", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the caption text; no representation setting is read.
        /// </summary>
        public static string strRepresentationProps {
            get {
                return ResourceManager.GetString("strRepresentationProps", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strReveal keys each return their own text; strRevealLineProps is distinct from
        /// strLineProps.
        /// </summary>
        public static string strRevealAngles {
            get {
                return ResourceManager.GetString("strRevealAngles", resourceCulture);
            }
        }
        
        public static string strRevealBottomVertical {
            get {
                return ResourceManager.GetString("strRevealBottomVertical", resourceCulture);
            }
        }
        
        public static string strRevealDepth {
            get {
                return ResourceManager.GetString("strRevealDepth", resourceCulture);
            }
        }
        
        public static string strRevealLineProps {
            get {
                return ResourceManager.GetString("strRevealLineProps", resourceCulture);
            }
        }
        
        public static string strRevealTopHorizontal {
            get {
                return ResourceManager.GetString("strRevealTopHorizontal", resourceCulture);
            }
        }
        
        public static string strRevealTypes {
            get {
                return ResourceManager.GetString("strRevealTypes", resourceCulture);
            }
        }
        
        /// <summary>
        /// strRidgeHeight and strRidgePurlin share only their prefix.
        /// </summary>
        public static string strRidgeHeight {
            get {
                return ResourceManager.GetString("strRidgeHeight", resourceCulture);
            }
        }
        
        public static string strRidgePurlin {
            get {
                return ResourceManager.GetString("strRidgePurlin", resourceCulture);
            }
        }
        
        public static string strRight {
            get {
                return ResourceManager.GetString("strRight", resourceCulture);
            }
        }
        
        /// <summary>
        /// strRoofDialogTitle is read apart from the Roof three-form set that follows.
        /// </summary>
        public static string strRoofDialogTitle {
            get {
                return ResourceManager.GetString("strRoofDialogTitle", resourceCulture);
            }
        }
        
        public static string strRoofGenitive {
            get {
                return ResourceManager.GetString("strRoofGenitive", resourceCulture);
            }
        }
        
        public static string strRoofPlural {
            get {
                return ResourceManager.GetString("strRoofPlural", resourceCulture);
            }
        }
        
        public static string strRoofSingular {
            get {
                return ResourceManager.GetString("strRoofSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// The RoofWindow set is separate from the Roof set; neither getter falls back to the
        /// other.
        /// </summary>
        public static string strRoofWindowGenitive {
            get {
                return ResourceManager.GetString("strRoofWindowGenitive", resourceCulture);
            }
        }
        
        public static string strRoofWindowPlural {
            get {
                return ResourceManager.GetString("strRoofWindowPlural", resourceCulture);
            }
        }
        
        public static string strRoofWindowSingular {
            get {
                return ResourceManager.GetString("strRoofWindowSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// Four keys differ only in their three-digit suffix. Each is a separate entry, and the
        /// getter gives the digits no meaning.
        /// </summary>
        public static string strRoomAreaContribution000 {
            get {
                return ResourceManager.GetString("strRoomAreaContribution000", resourceCulture);
            }
        }
        
        public static string strRoomAreaContribution025 {
            get {
                return ResourceManager.GetString("strRoomAreaContribution025", resourceCulture);
            }
        }
        
        public static string strRoomAreaContribution050 {
            get {
                return ResourceManager.GetString("strRoomAreaContribution050", resourceCulture);
            }
        }
        
        public static string strRoomAreaContribution100 {
            get {
                return ResourceManager.GetString("strRoomAreaContribution100", resourceCulture);
            }
        }
        
        /// <summary>
        /// strRoomBoundaryTypeA, B and C differ in their last letter only; each must exist in the
        /// resources.
        /// </summary>
        public static string strRoomBoundaryTypeA {
            get {
                return ResourceManager.GetString("strRoomBoundaryTypeA", resourceCulture);
            }
        }
        
        public static string strRoomBoundaryTypeB {
            get {
                return ResourceManager.GetString("strRoomBoundaryTypeB", resourceCulture);
            }
        }
        
        public static string strRoomBoundaryTypeC {
            get {
                return ResourceManager.GetString("strRoomBoundaryTypeC", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Room three-form set is separate from strRoomTextGenitive, strRoomTextPlural and
        /// strRoomTextSingular further down.
        /// </summary>
        public static string strRoomGenitive {
            get {
                return ResourceManager.GetString("strRoomGenitive", resourceCulture);
            }
        }
        
        public static string strRoomLabelApartment {
            get {
                return ResourceManager.GetString("strRoomLabelApartment", resourceCulture);
            }
        }
        
        public static string strRoomLabelContourVolume {
            get {
                return ResourceManager.GetString("strRoomLabelContourVolume", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Din277 room label keys (AreaUsage, NetAreaLower, NetAreaSum, NetAreaUpper,
        /// NetVolume) are five separate entries.
        /// </summary>
        public static string strRoomLabelDin277AreaUsage {
            get {
                return ResourceManager.GetString("strRoomLabelDin277AreaUsage", resourceCulture);
            }
        }
        
        public static string strRoomLabelDin277NetAreaLower {
            get {
                return ResourceManager.GetString("strRoomLabelDin277NetAreaLower", resourceCulture);
            }
        }
        
        public static string strRoomLabelDin277NetAreaSum {
            get {
                return ResourceManager.GetString("strRoomLabelDin277NetAreaSum", resourceCulture);
            }
        }
        
        public static string strRoomLabelDin277NetAreaUpper {
            get {
                return ResourceManager.GetString("strRoomLabelDin277NetAreaUpper", resourceCulture);
            }
        }
        
        public static string strRoomLabelDin277NetVolume {
            get {
                return ResourceManager.GetString("strRoomLabelDin277NetVolume", resourceCulture);
            }
        }
        
        public static string strRoomLabelFloorArea {
            get {
                return ResourceManager.GetString("strRoomLabelFloorArea", resourceCulture);
            }
        }
        
        /// <summary>
        /// strRoomLabelFloorOutline is distinct from strRoomLabelFloorArea.
        /// </summary>
        public static string strRoomLabelFloorOutline {
            get {
                return ResourceManager.GetString("strRoomLabelFloorOutline", resourceCulture);
            }
        }
        
        public static string strRoomLabelName {
            get {
                return ResourceManager.GetString("strRoomLabelName", resourceCulture);
            }
        }
        
        /// <summary>
        /// The prefix keys end in 01 or 02; the digits are part of each key, and the getter
        /// attaches no order to them.
        /// </summary>
        public static string strRoomLabelPrefixArea01 {
            get {
                return ResourceManager.GetString("strRoomLabelPrefixArea01", resourceCulture);
            }
        }
        
        public static string strRoomLabelPrefixArea02 {
            get {
                return ResourceManager.GetString("strRoomLabelPrefixArea02", resourceCulture);
            }
        }
        
        public static string strRoomLabelPrefixOutline01 {
            get {
                return ResourceManager.GetString("strRoomLabelPrefixOutline01", resourceCulture);
            }
        }
        
        public static string strRoomLabelPrefixOutline02 {
            get {
                return ResourceManager.GetString("strRoomLabelPrefixOutline02", resourceCulture);
            }
        }
        
        public static string strRoomLabelPrefixVolume01 {
            get {
                return ResourceManager.GetString("strRoomLabelPrefixVolume01", resourceCulture);
            }
        }
        
        public static string strRoomLabelPrefixVolume02 {
            get {
                return ResourceManager.GetString("strRoomLabelPrefixVolume02", resourceCulture);
            }
        }
        
        /// <summary>
        /// strRoomLabelWoFlVArea and strRoomLabelWoFlVAreaType must match with this exact casing.
        /// </summary>
        public static string strRoomLabelWoFlVArea {
            get {
                return ResourceManager.GetString("strRoomLabelWoFlVArea", resourceCulture);
            }
        }
        
        public static string strRoomLabelWoFlVAreaType {
            get {
                return ResourceManager.GetString("strRoomLabelWoFlVAreaType", resourceCulture);
            }
        }
        
        public static string strRoomPlural {
            get {
                return ResourceManager.GetString("strRoomPlural", resourceCulture);
            }
        }
        
        public static string strRoomSingular {
            get {
                return ResourceManager.GetString("strRoomSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// strRoomSolids is separate from the Room three-form set.
        /// </summary>
        public static string strRoomSolids {
            get {
                return ResourceManager.GetString("strRoomSolids", resourceCulture);
            }
        }
        
        public static string strRoomTextGenitive {
            get {
                return ResourceManager.GetString("strRoomTextGenitive", resourceCulture);
            }
        }
        
        public static string strRoomTextPlural {
            get {
                return ResourceManager.GetString("strRoomTextPlural", resourceCulture);
            }
        }
        
        public static string strRoomTextSingular {
            get {
                return ResourceManager.GetString("strRoomTextSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the label only; no angle is read.
        /// </summary>
        public static string strRotation {
            get {
                return ResourceManager.GetString("strRotation", resourceCulture);
            }
        }
        
        public static string strSelVisuMatLink {
            get {
                return ResourceManager.GetString("strSelVisuMatLink", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the separator as stored, so it can vary by culture. Whitespace in the stored
        /// text is returned unchanged.
        /// </summary>
        public static string strSeparator {
            get {
                return ResourceManager.GetString("strSeparator", resourceCulture);
            }
        }
        
        /// <summary>
        /// strShowSymbol and strSymbol are two keys.
        /// </summary>
        public static string strShowSymbol {
            get {
                return ResourceManager.GetString("strShowSymbol", resourceCulture);
            }
        }
        
        public static string strSillInside {
            get {
                return ResourceManager.GetString("strSillInside", resourceCulture);
            }
        }
        
        public static string strSillOutside {
            get {
                return ResourceManager.GetString("strSillOutside", resourceCulture);
            }
        }
        
        /// <summary>
        /// strSillProps is distinct from the SillText three-form set that follows.
        /// </summary>
        public static string strSillProps {
            get {
                return ResourceManager.GetString("strSillProps", resourceCulture);
            }
        }
        
        public static string strSillTextGenitive {
            get {
                return ResourceManager.GetString("strSillTextGenitive", resourceCulture);
            }
        }
        
        public static string strSillTextPlural {
            get {
                return ResourceManager.GetString("strSillTextPlural", resourceCulture);
            }
        }
        
        public static string strSillTextSingular {
            get {
                return ResourceManager.GetString("strSillTextSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// strSingleLeafLeftHinge and strSingleLeafRightHinge each read their own entry.
        /// </summary>
        public static string strSingleLeafLeftHinge {
            get {
                return ResourceManager.GetString("strSingleLeafLeftHinge", resourceCulture);
            }
        }
        
        public static string strSingleLeafRightHinge {
            get {
                return ResourceManager.GetString("strSingleLeafRightHinge", resourceCulture);
            }
        }
        
        /// <summary>
        /// strSortListOfUsedfMaterials sits beside the two delete keys with the same spelling; each
        /// is looked up separately.
        /// </summary>
        public static string strSortListOfUsedfMaterials {
            get {
                return ResourceManager.GetString("strSortListOfUsedfMaterials", resourceCulture);
            }
        }
        
        /// <summary>
        /// strStair, strStairs and the StairText three-form set are five distinct keys.
        /// </summary>
        public static string strStair {
            get {
                return ResourceManager.GetString("strStair", resourceCulture);
            }
        }
        
        public static string strStairs {
            get {
                return ResourceManager.GetString("strStairs", resourceCulture);
            }
        }
        
        public static string strStairTextGenitive {
            get {
                return ResourceManager.GetString("strStairTextGenitive", resourceCulture);
            }
        }
        
        public static string strStairTextPlural {
            get {
                return ResourceManager.GetString("strStairTextPlural", resourceCulture);
            }
        }
        
        public static string strStairTextSingular {
            get {
                return ResourceManager.GetString("strStairTextSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// A status text read at the moment of the call; a Culture change afterwards does not
        /// update text already shown.
        /// </summary>
        public static string strStatusChooseContour {
            get {
                return ResourceManager.GetString("strStatusChooseContour", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Story set repeats the three-form pattern.
        /// </summary>
        public static string strStoryGenitive {
            get {
                return ResourceManager.GetString("strStoryGenitive", resourceCulture);
            }
        }
        
        public static string strStoryPlural {
            get {
                return ResourceManager.GetString("strStoryPlural", resourceCulture);
            }
        }
        
        public static string strStorySingular {
            get {
                return ResourceManager.GetString("strStorySingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strSubCategory keys for door and window constructions, doors, layouts, roof windows
        /// and windows are six entries.
        /// </summary>
        public static string strSubCategoryDoorConstructions {
            get {
                return ResourceManager.GetString("strSubCategoryDoorConstructions", resourceCulture);
            }
        }
        
        public static string strSubCategoryDoors {
            get {
                return ResourceManager.GetString("strSubCategoryDoors", resourceCulture);
            }
        }
        
        public static string strSubCategoryLayouts {
            get {
                return ResourceManager.GetString("strSubCategoryLayouts", resourceCulture);
            }
        }
        
        public static string strSubCategoryRoofWindows {
            get {
                return ResourceManager.GetString("strSubCategoryRoofWindows", resourceCulture);
            }
        }
        
        public static string strSubCategoryWindowConstructions {
            get {
                return ResourceManager.GetString("strSubCategoryWindowConstructions", resourceCulture);
            }
        }
        
        public static string strSubCategoryWindows {
            get {
                return ResourceManager.GetString("strSubCategoryWindows", resourceCulture);
            }
        }
        
        /// <summary>
        /// strSupportEllipse, strSupportRect and strSupportType are separate from strSupports and
        /// the Support three-form set.
        /// </summary>
        public static string strSupportEllipse {
            get {
                return ResourceManager.GetString("strSupportEllipse", resourceCulture);
            }
        }
        
        public static string strSupportGenitive {
            get {
                return ResourceManager.GetString("strSupportGenitive", resourceCulture);
            }
        }
        
        public static string strSupportPlural {
            get {
                return ResourceManager.GetString("strSupportPlural", resourceCulture);
            }
        }
        
        public static string strSupportRect {
            get {
                return ResourceManager.GetString("strSupportRect", resourceCulture);
            }
        }
        
        public static string strSupports {
            get {
                return ResourceManager.GetString("strSupports", resourceCulture);
            }
        }
        
        public static string strSupportSingular {
            get {
                return ResourceManager.GetString("strSupportSingular", resourceCulture);
            }
        }
        
        public static string strSupportType {
            get {
                return ResourceManager.GetString("strSupportType", resourceCulture);
            }
        }
        
        public static string strSymbol {
            get {
                return ResourceManager.GetString("strSymbol", resourceCulture);
            }
        }
        
        /// <summary>
        /// strTerrain, strTerrainArea, strTerrainDlgTitle and strTerrainElement are independent
        /// keys.
        /// </summary>
        public static string strTerrain {
            get {
                return ResourceManager.GetString("strTerrain", resourceCulture);
            }
        }
        
        public static string strTerrainArea {
            get {
                return ResourceManager.GetString("strTerrainArea", resourceCulture);
            }
        }
        
        public static string strTerrainDlgTitle {
            get {
                return ResourceManager.GetString("strTerrainDlgTitle", resourceCulture);
            }
        }
        
        public static string strTerrainElement {
            get {
                return ResourceManager.GetString("strTerrainElement", resourceCulture);
            }
        }
        
        public static string strTerrainElementBed {
            get {
                return ResourceManager.GetString("strTerrainElementBed", resourceCulture);
            }
        }
        
        public static string strTerrainElementPath {
            get {
                return ResourceManager.GetString("strTerrainElementPath", resourceCulture);
            }
        }
        
        public static string strTerrainElementTerrace {
            get {
                return ResourceManager.GetString("strTerrainElementTerrace", resourceCulture);
            }
        }
        
        /// <summary>
        /// ResourceTable.Ids.TerrainElementWater is a constant without the str prefix, so it is not
        /// this key. Passed to a lookup, it would name a different entry.
        /// </summary>
        public static string strTerrainElementWater {
            get {
                return ResourceManager.GetString("strTerrainElementWater", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strTerrainForm keys (Bank, Drain, Hill, Hollow, Plateau, Slope) each return their
        /// own text.
        /// </summary>
        public static string strTerrainFormBank {
            get {
                return ResourceManager.GetString("strTerrainFormBank", resourceCulture);
            }
        }
        
        public static string strTerrainFormDrain {
            get {
                return ResourceManager.GetString("strTerrainFormDrain", resourceCulture);
            }
        }
        
        public static string strTerrainFormHill {
            get {
                return ResourceManager.GetString("strTerrainFormHill", resourceCulture);
            }
        }
        
        public static string strTerrainFormHollow {
            get {
                return ResourceManager.GetString("strTerrainFormHollow", resourceCulture);
            }
        }
        
        public static string strTerrainFormPlateau {
            get {
                return ResourceManager.GetString("strTerrainFormPlateau", resourceCulture);
            }
        }
        
        public static string strTerrainFormSlope {
            get {
                return ResourceManager.GetString("strTerrainFormSlope", resourceCulture);
            }
        }
        
        /// <summary>
        /// strTerrainShaper is separate from the TerrainForm keys.
        /// </summary>
        public static string strTerrainShaper {
            get {
                return ResourceManager.GetString("strTerrainShaper", resourceCulture);
            }
        }
        
        /// <summary>
        /// Same name as ResourceHelper.strTextureTransform, which returns the key literally. This
        /// property performs the resource lookup.
        /// </summary>
        public static string strTextureTransform {
            get {
                return ResourceManager.GetString("strTextureTransform", resourceCulture);
            }
        }
        
        /// <summary>
        /// Eighteen strTextVar keys follow: six fields (Name, Remarks, Street1, Street2, Title,
        /// Town) for each of Owner, Planner and Site.
        /// </summary>
        public static string strTextVarProjectOwnerName {
            get {
                return ResourceManager.GetString("strTextVarProjectOwnerName", resourceCulture);
            }
        }
        
        public static string strTextVarProjectOwnerRemarks {
            get {
                return ResourceManager.GetString("strTextVarProjectOwnerRemarks", resourceCulture);
            }
        }
        
        public static string strTextVarProjectOwnerStreet1 {
            get {
                return ResourceManager.GetString("strTextVarProjectOwnerStreet1", resourceCulture);
            }
        }
        
        public static string strTextVarProjectOwnerStreet2 {
            get {
                return ResourceManager.GetString("strTextVarProjectOwnerStreet2", resourceCulture);
            }
        }
        
        public static string strTextVarProjectOwnerTitle {
            get {
                return ResourceManager.GetString("strTextVarProjectOwnerTitle", resourceCulture);
            }
        }
        
        public static string strTextVarProjectOwnerTown {
            get {
                return ResourceManager.GetString("strTextVarProjectOwnerTown", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Planner text-variable keys mirror the Owner ones but are read from their own
        /// entries.
        /// </summary>
        public static string strTextVarProjectPlannerName {
            get {
                return ResourceManager.GetString("strTextVarProjectPlannerName", resourceCulture);
            }
        }
        
        public static string strTextVarProjectPlannerRemarks {
            get {
                return ResourceManager.GetString("strTextVarProjectPlannerRemarks", resourceCulture);
            }
        }
        
        public static string strTextVarProjectPlannerStreet1 {
            get {
                return ResourceManager.GetString("strTextVarProjectPlannerStreet1", resourceCulture);
            }
        }
        
        public static string strTextVarProjectPlannerStreet2 {
            get {
                return ResourceManager.GetString("strTextVarProjectPlannerStreet2", resourceCulture);
            }
        }
        
        public static string strTextVarProjectPlannerTitle {
            get {
                return ResourceManager.GetString("strTextVarProjectPlannerTitle", resourceCulture);
            }
        }
        
        public static string strTextVarProjectPlannerTown {
            get {
                return ResourceManager.GetString("strTextVarProjectPlannerTown", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Site text-variable keys complete the set; none of them falls back to the Owner or
        /// Planner texts.
        /// </summary>
        public static string strTextVarProjectSiteName {
            get {
                return ResourceManager.GetString("strTextVarProjectSiteName", resourceCulture);
            }
        }
        
        public static string strTextVarProjectSiteRemarks {
            get {
                return ResourceManager.GetString("strTextVarProjectSiteRemarks", resourceCulture);
            }
        }
        
        public static string strTextVarProjectSiteStreet1 {
            get {
                return ResourceManager.GetString("strTextVarProjectSiteStreet1", resourceCulture);
            }
        }
        
        public static string strTextVarProjectSiteStreet2 {
            get {
                return ResourceManager.GetString("strTextVarProjectSiteStreet2", resourceCulture);
            }
        }
        
        public static string strTextVarProjectSiteTitle {
            get {
                return ResourceManager.GetString("strTextVarProjectSiteTitle", resourceCulture);
            }
        }
        
        public static string strTextVarProjectSiteTown {
            get {
                return ResourceManager.GetString("strTextVarProjectSiteTown", resourceCulture);
            }
        }
        
        /// <summary>
        /// ResourceHelper.strThickness shares this name without a lookup; only this property
        /// depends on Culture.
        /// </summary>
        public static string strThickness {
            get {
                return ResourceManager.GetString("strThickness", resourceCulture);
            }
        }
        
        public static string strTop {
            get {
                return ResourceManager.GetString("strTop", resourceCulture);
            }
        }
        
        /// <summary>
        /// strTownOwner, strTownPlanner and strTownSite are separate from the strTextVar Town keys.
        /// </summary>
        public static string strTownOwner {
            get {
                return ResourceManager.GetString("strTownOwner", resourceCulture);
            }
        }
        
        public static string strTownPlanner {
            get {
                return ResourceManager.GetString("strTownPlanner", resourceCulture);
            }
        }
        
        public static string strTownSite {
            get {
                return ResourceManager.GetString("strTownSite", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the label text only.
        /// </summary>
        public static string strTransfer {
            get {
                return ResourceManager.GetString("strTransfer", resourceCulture);
            }
        }
        
        public static string strTrimmerJoist {
            get {
                return ResourceManager.GetString("strTrimmerJoist", resourceCulture);
            }
        }
        
        public static string strTwoZone {
            get {
                return ResourceManager.GetString("strTwoZone", resourceCulture);
            }
        }
        
        /// <summary>
        /// strUnbeheat keeps a capital U, unlike strbeheat. Each key must match its own casing.
        /// </summary>
        public static string strUnbeheat {
            get {
                return ResourceManager.GetString("strUnbeheat", resourceCulture);
            }
        }
        
        /// <summary>
        /// The key is strUnKnow exactly, casing included.
        /// </summary>
        public static string strUnKnow {
            get {
                return ResourceManager.GetString("strUnKnow", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the label; no layout or bearing data is touched.
        /// </summary>
        public static string strUseLayoutBearing {
            get {
                return ResourceManager.GetString("strUseLayoutBearing", resourceCulture);
            }
        }
        
        /// <summary>
        /// ResourceHelper.strUseMaterialFillProps has the same name but no lookup.
        /// </summary>
        public static string strUseMaterialFillProps {
            get {
                return ResourceManager.GetString("strUseMaterialFillProps", resourceCulture);
            }
        }
        
        /// <summary>
        /// strUserMaterials and strUserMaterialsFileName are distinct keys.
        /// </summary>
        public static string strUserMaterials {
            get {
                return ResourceManager.GetString("strUserMaterials", resourceCulture);
            }
        }
        
        public static string strUserMaterialsFileName {
            get {
                return ResourceManager.GetString("strUserMaterialsFileName", resourceCulture);
            }
        }
        
        public static string strValleyBoard {
            get {
                return ResourceManager.GetString("strValleyBoard", resourceCulture);
            }
        }
        
        public static string strValleyRafter {
            get {
                return ResourceManager.GetString("strValleyRafter", resourceCulture);
            }
        }
        
        /// <summary>
        /// strVentilation and strVentilationWith are two entries, although one name contains the
        /// other.
        /// </summary>
        public static string strVentilation {
            get {
                return ResourceManager.GetString("strVentilation", resourceCulture);
            }
        }
        
        public static string strVentilationWith {
            get {
                return ResourceManager.GetString("strVentilationWith", resourceCulture);
            }
        }
        
        public static string strVisuName {
            get {
                return ResourceManager.GetString("strVisuName", resourceCulture);
            }
        }
        
        /// <summary>
        /// strWall is separate from strWallSingular; the two may hold different text.
        /// </summary>
        public static string strWall {
            get {
                return ResourceManager.GetString("strWall", resourceCulture);
            }
        }
        
        public static string strWallAutoHeight {
            get {
                return ResourceManager.GetString("strWallAutoHeight", resourceCulture);
            }
        }
        
        /// <summary>
        /// strWallDepthIntoEarth and strWallFaceLineProps are independent labels.
        /// </summary>
        public static string strWallDepthIntoEarth {
            get {
                return ResourceManager.GetString("strWallDepthIntoEarth", resourceCulture);
            }
        }
        
        public static string strWallFaceLineProps {
            get {
                return ResourceManager.GetString("strWallFaceLineProps", resourceCulture);
            }
        }
        
        public static string strWallGenitive {
            get {
                return ResourceManager.GetString("strWallGenitive", resourceCulture);
            }
        }
        
        public static string strWallPlural {
            get {
                return ResourceManager.GetString("strWallPlural", resourceCulture);
            }
        }
        
        public static string strWallSingular {
            get {
                return ResourceManager.GetString("strWallSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// strWallType is a caption distinct from the strWallType keys that name individual types.
        /// </summary>
        public static string strWallType {
            get {
                return ResourceManager.GetString("strWallType", resourceCulture);
            }
        }
        
        /// <summary>
        /// strWallTypeCarryingInner and strWallTypeNotCarryingInner are separate keys, not one text
        /// with a negation.
        /// </summary>
        public static string strWallTypeCarryingInner {
            get {
                return ResourceManager.GetString("strWallTypeCarryingInner", resourceCulture);
            }
        }
        
        public static string strWallTypeDormer {
            get {
                return ResourceManager.GetString("strWallTypeDormer", resourceCulture);
            }
        }
        
        public static string strWallTypeLightWeight {
            get {
                return ResourceManager.GetString("strWallTypeLightWeight", resourceCulture);
            }
        }
        
        public static string strWallTypeMoveable {
            get {
                return ResourceManager.GetString("strWallTypeMoveable", resourceCulture);
            }
        }
        
        public static string strWallTypeNotCarryingInner {
            get {
                return ResourceManager.GetString("strWallTypeNotCarryingInner", resourceCulture);
            }
        }
        
        public static string strWallTypeOuter {
            get {
                return ResourceManager.GetString("strWallTypeOuter", resourceCulture);
            }
        }
        
        public static string strWallTypeUnderBeam {
            get {
                return ResourceManager.GetString("strWallTypeUnderBeam", resourceCulture);
            }
        }
        
        public static string strWallTypeUpstandBeam {
            get {
                return ResourceManager.GetString("strWallTypeUpstandBeam", resourceCulture);
            }
        }
        
        /// <summary>
        /// strWallTypeVirtual is the last of the wall type keys; each of them reads its own entry.
        /// </summary>
        public static string strWallTypeVirtual {
            get {
                return ResourceManager.GetString("strWallTypeVirtual", resourceCulture);
            }
        }
        
        public static string strWidth {
            get {
                return ResourceManager.GetString("strWidth", resourceCulture);
            }
        }
        
        /// <summary>
        /// The WindowConstruction three-form set is separate from the Window set below.
        /// </summary>
        public static string strWindowConstructionGenitive {
            get {
                return ResourceManager.GetString("strWindowConstructionGenitive", resourceCulture);
            }
        }
        
        public static string strWindowConstructionPlural {
            get {
                return ResourceManager.GetString("strWindowConstructionPlural", resourceCulture);
            }
        }
        
        public static string strWindowConstructionSingular {
            get {
                return ResourceManager.GetString("strWindowConstructionSingular", resourceCulture);
            }
        }
        
        public static string strWindowGenitive {
            get {
                return ResourceManager.GetString("strWindowGenitive", resourceCulture);
            }
        }
        
        /// <summary>
        /// strWindowMaterials is distinct from the Window three-form keys.
        /// </summary>
        public static string strWindowMaterials {
            get {
                return ResourceManager.GetString("strWindowMaterials", resourceCulture);
            }
        }
        
        public static string strWindowPlural {
            get {
                return ResourceManager.GetString("strWindowPlural", resourceCulture);
            }
        }
        
        public static string strWindowSingular {
            get {
                return ResourceManager.GetString("strWindowSingular", resourceCulture);
            }
        }
        
        /// <summary>
        /// Properties.Resources.wrongPasswordMsg returns its own name without a lookup. This key is
        /// looked up under Culture.
        /// </summary>
        public static string strWrongMaterialAdminPassword {
            get {
                return ResourceManager.GetString("strWrongMaterialAdminPassword", resourceCulture);
            }
        }
        
        /// <summary>
        /// strZone and strZoneProp are two entries.
        /// </summary>
        public static string strZone {
            get {
                return ResourceManager.GetString("strZone", resourceCulture);
            }
        }
        
        public static string strZoneProp {
            get {
                return ResourceManager.GetString("strZoneProp", resourceCulture);
            }
        }
        
        /// <summary>
        /// The tipBarEditor keys (Delete, New, NewBar, NewFromSymbol, Save) give one tooltip each,
        /// and each is read when the tooltip is set.
        /// </summary>
        public static string tipBarEditorDelete {
            get {
                return ResourceManager.GetString("tipBarEditorDelete", resourceCulture);
            }
        }
        
        public static string tipBarEditorNew {
            get {
                return ResourceManager.GetString("tipBarEditorNew", resourceCulture);
            }
        }
        
        public static string tipBarEditorNewBar {
            get {
                return ResourceManager.GetString("tipBarEditorNewBar", resourceCulture);
            }
        }
        
        public static string tipBarEditorNewFromSymbol {
            get {
                return ResourceManager.GetString("tipBarEditorNewFromSymbol", resourceCulture);
            }
        }
        
        public static string tipBarEditorSave {
            get {
                return ResourceManager.GetString("tipBarEditorSave", resourceCulture);
            }
        }
        
        /// <summary>
        /// WallFaceFront, WallFaceLeft, WallFaceRear and WallFaceRight carry no str prefix, and
        /// their keys are used exactly so.
        /// </summary>
        public static string WallFaceFront {
            get {
                return ResourceManager.GetString("WallFaceFront", resourceCulture);
            }
        }
        
        public static string WallFaceLeft {
            get {
                return ResourceManager.GetString("WallFaceLeft", resourceCulture);
            }
        }
        
        public static string WallFaceRear {
            get {
                return ResourceManager.GetString("WallFaceRear", resourceCulture);
            }
        }
        
        public static string WallFaceRight {
            get {
                return ResourceManager.GetString("WallFaceRight", resourceCulture);
            }
        }
        
        /// <summary>
        /// The strCheckMaterials keys (Finished, MaterialGood, MaterialInValid, Result) are
        /// separate texts; MaterialInValid keeps its capital V in the key.
        /// </summary>
        public static string strCheckMaterialsFinished {
            get {
                return ResourceManager.GetString("strCheckMaterialsFinished", resourceCulture);
            }
        }
        
        public static string strCheckMaterialsMaterialGood {
            get {
                return ResourceManager.GetString("strCheckMaterialsMaterialGood", resourceCulture);
            }
        }
        
        public static string strCheckMaterialsMaterialInValid {
            get {
                return ResourceManager.GetString("strCheckMaterialsMaterialInValid", resourceCulture);
            }
        }
        
        public static string strCheckMaterialsResult {
            get {
                return ResourceManager.GetString("strCheckMaterialsResult", resourceCulture);
            }
        }
        
        /// <summary>
        /// strClearMaterialList and strClearMaterialListQuestion pair a caption with a question as
        /// two lookups.
        /// </summary>
        public static string strClearMaterialList {
            get {
                return ResourceManager.GetString("strClearMaterialList", resourceCulture);
            }
        }
        
        public static string strClearMaterialListQuestion {
            get {
                return ResourceManager.GetString("strClearMaterialListQuestion", resourceCulture);
            }
        }
        
        /// <summary>
        /// The trailing _0_ is part of the key. The getter performs no substitution, so the caller
        /// applies any formatting.
        /// </summary>
        public static string StairMaterials_0_ {
            get {
                return ResourceManager.GetString("StairMaterials_0_", resourceCulture);
            }
        }
        
        /// <summary>
        /// strMaterialInvalid is distinct from strCheckMaterialsMaterialInValid, which differs in
        /// both wording and casing.
        /// </summary>
        public static string strMaterialInvalid {
            get {
                return ResourceManager.GetString("strMaterialInvalid", resourceCulture);
            }
        }
        
        /// <summary>
        /// Returns the caption only; the getter does not open anything.
        /// </summary>
        public static string strShowMaterialManager {
            get {
                return ResourceManager.GetString("strShowMaterialManager", resourceCulture);
            }
        }
        
        /// <summary>
        /// This is the last string property. A new one needs the same form, with its key passed to
        /// ResourceManager.GetString together with resourceCulture.
        /// </summary>
        public static string strUsedMaterialSeparator {
            get {
                return ResourceManager.GetString("strUsedMaterialSeparator", resourceCulture);
            }
        }
    }
}
