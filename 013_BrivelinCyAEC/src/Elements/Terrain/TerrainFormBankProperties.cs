/*
 * Holds the settings of an embankment terrain shaper: crest height, base line, segment count and
 * slope in radians, plus line and fill drawing properties, a terrain combine mode and a
 * dialog-edit flag. The copy constructor, CopyValuesTo, Clone and the serialization pair carry
 * these values between instances. ReadDefaults and WriteDefaults move them to and from a
 * configuration category under the option names "Height", "Segments", "Slope" and "CombineMode".
 * The preview members build a TerrainFormBank from this object on first use and put its scene node
 * into the 3D preview.
 */
namespace Brivelin.CyAEC.Elements.Terrain
{
	// CyCore...
	using Brivelin.CyCore;

	// CyPreview...
	using Brivelin.Preview;
	
	// CyUtil...
	using Brivelin.PrilaZo.Configuration;
	
	// CyGUI...
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;

	// .NET usings
	using System;
	using System.Windows.Forms;
	using System.Drawing.Design;
	using System.Diagnostics.Contracts;
	using System.Runtime.Serialization;
	
	// CyMath...
	using Brivelin.CyMath;
    using Brivelin.CyMath.Geo2D;

	// CyAEC...
    using static Brivelin.CyAEC.Model.BTerrain;

	/// <summary>
	/// Conatins all the dialog properties for TerrainFormBank objects...
	/// </summary>
	[Serializable()]
	public class TerrainFormBankProperties : 
		AECProperties, 
		ICyDialogPageProvider, 
		ICyDialogDefaultsProvider,
		ICyDialogPreviewProvider
	{
		// TerrainFormBank member variables...
        private double height;
        /// <summary>
        /// Base line of the embankment; the shaper lays the crest along its length, rotated by its
        /// angle and placed at its first point.
        /// </summary>
        private Line2 line;
        /// <summary>
        /// The shaper builds a square grid of (Segments * 3) points per side, so the default 13
        /// gives 39 * 39 = 1521 height points.
        /// </summary>
        private int segments;
        /// <summary>
        /// Radians; the shaper uses Height * tan(Slope) as the run of each flank, so height 1.0 at
        /// 60 degrees gives about 1.732.
        /// </summary>
        private double slope;

		// Member variables for the 3D preview...
		private Brivelin.Preview.BrivelinPreview preview3D;
		/// <summary>
		/// Created on first use by CreatePreviewObject or UpdatePreviewObject and reused
		/// afterwards.
		/// </summary>
		private TerrainFormBank previewObject;
		private Brivelin.CyGUI.Drawing.LineProperties lineProps;
		private Brivelin.CyGUI.Drawing.FillProperties fillProps;
		private TerrainOp combineMode;
        /// <summary>
        /// When false, the shaper's GetVisualizationObject returns null instead of a scene node.
        /// </summary>
        private bool editInDialog;
	
		#region Constructors and Destructor

		/// <summary>
		/// Defaults: height 1.0, a 5-unit line along the x axis centred on the origin, 13 segments
		/// and a 60 degree slope.
		/// </summary>
		public TerrainFormBankProperties() : base(typeof(TerrainFormBank), 0)
		{
            height = 1.0;
            line = new Line2(-2.5, 0, 2.5, 0);
            segments = 13;
            slope = 60 * (Math.PI / 180.0); // Radians!

			// Member variables for the 3D preview...
			preview3D = null;
			previewObject = null;
			lineProps = new LineProperties(LineProperties.Default);
			fillProps = new FillProperties(FillProperties.Empty);
			combineMode = TerrainOp.Add;
            editInDialog = false;
        }

		/// <summary>
		/// The line is cloned so source and copy never share one Line2; the preview fields stay
		/// null, so a copy starts without a preview.
		/// </summary>
		public TerrainFormBankProperties(TerrainFormBankProperties source) : base(source)
		{
			if (source == null)
				throw new CyUtil.BaseArgumentNullException("source", "TerrainFormBankProperties copy constructor");

            height = source.height;
            line = (Line2)source.line.Clone();
            segments = source.segments;
            slope = source.slope;

			lineProps = new LineProperties(source.lineProps);
			fillProps = new FillProperties(source.fillProps);
			combineMode = source.CombineMode;
            editInDialog = source.editInDialog;
		}

		/// <summary>
		/// Reads back the keys that GetObjectData writes; a renamed key must change in both places.
		/// </summary>
		protected TerrainFormBankProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
            height = (double)info.GetValue("height", typeof(double));
            line = (Line2)info.GetValue("line", typeof(Line2));
            segments = (int)info.GetValue("segments", typeof(int));
            slope = (double)info.GetValue("slope", typeof(double));

			lineProps = (LineProperties)info.GetValue("lineProps", typeof(LineProperties));
			fillProps = (FillProperties)info.GetValue("fillProps", typeof(FillProperties));
			combineMode = (TerrainOp)info.GetValue("combineMode", typeof(TerrainOp));
		}

