using System;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;
using Infragistics.Win.UltraWinTree;
using System.Windows.Forms;

namespace Brivelin.CyCore.Settings
{
	/// <summary>
	/// Default view settings.
	/// </summary>
	public class ViewVisibleCategories : BaseProperties, Brivelin.CyGUI.Base.ICyDialogPageProvider
	{
		/// <summary>
		/// A private copy, so edits in the dialog do not touch the view's list until FinalizeUpdate
		/// copies them back.
		/// </summary>
		private TypeList _excludedTypes;						// the excluded types.

		/// <summary>
		/// Constructor.		
        /// </summary>
        /// <param name="baseObjectType">The base object type that this relates to.</param>
        /// <param name="excludedTypes">List of types.</param>
		public ViewVisibleCategories(Type baseObjectType, TypeList excludedTypes) 
			: base(baseObjectType, 0)
		{
            if (excludedTypes == null)
			{
                throw new BaseArgumentNullException("DefaultView_BaseObjectTypesNullException");
			}
            // Cloned so the dialog works on its own list; a null list is rejected above.
            _excludedTypes = (TypeList)excludedTypes.Clone();
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		/// <param name="source">Source</param>
		public ViewVisibleCategories(ViewVisibleCategories source) : base(source)
		{
			// Deep copy: the clone gets its own list, not a shared reference.
			_excludedTypes = (TypeList)source._excludedTypes.Clone();
		}				

        /// <summary>
        /// List of types which are excluded.
        /// </summary>
        public TypeList ExcludedTypes
        {
            get { return _excludedTypes; }
        }
		
		/// <summary>
		/// Copies the values from this object to the destination.
		/// </summary>
		/// <param name="destination">The destination object.</param>
		public override void  CopyValuesTo(CyDialogData destination)
		{
			ViewVisibleCategories p = destination as ViewVisibleCategories;
			if (p != null)
			{
				// Replaces the destination's content but keeps its list instance, so references to
				// that list stay valid.
				p._excludedTypes.Clear();
				p._excludedTypes.AddRange(_excludedTypes);
			}
		}
		
		/// <summary>
		/// Adds the dialog pages to the given page container.
		/// </summary>
		/// <param name="args">Args for the dialog page.</param>
		/// <returns>True if the dialog pages were added.</returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
			{
				return false;
			}

			ViewVisibleCategoriesPage page = new ViewVisibleCategoriesPage();
			page.SetDataReference(this);
            page.ListImage = ResourceHelper.LoadBitmap("PluginObject_16");
			page.TreeImage = null;

			// The page goes under the parent node when one is given, otherwise at the top level of
			// the container.
			if (args.ParentPageNode != null)
			{
				args.ParentPageNode.PageNodes.Add(page);
			}
			else
			{
				args.PageContainer.PageNodes.Add(page);
			}

			return true;
		}

		/// <summary>
		/// Rerturns a deep clone of this object.
		/// </summary>
		/// <returns>The clone.</returns>
		public override object Clone()
		{
			return new ViewVisibleCategories(this);
		}
	}
}
