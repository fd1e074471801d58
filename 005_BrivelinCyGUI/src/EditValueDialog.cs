using System;
using System.ComponentModel;
using System.Resources;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;


namespace Brivelin.CyGUI
{
	public class
	EditValueDialog : CyDialog
	{
		private double currentValue;
		private Brivelin.CyGUI.Controls.NumericEditor numEdit;
		private System.Windows.Forms.Label label;
		private System.ComponentModel.IContainer components;


		public
		EditValueDialog() : base( DialogCreateFlags.HelpButton )
		{
			//
			// The InitializeComponent() call is required for Windows Forms designer support.
			//
			InitializeComponent();

			initiallyFocusedControl = numEdit;
		}

		public
		EditValueDialog( double initialValue ) : this()
		{
			currentValue = initialValue;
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

		public NumericValueType ValueType
		{
			get
			{
				return numEdit.ValueType;
			}
			set
			{
				numEdit.ValueType = value;
			}
		}

		public double CurrentValue
		{
			get
			{
				return currentValue;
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
				currentValue = numEdit.Value;
				result = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				numEdit.Value = currentValue;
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
		numEdit_ValueChanged( object sender, System.EventArgs e )
		{
			UpdateDialogData( true );
		}

		private void
		EditValueDialog_Activated( object sender, System.EventArgs e )
		{
			if ( !numEdit.Focused )
			{
				numEdit.Focus();
			}
		}

		/*#####################################################
			Windows Form Designer generated code
		#####################################################*/
		private void
		InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditValueDialog));
			this.numEdit = new Brivelin.CyGUI.Controls.NumericEditor();
			this.label = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.numEdit)).BeginInit();
			this.SuspendLayout();
			// 
			// numEdit
			// 
			this.numEdit.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.numEdit, "numEdit");
			this.numEdit.MaxValue = 1000;
			this.numEdit.MinValue = -1000;
			this.numEdit.Name = "numEdit";
			this.numEdit.Value = 1;
			this.numEdit.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
			this.numEdit.ValueChanged += new System.EventHandler(this.numEdit_ValueChanged);
			// 
			// label
			// 
			resources.ApplyResources(this.label, "label");
			this.label.Name = "label";
			// 
			// EditValueDialog
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.numEdit);
			this.Controls.Add(this.label);
			this.Name = "EditValueDialog";
			this.Activated += new System.EventHandler(this.EditValueDialog_Activated);
			this.Controls.SetChildIndex(this.label, 0);
			this.Controls.SetChildIndex(this.numEdit, 0);
			((System.ComponentModel.ISupportInitialize)(this.numEdit)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
