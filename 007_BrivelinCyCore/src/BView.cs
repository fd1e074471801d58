using System;
using System.Runtime.Serialization;

using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore
{
	/// <summary>
	/// BView
	/// </summary>
	[Serializable]
	public abstract class BView : BFoil
	{
		#region Protected Members

		/// <summary>
		/// CView
		/// </summary>
		protected IView view;
		/// <summary>
		/// ViewGuid
		/// </summary>
		protected Guid viewGuid;
		/// <summary>
		/// ViewManGuid
		/// </summary>
		protected Guid viewManGuid;
		/// <summary>
		/// ActiveFoilGuid
		/// </summary>
		protected Guid activeFoilGuid;
		/// <summary>
		/// FormProps
		/// </summary>
		protected CyFormProps formProps;
		#endregion


		#region Constructors / Destructor
		/// <summary>
		/// Standard constructor
		/// </summary>
		/// <param name="view">View</param>
		/// <param name="doc">Document</param>
		/// <param name="name">Name</param>
		/// <param name="workingPlane">WorkingPlane</param>
		public BView(IView view, Document doc, string name, WorkingPlane workingPlane)
			: base(doc, name, workingPlane, false)
		{
			this.view = view;
		}
		/// <summary>
		/// Copy constructor
		/// </summary>
		/// <param name="source">Source object</param>
		public BView(BView source)
			: base(source)
		{
			// The copy shares the source's view instance.
			this.view = source.view;
		}
		/// <summary>
		/// Deserialization constructor
		/// </summary>
		/// <param name="info">Serializationinfo</param>
		/// <param name="context">Streamingcontext</param>
		protected BView(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Only guids and form settings are restored here, not a live view; view stays null,
			// and IsValid is false, until OnCustomViewCreation supplies one.
			this.viewGuid = (Guid)info.GetValue("ViewGuid", typeof(Guid));
			this.viewManGuid = (Guid)info.GetValue("ViewManGuid", typeof(Guid));
			this.activeFoilGuid = (Guid)info.GetValue("ActiveFoilGuid", typeof(Guid));
			this.formProps = (CyFormProps)info.GetValue("FormProps", typeof(CyFormProps));
		}
		#endregion

		#region ISerializable Members

		/// <summary>
		/// On Serialization
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			// Saving needs a live view with a view map and view manager.
			info.AddValue("ViewGuid", this.view.ViewGuid);
			info.AddValue("ViewManGuid", this.view.ViewMap.ViewMan.ViewManGuid);
			// An empty guid is written when the view has no active foil.
			info.AddValue("ActiveFoilGuid", this.view.ViewMap.ActiveFoil == null ? Guid.Empty : this.view.ViewMap.ActiveFoil.ObjectGuid);
			info.AddValue("FormProps", this.view.FormProps.FormProps);
		}

		#endregion
		#region Public Properties

		/// <summary>
		/// CView
		/// </summary>
		public IView View
		{
			get
			{
				return this.view;
			}
		}

		/// <summary>
		/// IsValid
		/// </summary>
		public virtual bool IsValid
		{
			get
			{
				return (view != null);
			}
		}

		/// <summary>
		/// Views name
		/// </summary>
		public abstract string ViewName { get; set; }


		#endregion


		#region Public Methods
		/// <summary>
		/// Decides whether this view is visible in viewman
		/// </summary>
		/// <param name="viewMan">viewman to proof</param>
		/// <returns></returns>
		public virtual bool IsVisibleIn(ViewMan viewMan)
		{
			if (viewMan == null)
			{
				return false;
			}

			// A view with no live view is never visible.
			if (this.View != null)
			{
				return viewMan.Contains(this.View.ViewMap);
			}

			return false;
		}

		/// <summary>
		/// A custom view has been created
		/// </summary>
		/// <param name="newView">the new view</param>
		public virtual void OnCustomViewCreation(IView newView)
		{
			// An existing view is kept and never replaced, and a null view is ignored.
			if (view == null)
			{
				if (newView != null)
				{
					view = newView;
				}
			}
		}
		#endregion

	}
}
