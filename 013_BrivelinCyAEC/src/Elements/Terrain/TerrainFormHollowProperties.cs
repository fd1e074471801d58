using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.MeltaBex;
using Brivelin.Preview;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;


using static Brivelin.CyAEC.Model.BTerrain;
using Util = Brivelin.PrilaZo.Serialization.Util;

namespace Brivelin.CyAEC.Elements.Terrain
{
    /// <summary>
    /// Describes the properties of a <see cref="TerrainFormHollow"/> instance.
    /// </summary>
    [Serializable()]
    public class TerrainFormHollowProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
    {
        // serialization and option names (stand-in: the table is in no file; each holds its own name)
        private const string cvHeightTag = "cvHeightTag";
        private const string cvRect = "cvRect";
        private const string cvRect2 = "cvRect2";
        private const string cvSegmentsTag = "cvSegmentsTag";
        private const string cvLinePropsTag = "cvLinePropsTag";
        private const string cvFillPropsTag = "cvFillPropsTag";
        private const string cvCombineModeTag = "cvCombineModeTag";

        private double height;
        private Rect2 rect;
        private int segments;
        private BrivelinPreview preview3D;
        private TerrainFormHollow previewObject;

        private LineProperties lineProps;
        private FillProperties fillProps;
        private TerrainOp combineMode;
        private bool editInDialog;

