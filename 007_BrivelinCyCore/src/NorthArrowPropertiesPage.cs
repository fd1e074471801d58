/*
 * Dialog page that edits a NorthArrowProperties with one angle editor for Rotation and two numeric
 * editors for the x and y of Position, all inside a group box. UpdateDialogData copies editors
 * into the data or data into the editors, guarded by the updatingDialogData flag.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore
{
	public class NorthArrowPropertiesPage : CyUserDialogPage
	{
		#region Fields (8) 

		private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;

		private System.Windows.Forms.Label label2;

		private System.Windows.Forms.Label label3;

        private System.Windows.Forms.Label label4;

		/// <summary>
		/// Angle editor with three decimals, capped at 6.283185, which is one full turn and matches
		/// the range the Rotation setter normalizes to.
		/// </summary>
		private NumericEditor rotationEditor;

		/// <summary>
		/// The x and y editors accept -100000..100000 with two decimals.
		/// </summary>
		private NumericEditor xEditor;

		private NumericEditor yEditor;

		private System.ComponentModel.IContainer components;

		#endregion Fields 

		#region Methods (3) 

        // Protected Methods (2) 

		public NorthArrowPropertiesPage()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
        }

		protected override UpdateDialogDataResult UpdateDialogData( bool updateDialogData)
		{
			if (updatingDialogData)
			{
				return UpdateDialogDataResult.NoOperation;
			}

			// The flag is raised before the type check, so the invalid path must clear it again
			// before returning.
			updatingDialogData = true;

			NorthArrowProperties northArrowProperties = Data as NorthArrowProperties;

			if (northArrowProperties == null)
			{
				updatingDialogData = false;
				return UpdateDialogDataResult.DataInvalid;
			}
			
			UpdateDialogDataResult result;

			if (updateDialogData)
			{
				// Goes through the Rotation setter, so the stored value is reduced to a single
				// turn.
				northArrowProperties.Rotation = rotationEditor.Value;

				// Writes into the vector that Position returns, so the data object's own position
				// changes.
				northArrowProperties.Position.x = xEditor.Value;
				northArrowProperties.Position.y = yEditor.Value;

				result = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				rotationEditor.Value = northArrowProperties.Rotation;

				xEditor.Value = northArrowProperties.Position.x;
				yEditor.Value = northArrowProperties.Position.y;

				result = UpdateDialogDataResult.DialogUpdated;
			}

			updatingDialogData = false;
			return result;
		}

        // Private Methods (1) 

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NorthArrowPropertiesPage));
			this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
			this.rotationEditor = new NumericEditor();
			this.yEditor = new NumericEditor();
			this.xEditor = new NumericEditor();
			this.label2 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
			this.ultraGroupBox2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.rotationEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.yEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.xEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// ultraGroupBox2
			// 
			this.ultraGroupBox2.Controls.Add(this.rotationEditor);
            this.ultraGroupBox2.Controls.Add(this.yEditor);
			this.ultraGroupBox2.Controls.Add(this.xEditor);
			this.ultraGroupBox2.Controls.Add(this.label2);
			this.ultraGroupBox2.Controls.Add(this.label3);
			this.ultraGroupBox2.Controls.Add(this.label4);
			resources.ApplyResources(this.ultraGroupBox2, L1cr.L(34090));
			this.ultraGroupBox2.Name = L1cr.L(34090);
			// 
			// rotationEditor
			// 
			this.rotationEditor.BackColor = System.Drawing.Color.Transparent;
			this.rotationEditor.DecimalPlaces = 3;
			this.rotationEditor.LabelWidth = 26;
			resources.ApplyResources(this.rotationEditor, L1cr.L(34107));
			this.rotationEditor.MaxValue = 6.283185;
			this.rotationEditor.Name = L1cr.L(34107);
			this.rotationEditor.Value = 1;
			this.rotationEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Angle;
			// 
			// yEditor
			// 
			this.yEditor.BackColor = System.Drawing.Color.Transparent;
			this.yEditor.DecimalPlaces = 2;
            this.yEditor.LabelWidth = 26;
			resources.ApplyResources(this.yEditor, L1cr.L(34123));
			this.yEditor.MaxValue = 100000;
			this.yEditor.MinValue = -100000;
			this.yEditor.Name = L1cr.L(34123);
			this.yEditor.Value = 1;
            this.yEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// xEditor
			// 
			this.xEditor.BackColor = System.Drawing.Color.Transparent;
			this.xEditor.DecimalPlaces = 2;
			this.xEditor.LabelWidth = 26;
			resources.ApplyResources(this.xEditor, L1cr.L(34137));
			this.xEditor.MaxValue = 100000;
			this.xEditor.MinValue = -100000;
			this.xEditor.Name = L1cr.L(34137);
			this.xEditor.Value = 1;
            this.xEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, L1cr.L(34151));
			this.label2.Name = L1cr.L(34151);
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, L1cr.L(34179));
			this.label3.Name = L1cr.L(34179);
			// 
			// label4
			// 
			resources.ApplyResources(this.label4, L1cr.L(34194));
			this.label4.Name = L1cr.L(34194);
			// 
			// NorthArrowPropertiesPage
			// 
			this.Controls.Add(this.ultraGroupBox2);
			this.Name = L1cr.L(34222);
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
			this.ultraGroupBox2.ResumeLayout(false);
			this.ultraGroupBox2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.rotationEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.yEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.xEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion Methods 
	}
}
