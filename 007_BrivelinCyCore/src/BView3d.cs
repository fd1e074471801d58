using System;
using System.Collections;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyCore.Views;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Serialization;
using Brivelin.CyCore.Resources;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore
{
	/// <summary>
	/// BView3D is the central data object which stores the settings of an 3D <see cref="Brivelin.Plugin.IView">View</see>.
	/// It (the BView3D) is an encapsulating object of all the settings, which can be stored in AbstractProperty.
	/// BView3D extends <see cref="Brivelin.CyCore.BView">BView</see>.
	/// BView3D is typically created by the <see cref="Brivelin.CyCore.MDIParent.CreateView">MDIParent.CreateView(...)</see> method.
	/// A newly created BView3D is inserted into the document it belongs to by calling <see cref="Brivelin.CyCore.Document.Insert(BaseObject,int,object,bool,bool)">docObj.Insert(...)</see>.
	/// This method inserts the view into the views collection of the document and calls the
	/// <see cref="Brivelin.Plugin.IDocument.StateChanged">DocumentStateModifiedDelegate</see> delegate.
	/// This delegate can be used by plug-ins to get notified when a document/view is modified.
	/// 
	/// <para>
	/// The 3D view is mainly a wrapper around all the used view manager (<see cref="Brivelin.CyCore.ViewMan3D">ViewMan3D</see>),
	/// which are stored as view-manager container (viewManContainer) here.
	/// The 3D view wrapping BView3D is only necessary to connect the view to a document,
	/// which document administrates all element inserted in the view.
	/// </para>
	/// </summary>
	/// <seealso cref="Brivelin.CyCore.MDIParent.CreateView(Brivelin.Plugin.IDocument,Brivelin.CyCore.ViewMan3D,Brivelin.CyGUI.FormProperties,System.Guid,Brivelin.CyCore.BView3D)">MDIParent.CreateView</seealso>
	/// <seealso cref="Brivelin.CyCore.Document.Insert(BaseObject,int,object,bool,bool)">Document.Insert</seealso>

	[Serializable]
	public class BView3D : BView
	{
		/// <summary>
		/// Constructor for deserialization, reads the stored view point parameters
		/// if the file version provides them.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected BView3D(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Camera values are optional. The flag stays false unless all five values have been
			// read.
			viewParamsLoaded = false;
			try
			{
				// Only files whose version passes this check carry camera values. Older files keep
				// the default camera.
				if (DocumentLoader.CheckFileVersion(context, 0, 5))
				{
					fieldOfView = (double)info.GetValue("BView3D_FOV", typeof(double));
					ortho = (bool)info.GetValue("BView3D_Ortho", typeof(bool));
					position = (Vector3)info.GetValue("BView3D_Pos", typeof(Vector3));
					target = (Vector3)info.GetValue("BView3D_Trg", typeof(Vector3));
					up = (Vector3)info.GetValue("BView3D_Up", typeof(Vector3));
					viewParamsLoaded = true;
				}
			}
			catch
			{
				viewParamsLoaded = false;
			}
		}
		//position, target, up, ortho projection, field of view (angle)
		private readonly Vector3 position;
		private readonly Vector3 target;
		private readonly Vector3 up;
		private readonly bool ortho;
		private readonly double fieldOfView;
		/// <summary>
		/// Creates a new 3D view-data instance and setups the values to the specified values.
		/// </summary>
		/// <param name="view">Underlying IView object.</param>
		/// <param name="doc">Document where this object is going to be inserted.</param>
		/// <param name="name">New name for this BView3D instance: see <see cref="Brivelin.CyCore.BaseObject.ObjectName">BaseObject.ObjectName</see>.</param>
		/// <param name="workingPlane">New value for the working plane owned by this BView3D instance.</param>
		/// <param name="propsList">A list of base properties, which are automatically added.</param>
		/// <seealso cref="Brivelin.CyCore.MDIParent.CreateView(Brivelin.Plugin.IDocument,Brivelin.CyCore.ViewMan3D,Brivelin.CyGUI.FormProperties,System.Guid,Brivelin.CyCore.BView3D)">MDIParent.CreateView</seealso>
		/// <seealso cref="Brivelin.CyCore.WorkingPlane"></seealso>
		/// <seealso cref="Brivelin.CyCore.Document.Insert(BaseObject,int,object,bool,bool)">Document.Insert</seealso>
		public BView3D(IView view, Document doc, string name, WorkingPlane workingPlane, IList propsList)
			: base(view, doc, name, workingPlane)
		{
			Type pType = typeof(Brivelin.CyCore.BView3D);
			// Same filter as in the 2D view: only exact-type sets with sub type 0 are cloned in. A
			// null list throws here.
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
		/// Copy constructor of the 3D view data object.
		/// </summary>
		/// <param name="source">source</param>
		public BView3D(BView3D source)
			: base(source)
		{
		}

		/// <summary>
		/// Gets the properties of this view.
		/// (mainly view dependent settings, like EyePoint, ...)
		/// </summary>
		/// <value>properties of this view.</value>
		public Brivelin.CyCore.Views.View3DProperties ViewProps
		{
			get
			{
				// These getters return null when the set is absent. OnAppliedData checks for that
				// before applying.
				return this.objectProps.GetTypedObject(typeof(Brivelin.CyCore.Views.View3DProperties)) as Brivelin.CyCore.Views.View3DProperties;
			}
		}
		/// <summary>
		/// Gets the visual settings of this view.
		/// </summary>
		/// <value>Visual settings of this view.</value>
		public Brivelin.CyCore.Settings.ViewSettings VisuProps
		{
			get
			{
				return this.objectProps.GetTypedObject(typeof(Brivelin.CyCore.Settings.ViewSettings)) as Brivelin.CyCore.Settings.ViewSettings;
			}
		}
		/// <summary>
		/// Gets the sun and moon properties of this view.
		/// </summary>
		/// <value>Sun and moon settings of this view.</value>
		public Brivelin.CyCore.Graphics3D.SunAndMoonData SunAndMoonProps
		{
			get
			{
				return this.objectProps.GetTypedObject(typeof(Brivelin.CyCore.Graphics3D.SunAndMoonData)) as Brivelin.CyCore.Graphics3D.SunAndMoonData;
			}
		}
		/// <summary>
		/// Gets the snap properties of this view.
		/// </summary>
		/// <value>Snap settings of this view.</value>
		public Brivelin.CyCore.Settings.Snap3dSettings SnapProps
		{
			get
			{
				return this.objectProps.GetTypedObject(typeof(Brivelin.CyCore.Settings.Snap3dSettings)) as Brivelin.CyCore.Settings.Snap3dSettings;
			}
		}
		/// <summary>
		/// Gets the raytrace properties, creating them if missing.
		/// </summary>
		/// <value>Raytrace settings of this view.</value>
		public Brivelin.CyCore.Settings.RaytraceSettings RaytraceProps
		{
			get
			{
				Brivelin.CyCore.Settings.RaytraceSettings settings = this.objectProps.GetTypedObject(typeof(Brivelin.CyCore.Settings.RaytraceSettings)) as Brivelin.CyCore.Settings.RaytraceSettings;
				// Raytrace and walkthrough settings are created on first read and added to the
				// property list, so reading them changes the object. This is how documents without
				// these sets get them.
				if (settings == null)
				{
					settings = new Brivelin.CyCore.Settings.RaytraceSettings();
					// The index Add returns is not used.
					int pos = this.objectProps.Add(settings);
				}
				return settings;
			}
		}

		/// <summary>
		/// Gets the walkthrough properties, creating them if missing.
		/// </summary>
		/// <value>Walkthrough settings of this view.</value>
		public Brivelin.CyCore.Settings.WalkthroughSettings WalkthroughProps
		{
			get
			{
				Brivelin.CyCore.Settings.WalkthroughSettings settings = this.objectProps.GetTypedObject(typeof(Brivelin.CyCore.Settings.WalkthroughSettings)) as Brivelin.CyCore.Settings.WalkthroughSettings;
				if (settings == null)
				{
					settings = new Brivelin.CyCore.Settings.WalkthroughSettings();
					this.objectProps.Add(settings);
				}
				return settings;
			}
		}

		/// <summary>
		/// Gets or sets the view name.
		/// </summary>
		/// <value></value>
		/// <remarks><b>Claim:</b><para>(public)</para><seealso cref="Brivelin.CyCore.BView"/></remarks>
		public override string ViewName
		{
			get
			{
				// A missing property set gives an empty name.
				View3DProperties prop = ViewProps;
				if (prop != null)
					return prop.ObjectName;
				return "";
			}
			set
			{
				// A null name, or no property set, leaves the name unchanged.
				if (value != null)
				{
					View3DProperties prop = ViewProps;
					if (prop != null)
						prop.ObjectName = value;
				}
			}
		}
		/// <summary>
		/// Defines which actions must be finished after the document is inserted.
		/// </summary>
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
			// Nothing can be applied before the view map exists.
			if ((this.view == null) || (this.view.ViewMap == null))
				return;
			bool ViewPropsAppliement = true;
			bool VisuPropsAppliement = true;
			bool SnapPropsAppliement = true;
			bool SunPropsAppliement = true;

			// Check if ViewProperties are changed
			Form f;
			// With null args or null data all four groups count as changed. On load every setting
			// is pushed into the map.
			if (eventArgs != null)
			{
				if ((eventArgs.Data != null))
				{
					// Otherwise only the group whose type matches the applied data is pushed, so
					// editing snap settings does not touch visual or sun settings.
					ViewPropsAppliement = eventArgs.Data is View3DProperties;
					VisuPropsAppliement = eventArgs.Data is ViewSettings;
					SnapPropsAppliement = eventArgs.Data is Brivelin.CyCore.Settings.Snap3dSettings;
					SunPropsAppliement = eventArgs.Data is SunAndMoonData;
				}
			} //otherwise no Object is applied

			View3DProperties prop = ViewProps;
			// The title, group name and change notification depend only on the view properties.
			// They are the same title format as in UpdateModified.
			if ((ViewPropsAppliement) && (prop != null))
			{
				f = view.ViewMap.ViewForm;
				if (f != null)
					f.Text = this.Document.DocumentName + Brivelin.CyCore.Document.docNameViewNameSeperator + prop.ObjectName;
				groupName = prop.ObjectName;
				DocumentManager DocManager = Application.DocManager as DocumentManager;
				if (DocManager != null)
					DocManager.NotifyViewSettingsChanged(new ViewEventArgs(this.View));
			}
			ViewSettings vprop = VisuProps;
			if ((VisuPropsAppliement) && (vprop != null))
			{
				// The visual, snap and sun settings only apply to a 3D map. Any other map type is
				// skipped silently.
				Brivelin.CyCore.ViewMap3D viewMap = this.view.ViewMap as Brivelin.CyCore.ViewMap3D;
				if (viewMap != null)
					vprop.ApplyToViewMap(viewMap);
			}
			Brivelin.CyCore.Settings.Snap3dSettings sprop = SnapProps;
			if ((SnapPropsAppliement) && (sprop != null))
			{
				Brivelin.CyCore.ViewMap3D viewMap = this.view.ViewMap as Brivelin.CyCore.ViewMap3D;
				if (viewMap != null)
					sprop.ApplyToViewMap(viewMap);
			}
			SunAndMoonData sunAndMoonProps = SunAndMoonProps;
			if ((SunPropsAppliement) && (sunAndMoonProps != null))
			{
				Brivelin.CyCore.ViewMap3D viewMap = this.view.ViewMap as Brivelin.CyCore.ViewMap3D;
				if (viewMap != null)
					sunAndMoonProps.ApplyToViewMap(viewMap);
			}
		}
		/// <summary>Defines the mechanism, how to update a modified 3D view.</summary>
		/// <param name="eventArgs">Eventargs provided by the event clause. Can contain data about the type of the event.</param>
		/// <remarks><b>Claim:</b><para>(public)</para>If the object itself is concerned, take the opportunity to update it.</remarks>
		/// <seealso cref="Brivelin.CyCore.BaseObject.UpdateModified">BaseObject.UpdateModified</seealso>
		public override void UpdateModified(BaseObjectEventArgs eventArgs)
		{
			// This view only reacts to events it raised itself.
			if (eventArgs.Sender != this)
				return;
			if ((this.view == null) || (this.view.ViewMap == null))
				return;
			// After undo reinserts the view, the map is pointed back at this instance and the
			// title is restored. ViewProps must not be null here.
			if (eventArgs.Description == BaseObjectEventDescription.ObjectUndoInserted)
			{
				BView3D ovw = eventArgs.Data as BView3D;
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
					return Brivelin.CyCore.ResourceHelper.GetString("BView3D.TypeName");
				case TypeNameCase.Singular:
					return Brivelin.CyCore.ResourceHelper.GetString("BView3D.TypeNameSingle");
				case TypeNameCase.Plural:
					return Brivelin.CyCore.ResourceHelper.GetString("BView3D.TypeNamePlural");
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
			BView3D ret = new BView3D(this);
			// The visibility sets are left out of the undo copy, so undo does not roll back
			// visibility.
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
			BView3D ret = new BView3D(this);
			// The copy gets its own GUID. The copy constructor alone would keep the source's.
			ret.objectGuid = Guid.NewGuid();
			return ret;
		}
		/// <summary>
		/// Stores the view data, including the current view point, for serialization.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
			// The camera is read live from the map at save time. Without a 3D map no camera keys
			// are written, and loading then keeps the default camera. A null view throws here.
			ViewMap3D viewMap = this.view.ViewMap as ViewMap3D;
			if (viewMap != null)
			{
				BViewPoint viewPoint = viewMap.ExtractViewPoint();
				// These key names must match those read in the deserialization constructor.
				info.AddValue("BView3D_Pos", viewPoint.Position);
				info.AddValue("BView3D_Trg", viewPoint.Target);
				info.AddValue("BView3D_Up", viewPoint.Up);
				info.AddValue("BView3D_Ortho", viewPoint.Ortho);
				info.AddValue("BView3D_FOV", viewPoint.FieldOfView);
			}
		}
		/// <summary>Function is called when deserialization has finished.</summary>
		public override void OnDeserializationFinished()
		{
			base.OnDeserializationFinished();
			// A missing or non-3D manager for the stored GUID aborts loading.
			ViewMan3D viewMan = this.objectDocument.ViewManContainer[this.viewManGuid] as ViewMan3D;
			if (viewMan == null)
			{
				throw new SerializationException("Exception.InvalidDataViewMan");
			}
			// The view must exist, and settings must be applied, before the camera is set. A map
			// created later would not get the stored viewpoint.
			this.view = Application.MDIParent.RecreateView(this.Document, viewMan, viewGuid, formProps, activeFoilGuid, this);
			OnAppliedData(null); //Sonst wird der Name der MDIForm nicht gesetzt
			// The stored camera is applied once, and only if all values were read.
			if (this.viewParamsLoaded)
			{
				ViewMap3D viewMap = this.view.ViewMap as ViewMap3D;
				if (viewMap != null)
				{
					BViewPoint viewPoint = new BViewPoint(this.objectDocument);
					viewPoint.FieldOfView = this.fieldOfView;
					viewPoint.Ortho = this.ortho;
					viewPoint.Position = this.position;
					viewPoint.Target = this.target;
					viewPoint.Up = this.up;
					viewMap.SetViewpoint(viewPoint);
					viewParamsLoaded = false; //if someone clone us, the view is not correctly reconstructed.
				}
			}
		}

		/// <summary>
		/// Function for preparement of the dialog page for this BaseObject (property sheets).
		/// </summary>
		/// <param name="args">Arguments, buttons are passed here ...</param>
		/// <returns>List containing properties.</returns>
		/// <remarks><b>Claim:</b><para>(public)</para></remarks>
		public override System.Collections.IList PreparePageDialog(CyDialogPageArgs args)
		{
			System.Collections.IList list = base.PreparePageDialog(args);
			if (args != null)
			{
				args.PageDialog.DataEventHandling = PageEventHandlingType.OnlyPresentedData;
				args.PageDialog.DefaultsEventHandling = PageEventHandlingType.OnlyPresentedData;
			}
			return list;
		}
		/// <summary>
		/// This flag is true, when all elements are deserialized and the view is built
		/// and the viewparams can be set (the viewmap is created)
		/// </summary>
		private bool viewParamsLoaded;
	}
}
