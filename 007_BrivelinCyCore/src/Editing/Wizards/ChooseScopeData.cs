using System;
using System.Collections.Generic;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;
using System.Windows.Forms;

namespace Brivelin.CyCore.Editing.Wizards
{
    /// <summary>
    /// A data object for the choose scope dialog.
    /// </summary>
    [EditingDataObject(true, true)]
    public class ChooseScopeData : CyDialogData, ICyWizardPageProvider
    {
        #region ChooseScopeType enum

        /// <summary>
        /// Indicates the scope of a choose scope dialog.
        /// </summary>
        public enum ChooseScopeType
        {
            /// <summary>
            /// The active foil is chosen as the scope.
            /// </summary>
            ActiveFoil,

            /// <summary>
            /// All foils are chosen as the scope.
            /// </summary>
            AllFoils,

            /// <summary>
            /// The chosen foils are chosen as the scope.
            /// </summary>
            ChosenFoils,
        }

        #endregion

        #region Private fields

        /// <summary>
        /// The document whose foils have to be chosen from.
        /// </summary>
        private Document _document = null;

        /// <summary>
        /// The type of scope.
        /// </summary>
        private ChooseScopeType _scopeType;

        /// <summary>
        /// The chosen foils if the <see cref="ChooseScopeType"/> is <code>ChosenFoils</code>.
        /// </summary>
        private FoilSelectionList _foilSelection;

        /// <summary>
        /// After choice with this dialog (convert to wizard) these are the objects
        /// chosen.
        /// </summary>
        private BaseObjectCollList _resultingObjects;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructor.
        /// </summary>
        public ChooseScopeData(Document doc)
        {
            // A null document is allowed. It gives an empty foil list, and AllFoils then collects
            // nothing.
            _document = doc;

            // Do we have a document?
            if(doc != null)
            {
                // Both branches start at ActiveFoil; only the source of the foil list differs.
                _scopeType = ChooseScopeType.ActiveFoil;
                _foilSelection = doc.GetFoilSelectionList(true);
            }
            else
            {
                _scopeType = ChooseScopeType.ActiveFoil;
                _foilSelection = new FoilSelectionList();
            }
            _resultingObjects = new BaseObjectCollList();
        }

        /// <summary>
        /// Copy constructor.
        /// </summary>
        public ChooseScopeData(ChooseScopeData source) : base (source)
        {
            _document = source._document;
            _scopeType = source._scopeType;
            // The foil list and the result list are copied, so editing the copy leaves the source
            // unchanged. The document itself is shared.
            _foilSelection = new FoilSelectionList(source._foilSelection);
            _resultingObjects = source._resultingObjects.Clone() as BaseObjectCollList;
        }

        #endregion

        #region Public properties

        /// <summary>
        /// The document whose foils have to be chosen from.
        /// </summary>
        public Document Document
        {
            get { return _document; }
        }

        /// <summary>
        /// The type of scope.
        /// </summary>
        public ChooseScopeType ScopeType
        {
            get { return _scopeType; }
            set { _scopeType = value; }
        }

        /// <summary>
        /// The chosen objects will be from one of these foils.
        /// </summary>
        public FoilSelectionList FoilSelection
        {
            get { return _foilSelection; }
        }

