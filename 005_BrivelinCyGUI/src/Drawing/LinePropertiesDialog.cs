/*
 * A modal dialog with a help button that edits a LineProperties object through a
 * LinePropertiesCrtl. When the dialog is filled, UpdateDialogData turns off the insulation-line
 * entry of the pen-style box, then hands the object in Data to the control. In the other direction
 * it reports DataValidated. Changes made in the control reach the dialog through
 * ValueAtControlChange.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Attributes;

namespace Brivelin.CyGUI.Drawing
{    
	/// <summary>
	/// LineProperties Dialog
	/// </summary>
	public class LinePropertiesDialog : CyDialog
	{
		#region Designer Variables
		private Brivelin.CyGUI.Drawing.LinePropertiesCrtl linePropertiesCtrl;
		private System.ComponentModel.Container components = null;
		#endregion

		#region Construction/Destruction
		public LinePropertiesDialog() : base( DialogCreateFlags.HelpButton )
		{
			InitializeComponent();
			// Subscribed after InitializeComponent, since the control exists only from then on.
			linePropertiesCtrl.ValueAtControlChange += new EventHandler( this.OnDialogChanged );
		}
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
			
				if( components != null )
				{					
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion
		
		#region DialogData
		/// <summary>
		/// UpdateDialogData
		/// </summary>
		/// <param name="updateDialogData"></param>
		/// <returns></returns>
		protected override Brivelin.CyGUI.Base.UpdateDialogDataResult UpdateDialogData( bool updateDialogData )
		{		
			// While the flag is set, a nested call returns NoOperation and leaves the control
			// alone.
			if( updatingDialogData )
			{
				return Brivelin.CyGUI.Base.UpdateDialogDataResult.NoOperation;
			}

			// Anything other than a LineProperties, null included, gives DataTypeInvalid without
			// setting the busy flag.
			LineProperties properties = Data as LineProperties;
			if( properties == null )
			{
				return Brivelin.CyGUI.Base.UpdateDialogDataResult.DataTypeInvalid;
			}
			
			updatingDialogData = true;
			Brivelin.CyGUI.Base.UpdateDialogDataResult result;
			if( updateDialogData )
			{
				properties = this.linePropertiesCtrl.LineProps as LineProperties;
				result = Brivelin.CyGUI.Base.UpdateDialogDataResult.DataValidated;				
			}
			else
			{
                this.linePropertiesCtrl.CboPenStyle.BShowInsulationLine = false;
				this.linePropertiesCtrl.SetLinePropertiesReference( properties );                
				result = Brivelin.CyGUI.Base.UpdateDialogDataResult.DialogUpdated;
			}
			updatingDialogData = false;
			return result;
		}
		#endregion
		
		#region Windows-Designer
		private void InitializeComponent()
		{
			this.linePropertiesCtrl = new Brivelin.CyGUI.Drawing.LinePropertiesCrtl();
			this.SuspendLayout();
			// 
			// linePropertiesCtrl
			// 
			this.linePropertiesCtrl.Location = new System.Drawing.Point(0, 2);
			this.linePropertiesCtrl.Name = "linePropertiesCtrl";
			this.linePropertiesCtrl.Size = new System.Drawing.Size(284, 254);
			this.linePropertiesCtrl.TabIndex = 2;
			// 
			// LinePropertiesDialog
			// 
			this.ClientSize = new System.Drawing.Size(325, 243);
			this.Controls.Add(this.linePropertiesCtrl);
			this.Name = "LinePropertiesDialog";
			this.Text = "Line properties";
			this.Controls.SetChildIndex(this.linePropertiesCtrl, 0);
			this.ResumeLayout(false);
		}
		#endregion
		/// <summary>
		/// Enables the free samples of the line properties control
		/// </summary>
		public void EnableFreeSamples()
		{
			// Forwards to the control; LinePropertiesPreview calls it before ShowDialog.
			linePropertiesCtrl.EnableFreeSamples();
		}
	}
}
