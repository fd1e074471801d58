namespace Brivelin.CyCore.Settings
{
	using System;
	using System.Windows.Forms;
	using System.Drawing;
	using System.Runtime.Serialization;
	using Brivelin.CyGUI.Base;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Configuration;

	/// <summary>
	/// Snap3d settings
	/// </summary>
	[Serializable]
	public class Snap3dSettings : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		private bool snapPointsVisible;
		private int snapPointRadius;
		private Color snapPointColor;
		private Color snapPointHighlightColor;
		private double snapPointTransparency;
		private bool showMeasurements;

		#region Constructors
		/// <summary>
		/// Constructor
		/// </summary>
		public Snap3dSettings() : base(typeof(BView3D), 0)
		{
			// set default values
			this.snapPointsVisible = false;
			this.snapPointRadius = 10;
			this.snapPointColor = Color.DarkRed;
			this.snapPointHighlightColor = Color.Gold;
			this.snapPointTransparency = 0.25;
			this.showMeasurements = true;
		}
		
		/// <summary>
		/// Copy-constructor
		/// </summary>
		public Snap3dSettings(Snap3dSettings source) : base(source)
		{
			// Apply all data to base class and settings object members
			this.CopyValuesFrom(source);
		}
		
		/// <summary>
		/// Deserialization support
		/// </summary>
		protected Snap3dSettings(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// read members from serialization with a default SerializedDataVersion 0 member naming scheme...
			this.snapPointsVisible = (bool)info.GetValue("SnapPointsVisible", typeof(bool));
			// The key names read here must match the ones written in GetObjectData, or
			// deserialization of stored data fails.
			this.snapPointRadius = (int)info.GetValue("SnapPointRadius", typeof(int));
			this.snapPointColor = (Color)info.GetValue("SnapPointColor", typeof(Color));
			this.snapPointHighlightColor = (Color)info.GetValue("SnapPointHighlightColor", typeof(Color));
			this.snapPointTransparency = (double)info.GetValue("SnapPointTransparency", typeof(double));
			this.showMeasurements = (bool)info.GetValue("ShowMeasurements", typeof(bool));
		}
		#endregion

		#region Public proeprties
		/// <summary>
		/// SnapPointsVisible
		/// </summary>
		public bool SnapPointsVisible
		{
			get {return this.snapPointsVisible;}
			set {this.snapPointsVisible = value;}
		}

		/// <summary>
		/// SnapPointRadius
		/// </summary>
		public int SnapPointRadius
		{
			get {return this.snapPointRadius;}
			set {this.snapPointRadius = value;}
		}

		/// <summary>
		/// SnapPointColor
		/// </summary>
		public Color SnapPointColor
		{
			get {return this.snapPointColor;}
			set {this.snapPointColor = value;}
		}

		/// <summary>
		/// SnapPointHighlightColor
		/// </summary>
		public Color SnapPointHighlightColor
		{
			get {return this.snapPointHighlightColor;}
			set {this.snapPointHighlightColor = value;}
		}

		/// <summary>
		/// SnapPointTransparency
		/// </summary>
		public double SnapPointTransparency
		{
			get {return this.snapPointTransparency;}
			set {this.snapPointTransparency = value;}
		}

		/// <summary>
		/// ShowMeasurements
		/// </summary>
		public bool ShowMeasurements
		{
			get {return this.showMeasurements;}
			set {this.showMeasurements = value;}
		}
		#endregion

		#region Handle preview control
		/// <summary>
		/// ApplyToPreview
		/// </summary>
		public void ApplyToPreview(Brivelin.Preview.BrivelinPreview previewControl)
		{
			previewControl.SnapPointsVisible = this.SnapPointsVisible;
			previewControl.SnapPointRadius = this.SnapPointRadius;
			previewControl.SnapPointColor = this.SnapPointColor;
			previewControl.SnapPointHighlightColor = this.SnapPointHighlightColor;
			previewControl.SnapPointTransparency = this.SnapPointTransparency;
			previewControl.MeasurementsVisible = this.ShowMeasurements;
		}

		/// <summary>
		/// RetrieveFromPreview
		/// </summary>
		public void RetrieveFromPreview(Brivelin.Preview.BrivelinPreview previewControl)
		{
			this.SnapPointsVisible = previewControl.SnapPointsVisible;
			this.SnapPointRadius = previewControl.SnapPointRadius;
			this.SnapPointColor = previewControl.SnapPointColor;
			this.SnapPointHighlightColor = previewControl.SnapPointHighlightColor;
			this.SnapPointTransparency = previewControl.SnapPointTransparency;
			this.ShowMeasurements = previewControl.MeasurementsVisible;
		}
		#endregion

		#region Handle ViewMap
		/// <summary>
		/// ApplyToViewMap
		/// </summary>
		public void ApplyToViewMap(ViewMap3D viewMap)
		{
			// apply settings to a ViewMap3D object
			viewMap.SnapPointsVisible = this.SnapPointsVisible;
			viewMap.SnapPointDrawingRadius = this.SnapPointRadius;
			// The view map colors are filled in place rather than replaced, so the view map keeps
			// its own color objects.
			viewMap.SnapPointColor.CopyValuesFrom(this.snapPointColor);
			viewMap.SnapPointHighlightColor.CopyValuesFrom(this.snapPointHighlightColor);
			viewMap.SnapPointTransparency = this.SnapPointTransparency;
			viewMap.MeasurementsVisible = this.ShowMeasurements;
		}

		/// <summary>
		/// RetrieveFromViewMap
		/// </summary>
		public void RetrieveFromViewMap(ViewMap3D viewMap)
		{
			// set local members from a ViewMap3D object
			this.SnapPointsVisible = viewMap.SnapPointsVisible;
			this.SnapPointRadius = viewMap.SnapPointDrawingRadius;
			// The colors are copied through ref into the backing fields, because a property getter
			// would return a copy and the write would be lost.
			viewMap.SnapPointColor.CopyValuesTo(out this.snapPointColor);
			viewMap.SnapPointHighlightColor.CopyValuesTo(out this.snapPointHighlightColor);
			this.SnapPointTransparency = viewMap.SnapPointTransparency;
			this.ShowMeasurements = viewMap.MeasurementsVisible;
		}
		#endregion
		
		#region ICyDataSettings implementation
		/// <summary>
		/// CopyValuesTo
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			// Call base class not needed as the Snap3dSettings implementation handles all members.
			// Contrary to 'normal' the base class is not called first.
			Snap3dSettings target = destination as Snap3dSettings;
			// A destination of any other type is ignored without error.
			if (target != null) {
				// ...Settings fields
				target.SnapPointsVisible = this.SnapPointsVisible;
				target.SnapPointRadius = this.SnapPointRadius;
				target.SnapPointColor = this.SnapPointColor;
				target.SnapPointHighlightColor = this.SnapPointHighlightColor;
				target.SnapPointTransparency = this.SnapPointTransparency;
				target.ShowMeasurements = this.ShowMeasurements;
			}
		}
		#endregion

		#region Handle preference dialog
		/// <summary>
		/// AddDialogPages implementation
		/// </summary>
		public bool AddDialogPages(Brivelin.CyGUI.Base.CyDialogPageArgs args)
		{
			// A null argument adds no page and reports false to the caller.
			if (args == null)
				return false;

			// create a page and connect it to our data provider
			Snap3dSettingsPage page = new Snap3dSettingsPage();
			// The page edits this instance directly through the data reference.
			page.SetDataReference(this);

			// root level? (Editor)... in this case the caller defined the container node to add our page to
			// Note that the container page node is 'externally managed', which leaves the actual
			// UI visibility and tree-node handling to the owner of the pageContainer!
			page.ListImage = Brivelin.CyCore.ResourceHelper.LoadBitmap("Resources.DefaultsSnap.ico");
			// Only top level containers show a tree image, so this page gets a list image only.
			page.TreeImage = null;		// provide images for top-level containers (CyPage) only
			// With a parent node the page becomes a child of it; without one it goes straight into
			// the page container.
			if (args.ParentPageNode != null) {
				// add category container
				CyPageNode catNode = args.ParentPageNode.PageNodes.Add(page);

			} else {
				// stand alone: create a container node of our own to take sole ownership of
				// our page container
				CyPageNode catNode = args.PageContainer.PageNodes.Add(page);
			}

			return true;
		}
		#endregion
		
		#region Handle global preferences
		/// <summary>
		/// ReadDefaults
		/// </summary>
		public bool ReadDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			// Without a config category nothing is read and the current values stay unchanged.
			if (category == null)
				return false;

			CyConfigOption option;
			// read defaults from config file...
			option = category.Options["SnapPointsVisible"];
			// A missing option or a null value falls back to a default; these fallbacks (black,
			// red, 0.0 transparency) differ from the constructor defaults (dark red, gold, 0.25).
			if (option != null && option.Value != null)
				this.snapPointsVisible = (bool)option.Value;
			else
				this.snapPointsVisible = false;

			option = category.Options["SnapPointRadius"];
			if (option != null && option.Value != null)
				this.snapPointRadius = (int)option.Value;
			else
				this.snapPointRadius = 10;

			option = category.Options["SnapPointColor"];
			if (option != null && option.Value != null)
				this.snapPointColor = (Color)option.Value;
			else
				this.snapPointColor = Color.Black;

			option = category.Options["SnapPointHighlightColor"];
			if (option != null && option.Value != null)
				this.snapPointHighlightColor = (Color)option.Value;
			else
				this.snapPointHighlightColor = Color.Red;

			option = category.Options["SnapPointTransparency"];
			if (option != null && option.Value != null)
				this.snapPointTransparency = (double)option.Value;
			else
				this.snapPointTransparency = 0.0;

			option = category.Options["ShowMeasurements"];
			if (option != null && option.Value != null)
				this.showMeasurements = (bool)option.Value;
			else
				this.showMeasurements = true;

			return true;
		}


		/// <summary>
		/// WriteDefaults
		/// </summary>
		public bool WriteDefaults(Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			// Without a config category nothing is written or persisted.
			if (category == null)
				return false;

			CyConfigOption option;
			// store defaults to config file...
			option = category.Options["SnapPointsVisible", true];
			// An option that still cannot be obtained is skipped, and the remaining options are
			// still written.
			if (option != null)
				option.Value = this.snapPointsVisible;

			option = category.Options["SnapPointRadius", true];
			if (option != null)
				option.Value = this.snapPointRadius;

			option = category.Options["SnapPointColor", true];
			if (option != null)
				option.Value = this.snapPointColor;

			option = category.Options["SnapPointHighlightColor", true];
			if (option != null)
				option.Value = this.snapPointHighlightColor;

			option = category.Options["SnapPointTransparency", true];
			if (option != null)
				option.Value = this.snapPointTransparency;

			option = category.Options["ShowMeasurements", true];
			if (option != null)
				option.Value = this.showMeasurements;

			// persist changes: write new xml file
			return category.Configuration.PersistChanges();
		}
		#endregion
		

		#region Clonable
		/// <summary>
		/// Clonable
		/// </summary>
		public override object Clone()
		{
			// The copy constructor copies base members first and then the snap fields through
			// CopyValuesFrom.
			return new Snap3dSettings(this);
		}
		#endregion Clonable

		#region ISerializable members
		/// <summary>
		/// Needed to preserve the object state when serialized
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// save base class members
			base.GetObjectData(info, context);

			// ... and our own members
			info.AddValue("SnapPointsVisible", this.snapPointsVisible);
			// These keys are read back by the deserialization constructor; renaming one breaks
			// loading of data already saved.
			info.AddValue("SnapPointRadius", this.snapPointRadius);
			info.AddValue("SnapPointColor", this.snapPointColor);
			info.AddValue("SnapPointHighlightColor", this.snapPointHighlightColor);
			info.AddValue("SnapPointTransparency", this.snapPointTransparency);
			info.AddValue("ShowMeasurements", this.showMeasurements);
		}
		#endregion ISerializable members
	}
}
