namespace DortaRo.Resources {
    using System;
    
    
    /// <summary>
    ///   Eine stark typisierte Ressourcenklasse zum Nachschlagen von lokalisierten Zeichenfolgen usw.
    /// </summary>
    // Diese Klasse wurde von der StronglyTypedResourceBuilder automatisch generiert
    // -Klasse über ein Tool wie ResGen oder Visual Studio automatisch generiert.
    // Um einen Member hinzuzufügen oder entfernen, bearbeiten Sie die .ResX-Datei und führen Sie dann ResGen
    // mit der /str-Option erneut aus, oder Sie erstellen Ihr VS-Projekt neu.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class Strings {
        
        /// <summary>
        /// Created lazily on first access to ResourceManager and then reused for every property
        /// below.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;
        
        /// <summary>
        /// Null means lookups use the current thread's CurrentUICulture.
        /// </summary>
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
                // The check is not locked. Two threads may each build a manager, and the last one
                // stored wins; both read the same resources.
                if (object.ReferenceEquals(resourceMan, null)) {
                    // The base name equals the one used by ResourceHelper, so both managers read
                    // the same Strings resources. A renamed .resx would break both.
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("DortaRo.Resources.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        ///   Ressourcennachschlagevorgänge, die diese stark typisierte Ressourcenklasse verwenden.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                // Returns null until set, which leaves culture choice to the thread.
                return resourceCulture;
            }
            set {
                // Setting this affects every property of this class for all callers at once, not
                // just one thread.
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die How do you want to move? ähnelt.
        /// </summary>
        public static string howMoveGlobal {
            get {
                // Like every property here, it returns null when the key exists in no culture,
                // including the neutral one.
                return ResourceManager.GetString("howMoveGlobal", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die How do you want to move? ähnelt.
        /// </summary>
        public static string howMoveInPlane {
            get {
                // Shares its neutral text with howMoveGlobal and strHowMove. The keys stay
                // separate so translations can differ per tool.
                return ResourceManager.GetString("howMoveInPlane", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die # Bar ähnelt.
        /// </summary>
        public static string strBar {
            get {
                // The neutral text begins with "#", which is returned verbatim as part of the
                // string.
                return ResourceManager.GetString("strBar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bars ähnelt.
        /// </summary>
        public static string strBars {
            get {
                return ResourceManager.GetString("strBars", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Copy Plane to Plane ähnelt.
        /// </summary>
        public static string strCopyPlaneToPlane {
            get {
                return ResourceManager.GetString("strCopyPlaneToPlane", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Cross Section Text ähnelt.
        /// </summary>
        public static string strCrossSectionTextNote {
            get {
                return ResourceManager.GetString("strCrossSectionTextNote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Message of a copy between properties of the wrong type.
        /// </summary>
        public static string badTypeExceptionString {
            get {
                return ResourceManager.GetString("badTypeExceptionString", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dummy String for Multi-Const ähnelt.
        /// </summary>
        public static string strDummy {
            get {
                // Kept as a resource entry under its own key. Its neutral text names it a dummy
                // for multi-const use.
                return ResourceManager.GetString("strDummy", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Select new Plane ähnelt.
        /// </summary>
        public static string strEnterPlane {
            get {
                return ResourceManager.GetString("strEnterPlane", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Enter Pt1: Poly. Cen. / Both d’al. ähnelt.
        /// </summary>
        public static string strEnterPolyP1 {
            get {
                // The polygon prompts P1, P2, P3 and Px form one sequence of point inputs. Each
                // key holds the prompt for one step.
                return ResourceManager.GetString("strEnterPolyP1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Enter Pt2: Renew Last Pt1 ähnelt.
        /// </summary>
        public static string strEnterPolyP2 {
            get {
                return ResourceManager.GetString("strEnterPolyP2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Enter Pt3: Catch new Width ähnelt.
        /// </summary>
        public static string strEnterPolyP3 {
            get {
                return ResourceManager.GetString("strEnterPolyP3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Enter Pt: Close / Last d’al. / Renew Last Pt. ähnelt.
        /// </summary>
        public static string strEnterPolyPx {
            get {
                return ResourceManager.GetString("strEnterPolyPx", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Finish? ähnelt.
        /// </summary>
        public static string strFinishDiffSolids {
            get {
                return ResourceManager.GetString("strFinishDiffSolids", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fixpoint ähnelt.
        /// </summary>
        public static string strHandlePoint {
            get {
                return ResourceManager.GetString("strHandlePoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die How do you want to move? ähnelt.
        /// </summary>
        public static string strHowMove {
            get {
                return ResourceManager.GetString("strHowMove", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Hide element ähnelt.
        /// </summary>
        public static string strMnuHideElements {
            get {
                // ResourceHelper fetches this entry by its key text "strMnuHideElements" when
                // building the context menu. Renaming the key changes the menu label to null.
                return ResourceManager.GetString("strMnuHideElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Show all hidden elements ähnelt.
        /// </summary>
        public static string strMnuShowAllElements {
            get {
                // Looked up by name for the "show all hidden elements" menu item. It appears only
                // when hidden elements exist.
                return ResourceManager.GetString("strMnuShowAllElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Show only these elements ähnelt.
        /// </summary>
        public static string strMnuShowOnlySelectedElements {
            get {
                // Looked up by name for the "show only selected" menu item, offered only when
                // something is selected.
                return ResourceManager.GetString("strMnuShowOnlySelectedElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Reference plane ähnelt.
        /// </summary>
        public static string strReferencePlane {
            get {
                return ResourceManager.GetString("strReferencePlane", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Please select a plane to rotate ähnelt.
        /// </summary>
        public static string strRotateAroundAxis {
            get {
                return ResourceManager.GetString("strRotateAroundAxis", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Please select the planes to rotate ähnelt.
        /// </summary>
        public static string strRotateAroundAxisCatchPoint {
            get {
                return ResourceManager.GetString("strRotateAroundAxisCatchPoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Click on the first “Rotation Point” ähnelt.
        /// </summary>
        public static string strRotateAroundAxisP1 {
            get {
                return ResourceManager.GetString("strRotateAroundAxisP1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Click on the second “Rotation Point” ähnelt.
        /// </summary>
        public static string strRotateAroundAxisP2 {
            get {
                return ResourceManager.GetString("strRotateAroundAxisP2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Catch the “Target Point” ähnelt.
        /// </summary>
        public static string strRotateAroundAxisTargetPoint {
            get {
                // Same neutral text as strRotateInPlaneCatchPoint. The keys are separate so the
                // two rotate tools can be translated independently.
                return ResourceManager.GetString("strRotateAroundAxisTargetPoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Catch the “Target Point” ähnelt.
        /// </summary>
        public static string strRotateInPlaneCatchPoint {
            get {
                return ResourceManager.GetString("strRotateInPlaneCatchPoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Catch the “Rotation Point” ähnelt.
        /// </summary>
        public static string strRotateInPlaneRotatePoint {
            get {
                // Part of the in-plane rotate sequence: rotation point, catch point, target point
                // each have their own prompt.
                return ResourceManager.GetString("strRotateInPlaneRotatePoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Select now the “Reference point” ähnelt.
        /// </summary>
        public static string strRotateInPlaneTargetPoint {
            get {
                return ResourceManager.GetString("strRotateInPlaneTargetPoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Repositioning Slab ähnelt.
        /// </summary>
        public static string strSlabChangeLocation {
            get {
                return ResourceManager.GetString("strSlabChangeLocation", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Select a single element ähnelt.
        /// </summary>
        public static string strStatusBarToolSelect {
            get {
                return ResourceManager.GetString("strStatusBarToolSelect", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Selecting Elements ähnelt.
        /// </summary>
        public static string strStatusSelectElements {
            get {
                return ResourceManager.GetString("strStatusSelectElements", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die RTool_MESS_Separator ähnelt.
        /// </summary>
        public static string strStatusSeparator {
            get {
                // The neutral value is an identifier-like text, returned as is unless a localized
                // resource set overrides it.
                return ResourceManager.GetString("strStatusSeparator", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die RTool_MESS_Space ähnelt.
        /// </summary>
        public static string strStatusSpace {
            get {
                return ResourceManager.GetString("strStatusSpace", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die RToolVolDiv_Status_Last Step ähnelt.
        /// </summary>
        public static string strStatusToolLastStep {
            get {
                return ResourceManager.GetString("strStatusToolLastStep", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Select elements. &lt;Escape&gt;: Finish. ähnelt.
        /// </summary>
        public static string strStatusToolSelectMulti {
            get {
                // The "&lt;Escape&gt;" in the summary is XML escaping; the stored text contains
                // angle brackets.
                return ResourceManager.GetString("strStatusToolSelectMulti", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die RTool_Status_SelectSinglePlane ähnelt.
        /// </summary>
        public static string strStatusToolSelectPlane {
            get {
                return ResourceManager.GetString("strStatusToolSelectPlane", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die RTool_Status_SelectPlanes ähnelt.
        /// </summary>
        public static string strStatusToolSelectPlanes {
            get {
                return ResourceManager.GetString("strStatusToolSelectPlanes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Target plane ähnelt.
        /// </summary>
        public static string strTargetPlane {
            get {
                return ResourceManager.GetString("strTargetPlane", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Target point ähnelt.
        /// </summary>
        public static string strTargetPoint {
            get {
                return ResourceManager.GetString("strTargetPoint", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die RTool_UNDO_eleSel ähnelt.
        /// </summary>
        public static string strUndoEleSelect {
            get {
                return ResourceManager.GetString("strUndoEleSelect", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Pick error! Wrong polygon line or element outfield. ähnelt.
        /// </summary>
        public static string strWrongSlabPolygon {
            get {
                return ResourceManager.GetString("strWrongSlabPolygon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die RToolSlabAddOpenings_UNDO_andere_eleSel ähnelt.
        /// </summary>
        public static string undoBarEle2P {
            get {
                // The property name differs from the naming pattern of the other keys. It is still
                // looked up by its exact key text "undoBarEle2P".
                return ResourceManager.GetString("undoBarEle2P", resourceCulture);
            }
        }
    }
}
