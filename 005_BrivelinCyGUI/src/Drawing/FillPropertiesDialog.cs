/*
 * Shows a FillProperties object in a modal dialog with a help button. Its one FillPropertiesCtrl
 * takes its layout from the form's resources. UpdateDialogData passes the object in Data to that
 * control. When the dialog is being filled, it shows the properties. In the other direction it
 * only reports the data as validated.
 */
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyMath;
using Brivelin.PrilaZo.Configuration;
using Microsoft.Win32;

namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// FillProperties Dialog
	/// </summary>
	public class FillPropertiesDialog : CyDialog
	{		
		#region Designer Variables
		private Brivelin.CyGUI.Drawing.FillPropertiesCtrl fillPropertiesCtrl;
		private System.ComponentModel.Container components = null;
		#endregion

		#region Construction/Destruction
		public FillPropertiesDialog() : base( DialogCreateFlags.HelpButton )
		{			
			InitializeComponent();			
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
			// While the flag is set, a nested call returns NoOperation instead of reaching the
			// control again.
			if( updatingDialogData )
			{
				return Brivelin.CyGUI.Base.UpdateDialogDataResult.NoOperation;
			}

			// Data of any other type, or null, is rejected with DataTypeInvalid before the flag is
			// set.
			FillProperties fillProperties = Data as FillProperties;
			if( fillProperties == null )
			{
				return Brivelin.CyGUI.Base.UpdateDialogDataResult.DataTypeInvalid;
			}

			updatingDialogData = true;
			Brivelin.CyGUI.Base.UpdateDialogDataResult result;
			if( updateDialogData )
			{
				result = Brivelin.CyGUI.Base.UpdateDialogDataResult.DataValidated;
			}
			else
			{
				this.fillPropertiesCtrl.ShowFillProperties( fillProperties );			
				result = Brivelin.CyGUI.Base.UpdateDialogDataResult.DialogUpdated;
			}
			updatingDialogData = false;
			return result;
		}
		#endregion

        #region Windows-Designer
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FillPropertiesDialog));
			this.fillPropertiesCtrl = new Brivelin.CyGUI.Drawing.FillPropertiesCtrl();
			this.SuspendLayout();
			// 
			// fillPropertiesCtrl
			// 
			resources.ApplyResources(this.fillPropertiesCtrl, "fillPropertiesCtrl");
			this.fillPropertiesCtrl.Name = "fillPropertiesCtrl";
			// 
			// FillPropertiesDialog
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.fillPropertiesCtrl);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.Name = "FillPropertiesDialog";
			this.Controls.SetChildIndex(this.fillPropertiesCtrl, 0);
			this.ResumeLayout(false);

		}
		#endregion
    }
}
