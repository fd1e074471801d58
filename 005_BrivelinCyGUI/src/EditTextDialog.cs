using System;
using System.ComponentModel;
using System.Resources;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;


namespace Brivelin.CyGUI {
	public class
	EditTextDialog : CyDialog
	{
		private System.Windows.Forms.Label label;
		private	System.Windows.Forms.TextBox txtValue;
		private System.ComponentModel.IContainer components;


		public
		EditTextDialog() : base( DialogCreateFlags.HelpButton )
		{
			//
			// The InitializeComponent() call is required for Windows Forms designer support.
			//
			InitializeComponent();

			initiallyFocusedControl = txtValue;
		}

		public
		EditTextDialog( string initialValue ) : this()
		{
			txtValue.Text = initialValue;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void
		Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		public string Title
		{
			set
			{
				this.Text = value;
			}
		}

		public string Description
		{
			set
			{
				label.Text = value;
			}
		}

		public string CurrentValue
		{
			get
			{
				return txtValue.Text;
			}
		}

		/*-----------------------------------------------------
			CyDialog interface
		-----------------------------------------------------*/
		protected override UpdateDialogDataResult
		UpdateDialogData( bool updateDialogData )
		{
			if ( updatingDialogData )
			{
				return UpdateDialogDataResult.NoOperation;
			}

			updatingDialogData = true;

			UpdateDialogDataResult result;
			if ( updateDialogData )
			{
				result = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				result = UpdateDialogDataResult.DialogUpdated;
			}
			
			updatingDialogData = false;
			return result;
		}

		/*-----------------------------------------------------
			CyDialog events
		-----------------------------------------------------*/
		protected override void
		OnFinishingDialog( object sender, CyFinishDialogEventArgs e )
		{
			base.OnFinishingDialog( sender, e );
			if ( e.Result != DialogResult.OK )
			{
				return;
			}

			if ( UpdateDialogData( true ) != UpdateDialogDataResult.DataValidated )
			{
				e.Cancel = true;
			}
		}

		/*
		 * ---------------------------------------------------------------
		 *	event handlers
		 * ---------------------------------------------------------------
		 */
		private void
		EditTextDialog_Activated( object sender, System.EventArgs e )
		{
			if ( !txtValue.Focused )
			{
				txtValue.Focus();
				txtValue.SelectAll();
			}
		}

		public virtual void
		txtValue_TextChanged(object sender, System.EventArgs e)
		{
		}
		
		public virtual void
		txtValue_Leave(object sender, System.EventArgs e)
		{
		}

		/*#####################################################
			Windows Form Designer generated code
		#####################################################*/
		private void
		InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditTextDialog));
			this.label = new System.Windows.Forms.Label();
			this.txtValue = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// label
			// 
			resources.ApplyResources(this.label, "label");
			this.label.Name = "label";
			// 
			// txtValue
			// 
			resources.ApplyResources(this.txtValue, "txtValue");
			this.txtValue.Name = "txtValue";
			this.txtValue.TextChanged += new System.EventHandler(this.txtValue_TextChanged);
			this.txtValue.Leave += new System.EventHandler(this.txtValue_Leave);
			// 
			// EditTextDialog
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.txtValue);
			this.Controls.Add(this.label);
			this.Name = "EditTextDialog";
			this.Activated += new System.EventHandler(this.EditTextDialog_Activated);
			this.Controls.SetChildIndex(this.label, 0);
			this.Controls.SetChildIndex(this.txtValue, 0);
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
