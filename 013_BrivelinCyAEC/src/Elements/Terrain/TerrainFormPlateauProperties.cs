/*
 * Holds a plateau's editable settings: top rectangle, height, rim slope angle, segment count,
 * outline drawing styles, combine mode and a preview flag. It moves these between objects,
 * serialized data, configuration defaults and a property dialog. Copies are made by the copy
 * constructor and Clone, or in place by CopyValuesTo, and serialization writes the rectangle both
 * as an integer Rectangle and as a Rect2. The dialog's 3D preview is a TerrainFormPlateau built on
 * this very instance, created lazily and redrawn on Apply.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;
using System.Xml.Serialization;

using Brivelin.CyCore;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;




namespace Brivelin.CyAEC.Elements.Terrain
{
    [Serializable()]
    public class TerrainFormPlateauProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
    {

        private double height;
        private Rect2 rect;
        private int segments;
        private double slope;
        /// <summary>
        /// Preview viewport assigned by the dialog through Preview3D; it is neither copied nor
        /// serialized.
        /// </summary>
        private BrivelinPreview preview3D;
        /// <summary>
        /// Lazily created preview object that shares this properties instance; it is neither copied
        /// nor serialized.
        /// </summary>
        private TerrainFormPlateau previewObject;

        private Brivelin.CyGUI.Drawing.LineProperties lineProps;
        private Brivelin.CyGUI.Drawing.FillProperties fillProps;
        private CyAEC.Model.BTerrain.TerrainOp combineMode;
        /// <summary>
        /// Not serialized and not read from defaults, so it stays false unless set or copied. It
        /// gates TerrainFormPlateau.GetVisualizationObject.
        /// </summary>
        private bool editInDialog;

        public TerrainFormPlateauProperties()
            : base(typeof(TerrainFormPlateau), 0)
        {
            // Defaults: Height 1, the rectangle Rect2(-3, -3, 6, 6), 11 segments and a slope of
            // π/4. ReadDefaults falls back to the same values.
            height = 1.0;
            rect = new Rect2(-3, -3, 6, 6);
            segments = 11;
            slope = Math.PI * 0.25f;
            preview3D = null;
            previewObject = null;

            this.lineProps = new Brivelin.CyGUI.Drawing.LineProperties(Brivelin.CyGUI.Drawing.LineProperties.Default);
            this.fillProps = new Brivelin.CyGUI.Drawing.FillProperties(Brivelin.CyGUI.Drawing.FillProperties.Empty);
            this.combineMode = CyAEC.Model.BTerrain.TerrainOp.Add;
            this.editInDialog = false;
        }

        public TerrainFormPlateauProperties(TerrainFormPlateauProperties source)
            : base(source)
        {

            // base(source) runs before this null check. The rectangle and drawing styles are
            // copied into new instances so the copy doesn't share them, and the preview fields
            // start null.
            if (source == null)
            {
                throw new CyUtil.BaseArgumentNullException(A.PP.L(4575), A.PP.L(49871));
            }

            this.height = source.height;
            this.rect = new Rect2(source.rect);
            this.segments = source.segments;
            this.slope = source.slope;
            this.lineProps = new Brivelin.CyGUI.Drawing.LineProperties(source.lineProps);
            this.fillProps = new Brivelin.CyGUI.Drawing.FillProperties(source.fillProps);
            this.combineMode = source.CombineMode;

            this.editInDialog = source.editInDialog;
        }

        #region Serialisation

        /// <summary>
        /// Base constructor used for deserialization
        /// </summary>
        /// <param name="info">The instance of the <see cref="System.Runtime.Serialization.SerializationInfo"/> used to create the instance</param>
        /// <param name="context">The context of the deserialization</param>
        protected TerrainFormPlateauProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            height = (double)info.GetValue(A.PP.L(37630), typeof(double));
            // The integer Rectangle entry is always read, and the Rect2 built from it is passed as
            // the fallback value when the Rect2 entry is read.
            Rectangle rec = (Rectangle)info.GetValue(A.PP.L(49303), typeof(Rectangle));
            this.rect = Brivelin.PrilaZo.Serialization.Util.Deserialize<Rect2>(info, A.PP.L(49312),
                new Rect2(rec.X, rec.Y, rec.Width, rec.Height));
            segments = (int)info.GetValue(A.PP.L(46232), typeof(int));
            slope = (double)info.GetValue(A.PP.L(47993), typeof(double));
            lineProps = (Brivelin.CyGUI.Drawing.LineProperties)info.GetValue(A.PP.L(32272), typeof(Brivelin.CyGUI.Drawing.LineProperties));
            fillProps = (Brivelin.CyGUI.Drawing.FillProperties)info.GetValue(A.PP.L(46630), typeof(Brivelin.CyGUI.Drawing.FillProperties));
            // editInDialog is not read, so a deserialized instance has it false.
            combineMode = (CyAEC.Model.BTerrain.TerrainOp)info.GetValue(A.PP.L(48004), typeof(CyAEC.Model.BTerrain.TerrainOp));
        }
        #endregion

        #region ICyDialogData Members
        /// <summary>
        /// Copies the plateau configuration values to the specified destination.
        /// </summary>
        /// <param name="destination">The plateau dialog data to copy configuration values to.</param>
        /// <exception cref="ArgumentNullException">Thrown if the method was called with an null reference</exception> 
        /// <exception cref="ArgumentException">Thrown if the destination is not an instance of <see cref="TerrainFormPlateauProperties"/></exception>
        public override void CopyValuesTo(CyDialogData destination)
        {
            // Null throws, copying onto itself does nothing, and any other type throws. Values go
            // into the target's existing rect and drawing-style objects rather than replacing
            // them, so references to those objects stay valid. Preview fields are not copied.
            if (destination == null)
            {
                throw new CyUtil.BaseArgumentNullException(A.PP.L(4369));
            }
            if (destination == this)
            {
                return;
            }

            TerrainFormPlateauProperties targetProperties = destination as TerrainFormPlateauProperties;
            if (targetProperties == null)
            {
                throw new CyUtil.BaseArgumentException(A.PP.L(49762), A.PP.L(4369));
            }

            base.CopyValuesTo(destination);
            targetProperties.height = height;
            this.rect.CopyValuesTo(targetProperties.rect);
            targetProperties.segments = segments;
            targetProperties.slope = slope;

            this.lineProps.CopyValuesTo(targetProperties.lineProps);
            this.fillProps.CopyValuesTo(targetProperties.fillProps);
            targetProperties.combineMode = this.combineMode;

            targetProperties.editInDialog = this.editInDialog;
        }
        #endregion

        #region ICyDialogPageProvider Members

        /// <summary>
        /// Adds dialog pages
        /// </summary>
        /// <param name="args">Dialog page args</param>
        /// <returns><c>true</c> if dialog pages were added, <c>false</c> otherwise</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            // Both events receive the same args object, adding before added, and the method always
            // returns true.
            AddDialogPagesEventArgs addPagesEventArgs = new AddDialogPagesEventArgs(args);

            FireAddingDialogPages(addPagesEventArgs);

            FireAddedDialogPages(addPagesEventArgs);

            return true;
        }
        #endregion

        #region Defaults
        /// <summary>
        /// Reads default values from configuration. Values are added to a specified
        /// category object in configuration. 
        /// </summary>
        /// <param name="eventArgs">Specifies configuration category where the configuration values are added</param>
        /// <returns>true if default values were read, false otherwise</returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // The result is false only when there is no category. Each missing or null option
            // falls back to the constructor default. Rect and EditInDialog are not read, and the
            // line-style result is not used.
            bool result = true;
            CyConfigCategory category = eventArgs.ConfigCategory;

            if (category != null)
            {
                CyConfigOption o;

                o = category.Options[A.PP.L(37630)];
                height = (o != null && o.Value != null) ? (double)o.Value : 1.0;
                o = category.Options[A.PP.L(46232)];
                segments = (o != null && o.Value != null) ? (int)o.Value : 11;
                o = category.Options[A.PP.L(47993)];
                slope = (o != null && o.Value != null) ? (double)o.Value : Math.PI * 0.25f;

                bool lineResult = this.lineProps.ReadDefaults(eventArgs);
                this.fillProps.ReadDefaults(eventArgs);
                o = category.Options[A.PP.L(48004)];
                combineMode = (o!=null && o.Value != null) ? (CyAEC.Model.BTerrain.TerrainOp)o.Value : CyAEC.Model.BTerrain.TerrainOp.Add;
            }
            else
                result = false;

            return result;
        }

        /// <summary>
        /// Reads used values and populates a configuration object with those values
        /// </summary>
        /// <param name="eventArgs">Specifies configuration category where the configuration value is added</param>
        /// <returns>true if configuration values were written, false otherwise</returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            // Height, segments, slope, drawing styles and combine mode are written, but the
            // rectangle is not. A null category returns false; otherwise the result of
            // PersistChanges is returned.
            CyConfigCategory category = eventArgs.ConfigCategory;
            if (category == null) return false;
            CyConfigOption o;


            o = category.Options[A.PP.L(37630), true];
            if (o != null) o.Value = (double)height;
            o = category.Options[A.PP.L(46232), true];
            if (o != null) o.Value = (int)segments;
            o = category.Options[A.PP.L(47993), true];
            if (o != null) o.Value = (double)slope;
            bool lineResult = this.lineProps.WriteDefaults(eventArgs);
            this.fillProps.WriteDefaults(eventArgs);
            o = category.Options[A.PP.L(48004), true];
            if (o != null) o.Value = (CyAEC.Model.BTerrain.TerrainOp)combineMode;

            return category.Configuration.PersistChanges();
        }

        #endregion

        #region ICyDialogPreviewProvider Members

        public BrivelinPreview Preview3D
        {
            get { return preview3D; }
            set { preview3D = value; }
        }

        public object PreviewObject
        {
            get { return previewObject; }
        }

        public void CreatePreviewObject()
        {
            // Does nothing until Preview3D is set. The preview object is created once from this
            // instance, and the scene is replaced by a freshly created visualization object.
            if (preview3D != null)
            {
                if (previewObject == null)
                    this.previewObject = new TerrainFormPlateau(this);
                preview3D.Scene.ClearScene();
                preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
                preview3D.ShowAll();
            }
        }


        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {

            // An existing preview object receives the dialog change through ApplyDataToObject;
            // otherwise a new one is created. The scene is redrawn only on Apply, using
            // GetVisualizationObject, which returns null unless EditInDialog is set.
            if (preview3D != null)
            {
                if (previewObject == null)
                {
                    previewObject = new TerrainFormPlateau(this);
                }
                else
                {
                    bool result = previewObject.ApplyDataToObject(this, eventArgs);
                }
                if (eventArgs.Reason == DialogChangeReason.Apply)
                {
                    preview3D.Scene.ClearScene();
                    preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
                    preview3D.ShowAll();
                    preview3D.Refresh();
                }


            }


        }

        #endregion


        #region Membership functions

        public override object Clone()
        {
            // Deep copy through the copy constructor; the preview fields are not carried over.
            TerrainFormPlateauProperties clone = new TerrainFormPlateauProperties(this);
            return clone;
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(A.PP.L(37630), height);

            info.AddValue(A.PP.L(46232), segments);
            info.AddValue(A.PP.L(47993), slope);
            info.AddValue(A.PP.L(32272), lineProps);
            info.AddValue(A.PP.L(46630), fillProps);
            info.AddValue(A.PP.L(48004), combineMode);
            // The integer casts truncate toward zero, so a corner x of -2.7 is stored as -2. The
            // full Rect2 is written alongside it.
            Rectangle r = new Rectangle((int)rect.leftBottom.x, (int)rect.leftBottom.y, (int)rect.Width, (int)rect.Height);
            info.AddValue(A.PP.L(49303), r);
            info.AddValue(A.PP.L(49312), rect);
        }
        #endregion

        #region (Public) Properties

        #region Height
        /// <summary>
        /// Property for accessing plateau height data 
        /// </summary>
        public double Height
        {
            get { return height; }
            set { height = value; }
        }
        #endregion Height
        #region Rect
        /// <summary>
        /// Property for accessing plateau rectangle data
        /// </summary>
        public Rect2 Rect
        {
            // The getter returns the live object, which CopyValuesTo and Move change in place. The
            // setter replaces the reference.
            get { return rect; }
            set { rect = value; }
        }
        #endregion Rect
        #region Segments
        /// <summary>
        /// Property for accessing plateau slope segments
        /// </summary>
        public int Segments
        {
            get { return segments; }
            // Samples per band; TerrainFormPlateau uses three bands per axis.
            set { segments = value; }
        }
        #endregion Segments
        #region Slope
        /// <summary>
        /// Property for accessing plateau slope data 
        /// </summary>
        public double Slope
        {
            // Used as an angle in radians: the rim width is Height × tan(Slope).
            get { return slope; }
            set { slope = value; }
        }
        #endregion Slope
        #region LineProps
        /// <summary>
        /// Property for accessing the plateau outline line properties
        /// </summary>
        public Brivelin.CyGUI.Drawing.LineProperties LineProps
        {
            // Read-only reference; changes are made to the returned object itself.
            get { return lineProps; }
        }
        #endregion LineProps
        #region FillProps
        /// <summary>
        /// Property for accessing the plateau outline fill properties
        /// </summary>
        public Brivelin.CyGUI.Drawing.FillProperties FillProps
        {
            get { return fillProps; }
        }
        #endregion FillProps

        #region CombineMode
        /// <summary>
        /// Property for accessing the mode used to combine the plateau with the terrain
        /// </summary>
        public CyAEC.Model.BTerrain.TerrainOp CombineMode
        {
            get { return combineMode; }
            set { combineMode = value; }
        }
        #endregion CombineMode

        #region EditInDialog
        /// <summary>
        /// Property for determining if the object should be drawn in edit dialogs 3D preview
        /// </summary>
        public bool EditInDialog
        {
            get { return editInDialog; }
            set { editInDialog = value; }
        }
        #endregion EditInDialog

        #endregion (Public) Properties
    }
}