        #region Constructor
        /// <summary>
        /// Initializes a new instance of the <see cref="TerrainFormHollowProperties"/> class.
        /// </summary>
        public TerrainFormHollowProperties()
            : base(typeof(TerrainFormHollow), 0)
        {
            this.height = 1;
            // The default is a 6 by 6 square centred on the origin.
            this.rect = new Rect2(-3, -3, 6, 6);
            // The constructor default is 13 segments, but ReadDefaults falls back to 12 when no
            // option is stored.
            this.segments = 13;
            this.preview3D = null;
            this.previewObject = null;
            this.lineProps = new LineProperties(LineProperties.Default);
            this.fillProps = new FillProperties(FillProperties.Empty);
            this.combineMode = TerrainOp.Add;
            this.editInDialog = false;
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="TerrainFormHollowProperties"/> class.
        /// </summary>
        /// <param name="source">
        /// The object to use for initialization.
        /// </param>
        public TerrainFormHollowProperties(TerrainFormHollowProperties source)
            : base(source)
        {
            // base(source) runs before this check, so a null source reaches the base constructor
            // first.
            if (source == null)
            {
                throw new BaseArgumentNullException("source", "The source properties must not be null.");
            }
            this.height = source.height;
            // Line and fill properties are copied into new instances so that the clone does not
            // share mutable state with its source.
            this.rect = new Rect2(source.rect);
            this.segments = source.segments;
            this.lineProps = new LineProperties(source.lineProps);
            this.fillProps = new FillProperties(source.fillProps);
            this.combineMode = source.CombineMode;
            // preview3D and previewObject are not copied, so a clone starts with no preview.
            this.editInDialog = source.editInDialog;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TerrainFormHollowProperties"/> class
        /// using serialized data.
        /// </summary>
        /// <param name="info">
        /// The <see cref="SerializationInfo"/> to be used for deserialization.
        /// </param>
        /// <param name="context">
        /// The <see cref="StreamingContext"/> to be used for deserialization.
        /// </param>
        protected TerrainFormHollowProperties(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.height = (double)info.GetValue(cvHeightTag, typeof(double));
            // The integer Rectangle is always read. Util.Deserialize uses it as the fallback value
            // when the precise Rect2 entry is absent.
            Rectangle rectInt = (Rectangle)info.GetValue(cvRect, typeof(Rectangle));
            this.rect = Util.Deserialize<Rect2>(info, cvRect2, new Rect2((double)rectInt.X, (double)rectInt.Y, (double)rectInt.Width, (double)rectInt.Height));
            this.segments = (int)info.GetValue(cvSegmentsTag, typeof(int));
            this.lineProps = (LineProperties)info.GetValue(cvLinePropsTag, typeof(LineProperties));
            this.fillProps = (FillProperties)info.GetValue(cvFillPropsTag, typeof(FillProperties));
            // editInDialog is not serialized and returns as false after loading.
            this.combineMode = (TerrainOp)info.GetValue(cvCombineModeTag, typeof(TerrainOp));
           
        }

        #endregion

        #region CyDialogData Members
        /// <summary>
        /// Copies the values of this instance to the specified destination.
        /// </summary>
        /// <param name="destination">The CyDialogData instance where the values will be copied to.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if (destination == null)
            {
                throw new BaseArgumentNullException("destination");
            }

            // Copying onto itself would be a no-op, so it returns early.
            if (destination == this)
            {
                return;
            }

            TerrainFormHollowProperties destProps = destination as TerrainFormHollowProperties;
            if (destProps == null)
            {
                throw new BaseArgumentException(ResourceHelper.GetString("NoType"), "destination");
            }

            base.CopyValuesTo(destination);
            destProps.height = this.height;
            // The rectangle and the line and fill properties are copied into the destination's
            // existing objects, so references held to them stay valid.
            this.rect.CopyValuesTo(destProps.rect);
            destProps.segments = this.segments;
            this.lineProps.CopyValuesTo(destProps.lineProps);
            this.fillProps.CopyValuesTo(destProps.fillProps);
            destProps.combineMode = this.combineMode;
            destProps.editInDialog = this.editInDialog;

        }
        #endregion


        #region ICyDialogPageProvider Members
        /// <summary>
        /// Adds the pages that can be used to edit the properties of this instance.
        /// </summary>
        /// <param name="args">A <see cref="CyDialogPageArgs"/> object which contains additional data for the dialog pages to be read.</param>
        /// <returns>Always <b>true</b>.</returns>
        public bool AddDialogPages(CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs addDialogPagesArgs = new AddDialogPagesEventArgs(args);
            this.FireAddingDialogPages(addDialogPagesArgs);
            this.FireAddedDialogPages(addDialogPagesArgs);
            return true;
        }
        #endregion

        #region ICyDialogDefaultsProvider Members
        /// <summary>
        /// Reads the default values from a <see cref="CyDocumentConfiguration"/> instance.
        /// </summary>
        /// <param name="eventArgs">
        /// A <see cref="CyDialogDefaultsEventArgs"/> that holds the accessor for the corresponding
        /// document configuration that is used as the source.
        /// </param>
        /// <returns>
        /// <b>true</b> if the default values have been successfully read, otherwise <b>false</b>.
        /// </returns>
        public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            bool rc = true;
            // Values missing from the configuration fall back to fixed defaults. If no category
            // exists at all, nothing changes and false is returned.
            CyConfigCategory realSection = eventArgs.ConfigCategory;
            if (realSection != null)
            {
                CyConfigOption option;

                option = realSection.Options[cvHeightTag];
                if (option != null && option.Value != null)
                {
                    this.height = (double)option.Value;
                }
                else
                {
                    this.height = 1;
                }

                option = realSection.Options[cvSegmentsTag];
                if (option != null && option.Value != null)
                {
                    this.segments = (int)option.Value;
                }
                else
                {
                    this.segments = 12;
                }

                this.lineProps.ReadDefaults(eventArgs);
                this.fillProps.ReadDefaults(eventArgs);

                option = realSection.Options[cvCombineModeTag];
                if (option != null && option.Value != null)
                {

                    this.combineMode = (TerrainOp)option.Value;
                }
                else
                {
                    this.combineMode = TerrainOp.Add;
                }

            }
            else
            {
                rc = false;
            }
            return rc;
        }
        /// <summary>
        /// Writes the default values to a <see cref="CyDocumentConfiguration"/> instance.
        /// </summary>
        /// <param name="eventArgs">
        /// A <see cref="CyDialogDefaultsEventArgs"/> that holds the accessor for the corresponding
        /// document configuration that is used as the destination.
        /// </param>
        /// <returns>
        /// <b>true</b> if the default values have been successfully written, otherwise <b>false</b>.
        /// </returns>
        public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
        {
            CyConfigCategory section = eventArgs.ConfigCategory;
            if (section == null)
            {
                return false;
            }

            CyConfigOption option;
            // The true argument lets the option be created if it does not already exist.
            option = section.Options[cvHeightTag, true];
            if (option != null)
            {
                option.Value = this.height;
            }

            option = section.Options[cvSegmentsTag, true];
            if (option != null)
            {
                option.Value = this.segments;
            }

            this.lineProps.WriteDefaults(eventArgs);
            bool ok = this.fillProps.WriteDefaults(eventArgs);

            option = section.Options[cvCombineModeTag, true];
            if (option != null)
            {
                option.Value = this.combineMode;
            }

            // The rectangle is never saved as a default. The result only reflects whether
            // persisting the configuration succeeded.
            return section.Configuration.PersistChanges();
        }
        #endregion

        #region ICyDialogPreviewProvider

