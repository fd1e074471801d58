using System;
using System.IO;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;

namespace Brivelin.CyAEC.Elements.Openings
{
	#region BaseWindowProperties

	/// <summary>
	/// Class BaseWindowProperties
	/// </summary>
	[Serializable]
	public class BaseWindowProperties : OpeningObjectProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		#region constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="BaseWindowProperties"/> class.
		/// </summary>
		public BaseWindowProperties() : base(typeof(BaseWindow), 0)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BaseWindowProperties"/> class.
		/// </summary>
		/// <param name="source">The source.</param>
		public BaseWindowProperties(BaseWindowProperties source) : base(source)
		{
			// The null check runs only after base(source) has already been called.
			if(source == null)
				throw new BaseArgumentNullException("source");
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BaseWindowProperties"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		protected BaseWindowProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
		}
		#endregion

		#region Fields

		Preview.BrivelinPreview preview3D = null;
        BaseWindow				previewObject = null;

		#endregion

		#region Methods

		/// <summary>
		/// Copies the values to.
		/// </summary>
		/// <param name="destination">The destination.</param>
		public override void CopyValuesTo(Brivelin.CyGUI.Base.CyDialogData destination)
		{
			if(destination == null)
				throw new BaseArgumentNullException("destination");

			if(destination == this)
				return;

			// destination _MUST_ be a derivative of BaseWindowProperties
			BaseWindowProperties objProperties = destination as BaseWindowProperties;
			if(objProperties == null)
				throw new BaseArgumentException("strArgumentNotOfType", "destination");

			base.CopyValuesTo(objProperties);
		}
	
		/// <summary>
		/// Adds all dialog pages.
		/// </summary>
		/// <param name="args">The <see cref="Brivelin.CyGUI.Base.CyDialogPageArgs" /> instance containing the event data.</param>
		/// <returns><c>true</c> if the dialog pages could be added, otherwise <c>false</c>.</returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs e = new AddDialogPagesEventArgs(args);
			
			FireAddingDialogPages(e);
			FireAddedDialogPages(e);
			return true;
		}

		/// <summary>
		/// Reads the settings of the Defaults Dialog.
		/// </summary>
		/// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs"/> instance containing the event data.</param>
		/// <returns><c>true</c> if the properties where read sucessfully, otherwise <c>false</c>.</returns>
		public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			return base.ReadDefaults(eventArgs);
		}

		/// <summary>
		/// Writes the settings of the Defaults Dialog.
		/// </summary>
		/// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogDefaultsEventArgs"/> instance containing the event data.</param>
		/// <returns><c>true</c> if the properties where written sucessfully, otherwise <c>false</c>.</returns>
		public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			return base.WriteDefaults(eventArgs);
		}

		#endregion	// methods
		#region ICyDialogPreviewProvider Members

		/// <summary>
		/// Gets or sets the preview3D.
		/// </summary>
		/// <value>The preview3D.</value>
		public BrivelinPreview Preview3D
		{
			get { return preview3D;}
			set { preview3D = value;}
		}

		/// <summary>
		/// Gets the preview object.
		/// </summary>
		/// <value>The preview object.</value>
		public object PreviewObject
		{
			get { return (object)previewObject;}
		}

		/// <summary>
		/// Creates the preview object.
		/// </summary>
		public void CreatePreviewObject()
		{
			if(preview3D != null)
			{
				if(previewObject == null)
                    previewObject = new BaseWindow(null, null, null, Vector3.negativeUnitY, base.DialogDataObjects, true);
				else
					previewObject.ApplyDataToObject(this, null);

				// add new scene node with transformation
				preview3D.Scene.ClearScene();
				preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
				preview3D.ShowAll();
			}
		}

		/// <summary>
		/// Updates the preview object.
		/// </summary>
        /// <param name="eventArgs">The <see cref="Brivelin.CyGUI.Base.CyDialogChangeEventArgs"/> instance containing the event data.</param>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			if(preview3D != null)
			{
				if(previewObject == null)
                    previewObject = new BaseWindow(null, null, null, Vector3.negativeUnitY, base.DialogDataObjects, true);
				else
					previewObject.ApplyDataToObject(this, eventArgs);

				// add new scene node with transformation
				preview3D.Scene.ClearScene();
				preview3D.Scene.AddObject(previewObject.GetVisualizationObject());
				preview3D.Refresh();
			}
		}
		#endregion
		#region ICloneable Members

		/// <summary>
		/// Creates a new object that is a copy of the current instance.
		/// </summary>
		/// <returns>
		/// A new object that is a copy of this instance.
		/// </returns>
		public override object Clone()
		{
			return new BaseWindowProperties(this);
		}

		#endregion
		#region properties

		/// <summary>
		/// Gets or sets the file which stores the 3D-representation.
		/// </summary>
		/// <value>The file which stores the 3D-representation.</value>
		[AssignablePropertyAttribute(typeof(ResourceHelper), "strObjectFile", AssignablePropertyType.BrowserEditor)]
		public override string ObjectFile
		{
			get
			{
				// The path is resolved against the windows category, not the roof-windows one.
				IFileTypeCategory fileTypeCategory = IOManager.IOCategories[AECCategoryType.Windows];
				if(fileTypeCategory != null)
					return fileTypeCategory.DefaultPaths.GetAbsolutePath(objectFile);

				return objectFile;
			}
			set
			{
				// A file that does not exist leaves objectFile unchanged.
				if(File.Exists(value))
				{
					IFileTypeCategory fileTypeCategory = IOManager.IOCategories[AECCategoryType.Windows];
					if(fileTypeCategory!= null)
					{
						objectFile = fileTypeCategory.DefaultPaths.GetRelativePath(value);
						if(objectFile == null)
							objectFile = value;
					}
					else
						objectFile = value;
				}
			}
		}

		#endregion
     }

	#endregion
}
