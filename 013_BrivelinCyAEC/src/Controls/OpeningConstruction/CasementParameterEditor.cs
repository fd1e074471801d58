/*
 * A drop-down button whose popup edits a Casement through a CasementParameterControl. The popup
 * control is created on the first Opening and given the current casement then, and on every later
 * opening. Adjust runs before the popup is shown, and AdjustEditors and focus handling run once it
 * has opened. ParameterChanged from the popup is raised again by this editor, and Escape closes
 * the popup.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyAEC.Elements.OpeningConstruction;
using Infragistics.Win.Misc;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyAEC.Controls.OpeningConstruction
{

	[System.ComponentModel.ToolboxItem(true)]
	[System.ComponentModel.DefaultEvent("ParameterChanged")]
	public class CasementParameterEditor : System.Windows.Forms.UserControl
	{
		private Brivelin.CyAEC.Elements.OpeningConstruction.Casement casement;
		private Brivelin.CyAEC.Controls.OpeningConstruction.CasementParameterControl casementParameterControl;
		private Infragistics.Win.Misc.UltraDropDownButton ultraDropDownButton;
		private Infragistics.Win.Misc.UltraPopupControlContainer ultraPopupControlContainer;
		private System.ComponentModel.IContainer components;

		#region Constructor and Destructor
		public CasementParameterEditor()
		{
			InitializeComponent();
			// Connects the button to the popup container so that pressing it opens the popup; this
			// must follow InitializeComponent, which creates both fields.
			ultraDropDownButton.PopupItem = ultraPopupControlContainer;
		}
		#endregion // Constructor and Destructor

		#region Dispose
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
				// The popup control is not part of the components container, so it is disposed
				// explicitly.
				if(casementParameterControl != null)
					casementParameterControl.Dispose();
			}
			base.Dispose( disposing );
		}
		#endregion

		[Description("Occurs when the user changed one of the parameters.")]
		public event EventHandler ParameterChanged
		{
			add{ParameterChangedEvent = (EventHandler)System.Delegate.Combine(ParameterChangedEvent, value);}
			remove{ParameterChangedEvent = (EventHandler)System.Delegate.Remove(ParameterChangedEvent, value);}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public Brivelin.CyAEC.Elements.OpeningConstruction.Casement Casement
		{
			get
			{
				return casement;
			}
			set
			{
				// Only stored here; the popup control receives the new value at its next Opening.
				casement = value;
			}
		}

		#region When the popup is shown
		/// <summary>
		/// On later openings only the casement is handed over again, so a Casement assigned between
		/// openings is what the popup edits. Adjust runs here so that size and layout are right
		/// before the popup appears.
		/// </summary>
		private void ultraPopupControlContainer_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (casementParameterControl == null)
			{
				casementParameterControl = new CasementParameterControl();
				casementParameterControl.Casement = casement;

				casementParameterControl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
				casementParameterControl.KeyDown += new KeyEventHandler(casementParameterControl_KeyDown);
				casementParameterControl.ParameterChanged += new EventHandler(casementParameterControl_ParameterChanged);
				ultraPopupControlContainer.PopupControl = casementParameterControl;
			}
			else
				casementParameterControl.Casement = casement;

			casementParameterControl.Adjust();
		}

		/// <summary>
		/// Focus is moved into the popup so that key presses reach the KeyDown handler, which
		/// closes the popup on Escape.
		/// </summary>
		private void ultraPopupControlContainer_Opened(object sender, System.EventArgs e)
		{
			if (casementParameterControl != null)
				casementParameterControl.AdjustEditors();

			UltraPopupControlContainer popup = sender as UltraPopupControlContainer;

			if (popup != null)
			{
				if (popup.PopupControl != null)
				{
					if (!popup.PopupControl.ContainsFocus)
						popup.PopupControl.Focus();
				}
			}
		}

		private void casementParameterControl_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
				ultraPopupControlContainer.Close();
		}
		#endregion // When the popup is shown

		/// <summary>
		/// Raised again with this editor as the sender, so clients subscribe only to the editor.
		/// </summary>
		private void casementParameterControl_ParameterChanged(object sender, EventArgs e)
		{
			FireParameterChanged();
		}

		/// <summary>
		/// Notifies the client that the parameters have been changed.
		/// </summary>
		protected virtual void FireParameterChanged()
		{
			if (ParameterChangedEvent != null)
				ParameterChangedEvent(this, EventArgs.Empty);
		}

		private System.EventHandler ParameterChangedEvent;

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CasementParameterEditor));
			this.ultraDropDownButton = new Infragistics.Win.Misc.UltraDropDownButton();
			this.ultraPopupControlContainer = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
			this.SuspendLayout();
			// 
			// ultraDropDownButton
			// 
			this.ultraDropDownButton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button;
			resources.ApplyResources(this.ultraDropDownButton, "ultraDropDownButton");
			this.ultraDropDownButton.Name = "ultraDropDownButton";
			this.ultraDropDownButton.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownButtonOnly;
			this.ultraDropDownButton.WrapText = false;
			// 
			// ultraPopupControlContainer
			// 
			this.ultraPopupControlContainer.Opened += new System.EventHandler(this.ultraPopupControlContainer_Opened);
			this.ultraPopupControlContainer.Opening += new System.ComponentModel.CancelEventHandler(this.ultraPopupControlContainer_Opening);
			// 
			// CasementParameterEditor
			// 
			this.Controls.Add(this.ultraDropDownButton);
			this.Name = "CasementParameterEditor";
			resources.ApplyResources(this, "$this");
			this.ResumeLayout(false);

		}
		#endregion


	}
}
