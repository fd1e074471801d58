/*
 * A dialog page that shows a FillProperties object in an embedded FillPropertiesCtrl.
 * UpdateDialogData takes the object from Data and, when filling the page, shows it in the control.
 * With OnlyColor set, it first forces the object's FillStyle to Solid and disables the style
 * editor, so only the color can be chosen. OnlyColor must be set before the page is filled,
 * because it is read only in that direction.
 */
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;


namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Summary description for FillPropertiesPage.
	/// </summary>
	public class FillPropertiesPage : CyUserDialogPage
	{		
		#region Designer Variables
		private Brivelin.CyGUI.Drawing.FillPropertiesCtrl fillPropertiesCtrl;
		private System.ComponentModel.Container components = null;
		#endregion

		#region Construction/Destruction
		public FillPropertiesPage()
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

		#region Public Overridings
		/// <summary>
		/// base UpdateDialogData overridding
		/// </summary>
		/// <param name="updateDialogData"></param>
		/// <returns></returns>
		protected override Brivelin.CyGUI.Base.UpdateDialogDataResult UpdateDialogData( bool updateDialogData )
		{			
			// A call made while the flag is set returns NoOperation, so a nested call does not
			// reach the control.
			if( updatingDialogData )
			{
				return Brivelin.CyGUI.Base.UpdateDialogDataResult.NoOperation;
			}

			// Data of any other type, or null, gives DataTypeInvalid before the busy flag is set.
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
				if(this.onlyColor)
				{
					// This changes the FillProperties object held in Data before the control shows
					// it.
					fillProperties.FillStyle = FillStyle.Solid;
					this.fillPropertiesCtrl.FillStyleEditingEnabled = false;
				}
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FillPropertiesPage));
			this.fillPropertiesCtrl = new Brivelin.CyGUI.Drawing.FillPropertiesCtrl();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// fillPropertiesCtrl
			// 
			resources.ApplyResources(this.fillPropertiesCtrl, "fillPropertiesCtrl");
			this.fillPropertiesCtrl.Name = "fillPropertiesCtrl";
			this.Controls.Add(this.fillPropertiesCtrl);
			this.Name = "FillPropertiesPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
		
		/// <summary>
		/// OnLayout
		/// </summary>
		/// <param name="e"></param>
		protected override void OnLayout(LayoutEventArgs e)
		{
			base.OnLayout(e);           
		}
		/// <summary>
		/// False by default, so the full fill-style editor is available.
		/// </summary>
		bool onlyColor = false;
		public bool OnlyColor
		{
			get
			{
				return this.onlyColor;
			}
			set
			{
				this.onlyColor = value;
			}
		}

	}
}