		#endregion

		#region Public methods available to clients of this object...
		// Implementation of CyObjectData::CopyValuesTo() (which in turn means we implement ICyDialogData too)...
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new CyUtil.BaseArgumentNullException("destination");

			// Copying onto itself returns early, before any field is touched.
			if (destination == (CyDialogData)this)  // NOP if we are being assigned to ourself...
				return;

			TerrainFormBankProperties dest = destination as TerrainFormBankProperties;
			if (dest == null)
				throw new CyUtil.BaseArgumentException("Destination dialog data is not compatible with type TerrainFormBank", "destination");

			// Base values are copied first, then the embankment fields.
			base.CopyValuesTo(destination);
            
            dest.height = height;
            // Cloned so later edits to either object's line do not reach the other.
            dest.line = (Line2)line.Clone();
            dest.segments = this.segments;
            dest.slope = this.slope;

			// Now do the objects...
			this.lineProps.CopyValuesTo(dest.lineProps);
			this.fillProps.CopyValuesTo(dest.fillProps);

			dest.combineMode = this.combineMode;
            dest.editInDialog = this.editInDialog;
		}

		// Implementation of ICyDialogPageProvider...
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// Adds no pages itself; it raises the adding and then the added event with the same
			// arguments, so listeners supply the pages, and it always returns true.
			AddDialogPagesEventArgs addPagesArgs = new AddDialogPagesEventArgs(args);
			
			FireAddingDialogPages(addPagesArgs);

			FireAddedDialogPages(addPagesArgs);
			
			return true;
		}

		// Implementation of ICyDialogDefaultsProvider...
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// By default, return true...
			bool retVal = true;

			// With no category nothing is changed and false is returned.
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category != null)
			{
				// Read the default values...
				CyConfigOption opt = category.Options["Height"];
				// Each option falls back to a built-in value when it is missing or null; a missing
				// "Slope", for example, yields 60 degrees, about 1.047 radians.
				if (opt != null && opt.Value != null) this.height = (double)opt.Value;
				else this.height = 1.0;

                opt = category.Options["Segments"];
				if (opt != null && opt.Value != null) this.segments = (int)opt.Value;
				else this.segments = 12;

				opt = category.Options["Slope"];
				if (opt != null && opt.Value != null) this.slope = (double)opt.Value;
				else this.slope = 60 * (Math.PI / 180.0);
		
				// Read the object properties...
				bool ret1 = lineProps.ReadDefaults(eventArgs);
				bool ret2 = fillProps.ReadDefaults(eventArgs);
		
				opt = category.Options["CombineMode"];
				if (opt != null  &&  opt.Value != null)
					combineMode = (TerrainOp)opt.Value;
				else combineMode = TerrainOp.Add;
			}
			else retVal = false;

			return retVal;
		}

		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
				return false;

			// Each value is written only when the options lookup returns an option.
			CyConfigOption opt = category.Options["Height", true];
			if (opt != null) opt.Value = this.height;

			opt = category.Options["Segments", true];
			if (opt != null) opt.Value = this.segments;

			opt = category.Options["Slope", true];
			if (opt != null) opt.Value = this.slope;

			this.lineProps.WriteDefaults(eventArgs);
			bool ret2 = fillProps.WriteDefaults(eventArgs);

			opt = category.Options["CombineMode", true];
			if (opt != null)  opt.Value = combineMode;

			// The result reflects only whether the configuration persisted; the return values of
			// the drawing-property writes are not used.
			return category.Configuration.PersistChanges();
		}

		#region ICyDialogPreviewProvider methods...
		public Brivelin.Preview.BrivelinPreview Preview3D
		{
			get {return preview3D;}
			set {preview3D = value;}
		}

		public object PreviewObject
		{
			get {return previewObject;}
		}

		// Instantiate and show the 3D object...
		public void CreatePreviewObject()
		{
			// Without a preview window nothing is built or shown.
			if (preview3D != null)
			{
				if (previewObject == null)
					previewObject = new TerrainFormBank(this);

				// Now show it...
				preview3D.Scene.ClearScene();
				// The scene is cleared first so only this object's new node is shown.
				preview3D.Scene.AddObject(previewObject.CreateVisualizationObject());
				preview3D.ShowAll();
			}
		}

		// Update the 3D representation based upon the incoming CyDataChangeEventArgs...
		//
		// ************ IMPORTANT: ************: Do not use eventArgs.UserData3D here this will produce
		// an exception because the non-client region of the preview window does not exist and
		// cannot be regenerated when modifiers are used, since the visu anchor is altered!!!
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			// Both branches need a preview window; after the first call, later calls apply the
			// dialog data to the existing preview object.
			if (preview3D != null)
			{
				// If the preview object has not yet been created, do that...
				if (previewObject == null)
					previewObject = new TerrainFormBank(this);
				// Otherwise, update it...
				else
					previewObject.ApplyDataToObject(this, eventArgs);

				// Only ever apply a full update for button messages...
				if (eventArgs.Reason == DialogChangeReason.ButtonClicked)
				{
					// Only a ButtonClicked change rebuilds and redraws the preview scene; other
					// reasons just update the preview object.
					preview3D.Scene.ClearScene();
					// This may add null, since the shaper's GetVisualizationObject returns null
					// while EditInDialog is false.
					preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
					preview3D.ShowAll();
					preview3D.Refresh();
				}
			}
		}
		#endregion
		#endregion
		
		// Implementation of IClonable::Clone() (which in turn means we implement IDeepClonable too)...
		public override object Clone()
		{
			return new TerrainFormBankProperties(this);
		}


		// We need to serialize our object members!!!
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Key names here must match those read by the serialization constructor.
			base.GetObjectData(info, context);
           
            info.AddValue("height", height);
            info.AddValue("line", line);
            info.AddValue("segments", segments);
            info.AddValue("slope", slope);

			info.AddValue("lineProps", lineProps);
			info.AddValue("fillProps", fillProps);
			info.AddValue("combineMode", combineMode);
		}

		#region Public Properties
		public double Height
		{
			get {return height;}
			set {height = value;}
		}

        /// <summary>
        /// The setter stores the given line directly, whereas copying and CopyValuesTo clone it.
        /// </summary>
        public Line2 Line
        {
            get { return line; }
            set { line = value; }
        }

        /// <summary>
        /// The shaper divides by Segments - 1, so values of 1 or less give no usable profile
        /// spacing.
        /// </summary>
        public int Segments
        {
            get { return segments; }
            set { segments = value; }
        }

        public double Slope
        {
            get { return slope; }
            set { slope = value; }
        }

		public Brivelin.CyGUI.Drawing.LineProperties LineProps
		{
			get {return lineProps;}
		}

		public Brivelin.CyGUI.Drawing.FillProperties FillProps
		{
			get {return fillProps;}
		}

		/// <summary>
		/// Returned unchanged as the shaper's CombineMode when terrain shapers are combined.
		/// </summary>
		public TerrainOp CombineMode
		{
			get { return combineMode; }
			set { combineMode = value; }
		}

		public bool EditInDialog
		{
			get { return this.editInDialog; }
			set { this.editInDialog = value; }
		}

		#endregion 
	}
}
