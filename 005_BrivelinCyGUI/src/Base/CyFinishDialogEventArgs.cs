using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Hands the result a dialog closes with to its pages, with the data it was opened with (one
	/// data object, one list, or a list of lists). A page may set Cancel to keep the dialog open.
	/// </summary>
	public class CyFinishDialogEventArgs : CancelEventArgs
	{
		private CyDialogData data;
		private IList dataList;
		private IList dataLists;
		private DialogResult result;

		public CyFinishDialogEventArgs(DialogResult result)
		{
			this.result = result;
		}

		public CyFinishDialogEventArgs(CyDialogData data, DialogResult result)
		{
			this.data = data;
			this.result = result;
		}

		public CyFinishDialogEventArgs(IList dataList, DialogResult result)
		{
			this.dataList = dataList;
			this.result = result;
		}

		public CyFinishDialogEventArgs(IList dataList, IList dataLists, DialogResult result)
		{
			this.dataList = dataList;
			this.dataLists = dataLists;
			this.result = result;
		}

		public CyDialogData Data
		{
			get { return data; }
		}

		public IList DataList
		{
			get { return dataList; }
		}

		public IList DataLists
		{
			get { return dataLists; }
		}

		public DialogResult Result
		{
			get { return result; }
			set { result = value; }
		}
	}
}
