/*
 * Hosts the editing of one CyDialogData object in a dialog and ties that object's lifecycle,
 * change tracking and optional buttons together. The ShowDialog overloads either clone a passed
 * data object or take an element from an ICyDialogObject's data list. They then call OnInitDialog,
 * subscribe to the data's UpdateDialog and UpdateDialogUI events for the modal run, unsubscribe,
 * copy or apply the result on OK, and drop the data reference. Control edits flow from
 * DialogChanging, which marks Changing, through DialogMayChanged, which commits a pending change,
 * to DialogChanged, which calls UpdateDialogData(true). Each optional button works only when the
 * data, or for options the dialog itself, implements the matching provider interface.
 */
namespace Brivelin.CyGUI.Base
{
	using System;
	using System.ComponentModel;
	using System.Resources;
	using System.Windows.Forms;

	using Brivelin.CyMath;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Configuration;

	using Infragistics.Win;
	using Infragistics.Win.Misc;
	using Infragistics.Win.UltraWinToolbars;

	public class CyDialog : CyBaseDialog
	{
		private Container components = null;
		/// <summary>
		/// Data being edited: a clone in the CyDialogData overloads, the list element itself in the
		/// ICyDialogObject overloads. RemoveDialogHostObject nulls it after each modal run, so most
		/// handlers test it for null first.
		/// </summary>
		private CyDialogData m_dialogData = null;

		/// <summary>
		/// While true, the three change handlers return at once. Set it while writing data into
		/// controls to keep those control updates from being treated as edits.
		/// </summary>
		protected bool updatingDialogData = false;

		public CyDialog()
			: this(DialogCreateFlags.None)
		{
		}

		/// <summary>
		/// Subscribes this class's handlers to its own base events and to the inherited buttons; a
		/// button that is null is simply not wired.
		/// </summary>
		public CyDialog(DialogCreateFlags createFlags)
			: base(createFlags)
		{
			InitializeComponent();

			this.InitDialog += new CyInitDialogEventHandler(OnInitDialog);
			this.FinishingDialog += new CyFinishDialogEventHandler(OnFinishingDialog);
			this.FinishedDialog += new CyFinishDialogEventHandler(OnFinishedDialog);

			this.DialogChanging += new EventHandler(OnDialogChanging);
			this.DialogChanged += new EventHandler(OnDialogChanged);
			this.DialogMayChanged += new EventHandler(OnDialogMayChanged);

			if (btnApply != null)
				btnApply.Click += new EventHandler(bntApply_Click);

			if (btnDefault != null)
				btnDefault.Click += new EventHandler(btnDefault_Click);

			if (btnOptions != null)
				btnOptions.Click += new EventHandler(btnOptions_Click);

			if (btnPreview3D != null)
				btnPreview3D.Click += new EventHandler(btnPreview3D_Click);

			if (btnPresetNew != null)
				btnPresetNew.Click += new EventHandler(btnPresetNew_Click);

			if (btnPresetOpen != null)
				btnPresetOpen.Click += new EventHandler(btnPresetOpen_Click);

			if (btnPresetSave != null)
				btnPresetSave.Click += new EventHandler(btnPresetSave_Click);
		}

		/// <summary>
		/// Removing with a new delegate works because delegates compare equal by target and method,
		/// so this undoes the constructor's subscriptions one for one.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
					components.Dispose();

				this.InitDialog -= new CyInitDialogEventHandler(OnInitDialog);
				this.FinishingDialog -= new CyFinishDialogEventHandler(OnFinishingDialog);
				this.FinishedDialog -= new CyFinishDialogEventHandler(OnFinishedDialog);

				this.DialogChanging -= new EventHandler(OnDialogChanging);
				this.DialogChanged -= new EventHandler(OnDialogChanged);
				this.DialogMayChanged -= new EventHandler(OnDialogMayChanged);

				if (btnApply != null)
					btnApply.Click -= new EventHandler(bntApply_Click);

				if (btnDefault != null)
					btnDefault.Click -= new EventHandler(btnDefault_Click);

