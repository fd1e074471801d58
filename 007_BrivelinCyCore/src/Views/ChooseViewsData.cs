using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;

using UA = A.UA;


namespace Brivelin.CyCore.Views
{
    /// <summary>
    /// dialog data for choosing views
    /// </summary>
    public class ChooseViewsData : CyDialogData, ICyWizardPageProvider
    {
        #region private members

        /// <summary>
        /// lists the chosen views
        /// </summary>
        private readonly ViewSelectionList _viewSelection = null;

        #endregion private members


        #region constructors

        /// <summary>
        /// Initializes a new instance of the ChooseViewsData class
        /// </summary>
        public ChooseViewsData ()
        {
            // create an empty view selection
            _viewSelection = new ViewSelectionList ();
        }

        /// <summary>
        /// Initializes a new instance of the ChooseViewsData class
        /// </summary>
        /// <param name="viewSelection">the current view selection</param>
        public ChooseViewsData (ViewSelectionList viewSelection)
        {
            // Keeps the caller's list itself, not a copy, so changes on the page change the
            // caller's selection.
            _viewSelection = viewSelection;
        }

        /// <summary>
        /// Initializes a new instance of the ChooseViewsData class to deep-copy
        /// another ChooseViewsData object.
        /// </summary>
        /// <param name="source">The ChooseViewsData instance to copy</param>
        public ChooseViewsData (ChooseViewsData source)
            : base (source)
        {
            // The copy constructor makes a new list, so the copy and the source can be changed
            // separately.
            _viewSelection = new ViewSelectionList (source._viewSelection);
        }

        #endregion constructors


        #region public members

        /// <summary>
        /// return the current view selection
        /// </summary>
        public ViewSelectionList ViewSelection
        {
            get { return this._viewSelection; }
        }

        /// <summary>
        /// Copy the values from this CyDialogData object into the parameter blocks.
        /// </summary>
        /// <param name="destination">The CyDialogData object to receive the resulting values.
        /// </param>
        public override void CopyValuesTo (CyDialogData destination)
        {
            if (destination == null)
            {
                // A null destination is a caller error and throws instead of being ignored.
                throw new BaseArgumentNullException (UA.L (       7558) /* destination */);
            }

            // Copying into itself would do nothing, so it returns early.
            if (destination == this)
            {
                return;
            }

            ChooseViewsData destData = destination as ChooseViewsData;
            // Any other data type is treated as a programming error: it asserts in debug builds
            // and throws in all builds.
            if (!(destination is ChooseViewsData))
            {
                System.Diagnostics.Debug.Assert (false);
                throw new BaseArgumentException (UA.L (31755 /* incorrect data type */), UA.L (7558 /* destination */));
            }

            // copy the view selection
            destData._viewSelection.CopyValuesFrom (this._viewSelection);
        }

        #endregion public members


        #region ICyWizardPageProvider interface

        /// <summary>
        /// Adds wizard page(s) and associated data for this action object.
        /// </summary>
        /// <param name="args">A reference to an CyWizardPageArgs instance conatining information
        /// for use by the provider to add relevant wizard page(s) to the wizard.</param>
        /// <returns>Returns <b>true</b> if this action has successfully added a page to the
        /// wizard dialog. If no pages exist or are successfully added, returns <b>false</b>.
        /// </returns>
        public bool AddWizardPages (CyWizardPageArgs args)
        {
            if (args == null)
            {
                // A null argument adds no page and returns false, as the interface requires.
                return false;
            }

            // Create and add the page for choosing the views
            ChooseViewsPage page = new ChooseViewsPage ();
            // The page is given this object, not a copy, so the choices made on the page go
            // straight into this data.
            page.SetDataReference (this);
            args.WizardDialog.WizardPages.Add (page);

            return true;
        }

        #endregion ICyWizardPageProvider interface


        /// <summary>
        /// Creates a new instance of this CyDialogData in order to copy the contents
        /// of one instance into another via a copy assignment function.
        /// </summary>
        /// <returns>A deep copy of this ChooseViewsData object.</returns>
        public override object Clone()
        {
            // Uses the copy constructor, so the clone gets its own view selection list.
            return new ChooseViewsData (this);
        }
    }
}
