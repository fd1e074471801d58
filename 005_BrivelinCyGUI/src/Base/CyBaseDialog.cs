/*
 * Provides a base Windows Forms dialog with a side button bar. The bar holds designer-built OK and
 * Cancel buttons plus optional Apply, Default, Help, preset, 3D-preview and options buttons, which
 * are created from DialogCreateFlags and stacked down from the top and up from the bottom of the
 * bar. Button clicks record the result in finishDialogEventArgs. The Closing handler raises
 * FinishingDialog and lets its handlers veto the close through that same shared object. Load runs
 * SetupDialog and UpdateDialogSize, each show runs OnUpdateDialog and centering, and the first
 * activation runs InitializeDialog, all virtual hooks for derived dialogs. Help requests go to the
 * selected page's help file when there is one, otherwise to a global help file path.
 */
namespace Brivelin.CyGUI.Base
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Brivelin.PrilaZo;
	using Brivelin.CyGUI.Controls;
	using Infragistics.Win;
	using Infragistics.Win.Misc;
	using Infragistics.Win.UltraWinEditors;

	/// <summary>
	/// Base class for tabbed dialogs.
	/// </summary>
	public class CyBaseDialog : System.Windows.Forms.Form, ICyDialogHelpProvider
	{
		/// <summary>
		/// Constructs a CyBaseDialog with the standard buttons.
		/// </summary>
		public CyBaseDialog(
			)
		{
			// InitializeComponent must run first: it creates btnOK, btnCancel and buttonGroup,
			// which the lines below and InitializeDynamicButtons read.
			InitializeComponent();

			// Set button default/cancel combinations
			this.AcceptButton = (Infragistics.Win.Misc.UltraButton)btnOK;
			// With these set, Enter activates OK and Escape activates Cancel; each button also
			// carries its own DialogResult assigned in InitializeComponent.
			this.CancelButton = (Infragistics.Win.Misc.UltraButton)btnCancel;

			// setup dialog tool tips
			tips.InitialDelay = 300;
			// Tooltip texts are looked up by key through ResourceHelper; the delay set above is in
			// milliseconds, so a hint appears after 300 ms.
			tips.SetToolTip(btnOK, ResourceHelper.GetString("ok"));
			tips.SetToolTip(btnCancel, ResourceHelper.GetString("cancel"));
		}

		/// <summary>
		/// Constructs a CyBaseDialog with the specified buttons.
		/// </summary>
		public CyBaseDialog(
			DialogCreateFlags dialogCreateFlags
			) : this()
		{
			// Runs after the chained parameterless constructor, so the designer buttons already
			// have their positions; the flags decide which extra buttons exist at all, and an
			// unset flag leaves the matching field null.
			InitializeDynamicButtons(dialogCreateFlags);
		}


		/// <summary>
		/// The minimum height of the dialog.
		/// </summary>
		protected int minimumDialogHeight = 100;

		/// <summary>
		/// Vertical gap between the visible dynamic buttons (hidden buttons are ignored). Used for buttonGroup.
		/// </summary>
		public const int layoutGapSmall = 4;

		/// <summary>
		/// Vertical gap between the OK/Cancel buttons. Used for buttonGroup.
		/// </summary>
		public const int layoutGapNormal = 8;

		/// <summary>
		/// Gets the width of the button bar in pixels.
		/// </summary>
		public int ControlBarWidth
		{
			// Half of layoutGapNormal is added with integer division: a bar 40 pixels wide reports
			// 40 + 8 / 2 = 44.
			get { return buttonGroup.Width + layoutGapNormal / 2; }
		}

		/// <summary>
		/// Gets the tip text control.
		/// </summary>
		public System.Windows.Forms.ToolTip ToolTips
		{
			// Exposes the same ToolTip instance the dialog uses for its buttons, so hints added
			// through it share the 300 ms delay.
			get { return tips; }
		}

		/// <summary>
		/// Gets or sets the customized title of the dialog.
		/// </summary>
		public string CustomizedDialogTitle
		{
			get { return customizedDialogTitle; }
			set { customizedDialogTitle = value; }
		}


		/// <summary>
		/// Used to identify the 'Apply' button.
		/// </summary>
		protected Infragistics.Win.Misc.UltraButton btnApply;

		/// <summary>
		/// Used to identify the 'Default' button.
		/// </summary>
		protected Infragistics.Win.Misc.UltraButton btnDefault;

		/// <summary>
		/// Used to identify the 'HelpButton'.
		/// </summary>
		protected Infragistics.Win.Misc.UltraButton btnHelp;

		/// <summary>
		/// Used to identify the 'MoreOptions' button.
		/// </summary>
		protected Infragistics.Win.Misc.UltraButton btnOptions;

		/// <summary>
		/// Used to identify the 'Preview3D' button.
		/// </summary>
		protected Infragistics.Win.Misc.UltraButton btnPreview3D;

		/// <summary>
		/// Used to identify the 'PresetNew' button.
		/// </summary>
		protected Infragistics.Win.Misc.UltraButton btnPresetNew;

		/// <summary>
		/// Used to identify the 'PresetOpen' button.
		/// </summary>
		protected Infragistics.Win.Misc.UltraButton btnPresetOpen;

		/// <summary>
		/// Used to identify the 'PresetSave' button.
		/// </summary>
		protected Infragistics.Win.Misc.UltraButton btnPresetSave;


		/// <summary>
		/// The sizable arrow picture box.
		/// </summary>
		private Infragistics.Win.UltraWinEditors.UltraPictureBox picSizableArrow;


		/// <summary>
		/// The last visible tool window, used to restore visibility when returning from modal state.
		/// </summary>
		protected PreviewToolWindow previewWindow;

		/// <summary>
		/// The last visible tool window, used to restore visibility when returning from modal state.
		/// </summary>
		protected OptionsToolWindow optionsWindow;


		/// <summary>
		/// The type of help contained in this dialog.
		/// </summary>
		protected DialogHelpType helpType;


		/// <summary>
		/// The InitDialog event arguments of this dialog.
		/// </summary>
		internal CyInitDialogEventArgs initDialogEventArgs;

		/// <summary>
		/// The FinishDialog event arguments of this dialog.
		/// </summary>
		internal CyFinishDialogEventArgs finishDialogEventArgs;


		/// <summary>
		/// The control that is be focused (gain input) when the dialog is shown.
		/// </summary>
		protected System.Windows.Forms.Control initiallyFocusedControl;

		/// <summary>
		/// The customized title of the dialog.
		/// </summary>
		private string customizedDialogTitle;


		#region Dialog Creation Flags
		/// <summary>
		/// Default dialog creation flags.
		/// </summary>
		public const DialogCreateFlags defaultCreateFlags
			 = DialogCreateFlags.DefaultButton
			 | DialogCreateFlags.HelpButton
			 | DialogCreateFlags.PresetNewButton
			 | DialogCreateFlags.PresetOpenButton
			 | DialogCreateFlags.PresetSaveButton
			 | DialogCreateFlags.Preview3DButton
			 | DialogCreateFlags.ApplyButton;

		/// <summary>
		/// Minimum dialog creation flags.
		/// </summary>
		public const DialogCreateFlags minCreateFlags
			 = DialogCreateFlags.DefaultButton
			 | DialogCreateFlags.HelpButton
			 | DialogCreateFlags.PresetNewButton
			 | DialogCreateFlags.PresetOpenButton
			 | DialogCreateFlags.PresetSaveButton
			 | DialogCreateFlags.Preview3DButton;

		/// <summary>
		/// Maximum dialog creation flags.
		/// </summary>
		public const DialogCreateFlags allCreateFlags
			 = DialogCreateFlags.DefaultButton
			 | DialogCreateFlags.HelpButton
			 | DialogCreateFlags.PresetNewButton
			 | DialogCreateFlags.PresetOpenButton
			 | DialogCreateFlags.PresetSaveButton
			 | DialogCreateFlags.Preview3DButton
			 | DialogCreateFlags.OptionsButton
			 | DialogCreateFlags.ApplyButton;
		#endregion

		#region Dialog events
		/// <summary>
		/// Occurs before the dialog is invoked.
		/// </summary>
		[
		Description("Occurs before the dialog is shown."),
		Category("CyBaseDialog")
		]
		public event CyInitDialogEventHandler InitDialog;

		/// <summary>
		/// Occurs before the dialog is closed.
		/// </summary>
		[
		Description("Occurs before the dialog is closed."),
		Category("CyBaseDialog")
		]
		public event CyFinishDialogEventHandler FinishingDialog;

		/// <summary>
		/// Occurs after the dialog is closed.
		/// </summary>
		[
		Description("Occurs after the dialog is closed."),
		Category("CyBaseDialog")
		]

		public event CyFinishDialogEventHandler FinishedDialog;

		/// <summary>
		/// Occurs after the value of a dialog option has been changed.
		/// </summary>
		[
		Description("Occurs after the value of a dialog option has been changed."),
		Category("CyBaseDialog")
		]
		public event OptionsEventHandler DialogOptionChanged;
		#endregion


		#region Events

		/// <summary>
		/// Invokes the InitDialog event.
		/// </summary>
		internal virtual void OnInitDialog(
			CyInitDialogEventArgs e
			)
		{
			// Raised only when at least one handler is attached; handlers get the caller's e, not
			// the initDialogEventArgs field.
			if (InitDialog != null)
			{
				InitDialog(this, e);
			}
		}

		/// <summary>
		/// Invokes the FinishingDialog event.
		/// </summary>
		internal virtual void OnFinishingDialog(
			)
		{
			// Handlers receive the shared finishDialogEventArgs field, which may be null if it was
			// never assigned; setting Cancel on it is how CyBaseDialog_Closing learns of a veto.
			if (FinishingDialog != null)
			{
				FinishingDialog(this, finishDialogEventArgs);
			}
		}

		/// <summary>
		/// Invokes the FinishedDialog event.
		/// </summary>
		internal virtual void OnFinishedDialog(
			)
		{
			// Uses the same finishDialogEventArgs object as FinishingDialog, so handlers see the
			// Result recorded by the button handlers or by the Closing step.
			if (FinishedDialog != null)
			{
				FinishedDialog(this, finishDialogEventArgs);
			}
		}

		/// <summary>
		/// Invokes the DialogOptionChanged event.
		/// </summary>
		internal void OnDialogOptionChanged(
			OptionsEventArgs e
			)
		{
			// Forwards the original OptionsEventArgs; this method is not virtual, so derived
			// dialogs react by subscribing rather than overriding.
			if (DialogOptionChanged != null)
			{
				DialogOptionChanged(this, e);
			}
		}

		/// <summary>
		/// Handles the ok button Click event.
		/// </summary>
		private void ok_Click(
			object sender,
			System.EventArgs e
			)
		{
			// Cancel is cleared so a veto left from an earlier close attempt does not block this
			// one; a FinishingDialog handler can still set it again while closing.
			if (finishDialogEventArgs != null)
			{
				finishDialogEventArgs.Cancel = false;
				finishDialogEventArgs.Result = DialogResult.OK;
			}

			// A modal dialog is ended by the button's DialogResult, so Close is called only for a
			// modeless dialog, where that result does not close the form.
			if (!this.Modal)
			{
				this.Close();
			}
		}

		/// <summary>
		/// Handles the cancel button Click event.
		/// </summary>
		private void cancel_Click(
			object sender,
			System.EventArgs e
			)
		{
			// Same steps as ok_Click with Cancel as the recorded result; Escape reaches here too
			// because this button is the form's CancelButton.
			if (finishDialogEventArgs != null)
			{
				finishDialogEventArgs.Cancel = false;
				finishDialogEventArgs.Result = DialogResult.Cancel;
			}

			if (!this.Modal)
			{
				this.Close();
			}
		}

		/// <summary>
		/// Handles the help button Click event. Invokes help in the modal state.
		/// </summary>
		private void btnHelp_Click(
			object sender,
			System.EventArgs e
			)
		{
			// HelpPage is virtual and an override may return null; turning it into an empty string
			// lets the Search and HtmlPage branches handle a missing page the same way.
			string helpPage = this.HelpPage;
			if (helpPage == null)
			{
				helpPage = "";
			}

			// Example: HelpType Search with HelpPage "brush" opens the Find pane of HelpFile with
			// "brush" as the parameter; HtmlPage with an empty page falls back to the table of
			// contents, as Content does.
			switch (this.HelpType)
			{
			case DialogHelpType.Content:
				Help.ShowHelp(this, this.HelpFile, HelpNavigator.TableOfContents);
				break;
			case DialogHelpType.Index:
				Help.ShowHelp(this, this.HelpFile, HelpNavigator.Index);
				break;
			case DialogHelpType.Search:
				Help.ShowHelp(this, this.HelpFile, HelpNavigator.Find, helpPage);
				break;
			case DialogHelpType.HtmlPage:
				if (helpPage == null || helpPage == "")
				{
					Help.ShowHelp(this, this.HelpFile, HelpNavigator.TableOfContents);
				}
				else
				{
					// A non-empty page is passed to the keyword overload, opening that topic
					// inside HelpFile.
					Help.ShowHelp(this, this.HelpFile, helpPage);
				}
				break;
			// Any HelpType value not listed above shows the table of contents.
			default:
				Help.ShowHelp(this, this.HelpFile, HelpNavigator.TableOfContents);
				break;
			}
		}

		/// <summary>
		/// Handles the dialog Activated event.
		/// </summary>
		private void CyBaseDialog_Activated(
			object sender,
			System.EventArgs e
			)
		{
			// Activated fires every time the window is activated again; the flag limits
			// InitializeDialog to the first activation, which comes after Load has already run
			// SetupDialog and UpdateDialogSize.
			if (isActivationFirst)
			{
				InitializeDialog();
				// Cleared only after the call returns, so if InitializeDialog throws, the next
				// activation tries it again.
				isActivationFirst = false;
			}
		}

		/// <summary>
		/// Handles the dialog Load event.
		/// </summary>
		protected virtual void CyBaseDialog_Load(
			object sender,
			System.EventArgs e
			)
		{
			// UpdateDialogSize runs after SetupDialog, so an override sizes whatever the setup
			// step laid out; both are empty in this class.
			SetupDialog();
			UpdateDialogSize();
		}

		/// <summary>
		/// Handles the dialog Closing event.
		/// </summary>
		protected virtual void CyBaseDialog_Closing(
			object sender,
			System.ComponentModel.CancelEventArgs e
			)
		{
			// Handlers run before the veto is read, so a FinishingDialog handler that sets Cancel
			// keeps the window open.
			// Mono closes a modal dialog as soon as a button sets its DialogResult, before the
			// button's Click handler sets the result above; the dialog's own result is taken then.
			if (finishDialogEventArgs != null && this.Modal && this.DialogResult != DialogResult.None)
			{
				finishDialogEventArgs.Cancel = false;
				finishDialogEventArgs.Result = this.DialogResult;
			}
			// For a modeless dialog Result comes only from ok_Click or cancel_Click; closing it
			// another way, such as the title bar, leaves whatever Result was already there.
			OnFinishingDialog();

			// With no finishDialogEventArgs the close is never vetoed here, and FinishingDialog
			// handlers receive null.
			if (finishDialogEventArgs != null)
			{
				if (finishDialogEventArgs.Cancel)
				{
					// Cancelling Closing keeps the form open; for a modal dialog ShowDialog does
					// not return yet.
					e.Cancel = true;
				}
			}
		}

		/// <summary>
		/// Handles the dialog Closed event.
		/// </summary>
		protected virtual void CyBaseDialog_Closed(
			object sender,
			System.EventArgs e
			)
		{
			// FinishedDialog is raised here only for modeless dialogs; for a modal dialog this
			// handler raises nothing.
			if (!this.Modal)
			{
				OnFinishedDialog();
			}
		}

		/// <summary>
		/// Handles the dialog VisibleChanged event. Updates dialog.
		/// </summary>
		private void CyBaseDialog_VisibleChanged(
			object sender,
			System.EventArgs e
			)
		{
			if (this.Visible)
			{
				// Runs on every show, not only the first, so OnUpdateDialog overrides refresh
				// state each time a hidden dialog is shown again; hiding skips the whole block.
				OnUpdateDialog(new CyDialogUpdateEventArgs());
				// CenterToScreen runs before CenterToDialogBox, so the dialog-box centering is applied
				// last.
				CenterToScreen();
				// CenterToDialogBox is empty in this class, so a plain CyBaseDialog ends up
				// centered on the screen.
				CenterToDialogBox();
			}
		}

		/// <summary>
		/// The event of dialog option changed.
		/// </summary>
		protected void optionsWindow_OptionChanged(object sender, OptionsEventArgs e)
		{
			// Re-raises the received arguments as DialogOptionChanged with this dialog, not the
			// options window, as sender.
			OnDialogOptionChanged(e);
		}
		#endregion

		#region Operations
		/// <summary>
		/// Initialize dialog.
		/// </summary>
		internal virtual void InitializeDialog(
			)
		{
			// The base version only writes a debug log entry; through CyBaseDialog_Activated it is
			// reached once per dialog.
			Logging.Log(this, "Dialog initialization.", "The method 'CyBaseDialog.InitializeDialog' is invoked. Subclasses, which override this method, are expected to call the parent method.", LoggingType.Debug);
		}

		/// <summary>
		/// Finish dialog and copy visible/hidden UI and Xml data of previously visible/hidden pages to actual data.
		/// </summary>
		internal virtual void FinishDialog(
			)
		{
			// Only logs here; copying page data is left to overrides.
			Logging.Log(this, "Dialog halt.", "The method 'CyBaseDialog.FinishDialog' is invoked. Subclasses, which override this method, are expected to call the parent method.", LoggingType.Debug);
		}

		/// <summary>
		/// Reset dialog.
		/// </summary>
		internal virtual void ResetDialog(
			)
		{
			// Only logs at debug level in the base class.
			Logging.Log(this, "Dialog reset.", "The method 'CyBaseDialog.ResetDialog' is invoked. Subclasses, which override this method, are expected to call the parent method.", LoggingType.Debug);
		}

		/// <summary>
		/// Update dialog.
		/// </summary>
		internal virtual void OnUpdateDialog(
			CyDialogUpdateEventArgs e
			)
		{
			// Do nothing here.
		}

		/// <summary>
		/// Layout and state steps of the derived dialogs; the base has nothing to do.
		/// </summary>
		internal virtual void SetupDialog() { }
		/// <summary>
		/// Called from CyBaseDialog_Load right after SetupDialog; the hooks below it are not called
		/// from this class.
		/// </summary>
		internal virtual void UpdateDialogSize() { }
		internal virtual void EnlargeDialogHeight() { }
		internal virtual void AdjustDialogSize() { }
		internal virtual void AdjustPageContainerSize() { }
		internal virtual void ActivateInitialControl() { }
		internal virtual void ActivateInitialFocusedControl() { }
		internal virtual void UpdateUIState(CyDialogUpdateEventArgs e) { }
		internal virtual void SetPageSelectionChanged(CyDialogUpdateEventArgs e) { }
		internal virtual void UpdateDialogStatus() { }
		internal virtual void UpdateButtonStates() { }

		/// <summary>
		/// Center to super-class.
		/// </summary>
		internal virtual void CenterToDialogBox(
			)
		{
		}
		#endregion

		#region Initialization
		/// <summary>
		/// Activate the specified initially focused control.
		/// </summary>
		protected static void ActivateInitiallyFocusedControl(Control control)
		{
			// A null control is ignored, so a caller may pass an unset initiallyFocusedControl.
			if (control == null)
			{
				return;
			}

			// An already focused control keeps its current text selection; the selection steps
			// below run only when focus moves here.
			if (control.Focused)
			{
				return;
			}

			// The selection below is applied whatever Focus returns, even when the control could
			// not take focus.
			bool focused = control.Focus();

			// The first matching type wins and returns; a control of any other type gets focus
			// without a selection change.
			NumericEditor numEditor = control as NumericEditor;
			if (numEditor != null)
			{
				numEditor.SelectText();
				return;
			}

			TextBox textBox = control as TextBox;
			if (textBox != null)
			{
				// Selects the whole text so typing replaces the old value.
				textBox.SelectAll();
				return;
			}

			Infragistics.Win.UltraWinEditors.UltraTextEditor ultraTextEditor = control as Infragistics.Win.UltraWinEditors.UltraTextEditor;
			if (ultraTextEditor != null)
			{
				ultraTextEditor.SelectAll();
				return;
			}
		}

		/// <summary>
		/// Activate any control in a collection.
		/// </summary>
		protected static void ActivateControlInCollection(Control.ControlCollection controls)
		{
			// Searches in collection order and stops at the first control that ends up focused; an
			// empty collection leaves focus unchanged.
			foreach (Control control in controls)
			{
				bool focused = false;

				// Only direct children are tried, before the control itself; grandchildren are
				// never visited.
				if (control.Controls.Count > 0)
				{
					foreach (Control child in control.Controls)
					{
						if (child.TabStop == true)
						{
							if (child.Enabled == true)
							{
								// Only a child that takes focus through this call ends the search;
								// a child that already has focus is passed over and the loop moves
								// on.
								if (child.Focused == false)
								{
									// Focus can fail, for example when the child cannot receive
									// focus yet, so Focused is checked afterwards instead of
									// relying on the call.
									bool focused1 = child.Focus();
									if (child.Focused == true)
									{
										focused = true;
									}
								}
								if (focused == true)
								{
									break;
								}
							}
						}
					}
				}
				// A focused child ends the whole search, so later top-level controls are never
				// tried.
				if (focused == true)
				{
					return;
				}

				// Parent too
				if (control.TabStop == true)
				{
					// The control itself is tried only when it is a tab stop and enabled; if it
					// already holds focus the method also returns here.
					if (control.Enabled == true)
					{
						if (control.Focused == false)
						{
							control.Focus();
						}
						if (control.Focused == true)
						{
							return;
						}
					}
				}
			}
		}

		/// <summary>
		/// Gets the control of this dialog that currently has the focus.
		/// </summary>
		protected Control GetFocusedControl()
		{
			// Returns null when no control qualifies; the private overload decides which
			// containers are searched.
			return GetFocusedControl(this.Controls);
		}

		/// <summary>
		/// Position dynamic buttons to left according to created flags.
		/// </summary>
		protected void RelocateDynamicButtons()
		{
			// All positions derive from the OK button: its X is the column, its height the slot
			// size, and its Y offset doubles as the gap between slots.
			int left = btnOK.Location.X;
			int buttonSize = btnOK.Size.Height;
			int gap = btnOK.Location.Y;
			// Worked example: OK at Y 8 with height 24 and Cancel at Y 40 give gap 8 and bottom 40
			// + 24 + 8 = 72; visible Apply, Default and Help then land at 72, 104 and 136.
			int bottom = btnCancel.Location.Y + buttonSize + gap;
			// The upper stack starts at the group box's bottom edge: a 300 pixel high group gives
			// 300 - 8 - 24 = 268, and each visible control moves the next one up by 32.
			int top = buttonGroup.Size.Height - gap - buttonSize;

			if (btnApply != null)
			{
				// Hidden buttons are skipped, so the visible ones close ranks without empty slots.
				if (btnApply.Visible == true)
				{
					// BoundsSpecified.Location applies only X and Y, so the form's Width and
					// Height passed here do not resize the button.
					this.btnApply.SetBounds(left, bottom, this.Width, this.Height, BoundsSpecified.Location);
					bottom += buttonSize + gap;
				}
			}
			if (btnDefault != null)
			{
				if (btnDefault.Visible == true)
				{
					this.btnDefault.SetBounds(left, bottom, this.Width, this.Height, BoundsSpecified.Location);
					bottom += buttonSize + gap;
				}
			}
			if (btnHelp != null)
			{
				if (btnHelp.Visible == true)
				{
					this.btnHelp.SetBounds(left, bottom, this.Width, this.Height, BoundsSpecified.Location);
					bottom += buttonSize + gap;
				}
			}
			// Reserves one more slot and four gaps below the last downward button; with the
			// example numbers, bottom 168 gives 168 + 24 + 32 = 224 before the upward stack is
			// counted.
			this.minimumDialogHeight = bottom + buttonSize + gap + gap + gap + gap;

			if (picSizableArrow != null)
			{
				if (picSizableArrow.Visible == true)
				{
					// The arrow takes the lowest slot, then PresetSave, PresetOpen, PresetNew,
					// Preview3D and Options go upward in that order.
					this.picSizableArrow.SetBounds(left, top, this.Width, this.Height, BoundsSpecified.Location);
					top -= buttonSize + gap;
					// Each visible upward control raises the minimum height by one slot, so three
					// visible upward controls add 96 pixels to the example's 224.
					this.minimumDialogHeight += buttonSize + gap;
				}
			}
			if (btnPresetSave != null)
			{
				if (btnPresetSave.Visible == true)
				{
					this.btnPresetSave.SetBounds(left, top, this.Width, this.Height, BoundsSpecified.Location);
					top -= buttonSize + gap;
					this.minimumDialogHeight += buttonSize + gap;
				}
			}
			if (btnPresetOpen != null)
			{
				if (btnPresetOpen.Visible == true)
				{
					this.btnPresetOpen.SetBounds(left, top, this.Width, this.Height, BoundsSpecified.Location);
					top -= buttonSize + gap;
					this.minimumDialogHeight += buttonSize + gap;
				}
			}
			if (btnPresetNew != null)
			{
				if (btnPresetNew.Visible == true)
				{
					this.btnPresetNew.SetBounds(left, top, this.Width, this.Height, BoundsSpecified.Location);
					top -= buttonSize + gap;
					this.minimumDialogHeight += buttonSize + gap;
				}
			}
			if (btnPreview3D != null)
			{
				if (btnPreview3D.Visible == true)
				{
					this.btnPreview3D.SetBounds(left, top, this.Width, this.Height, BoundsSpecified.Location);
					top -= buttonSize + gap;
					this.minimumDialogHeight += buttonSize + gap;
				}
			}
			if (btnOptions != null)
			{
				if (btnOptions.Visible == true)
				{
					this.btnOptions.SetBounds(left, top, this.Width, this.Height, BoundsSpecified.Location);
					top -= buttonSize + gap;
					this.minimumDialogHeight += buttonSize + gap;
				}
			}
		}

		/// <summary>
		/// Initialize tabs and buttons.
		/// </summary>
		private void InitializeDynamicButtons(
			DialogCreateFlags dialogCreateFlags
			)
		{
			// Tab order follows creation order: Apply, Default, Help, the arrow picture, then the
			// preset, preview and options buttons, numbered from 3 upward for whichever exist.
			int tabIndex = 3; // after [OK] [Cancel]

			int left = btnOK.Location.X;
			int buttonSize = btnOK.Size.Height;
			int gap = btnOK.Location.Y;
			// Same geometry as RelocateDynamicButtons, read from the designer positions of OK and
			// Cancel.
			int bottom = btnCancel.Location.Y + buttonSize + gap;
			int top = buttonGroup.Size.Height - gap - buttonSize;

			// Apply, Default and Help fill downward from below Cancel and keep the default
			// top-left anchoring.
			if ((dialogCreateFlags & DialogCreateFlags.ApplyButton) != 0)
			{
				this.btnApply = new Infragistics.Win.Misc.UltraButton();

				Infragistics.Win.Appearance appearance115 = new Infragistics.Win.Appearance();
				appearance115.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)),
					((System.Byte)(238)),
					((System.Byte)(248)));
				appearance115.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)),
					((System.Byte)(170)),
					((System.Byte)(200)));
				appearance115.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
				appearance115.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
				appearance115.Image = Brivelin.CyGUI.ResourceHelper.LoadBitmap("btnApply.View.bmp");
				appearance115.ImageHAlign = Infragistics.Win.HAlign.Center;
				appearance115.ImageVAlign = Infragistics.Win.VAlign.Middle;
				this.btnApply.Appearance = appearance115;
				this.btnApply.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
				this.btnApply.Enabled = false;
				this.btnApply.ImageSize = new System.Drawing.Size(24, 16);
				this.btnApply.ImageTransparentColor = System.Drawing.Color.Magenta;
				this.btnApply.Location = new System.Drawing.Point(left, bottom);
				this.btnApply.Name = "btnApply.View.bmp";
				this.btnApply.Size = new System.Drawing.Size(32, 24);
				this.btnApply.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				this.btnApply.TabIndex = tabIndex++;

				tips.SetToolTip(this.btnApply, ResourceHelper.GetString("apply"));

				// Added to buttonGroup rather than the form, so its location is relative to the
				// group box.
				this.buttonGroup.Controls.Add(this.btnApply);
				// Each created button advances bottom by one slot of height plus gap; hiding it
				// later is only accounted for by RelocateDynamicButtons.
				bottom += buttonSize + gap;
			}

			if ((dialogCreateFlags & DialogCreateFlags.DefaultButton) != 0)
			{
				this.btnDefault = new Infragistics.Win.Misc.UltraButton();

				Infragistics.Win.Appearance appearance116 = new Infragistics.Win.Appearance();
				appearance116.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)),
					((System.Byte)(238)),
					((System.Byte)(248)));
				appearance116.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)),
					((System.Byte)(170)),
					((System.Byte)(200)));
				appearance116.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
				appearance116.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
				appearance116.Image = Brivelin.CyGUI.ResourceHelper.LoadBitmap("btnHistory.View.bmp");
				appearance116.ImageHAlign = Infragistics.Win.HAlign.Center;
				appearance116.ImageVAlign = Infragistics.Win.VAlign.Middle;
				this.btnDefault.Appearance = appearance116;
				this.btnDefault.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
				this.btnDefault.ImageSize = new System.Drawing.Size(24, 16);
				this.btnDefault.ImageTransparentColor = System.Drawing.Color.Magenta;
				this.btnDefault.Location = new System.Drawing.Point(left, bottom);
				this.btnDefault.Name = "btnHistory.View.bmp";
				this.btnDefault.Size = new System.Drawing.Size(32, 24);
				this.btnDefault.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				this.btnDefault.TabIndex = tabIndex++;

				tips.SetToolTip(this.btnDefault, ResourceHelper.GetString("default"));

				this.buttonGroup.Controls.Add(this.btnDefault);
				bottom += buttonSize + gap;
			}

			if ((dialogCreateFlags & DialogCreateFlags.HelpButton) != 0)
			{
				this.btnHelp = new Infragistics.Win.Misc.UltraButton();

				Infragistics.Win.Appearance appearance117 = new Infragistics.Win.Appearance();
				appearance117.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)),
					((System.Byte)(238)),
					((System.Byte)(248)));
				appearance117.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)),
					((System.Byte)(170)),
					((System.Byte)(200)));
				appearance117.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
				appearance117.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
				appearance117.Image = Brivelin.CyGUI.ResourceHelper.LoadBitmap("btnHelp.View.bmp");
				appearance117.ImageHAlign = Infragistics.Win.HAlign.Center;
				appearance117.ImageVAlign = Infragistics.Win.VAlign.Middle;
				this.btnHelp.Appearance = appearance117;
				this.btnHelp.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
				this.btnHelp.ImageSize = new System.Drawing.Size(24, 16);
				this.btnHelp.ImageTransparentColor = System.Drawing.Color.Magenta;
				this.btnHelp.Location = new System.Drawing.Point(left, bottom);
				this.btnHelp.Name = "btnHelp.View.bmp";
				this.btnHelp.Size = new System.Drawing.Size(32, 24);
				this.btnHelp.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				this.btnHelp.TabIndex = tabIndex++;
				// Help is the only dynamically created button wired to a handler in this class.
				this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);

				tips.SetToolTip(this.btnHelp, ResourceHelper.GetString("help"));

				this.buttonGroup.Controls.Add(this.btnHelp);
				bottom += buttonSize + gap;
			}

			// Replaces the field's initial 100 with the bottom of the downward stack; each control
			// placed upward below adds another slot.
			this.minimumDialogHeight = bottom;

			// SizableArrow is in none of the three preset flag sets, so the arrow appears only
			// when that flag is passed explicitly.
			if ((dialogCreateFlags & DialogCreateFlags.SizableArrow) != 0)
			{
				this.picSizableArrow = new Infragistics.Win.UltraWinEditors.UltraPictureBox();

				Infragistics.Win.Appearance appearance106 = new Infragistics.Win.Appearance();
				appearance106.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)),
					((System.Byte)(238)),
					((System.Byte)(248)));
				appearance106.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)),
					((System.Byte)(170)),
					((System.Byte)(200)));
				appearance106.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
				appearance106.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
				// Bottom-left anchoring keeps this and the other upward-stacked controls at a
				// fixed distance from the group's bottom edge when the group box is resized.
				this.picSizableArrow.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
				this.picSizableArrow.Appearance = appearance106;
				this.picSizableArrow.Image = Brivelin.CyGUI.ResourceHelper.LoadBitmap("UltraPictureBox2.Arrow.View.bmp");
				this.picSizableArrow.ImageTransparentColor = System.Drawing.Color.Magenta;
				this.picSizableArrow.Location = new System.Drawing.Point(left, top);
				this.picSizableArrow.Name = "picSizableArrow";
				this.picSizableArrow.ScaleImage = Infragistics.Win.ScaleImage.Never;
				this.picSizableArrow.Size = new System.Drawing.Size(32, 24);
				this.picSizableArrow.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				// The picture box also takes a tab index, so later buttons are numbered one higher
				// when it is present.
				this.picSizableArrow.TabIndex = tabIndex++;

				this.buttonGroup.Controls.Add(this.picSizableArrow);
				// top moves up one slot for the next control; creation order here sets the
				// bottom-to-top order of the upper stack.
				top -= buttonSize + gap;
				this.minimumDialogHeight += buttonSize + gap;
			}

			if ((dialogCreateFlags & DialogCreateFlags.PresetSaveButton) != 0)
			{
				this.btnPresetSave = new Infragistics.Win.Misc.UltraButton();

				Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
				appearance5.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)),
					((System.Byte)(238)),
					((System.Byte)(248)));
				appearance5.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)),
					((System.Byte)(170)),
					((System.Byte)(200)));
				appearance5.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
				appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
				appearance5.Image = Brivelin.CyGUI.ResourceHelper.LoadBitmap("btnPresetSave.View.bmp");
				appearance5.ImageHAlign = Infragistics.Win.HAlign.Center;
				appearance5.ImageVAlign = Infragistics.Win.VAlign.Middle;
				this.btnPresetSave.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
				this.btnPresetSave.Appearance = appearance5;
				this.btnPresetSave.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
				this.btnPresetSave.ImageSize = new System.Drawing.Size(24, 16);
				this.btnPresetSave.ImageTransparentColor = System.Drawing.Color.Magenta;
				this.btnPresetSave.Location = new System.Drawing.Point(left, top);
				this.btnPresetSave.Name = "btnPresetSave.View.bmp";
				this.btnPresetSave.Size = new System.Drawing.Size(32, 24);
				this.btnPresetSave.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				this.btnPresetSave.TabIndex = tabIndex++;

				tips.SetToolTip(this.btnPresetSave, ResourceHelper.GetString("btnPresetSave.tip"));

				this.buttonGroup.Controls.Add(this.btnPresetSave);
				top -= buttonSize + gap;
				this.minimumDialogHeight += buttonSize + gap;
			}

			if ((dialogCreateFlags & DialogCreateFlags.PresetOpenButton) != 0)
			{
				this.btnPresetOpen = new Infragistics.Win.Misc.UltraButton();

				Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
				appearance4.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)),
					((System.Byte)(238)),
					((System.Byte)(248)));
				appearance4.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)),
					((System.Byte)(170)),
					((System.Byte)(200)));
				appearance4.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
				appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
				appearance4.Image = Brivelin.CyGUI.ResourceHelper.LoadBitmap("btnPresetOpen.View.bmp");
				appearance4.ImageHAlign = Infragistics.Win.HAlign.Center;
				appearance4.ImageVAlign = Infragistics.Win.VAlign.Middle;
				this.btnPresetOpen.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
				this.btnPresetOpen.Appearance = appearance4;
				this.btnPresetOpen.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
				this.btnPresetOpen.ImageSize = new System.Drawing.Size(24, 16);
				this.btnPresetOpen.ImageTransparentColor = System.Drawing.Color.Magenta;
				this.btnPresetOpen.Location = new System.Drawing.Point(left, top);
				this.btnPresetOpen.Name = "btnPresetOpen.View.bmp";
				this.btnPresetOpen.Size = new System.Drawing.Size(32, 24);
				this.btnPresetOpen.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				this.btnPresetOpen.TabIndex = tabIndex++;

				tips.SetToolTip(this.btnPresetOpen, ResourceHelper.GetString("btnPresetOpen.tip"));

				this.buttonGroup.Controls.Add(this.btnPresetOpen);
				top -= buttonSize + gap;
				this.minimumDialogHeight += buttonSize + gap;
			}

			if ((dialogCreateFlags & DialogCreateFlags.PresetNewButton) != 0)
			{
				this.btnPresetNew = new Infragistics.Win.Misc.UltraButton();

				Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
				appearance2.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)),
					((System.Byte)(238)),
					((System.Byte)(248)));
				appearance2.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)),
					((System.Byte)(170)),
					((System.Byte)(200)));
				appearance2.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
				appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
				appearance2.Image = Brivelin.CyGUI.ResourceHelper.LoadBitmap("btnPresetNew.View.bmp");
				appearance2.ImageHAlign = Infragistics.Win.HAlign.Center;
				appearance2.ImageVAlign = Infragistics.Win.VAlign.Middle;
				this.btnPresetNew.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
				this.btnPresetNew.Appearance = appearance2;
				this.btnPresetNew.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
				this.btnPresetNew.ImageSize = new System.Drawing.Size(24, 16);
				this.btnPresetNew.ImageTransparentColor = System.Drawing.Color.Magenta;
				this.btnPresetNew.Location = new System.Drawing.Point(left, top);
				this.btnPresetNew.Name = "btnPresetNew.View.bmp";
				this.btnPresetNew.Size = new System.Drawing.Size(32, 24);
				this.btnPresetNew.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				this.btnPresetNew.TabIndex = tabIndex++;

				tips.SetToolTip(this.btnPresetNew, ResourceHelper.GetString("btnPresetNew.tip"));

				this.buttonGroup.Controls.Add(this.btnPresetNew);
				top -= buttonSize + gap;
				this.minimumDialogHeight += buttonSize + gap;
			}

			if ((dialogCreateFlags & DialogCreateFlags.Preview3DButton) != 0)
			{
				this.btnPreview3D = new Infragistics.Win.Misc.UltraButton();

				Infragistics.Win.Appearance appearance232 = new Infragistics.Win.Appearance();
				appearance232.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)),
					((System.Byte)(238)),
					((System.Byte)(248)));
				appearance232.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)),
					((System.Byte)(170)),
					((System.Byte)(200)));
				appearance232.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
				appearance232.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
				appearance232.Image = Brivelin.CyGUI.ResourceHelper.LoadBitmap("btnPreview3D.View.bmp");
				appearance232.ImageHAlign = Infragistics.Win.HAlign.Center;
				appearance232.ImageVAlign = Infragistics.Win.VAlign.Middle;
				this.btnPreview3D.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
				this.btnPreview3D.Appearance = appearance232;
				this.btnPreview3D.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
				this.btnPreview3D.ImageSize = new System.Drawing.Size(24, 16);
				this.btnPreview3D.ImageTransparentColor = System.Drawing.Color.Magenta;
				this.btnPreview3D.Location = new System.Drawing.Point(left, top);
				this.btnPreview3D.Name = "btnPreview3D.View.bmp";
				this.btnPreview3D.Size = new System.Drawing.Size(32, 24);
				this.btnPreview3D.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				this.btnPreview3D.TabIndex = tabIndex++;

				tips.SetToolTip(this.btnPreview3D, ResourceHelper.GetString("btnPreview3D.tip"));

				this.buttonGroup.Controls.Add(this.btnPreview3D);
				top -= buttonSize + gap;
				this.minimumDialogHeight += buttonSize + gap;
			}

			// Among the presets only allCreateFlags contains OptionsButton, so defaultCreateFlags
			// and minCreateFlags create no options button.
			if ((dialogCreateFlags & DialogCreateFlags.OptionsButton) != 0)
			{
				this.btnOptions = new Infragistics.Win.Misc.UltraButton();

				Infragistics.Win.Appearance appearance130 = new Infragistics.Win.Appearance();
				appearance130.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)),
					((System.Byte)(238)),
					((System.Byte)(248)));
				appearance130.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)),
					((System.Byte)(170)),
					((System.Byte)(200)));
				appearance130.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
				appearance130.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
				appearance130.Image = Brivelin.CyGUI.ResourceHelper.LoadBitmap("btnMore.View.bmp");
				appearance130.ImageHAlign = Infragistics.Win.HAlign.Center;
				appearance130.ImageVAlign = Infragistics.Win.VAlign.Middle;
				this.btnOptions.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
				this.btnOptions.Appearance = appearance130;
				this.btnOptions.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
				this.btnOptions.ImageSize = new System.Drawing.Size(24, 16);
				this.btnOptions.ImageTransparentColor = System.Drawing.Color.Magenta;
				this.btnOptions.Location = new System.Drawing.Point(left, top);
				this.btnOptions.Name = "btnMore.View.bmp";
				this.btnOptions.Size = new System.Drawing.Size(32, 24);
				this.btnOptions.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
				this.btnOptions.TabIndex = tabIndex++;

				tips.SetToolTip(this.btnOptions, ResourceHelper.GetString("btnOptions.tip"));

				this.buttonGroup.Controls.Add(this.btnOptions);
				top -= buttonSize + gap;
				this.minimumDialogHeight += buttonSize + gap;
			}
		}

		/// <summary>
		/// Gets the focused control of a collection, searching group boxes too.
		/// </summary>
		private Control GetFocusedControl(System.Windows.Forms.Control.ControlCollection controls
			)
		{
			foreach (Control control in controls)
			{
				// Only System.Windows.Forms.GroupBox containers are searched into, recursively;
				// controls inside other container types are not found.
				if (control is GroupBox)
				{
					Control returningControl = GetFocusedControl(((GroupBox)control).Controls);
					if (returningControl != null)
					{
						return returningControl;
					}
				}

				// A GroupBox is itself checked after its children.
				if (control.Focused == true)
				{
					return control;
				}
			}
			// Null when nothing in the collection or its group boxes holds focus.
			return null;
		}
		#endregion

		#region Help-related

		/// <summary>
		/// Gets the help file of this dialog.
		/// </summary>
		public string HelpFile
		{
			get
			{
				// When this dialog is a CyPageDialog, the help file comes from the selected page's
				// dialog page if that page implements ICyDialogHelpProvider.
				CyPageDialog cyPageDialog = this as CyPageDialog;
				if (cyPageDialog != null)
				{
					// PageContainer is dereferenced without a check, so it must exist whenever
					// HelpFile is read on a CyPageDialog.
					CyPageNode cyPageNode = cyPageDialog.PageContainer.SelectedPageNode;
					if (cyPageNode != null)
					{
						CyDialogPage cyDialogPage = cyPageNode.DialogPage;
						if (cyDialogPage != null)
						{
							ICyDialogHelpProvider xhelpProvider = cyDialogPage as ICyDialogHelpProvider;
							if (xhelpProvider != null)
							{
								return xhelpProvider.HelpFile;
							}
						}
					}
				}
				// Any missing link in that chain, whether no selected node, no page or a page
				// without the interface, falls back to the global help file path.
				return GlobalConfig.HelpFilePath;
			}
		}

		/// <summary>
		/// Gets the help page of this dialog.
		/// </summary>
		public virtual string HelpPage
		{
			// An empty page makes HtmlPage help fall back to the table of contents unless an
			// override returns a topic.
			get { return ""; }
		}
		
		/// <summary>
		/// Gets the type of help contained in this dialog.
		/// </summary>
		public virtual DialogHelpType HelpType
		{
			// Returns the protected helpType field; if no derived dialog sets it, it keeps the
			// enum's default value and the help switch handles it like any other value.
			get { return this.helpType; }
		}
		#endregion


		#region Windows Form Designer generated code

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.Windows.Forms.ToolTip tips = new System.Windows.Forms.ToolTip();

		/// <summary>
		/// Used to group the buttons.
		/// </summary>
		private Infragistics.Win.Misc.UltraGroupBox buttonGroup;


		/// <summary>
		/// Used to identify the 'OK' button.
		/// </summary>
		private Infragistics.Win.Misc.UltraButton btnOK;

		/// <summary>
		/// Used to identify the 'Cancel' button.
		/// </summary>
		private Infragistics.Win.Misc.UltraButton btnCancel;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Used as a flag to determine whether or not this is the first 
		/// activation event
		/// </summary>
		private bool isActivationFirst = true;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Components in the designer container and the tooltip are disposed here. The tooltip and the
			// dynamic buttons are not part of that container.
			if( disposing && components != null )
			{
				components.Dispose();
			}
			if( disposing && tips != null )
			{
				tips.Dispose();
			}
			// base.Dispose also disposes the form's child controls, which include buttonGroup and
			// the dynamic buttons added to it.
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Builds buttonGroup holding OK and Cancel, reads most sizes, positions and flags from the
		/// resources of CyBaseDialog, and attaches the Activated, Closed, Closing, Load and
		/// VisibleChanged handlers; BeginInit and SuspendLayout are paired with EndInit and
		/// ResumeLayout at the end so layout runs once after all properties are set.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(CyBaseDialog));
			this.buttonGroup = new Infragistics.Win.Misc.UltraGroupBox();
			this.btnOK = new Infragistics.Win.Misc.UltraButton();
			this.btnCancel = new Infragistics.Win.Misc.UltraButton();
			((System.ComponentModel.ISupportInitialize)(this.buttonGroup)).BeginInit();
			this.buttonGroup.SuspendLayout();
			this.SuspendLayout();
			// 
			// buttonGroup
			// 
			this.buttonGroup.AccessibleDescription = resources.GetString("buttonGroup.AccessibleDescription");
			this.buttonGroup.AccessibleName = resources.GetString("buttonGroup.AccessibleName");
			this.buttonGroup.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("buttonGroup.Anchor")));
			Infragistics.Win.Appearance appearance111 = new Infragistics.Win.Appearance();
			appearance111.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)), ((System.Byte)(238)), ((System.Byte)(248)));
			appearance111.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)), ((System.Byte)(170)), ((System.Byte)(200)));
			appearance111.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance111.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
			this.buttonGroup.Appearance = appearance111;
			this.buttonGroup.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonGroup.BackgroundImage")));
			this.buttonGroup.BorderStyle = Infragistics.Win.Misc.GroupBoxBorderStyle.RoundedEtched;
			this.buttonGroup.Controls.Add(this.btnOK);
			this.buttonGroup.Controls.Add(this.btnCancel);
			this.buttonGroup.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("buttonGroup.Dock")));
			this.buttonGroup.Enabled = ((bool)(resources.GetObject("buttonGroup.Enabled")));
			this.buttonGroup.Font = ((System.Drawing.Font)(resources.GetObject("buttonGroup.Font")));
			this.buttonGroup.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("buttonGroup.ImeMode")));
			this.buttonGroup.Location = ((System.Drawing.Point)(resources.GetObject("buttonGroup.Location")));
			this.buttonGroup.Name = "buttonGroup";
			this.buttonGroup.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("buttonGroup.RightToLeft")));
			this.buttonGroup.Size = ((System.Drawing.Size)(resources.GetObject("buttonGroup.Size")));
			this.buttonGroup.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.buttonGroup.TabIndex = ((int)(resources.GetObject("buttonGroup.TabIndex")));
			this.buttonGroup.Text = resources.GetString("buttonGroup.Text");
			this.buttonGroup.Visible = ((bool)(resources.GetObject("buttonGroup.Visible")));
			// 
			// btnOK
			// 
			this.btnOK.AccessibleDescription = resources.GetString("btnOK.AccessibleDescription");
			this.btnOK.AccessibleName = resources.GetString("btnOK.AccessibleName");
			this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btnOK.Anchor")));
			Infragistics.Win.Appearance appearance112 = new Infragistics.Win.Appearance();
			appearance112.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)), ((System.Byte)(238)), ((System.Byte)(248)));
			appearance112.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)), ((System.Byte)(170)), ((System.Byte)(200)));
			appearance112.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
			appearance112.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
			appearance112.Image = resources.GetObject("appearance112.Image");
			appearance112.ImageHAlign = Infragistics.Win.HAlign.Center;
			appearance112.ImageVAlign = Infragistics.Win.VAlign.Middle;
			this.btnOK.Appearance = appearance112;
			this.btnOK.AutoSize = ((bool)(resources.GetObject("btnOK.AutoSize")));
			this.btnOK.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btnOK.BackgroundImage")));
			this.btnOK.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
			this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.btnOK.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btnOK.Dock")));
			this.btnOK.Enabled = ((bool)(resources.GetObject("btnOK.Enabled")));
			this.btnOK.Font = ((System.Drawing.Font)(resources.GetObject("btnOK.Font")));
			this.btnOK.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
			this.btnOK.ImageSize = new System.Drawing.Size(24, 16);
			this.btnOK.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.btnOK.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btnOK.ImeMode")));
			this.btnOK.Location = ((System.Drawing.Point)(resources.GetObject("btnOK.Location")));
			this.btnOK.Name = "btnOK";
			this.btnOK.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btnOK.RightToLeft")));
			this.btnOK.Size = ((System.Drawing.Size)(resources.GetObject("btnOK.Size")));
			this.btnOK.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.btnOK.TabIndex = ((int)(resources.GetObject("btnOK.TabIndex")));
			this.btnOK.Text = resources.GetString("btnOK.Text");
			this.btnOK.Visible = ((bool)(resources.GetObject("btnOK.Visible")));
			this.btnOK.Click += new System.EventHandler(this.ok_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.AccessibleDescription = resources.GetString("btnCancel.AccessibleDescription");
			this.btnCancel.AccessibleName = resources.GetString("btnCancel.AccessibleName");
			this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btnCancel.Anchor")));
			Infragistics.Win.Appearance appearance113 = new Infragistics.Win.Appearance();
			appearance113.BackColor = System.Drawing.Color.FromArgb(((System.Byte)(228)), ((System.Byte)(238)), ((System.Byte)(248)));
			appearance113.BackColor2 = System.Drawing.Color.FromArgb(((System.Byte)(140)), ((System.Byte)(170)), ((System.Byte)(200)));
			appearance113.BackGradientAlignment = Infragistics.Win.GradientAlignment.Form;
			appearance113.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
			appearance113.Image = resources.GetObject("appearance113.Image");
			appearance113.ImageHAlign = Infragistics.Win.HAlign.Center;
			appearance113.ImageVAlign = Infragistics.Win.VAlign.Middle;
			this.btnCancel.Appearance = appearance113;
			this.btnCancel.AutoSize = ((bool)(resources.GetObject("btnCancel.AutoSize")));
			this.btnCancel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btnCancel.BackgroundImage")));
			this.btnCancel.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPButton;
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btnCancel.Dock")));
			this.btnCancel.Enabled = ((bool)(resources.GetObject("btnCancel.Enabled")));
			this.btnCancel.Font = ((System.Drawing.Font)(resources.GetObject("btnCancel.Font")));
			this.btnCancel.UseHotTracking = Infragistics.Win.DefaultableBoolean.True;
			this.btnCancel.ImageSize = new System.Drawing.Size(24, 16);
			this.btnCancel.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.btnCancel.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btnCancel.ImeMode")));
			this.btnCancel.Location = ((System.Drawing.Point)(resources.GetObject("btnCancel.Location")));
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btnCancel.RightToLeft")));
			this.btnCancel.Size = ((System.Drawing.Size)(resources.GetObject("btnCancel.Size")));
			this.btnCancel.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.btnCancel.TabIndex = ((int)(resources.GetObject("btnCancel.TabIndex")));
			this.btnCancel.Text = resources.GetString("btnCancel.Text");
			this.btnCancel.Visible = ((bool)(resources.GetObject("btnCancel.Visible")));
			this.btnCancel.Click += new System.EventHandler(this.cancel_Click);
			// 
			// CyBaseDialog
			// 
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
			this.Controls.Add(this.buttonGroup);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.MaximizeBox = false;
			this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
			this.MinimizeBox = false;
			this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
			this.Name = "CyBaseDialog";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.ShowInTaskbar = false;
			this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
			this.Text = resources.GetString("$this.Text");
			this.Activated += new System.EventHandler(this.CyBaseDialog_Activated);
			this.Closed += new System.EventHandler(this.CyBaseDialog_Closed);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.CyBaseDialog_Closing);
			this.Load += new System.EventHandler(this.CyBaseDialog_Load);
			this.VisibleChanged += new System.EventHandler(this.CyBaseDialog_VisibleChanged);
			((System.ComponentModel.ISupportInitialize)(this.buttonGroup)).EndInit();
			this.buttonGroup.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
		#endregion
	}
}
