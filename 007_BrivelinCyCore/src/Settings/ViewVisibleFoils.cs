using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Holds all settings for the view visible foils.
    /// </summary>
    public class ViewVisibleFoils : BaseProperties, Brivelin.CyGUI.Base.ICyDialogPageProvider
    {
        /// <summary>
        /// The names of the foils.
        /// </summary>
        private string[] _foilNames;

        /// <summary>
        /// The visibilities.
        /// </summary>
        private bool[] _visibilities;

        /// <summary>
        /// Initializes a new instance of the ViewVisibleFoils class.
        /// </summary>
        /// <param name="baseObjectType">The base object type.</param>
        /// <param name="indexedFoilName">The foil names.</param>
        /// <param name="indexedFoilVisible">The visibilities.</param>
        public ViewVisibleFoils(Type baseObjectType, string[] indexedFoilName, bool[] indexedFoilVisible)
            : base(baseObjectType, 0)
        {
            if (indexedFoilName == null)
            {
                throw new BaseArgumentNullException();
            }
            if (indexedFoilVisible == null)
            {
                throw new BaseArgumentNullException();
            }
            // The two arrays are paired by index, so different lengths are rejected.
            if (indexedFoilName.Length != indexedFoilVisible.Length)
            {
                throw new BaseInvalidOperationException("First and 2nd arguments not of same length.");
            }
            // The arrays are stored as given, not copied; the caller passes clones for this
            // reason.
            _foilNames = indexedFoilName;
            _visibilities = indexedFoilVisible;
        }

        /// <summary>
        /// Copy constructor.
        /// </summary>
        /// <param name="source">The source to copy.</param>
        public ViewVisibleFoils(ViewVisibleFoils source)
            : base(source)
        {
            // Names are shared with the source; only the visibilities get their own copy.
            _foilNames = source._foilNames;
            // A new array, so a clone's visibility edits do not reach the source.
            _visibilities = new bool[source._visibilities.Length];
            source._visibilities.CopyTo(_visibilities, 0);
        }

        /// <summary>
        /// The foil names.
        /// </summary>
        public string[] FoilNames
        {
            get { return _foilNames; }
        }

        /// <summary>
        /// The visibility array.
        /// </summary>
        public bool[] FoilVisible
        {
            // Returns the live array; writes through this property change this object's state.
            get { return _visibilities; }
        }

        /// <summary>
        /// Copies the values from this object to the destination.
        /// </summary>
        /// <param name="destination">The destination object.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            ViewVisibleFoils destFoils = destination as ViewVisibleFoils;
            if (destFoils != null)
            {
                // Copies into the destination's existing array, so both must have the same length
                // or CopyTo throws.
                _visibilities.CopyTo(destFoils._visibilities,0);                
            }
        }

        #region ICyDialogPageProvider Members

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

            ViewVisibleFoilsPage page = new ViewVisibleFoilsPage();
            page.SetDataReference(this);
            page.ListImage = ResourceHelper.LoadBitmap("Foil_16");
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

        #endregion

        #region ICloneable Members

        /// <summary>
        /// Rerturns a deep clone of this object.
        /// </summary>
        /// <returns>The clone.</returns>
        public override object Clone()
        {
            return new ViewVisibleFoils(this);
        }

        #endregion
    }
}
