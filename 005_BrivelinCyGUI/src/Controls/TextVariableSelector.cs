namespace Brivelin.CyGUI.Controls
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Drawing;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Resources;
	using Infragistics.Win;
	using Infragistics.Win.Misc;

	/// <summary>
	/// The TextVariableSelector class provides text variable selection.
	/// </summary>
	[DefaultEvent("TextVariableInsert")]
	[ToolboxItem(true)]
	public class TextVariableSelector : UserControl
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the TextVariableSelector class.
		/// </summary>
		public TextVariableSelector()
		{
			this.InitializeComponent();

			this.button.PopupItem = this.popupContainer;

			// Before any popup exists, the button shows the first global text variable, if there
			// is one.
			this.UpdateDropDownText();
		}
		#endregion // Constructors

		#region Overrides
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if( disposing )
			{
				if ( this.components != null )
				{
					this.components.Dispose();
				}
				if ( this.list != null )
					this.list.Dispose();
			}
			base.Dispose (disposing);
		}
		#endregion // Overrides

		#region Events

		/// <summary>
		/// Occurs when the user pushed the button to insert the selected text variable.
		/// </summary>
		[Description("Occurs when the user pushed the button to insert the selected text variable.")]
		public event TextVariableInsertEventHandler TextVariableInsert;
		#endregion // Events

		#region Event Handler
		/// <summary>
		/// Handles the show dropdown event.
		/// </summary>
		/// <param name="sender">Event source.</param>
		/// <param name="e">Event argument.</param>
		private void HandlePopupOpening(object sender, CancelEventArgs e)
		{
			// Create variable list
			if (this.list == null)
			{
				// The list is built once on first opening; variables added to
				// DrawUtil.GlobalTextVariables afterwards never appear in it.
				this.list = new ListBox();
				// Matches the control's width, with a fixed client height of 300 pixels.
				this.list.ClientSize = new Size(this.Bounds.Width, 300);
				this.list.HorizontalScrollbar = false;

				// Add text variables
				foreach (TextVariable textVariable in DrawUtil.GlobalTextVariables)
				{
					// List positions match indexes in GlobalTextVariables; GetSelectedTextVariable
					// depends on this order.
					this.list.Items.Add(textVariable.Name);
				}

				this.list.KeyDown += this.HandleListKeyDown;
				// A single click also closes the popup, so one click picks a variable.
				this.list.Click += this.HandleListDoubleClick;
				this.list.DoubleClick += this.HandleListDoubleClick;
				this.popupContainer.PopupControl = this.list;
			}
		}

		/// <summary>
		/// Forces the close of the list when the user selects an element with the mouse.
		/// </summary>
		/// <param name="sender">Event source.</param>
		/// <param name="e">Event argument.</param>
		private void HandleListDoubleClick(object sender, EventArgs e)
		{
			this.popupContainer.Close();
		}

		/// <summary>
		/// Handles the escape key for the popup list.
		/// </summary>
		/// <param name="sender">Event source.</param>
		/// <param name="e">Event argument.</param>
		private void HandleListKeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.popupContainer.Close();
			}
		}

		/// <summary>
		/// Handles the open of the variable combo box.
		/// </summary>
		/// <param name="sender">Event source.</param>
		/// <param name="e">Event argument.</param>
		private void HandlePopupOpened(object sender, EventArgs e)
		{
			UltraPopupControlContainer popup = sender as UltraPopupControlContainer;
			if( popup != null )
			{
				// Focus the popup control.
				if( popup.PopupControl != null )
				{
					if (!popup.PopupControl.ContainsFocus)
						popup.PopupControl.Focus();
				}
			}
		}

		/// <summary>
		/// Handles the close of the variable combo box.
		/// </summary>
		/// <param name="sender">Event source.</param>
		/// <param name="e">Event argument.</param>
		private void HandlePopupClosed(object sender, EventArgs e)
		{
			// After the popup closes, the button caption follows the new selection.
			this.UpdateDropDownText();
		}

		/// <summary>
		/// Handles the insert operation.
		/// </summary>
		/// <param name="sender">Event source.</param>
		/// <param name="e">Event argument.</param>
		private void HandleInsertClick(object sender, EventArgs e)
		{
			// Pressing the button inserts the variable shown in its caption, or the first variable
			// if nothing is selected.
			TextVariable selectedTextVariable = this.GetSelectedTextVariable();

			if (selectedTextVariable == null)
				return;

			if (this.TextVariableInsert != null)
				this.TextVariableInsert(this, new TextVariableInsertEventArgs(selectedTextVariable));
		}
		#endregion // Event Handler

		#region Implementation

		/// <summary>
		/// Fires the TextVariableInsert event.
		/// </summary>
		/// <param name="e">Event argument.</param>
		protected virtual void FireTextVariableInsert(TextVariableInsertEventArgs e)
		{
			// Fire Event
			if (this.TextVariableInsert != null)
			{
				this.TextVariableInsert(this, e);
			}
		}

		/// <summary>
		/// Fetches the selected text variable from the list.
		/// </summary>
		/// <returns>Selected text variable</returns>
		private TextVariable GetSelectedTextVariable()
		{
			// Falls back to index 0 when no list exists yet or nothing is selected (SelectedIndex
			// -1).
			int listIndex = 0;

			if (this.list != null)
				listIndex = this.list.SelectedIndex;

			if (listIndex < 0)
				listIndex = 0;

			// Returns null when there are no global variables, or when the list holds more entries
			// than the collection now does.
			if (DrawUtil.GlobalTextVariables.Count < 1 || listIndex >= DrawUtil.GlobalTextVariables.Count)
				return null;

			return DrawUtil.GlobalTextVariables[listIndex];
		}

		/// <summary>
		/// Updates the drop down text.
		/// </summary>
		private void UpdateDropDownText()
		{
			TextVariable selectedTextVariable = this.GetSelectedTextVariable();

			if (selectedTextVariable != null)
				this.button.Text = selectedTextVariable.Name;
		}

		/// <summary>
		/// Sets up the component.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TextVariableSelector));
			this.button = new UltraDropDownButton();
			this.popupContainer = new UltraPopupControlContainer(this.components);
			this.SuspendLayout();
			// 
			// button
			// 
			this.button.ButtonStyle = UIElementButtonStyle.Button;
			resources.ApplyResources(this.button, "button");
			this.button.Name = "button";
			this.button.WrapText = false;
			this.button.Click += new EventHandler(this.HandleInsertClick);
			// 
			// popupContainer
			// 
			this.popupContainer.Opened += new EventHandler(this.HandlePopupOpened);
			this.popupContainer.Opening += new CancelEventHandler(this.HandlePopupOpening);
			this.popupContainer.Closed += new EventHandler(this.HandlePopupClosed);
			// 
			// TextVariableSelector
			// 
			this.Controls.Add(this.button);
			this.Name = "TextVariableSelector";
			resources.ApplyResources(this, "$this");
			this.ResumeLayout(false);
		}
		#endregion // Implementation

		#region Fields
		/// <summary>
		/// Popup list of text variables.
		/// </summary>
		private ListBox list;

		/// <summary>
		/// Drop down button.
		/// </summary>
		private UltraDropDownButton button;

		/// <summary>
		/// Popup container.
		/// </summary>
		private UltraPopupControlContainer popupContainer;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private IContainer components;
		#endregion // Fields
	}
}
