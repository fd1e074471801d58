using System;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Brivelin.CyGUI.Base;

namespace Brivelin.AECPlus.BatiRoof
{
	/// <summary>
	/// Dialog page of RoofSurfaceListData: its button shows the roof surface list preview.
	/// </summary>
	public class RoofSurfaceListPage : CyUserDialogPage
	{
		private UltraButton button1;

		public RoofSurfaceListPage()
		{
			this.button1 = new UltraButton();
			this.button1.Name = "button1";
			this.button1.SetBounds(8, 8, 120, 24);
			this.button1.Click += new EventHandler(this.OnFileCreate);
			this.Controls.Add(this.button1);
			this.Name = "RoofSurfaceList";
		}

		/// <summary>
		/// The page exchanges no values with its data.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			if (!(this.Data is RoofSurfaceListData))
				return UpdateDialogDataResult.NoOperation;
			return updateDialogData ? UpdateDialogDataResult.DialogUpdated : UpdateDialogDataResult.DataChanged;
		}

		private void OnFileCreate(object sender, EventArgs e)
		{
			RoofSurfaceListData data = this.Data as RoofSurfaceListData;
			if (data != null)
				data.CreateRoofSurfaceList(true);
		}
	}
}
