using System;
using System.Collections.Generic;
using System.Text;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.DalraVel;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Infragistics.Win.UltraWinTree;
using System.Windows.Forms;

namespace Brivelin.CyCore.Settings
{
	/// <summary>
	/// Settings for the view visibility.
	/// </summary>
	public class ViewVisibilitySettings : Brivelin.CyGUI.Base.CyDialogObject
	{
		/// <summary>
		/// Kept so FinalizeUpdate can write the confirmed choices back to this view's visibility.
		/// </summary>
		private ViewMan _viewMan;												// the view man
        /// <summary>
        /// Same order as _foilNames and _foilVisibilities; FinalizeUpdate pairs them by position.
        /// </summary>
        private BaseObjectCollList _foils;                                      // list of selectable foils
        private ViewVisibleFoils _foilsProps;                                   // the foils
		private ViewVisibleCategories _categoryProps;							// the categories
        private string[] _foilNames;                                            // names of the foils
        /// <summary>
        /// Snapshot taken at open time; compared with the edited values to tell whether anything
        /// changed.
        /// </summary>
        private bool[] _foilVisibilities;                                       // visibilities of foils

		/// <summary>
		/// Constructor.
		/// </summary>
        /// <param name="viewMan">The view man to edit the settings for.</param>
		public ViewVisibilitySettings(ViewMan viewMan)
		{
            if (viewMan == null)
			{
                throw new BaseArgumentNullException("BaseArgumentNullException");
			}
            _viewMan = viewMan;

			Visibility viewVisibility = viewMan.ViewVisibilities;
			if (viewVisibility == null)
			{
                throw new BaseNullReferenceException("NullException");
			}

            _foils = viewMan.GetSelectableFoils();
            // Both arrays are sized from the full list, so an entry that is not a BFoil keeps a
            // null name and false visibility but still holds its index.
            _foilNames = new string[_foils.Count];
            _foilVisibilities = new bool[_foils.Count];

            int i = 0;

            // The index advances for every entry, matched or not, so position i always refers to
            // the same item in _foils.
            foreach (object feo in _foils)
            {
                BFoil f = feo as BFoil;
                if (f != null)
                {
                    _foilNames[i] = f.NameExtended;
                    // A foil counts as visible unless the view lists it as excluded.
                    _foilVisibilities[i] = !viewVisibility.ExcludedFoils.Contains(f);
                }
                i++;
            }

			// create the category stuff.
			Type objType = null;
			// If viewMan is neither 2D nor 3D, objType stays null and is passed on as is.
			if (viewMan is ViewMan2D)
			{
				objType = typeof(Brivelin.CyCore.BView2D);
			}
			if (viewMan is ViewMan3D)
			{
				objType = typeof(Brivelin.CyCore.BView3D);
			}
			_categoryProps = new ViewVisibleCategories(objType, viewVisibility.ExcludedBaseObjectTypes);
            // Clones are passed so the dialog edits its own arrays; the originals stay as the
            // baseline for change detection.
            _foilsProps = new ViewVisibleFoils(objType, (string[])_foilNames.Clone(), (bool[])_foilVisibilities.Clone());
			
			int iIdx = dataObjects.Add(_categoryProps);
			int kIdx = dataObjects.Add(_foilsProps);
		}

		/// <summary>
		/// The visibility settings on the types.
		/// </summary>
		public ViewVisibleCategories VisibleCategories
		{
			get {return _categoryProps;}
		}

        /// <summary>
        /// The visibility settings on the foils.
        /// </summary>
        public ViewVisibleFoils VisibleFoils
        {
            get { return _foilsProps; }
        }
		
		/// <summary>
		/// Gets the collection of objects to display.
		/// </summary>
		/// <param name="args">Args.</param>
		/// <returns>Collection of int idx's matching the objects to display in the 
		/// same order as in the dialog data.</returns>
		public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
		{
			args.PageDialog.Text = ResourceHelper.GetString("Common_TitleViewProperties");
			args.PageDialog.DataEventHandling = PageEventHandlingType.Local;
			args.PageDialog.DefaultsEventHandling = PageEventHandlingType.Local;
			return base.PreparePageDialog (args);
		}

		/// <summary>
		/// Called after an ok click after all finished.
		/// </summary>
		/// <param name="initializeResult">True if the dialog was simply initialized
		/// with no user modifications.</param>
		public override void FinalizeUpdate(bool initializeResult)
		{
			base.FinalizeUpdate (initializeResult);

            bool foilsChanged = false;

            // Stops at the first difference; one changed foil is enough to rewrite the whole
            // exclusion list.
            for (int i = 0; i < _foilVisibilities.Length; i++)
            {
                if (_foilVisibilities[i] != _foilsProps.FoilVisible[i])
                {
                    foilsChanged = true;
                    break;
                }
            }

            if (foilsChanged)
            {
                Visibility v = _viewMan.ViewVisibilities;
                int i = 0;
                // Walks _foils in the same order the arrays were filled, so FoilVisible[i] belongs
                // to this entry.
                foreach (object fo in _foils)
                {
                    BaseObject f = fo as BaseObject;
                    if (_foilsProps.FoilVisible[i])
                    {
                        // Contains checks keep ExcludedFoils free of duplicates and avoid removing
                        // what is not there.
                        if (v.ExcludedFoils.Contains(f))
                        {
                            v.ExcludedFoils.Remove(f);
                        }
                    }
                    else
                    {
                        if (!v.ExcludedFoils.Contains(f))
                        {
                            v.ExcludedFoils.Add(f);
                        }
                    }
                    i++;
                }
            }
            
            bool typesChanged = false;

			TypeList l = _viewMan.ViewVisibilities.ExcludedBaseObjectTypes;
            // A count mismatch already proves a change; otherwise the lists are compared position
            // by position, so the same types in another order also count as changed.
            if (l.Count != _categoryProps.ExcludedTypes.Count)
            {
                typesChanged = true;
            }
			else
			{
                for (int i = 0; i < _categoryProps.ExcludedTypes.Count; i++)
				{
                    if (l[i] != _categoryProps.ExcludedTypes[i])
					{
                        typesChanged = true;
                        break;
					}
				}
			}
            if (typesChanged)
			{
				// The view's own list is refilled in place rather than replaced, so anything
				// holding that list sees the new content.
				l.Clear();
                foreach (Type tOne in _categoryProps.ExcludedTypes)
				{
					l.Add(tOne);
				}
			}

            // Visibility is refreshed once, and only when something was actually written back.
            if (foilsChanged || typesChanged)
            {
                _viewMan.AdjustVisibility();
            }
		}
	}
}