        public Brivelin.Preview.BrivelinPreview Preview3D
        {
            get
            {
                return this.preview3D;
            }
            set
            {
                this.preview3D = value;
            }
        }
        public object PreviewObject
        {
            get
            {
                return this.previewObject;
            }
        }
        /// <summary>
        /// Creates the preview object and puts it into the visualization scene.
        /// </summary>
        public void CreatePreviewObject()
        {
            if (this.preview3D != null)
            {
                if (this.previewObject == null)
                {
                    // The preview object is built without a document, so its terrain top is 0.
                    this.previewObject = new TerrainFormHollow(this);
                }
                preview3D.Scene.ClearScene();
                preview3D.Scene.AddObject(this.previewObject.CreateVisualizationObject());
                preview3D.ShowAll();
            }
        }

        public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
        {
            if (this.preview3D != null)
            {
                if (this.previewObject == null)
                {
                    this.previewObject = new TerrainFormHollow(this);
                }
                else
                {
                    // An existing preview object is updated in place rather than recreated.
                    bool ok = this.previewObject.ApplyDataToObject(this, eventArgs);
                }
                // The scene is only rebuilt when the preview changes. GetVisualizationObject
                // returns null unless EditInDialog is set.
                if (eventArgs.Reason == DialogChangeReason.PreviewChanged)
                {
                    preview3D.Scene.ClearScene();
                    preview3D.Scene.AddObject(this.previewObject.GetVisualizationObject());
                    preview3D.ShowAll();
                    preview3D.Refresh();
                }
            }
        }
        #endregion

        /// <summary>
        /// Returns a new instance of the object with its properties set to the same values (clone).
        /// </summary>
        public override object Clone()
        {
            return new TerrainFormHollowProperties(this);
        }

        #region ISerializable Members

        /// <summary>
        /// Implements the <see cref="ISerializable"/> interface and returns the data needed to
        /// serialize the object instance.
        /// </summary>
        /// <param name="info">
        /// The <see cref="SerializationInfo"/> to be used for serialization.
        /// </param>
        /// <param name="context">
        /// The destination <see cref="StreamingContext"/> to be used for serialization.
        /// </param>
        [SecurityPermissionAttribute(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            info.AddValue(cvHeightTag, this.height);
            info.AddValue(cvSegmentsTag, this.segments);
            info.AddValue(cvLinePropsTag, this.lineProps);
            info.AddValue(cvFillPropsTag, this.fillProps);
            info.AddValue(cvCombineModeTag, this.combineMode);
            // The integer rectangle truncates every coordinate. For example, a left of -2.7 is
            // stored as -2. It is written alongside the exact Rect2 so that readers expecting only
            // the Rectangle can still load it.
            Rectangle rInt = new Rectangle((int)this.rect.leftBottom.x, (int)this.rect.leftBottom.y, (int)this.rect.Width, (int)this.rect.Height);
            info.AddValue(cvRect, rInt);
            info.AddValue(cvRect2, rect);
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets or sets the depth of the hollow.
        /// </summary>
        public double Height
        {
            get
            {
                return this.height;
            }
            set
            {
                this.height = value;
            }
        }
        /// <summary>
        /// Gets or sets the rectangle covered by the hollow.
        /// </summary>
        public Rect2 Rect
        {
            get
            {
                return this.rect;
            }
            set
            {
                this.rect = value;
            }
        }
        /// <summary>
        /// Gets or sets the number of segments to utilize in triangulation.
        /// </summary>
        public int Segments
        {
            get
            {
                return this.segments;
            }
            set
            {
                this.segments = value;
            }
        }
        /// <summary>
        /// Gets the line properties that shall be used for constructing the object.
        /// </summary>
        /// <value></value>
        public LineProperties LineProps
        {
            get
            {
                return this.lineProps;
            }
        }
        /// <summary>
        /// Gets the fill properties that shall be used for constructing the object.
        /// </summary>
        /// <value></value>
        public FillProperties FillProps
        {
            get
            {
                return this.fillProps;
            }
        }
        /// <summary>
        /// Gets or sets the mode this terrain should be combined with the rest.
        /// </summary>
        public TerrainOp CombineMode
        {
            get
            {
                return combineMode;
            }
            set
            {
                combineMode = value;
            }
        }
        /// <summary>
        /// Gets or sets a value indicating whether the properties shall be editable in the dialog.
        /// </summary>
        public bool EditInDialog
        {
            get
            {
                return editInDialog;
            }
            set
            {
                editInDialog = value;
            }
        }
        #endregion
    }
}
