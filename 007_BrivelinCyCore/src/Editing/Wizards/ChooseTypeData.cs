using System;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;
using System.Windows.Forms;

namespace Brivelin.CyCore.Editing.Wizards
{
    /// <summary>
    /// A data object for the choose type wizard/dialog.
    /// </summary>
    [EditingDataObject(true, true)]
    public class ChooseTypeData : CyDialogData, ICyWizardPageProvider
    {
        #region Private fields

        /// <summary>
        /// The list of chosen object types.
        /// </summary>
        private TypeList _objectTypes;

        #endregion

        #region Constructors

        /// <summary>
        /// Normal constructor.
        /// </summary>
        public ChooseTypeData()
        {
            // The list refuses duplicates, so one type is never listed twice.
            _objectTypes = new TypeList();
            _objectTypes.IsUnique = true;
        }

        /// <summary>
        /// Copy constructor.
        /// </summary>
        public ChooseTypeData(ChooseTypeData source) : base (source)
        {
            // The type list is cloned, so the copy and the source can be edited independently.
            _objectTypes = (TypeList)source._objectTypes.Clone();
        }
        #endregion

        #region Public properties

        /// <summary>
        /// The list of chosen object types.
        /// </summary>
        public TypeList ObjectTypes
        {
            get { return _objectTypes; }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Makes the data objects contain all possible geometry types.
        /// Do this, when the choose type dialog is used standalone
        /// (not in a wizard).
        /// </summary>
        public void SetDefaults()
        {
            // The list is replaced, not merged, with every type known to the category dictionary.
            _objectTypes.Clear();
            Application.CategoryDict.FillTypeList(_objectTypes);
        }

        /// <summary>
        /// Copies the data in this object to the specified
        /// destination.
        /// </summary>
        /// <param name="destination">The destination.</param>
        public override void CopyValuesTo(CyDialogData destination)
        {
            if(destination == null)
                throw new BaseArgumentNullException("destination");
            // Copying onto itself returns early, because clearing the destination list first would
            // otherwise empty the source.
            if(destination == this)
                return;

            // Check if the object is of the right type.
            ChooseTypeData d = destination as ChooseTypeData;
            if(d == null)
                throw new BaseArgumentException("String.CyCore.Editing.ChooseTypeData.InvalidArg", "destination");
            // The destination keeps its own list instance and only its contents are replaced, so
            // references to it held by a page stay valid.
            d._objectTypes.Clear();
            d._objectTypes.AddRange(_objectTypes);
        }

        /// <summary>
        /// Adds the choose type wizard page to the specified
        /// wizard.
        /// </summary>
        public bool AddWizardPages(CyWizardPageArgs args)
        {
            // Check if the arguments are valid.
            if(args == null)
                return false;

            // Add a wizard page.
            ChooseTypePage dlgPage = new ChooseTypePage();
            dlgPage.SetDataReference(this);
            args.WizardDialog.WizardPages.Add(dlgPage);

            // Done.
            return true;
        }

        /// <summary>
        /// Returns a clone of this instance.
        /// </summary>
        public override object Clone()
        {
            return new ChooseTypeData(this);
        }
        #endregion
    }
}