        /// <summary>
        /// The chosen objects themselves. The <see cref="CollectResultingObjects"/> has
        /// to be executed first.
        /// </summary>
        public BaseObjectCollList ResultingObjects
        {
            get { return _resultingObjects; }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Takes the data in this object and the chosen type data and
        /// puts the symbols that match in the result.
        /// </summary>
        public bool CollectResultingObjects()
        {
            // Old results are dropped first, so a false return always leaves an empty list.
            _resultingObjects.Clear();

            // Find the chosen type data (should be present).
            ChooseTypeData dlgChooseType = GetChooseTypeData();

            // Do we have chosen type data?
            if(dlgChooseType == null)
                return false;

            // Make an object type filter.
            ObjectTypeFilter typeFilter = new ObjectTypeFilter(dlgChooseType.ObjectTypes);

            // Fill a temporary object types list according to the chosen scope.
            switch(_scopeType)
            {
                case ChooseScopeType.ActiveFoil:
                    {
                        _resultingObjects.Clear();
                        // ActiveFoil reads the application's current foil, not a foil of
                        // _document.
                        FillFromFoil(CyCore.Application.ActiveFoil, typeFilter, _resultingObjects);
                        break;
                    }
                case ChooseScopeType.AllFoils:
                    {
                        _resultingObjects.Clear();
                        if(_document != null)
                        {
                            IIBaseObjectEnumerator e = _document.DocumentGroup.BaseObjectList.GetEnumerator();
                            while(e.MoveNext())
                            {
                                BFoil f = e.Current as BFoil;
                                if(f != null)
                                {
                                    // In AllFoils, a foil is scanned only if it is selectable,
                                    // except a BView, which is always scanned.
                                    if(f.IsSelectable || f is BView)
                                        FillFromFoil(f, typeFilter, _resultingObjects);
                                }
                            }
                        }
                        break;
                    }
                case ChooseScopeType.ChosenFoils:
                    {
                        _resultingObjects.Clear();
                        for(int i = 0; i < _foilSelection.Count; i++)
                        {
                            // Only checked foils contribute. An object in two checked foils is
                            // added once per foil.
                            if(_foilSelection.IsSelected(i))
                                FillFromFoil(_foilSelection.GetFoil(i) as BFoil, typeFilter, _resultingObjects);
                        }
                        break;
                    }
            }

            // Create a new base object collection list that excludes the
            // referenced objects that have a parent dialog object that is also chosen.
            BaseObjectCollList toBeRemoved = null;
            // Dialog fellows are folded into their parent dialog object. For example, with fellow
            // A of parent P: if P is already in the list, A is dropped; otherwise A's slot is
            // replaced by P.
            for(int i = 0; i < _resultingObjects.Count; i++)
            {
                ICyDialogFellowObject dialogFellow = _resultingObjects[i] as ICyDialogFellowObject;
                if(dialogFellow != null
                    && dialogFellow.ParentDialogObject != null)
                {
                    // Can the chosen object reach its parent dialog object?
                    IBaseObject parentDialogObject = dialogFellow.ParentDialogObject as IBaseObject;
                    if(parentDialogObject != null)
                    {
                        // Removals are deferred to after the loop so the indices stay valid while
                        // iterating.
                        if(_resultingObjects.Contains(parentDialogObject))
                        {
                            if(toBeRemoved == null)
                                toBeRemoved = new BaseObjectCollList();
                            toBeRemoved.Add(dialogFellow as IBaseObject);
                        }
                        else
                            _resultingObjects[i] = parentDialogObject;
                    }
                }
            }
            if(toBeRemoved != null)
            {
                foreach(IBaseObject o in toBeRemoved)
                    _resultingObjects.Remove(o);
            }

            // True only if at least one object remains; the scope page blocks finishing on false.
            return _resultingObjects.Count > 0;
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
            // Copying onto itself is a no-op, which avoids rebuilding its own lists from
            // themselves.
            if(destination == this)
                return;

            // Check if the object is of the right type.
            ChooseScopeData d = destination as ChooseScopeData;
            if(d == null)
                throw new BaseArgumentException("String.CyCore.Editing.ChooseScopeData.InvalidArg", "destination");
            // The document is overwritten too, so the destination takes the source's document, not
            // its own.
            d._document = _document;
            d._scopeType = _scopeType;
            d._foilSelection = new FoilSelectionList(_foilSelection);
            d._resultingObjects = _resultingObjects.Clone() as BaseObjectCollList;
        }

        /// <summary>
        /// Adds the choose scope wizard page to the specified
        /// wizard.
        /// </summary>
        public bool AddWizardPages(CyWizardPageArgs args)
        {
            // Check if the arguments are valid.
            if(args == null)
                return false;

            // Add a wizard page.
            ChooseScopePage dlgPage = new ChooseScopePage();
            // The page keeps a reference to this instance, so page edits change this object
            // directly.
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
            return new ChooseScopeData(this);
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Searches the dialog data list for a choose type dialog and
        /// returns it.
        /// </summary>
        private ChooseTypeData GetChooseTypeData()
        {
            // The first ChooseTypeData in the sibling list wins.
            if(DialogDataObjects != null)
            {
                foreach(object o in DialogDataObjects)
                {
                    if(o is ChooseTypeData)
                        return o as ChooseTypeData;
                }
            }
            return null;
        }

        #endregion

        #region Private helper methods

        /// <summary>
        /// Fills the specified object list with all the objects in
        /// the specified foil that match the specified type filter.
        /// The type filter can be <code>null</code>. This means: return all
        /// objects.
        /// </summary>
        /// <param name="foil">The foil whose objects are examined.</param>
        /// <param name="typeFilter">The type filter.</param>
        /// <param name="objectList">The list that receives the matching objects.</param>
        private static void FillFromFoil(BFoil foil, ObjectTypeFilter typeFilter, BaseObjectCollList objectList)
        {
            // The foil must not be null. A null type filter accepts every object.
            IIBaseObjectEnumerator e = foil.BaseObjectList.GetEnumerator();
            while(e.MoveNext())
            {
                BaseObject o = (BaseObject)e.Current;

                // Check geometry type.
                if(typeFilter != null)
                {
                    if(typeFilter.Matches(o))
                        objectList.Add(o);
                }
                else
                    objectList.Add(o);
            }
        }

        #endregion
    }
}
