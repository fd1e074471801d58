namespace Brivelin.CyGUI.Controls
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using Brivelin.CyGUI.Drawing;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Resources;
	using Infragistics.Win;
	using Infragistics.Win.Misc;

	/// <summary>
	/// The TextDataSelector class provides text style settings
	/// to be used within the property grid.
	/// </summary>
	[ToolboxItem(true)]
	[DefaultEvent("TextDataChanged")]
	public class TextDataSelector : UserControl
	{
		#region Constructors

		/// <summary>
		/// Initializes a new instance of the TextDataSelector class.
		/// </summary>
		public TextDataSelector()
		{
			this.InitializeComponent();

			// The drop-down button opens this container; the container's Opening handler builds
			// the editor each time it opens.
			this.popup.PopupItem = this.popupContainer;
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
				if ( this.client != null )
					this.client.Dispose();
			}
			base.Dispose (disposing);
		}
		#endregion // Overrides

		#region Events
		/// <summary>
		/// Occurs when the user changed the text settings.
		/// </summary>
		[Description("Occurs when the user changed the text settings.")]
		public event TextDataChangedEventHandler TextDataChanged;
		#endregion // Events

		#region Properties
		/// <summary>
		/// Gets or sets the text style.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public TextData TextData
		{
			get { return this.data; }
			set
			{
				this.data = value;

				// Update preview if already created
				if( this.popup != null )
				{
					// Assumes data is non-null; setting TextData to null throws here because popup
					// exists after construction.
					this.popup.Font = this.data.CreateFont();
					this.popup.Text = this.data.CreateSampleText();
				}
				// Client created
				if( this.client != null )
				{
					// Update it
					this.FireTextDataChanged(new TextDataChangedEventArgs(this.data));
				}
			}
		}
		[Browsable(false)]
		public bool TextPositionControlsEnabled
		{
			get { return this.textPositionControlsEnabled; }
			set
			{
				if (this.textPositionControlsEnabled != value)
				{
					this.textPositionControlsEnabled = value;

					if (this.client != null)
						this.client.TextPositionControlsEnabled = value;
				}
			}
		}
		#endregion // Properties

		#region Event Handler
		/// <summary>
		/// Handles the show dropdown event.
		/// </summary>
		/// <param name="sender">Event source.</param>
		/// <param name="e">Event argument.</param>
		private void HandlePopupOpening(object sender, CancelEventArgs e)
		{
			// A fresh editor is built on every opening so it starts from the current data; the
			// previous one is disposed first.
			if( this.client != null )
			{
				this.client.Dispose();
			}

			this.client = new TextDataControl();
			this.client.Data = this.data;
			this.client.BorderStyle = BorderStyle.FixedSingle;
			this.client.TextPositionControlsEnabled = this.textPositionControlsEnabled;
			this.client.KeyDown += this.HandleKeyDown;
			// Edits in the editor flow back through ControlTextDataChanged into TextData and are
			// then re-raised.
			this.client.DataChanged += new TextDataChangedEventHandler(this.ControlTextDataChanged);
			this.popupContainer.PopupControl = this.client;
		}

		/// <summary>
		/// Handles the show dropdown event.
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

					// With desktop composition on, the popup is repainted once it is open.
					if (SystemConfig.IsDwmCompositionEnabled)
						popup.PopupControl.Refresh();
				}
			}
		}

		/// <summary>
		/// Handles data changes in individual controls.
		/// </summary>
		/// <param name="sender">Sender</param>
		/// <param name="e">Arguments</param>
		private void ControlTextDataChanged(object sender, TextDataChangedEventArgs e)
		{
			// Setting TextData raises TextDataChanged once because client is set, and the next
			// line raises it again, so subscribers see each edit twice.
			this.TextData = e.TextData;

			this.FireTextDataChanged(e);
		}

		/// <summary>
		/// Handles the escape key and forwards others to their destination.
		/// </summary>
		/// <param name="sender">Event source.</param>
		/// <param name="e">Event argument.</param>
		private void HandleKeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				// Escape closes the popup; other keys are ignored here.
				this.popupContainer.Close();
			}
		}
		#endregion // Event Handler

		#region Implementation
		/// <summary>
		/// Fires the TextDataChanged event.
		/// </summary>
		/// <param name="e">Event argument.</param>
		protected virtual void FireTextDataChanged(TextDataChangedEventArgs e)
		{
			// Fire Event
			if (this.TextDataChanged != null)
			{
				this.TextDataChanged(this, e);
			}
		}

		/// <summary>
		/// Sets up the component.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TextDataSelector));
			this.popup = new UltraDropDownButton();
			this.popupContainer = new UltraPopupControlContainer(this.components);
			this.SuspendLayout();
			// 
			// popup
			// 
			this.popup.ButtonStyle = UIElementButtonStyle.Button;
			resources.ApplyResources(this.popup, "button");
			this.popup.Name = "button";
			this.popup.Style = SplitButtonDisplayStyle.DropDownButtonOnly;
			this.popup.WrapText = false;
			// 
			// popupContainer
			// 
			this.popupContainer.Opening += new CancelEventHandler(this.HandlePopupOpening);
			this.popupContainer.Opened += new EventHandler(this.HandlePopupOpened);
			// 
			// TextDataSelector
			// 
			this.Controls.Add(this.popup);
			this.Name = "TextDataSelector";
			resources.ApplyResources(this, "$this");
			this.ResumeLayout(false);
		}
		#endregion // Implementation

		#region Fields
		/// <summary>
		/// Text style.
		/// </summary>
		private TextData data;

		/// <summary>
		/// Popup client control.
		/// </summary>
		private TextDataControl client;

		/// <summary>
		/// Drop down button showing the sample text.
		/// </summary>
		private UltraDropDownButton popup;

		/// <summary>
		/// Popup container.
		/// </summary>
		private UltraPopupControlContainer popupContainer;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private IContainer components;

		/// <summary>
		/// Whether the text position controls are enabled.
		/// </summary>
		private bool textPositionControlsEnabled = true;
		#endregion // Fields
	}
}
