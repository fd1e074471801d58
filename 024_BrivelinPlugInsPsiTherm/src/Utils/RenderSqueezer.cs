/*
 * Provides two groups of helpers: a static-only class and an off-screen renderer. The static class
 * wraps reading and writing configuration options by type, builds and inserts text objects, trims
 * names, compares strings ignoring case and strips characters not allowed in file names. The
 * renderer builds a hidden form, a free document, a 2D view manager and a view map when it is
 * constructed. Callers then add base objects, or 2D objects that are all gathered into one symbol,
 * and finally ask for a bitmap, a thumbnail or a draw into their own Graphics. Most failures
 * during setup, adding or drawing are swallowed, so a broken setup still yields an image, marked
 * with a cross.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.PlugIns.PsiTherm.Utils
{
    /// <summary>
    /// pack all auxilliary printing methods into a new class.
    /// </summary>
    public class PsiThermUtils
    {
        /// <summary>
        /// The constructor is private, so the class is only used through its static members.
        /// </summary>
        private PsiThermUtils()
        {
        }
        #region Setting Config Values

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Combined method to set a config value, assures the right type.
        /// </summary>
        /// <param name="configCategory"></param>
        /// <param name="option"></param>
        /// <param name="val"></param>
        /// ------------------------------------------------------------------------
        public static void SetConfigValueDouble(CyConfigCategory configCategory, string option, double val)
        {
            // All typed setters go through SetOption, so a value is written only when the option
            // exists and already holds a non-null value; otherwise the call does nothing and
            // reports nothing.
            SetOption(configCategory, option, val);
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Combined method to set a config value, assures the right type.
        /// </summary>
        /// <param name="configCategory"></param>
        /// <param name="option"></param>
        /// <param name="val"></param>
        /// ------------------------------------------------------------------------
        public static void SetConfigValueInt(CyConfigCategory configCategory, string option, int val)
        {
            // The value is stored as a boxed int. Reading the same option back with
            // GetConfigValueDouble would fail its unboxing cast, so it has to be read with
            // GetConfigValueInt.
            SetOption(configCategory, option, val);
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Combined method to set a config value, assures the right type.
        /// </summary>
        /// <param name="configCategory"></param>
        /// <param name="option"></param>
        /// <param name="val"></param>
        /// ------------------------------------------------------------------------
        public static void SetConfigValueBool(CyConfigCategory configCategory, string option, bool val)
        {
            SetOption(configCategory, option, val);
        }

        #endregion // Setting Config values

        #region Geting Config Values

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Combined method to get a config value, assures the right type.
        /// </summary>
        /// <param name="configCategory"></param>
        /// <param name="option"></param>
        /// <param name="val"></param>
        /// ------------------------------------------------------------------------
        public static void GetConfigValueDouble(CyConfigCategory configCategory, string option, ref double val)
        {
            // GetOption returns null both when the option is missing and when its value is null.
            // In either case val keeps what the caller passed in, so the caller should set it to
            // the default before calling.
            Object retval = GetOption(configCategory, option);
            if (retval != null)
            {
                // This is an unboxing cast, so the stored object must be exactly a boxed double; a
                // boxed int or float throws InvalidCastException instead of being converted.
                val = (double)retval;
            }
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Combined method to get a config value, assures the right type.
        /// </summary>
        /// <param name="configCategory"></param>
        /// <param name="option"></param>
        /// <param name="val"></param>
        /// ------------------------------------------------------------------------
        public static void GetConfigValueInt(CyConfigCategory configCategory, string option, ref int val)
        {
            Object retval = GetOption(configCategory, option);
            if (retval != null)
            {
                // The same unboxing rule applies here: only a boxed int is accepted.
                val = (int)retval;
            }
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Combined method to get a config value, assures the right type.
        /// </summary>
        /// <param name="configCategory"></param>
        /// <param name="option"></param>
        /// <param name="val"></param>
        /// ------------------------------------------------------------------------
        public static void GetConfigValueBool(CyConfigCategory configCategory, string option, ref bool val)
        {
            Object retval = GetOption(configCategory, option);
            if (retval != null)
            {
                // Only a boxed bool is accepted; any other stored type throws
                // InvalidCastException.
                val = (bool)retval;
            }
        }

        #endregion // Getting Config Values

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Set a config option.
        /// </summary>
        /// <param name="configCategory"></param>
        /// <param name="option"></param>
        /// <param name="obj"></param>
        /// ------------------------------------------------------------------------
        private static void SetOption(CyConfigCategory configCategory, String option, Object obj)
        {
            // The lookup may return null, in which case nothing is written.
            CyConfigOption cyOption = configCategory.Options[option, true];
            if (cyOption != null)
            {
                // A value is replaced only when the option already has one, so an option whose
                // current value is null can never be set through these wrappers.
                if (cyOption.Value != null)
                {
                    cyOption.Value = obj;
                }
            }
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Gets a config option.
        /// </summary>
        /// <param name="configCategory"></param>
        /// <param name="option"></param>
        /// <returns></returns>
        /// ------------------------------------------------------------------------
        private static Object GetOption(CyConfigCategory configCategory, String option)
        {
            // The lookup passes false as the second index argument, while SetOption passes true. A
            // missing option and an option holding null both lead to a null result.
            CyConfigOption cyOption = configCategory.Options[option, false];

            if (cyOption != null)
            {
                return cyOption.Value;
            }

            return null;
        }

        #region Insert Text Object
        /// ------------------------------------------------------------------------
        /// <summary>
        /// insert a text object
        /// </summary>
        /// <param name="baseObject"></param>
        /// <param name="viewMan"></param>
        /// <param name="textProperty"></param>
        /// <param name="position"></param>
        /// <param name="textHight"></param>
        /// <param name="textWidth"></param>
        /// ------------------------------------------------------------------------
        public static void InsertTextObj(BaseObject baseObject, ViewMan2D viewMan,
            CyCore.Text.TextProperties textProperty, Vector3 position, double textHight,
            double textWidth)
        {
            // Transform changes the passed vector itself by the view manager's matrix, so the
            // caller's position object is left in the transformed state after the call.
            position.Transform(viewMan.Transform);

            // The text is inserted with the Visible and SelectionNotSensitive flags combined.
            viewMan.InsertText(baseObject, position,
                textProperty, textHight, textWidth, V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.SelectionNotSensitive);
        }

        #endregion //Insert Text Object

        #region Create Text Property

        /// ------------------------------------------------------------------------
        /// <summary>
        /// create a text property which is used for inserting a text
        /// </summary>
        /// <typeparam name="T">class type is needed fro the creation of the text properties</typeparam>
        /// <param name="textHight">text hight</param>
        /// <param name="text">value of text</param>
        /// <param name="horizontalAlignment">horizontal alignment</param>
        /// <returns>created text properties</returns>
        /// ------------------------------------------------------------------------
        public static CyCore.Text.TextProperties CreateTextProperty<T>(double textHight, string text,
                                                                            CyGUI.Drawing.HAlignment horizontalAlignment)
        {
            // The properties are created for type T with 0 as the second constructor argument, and
            // the text is marked as scaled. Vertical alignment is always set to middle; only the
            // horizontal alignment comes from the caller.
            CyCore.Text.TextProperties txtProp = new CyCore.Text.TextProperties(typeof(T),
                0);

            txtProp.TextData.Scaled = true;

            // The height is narrowed to float, so a double with more precision than a float can
            // hold is rounded.
            txtProp.TextData.Height = (float)textHight;

            txtProp.Text = text;

            txtProp.TextData.HAlign = horizontalAlignment;
            txtProp.TextData.VAlign = CyGUI.Drawing.VAlignment.Middle;

            return txtProp;
        }

        #endregion // Create Text Property

        #region PrintOutEngine Utility

        /// ------------------------------------------------------------------------
        /// <summary>
        ///Cut of the text after the last hyphen to the maximum amount of charaters
        /// </summary>
        /// <param name="name">text to cut</param>
        /// <param name="maxCharacters">max characters</param>
        /// <returns>modifiet text</returns>
        /// ------------------------------------------------------------------------
        public static string CutNameAfterHyphon(string name, int maxCharacters)
        {
            string tmpName = name;
            // The same marker is used to detect the cut and to locate it, and only the part before
            // its first occurrence feeds the formatting call. A null name throws here.
            if (name.Contains("КЧ"))
            {
                tmpName = string.Format("ТР",
                    name.Substring(0, name.IndexOf("КЧ")));
            }
            // The cap applies to whatever the previous step produced. With maxCharacters 5,
            // "Concrete" becomes "Concr", while a name of 5 or fewer characters is returned as it
            // is. A negative limit makes Substring throw.
            if (tmpName.Length > maxCharacters)
            {
                tmpName = tmpName.Substring(0, maxCharacters);
            }
            return tmpName;
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Comparison function between to material items regarding their names
        /// </summary>
        /// <param name="matA">material A</param>
        /// <param name="matB">material B</param>
        /// <returns>
        /// Less than zero means matA is smaller than MatB (alphabetical order), larger
        /// than zero means the otherway round and zero means equal
        /// </returns>
        /// ------------------------------------------------------------------------
        public static int CompareMaterialItemByNameIgnoreCase(Printout.MaterialItem matA, Printout.MaterialItem matB)
        {
            // Items are ordered by Name alone, so the method fits a Comparison delegate for list
            // sorting. Names that differ only in case compare as 0.
            return CompareIgnoreCase(matA.Name, matB.Name);
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Comparison function between to strings
        /// </summary>
        /// <param name="strA">String A</param>
        /// <param name="strB">String B</param>
        /// <returns>
        /// Less than zero means matA is smaller than MatB (alphabetical order), larger
        /// than zero means the otherway round and zero means equal
        /// </returns>
        /// ------------------------------------------------------------------------
        public static int CompareIgnoreCase(string strA, string strB)
        {
            System.Globalization.CompareOptions comOptions = System.Globalization.CompareOptions.IgnoreCase;
            // The current culture decides the order, so results can differ between machines with
            // different culture settings. A null string sorts before any non-null string, and two
            // nulls compare equal.
            return String.Compare(strA, strB, System.Globalization.CultureInfo.CurrentCulture, comOptions);
        }

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Remove invalid path characters of a string
        /// </summary>
        /// <param name="pathString">the path string</param>
        /// <returns>the cleared path string</returns>
        /// ------------------------------------------------------------------------
        public static string RemoveInvalidPathCharacters(string pathString)
        {
            // These are the characters not allowed in file names, which include the directory
            // separator, so "a/b" becomes "ab" rather than staying a path.
            char[] invalidPathChars = System.IO.Path.GetInvalidFileNameChars();

            string retstr = string.Empty;

            // When no invalid character is present, the input is returned unchanged without
            // building a new string. A null input throws here.
            if (pathString.IndexOfAny(invalidPathChars) >= 0)
            {
                System.Text.StringBuilder sb = new System.Text.StringBuilder();

                foreach (char c in pathString)
                {
                    string cs = c.ToString();

                    // Each character is tested on its own and is kept only if it is not in the
                    // invalid set.
                    if (cs.IndexOfAny(invalidPathChars) < 0)
                    {
                        sb.Append(cs);
                    }
                }
                retstr = sb.ToString();
            }
            else
            {
                retstr = pathString;
            }

            return retstr;
        }

        #region Debug

        /// ------------------------------------------------------------------------
        /// <summary>
        /// Debug output hook; currently does nothing.
        /// </summary>
        /// <param name="message"></param>
        /// ------------------------------------------------------------------------
        public static void PrintDebugLineWithTime(string message)
        {
        }
        #endregion //Debug

        #endregion //PrintOutEngine Utility

    }

    /// ------------------------------------------------------------------------
    /// <summary>
    /// Renders base objects and 2D objects off screen into images and thumbnails.
    /// </summary>
    /// ------------------------------------------------------------------------
    internal class RenderSqueezer
    {
        #region Class Members

        /// <summary>
        /// These are fixed names for the render view foil, its working plane and the one symbol
        /// that collects all added 2D objects.
        /// </summary>
        private const string RenderViewName = "RenderView";
        private const string RenderPlaneName = "RenderPlane";
        private const string RenderSymbolName = "RenderSymbol";

        /// <summary>
        /// This hidden form acts as the view. It is null after a failed Initialize, which makes
        /// Draw fall back to the blue cross.
        /// </summary>
        private RenderForm viewForm;
        /// <summary>
        /// A free document created in Initialize; the render foil, the view manager and the render
        /// symbol are all built against it.
        /// </summary>
        private Document document;
        private BFoil foil;
        private ViewMap2D viewMap;
        private ViewMan2D viewMan;
        /// <summary>
        /// Created by the first AddToSymbol call and reused by every later call, including calls
        /// made after Clear.
        /// </summary>
        private BSymbol symbol;
        /// <summary>
        /// Used only to wipe the graphics when drawing fails.
        /// </summary>
        private Color backgroundColor;
        /// <summary>
        /// The area passed to DrawAll and used for the error crosses. It also sets the image size
        /// when no view map exists.
        /// </summary>
        private Rectangle drawRectangle;

        #endregion //Class Members

        #region CTor

        /// <summary>
        /// The default box spans -2 to 2 in x and y at z 0, rendered at 512 by 512 pixels without
        /// an external view.
        /// </summary>
        public RenderSqueezer()
            : this(new BBox3(new Vector3(-2d, -2d, 0d), new Vector3(2d, 2d, 0d)), null)
        {
        }

        public RenderSqueezer(BBox3 boundingBox, BView view)
        {
            backgroundColor = Color.White;
            drawRectangle = new Rectangle(0, 0, 512, 512);
            Initialize(boundingBox, view);
        }

        /// <summary>
        /// The 512 by 512 default is replaced at once by the caller's rectangle, which also gives
        /// the hidden form its location and client size.
        /// </summary>
        public RenderSqueezer(BBox3 boundingBox, Rectangle rectangle, BView view)
        {
            backgroundColor = Color.White;
            drawRectangle = new Rectangle(0, 0, 512, 512);
            drawRectangle = rectangle;
            Initialize(boundingBox, view);
        }

        #endregion //CTor

        #region Properties

        /// <summary>
        /// Replacing the foil only changes this field; the form's active foil set in Initialize
        /// stays as it was.
        /// </summary>
        public BFoil Foil
        {
            get { return foil; }
            set
            {
                foil = value;
            }
        }

        /// <summary>
        /// Draw, ZoomAll and the image size all read this field, so a replacement takes effect on
        /// the next call.
        /// </summary>
        public ViewMap2D ViewMap
        {
            get { return viewMap; }
            set
            {
                viewMap = value;
            }
        }

        /// <summary>
        /// Every add method and Clear check this field and do nothing when it is null.
        /// </summary>
        public ViewMan2D ViewMan
        {
            get { return viewMan; }
            set
            {
                viewMan = value;
            }
        }

        public Rectangle DrawRectangle
        {
            get { return drawRectangle; }
        }

        #endregion //Properties

        #region Adding Objects

        /// <summary>
        /// Inserts the representation of a base object, if not yet shown.
        /// </summary>
        public void AddBaseObject(BaseObject baseObject, bool zoomAll)
        {
            // Null is rejected before the view manager check, so this throws even when nothing
            // could be rendered.
            if (baseObject == null)
            {
                throw new BaseArgumentNullException("baseObject");
            }

            if (viewMan != null)
            {
                try
                {
                    // An object already in the view manager's dictionary is skipped entirely,
                    // including the zoom.
                    if (!viewMan.ObjectV2DDictionary.ContainsKey(baseObject))
                    {
                        viewMan.InsertRepresentation(baseObject);

                        if (zoomAll)
                        {
                            // ZoomAll fits the view to everything inserted so far. Any error here
                            // or during insertion is swallowed by the empty catch.
                            viewMap.ZoomAll();
                        }
                    }
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// Adds a list of 2D objects to the render symbol.
        /// </summary>
        public void AddV2DObjects(V2DObjectList v2dObjects, bool zoomAll)
        {
            if (v2dObjects == null)
            {
                throw new BaseArgumentNullException("v2dObjects");
            }

            if (viewMan != null)
            {
                try
                {
                    // Any failure inside AddToSymbol is swallowed, so the view may stay unchanged
                    // or be only partly updated.
                    AddToSymbol(v2dObjects, zoomAll);
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// Adds a single 2D object to the render symbol.
        /// </summary>
        public void AddV2DObject(V2DObject v2dObject, bool zoomAll)
        {
            if (v2dObject == null)
            {
                throw new BaseArgumentNullException("v2dObject");
            }

            if (viewMan != null)
            {
                try
                {
                    // The single object is wrapped in a new list so it follows the same path as
                    // AddV2DObjects.
                    V2DObjectList v2dObjects = new V2DObjectList();
                    V2DObjectCollList newObjects = v2dObjects;
                    newObjects.Add(v2dObject);

                    AddToSymbol(v2dObjects, zoomAll);
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// The first call builds the symbol from the given list. Later calls append the new items
        /// to the existing symbol's list and pass that list to PromoteOwner with the symbol. Then
        /// the symbol's old representation is removed and a new one inserted, so the view shows the
        /// enlarged symbol.
        /// </summary>
        private void AddToSymbol(V2DObjectList v2dObjects, bool zoomAll)
        {
            bool symbolCreated = false;

            if (symbol == null)
            {
                // The first list is handed straight to the symbol constructor; on later calls the
                // items are copied into the symbol's own list instead.
                symbol = new BSymbol(document, v2dObjects, RenderSymbolName);
                symbolCreated = true;
            }
            else
            {
                V2DObjectCollList newObjects = v2dObjects;
                V2DObjectCollList symbolObjects = symbol.V2DObjects;

                foreach (V2DObject v2dObject in newObjects)
                {
                    symbolObjects.Add(v2dObject);
                }

                symbol.V2DObjects.PromoteOwner(symbol);
            }

            if (!symbolCreated)
            {
                // A new symbol has no representation yet. An existing one is removed first so that
                // the following insert replaces it rather than adding a second representation.
                viewMan.RemoveBaseObject(symbol, false);
            }

            viewMan.InsertRepresentation(symbol);

            if (zoomAll)
            {
                viewMap.ZoomAll();
            }
        }

        /// <summary>
        /// Removes all shown objects.
        /// </summary>
        public void Clear()
        {
            if (viewMan != null)
            {
                try
                {
                    // Clearing the dictionary means AddBaseObject will insert those same objects
                    // again. The symbol itself is kept and only emptied.
                    viewMan.ObjectV2DDictionary.Clear();

                    if (symbol != null)
                    {
                        V2DObjectCollList symbolObjects = symbol.V2DObjects;
                        // Because the symbol stays, the next AddToSymbol appends to this empty
                        // list and refreshes the representation instead of creating a new symbol.
                        symbolObjects.Clear();
                    }
                }
                catch
                {
                }
            }
        }

        #endregion //Adding Objects

        #region Rendering

        /// <summary>
        /// Renders the view into a new image of the view form's size.
        /// </summary>
        public Image RenderImage()
        {
            // With a view map, the bitmap takes the hidden form's client size, which was set from
            // drawRectangle at construction. Without a view map it falls back to drawRectangle
            // directly.
            Rectangle clientRect = viewMap != null ? viewMap.ViewForm.ClientRectangle : drawRectangle;
            // The caller owns the returned bitmap and must dispose it.
            Image image = new Bitmap(clientRect.Width, clientRect.Height);

            using (Graphics graphics = Graphics.FromImage(image))
            {
                // The image is cleared with white, not backgroundColor, so a custom background
                // only shows in the error case of Draw.
                graphics.Clear(Color.White);
                Draw(graphics);
                graphics.Flush();
            }

            return image;
        }

        /// <summary>
        /// Renders the view and returns a thumbnail of the given size.
        /// </summary>
        public Image RenderThumbnail(int width, int height)
        {
            Rectangle clientRect = viewMap != null ? viewMap.ViewForm.ClientRectangle : drawRectangle;

            // The full-size bitmap is disposed when this block ends. GetThumbnailImage returns a
            // separate image, so the thumbnail stays usable by the caller.
            using (Image image = new Bitmap(clientRect.Width, clientRect.Height))
            {
                using (Graphics graphics = Graphics.FromImage(image))
                {
                    graphics.Clear(Color.White);
                    Draw(graphics);
                    graphics.Flush();
                }

                // The abort callback always returns false, so thumbnail creation is never
                // cancelled.
                return image.GetThumbnailImage(width, height, new Image.GetThumbnailImageAbort(ThumbnailAbort), IntPtr.Zero);
            }
        }

        /// <summary>
        /// Draws the view; a red cross marks a drawing error, a blue cross a missing view.
        /// </summary>
        public void Draw(Graphics graphics)
        {
            // A null graphics is ignored and nothing is drawn.
            if (graphics == null)
            {
                return;
            }

            if (viewForm != null)
            {
                try
                {
                    // Draws through the view map into drawRectangle. viewMap is not checked for
                    // null here, so a null map leads to the red cross through the catch.
                    viewMap.DrawAll(graphics, drawRectangle);
                }
                catch
                {
                    // On any drawing error, the partly drawn content is wiped with backgroundColor
                    // and a red diagonal cross is drawn. For the default size the lines run from
                    // (0,0) to (512,512) and from (0,512) to (512,0).
                    graphics.Clear(backgroundColor);
                    graphics.DrawLine(Pens.Red, 0, 0, drawRectangle.Width, drawRectangle.Height);
                    graphics.DrawLine(Pens.Red, 0, drawRectangle.Height, drawRectangle.Width, 0);
                }
            }
            else
            {
                // No form means Initialize failed, so a blue cross is drawn, without clearing the
                // graphics first.
                graphics.DrawLine(Pens.Blue, 0, 0, drawRectangle.Width, drawRectangle.Height);
                graphics.DrawLine(Pens.Blue, 0, drawRectangle.Height, drawRectangle.Width, 0);
            }
        }

        #endregion //Rendering

        #region Initialization

        /// <summary>
        /// The setup order is: the hidden form, the free document attached to the form, the render
        /// foil, then the view manager and the view map. The map is attached to the form and
        /// finally fitted to the bounding box's min and max corners.
        /// </summary>
        private void Initialize(BBox3 boundingBox, BView view)
        {
            try
            {
                viewForm = new RenderForm(drawRectangle);
                document = Document.CreateFreeDocument();
                viewForm.Document = document;

                foil = new BView2D(viewForm, document, RenderViewName,
                    new WorkingPlane(RenderPlaneName), new BasePropertiesCollList());

                // Without an external view, the render foil becomes the form's active foil. With
                // one, a ViewManGraphics manager is used and the given view becomes the active
                // foil of both form and map, while the created foil is not activated.
                if (view == null)
                {
                    viewMan = new ViewMan2D(document, (Matrix4)null);
                    viewMap = new ViewMap2D(viewForm, viewMan);
                    viewForm.ActiveFoil = foil;
                }
                else
                {
                    viewMan = new ViewManGraphics(document, (Matrix4)null);
                    viewMap = new ViewMap2D(viewForm, viewMan);
                    viewForm.ActiveFoil = view;
                    viewMap.ActiveFoil = view;
                }

                viewForm.ViewMap = viewMap;
                viewMap.InitViewMap(boundingBox.min, boundingBox.max);
            }
            catch
            {
                // A failure at any step disposes the form and sets it to null. Fields already
                // assigned, such as viewMan or viewMap, keep their values.
                if (viewForm != null)
                {
                    try
                    {
                        try
                        {
                            DisposeViewForm();
                        }
                        catch
                        {
                        }
                    }
                    finally
                    {
                        // The finally block makes sure viewForm ends up null even if disposal
                        // throws; Draw relies on that to choose the blue cross.
                        viewForm = null;
                    }
                }
            }
        }

        private void DisposeViewForm()
        {
            viewForm.Dispose();
            viewForm = null;
        }

        /// <summary>
        /// GetThumbnailImage requires this callback; returning false means it never aborts.
        /// </summary>
        private bool ThumbnailAbort()
        {
            return false;
        }

        #endregion //Initialization

        #region RenderForm

        /// <summary>
        /// Invisible form which serves as view for off screen rendering.
        /// </summary>
        private class RenderForm : Form, IView
        {
            private Document document;
            private BFoil activeFoil;
            private ViewMap2D viewMap;
            /// <summary>
            /// Starts out as the renderer's view name and can be changed through ViewName.
            /// </summary>
            private string viewName = RenderViewName;
            /// <summary>
            /// Each form instance gets its own new id.
            /// </summary>
            private Guid viewGuid = Guid.NewGuid();

            /// <summary>
            /// The client area is placed and sized from the rectangle, and the form is kept hidden.
            /// </summary>
            public RenderForm(Rectangle rectangle)
            {
                this.Location = rectangle.Location;
                ClientSize = rectangle.Size;
                this.Visible = false;
            }

            public Guid ViewGuid
            {
                get { return viewGuid; }
            }

            public bool IsGraphicView
            {
                get { return true; }
            }

            public Document Document
            {
                get { return document; }
                set
                {
                    document = value;
                }
            }

            public BFoil ActiveFoil
            {
                get { return activeFoil; }
                set
                {
                    activeFoil = value;
                }
            }

            public IViewMap ViewMap
            {
                get { return viewMap; }
                set
                {
                    // The as-cast stores null for any map that is not a ViewMap2D.
                    viewMap = value as ViewMap2D;
                }
            }

            public string ViewName
            {
                get { return viewName; }
                set
                {
                    viewName = value;
                }
            }

            public ICyPersistFormProps FormProps
            {
                // This form has no persisted form properties to offer.
                get { return null; }
            }

            public Timer FormTimer
            {
                // No timer is provided.
                get { return null; }
            }

            public ViewMapHookDelegate ViewMapHook
            {
                // Any hook assigned here is ignored.
                set
                {
                }
            }
        }

        #endregion //RenderForm
    }
}
