/*
 * Holds the 3D view's display mode and background settings, moves them to and from preview
 * controls, view maps, serialization and stored configuration defaults, and edits them on a dialog
 * page. ViewSettings keeps the values in fields and stores the background image path in relative
 * form when a default search path allows it, resolving it to an absolute path on read.
 * ViewSettingsPage is bound to a ViewSettings through its dialog data. UpdateDialogData(false)
 * fills the controls from the settings, and UpdateDialogData(true) writes the controls back. Each
 * write to BackgroundImage passes through the property setter, which keeps the old path when the
 * new file does not exist.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.ColorSelection;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyCore.Settings;

[Serializable]
public class ViewSettings : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
{
	private DisplayMode displayMode;

	private BackgroundMode backgroundMode;

	private Color backgroundColor;

	/// <summary>
	/// Stored as returned by ReturnFilePath, so it is usually relative to a default search path;
	/// read it through BackgroundImage to get an absolute path.
	/// </summary>
	private string backgroundImage;

	/// <summary>
	/// The four gradient colors map to the page's corner selectors: TopColor to top-left, HighColor
	/// to top-right, LowColor to bottom-left, BottomColor to bottom-right.
	/// </summary>
	private Color topColor;

	private Color highColor;

	private Color lowColor;

	private Color bottomColor;

	public DisplayMode DisplayMode
	{
		get
		{
			return displayMode;
		}
		set
		{
			displayMode = value;
		}
	}

	public BackgroundMode BackgroundMode
	{
		get
		{
			return backgroundMode;
		}
		set
		{
			backgroundMode = value;
		}
	}

	public Color BackgroundColor
	{
		get
		{
			return backgroundColor;
		}
		set
		{
			backgroundColor = value;
		}
	}

	public string BackgroundImage
	{
		get
		{
			// Resolves the stored relative path against the default paths, so callers such as
			// ApplyToPreview get an absolute path.
			return GetAbsoluteFilePath(backgroundImage);
		}
		set
		{
			// Null, empty or missing-file values are ignored and the previous path is kept, so
			// this setter cannot clear the image.
			if (!string.IsNullOrEmpty(value))
			{
				string text = GetAbsoluteFilePath(value);
				if (!string.IsNullOrEmpty(text) && System.IO.File.Exists(text))
				{
					// Prefers the relative form; if ReturnFilePath yields null or empty, the
					// absolute path just checked is stored instead.
					backgroundImage = ReturnFilePath(value);
					if (string.IsNullOrEmpty(backgroundImage))
					{
						backgroundImage = text;
					}
				}
			}
		}
	}

	public Color TopColor
	{
		get
		{
			return topColor;
		}
		set
		{
			topColor = value;
		}
	}

	public Color HighColor
	{
		get
		{
			return highColor;
		}
		set
		{
			highColor = value;
		}
	}

	public Color LowColor
	{
		get
		{
			return lowColor;
		}
		set
		{
			lowColor = value;
		}
	}

	public Color BottomColor
	{
		get
		{
			return bottomColor;
		}
		set
		{
			bottomColor = value;
		}
	}

	/// <summary>
	/// The values set here are the same fallbacks ReadDefaults uses when an option is missing, so
	/// change both together.
	/// </summary>
	public ViewSettings()
		: base(typeof(BView3D), 0)
	{
		displayMode = DisplayMode.GouraudTextured;
		backgroundMode = BackgroundMode.GradientColors;
		backgroundColor = Color.LightSteelBlue;
		backgroundImage = string.Empty;
		topColor = Color.Blue;
		highColor = Color.Azure;
		lowColor = Color.LightGreen;
		bottomColor = Color.Green;
	}

	public ViewSettings(ViewSettings source)
		: base(source)
	{
		// Resolves to the private ViewSettings overload, which copies the raw fields, including
		// the unresolved image path, without the setter's file-exists check.
		source.CopyValuesTo(this);
	}

	/// <summary>
	/// Keys must match the ones written in GetObjectData; a missing key makes GetValue throw during
	/// deserialization.
	/// </summary>
	protected ViewSettings(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		: base(info, context)
	{
		displayMode = (DisplayMode)info.GetValue("DisplayMode", typeof(DisplayMode));
		backgroundMode = (BackgroundMode)info.GetValue("BackgroundMode", typeof(BackgroundMode));
		backgroundColor = (Color)info.GetValue("BackgroundColor", typeof(Color));
		backgroundImage = (string)info.GetValue("BackgroundImage", typeof(string));
		topColor = (Color)info.GetValue("TopColor", typeof(Color));
		highColor = (Color)info.GetValue("HighColor", typeof(Color));
		lowColor = (Color)info.GetValue("LowColor", typeof(Color));
		bottomColor = (Color)info.GetValue("BottomColor", typeof(Color));
	}

	public void ApplyToPreview(BrivelinPreview previewControl)
	{
		previewControl.DisplayMode = DisplayMode;
		previewControl.BackgroundMode = BackgroundMode;
		previewControl.BackgroundColor = BackgroundColor;
		// Passes the resolved absolute path from the BackgroundImage getter, not the stored
		// relative form.
		previewControl.BackpicURL = BackgroundImage;
		previewControl.BackgroundTopColor = TopColor;
		previewControl.BackgroundHighColor = HighColor;
		previewControl.BackgroundLowColor = LowColor;
		previewControl.BackgroundBottomColor = BottomColor;
	}

	public void RetrieveFromPreview(BrivelinPreview previewControl)
	{
		DisplayMode = previewControl.DisplayMode;
		BackgroundMode = previewControl.BackgroundMode;
		BackgroundColor = previewControl.BackgroundColor;
		// Goes through the setter, so a preview path to a missing file leaves the current image
		// unchanged.
		BackgroundImage = previewControl.BackpicURL;
		TopColor = previewControl.BackgroundTopColor;
		HighColor = previewControl.BackgroundHighColor;
		LowColor = previewControl.BackgroundLowColor;
		BottomColor = previewControl.BackgroundBottomColor;
	}

	public void ApplyToViewMap(ViewMap3D viewMap)
	{
		viewMap.DisplayMode = DisplayMode;
		viewMap.BackgroundMode = BackgroundMode;
		// Colors are copied into the view map's existing color objects rather than assigned, so
		// the map keeps its own instances.
		viewMap.BackgroundColor.CopyValuesFrom(backgroundColor);
		viewMap.BackgroundImageFileName = BackgroundImage;
		viewMap.BackgroundTopColor.CopyValuesFrom(topColor);
		viewMap.BackgroundHighColor.CopyValuesFrom(highColor);
		viewMap.BackgroundLowColor.CopyValuesFrom(lowColor);
		viewMap.BackgroundBottomColor.CopyValuesFrom(bottomColor);
	}

	public void RetrieveFromPreview(ViewMap3D viewMap)
	{
		DisplayMode = viewMap.DisplayMode;
		BackgroundMode = viewMap.BackgroundMode;
		// Writes straight into the fields through out parameters, bypassing the property setters;
		// only the image path is validated.
		viewMap.BackgroundColor.CopyValuesTo(out backgroundColor);
		BackgroundImage = viewMap.BackgroundImageFileName;
		viewMap.BackgroundTopColor.CopyValuesTo(out topColor);
		viewMap.BackgroundHighColor.CopyValuesTo(out highColor);
		viewMap.BackgroundLowColor.CopyValuesTo(out lowColor);
		viewMap.BackgroundBottomColor.CopyValuesTo(out bottomColor);
	}

	/// <summary>
	/// Resolution order: if a Models category is registered, a relative path is resolved against
	/// its default paths; otherwise the Image register's default paths are used; an absolute path,
	/// or a relative one with neither registered, is returned unchanged.
	/// </summary>
	internal static string GetAbsoluteFilePath(string file)
	{
		IFileTypeCategory modelCategory = IOManager.IOCategories[FileTypeCategoryType.Models];
		string result;
		if (modelCategory != null)
		{
			result = (PathListItem.IsRelativePath(file)
				? modelCategory.DefaultPaths.GetAbsolutePath(file)
				: file);
		}
		else
		{
			IORegister register = IOManager.IORegistry[CyFileType.Image];
			result = (register != null && PathListItem.IsRelativePath(file)
				? register.DefaultPaths.GetAbsolutePath(file)
				: file);
		}
		return result;
	}

	/// <summary>
	/// The inverse of GetAbsoluteFilePath: with a Models category, an absolute path is turned into
	/// one relative to its default paths and a relative path is kept. The result can be null, for
	/// example when no Models category and no Image register exist and the path is absolute.
	/// </summary>
	internal static string ReturnFilePath(string file)
	{
		string result = null;
		IFileTypeCategory modelCategory = IOManager.IOCategories[FileTypeCategoryType.Models];
		if (modelCategory != null)
		{
			result = (PathListItem.IsRelativePath(file)
				? file
				: modelCategory.DefaultPaths.GetRelativePath(file));
		}
		else
		{
			if (PathListItem.IsRelativePath(file))
			{
				return file;
			}
			IORegister register = IOManager.IORegistry[CyFileType.Image];
			if (register != null)
			{
				result = register.DefaultPaths.GetAbsolutePath(file);
			}
		}
		return result;
	}

	public override void CopyValuesTo(CyDialogData destination)
	{
		if (destination == null)
		{
			throw new BaseArgumentNullException("destination");
		}
		// Copying onto itself is a no-op, and a destination that is not a ViewSettings is ignored
		// without error.
		if (destination == this)
		{
			return;
		}
		ViewSettings viewSettings = destination as ViewSettings;
		if (viewSettings != null)
		{
			CopyValuesTo(viewSettings);
		}
	}

	public bool AddDialogPages(CyDialogPageArgs args)
	{
		if (args == null)
		{
			return false;
		}
		// The page receives this instance as its data, so edits made on the page are written back
		// into this object.
		ViewSettingsPage viewSettingsPage = new ViewSettingsPage();
		viewSettingsPage.SetDataReference(this);
		viewSettingsPage.ListImage = (Image)ResourceHelper.LoadBitmap("Images.Dialog.view32.gif");
		viewSettingsPage.TreeImage = null;
		// Nests the page under the given parent node when there is one; otherwise it is added at
		// the top level of the container.
		if (args.ParentPageNode != null)
		{
			args.ParentPageNode.PageNodes.Add(viewSettingsPage);
		}
		else
		{
			args.PageContainer.PageNodes.Add(viewSettingsPage);
		}
		return true;
	}

	public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
	{
		// Returns false only when there is no config category; otherwise returns true even if
		// every option is missing and all values fall back.
		CyConfigCategory configCategory = eventArgs.ConfigCategory;
		if (configCategory == null)
		{
			return false;
		}
		CyConfigOption cyConfigOption = configCategory.Options["cyCore_Settings_ViewSettings_DisplayMode"];
		// Each option falls back to the constructor default when it is absent or has a null value.
		// For example, a missing DisplayMode entry gives GouraudTextured.
		displayMode = (DisplayMode)((cyConfigOption != null && cyConfigOption.Value != null) ? ((DisplayMode)cyConfigOption.Value) : DisplayMode.GouraudTextured);
		cyConfigOption = configCategory.Options["cyCore_Settings_ViewSettings_BackgroundMode"];
		backgroundMode = (BackgroundMode)((cyConfigOption != null && cyConfigOption.Value != null) ? ((BackgroundMode)cyConfigOption.Value) : BackgroundMode.GradientColors);
		cyConfigOption = configCategory.Options["cyCore_Settings_ViewSettings_BackgroundColor"];
		backgroundColor = ((cyConfigOption != null && cyConfigOption.Value != null) ? ((Color)cyConfigOption.Value) : Color.LightSteelBlue);
		cyConfigOption = configCategory.Options["cyCore_Settings_ViewSettings_BackgroundImage"];
		// Assigned to the field directly, so a stored path is not checked for existence here,
		// unlike values set through the BackgroundImage property.
		backgroundImage = ((cyConfigOption != null && cyConfigOption.Value != null) ? ((string)cyConfigOption.Value) : string.Empty);
		// The four gradient colors use a different key prefix from the other options;
		// WriteDefaults must use the same keys for values to round-trip.
		cyConfigOption = configCategory.Options["cyBase_Settings_ViewSettings_TopColor"];
		topColor = ((cyConfigOption != null && cyConfigOption.Value != null) ? ((Color)cyConfigOption.Value) : Color.Blue);
		cyConfigOption = configCategory.Options["cyBase_Settings_ViewSettings_HighColor"];
		highColor = ((cyConfigOption != null && cyConfigOption.Value != null) ? ((Color)cyConfigOption.Value) : Color.Azure);
		cyConfigOption = configCategory.Options["cyBase_Settings_ViewSettings_LowColor"];
		lowColor = ((cyConfigOption != null && cyConfigOption.Value != null) ? ((Color)cyConfigOption.Value) : Color.LightGreen);
		cyConfigOption = configCategory.Options["cyBase_Settings_ViewSettings_BottomColor"];
		bottomColor = ((cyConfigOption != null && cyConfigOption.Value != null) ? ((Color)cyConfigOption.Value) : Color.Green);
		return true;
	}

	public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
	{
		CyConfigCategory configCategory = eventArgs.ConfigCategory;
		if (configCategory == null)
		{
			return false;
		}
		// createIfNotFound adds missing options, so a first save creates every key that
		// ReadDefaults looks up.
		CyConfigOption cyConfigOption = configCategory.Options["cyCore_Settings_ViewSettings_DisplayMode", createIfNotFound: true];
		if (cyConfigOption != null)
		{
			cyConfigOption.Value = displayMode;
		}
		cyConfigOption = configCategory.Options["cyCore_Settings_ViewSettings_BackgroundMode", createIfNotFound: true];
		if (cyConfigOption != null)
		{
			cyConfigOption.Value = backgroundMode;
		}
		cyConfigOption = configCategory.Options["cyCore_Settings_ViewSettings_BackgroundColor", createIfNotFound: true];
		if (cyConfigOption != null)
		{
			cyConfigOption.Value = backgroundColor;
		}
		cyConfigOption = configCategory.Options["cyCore_Settings_ViewSettings_BackgroundImage", createIfNotFound: true];
		if (cyConfigOption != null)
		{
			cyConfigOption.Value = backgroundImage;
		}
		cyConfigOption = configCategory.Options["cyBase_Settings_ViewSettings_TopColor", createIfNotFound: true];
		if (cyConfigOption != null)
		{
			cyConfigOption.Value = topColor;
		}
		cyConfigOption = configCategory.Options["cyBase_Settings_ViewSettings_HighColor", createIfNotFound: true];
		if (cyConfigOption != null)
		{
			cyConfigOption.Value = highColor;
		}
		cyConfigOption = configCategory.Options["cyBase_Settings_ViewSettings_LowColor", createIfNotFound: true];
		if (cyConfigOption != null)
		{
			cyConfigOption.Value = lowColor;
		}
		cyConfigOption = configCategory.Options["cyBase_Settings_ViewSettings_BottomColor", createIfNotFound: true];
		if (cyConfigOption != null)
		{
			cyConfigOption.Value = bottomColor;
		}
		// The result reports whether the configuration persisted; the option values are already
		// set even if this returns false.
		return configCategory.Configuration.PersistChanges();
	}

	public override object Clone()
	{
		// Clones through the copy constructor, so the copy gets the same raw field values.
		return new ViewSettings(this);
	}

	/// <summary>
	/// Key names here pair one-to-one with the serialization constructor.
	/// </summary>
	public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
	{
		base.GetObjectData(info, context);
		info.AddValue("DisplayMode", displayMode);
		info.AddValue("BackgroundMode", backgroundMode);
		info.AddValue("BackgroundColor", backgroundColor);
		info.AddValue("BackgroundImage", backgroundImage);
		info.AddValue("TopColor", topColor);
		info.AddValue("HighColor", highColor);
		info.AddValue("LowColor", lowColor);
		info.AddValue("BottomColor", bottomColor);
	}

	/// <summary>
	/// Plain field copy; the image path is copied in its stored form with no validation or
	/// resolution.
	/// </summary>
	private void CopyValuesTo(ViewSettings destination)
	{
		destination.displayMode = displayMode;
		destination.backgroundMode = backgroundMode;
		destination.backgroundColor = backgroundColor;
		destination.backgroundImage = backgroundImage;
		destination.topColor = topColor;
		destination.highColor = highColor;
		destination.lowColor = lowColor;
		destination.bottomColor = bottomColor;
	}
}

public class ViewSettingsPage : CyUserDialogPage
{
	private DisplayModeComboBox displayModeComboBox;

	private Label displayModeLabel;

	private GroupBox backgroundGroupBox;

	private UltraOptionSet backgroundStyleOptionSet;

	private PathLabel backgroundImageLabel;

	private Label backgroundImageLabelLabel;

	private Label backgroundColorLabelLabel;

	private Label topCornersLabelLabel;

	private Label cornersLabelLabel;

	private Label topLeftLabelLabel;

	private Label topRightLabelLabel;

	private Label bottomLeftLabelLabel;

	private Label bottomRightLabelLabel;

	private ColorSelector backgroundColorColorSelector;

	private ColorSelector topLeftColorColorSelector;

	private ColorSelector topRightColorColorSelector;

	private ColorSelector bottomLeftColorColorSelector;

	private ColorSelector bottomRightColorColorSelector;

	private System.ComponentModel.IContainer components;

	public ViewSettingsPage()
	{
		InitializeComponent();
	}

	protected override void Dispose(bool disposing)
	{
		if (disposing && components != null)
		{
			components.Dispose();
		}
		base.Dispose(disposing);
	}

	/// <summary>
	/// Browses for a new background image. The dialog starts at the current image, or at the Models
	/// default folder when no image is set. Only the label text changes here; the settings are
	/// updated later when UpdateDialogData(true) reads the label.
	/// </summary>
	private void backgroundImageLabel_Click(object sender, System.EventArgs e)
	{
		if (!(base.Data is ViewSettings viewSettings))
		{
			return;
		}
		CyOpenFileDialog cyOpenFileDialog = new CyOpenFileDialog(CyFileType.Image, IOManager.IORegistry[CyFileType.Image].Loaders);
		IFileTypeCategory modelCategory = IOManager.IOCategories[FileTypeCategoryType.Models];
		if (viewSettings.BackgroundImage != null && viewSettings.BackgroundImage.Length > 0)
		{
			cyOpenFileDialog.InitialFile = viewSettings.BackgroundImage;
		}
		else if (modelCategory != null)
		{
			cyOpenFileDialog.InitialFolder = new FileSystemFolder(modelCategory.DefaultPaths.GetDefaultPath());
		}
		cyOpenFileDialog.FileTypeCategory = modelCategory;
		if (cyOpenFileDialog.ShowDialog(this) == DialogResult.OK)
		{
			string text = null;
			if (modelCategory != null)
			{
				// Stores the choice relative to the Models default paths when possible; if there
				// is no category or the conversion gives null, the absolute chosen file is shown.
				text = modelCategory.DefaultPaths.GetRelativePath(cyOpenFileDialog.ChosenFile);
			}
			backgroundImageLabel.Text = text ?? cyOpenFileDialog.ChosenFile;
			// Flags the page as changed so the new path is picked up as an edit.
			OnDialogPageChanged(this, null);
		}
	}

	/// <summary>
	/// updateDialogData false copies the settings into the controls, and true copies the controls
	/// into the settings.
	/// </summary>
	protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
	{
		// The flag makes any nested call that arrives while the controls are being filled return
		// NoOperation instead of re-entering.
		if (updatingDialogData)
		{
			return UpdateDialogDataResult.NoOperation;
		}
		updatingDialogData = true;
		if (!(base.Data is ViewSettings viewSettings))
		{
			// The flag must be cleared on this early exit, or every later call would return
			// NoOperation.
			updatingDialogData = false;
			return UpdateDialogDataResult.DataInvalid;
		}
		UpdateDialogDataResult result;
		if (!updateDialogData)
		{
			displayModeComboBox.SelectedMode = viewSettings.DisplayMode;
			// Relies on the option set's DataValues 0 to 5 matching the BackgroundMode underlying
			// values; the write direction casts back the same way.
			backgroundStyleOptionSet.Value = (int)viewSettings.BackgroundMode;
			backgroundColorColorSelector.Color = viewSettings.BackgroundColor;
			// The getter returns an absolute path, which is converted back to its relative form
			// for display; the setter resolves it again when the page is written back.
			backgroundImageLabel.Text = ViewSettings.ReturnFilePath(viewSettings.BackgroundImage);
			topLeftColorColorSelector.Color = viewSettings.TopColor;
			topRightColorColorSelector.Color = viewSettings.HighColor;
			bottomLeftColorColorSelector.Color = viewSettings.LowColor;
			bottomRightColorColorSelector.Color = viewSettings.BottomColor;
			result = UpdateDialogDataResult.DialogUpdated;
		}
		else
		{
			viewSettings.DisplayMode = displayModeComboBox.SelectedMode;
			viewSettings.BackgroundMode = (BackgroundMode)backgroundStyleOptionSet.Value;
			viewSettings.BackgroundColor = backgroundColorColorSelector.Color;
			// A label path to a missing file is ignored by the setter, so the previous image path
			// stays.
			viewSettings.BackgroundImage = backgroundImageLabel.Text;
			viewSettings.TopColor = topLeftColorColorSelector.Color;
			viewSettings.HighColor = topRightColorColorSelector.Color;
			viewSettings.LowColor = bottomLeftColorColorSelector.Color;
			viewSettings.BottomColor = bottomRightColorColorSelector.Color;
			result = UpdateDialogDataResult.DataValidated;
		}
		// Runs in both directions so that only the controls for the selected background mode are
		// enabled.
		UpdateBackgroundControls();
		updatingDialogData = false;
		return result;
	}

	/// <summary>
	/// Disables every background control, then re-enables only the group that the selected mode
	/// uses. A value outside the listed modes, for example an empty selection, leaves all of them
	/// disabled.
	/// </summary>
	private void UpdateBackgroundControls()
	{
		backgroundColorColorSelector.Enabled = false;
		backgroundColorLabelLabel.Enabled = false;
		backgroundImageLabel.Enabled = false;
		backgroundImageLabelLabel.Enabled = false;
		topLeftColorColorSelector.Enabled = false;
		topLeftLabelLabel.Enabled = false;
		topCornersLabelLabel.Enabled = false;
		topRightColorColorSelector.Enabled = false;
		topRightLabelLabel.Enabled = false;
		cornersLabelLabel.Enabled = false;
		bottomLeftLabelLabel.Enabled = false;
		bottomLeftColorColorSelector.Enabled = false;
		bottomRightLabelLabel.Enabled = false;
		bottomRightColorColorSelector.Enabled = false;
		switch ((BackgroundMode)backgroundStyleOptionSet.Value)
		{
		default:
			return;
		case BackgroundMode.SingleColor:
			backgroundColorLabelLabel.Enabled = true;
			backgroundColorColorSelector.Enabled = true;
			return;
		case BackgroundMode.ImageCenter:
		case BackgroundMode.ImageTile:
		case BackgroundMode.ImageStretch:
		case BackgroundMode.ImageFit:
			backgroundImageLabelLabel.Enabled = true;
			backgroundImageLabel.Enabled = true;
			return;
		case BackgroundMode.GradientColors:
			topLeftLabelLabel.Enabled = true;
			topCornersLabelLabel.Enabled = true;
			topLeftColorColorSelector.Enabled = true;
			topRightLabelLabel.Enabled = true;
			topRightColorColorSelector.Enabled = true;
			cornersLabelLabel.Enabled = true;
			bottomLeftLabelLabel.Enabled = true;
			bottomLeftColorColorSelector.Enabled = true;
			bottomRightLabelLabel.Enabled = true;
			bottomRightColorColorSelector.Enabled = true;
			return;
		}
	}

	/// <summary>
	/// Builds the controls and wires the combo box, option set, color selectors and image label to
	/// raise page-changed events. The combo items carry DisplayMode values in Tag, and the option
	/// items carry DataValues 0 to 5. The White starting colors are replaced when
	/// UpdateDialogData(false) runs.
	/// </summary>
	private void InitializeComponent()
	{
		System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewSettingsPage));
		Brivelin.CyGUI.Controls.ImageComboBoxItem imageComboBoxItem = new Brivelin.CyGUI.Controls.ImageComboBoxItem();
		Brivelin.CyGUI.Controls.ImageComboBoxItem imageComboBoxItem2 = new Brivelin.CyGUI.Controls.ImageComboBoxItem();
		Brivelin.CyGUI.Controls.ImageComboBoxItem imageComboBoxItem3 = new Brivelin.CyGUI.Controls.ImageComboBoxItem();
		Brivelin.CyGUI.Controls.ImageComboBoxItem imageComboBoxItem4 = new Brivelin.CyGUI.Controls.ImageComboBoxItem();
		Brivelin.CyGUI.Controls.ImageComboBoxItem imageComboBoxItem5 = new Brivelin.CyGUI.Controls.ImageComboBoxItem();
		Infragistics.Win.ValueListItem valueListItem = new Infragistics.Win.ValueListItem();
		Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
		Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
		Infragistics.Win.ValueListItem valueListItem4 = new Infragistics.Win.ValueListItem();
		Infragistics.Win.ValueListItem valueListItem5 = new Infragistics.Win.ValueListItem();
		Infragistics.Win.ValueListItem valueListItem6 = new Infragistics.Win.ValueListItem();
		displayModeComboBox = new DisplayModeComboBox();
		displayModeLabel = new System.Windows.Forms.Label();
		backgroundGroupBox = new System.Windows.Forms.GroupBox();
		bottomRightColorColorSelector = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
		bottomLeftColorColorSelector = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
		topRightColorColorSelector = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
		topLeftColorColorSelector = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
		backgroundColorColorSelector = new Brivelin.CyGUI.Controls.ColorSelection.ColorSelector();
		bottomRightLabelLabel = new System.Windows.Forms.Label();
		bottomLeftLabelLabel = new System.Windows.Forms.Label();
		cornersLabelLabel = new System.Windows.Forms.Label();
		topRightLabelLabel = new System.Windows.Forms.Label();
		topLeftLabelLabel = new System.Windows.Forms.Label();
		topCornersLabelLabel = new System.Windows.Forms.Label();
		backgroundColorLabelLabel = new System.Windows.Forms.Label();
		backgroundImageLabel = new Brivelin.CyGUI.Controls.PathLabel();
		backgroundImageLabelLabel = new System.Windows.Forms.Label();
		backgroundStyleOptionSet = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
		((System.ComponentModel.ISupportInitialize)displayModeComboBox).BeginInit();
		backgroundGroupBox.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)backgroundStyleOptionSet).BeginInit();
		((System.ComponentModel.ISupportInitialize)this).BeginInit();
		SuspendLayout();
		displayModeComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
		displayModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		resources.ApplyResources(displayModeComboBox, "displayModeComboBox");
		imageComboBoxItem.Image = (System.Drawing.Image)resources.GetObject("resource.Image");
		imageComboBoxItem.Tag = Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured;
		imageComboBoxItem.Text = "Shaded";
		imageComboBoxItem2.Image = (System.Drawing.Image)resources.GetObject("resource.Image1");
		imageComboBoxItem2.Tag = Brivelin.MeltaBex.Public.DisplayMode.HiddenLine;
		imageComboBoxItem2.Text = "Hidden Line";
		imageComboBoxItem3.Image = (System.Drawing.Image)resources.GetObject("resource.Image2");
		imageComboBoxItem3.Tag = Brivelin.MeltaBex.Public.DisplayMode.Wire;
		imageComboBoxItem3.Text = "Wireframe";
		imageComboBoxItem4.Image = (System.Drawing.Image)resources.GetObject("resource.Image3");
		imageComboBoxItem4.Tag = Brivelin.MeltaBex.Public.DisplayMode.Points;
		imageComboBoxItem4.Text = "Verticies Only";
		imageComboBoxItem5.Image = (System.Drawing.Image)resources.GetObject("resource.Image4");
		imageComboBoxItem5.Tag = Brivelin.MeltaBex.Public.DisplayMode.Construction;
		imageComboBoxItem5.Text = "Construction";
		displayModeComboBox.Items.AddRange(new object[]
		{
			imageComboBoxItem,
			imageComboBoxItem2,
			imageComboBoxItem3,
			imageComboBoxItem4,
			imageComboBoxItem5
		});
		displayModeComboBox.Name = "displayModeComboBox";
		displayModeComboBox.SelectedIndexChanged += new System.EventHandler(OnDialogPageChanged);
		displayModeComboBox.SelectedMode = Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured;
		resources.ApplyResources(displayModeLabel, "displayModeLabel");
		displayModeLabel.Name = "displayModeLabel";
		backgroundGroupBox.Controls.Add(bottomRightColorColorSelector);
		backgroundGroupBox.Controls.Add(bottomLeftColorColorSelector);
		backgroundGroupBox.Controls.Add(topRightColorColorSelector);
		backgroundGroupBox.Controls.Add(topLeftColorColorSelector);
		backgroundGroupBox.Controls.Add(backgroundColorColorSelector);
		backgroundGroupBox.Controls.Add(bottomRightLabelLabel);
		backgroundGroupBox.Controls.Add(bottomLeftLabelLabel);
		backgroundGroupBox.Controls.Add(cornersLabelLabel);
		backgroundGroupBox.Controls.Add(topRightLabelLabel);
		backgroundGroupBox.Controls.Add(topLeftLabelLabel);
		backgroundGroupBox.Controls.Add(topCornersLabelLabel);
		backgroundGroupBox.Controls.Add(backgroundColorLabelLabel);
		backgroundGroupBox.Controls.Add(backgroundImageLabel);
		backgroundGroupBox.Controls.Add(backgroundImageLabelLabel);
		backgroundGroupBox.Controls.Add(backgroundStyleOptionSet);
		resources.ApplyResources(backgroundGroupBox, "backgroundGroupBox");
		backgroundGroupBox.Name = "backgroundGroupBox";
		bottomRightColorColorSelector.Color = System.Drawing.Color.White;
		resources.ApplyResources(bottomRightColorColorSelector, "bottomRightColorColorSelector");
		bottomRightColorColorSelector.Name = "bottomRightColorColorSelector";
		bottomRightColorColorSelector.ColorChanged += new System.EventHandler(OnDialogPageChanged);
		bottomLeftColorColorSelector.Color = System.Drawing.Color.White;
		resources.ApplyResources(bottomLeftColorColorSelector, "bottomLeftColorColorSelector");
		bottomLeftColorColorSelector.Name = "bottomLeftColorColorSelector";
		bottomLeftColorColorSelector.ColorChanged += new System.EventHandler(OnDialogPageChanged);
		topRightColorColorSelector.Color = System.Drawing.Color.White;
		resources.ApplyResources(topRightColorColorSelector, "topRightColorColorSelector");
		topRightColorColorSelector.Name = "topRightColorColorSelector";
		topRightColorColorSelector.ColorChanged += new System.EventHandler(OnDialogPageChanged);
		topLeftColorColorSelector.Color = System.Drawing.Color.White;
		resources.ApplyResources(topLeftColorColorSelector, "topLeftColorColorSelector");
		topLeftColorColorSelector.Name = "topLeftColorColorSelector";
		topLeftColorColorSelector.ColorChanged += new System.EventHandler(OnDialogPageChanged);
		backgroundColorColorSelector.Color = System.Drawing.Color.White;
		resources.ApplyResources(backgroundColorColorSelector, "backgroundColorColorSelector");
		backgroundColorColorSelector.Name = "backgroundColorColorSelector";
		backgroundColorColorSelector.ColorChanged += new System.EventHandler(OnDialogPageChanged);
		resources.ApplyResources(bottomRightLabelLabel, "bottomRightLabelLabel");
		bottomRightLabelLabel.Name = "bottomRightLabelLabel";
		resources.ApplyResources(bottomLeftLabelLabel, "bottomLeftLabelLabel");
		bottomLeftLabelLabel.Name = "bottomLeftLabelLabel";
		resources.ApplyResources(cornersLabelLabel, "cornersLabelLabel");
		cornersLabelLabel.Name = "cornersLabelLabel";
		resources.ApplyResources(topRightLabelLabel, "topRightLabelLabel");
		topRightLabelLabel.Name = "topRightLabelLabel";
		resources.ApplyResources(topLeftLabelLabel, "topLeftLabelLabel");
		topLeftLabelLabel.Name = "topLeftLabelLabel";
		resources.ApplyResources(topCornersLabelLabel, "topCornersLabelLabel");
		topCornersLabelLabel.Name = "topCornersLabelLabel";
		resources.ApplyResources(backgroundColorLabelLabel, "backgroundColorLabelLabel");
		backgroundColorLabelLabel.Name = "backgroundColorLabelLabel";
		backgroundImageLabel.BackColor = System.Drawing.SystemColors.Window;
		backgroundImageLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
		backgroundImageLabel.Cursor = System.Windows.Forms.Cursors.Hand;
		resources.ApplyResources(backgroundImageLabel, "backgroundImageLabel");
		backgroundImageLabel.Name = "backgroundImageLabel";
		backgroundImageLabel.Click += new System.EventHandler(backgroundImageLabel_Click);
		resources.ApplyResources(backgroundImageLabelLabel, "backgroundImageLabelLabel");
		backgroundImageLabelLabel.Name = "backgroundImageLabelLabel";
		backgroundStyleOptionSet.BackColor = System.Drawing.Color.Transparent;
		backgroundStyleOptionSet.BackColorInternal = System.Drawing.Color.Transparent;
		backgroundStyleOptionSet.BorderStyle = UIElementBorderStyle.None;
		valueListItem.DataValue = 0;
		resources.ApplyResources(valueListItem, "valueListItem1");
		valueListItem2.DataValue = 1;
		resources.ApplyResources(valueListItem2, "valueListItem2");
		valueListItem3.DataValue = 2;
		resources.ApplyResources(valueListItem3, "valueListItem3");
		valueListItem4.DataValue = 3;
		resources.ApplyResources(valueListItem4, "valueListItem4");
		valueListItem5.DataValue = 4;
		resources.ApplyResources(valueListItem5, "valueListItem5");
		valueListItem6.DataValue = 5;
		resources.ApplyResources(valueListItem6, "valueListItem6");
		backgroundStyleOptionSet.Items.AddRange(new Infragistics.Win.ValueListItem[] { valueListItem, valueListItem2, valueListItem3, valueListItem4, valueListItem5, valueListItem6 });
		backgroundStyleOptionSet.ItemSpacingVertical = 2;
		resources.ApplyResources(backgroundStyleOptionSet, "backgroundStyleOptionSet");
		backgroundStyleOptionSet.Name = "backgroundStyleOptionSet";
		backgroundStyleOptionSet.ValueChanged += new System.EventHandler(OnDialogPageChanged);
		base.Controls.Add(backgroundGroupBox);
		base.Controls.Add(displayModeLabel);
		base.Controls.Add(displayModeComboBox);
		base.Name = "ViewSettingsPage";
		resources.ApplyResources(this, "$this");
		((System.ComponentModel.ISupportInitialize)displayModeComboBox).EndInit();
		backgroundGroupBox.ResumeLayout(false);
		backgroundGroupBox.PerformLayout();
		((System.ComponentModel.ISupportInitialize)backgroundStyleOptionSet).EndInit();
		((System.ComponentModel.ISupportInitialize)this).EndInit();
		ResumeLayout(false);
	}
}
