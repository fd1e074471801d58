/*
 * ChooseTargetData holds the wizard state that decides which objects receive copied property
 * values: a target kind, a foil selection, a target list and an optional options control supplied
 * by the source object. ChooseTargetPage binds that state to an option set and a foil list box.
 * When the wizard finishes with OK, the page calls CollectTargetObjects, which finds the source
 * object through a sibling ChooseSourcePropsData in DialogDataObjects. For manual picking, the
 * page pushes a ToolSelectTarget that toggles objects in the very same TargetObjects list, hiding
 * the wizard while the tool is active and showing it again afterwards.
 */
using System;
using System.Linq;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Editing.AssignProperties
{
	/// <remarks>Designed for CyCore 8</remarks>
	public class ChooseTargetData : CyDialogData, ICyWizardPageProvider
	{
		#region Opaque Data Types

		/// <summary>
		/// Specifies the type of targets that are to receive the new property values.
		/// </summary>
		public enum ChooseTargetType
		{
			/// <summary>Only the selected foil of the active document.</summary>
			ActiveFoil = 0,
			/// <summary>Foils of the active document.</summary>
			AllFoils,
			/// <summary>Selected foils of the active document.</summary>
			ChosenFoils,
			/// <summary>Objects picked by the user.</summary>
			SelectObjects
		};

		#endregion


		#region Private Fields

		/// <summary>
		/// Defaults to ActiveFoil; the page converts it to and from the option set's item values 0
		/// to 3, so the enum order must match those items.
		/// </summary>
		private ChooseTargetType             _targetType;
		private FoilSelectionList            _foilSelection;
		/// <summary>
		/// This instance is handed by reference to ToolSelectTarget, and CollectTargetObjects does
		/// not clear it for SelectObjects, so manual picks survive until collection.
		/// </summary>
		private BaseObjectCollList           _targetObjects;
		/// <summary>
		/// Copies made by the copy constructor or by CopyValuesTo hold this same control instance
		/// rather than a new one.
		/// </summary>
		private System.Windows.Forms.UserControl _optionsControl;

		#endregion


		#region Construction

		/// <summary>Constructor.</summary>
		public ChooseTargetData(IBaseObject sourceObject)
		{
			_targetType = ChooseTargetType.ActiveFoil;
			// Without a source object or a document, the selection starts as an empty list.
			if(null != sourceObject && null != sourceObject.Document)
				_foilSelection = sourceObject.Document.GetFoilSelectionList(true);
			else
				_foilSelection = new FoilSelectionList();
			_targetObjects = new BaseObjectCollList();

			// Only sources implementing IChooseTargetOptionsProvider supply a control; otherwise
			// it stays null and the page adds nothing to its options panel.
			if (sourceObject is IChooseTargetOptionsProvider)
				_optionsControl = ((IChooseTargetOptionsProvider)sourceObject).CreateOptionsControl();
			else
				_optionsControl = null;
		}

		/// <summary>Copy constructor.</summary>
		public ChooseTargetData(ChooseTargetData source)
			: base(source)
		{
			_targetType = source._targetType;
			_foilSelection = new FoilSelectionList(source._foilSelection);
			_targetObjects = (BaseObjectCollList) source._targetObjects.Clone();
			_optionsControl = source._optionsControl;
		}
		#endregion


		#region Public Properties

		/// <summary>The targets of the new property values.</summary>
		public ChooseTargetType TargetType
		{
			get { return _targetType; }
			set { _targetType = value; }
		}

		/// <summary>The selected foils, if TargetType is ChosenFoils.</summary>
		public FoilSelectionList FoilSelection
		{
			get { return _foilSelection; }
		}

		/// <summary>The targets of the new property values.</summary>
		public BaseObjectCollList TargetObjects
		{
			get { return _targetObjects; }
		}

		/// <summary>The options control chosen by the reference source object.</summary>
		public System.Windows.Forms.UserControl OptionsControl
		{
			get { return _optionsControl; }
		}

		/// <summary>Data for page ChooseSourceProps.</summary>
		internal ChooseSourcePropsData SourcePropsData
		{
			// Looked up again on every access; the result is null when DialogDataObjects holds no
			// ChooseSourcePropsData.
			get { return FindChooseSourcePropsData(); }
		}

		#endregion


		#region Public Methods

		/// <summary>Collects list of target objects.</summary>
		public bool CollectTargetObjects()
		{
			// Returns false without touching the list when there is no source object to compare
			// types against.
			var data = FindChooseSourcePropsData();
			if(null == data || null == data.SourceObject)
				return false;

			// Candidates must have exactly this runtime type or derive from it. For example, with
			// a source of type X, a Y deriving from X qualifies, but X's own base type does not.
			var refType = data.SourceObject.GetType();
			// SelectObjects has no case here, so for that choice the list keeps whatever
			// ToolSelectTarget picked, and only the exclusions below apply.
			switch(_targetType) {
				case ChooseTargetType.ActiveFoil:
					{
						_targetObjects.Clear();

						// Starts with the active foil, but uses the 2D view map's foil instead
						// when the active view manager is a top view.
						BFoil foil = Application.ActiveFoil;
						var topView = Application.ActiveViewMan as ViewManTopView;
						if(null != topView) {
							var viewMap = Application.ActiveViewMap as ViewMap2D;
							if(null != viewMap)
								foil = viewMap.ViewFoil;
						}
						CollectSelectableTargetObjects(foil, refType);
						break;
					}

				case ChooseTargetType.AllFoils:
					{
						_targetObjects.Clear();
						var doc = Application.ActiveDocument;
						if(null != doc) {
							var grpEnum = doc.DocumentGroup.BaseObjectList.GetEnumerator();
							try {
								while(grpEnum.MoveNext()) {
									var foil = grpEnum.Current as BFoil;
									if(null != foil) {
										// Only foil entries of the document group are searched,
										// and only those that are selectable or are views.
										if(foil.IsSelectable || foil is BView)
											CollectSelectableTargetObjects(foil, refType);
									}
								}
							}
							finally {
								if(grpEnum is IDisposable)
									((IDisposable)grpEnum).Dispose();
							}
						}
						break;
					}

				case ChooseTargetType.ChosenFoils:
					{
						_targetObjects.Clear();
						// Only the entries checked in the foil selection are searched.
						for(var i = 0; i < _foilSelection.Count; ++i) {
							if(_foilSelection.IsSelected(i))
								CollectSelectableTargetObjects(_foilSelection.GetFoil(i), refType);
						}
						break;
					}
			}

			//  Exclude Source-Object
			if(_targetObjects.Contains(data.SourceObject))
				_targetObjects.Remove(data.SourceObject);

			//  Exclude Children of Objects already included
			BaseObjectCollList childList = null;
			// Replaces a child in place with its parent when the parent is not yet listed, and
			// marks it for removal when the parent is listed. For example, [A, C] with C's parent
			// P becomes [A, P], while [P, C] later loses C.
			for(var i = 0; i < _targetObjects.Count; ++i) {
				var child = _targetObjects[i] as ICyDialogFellowObject;
				if(null != child && null != child.ParentDialogObject) {
					var parent = child.ParentDialogObject as IBaseObject;
					if(null == parent)
						continue;
					if(_targetObjects.Contains(parent)) {
						if(null == childList)
							childList = new BaseObjectCollList();
						childList.Add(child as IBaseObject);
					}
					else
						_targetObjects[i] = parent;
				}

				// This reads the entry again after any replacement above, so a parent substituted
				// there is also checked as a possible child.
				var baseChild = _targetObjects[i] as IChildObject;
				if(null != baseChild && null != baseChild.Parent) {
					var type = _targetObjects[i].GetType();
					// Applies only when the object's type has an entry in InternalDict and its
					// actual parent has exactly the mapped type.
					if(Application.InternalDict.ContainsKey(type)) {
						var parentType = Application.InternalDict[type];
						var parent = baseChild.Parent;
						if(null == parent || parent.GetType() != parentType)
							continue;
						if(_targetObjects.Contains(parent)) {
							if(null == childList)
								childList = new BaseObjectCollList();
							childList.Add(baseChild);
						}
						else
							_targetObjects[i] = parent;
					}
				}
			}
			// Removal waits until after the loop so that the indices in the loop above stay valid.
			if(null != childList) {
				var enumerator = childList.GetEnumerator();
				try {
					while(enumerator.MoveNext()) {
						var obj = enumerator.Current;
						_targetObjects.Remove(obj);
					}
				}
				finally {
					if(enumerator is IDisposable)
						((IDisposable)enumerator).Dispose();
				}
			}

			//  Add Targets from Source-Objects Options
			var filterProvider = data.SourceObject as IChooseTargetOptionsProvider;
			// The source's provider gets the last word and may adjust the list using its options
			// control.
			if(null != filterProvider)
				filterProvider.FilterTargetObjects(_targetObjects, _optionsControl);

			// True only when at least one target remains after all exclusions and filtering.
			return _targetObjects.Count > 0;
		}

		/// <summary>Clones the object, deeply.</summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			// A null destination throws, copying to itself does nothing, and a destination of any
			// other type throws.
			if(null == destination)
				throw new BaseArgumentNullException("destination");
			if(destination == this)
				return;
			var dest = destination as ChooseTargetData;
			if(!(destination is ChooseTargetData))
				throw new BaseArgumentException("destination has unsupported type", "destination");

			dest._targetType = _targetType;
			dest._foilSelection = new FoilSelectionList(_foilSelection);
			dest._targetObjects = (BaseObjectCollList) _targetObjects.Clone();
			dest._optionsControl = _optionsControl;
		}

		/// <summary>Adds wizard pages to a wizard.</summary>
		public bool AddWizardPages(CyWizardPageArgs args)
		{
			// With null arguments no page is added; otherwise a single page bound to this data is
			// appended to the wizard.
			if(null == args)
				return false;

			var page = new ChooseTargetPage();
			page.SetDataReference(this);
			args.WizardDialog.WizardPages.Add(page);
			return true;
		}
        public override object Clone()
        {
            // Goes through the copy constructor, so a clone gets a new foil selection list and a
            // cloned target list but shares the options control.
            return new ChooseTargetData(this);
        }
		#endregion


		#region Private Methods

		/// <summary>
		/// Returns the first ChooseSourcePropsData in DialogDataObjects, or null when there is none
		/// or the collection is null.
		/// </summary>
		private ChooseSourcePropsData FindChooseSourcePropsData()
		{
			if(null != DialogDataObjects) {
				var enumerator = DialogDataObjects.GetEnumerator();
				try {
					while(enumerator.MoveNext()) {
						var item = enumerator.Current;
						if(item is ChooseSourcePropsData)
							return item as ChooseSourcePropsData;
					}
				}
				finally {
					if(enumerator is IDisposable)
						((IDisposable)enumerator).Dispose();
				}
			}
			return null;
		}

		/// <summary>
		/// A null foil adds nothing. Matching objects are appended without a duplicate check.
		/// </summary>
		private void CollectSelectableTargetObjects(BFoil foil, Type refType)
		{
			if(null != foil) {
				var baseObjEnumerator = foil.BaseObjectList.GetEnumerator();
				try {
					while(baseObjEnumerator.MoveNext()) {
						var obj = baseObjEnumerator.Current;
						var objType = obj.GetType();
						// IsSubclassOf matches derived classes only, so an object whose type
						// merely implements the same interfaces is not added.
						if(objType.Equals(refType) || objType.IsSubclassOf(refType))
							_targetObjects.Add(obj);
					}
				}
				finally {
					if(baseObjEnumerator is IDisposable)
						((IDisposable)baseObjEnumerator).Dispose();
				}
			}
		}

		#endregion
	}

	/// <remarks>Designed for CyCore 8</remarks>
	public class ChooseTargetPage : CyWizardPage
	{
		public ChooseTargetPage()
		{
			InitializeComponent();

			//  Attach Event Handlers
			ultraOptionSet.ValueChanged += OnWizardPageChanged;
			// Both the option set and the foil list box report changes through the same handler.
			this.foilSelectionListBox.FoilSelectionChanged += OnWizardPageChanged;
		}

		#region Event Handlers

		/// <summary>Handles event InitDialogPage.</summary>
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			base.OnInitDialogPage(sender, e);
			var data = Data as ChooseTargetData;
			if(null != data) {
				// The source object's options control, if any, is placed into the options panel
				// when the page initializes.
				if(null != data.OptionsControl)
					this.panelOptions.Controls.Add(data.OptionsControl);
			}
		}

		/// <summary>Updates dialog data object or dialog controls.</summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Guards against re-entry, because setting the controls' values below raises their
			// change events, which lead back here.
			if(updatingDialogData)
				return UpdateDialogDataResult.NoOperation;

			var data = Data as ChooseTargetData;
			if(null == data)
				return UpdateDialogDataResult.DataTypeInvalid;

			updatingDialogData = true;
			UpdateDialogDataResult result;
			// True copies the controls into the data object; false copies the data object into the
			// controls.
			if(updateDialogData) {
				// This cast relies on the option set items carrying the values 0 to 3, in the same
				// order as the enum.
				data.TargetType = (ChooseTargetData.ChooseTargetType) ultraOptionSet.Value;
				result = UpdateDialogDataResult.DataValidated;
			}
			else {
				this.foilSelectionListBox.FoilSelection = data.FoilSelection;
				ultraOptionSet.Value = (int)data.TargetType;
				result = UpdateDialogDataResult.DialogUpdated;
			}
			updatingDialogData = false;

			// Runs after either direction, so the foil list is enabled only for ChosenFoils and
			// the pick button only for SelectObjects.
			this.foilSelectionListBox.Enabled = data.TargetType == ChooseTargetData.ChooseTargetType.ChosenFoils;
			buttonSelectObjects.Enabled = data.TargetType == ChooseTargetData.ChooseTargetType.SelectObjects;

			return result;
		}

		/// <summary>Handles the FinishingDialogPage event.</summary>
		protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
		{
			// Targets are collected only when the wizard closes with OK, so cancelling leaves the
			// list as it was.
			if(e.Result == System.Windows.Forms.DialogResult.OK) {
				var data = Data as ChooseTargetData;
				if(null != data) {
					if(false == data.CollectTargetObjects()) {
						string moreInfo;
						if(data.TargetType == ChooseTargetData.ChooseTargetType.SelectObjects)
							moreInfo = Brivelin.PrilaZo.ResourceHelper.GetString("CyCore_ChooseTargetPage_NoTargetsInRegionMessage");
						else
							moreInfo = Brivelin.PrilaZo.ResourceHelper.GetString("CyCore_ChooseTargetPage_NoTargetsMessage");
						var answer = System.Windows.Forms.MessageBox.Show(moreInfo, ParentForm.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
						// A missing target shows a warning worded differently for manual picking,
						// then marks the data as not validated.
						data.Validated = false;
					}
				}
			}
			base.OnFinishingDialogPage(sender, e);
		}

		private void OnSelectObjectsClicked(object sender, EventArgs e)
		{
			// BaseObject is the fallback type when there is no source data; otherwise the source's
			// selectable type limits what can be picked.
			Type refType = typeof(BaseObject);
			var data = Data as ChooseTargetData;
			if(null != data) {
				if(null != data.SourcePropsData)
					refType = data.SourcePropsData.SourceObject.GetSelectableType();
			}
			var wizard = ParentForm as CyWizard;
			var document = Application.ActiveDocument;
			if(null != document && null != data && null != wizard) {
				// The tool gets data.TargetObjects itself, so each pick changes the wizard's list
				// directly.
				var tool = new ToolSelectTarget(document, refType, data.TargetObjects, wizard);
				document.ToolStack.Push(tool, false);
			}
		}
		#endregion


		#region Designer
		#region Dispose

		/// <summary>Releases the resources used by this instance.</summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing) {
				if(components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion //  Dispose

		#region InitializeComponent

		/// <summary>Initialize components.</summary>
		private void InitializeComponent()
		{
			var resources = new System.ComponentModel.ComponentResourceManager(typeof(ChooseTargetPage));
			var valueListItem1 = new Infragistics.Win.ValueListItem();
			var valueListItem2 = new Infragistics.Win.ValueListItem();
			var valueListItem3 = new Infragistics.Win.ValueListItem();
			var valueListItem4 = new Infragistics.Win.ValueListItem();
			this.labelTargetTypes = new System.Windows.Forms.Label();
			this.ultraOptionSet = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
			this.buttonSelectObjects = new System.Windows.Forms.Button();
			this.panelOptions = new System.Windows.Forms.Panel();
			this.foilSelectionListBox = new FoilSelectionListBox();
			((System.ComponentModel.ISupportInitialize)(this.ultraOptionSet)).BeginInit();
			this.SuspendLayout();

			//  labelTargetTypes
			resources.ApplyResources(this.labelTargetTypes, "labelTargetTypes");
			this.labelTargetTypes.Name = "labelTargetTypes";

			//  ultraOptionSet
			this.ultraOptionSet.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
			valueListItem1.DataValue = 0;
			resources.ApplyResources(valueListItem1, "valueListItem1");
			valueListItem2.DataValue = 1;
			resources.ApplyResources(valueListItem2, "valueListItem2");
			valueListItem3.DataValue = 2;
			resources.ApplyResources(valueListItem3, "valueListItem3");
			valueListItem4.DataValue = 3;
			resources.ApplyResources(valueListItem4, "valueListItem4");
			this.ultraOptionSet.Items.AddRange(new Infragistics.Win.ValueListItem[] { valueListItem1, valueListItem2, valueListItem3, valueListItem4 });
			this.ultraOptionSet.ItemSpacingVertical = 4;
			resources.ApplyResources(this.ultraOptionSet, "ultraOptionSet");
			this.ultraOptionSet.Name = "ultraOptionSet";
			this.ultraOptionSet.TextIndentation = 2;

			//  buttonSelectObjects
			resources.ApplyResources(this.buttonSelectObjects, "buttonSelectObjects");
			this.buttonSelectObjects.Name = "buttonSelectObjects";
			this.buttonSelectObjects.UseVisualStyleBackColor = true;
			this.buttonSelectObjects.Click += OnSelectObjectsClicked;

			//  panelOptions
			resources.ApplyResources(this.panelOptions, "panelOptions");
			this.panelOptions.Name = "panelOptions";

			//  foilSelectionListBox
			this.foilSelectionListBox.CheckOnClick = true;
			this.foilSelectionListBox.FormattingEnabled = true;
			resources.ApplyResources(this.foilSelectionListBox, "foilSelectionListBox");
			this.foilSelectionListBox.Name = "foilSelectionListBox";

			this.Controls.Add(this.panelOptions);
			this.Controls.Add(this.buttonSelectObjects);
			this.Controls.Add(this.foilSelectionListBox);
			this.Controls.Add(this.ultraOptionSet);
			this.Controls.Add(this.labelTargetTypes);
			resources.ApplyResources(this, "$this");
			this.Name = "ChooseTargetPage";

			((System.ComponentModel.ISupportInitialize)(this.ultraOptionSet)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label labelTargetTypes;
		private Infragistics.Win.UltraWinEditors.UltraOptionSet ultraOptionSet;
		private FoilSelectionListBox foilSelectionListBox;
		private System.Windows.Forms.Button buttonSelectObjects;
		private System.Windows.Forms.Panel panelOptions;
		#endregion //  Designer
		#endregion
	}
	/// <summary>
	///   Wählt ein Objekt aus
	/// </summary>
	/// <remarks>
	///   Entworfen für CyCore 7
	/// </remarks>
	public class ToolSelectTarget : Tool
	{
		#region Member
		/// <summary>
		/// The object type that picking is restricted to.
		/// </summary>
		private readonly Type                      _targetType;
		/// <summary>
		/// This is the same list object as the wizard's TargetObjects, not a copy.
		/// </summary>
		private readonly BaseObjectCollList        _targetObjectList;
		private readonly CyWizard                  _callingWizard;
		#endregion
		#region Construction
		/// <summary>
		/// The tool works on the active foil in exclusive mode, can be ended with Enter, is not
		/// restricted to the working plane and shows no cursor shape.
		/// </summary>
		public ToolSelectTarget(Document doc, Type targetType, BaseObjectCollList targetObjectList, CyWizard callingWizard) :
			base(doc, Application.ActiveFoil, null, null, ExclusiveMode.Exclusive)
		{
			//...............................................................................
			// Add flags
			flags |= ToolFlags.DoneByEnter;

			//...............................................................................
			// Restrict to working plane?
			restrictToWorkingPlane = false;

			//...............................................................................
			// Remember type of targets
			_targetType = targetType;
			_targetObjectList = targetObjectList;

			//...............................................................................
			// Remember calling dialog
			_callingWizard = callingWizard;

			//...............................................................................
			// Initialize cursor
			var curs = cursor as Brivelin.CyCore.Cursors.CursorStandard;
			if(null != curs)
				curs.TypeOfCursor = Brivelin.CyCore.Cursors.CursorStandard.CursorType.None;
		}

		public BaseObjectCollList TargetObjects
		{
			get { return _targetObjectList; }
		}
		#endregion

		#region Methoden

		/// <remarks>
		///		Überschreibt: <see cref="Brivelin.CyCore.Tools.Tool">Tool</see>
		/// </remarks>
		protected override Result TransferPoint(Vector3 point)
		{
			//...............................................................................
			// Call base class
			Tool.Result result = base.TransferPoint(point);

			// Clicks in view maps that are not geometric are ignored.
			IViewMapGeo viewMap = currentViewMap as IViewMapGeo;
			if(null == viewMap)
				return Result.GoOn;

			ObjectDetectionArgs whatDetect = new ObjectDetectionArgs();
			// Detection covers the target type plus every InternalDict key that implements
			// IPolygon and maps to that type. For example, a key K implementing IPolygon with
			// value T is added when T is the target type.
			int index = whatDetect.IncludeTypes.Add(_targetType);
			//  If included type is and interface, we also include the implementing objects
			foreach(var typePair in Application.InternalDict) {
				if(null != typePair.Key.GetInterface("IPolygon"))
				{
					if(typePair.Value == _targetType)
						index = whatDetect.IncludeTypes.Add(typePair.Key);
				}
			}

			//  If we are in plate's VM, we want to pick on roof planes as well
			if(currentViewMap.ViewMan is ViewManTopView)
				whatDetect.ActiveFoil = Application.ActiveFoil;

			IBaseObject obj = viewMap.ObjectUnderCursor(currentPixPoint, whatDetect);
			if(null != obj) {
				//  Remove and re-insert the object to re-paint its visualization...
				document.ViewManRemove((BaseObject) obj, true);

				// A click toggles the object: a listed object is unhighlighted and removed, and an
				// unlisted one is highlighted and added.
				if(_targetObjectList.Contains(obj)) {
					obj.IsHighlighted = false;
					_targetObjectList.Remove(obj);
				}
				else {
					obj.IsHighlighted = true;
					index = _targetObjectList.Add(obj);
				}

				// The object is removed before its highlight changes and inserted again
				// afterwards, so its display picks up the new highlight state.
				document.ViewManInsert((BaseObject) obj, true);
			}

			// Every click returns GoOn, so the tool keeps accepting picks.
			return Result.GoOn;
		}
		#endregion

		#region Überschreibungen

		public override void SetStatusbarText()
		{
			// Builds the status text by inserting the cursor and left-button hints into the
			// locator's format string.
			Brivelin.CyCore.Application.StatusbarText = String.Format(Brivelin.PrilaZo.ResourceHelper.GetString("CyCore_History_SingleObjLocator_StatusInfo"), Brivelin.PrilaZo.ResourceHelper.GetString("CyCore_Locator_Cursor"), Brivelin.PrilaZo.ResourceHelper.GetString("CyCore_Locator_LMBinfo"));
		}

		public override void OnActivate()
		{
			base.OnActivate();

			//  Prepare document
			bool auto = document.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);

			//  Remove and re-insert target objects to hide/unhide highlighting
			var enumerator = _targetObjectList.GetEnumerator();
			try {
				IBaseObject obj;
				while(enumerator.MoveNext()) {
					obj = enumerator.Current;
					// Only objects not yet highlighted are removed and re-inserted, so their
					// display updates without needless work.
					if(!obj.IsHighlighted) {
						document.ViewManRemove((BaseObject) obj, false);
						obj.IsHighlighted = true;
						document.ViewManInsert((BaseObject) obj, false);
					}
				}
			}
			finally {
				if(enumerator is IDisposable)
					((IDisposable)enumerator).Dispose();
			}

			// View managers are re-enabled only when the disable call returned true.
			if(auto)
				document.EnableAllViewMans(true);

			// The wizard is hidden while the user picks objects in the views.
			if(null != _callingWizard)
				_callingWizard.Hide();
		}

		public override void OnDeactivate()
		{
			base.OnDeactivate();

			//  Prepare document
			bool auto = document.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);

			//  Remove and re-insert target objects to hide/unhide highlighting
			var enumerator = _targetObjectList.GetEnumerator();
			try {
				IBaseObject obj;
				while(enumerator.MoveNext()) {
					obj = enumerator.Current;
					// Restores the unhighlighted look of every listed object when the tool ends.
					if(obj.IsHighlighted) {
						document.ViewManRemove((BaseObject) obj, false);
						obj.IsHighlighted = false;
						document.ViewManInsert((BaseObject) obj, false);
					}
				}
			}
			finally {
				if(enumerator is IDisposable)
					((IDisposable)enumerator).Dispose();
			}

			if(auto)
				document.EnableAllViewMans(true);
			// Brings the hidden wizard back once picking is over.
			if(null != _callingWizard)
				_callingWizard.Show(true);
		}
		#endregion
	}
}
