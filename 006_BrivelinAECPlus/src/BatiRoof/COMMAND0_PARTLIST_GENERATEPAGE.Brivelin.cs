#pragma warning disable 1591 

namespace Brivelin.AECPlus.BatiRoof
{
	partial class WoodenPartListPage
	{
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		private Infragistics.Win.Misc.UltraButton WoodenPartListExportButton;
		private Infragistics.Win.Misc.UltraButton WoodenPartListPreviewButton;
		private Infragistics.Win.Misc.UltraLabel ultraLabel1;
	}
}
#pragma warning restore 1591
