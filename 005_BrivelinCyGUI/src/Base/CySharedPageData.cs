/*
 * Pairs a dialog page with its dialog data and stores checkable and checked flags, plus an
 * updating flag that callers can set and read.
 */
namespace Brivelin.CyGUI.Base
{
	public class CySharedPageData
	{
		private CyDialogPage parentPage;
		private CyDialogData data;

		private bool isCheckable;
		private bool isChecked;
		private bool updatingDialogData;

		/// <summary>
		/// The two-argument form sets both isCheckable and isChecked to false.
		/// </summary>
		public CySharedPageData(CyDialogPage parentPage, CyDialogData data)
			:this(parentPage, data, false, false)
		{
		}

		public CySharedPageData(CyDialogPage parentPage, CyDialogData data, bool isCheckable, bool isChecked)
		{
			this.parentPage = parentPage;
			this.data = data;
			this.isCheckable = isCheckable;
			this.isChecked = isChecked;
		}

		public bool UpdatingDialogData
		{
			get { return updatingDialogData; }
			set { updatingDialogData = value; }
		}

		public CyDialogData Data
		{
			get { return data; }
		}
	}
}