				if (btnOptions != null)
					btnOptions.Click -= new EventHandler(btnOptions_Click);

				if (btnPreview3D != null)
					btnPreview3D.Click -= new EventHandler(btnPreview3D_Click);

				if (btnPresetNew != null)
					btnPresetNew.Click -= new EventHandler(btnPresetNew_Click);

				if (btnPresetOpen != null)
					btnPresetOpen.Click -= new EventHandler(btnPresetOpen_Click);

				if (btnPresetSave != null)
					btnPresetSave.Click -= new EventHandler(btnPresetSave_Click);
			}

			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			ResourceManager resources = new ResourceManager(typeof(CyDialog));
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
			this.AutoScroll = ((System.Boolean)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
			this.Enabled = ((System.Boolean)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
			this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
			this.Name = "CyDialog";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
			this.Text = resources.GetString("$this.Text");
		}

		public CyDialogData Data
		{
			get { return m_dialogData; }
		}

		#region Events

		[Description("Should be fired when a dialog's control-value is changing.")]
		[Category("CyDialog")]
		public event EventHandler DialogChanging;

		[Description("Should be fired when a dialog's control-value has changed.")]
		[Category("CyDialog")]
		public event EventHandler DialogChanged;

		[Description("Should be fired when a dialog's control-value may have changed.")]
		[Category("CyDialog")]
		public event EventHandler DialogMayChanged;

		protected virtual void OnInitDialog(Object sender, CyInitDialogEventArgs e)
		{
			// Fills the controls from the data; the result is not used here.
			UpdateDialogDataResult result = UpdateDialogData(false);
		}

		protected virtual void OnFinishingDialog(Object sender, CyFinishDialogEventArgs e)
		{
			// Only an OK close is checked; Cancel and other results close without validation.
			if (e.Result != DialogResult.OK)
				return;

			// mark data modified
			OnDialogMayChanged(sender, new CyDialogChangeEventArgs(DialogChangeReason.FinishingDialog, e));

			// cancel if data was not validated
			if (m_dialogData != null)
			{
				// A pending edit was committed just above, and UpdateDialogData may have cleared
				// Validated in OnDialogChanged; setting Cancel keeps the dialog open.
				if (!m_dialogData.Validated)
					e.Cancel = true;
			}
		}

		protected virtual void OnFinishedDialog(Object sender, CyFinishDialogEventArgs e)
		{
		}

		/// <summary>
		/// Only marks the data; no values are read from the controls until DialogMayChanged or
		/// DialogChanged runs.
		/// </summary>
		protected void OnDialogChanging(Object sender, EventArgs e)
		{
			if (m_dialogData == null || updatingDialogData)
				return;

			// set changing flag
			m_dialogData.Changing = true;
		}

		protected virtual void OnDialogChanged(Object sender, EventArgs e)
		{
			if (m_dialogData == null || updatingDialogData)
				return;

			// Reads the controls back into the data; NoOperation, the default result, and any
			// other result take no branch.
			UpdateDialogDataResult result = UpdateDialogData(true);
			switch (result)
			{
				case UpdateDialogDataResult.DataValidated:
					{
						m_dialogData.InvokeEvent(DialogDataEventType.UpdateDialog, null, e);
						break;
					}
				case UpdateDialogDataResult.DataInvalid:
					{
						// OnFinishingDialog reads this flag and refuses an OK close.
						m_dialogData.Validated = false;
						break;
					}
			}
		}

		/// <summary>
		/// Commits only a pending edit: after DialogChanging, one DialogMayChanged runs
		/// OnDialogChanged once and clears Changing, so a second DialogMayChanged does nothing.
		/// Changing is cleared only after the update, so it stays true while OnDialogChanged runs.
		/// </summary>
		protected void OnDialogMayChanged(Object sender, EventArgs e)
		{
			if (m_dialogData == null || updatingDialogData)
				return;

			if (m_dialogData.Changing)
			{
				this.OnDialogChanged(sender, e);
				m_dialogData.Changing = false;
			}
		}

		#endregion Events

		#region Event-Handler

		protected override void CyBaseDialog_Load(Object sender, EventArgs e)
		{
			base.CyBaseDialog_Load(sender, e);

			// A modeless Show does not go through the ShowDialog overloads, so the same setup runs
			// here; a customized title overrides the data's title.
			if (!this.Modal)
			{
				if (m_dialogData != null)
					this.Text = m_dialogData.DialogTitle;
				if (CustomizedDialogTitle != null)
					this.Text = CustomizedDialogTitle;
				initDialogEventArgs = new CyInitDialogEventArgs(m_dialogData);
				this.OnInitDialog(initDialogEventArgs);
				finishDialogEventArgs = new CyFinishDialogEventArgs(m_dialogData, DialogResult.Cancel);

				if (m_dialogData != null)
				{
					m_dialogData.UpdateDialog += new CyUpdateDialogEventHandler(OnUpdateDialog);
					m_dialogData.UpdateDialogUI += new CyUpdateDialogEventHandler(OnUpdateDialogUI);
				}
			}
		}

		protected override void CyBaseDialog_Closing(Object sender, System.ComponentModel.CancelEventArgs e)
		{
			base.CyBaseDialog_Closing(sender, e);

			if (!this.Modal)
			{
				// Handlers are removed only when the close goes ahead, so a cancelled close keeps
				// the dialog receiving data updates.
				if (e.Cancel == false)
				{
					if (m_dialogData != null)
					{
						m_dialogData.UpdateDialog -= new CyUpdateDialogEventHandler(OnUpdateDialog);
						m_dialogData.UpdateDialogUI -= new CyUpdateDialogEventHandler(OnUpdateDialogUI);
					}
				}
			}
		}

		private void bntApply_Click(Object sender, EventArgs e)
		{
			try
			{
				// Commits any pending edit before applying, so the host gets the current control
				// values; any exception is logged, not thrown.
				OnDialogMayChanged(sender, new CyDialogChangeEventArgs(DialogChangeReason.ApplyData, e));
				ApplyDialogData(true);
			}
			catch (Exception ex)
			{
				Logging.Log(this, "Error applying data to dialog: %s", ex.Message, LoggingType.Error);
			}
		}

		private void btnDefault_Click(Object sender, EventArgs e)
		{
			ICyDialogDefaultsProvider defaultsProvider = m_dialogData as ICyDialogDefaultsProvider;
			if (defaultsProvider != null)
			{
				try
				{
					// Persistence is suppressed while defaults are written, then in the finally
					// block re-enabled and, if anything changed, persisted once, even if writing
					// failed.
					GlobalConfig.UserConfig.SuppressPersistence = true;

					CyDialogDefaultsEventArgs defaultsArgs = new CyDialogDefaultsEventArgs();
					String defaultsCatName = m_dialogData.GetCategoryName(CyConfigCategoryType.DefaultDialogData);
					defaultsArgs.ConfigCategory = GlobalConfig.Categories[defaultsCatName, true];
					defaultsProvider.WriteDefaults(defaultsArgs);
					m_dialogData.OnWrittenDefaults(defaultsArgs);
				}
				finally
				{
					GlobalConfig.UserConfig.SuppressPersistence = false;
					if (GlobalConfig.UserConfig.HasUnpersistedChanges)
					{
						bool wasPersisted = GlobalConfig.UserConfig.PersistChanges();
					}
				}
			}
		}

		private void btnOptions_Click(Object sender, EventArgs e)
		{
			ICyDialogOptionsProvider optionsProvider = m_dialogData as ICyDialogOptionsProvider;
			// Falls back to the dialog itself as the options provider.
			if (optionsProvider == null)
				optionsProvider = this as ICyDialogOptionsProvider;
			if (optionsProvider != null)
			{
				// The window is created once and reused until its Closed event clears the field.
				if (optionsWindow == null)
				{
					optionsWindow = new OptionsToolWindow(this);
					optionsWindow.SlideDirection = CySlideDialog.SlideDirectionType.Right;
					optionsWindow.OptionChanged += new OptionsEventHandler(optionsWindow_OptionChanged);
					optionsWindow.Closed += new EventHandler(optionsWindow_Closed);
				}

				// The grid's object is set only when the window is not expanded.
				if (!optionsWindow.IsExpanded)
				{
					optionsWindow.PropertyGrid.SelectedObject = optionsProvider.Options;
				}
				optionsWindow.Slide();
			}
		}

		private void optionsWindow_Closed(Object sender, EventArgs e)
		{
			// Detaches and clears the window, so the next Options click builds a new one.
			optionsWindow.OptionChanged -= new OptionsEventHandler(optionsWindow_OptionChanged);
			optionsWindow.Closed -= new EventHandler(optionsWindow_Closed);
			optionsWindow = null;
		}

		private void btnPreview3D_Click(Object sender, EventArgs e)
		{
			ICyDialogPreviewProvider previewProvider = m_dialogData as ICyDialogPreviewProvider;
			if (previewProvider != null)
			{
				if (previewWindow == null)
				{
					previewWindow = new PreviewToolWindow(this);
					previewWindow.SlideDirection = CySlideDialog.SlideDirectionType.Right;
					previewWindow.Closed += new EventHandler(previewWindow_Closed);
				}

				if (!previewWindow.IsExpanded)
				{
					// The provider gets the preview control before CreatePreviewObject runs.
					previewProvider.Preview3D = previewWindow.PreviewControl;
					previewProvider.CreatePreviewObject();
					previewWindow.DesignTimePreview = previewProvider;
				}
				previewWindow.Slide();
			}
		}

		private void previewWindow_Closed(Object sender, EventArgs e)
		{
			previewWindow.Closed -= new EventHandler(previewWindow_Closed);
			previewWindow = null;
			ICyDialogPreviewProvider previewProvider = m_dialogData as ICyDialogPreviewProvider;
			if (previewProvider != null)
			{
				// Clears the provider's link to the closed window's control.
				previewProvider.Preview3D = null;
			}
		}

		private void btnPresetNew_Click(Object sender, EventArgs e)
		{
			ICyDialogPresetProvider presetProvider = m_dialogData as ICyDialogPresetProvider;
			if (presetProvider != null)
			{
				// The preset buttons act only when the data implements ICyDialogPresetProvider;
				// Open and Save ignore the returned success flag.
				presetProvider.InitPresetData();
			}
		}

		private void btnPresetOpen_Click(Object sender, EventArgs e)
		{
			ICyDialogPresetProvider presetProvider = m_dialogData as ICyDialogPresetProvider;
			if (presetProvider != null)
			{
				bool success = presetProvider.LoadPresetData();
			}
		}

		private void btnPresetSave_Click(Object sender, EventArgs e)
		{
			ICyDialogPresetProvider presetProvider = m_dialogData as ICyDialogPresetProvider;
			if (presetProvider != null)
			{
				bool success = presetProvider.SavePresetData();
			}
		}

		#endregion Event-Handler

		#region Utilities

		internal override void UpdateDialogSize()
		{
			EnlargeDialogHeight();
		}

		internal override void EnlargeDialogHeight()
		{
			// Enforces a height floor without shrinking: minimum 300 and height 250 gives 300,
			// height 400 stays 400.
			this.Height = Util.Max(minimumDialogHeight, this.Height);
		}

		internal override void ActivateInitialControl()
		{
			ActivateInitiallyFocusedControl(initiallyFocusedControl);
		}

		internal override void UpdateUIState(CyDialogUpdateEventArgs e)
		{
			// Hidden dialogs are not updated.
			if (!this.Visible)
				return;

			// Defaults and Options buttons are set even without data, so with null data both are
			// hidden unless the dialog itself provides options; Preview and preset buttons are
			// left unchanged when there is no data.
			bool hasDefaults = m_dialogData is ICyDialogDefaultsProvider;
			if (btnDefault != null)
				btnDefault.Visible = hasDefaults;

			bool hasOptions = (m_dialogData is ICyDialogOptionsProvider) || (this is ICyDialogOptionsProvider);
			if (btnOptions != null)
				btnOptions.Visible = hasOptions;

			bool hasPreview = (m_dialogData is ICyDialogPreviewProvider);
			if (btnPreview3D != null && m_dialogData != null)
				btnPreview3D.Visible = hasPreview;

			bool hasPreset = (m_dialogData is ICyDialogPresetProvider);
			if (btnPresetNew != null && m_dialogData != null)
				btnPresetNew.Visible = hasPreset;
			if (btnPresetOpen != null && m_dialogData != null)
				btnPresetOpen.Visible = hasPreset;
			if (btnPresetSave != null && m_dialogData != null)
				btnPresetSave.Visible = hasPreset;

			RelocateDynamicButtons();
		}

		internal override void UpdateDialogStatus()
		{
			if (btnApply != null)
				btnApply.Enabled = m_dialogData.Changed;
		}

		#endregion Utilities

		#region Dialog-Support

		/// <summary>
		/// Declared with new, so a call through a Form-typed reference reaches Form.ShowDialog and
		/// skips this setup.
		/// </summary>
		public new DialogResult ShowDialog()
		{
			return this.ShowDialog(null, (CyDialogData)null);
		}

		public new DialogResult ShowDialog(IWin32Window owner)
		{
			return this.ShowDialog(owner, (CyDialogData)null);
		}

		public DialogResult ShowDialog(CyDialogData dataObject)
		{
			return this.ShowDialog(null, dataObject);
		}

		/// <summary>
		/// The caller's object is cloned, so it is untouched on Cancel; on OK its values are
		/// overwritten from the clone and its update event fires. With null data the dialog runs on
		/// whatever m_dialogData holds, which is null after any earlier run.
		/// </summary>
		public DialogResult ShowDialog(IWin32Window owner, CyDialogData dataObject)
		{
			if (dataObject != null)
			{
				m_dialogData = (CyDialogData)dataObject.Clone();
			}

			if (m_dialogData != null)
				this.Text = m_dialogData.DialogTitle;
			if (CustomizedDialogTitle != null)
				this.Text = CustomizedDialogTitle;
			initDialogEventArgs = new CyInitDialogEventArgs(m_dialogData);
			this.OnInitDialog(initDialogEventArgs);
			finishDialogEventArgs = new CyFinishDialogEventArgs(m_dialogData, DialogResult.Cancel);

			if (m_dialogData != null)
			{
				m_dialogData.UpdateDialog += new CyUpdateDialogEventHandler(OnUpdateDialog);
				m_dialogData.UpdateDialogUI += new CyUpdateDialogEventHandler(OnUpdateDialogUI);
			}

			// Subscriptions last only for the modal run and are removed before results are copied
			// back.
			DialogResult result = base.ShowDialog(owner);

			if (m_dialogData != null)
			{
				m_dialogData.UpdateDialog -= new CyUpdateDialogEventHandler(OnUpdateDialog);
				m_dialogData.UpdateDialogUI -= new CyUpdateDialogEventHandler(OnUpdateDialogUI);
			}

			if (result == DialogResult.OK && dataObject != null)
			{
				dataObject.CopyValuesFrom(m_dialogData);
				dataObject.OnFireUpdateDialog();
			}

			this.RemoveDialogHostObject();
			return result;
		}

		public DialogResult ShowDialog(ICyDialogObject dialogObject)
		{
			return this.ShowDialog(null, dialogObject, 0);
		}

		public DialogResult ShowDialog(IWin32Window owner, ICyDialogObject dialogObject)
		{
			return this.ShowDialog(owner, dialogObject, 0);
		}

		/// <summary>
		/// Uses the list element without cloning; when dataIndex is not below the list count,
		/// m_dialogData keeps its prior value.
		/// </summary>
		public DialogResult ShowDialog(IWin32Window owner, ICyDialogObject dialogObject, int dataIndex)
		{
			System.Collections.IList dataList = null;
			if (dialogObject != null)
			{
				dataList = dialogObject.GetDataFromObject(true);
			}
			if (dataList != null)
			{
				if (dataList.Count > dataIndex)
				{
					m_dialogData = dataList[dataIndex] as CyDialogData;
					m_dialogData.DataIndex = dataIndex;
				}
			}

			if (m_dialogData != null)
				this.Text = m_dialogData.DialogTitle;
			if (CustomizedDialogTitle != null)
				this.Text = CustomizedDialogTitle;
			initDialogEventArgs = new CyInitDialogEventArgs(m_dialogData);
			this.OnInitDialog(initDialogEventArgs);
			finishDialogEventArgs = new CyFinishDialogEventArgs(m_dialogData, DialogResult.Cancel);

			if (m_dialogData != null)
			{
				m_dialogData.UpdateDialog += new CyUpdateDialogEventHandler(OnUpdateDialog);
				m_dialogData.UpdateDialogUI += new CyUpdateDialogEventHandler(OnUpdateDialogUI);
			}

			DialogResult result = base.ShowDialog(owner);

			if (m_dialogData != null)
			{
				m_dialogData.UpdateDialog -= new CyUpdateDialogEventHandler(OnUpdateDialog);
				m_dialogData.UpdateDialogUI -= new CyUpdateDialogEventHandler(OnUpdateDialogUI);
			}

			if (dialogObject != null && m_dialogData != null && result == DialogResult.OK)
			{
				// On OK the data is applied between InitializeUpdate and FinalizeUpdate, passing
				// back the suspension flag the first call returned.
				bool suspendPersistance = dialogObject.InitializeUpdate();
				bool success = dialogObject.ApplyDataToObject(m_dialogData, null);
				m_dialogData.OnFireUpdateDialog((object)dialogObject);
				dialogObject.FinalizeUpdate(suspendPersistance);
			}

			this.RemoveDialogHostObject();
			return result;
		}

		/// <summary>
		/// Lets go of the edited data once the dialog is closed, so the closed dialog holds no
		/// reference to the host object behind it.
		/// </summary>
		protected void RemoveDialogHostObject()
		{
			m_dialogData = null;
		}

		#endregion Dialog-Support

		#region DialogData-Support

		/// <summary>
		/// The host is the data's Parent; when it is not an ICyDialogObject nothing happens.
		/// Expects m_dialogData to be set.
		/// </summary>
		protected void ApplyDialogData(bool updateHost)
		{
			ICyDialogObject dialogHost = m_dialogData.Parent as ICyDialogObject;
			if (dialogHost != null)
			{
				// Without updateHost, InitializeUpdate and FinalizeUpdate are skipped and only the
				// apply runs.
				bool suspendPersistance = true;
				if (updateHost)
					suspendPersistance = dialogHost.InitializeUpdate();
				bool success = dialogHost.ApplyDataToObject(m_dialogData, null);
				if (success)
				{
					// Clearing both flags after a successful apply lets Apply be disabled by
					// UpdateDialogStatus.
					m_dialogData.Changing = false;
					m_dialogData.Changed = false;
					m_dialogData.OnFireUpdateDialog((object)dialogHost);
				}
				if (updateHost)
					dialogHost.FinalizeUpdate(suspendPersistance);
			}
		}

		/// <summary>
		/// Called with false on init and when the data raises UpdateDialog, and with true when a
		/// control edit is committed. The default does nothing and returns NoOperation.
		/// </summary>
		protected virtual UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			return UpdateDialogDataResult.NoOperation;
		}

		protected virtual void OnUpdateDialog(Object sender, CyUpdateDialogEventArgs e)
		{
			UpdateDialogData(false);
		}

		protected virtual void OnUpdateDialogUI(Object sender, CyUpdateDialogEventArgs e)
		{
			// A UI refresh only updates the Apply button's enabled state.
			UpdateDialogStatus();
		}

		#endregion DialogData-Support
	}
}
