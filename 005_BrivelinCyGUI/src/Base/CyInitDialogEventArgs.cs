using System;
using System.Collections;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Hands the data a dialog opens with to its pages: one data object, one list of them, or a
	/// list of such lists (one per dialog object); the forms not given stay null.
	/// </summary>
	public class CyInitDialogEventArgs : EventArgs
	{
		private CyDialogData data;
		private IList dataList;
		private IList dataLists;

		public CyInitDialogEventArgs(CyDialogData data)
		{
			this.data = data;
		}

		public CyInitDialogEventArgs(IList dataList)
		{
			this.dataList = dataList;
		}

		public CyInitDialogEventArgs(IList dataList, IList dataLists)
		{
			this.dataList = dataList;
			this.dataLists = dataLists;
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
	}
}
