/*
 * Drop-down button that shows a casement's filling as caption text and opens a
 * CasementFillingControl in a popup for editing. The popup control is created on the first opening
 * and reused afterwards. Each opening hands it the current casement, then calls InitializeContent
 * before InitializeData so the material lists are filled before indices are selected. Changes made
 * in the popup update the caption and are passed on as this control's own FillingChanged event.
 * Values given to InitializeContent and Casement before the popup exists are kept and applied on
 * the next opening.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Brivelin.CyGUI;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Collections;
using Brivelin.CyAEC.Materials;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.OpeningConstruction;

using Brivelin.CyAEC.Controls.OpeningConstruction;

namespace Brivelin.CyAEC.Controls.OpeningConstruction
{
	/// <summary>
	/// Allows editing of filling parameters of a casement.
	/// </summary>
	[ToolboxItem( true )]
	[DefaultEvent( "FillingChanged")]
	public class CasementFillingEditor : System.Windows.Forms.UserControl
	{
		public CasementFillingEditor()
		{
			this.InitializeComponent();
			// Links the popup container to the button; the popup's Opening and Opened handlers do
			// the rest.
			this.filling_button.PopupItem = this.filling_popup;
		}

		protected override void Dispose( bool disposing )
		{
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
				// The popup control is created on demand and is never added to components, so it
				// is disposed separately here.
				if (this.fillingControl != null)
				{
					this.fillingControl.Dispose();
					this.fillingControl = null;
				}
			}
			base.Dispose( disposing );
		}

		#region Events
		/// <summary>
		/// Occurs when the user changed one of the filling parameters.
		/// </summary>
		[Description( "Occurs when the user changed one of the filling parameters.")]
		public event EventHandler FillingChanged;

		#endregion

		#region Public Methods
		/// <summary>
		/// Stores the properties for later openings and, if the popup already exists, refreshes its
		/// material lists now; null is passed on and disables the lists there.
		/// </summary>
		public void InitializeContent( OpeningConstructionProperties constructionProperties )
		{
			this.constructionProperties = constructionProperties;
			if (this.fillingControl != null) this.fillingControl.InitializeContent( constructionProperties );

		}
		#endregion

		#region Public Properties
		[Browsable( false )]
		[DesignerSerializationVisibility( System.ComponentModel.DesignerSerializationVisibility.Hidden )]
		public Casement Casement
		{
			get 
			{
				return this.casement;
			}
			set 
			{
				// The caption is refreshed right away, but the popup control receives the new
				// casement only at its next opening.
				this.casement = value;
				this.UpdateCaption();
			}
		}
		
		#endregion

		#region EventHandler
		/// <summary>
		/// Handlers are subscribed only when the control is created, so repeated openings do not
		/// attach them twice.
		/// </summary>
		private void filling_popup_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (this.fillingControl == null)
			{
				this.fillingControl = new CasementFillingControl();

				this.fillingControl.BorderStyle = BorderStyle.FixedSingle;
				this.fillingControl.Casement = this.casement;
				this.fillingControl.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FillingControl_KeyDown);
				this.fillingControl.FillingChanged += new System.EventHandler(this.FillingControl_FillingChanged);
				this.filling_popup.PopupControl = this.fillingControl;
			}
			else
			{
				this.fillingControl.Casement = this.casement;
			}

			// InitializeData selects material indices in the lists that InitializeContent has just
			// filled, so these two calls must stay in this order.
			this.fillingControl.InitializeContent( this.constructionProperties );
			this.fillingControl.InitializeData();
		}

		private void filling_popup_Opened(object sender, System.EventArgs e)
		{
			UltraPopupControlContainer popup = sender as UltraPopupControlContainer;

			// Gives the popup keyboard focus unless focus is already somewhere inside it.
			if (popup != null && popup.PopupControl != null && !popup.PopupControl.ContainsFocus)
				popup.PopupControl.Focus();
		}

		private void FillingControl_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			// Escape closes the popup; other keys are ignored here.
			if (e.KeyCode == Keys.Escape) 
				this.filling_popup.Close();
		}

		private void FillingControl_FillingChanged(object sender, System.EventArgs e)
		{
			this.UpdateCaption();
			this.FireFillingChanged();
		}
		#endregion

		#region Private Methods
		protected virtual void FireFillingChanged()
		{
			 if (this.FillingChanged != null) this.FillingChanged(this, EventArgs.Empty);
		}
	
		/// <summary>
		/// With no casement the caption keeps its previous text. Otherwise a format string combines
		/// a label with the filling text, using one resource for a null filling and another for any
		/// non-null filling.
		/// </summary>
		private void UpdateCaption()
		{
			if (this.casement == null) return;
			
			string filling_text;
			if (this.casement.Filling == null)
				filling_text = ResourceHelper.GetString( A.PP.L(0x3f73) );
			else if (this.casement.Filling is Brivelin.CyAEC.Elements.OpeningConstruction.FillingSolid )
			{
				filling_text = ResourceHelper.GetString( A.PP.L(0x3fd0) );
			}
			else
				filling_text = ResourceHelper.GetString( A.PP.L(0x3fd0) );

			this.filling_button.Text = string.Format( A.PP.L(0x134f9), ResourceHelper.GetString( A.PP.L(0x3f5e) ), filling_text );
		}
		#endregion

		#region Component Designer generated code
		private Infragistics.Win.Misc.UltraDropDownButton filling_button;
		private UltraPopupControlContainer filling_popup;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;
		
		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CasementFillingEditor));
			this.filling_button = new Infragistics.Win.Misc.UltraDropDownButton();
			this.filling_popup = new Infragistics.Win.Misc.UltraPopupControlContainer(this.components);
			this.SuspendLayout();
			// 
			// filling_button
			// 
			this.filling_button.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Button;
			resources.ApplyResources(this.filling_button, A.PP.L(0x89e1));
			this.filling_button.Name = A.PP.L(0x89e1);
			this.filling_button.Style = Infragistics.Win.Misc.SplitButtonDisplayStyle.DropDownListOnly;
			this.filling_button.WrapText = false;
			// 
			// filling_popup
			// 
			this.filling_popup.Opened += new System.EventHandler(this.filling_popup_Opened);
			this.filling_popup.Opening += new System.ComponentModel.CancelEventHandler(this.filling_popup_Opening);
			// 
			// CasementFillingEditor
			// 
			this.Controls.Add(this.filling_button);
			this.Name = A.PP.L(0x1350a);
			resources.ApplyResources(this, A.PP.L(0x12f8));
			this.ResumeLayout(false);
		}
		#endregion

		#endregion
	
		#region variables
		/// <summary>
		/// May be null; it is passed to the popup control on every opening.
		/// </summary>
		private Brivelin.CyAEC.Elements.OpeningConstruction.OpeningConstructionProperties constructionProperties;
		private Brivelin.CyAEC.Elements.OpeningConstruction.Casement casement;
		/// <summary>
		/// Null until the popup first opens, and again after disposal.
		/// </summary>
		private CasementFillingControl fillingControl;
		#endregion
	}
}
