using System;
using System.Collections;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Resources;
using Brivelin.CyCore.Views;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore
{
	/// <summary>
	/// BView2D is the central data object which stores the settings of an 2D <see cref="Brivelin.CyCore.View">View</see>.
	/// It is an encapsulating object of all the settings, which can be stored in <see cref="Brivelin.Plugin.AbstractProperty">AbstractProperty's</see>.
	/// BView2D extends <see cref="Brivelin.CyCore.BView">BView</see>.
	/// BView2D is typically created by the <see cref="Brivelin.CyCore.MDIParent.CreateView">MDIParent.CreateView(...)</see> method.
	/// A newly created BView2D is inserted into the document it belongs to by calling <see cref="Brivelin.CyCore.Document.Insert(BaseObject,int,object,bool,bool)">docObj.Insert(...)</see>.
	/// This method inserts the view into the views collection of the document and calls the
	/// <see cref="Brivelin.Plugin.IDocument.StateChanged">DocumentStateModifiedDelegate</see> delegate.
	/// This delegate can be used by plug-ins to get notified when a document/view is modified.
	/// 
	/// <para>
	/// The 2D view is mainly a wrapper around all the used view manager (<see cref="Brivelin.CyCore.ViewMan2D">ViewMan2D</see>),
	/// which is stored as view-manager container (<see cref="ViewManContainer">viewManContainer</see>) here.
	/// The 2D view wrapping BView2D is only necessary to connect the view to a document,
	/// which document administrates all element inserted in the view.
	/// </para>
	/// </summary>
	/// <seealso cref="Brivelin.CyCore.MDIParent.CreateView(Brivelin.Plugin.IDocument,Brivelin.CyCore.ViewMan2D,Brivelin.CyGUI.FormProperties,System.Guid,Brivelin.CyCore.BView2D)"></seealso>
	/// <seealso cref="Brivelin.CyCore.Document.Insert(BaseObject,int,object,bool,bool)"></seealso>
	[Serializable]
	public class BView2D : BView
	{
		/// <summary>
		/// Protected member variable containing coordinate transformation from the 2D view.
		/// </summary>
		protected ViewMap2D.CoordTrans persistentCoordTrans;

		/// <summary>
		/// Creates a new 2D view-data instance and setups the values to the specified values.
		/// </summary>
		/// <param name="view"><see cref="Brivelin.CyCore.View">View</see> containing <see cref="Brivelin.CyCore.ViewMap2D">ViewMap2D</see>.</param>
		/// <param name="doc"><see cref="Brivelin.CyCore.Document">Document</see> where this object is going to be inserted.</param>
		/// <param name="name">New name for this BView2D instance: see <see cref="Brivelin.CyCore.BaseObject.ObjectName">BaseObject.ObjectName</see>.</param>
		/// <param name="workingPlane">New value for the <see cref="Brivelin.CyCore.WorkingPlane">working plane</see> owned by this BView2D instance.</param>
		/// <param name="propsList">A list of base properties, which are automatically added.</param>
		public BView2D(IView view, Document doc, string name, WorkingPlane workingPlane, IList propsList)
			: base(view, doc, name, workingPlane)
		{
			// Only property sets registered for exactly this type with sub type 0 are taken; sets
			// for derived view types or other sub types are skipped, and non-BaseProperties
			// entries are ignored. A null propsList throws here.
			Type pType = typeof(Brivelin.CyCore.BView2D);
			foreach (object o in propsList)
			{
				BaseProperties prop = o as Brivelin.CyCore.BaseProperties;
				if (prop != null)
				{
					if (prop.BaseObjectType == pType)
					{
						if (prop.BaseObjectSubType == 0)
							objectProps.Add(prop.Clone() as Brivelin.CyCore.BaseProperties);
					}
				}
			}
		}
		/// <summary>
		/// Creates a new 2D view-data instance and setups the values to the specified values.
		/// </summary>
		/// <param name="view"><see cref="Brivelin.CyCore.View">View</see> containing <see cref="Brivelin.CyCore.ViewMap2D">ViewMap2D</see>.</param>
		/// <param name="doc"><see cref="Brivelin.CyCore.Document">Document</see> where this object is going to be inserted.</param>
		/// <param name="name">New name for this BView2D instance: see <see cref="Brivelin.CyCore.BaseObject.ObjectName">BaseObject.ObjectName</see>.</param>
		/// <param name="workingPlane">New value for the <see cref="Brivelin.CyCore.WorkingPlane">working plane</see> owned by this BView2D instance.</param>
		public BView2D(IView view, Document doc, string name, WorkingPlane workingPlane)
			: base(view, doc, name, workingPlane)
		{
		}

		/// <summary>
		/// Copy constructor of the 2D view data object.
		/// </summary>
		/// <param name="source">source</param>
		public BView2D(BView2D source)
			: base(source)
		{
		}

		/// <summary>
		/// Constructor for deserialization.
		/// </summary>
		protected BView2D(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The stored transformation is only read back here. PersistentCoordTrans exposes it to
			// whoever rebuilds the 2D map after loading.
			persistentCoordTrans = (ViewMap2D.CoordTrans)info.GetValue("PersistentCoordTrans", typeof(ViewMap2D.CoordTrans));
		}

		/// <summary>Gets the coordinate transformation settings which are stored in the view after deserialization.</summary>
		/// <value></value>
		public ViewMap2D.CoordTrans PersistentCoordTrans
		{
			get
			{
				return this.persistentCoordTrans;
			}
		}
		/// <summary>
		/// Gets the view properties of this instance.
		/// </summary>
		/// <value></value>
		public View2DProperties ViewProps
		{
			get
			{
				// The lookup is by type, so this returns the first View2DProperties in the
				// property list, or null when there is none.
				return this.objectProps.GetTypedObject(typeof(View2DProperties)) as View2DProperties;
			}
		}
		/// <summary>
		/// Gets if this view is a section view or derived from a section view or not.
		/// </summary>
		public bool IsSectionView
		{	get 
			{
				// This is false whenever the view, its map or its manager is missing. Only the
				// runtime type of the manager decides it, not the SectionView flag in the
				// properties.
				return view != null ? (view.ViewMap != null ? (view.ViewMap.ViewMan != null ? view.ViewMap.ViewMan is ViewManSection : false) : false) : false;
			}
		}

		/// <summary>Gets or sets the view name.</summary>
		/// <value></value>
		/// <remarks><b>Claim:</b><para>(public)</para><seealso cref="Brivelin.CyCore.BView"/></remarks>
		public override string ViewName
		{
			get
			{
				// With no properties the name reads as an empty string instead of throwing, unlike
				// Scale.
				View2DProperties prop = ViewProps;
				if (prop != null)
					return prop.ObjectName;
				return "";
			}
			set
			{
				// A null name is ignored, and so is any name when no properties exist, so the
				// setter can silently do nothing.
				if (value != null)
				{
					View2DProperties prop = ViewProps;
					if (prop != null)
						prop.ObjectName = value;
				}
			}
		}

		/// <summary>Gets or sets the view scale.</summary>
		/// <value></value>
		/// <remarks><b>Claim:</b><para>(public)</para></remarks>
		/// <exception cref="Brivelin.CyUtil.BaseNullReferenceException"></exception>
		public virtual double Scale
		{
			get
			{
				View2DProperties prop = ViewProps;
				if (prop != null)
				{
					// Unlike ViewName, Scale has no fallback value and throws when the properties
					// are missing.
					return prop.Scale;
				}
				else
					throw new BaseNullReferenceException("ViewProps are null");
			}
			set
			{
				View2DProperties prop = ViewProps;
				if (prop != null)
				{
					prop.Scale = value;
				}
				else
					throw new BaseNullReferenceException("ViewProps are null");
			}
		}
		/// <summary>Defines which actions must be finished after the document is inserted.</summary>
		/// <param name="sendEvents">If true, events must be sent.</param>
		/// <remarks><b>Claim:</b><para>(public)</para></remarks>
		public override void FinalizeInsert(bool sendEvents)
		{
			// The notification is sent whatever sendEvents says.
			DocumentManager DocManager = Application.DocManager as Brivelin.CyCore.DocumentManager;
			if (DocManager != null)
				DocManager.NotifyViewSettingsChanged(new ViewEventArgs(this.View));
		}
		
		/// <summary>Defines the actions after data update.</summary>
		/// <param name="eventArgs">Eventargs provided by the event clause. Can contain data about the type of the event.</param>
		/// <remarks><b>Claim:</b><para>(public)</para></remarks>
		/// <exception cref="Brivelin.CyUtil.BaseException">base</exception>
		protected override void OnAppliedData(AppliedDataEventArgs eventArgs)
		{
			base.OnAppliedData(eventArgs);
			// Before the view or its map exists there is nothing to push settings into. The base
			// handling above has already run at this point.
			if ((this.view == null) || (this.view.ViewMap == null))
				return;
			// A null argument or null data counts as "everything changed".
			// OnDeserializationFinished relies on this to set the window title.
			bool Applied = true;
			if (eventArgs != null)
			{
				if ((eventArgs.Data != null))
				{
					// Check if ViewProperties are changed
					Applied = eventArgs.Data is View2DProperties;
				}
			}
			View2DProperties prop = ViewProps;
			if ((Applied) && (prop != null))
			{
				Form f = view.ViewMap.ViewForm;
				// The window title has the form document name, separator, view name.
				// UpdateModified builds the same string, so change both together.
				if (f != null)
					f.Text = this.Document.DocumentName + Brivelin.CyCore.Document.docNameViewNameSeperator + prop.ObjectName;
				// The group name follows the view name so that both stay equal.
				groupName = prop.ObjectName;
				ViewMan2D vm = view.ViewMap.ViewMan as ViewMan2D;
				if (vm != null)
				{
					bool redraw = false;

					// A tolerant comparison is used, so tiny floating point differences in the
					// scale do not trigger a full reinsert of all objects.
					if (Util.NearEqual(prop.Scale, vm.Scale) == false)
					{
						vm.Scale = prop.Scale;
						redraw = true;
					}

					// The flags are built on a copy. Bits other than these three are carried over
					// unchanged from the current manager.
					ViewMan2D.Representation2D repFlags = vm.RepresentationFlags;
					if (prop.Exact3DObjects)
						repFlags |= ViewMan2D.Representation2D.MeshObjectsExact;
					else
						repFlags &= ~ViewMan2D.Representation2D.MeshObjectsExact;
					if (prop.Contour3DObjects)
						repFlags |= ViewMan2D.Representation2D.MeshObjectsContour;
					else
						repFlags &= ~ViewMan2D.Representation2D.MeshObjectsContour;
					if (prop.SectionHiddenLine)
						repFlags |= ViewMan2D.Representation2D.HiddenLineSection;
					else
						repFlags &= ~ViewMan2D.Representation2D.HiddenLineSection;

					ViewManSection vmS = vm as ViewManSection;
					if (vmS != null)
					{
						// Here != compares references. Since the values are copied into the
						// manager's own object, the two normally differ, and this branch then
						// marks a redraw on every apply.
						if (vmS.ClipLineProps != prop.ClipLineProps)
						{
							vmS.ClipLineProps.CopyValuesFrom(prop.ClipLineProps);
							redraw = true;
						}
						if (vmS.ClipDefaultFillProps != prop.ClipFillProps)
						{
							vmS.ClipDefaultFillProps.CopyValuesFrom(prop.ClipFillProps);
							redraw = true;
						}
						// This flag is plain bool, so it only counts as a change when the value
						// really differs.
						if (vmS.ApplyClipFillPropsGenerally != prop.ApplyClipFillPropsGenerally)
						{
							vmS.ApplyClipFillPropsGenerally = prop.ApplyClipFillPropsGenerally;
							redraw = true;
						}
					}

					// The representation flags are only written when they differ, so an unchanged
					// apply does not touch the manager.
					if (repFlags != vm.RepresentationFlags)
					{
						vm.RepresentationFlags = repFlags;
						redraw = false;
					}
					if (redraw)
					{
						// Scale and clip settings take effect on existing objects only after all
						// of them are reinserted.
						vm.ReInsertAllObjects();
					}
				}
				// Listeners are told about the change only when the view properties were part of
				// the apply.
				DocumentManager DocManager = Application.DocManager as DocumentManager;
				if (DocManager != null)
					DocManager.NotifyViewSettingsChanged(new ViewEventArgs(this.View));
			}
		}
		
		
		/// <summary>Defines the mechanism, how to update a modified 2D view.</summary>
		/// <param name="eventArgs">Eventargs provided by the event clause. Can contain data about the type of the event.</param>
		/// <remarks><b>Claim:</b><para>(public)</para>If the object itself is concerned, take the opportunity to update it.</remarks>
		/// <seealso cref="Brivelin.CyCore.BaseObject.UpdateModified">BaseObject.UpdateModified</seealso>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			// Events raised for other objects are ignored. This view only reacts to changes of
			// itself.
			if (eventArgs.Sender != this)
				return;
			if ((this.view == null) || (this.view.ViewMap == null))
				return;
			// After undo reinserts this view, the map is pointed back at this instance and the
			// title and group name are restored. Unlike ViewName, this path assumes ViewProps is
			// not null.
			if (eventArgs.Description == BaseObjectEventDescription.ObjectUndoInserted)
			{
				BView2D ovw = eventArgs.Data as BView2D;
				if (ovw == null)
					return;
				this.view.ViewMap.ViewFoil = this;
				Form f = view.ViewMap.ViewForm;
				if (f != null)
					f.Text = this.Document.DocumentName + Brivelin.CyCore.Document.docNameViewNameSeperator + this.ViewProps.ObjectName;
				groupName = this.ViewProps.ObjectName;
			}
		}
		
		/// <summary>Gets the real type name of an object.</summary>
		/// <param name="nameCase">Enumeration, defining which text is requested ("standard","singular","plural").</param>
		/// <returns>A more detailed and maybe localized type description.</returns>
		/// <remarks><b>Claim:</b><para>(public)</para></remarks>
		/// <seealso cref="Brivelin.CyCore.BaseObject.GetTypeName">BaseObject.GetTypeName</seealso>
		public override string GetTypeName(TypeNameCase nameCase)
		{
			switch (nameCase)
			{
				case TypeNameCase.Standard:
					// These resource keys must exist. Any other case falls back to the base
					// naming.
					return Brivelin.CyCore.ResourceHelper.GetString("BView2D.TypeName");
				case TypeNameCase.Singular:
					return Brivelin.CyCore.ResourceHelper.GetString("BView2D.TypeNameSingle");
				case TypeNameCase.Plural:
					return Brivelin.CyCore.ResourceHelper.GetString("BView2D.TypeNamePlural");
				default:
					return base.GetTypeName(nameCase);
			}
		}
		
		/// <summary>
		/// Function creates a copy for undo without callbacks or length information.
		/// </summary>
		/// <remarks><b>Claim:</b><para>(public)</para></remarks>
		/// <returns>Undo copy.</returns>
		public override object CloneUndo()
		{
			BView2D ret = new BView2D(this);
			// The undo copy drops the visible-category and visible-foil sets, so undoing a view
			// change does not restore those visibility lists.
			ViewVisibleCategories vvc = ret.Properties.GetTypedObject(typeof(ViewVisibleCategories)) as ViewVisibleCategories;
			if (vvc != null)
				ret.Properties.Remove(vvc);
			ViewVisibleFoils vvf = ret.Properties.GetTypedObject(typeof(ViewVisibleFoils)) as ViewVisibleFoils;
			if (vvf != null)
				ret.Properties.Remove(vvf);
			return ret;
		}
		/// <summary>Deep copy of the object.</summary>
		/// <remarks><b>Claim:</b><para>(public)</para></remarks>
		/// <returns>Copy of this object.</returns>
		public override object Clone()
		{
			BView2D ret = new BView2D(this);
			// A plain copy keeps the GUID. Clone gives the copy a new GUID so it can live in the
			// document next to the source.
			ret.objectGuid = Guid.NewGuid();
			return ret;
		}
		/// <summary>Function is called when deserialization has finished.</summary>
		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();
			// The view manager must already be in the document's container under the stored GUID
			// and must be a 2D manager, or loading fails.
			ViewMan2D viewMan = this.objectDocument.ViewManContainer[this.viewManGuid] as ViewMan2D;
			if (viewMan == null)
			{
				throw new SerializationException("Exception.InvalidDataViewMan");
			}
			View2DProperties vProps = ViewProps;
			if (vProps != null)
			{
				// The properties are refreshed from the loaded manager, so the manager's stored
				// state wins over the serialized property values.
				ViewMan2D.Representation2D representationFlags = viewMan.RepresentationFlags;
				
				vProps.Scale = viewMan.Scale;
				// Each flag test keeps a bit only when the masked result equals the mask. For
				// example, with MeshObjectsExact set, Exact3DObjects becomes true.
				vProps.Exact3DObjects = (ViewMan2D.Representation2D.MeshObjectsExact == (representationFlags & ViewMan2D.Representation2D.MeshObjectsExact));
				vProps.Contour3DObjects = (ViewMan2D.Representation2D.MeshObjectsContour == (representationFlags & ViewMan2D.Representation2D.MeshObjectsContour));
				vProps.SectionHiddenLine = (ViewMan2D.Representation2D.HiddenLineSection == (representationFlags & ViewMan2D.Representation2D.HiddenLineSection));
				ViewManSection vmS = viewMan as ViewManSection;
				if (vmS != null)
				{
					// SectionView mirrors the manager's type. A section manager also supplies the
					// clip line, fill and apply-generally settings.
					vProps.SectionView = true;
					vProps.ClipLineProps.CopyValuesFrom(vmS.ClipLineProps);
					vProps.ClipFillProps.CopyValuesFrom(vmS.ClipDefaultFillProps);
					vProps.ApplyClipFillPropsGenerally = vmS.ApplyClipFillPropsGenerally;
				}
				else
					vProps.SectionView = false;
			}
			// The form has to be recreated before the apply below, because OnAppliedData returns
			// early without a view map.
			this.view = Application.MDIParent.RecreateView(this.Document, viewMan, viewGuid, formProps, activeFoilGuid, this);
			OnAppliedData(null); //Sonst wird der Name der MDIForm nicht gesetzt
		}

		/// <summary>
		/// Function for preparement of the dialog page for this BaseObject (property sheets).
		/// </summary>
		/// <param name="args">Arguments, buttons are passed here ...</param>
		/// <returns>List containing <see cref="Brivelin.Plugin.AbstractProperty">properties</see>.</returns>
		/// <remarks><b>Claim:</b><para>(public)</para></remarks>
		public override System.Collections.IList PreparePageDialog(Brivelin.CyGUI.Base.CyDialogPageArgs args)
		{
			System.Collections.IList list = base.PreparePageDialog(args);
			if (args != null)
			{
				// The dialog is set to handle only the data it presents, for both data and
				// defaults events.
				args.PageDialog.DataEventHandling = PageEventHandlingType.OnlyPresentedData;
				args.PageDialog.DefaultsEventHandling = PageEventHandlingType.OnlyPresentedData;
			}
			return list;
		}

		/// <summary>
		/// Stores the view data, including the current coordinate transformation, for serialization.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
			// The current transformation is taken live from the map at save time. Without a 2D
			// map, the value loaded earlier, possibly null, is written again. A null view throws
			// here.
			ViewMap2D viewMap = this.view.ViewMap as ViewMap2D;
			if (viewMap != null)
			{
				persistentCoordTrans = viewMap.CoordinateTransformation;
			}
			info.AddValue("PersistentCoordTrans", this.persistentCoordTrans);
		}
	}
}
