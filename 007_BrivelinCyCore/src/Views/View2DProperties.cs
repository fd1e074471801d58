using System;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore.Views
{
	/// <summary>
	/// View specific properties.
	/// </summary>
	[Serializable]
	public class View2DProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// A factory method which creates a complete default properties list for ViewPropertiesPage.
		/// </summary>
		public static BasePropertiesCollList CreateDefaultPropertiesList(string viewName, ViewMan2D viewMan2D)
		{
			// The list always holds exactly one entry, the properties for the given view.
			BasePropertiesCollList propsList = new BasePropertiesCollList(null, 1);

			// viewMan2D must not be null, since its Scale and flags are read unconditionally.
			View2DProperties viewProps = new View2DProperties(viewMan2D is ViewManSection);
			viewProps.ObjectName           = viewName;
			viewProps.Scale                = viewMan2D.Scale;
			// Each flag is true only when its bit is set in RepresentationFlags.
			viewProps.Exact3DObjects       = (viewMan2D.RepresentationFlags & ViewMan2D.Representation2D.MeshObjectsExact  ) == ViewMan2D.Representation2D.MeshObjectsExact;
			viewProps.Contour3DObjects     = (viewMan2D.RepresentationFlags & ViewMan2D.Representation2D.MeshObjectsContour) == ViewMan2D.Representation2D.MeshObjectsContour;
			viewProps.SectionHiddenLine    = (viewMan2D.RepresentationFlags & ViewMan2D.Representation2D.HiddenLineSection ) == ViewMan2D.Representation2D.HiddenLineSection;

			// Only section view managers supply clip line and fill styles. Other managers keep the
			// default line and the default hatch.
			ViewManSection v2DSec = viewMan2D as ViewManSection;
			if (v2DSec != null)
			{
				viewProps.SectionView     = true;
				viewProps.ClipLineProps.CopyValuesFrom(v2DSec.ClipLineProps);
				viewProps.ClipFillProps.CopyValuesFrom(v2DSec.ClipDefaultFillProps);
			}

			int iViewIndex = propsList.Add(viewProps);

			return propsList;
		}

		private double scale = 1.0;
		private bool exact3DObjects = false;	// true: ExactProjection, false: ContourProject
		private bool contour3DObjects = true;	// true: ContourObjects, false: no ContourObject
		private bool sectionHiddenLine = false;	// true: Hidden Line in Section, false: no Hidden Line in Section
		private bool isSectionView = false;
		/// <summary>
		/// Both style objects are created here and are owned by this instance. Copies change them
		/// in place and never swap them, and Dispose releases them.
		/// </summary>
		private CyGUI.Drawing.LineProperties clipLineProps = new CyGUI.Drawing.LineProperties(CyGUI.Drawing.LineProperties.Default);
		private CyGUI.Drawing.FillProperties clipFillProps = new CyGUI.Drawing.FillProperties(CyGUI.Drawing.FillProperties.DefaultHatch);
		private bool applyClipFillPropsGenerally = false;

		/// <summary>
		/// Initializes a new View2DProperties.
		/// </summary>
		public View2DProperties(bool isSectionView) : base(typeof(BView2D), 0)
		{
			this.isSectionView = isSectionView;
		}

		/// <summary>
		/// Copy constructor.
		/// </summary>
		public View2DProperties(View2DProperties source) : base(source)
		{
			// The base copy constructor runs first. This call then copies the view values, and the
			// clip styles are copied into this instance's own objects, not shared with source.
			source.CopyValuesTo(this);
		}

		/// <summary>
		/// Deserialization constructor.
		/// </summary>
		protected View2DProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
		}

		/////////////////////////////////////////////////////////////////////////////
		#region IDisposable

		private bool disposed = false;

		/// <summary>
		/// Releases the unmanaged resources.
		/// </summary>
		protected override void Dispose (bool disposing)
		{
			try
			{
				// The disposed flag makes repeated calls release the clip styles only once, while
				// the base Dispose runs on every call.
				if (!this.disposed)
				{
					// free the managed and unmanaged objects
					if (disposing)
					{
						if (this.clipLineProps != null) this.clipLineProps.Dispose();
						if (this.clipFillProps != null) this.clipFillProps.Dispose();
					}
				}
				this.disposed = true;
			}
			finally
			{
				base.Dispose(disposing); // Call base class implementation.
			}
		}
		#endregion

		/// <summary>
		/// A 2D view scale factor.
		/// </summary>
		public double Scale
		{
			get
			{
				return scale;
			}
			set
			{
				scale = value;
			}
		}

		/// <summary>
		/// A 3D objects projection flag.
		/// </summary>
		public bool Exact3DObjects
		{
			get
			{
				return exact3DObjects;
			}
			set
			{
				exact3DObjects = value;
			}
		}

		/// <summary>
		/// A 3D contour objects flag.
		/// </summary>
		public bool Contour3DObjects
		{
			get
			{
				return contour3DObjects;
			}
			set
			{
				contour3DObjects = value;
			}
		}

		/// <summary>
		/// A 2D section spectific hidden line flag.
		/// </summary>
		public bool SectionHiddenLine
		{
			get
			{
				return sectionHiddenLine;
			}
			set
			{
				sectionHiddenLine = value;
			}
		}

		/// <summary>
		/// A 2D section flag.
		/// </summary>
		public bool SectionView
		{
			get
			{
				return isSectionView;
			}
			set
			{
				isSectionView = value;
			}
		}

		/// <summary>
		/// A 2D section spectific clip line property.
		/// </summary>
		public CyGUI.Drawing.LineProperties ClipLineProps
		{
			get
			{
				return clipLineProps;
			}
			set
			{
				clipLineProps = value;
			}
		}

		/// <summary>
		/// A 2D section spectific clip fill property.
		/// </summary>
		public CyGUI.Drawing.FillProperties ClipFillProps
		{
			get
			{
				return clipFillProps;
			}
			set
			{
				clipFillProps = value;
			}
		}

		/// <summary>
		/// A flag whether the clip fill property is applied generally.
		/// </summary>
		public bool ApplyClipFillPropsGenerally
		{
			get
			{
				return applyClipFillPropsGenerally;
			}
			set
			{
				applyClipFillPropsGenerally = value;
			}
		}

		/////////////////////////////////////////////////////////////////////////////
		#region CyDialogData implementation

		/// <summary>
		/// Copies the current object values to a destination object.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null) throw new BaseArgumentNullException("destination");
			if (destination == this) return;
			View2DProperties destinationProps = destination as View2DProperties;
			// Only a View2DProperties can receive the copy. Any other CyDialogData type throws.
			if (destinationProps == null) throw new BaseArgumentException("destination", "destination");

			CopyValuesTo(destinationProps);
		}
		#endregion

		#region ICyDialogPageProvider implementation
		/// <summary>
		/// Adds a View2DPropertiesPage to the parent container.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// A null args adds no page and returns false. With no parent node, the page goes at
			// the container's top level.
			if (args == null) return false;

			View2DPropertiesPage page = new View2DPropertiesPage();
			page.SetDataReference(this);
			page.ListImage = ResourceHelper.LoadBitmap("CyCore.Resources.Views.View2D.View2DPageListImage.bmp"); ;
			page.TreeImage = ResourceHelper.LoadBitmap("CyCore.Resources.Views.View2D.View2DPageImage.bmp"); ;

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

		#region ICyDialogDefaults implementation

		/// <summary>
		/// A 2D view spectific read defaults method.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null) return false;

			// A missing or null option falls back to a fixed default. The Scale default here is
			// 100.0, while a new instance starts at 1.0, and the objectName default is an empty
			// string.
			CyConfigOption option;
			// Option values are cast directly, so a stored value of another type throws
			// InvalidCastException.
			option = category.Options["objectName"];
			if (option != null && option.Value != null)
				objectName = (string)option.Value;
			else
				objectName = "";

			option = category.Options["Scale"];
			if (option != null && option.Value != null)
				scale = (double)option.Value;
			else
				scale = 100.0;

			option = category.Options["Exact3DObjects"];
			if (option != null && option.Value != null)
				exact3DObjects = (bool)option.Value;
			else
				exact3DObjects = false;

			option = category.Options["Contour3DObjects"];
			if (option != null && option.Value != null)
				contour3DObjects = (bool)option.Value;
			else
				contour3DObjects = true;

			option = category.Options["SectionHiddenLine"];
			if (option != null && option.Value != null)
				sectionHiddenLine = (bool)option.Value;
			else
				sectionHiddenLine = false;

			option = category.Options["ApplyClipFillPropsGenerally"];
			if (option != null && option.Value != null)
				applyClipFillPropsGenerally = (bool)option.Value;
			else
				applyClipFillPropsGenerally = false;

			return true;
		}

		/// <summary>
		/// A 2D view spectific write defaults method.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null) return false;

			CyConfigOption option;
			// The true argument is passed on every key written here. The method returns false when
			// no category is given, and otherwise returns the result of PersistChanges.
			option = category.Options["objectName", true];
			if (option != null)
				option.Value = objectName;

			option = category.Options["Scale", true];
			if (option != null) option.Value = scale;

			option = category.Options["Exact3DObjects", true];
			if (option != null)
				option.Value = exact3DObjects;

			option = category.Options["Contour3DObjects", true];
			if (option != null)
				option.Value = contour3DObjects;

			option = category.Options["SectionHiddenLine", true];
			if (option != null)
				option.Value = sectionHiddenLine;

			option = category.Options["ApplyClipFillPropsGenerally", true];
			if (option != null)
				option.Value = applyClipFillPropsGenerally;

			return category.Configuration.PersistChanges();
		}
		#endregion

		/////////////////////////////////////////////////////////////////////////////
		#region ICloneable implementation

		/// <summary>
		/// Creates a copy of this object.
		/// </summary>
		public override object Clone()
		{
			return new View2DProperties(this);
		}

		/////////////////////////////////////////////////////////////////////////////
		// CopyValuesTo
		private void CopyValuesTo(View2DProperties destination)
		{
			// The isSectionView flag is copied together with the view values.
			destination.objectName  = objectName;
			destination.scale       = scale;
			destination.exact3DObjects	= exact3DObjects;
			destination.contour3DObjects= contour3DObjects;
			destination.sectionHiddenLine	= sectionHiddenLine;
			destination.isSectionView       = isSectionView;
			destination.clipLineProps.CopyValuesFrom(clipLineProps);
			destination.clipFillProps.CopyValuesFrom(clipFillProps);
			destination.applyClipFillPropsGenerally = applyClipFillPropsGenerally;
		}

		#endregion
	}
}
