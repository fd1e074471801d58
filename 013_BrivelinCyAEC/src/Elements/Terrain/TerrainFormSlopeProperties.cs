/*
 * Holds the editable settings of a slope element (height, rectangle, grid point count, direction,
 * line and fill styles, terrain combine mode) and moves them between the element, the dialog, the
 * defaults store and serialized data. The copy constructor, Clone and CopyValuesTo duplicate the
 * settings. ReadDefaults and WriteDefaults exchange height, segments, line, fill and combine mode
 * with a configuration category, and the serialization pair writes and reads a matching set of
 * keys. When a preview is attached, CreatePreviewObject and UpdatePreviewObject build a
 * TerrainFormSlope over this same instance and place its scene node in the preview.
 */
using System;
using System.Drawing;
using System.Runtime.Serialization;
using static Brivelin.CyAEC.Model.BTerrain;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CySolid;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;
using Brivelin.Preview;
using Util = Brivelin.PrilaZo.Serialization.Util;


namespace Brivelin.CyAEC.Elements.Terrain
{
	/// <summary>
	/// Global (base) properties of an TerrainFormSlope
	/// </summary>
	[Serializable()]
	public class TerrainFormSlopeProperties : AECProperties,
			ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{

		// members ================================================================================

		private double height;
		private Rect2 rect;
		/// <summary>
		/// This is the number of grid points per side, not the number of cells.
		/// </summary>
		private int segments;
		/// <summary>
		/// Only the signs and the relative size of the components matter to TerrainFormSlope; its
		/// length is never used.
		/// </summary>
		private Vector2 direction;

		// preview members

		private BrivelinPreview	preview3D;
		/// <summary>
		/// Built lazily from this instance by the preview methods and kept for later updates.
		/// </summary>
		private TerrainFormSlope previewObject;

		// broadcast members

        private LineProperties   lineProps;
        private FillProperties   fillProps;
		private TerrainOp     combineMode;

		/// <summary>
		/// Gates GetVisualizationObject in TerrainFormSlope, which returns null while this is
		/// false.
		/// </summary>
		private bool editInDialog;


		// constructors ===========================================================================

		/// <summary>
		/// Default constructor
		/// </summary>
		public TerrainFormSlopeProperties () : base (typeof(TerrainFormSlope), 0) {
			// These values match the fallbacks used in ReadDefaults: height 1, 20 segments,
			// combine mode Add.
			height = 1;
			// Read in the same (x, y, width, height) order that the deserialization fallback uses,
			// this gives a 6 by 6 square from -3 to 3 on both axes, centred on the origin.
			rect = new Rect2 (-3, -3, 6, 6);
			segments = 20;
			// In TerrainFormSlope, (1, 0) makes the height vary along x using the first half of
			// the profile.
			direction = new Vector2(1, 0);

			preview3D		= null;
			previewObject  = null;

            lineProps			= new LineProperties (LineProperties.Default);
            fillProps			= new FillProperties (FillProperties.Empty);
			combineMode			= TerrainOp.Add;

			editInDialog = false;
		}

		/// <summary>
		/// Copy constructor; initializes ALL contents
		/// </summary>
		public TerrainFormSlopeProperties (TerrainFormSlopeProperties source) : base (source) {
			// preview3D and previewObject are not copied and stay null, so a copy starts without a
			// preview.
			if (source == null)
				throw new BaseArgumentNullException ("source", "TerrainFormSlope.TerrainFormSlopeProperties.TerrainFormSlopeProperties(TerrainFormSlopeProperties source)");

			// copy all members
			height = source.height;
			// The rectangle, line and fill settings are constructed anew from the source, so
			// moving this copy's rectangle goes through its own Rect2.
			rect   = new Rect2 (source.rect);
			segments = source.segments;
			direction = source.direction;

			// broadcast members
            lineProps   = new LineProperties (source.lineProps);
            fillProps  = new FillProperties (source.fillProps);
			combineMode		= source.CombineMode;

			editInDialog	= source.editInDialog;
		}

		/// <summary>
		/// Serialization support
		/// </summary>

		protected TerrainFormSlopeProperties (SerializationInfo info, StreamingContext context) : base (info, context) {
			// read all members
			height = (double)      info.GetValue("Height", typeof(double));
			// GetObjectData writes both an integer Rect2000 rectangle and the Rect2 under "Rect".
			// The Rect2000 values are passed as the third argument when "Rect" is read.
			Rectangle rect2000 = (Rectangle) info.GetValue ("Rect2000", typeof(Rectangle));
			rect   = Util.Deserialize<Rect2> (info, "Rect", new Rect2 (rect2000.X, rect2000.Y, rect2000.Width, rect2000.Height));
			// editInDialog is neither written nor read, so it is false after deserialization.
			segments = (int) info.GetValue("Segments", typeof(int));
			direction = (Vector2) info.GetValue("Direction", typeof(Vector2));

			// broadcast members
			lineProps    = (LineProperties)    info.GetValue ("LineProps", typeof (LineProperties));
			fillProps   = (FillProperties)   info.GetValue ("FillProps", typeof (FillProperties));
			combineMode  = (TerrainOp) info.GetValue ("CombineMode", typeof (TerrainOp));
		}


		/// <summary>
		/// 
		/// </summary>
		/// <param name="destination"></param>
		public override void CopyValuesTo (CyDialogData destination) {
			if (destination == null)
				throw new BaseArgumentNullException ("destination");
			// Copying onto itself is skipped. A destination of any other type is rejected before
			// any value is changed.
			if (destination == this)
				return;
			TerrainFormSlopeProperties dest = destination as TerrainFormSlopeProperties;
			if (dest == null)
				throw new BaseArgumentException ("TerrainFormSlope.TerrainFormSlopeProperties.CopyValuesTo(CyDialogData destination)", "destination");

			// The base values are copied first, then this class's own fields.
			base.CopyValuesTo (destination);
			dest.height = height;
			// Rect, line and fill values are written into the destination's existing instances, so
			// objects that already hold dest.rect see the new values.
			rect.CopyValuesTo (dest.rect);
			dest.segments = segments;
			// The destination gets a clone of the direction, not this instance's value.
			dest.direction = (Vector2) direction.Clone ();

			lineProps.CopyValuesTo (dest.lineProps);
            fillProps.CopyValuesTo (dest.fillProps);
			dest.combineMode = combineMode;

			dest.editInDialog = editInDialog;
		}



		// methods ================================================================================


		/// <summary>
		/// Create the class's pages and add them to the args using their AddPage method.
		/// </summary>
        public bool AddDialogPages (CyDialogPageArgs args)
        {
            AddDialogPagesEventArgs tempArgs = new AddDialogPagesEventArgs (args);
            // Both events fire with the same args object, adding first and added second; the
            // method always returns true.
            FireAddingDialogPages (tempArgs);
            FireAddedDialogPages (tempArgs);
            return true;
        }

		/// <summary>
		/// Read a class's default values from the defaults container
		/// </summary>
		public bool ReadDefaults (CyDialogDefaultsEventArgs eventArgs) {
			bool returnValue = true;
			CyConfigCategory config = eventArgs.ConfigCategory;
			if (config != null) {
				CyConfigOption cfgOption;
				// A missing option and an option with a null value both fall back to the
				// constructor defaults. Direction and rect are not read from the defaults at all.
				cfgOption = config.Options["Height"]; if (cfgOption != null) { if (cfgOption.Value != null) height = (double) cfgOption.Value; else height = 1;} else height = 1;
				cfgOption = config.Options["Segments"];  if (cfgOption != null) { if (cfgOption.Value != null) segments = (int) cfgOption.Value; else segments = 20;} else segments = 20;
				// The line and fill results are discarded; the method returns false only when
				// there is no config category.
				bool temp = lineProps.ReadDefaults (eventArgs);
				temp	  = fillProps.ReadDefaults (eventArgs);
				cfgOption = config.Options["CombineMode"];  if (cfgOption != null) { if (cfgOption.Value != null) combineMode = (TerrainOp) cfgOption.Value; else combineMode = TerrainOp.Add;} else combineMode = TerrainOp.Add;
			} else {
				returnValue = false;
			}
			return returnValue;
		}

		/// <summary>
		/// Write a class's default values to the Options container
		/// </summary>
		public bool WriteDefaults (CyDialogDefaultsEventArgs eventArgs) {
			CyConfigCategory config = eventArgs.ConfigCategory;
			if (config == null)
				return false;

			CyConfigOption cfgOption;
			// Only height, segments, line, fill and combine mode are stored; rect, direction and
			// editInDialog are not.
			cfgOption       = config.Options["Height", true];
			if (cfgOption != null)
				cfgOption.Value = height;
			cfgOption       = config.Options["Segments", true];
			if (cfgOption != null)
				cfgOption.Value = segments;
			bool temp = lineProps.WriteDefaults (eventArgs);
			temp	  = fillProps.WriteDefaults (eventArgs);
			cfgOption       = config.Options["CombineMode", true];
			if (cfgOption != null)
				cfgOption.Value = combineMode;

			// Once the options are set, the result of persisting the configuration is returned.
			return config.Configuration.PersistChanges();
		}



		// properties =============================================================================

		/// <summary>
		/// Get/Set the preview3D
		/// </summary>
		public BrivelinPreview Preview3D {
			get {
				return preview3D;
			}
			set {
				preview3D = value;
			}
		}

		/// <summary>
		/// Readonly getter for preview object member
		/// </summary>
		public object PreviewObject {
			get {
				return previewObject;
			}
		}

		/// <summary>
		/// 
		/// </summary>
		public void CreatePreviewObject ()
		{
			// Without an attached preview, nothing is built.
			if (preview3D != null)
			{
				if (previewObject == null)
				{
					// create a new preview object
					previewObject = new TerrainFormSlope (this);
				}
				preview3D.Scene.ClearScene();
				// The scene is cleared before the new node is added, so only this element is
				// shown.
				preview3D.Scene.AddObject (previewObject.CreateVisualizationObject());
				preview3D.ShowAll();
			}
		}

		/// <summary>
		/// 
		/// </summary>
		/// <param name="eventArgs"></param>
		public void UpdatePreviewObject (CyDialogChangeEventArgs eventArgs) {
			if (preview3D != null)
			{
				// The first call creates the preview element over this instance. Later calls apply
				// the dialog change to the same element instead of replacing it.
				if (previewObject == null)
				{
					// create a new preview object
					previewObject = new TerrainFormSlope (this);
				}
				else
				{
					// apply new data; use the same preview object
					bool retValue = previewObject.ApplyDataToObject (this, eventArgs);
				}

				// rebuild scene outline
				if (eventArgs.Reason == DialogChangeReason.Insert)
				{
					// The scene is rebuilt only for Insert changes. It receives
					// GetVisualizationObject's result, which is null while EditInDialog is false.
					preview3D.Scene.ClearScene();
					preview3D.Scene.AddObject (previewObject.GetVisualizationObject());
					preview3D.ShowAll();
                    preview3D.Refresh();
				}
			}
		}


		/// <summary>
		/// Clone this object.
		/// </summary>
		public override object Clone () {
			return new TerrainFormSlopeProperties (this);
		}

		/// <summary>
		/// Serialization support
		/// </summary>
		public override void GetObjectData (SerializationInfo info, StreamingContext context) {
			base.GetObjectData (info, context);

			// add all members
			info.AddValue("Height", height);
			info.AddValue("Segments", segments);
			info.AddValue("Direction", direction);

			// broadcast members
			info.AddValue ("LineProps", lineProps);
			info.AddValue ("FillProps", fillProps);
			info.AddValue ("CombineMode", combineMode);

			// The int casts truncate toward zero, so a rectangle at (-2.7, 1.5) that is 6.4 wide
			// is stored as (-2, 1) and 6 wide. The full values go into "Rect".
			Rectangle rect2000 = new Rectangle ((int)rect.leftBottom.x, (int)rect.leftBottom.y, (int)rect.Width, (int)rect.Height);
			info.AddValue ("Rect2000", rect2000);
			info.AddValue("Rect", rect);
		}


		/// <summary>
		/// 
		/// </summary>
		public double Height {
			get { return height; }
			set { height = value; }
		}

		/// <summary>
		/// 
		/// </summary>
		public Rect2 Rect {
			get { return rect; }
			set { rect = value; }
		}

		/// <summary>
		/// 
		/// </summary>
		public int Segments {
			// A value of 20 gives 400 height points and 19 by 19 cells. ConstructSolidGeometry
			// divides by Segments - 1 and by Segments - 2.
			get { return segments; }
			set { segments = value; }
		}


		/// <summary>
		/// 
		/// </summary>
		public Vector2 Direction {
			// In TerrainFormSlope, (0, -1) makes the height vary along y using the second half of
			// the profile, and (1, 0) makes it vary along x using the first half.
			get { return direction; }
			set { direction = value; }
		}


		/// <summary>
		/// 
		/// </summary>
		public LineProperties LineProps {
            get { return lineProps; }
		}

		public FillProperties FillProps {
			get { return fillProps; }
		}

		/// <summary>
		/// 
		/// </summary>
		public TerrainOp CombineMode {
			get { return combineMode; }
			set { combineMode = value; }
		}
		/// <summary>
		/// 
		/// </summary>
		public bool EditInDialog {
			// While this is false, TerrainFormSlope.GetVisualizationObject returns null, so the
			// dialog preview shows no node.
			get { return editInDialog; }
			set { editInDialog = value; }
		}
	}
}
