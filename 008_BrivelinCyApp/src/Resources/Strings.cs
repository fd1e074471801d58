/*
 * Gives the application typed, static access to its localized strings. The ResourceManager
 * property builds one System.Resources.ResourceManager on first use and caches it. Every string
 * property then asks that manager for one key, passing the shared resourceCulture field. Setting
 * Culture therefore changes the language of every later read, and nothing else in the class holds
 * state.
 */
namespace Brivelin.CyApp.Resources {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Strings {
        
        /// <summary>
        /// Cached manager. It stays null until ResourceManager is first read, and after that it is
        /// reused for every lookup.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;
        
        /// <summary>
        /// Culture override shared by all string properties. While it is null,
        /// ResourceManager.GetString falls back to the calling thread's current UI culture.
        /// </summary>
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        /// <summary>
        /// The constructor is internal and every member is static, so code outside this assembly
        /// cannot create an instance and has no need to.
        /// </summary>
        internal Strings() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                // Lazy creation. The first read builds a manager from the base name returned by
                // A.MR.L(38609) and this class's assembly. Later reads skip this branch and return
                // the cached object.
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager(A.MR.L(38609), typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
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
        /// Each getter looks its key up again on every read and keeps no copy of the result. If
        /// neither the chosen culture nor its fallback chain holds the key, GetString returns null
        /// rather than throwing, so callers receive null.
        /// </summary>
        public static string strApplicationExceptionMsg {
            get {
                return ResourceManager.GetString(A.MR.L(38499), resourceCulture);
            }
        }

        public static string strApplicationExceptionTitle {
            get {
                return ResourceManager.GetString(A.MR.L(38552), resourceCulture);
            }
        }
        
        public static string strCurrentUICulture {
            get {
                return ResourceManager.GetString(A.MR.L(41286), resourceCulture);
            }
        }

        public static string strDrawManager {
            get {
                return ResourceManager.GetString(A.MR.L(12929), resourceCulture);
            }
        }
        
        public static string strEnableToolCaption {
            get {
                return ResourceManager.GetString(A.MR.L(41325), resourceCulture);
            }
        }
        
        public static string strFatalErrorApplicationExit {
            get {
                return ResourceManager.GetString(A.MR.L(5004), resourceCulture);
            }
        }
        
        public static string strFatalErrorTitle {
            get {
                return ResourceManager.GetString(A.MR.L(5068), resourceCulture);
            }
        }
        
        public static string strMenuItemAntialiasLight {
            get {
                return ResourceManager.GetString(A.MR.L(41366), resourceCulture);
            }
        }
        
        public static string strMenuItemAntialiasMiddle {
            get {
                return ResourceManager.GetString(A.MR.L(41417), resourceCulture);
            }
        }
        
        public static string strMenuItemAntialiasNone {
            get {
                return ResourceManager.GetString(A.MR.L(41470), resourceCulture);
            }
        }
        
        public static string strMenuItemAntialiasStrong {
            get {
                return ResourceManager.GetString(A.MR.L(41519), resourceCulture);
            }
        }

        /// <summary>
        /// Like every string property, this reads through ResourceManager, so the first string read
        /// anywhere also creates the shared manager.
        /// </summary>
        public static string strPlugInExceptionMsg {
            get {
                return ResourceManager.GetString(A.MR.L(8690), resourceCulture);
            }
        }
        
        public static string strPlugInExceptionTitle {
            get {
                return ResourceManager.GetString(A.MR.L(8643), resourceCulture);
            }
        }
        
        public static string strPostMortemExceptionMessage {
            get {
                return ResourceManager.GetString(A.MR.L(5299), resourceCulture);
            }
        }
        
        public static string strPostMortemMessage {
            get {
                return ResourceManager.GetString(A.MR.L(5204), resourceCulture);
            }
        }
        
        public static string strPostMortemSaveMessage {
            get {
                return ResourceManager.GetString(A.MR.L(5250), resourceCulture);
            }
        }
        
        /// <summary>
        /// This string and strRedoOneAction use separate keys, so their texts are stored and
        /// localized independently. The same holds for the undo pair below.
        /// </summary>
        public static string strRedoNActions {
            get {
                return ResourceManager.GetString(A.MR.L(12873), resourceCulture);
            }
        }
        
        public static string strRedoOneAction {
            get {
                return ResourceManager.GetString(A.MR.L(12840), resourceCulture);
            }
        }
        
        public static string strRestartNeeded {
            get {
                return ResourceManager.GetString(A.MR.L(9182), resourceCulture);
            }
        }
        
        public static string strUndoNActions {
            get {
                return ResourceManager.GetString(A.MR.L(12809), resourceCulture);
            }
        }
        
        public static string strUndoOneAction {
            get {
                return ResourceManager.GetString(A.MR.L(12761), resourceCulture);
            }
        }

        public static string strUnknown {
            get {
                return ResourceManager.GetString(A.MR.L(8622), resourceCulture);
            }
        }
        
        /// <summary>
        /// The 2D and 3D view titles are separate resources, so a resource set can translate one
        /// without the other. A missing entry yields null only for that title.
        /// </summary>
        public static string strView2DTitle {
            get {
                return ResourceManager.GetString(A.MR.L(39293), resourceCulture);
            }
        }
        
        public static string strView3DTitle {
            get {
                return ResourceManager.GetString(A.MR.L(39370), resourceCulture);
            }
        }
    }
}
