using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// Tells a data object where to read or write its defaults: the configuration category, and a
	/// prefix index (-1 for none) that keeps several objects of one type apart. Raised from a page
	/// dialog, it also names the page that was selected.
	/// </summary>
	public class CyDialogDefaultsEventArgs : EventArgs
	{
		private CyConfigCategory configCategory;
		private int prefixIndex = -1;
		private CyDialogPage dialogPage;

		public CyDialogDefaultsEventArgs()
		{
		}

		public CyDialogDefaultsEventArgs(CyDialogPage dialogPage)
		{
			this.dialogPage = dialogPage;
		}

		/// <summary>
		/// Points at the stored dialog defaults of the data object; with createIfNotFound false the
		/// category stays null when none is stored yet (ReadDefaults then reports false).
		/// </summary>
		public CyDialogDefaultsEventArgs(CyDialogData dataObject, bool createIfNotFound)
		{
			this.configCategory = GlobalConfig.Categories[dataObject.GetCategoryName(CyConfigCategoryType.DefaultDialogData), createIfNotFound];
		}

		/// <summary>
		/// Points at the dialog defaults of the data object, made empty when none is stored yet.
		/// </summary>
		public CyDialogDefaultsEventArgs(CyDialogData dataObject)
			: this(dataObject, true)
		{
		}

		public CyConfigCategory ConfigCategory
		{
			get { return configCategory; }
			set { configCategory = value; }
		}

		public int PrefixIndex
		{
			get { return prefixIndex; }
			set { prefixIndex = value; }
		}

		public CyDialogPage DialogPage
		{
			get { return dialogPage; }
		}
	}
}
