using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Attributes;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.IO;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyCatalog;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Materials;
using Brivelin.Preview;

namespace Brivelin.CyAEC.Elements.Openings
{
	// ------------------------------------------------------------
	/// <summary>
	/// Properties class of BaseDoor.
	/// </summary>
	[Serializable]
	public class BaseDoorProperties : OpeningObjectProperties, ICyDialogPageProvider,
		ICyDialogDefaultsProvider, ICyDialogPreviewProvider
	{
		// ------------------------------------------------------------
		#region Member Variables
		// ------------------------------------------------------------

		private double doorOverlap			= 0;
		/// <summary>
		/// doorOverlap and doorRebate start at zero, so a new door has no overlap or rebate until
		/// the defaults or the user set them.
		/// </summary>
		private double doorRebate			= 0;
		private DoorFrameType frameType;
		private double frameWidth			= 0.08;
		private double frameDepth			= 0.06;
		private double revealDepth			= 0.02;
		/// <summary>
		/// Only the parameterless constructor creates this. The private CopyValuesTo recreates it
		/// when it is null on either side.
		/// </summary>
		private Transform3D frameTexTransform;

		// preview 3d fields
		private BrivelinPreview preview3D	= null;
		/// <summary>
		/// The preview object is built lazily by the first call to CreatePreviewObject or
		/// UpdatePreviewObject. It is then reused and refreshed from these properties.
		/// </summary>
		private BaseDoor previewObject	= null;

		#endregion	// Member Variables

		// ------------------------------------------------------------
		#region Constructor / Destructor
		// ------------------------------------------------------------

		public BaseDoorProperties()
			: base(typeof(BaseDoor), (int)0)
		{
			// These override the inherited opening defaults with door sizes: 1.0 m wide and 2.0 m
			// high, standing on the floor because the parapet height is 0.
			this.width = 1.0;
			this.height = 2.0;
			this.parapetHeight = 0.0;
			this.frameTexTransform = new Transform3D();
		}

		public BaseDoorProperties(BaseDoorProperties source)
			: base(source)
		{
			if (source == null) throw new BaseArgumentNullException(
				"source", "BaseDoorProperties.BaseDoorProperties");

			// Copies only the door-specific fields. Inherited opening state comes from
			// base(source).
			source.CopyValuesTo(this);
		}

		protected BaseDoorProperties(SerializationInfo info,
			StreamingContext context)
			: base(info, context)
		{
			this.doorOverlap     = (double) info.GetValue("doorOverlap", typeof(double));
			this.doorRebate      = (double) info.GetValue("doorRebate", typeof(double));
			this.frameType       = (DoorFrameType) info.GetValue("frameType", typeof(DoorFrameType));
			this.frameWidth      = (double) info.GetValue("frameWidth", typeof(double));
			this.frameDepth      = (double) info.GetValue("frameDepth", typeof(double));
			this.revealDepth     = (double) info.GetValue("revealDepth", typeof(double));
			// The transform is serialized as a whole object, so Transform3D must itself be
			// serializable.
			this.frameTexTransform = (Transform3D) info.GetValue("frameTexTransform", typeof(Transform3D));
		}

		#endregion	// Constructor / Destructor

		// ------------------------------------------------------------
		#region Methods (public)
		// ------------------------------------------------------------

		/// <summary>
		/// Reimplemented from BaseProperties (from CyCore.CyDialogData)
		/// Copies all property values from this BaseProperties instance
		/// to the specified BasePropertes instance.
		/// </summary>
		/// <param name="destination">
		/// The CyDialogData instance to which the data are copied. Must be
		/// instance of BaseProperties or descendant.
		/// </param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null) throw new BaseArgumentNullException("destination");
			if (destination == this) return;

			BaseDoorProperties destProp = destination as BaseDoorProperties;
			if (destProp == null) throw new BaseArgumentException(
				Resources.BaseProperties_CopyTypeException,
				"destination");

			// Inherited values are copied first, then the door fields. Both steps receive the same
			// destination object.
			base.CopyValuesTo(destination);
			this.CopyValuesTo(destProp);
		}

		#endregion	// Methods (public)

		// ------------------------------------------------------------
		#region ICyDialogPageProvider Members
		// ------------------------------------------------------------

		/// <summary>
		/// Implements ICyDialogPageProvider.AddDialogPages()
		/// </summary>
		/// <param name="args">
		/// The CyDialogPageArgs instance "populated" with CyDialogPage
		/// instances by CyDialog and to which new CyDialogPage instances
		/// may be added by the implementation of AddDialogPages().
		/// </param>
		/// <returns>
		/// True if the operation was implemented successfully,
		/// false otherwise.
		/// </returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs =
				new AddDialogPagesEventArgs(args);
			base.FireAddingDialogPages(eventArgs);
			base.FireAddedDialogPages(eventArgs);
			return true;
		}

		#endregion // ICyDialogPageProvider Members

		// ------------------------------------------------------------
		#region ICyDialogDefaultsProvider Members
		// ------------------------------------------------------------

		/// <summary>
		/// Reimplemented from OpeningObjectProperties
		/// </summary>
		/// <param name="eventArgs">
		/// The eventArgs containing the provider's ConfigCategory from
		/// which to read the defaults.
		/// </param>
		public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// The base result is kept in success but is not what this method returns. The return
			// value depends only on the category check below.
			bool success = base.ReadDefaults(eventArgs);

			// category is a regular group category (not user managed)
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
			{
				// Even when no category is available, the door still gets a default material, so
				// FrameMaterial has an entry at index 0 to return.
				if (this.materials.Count == 0) this.CreateDefaultMaterials();
				return false;
			}

			CyConfigOption option = category.Options["doorOverlap"];
			if (option != null)
				if (option.Value != null)
					this.doorOverlap = (double) option.Value;

			option = category.Options["doorRebate"];
			if (option != null)
				if (option.Value != null)
					this.doorRebate = (double) option.Value;

			option = category.Options["frameType"];
			if (option != null)
				if (option.Value != null)
					this.frameType = (DoorFrameType) option.Value;

			option = category.Options["frameWidth"];
			if (option != null)
				if (option.Value != null)
					this.frameWidth = (double) option.Value;

			option = category.Options["frameDepth"];
			if (option != null)
				if (option.Value != null)
					this.frameDepth = (double) option.Value;

			option = category.Options["revealDepth"];
			if (option != null)
				if (option.Value != null)
					this.revealDepth = (double) option.Value;

			// A missing option or a null value resets the frame texture to the identity matrix
			// instead of keeping the current one. This relies on frameTexTransform being non-null
			// here.
			option = category.Options["frameTexTransform"];
			if (option != null)
			{
				if (option.Value != null)
					this.frameTexTransform.Matrix = (Matrix4) option.Value;
				else
					this.frameTexTransform.Matrix = Matrix4.identityMatrix;
			}
			else
				this.frameTexTransform.Matrix = Matrix4.identityMatrix;

			// The user's saved material for this type and subtype is used when there is one.
			// Otherwise a default material is created.
			AECMaterial mat = AECManager.UserMaterials[
				this.UniqueTypeDescription, this.subType, (int)0];
			if (mat == null)
				mat = AECManager.MaterialDatabase.CreateMaterial(
					AECManager.MaterialDatabase.GetDefaultMaterialName(
					null), false, true);
			// The material replaces the present one, as FrameMaterial and WriteDefaults only use
			// index 0.
			if (mat != null)
				this.DisposeAndClearMaterials();
			int index = this.materials.Add(mat);

			return true;
		}

		/// <summary>
		/// Reimplemented from OpeningObjectProperties
		/// </summary>
		/// <param name="eventArgs">
		/// The eventArgs containing the provider's ConfigCategory to
		/// which to save the defaults.
		/// </param>
		public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			// The base result is ignored. The door defaults are written even when the base write
			// fails.
			base.WriteDefaults(eventArgs);

			// category is a regular group category (not user managed)
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null) return false;

			CyConfigOption option = category.Options["doorOverlap", true];
			if (option != null) option.Value = this.doorOverlap;

			option = category.Options["doorRebate", true];
			if (option != null) option.Value = this.doorRebate;

			option = category.Options["frameType", true];
			if (option != null) option.Value = this.frameType;

			option = category.Options["frameWidth", true];
			if (option != null) option.Value = this.frameWidth;

			option = category.Options["frameDepth", true];
			if (option != null) option.Value = this.frameDepth;

			option = category.Options["revealDepth", true];
			if (option != null) option.Value = this.revealDepth;

			option = category.Options["frameTexTransform", true];
			// Only the matrix is stored, which matches what ReadDefaults reads back into the
			// existing transform.
			if (option != null) option.Value = this.frameTexTransform.Matrix;

			// Saves the first material as the user material for this type and subtype, which
			// ReadDefaults looks up again; with no material there is none to save.
			if (this.materials.Count > 0)
				AECManager.UserMaterials.Add(new AECMaterialContainerElement(
					this.UniqueTypeDescription, this.subType, (int)0, this.materials[0] as AECMaterial));
			AECManager.UserMaterials.Write();

			return category.Configuration.PersistChanges();
		}

		#endregion // ICyDialogDefaultsProvider Members

		// ------------------------------------------------------------
		#region ICyDialogPreviewProvider Members
		// ------------------------------------------------------------

		/// <summary>
		/// Implements ICyDialogPreviewProvider.Preview3D
		/// </summary>
		public BrivelinPreview Preview3D
		{
			get { return this.preview3D; }
			set { this.preview3D = value; }
		}

		/// <summary>
		/// Implements ICyDialogPreviewProvider.PreviewObject
		/// </summary>
		public object PreviewObject
		{
			get { return this.previewObject; }
		}

		/// <summary>
		/// Implements ICyDialogPreviewProvider.CreatePreviewObject()
		/// </summary>
		public void CreatePreviewObject()
		{
			// Without a preview control nothing is built and the preview object stays null.
			if (this.preview3D != null)
			{
				if (this.previewObject == null)
				{
					// On first use the door is built from DialogDataObjects, so ApplyDataToObject
					// is only needed for later calls.
					this.previewObject = new BaseDoor(
						null, null, null, Vector3.negativeUnitY, this.DialogDataObjects, true);
				}
				else
				{
					this.previewObject.ApplyDataToObject(this, null);
				}

				// The scene is cleared first, so the door appears exactly once and does not pile
				// up on repeated calls.
				this.preview3D.Scene.ClearScene();
				this.preview3D.Scene.AddObject(this.previewObject.GetVisualizationObject());
				// ShowAll is used for the first display, while updates use Refresh, which leaves
				// the current view as it is.
				this.preview3D.ShowAll();
			}
		}

		/// <summary>
		/// Implements ICyDialogPreviewProvider.UpdatePreviewObject()
		/// </summary>
		/// <param name="eventArgs">
		/// CyDialogChangeEventArgs instance that was used for informing
		/// event subscribers (registered on the ICyDialogPreview instance
		/// that fired the related DialogChange event), specifying the
		/// preview object's required updates.
		/// </param>
		public void UpdatePreviewObject(CyDialogChangeEventArgs eventArgs)
		{
			// Same steps as CreatePreviewObject, except that the change arguments are passed on so
			// the preview object can apply only the updates it needs.
			if (this.preview3D != null)
			{
				if (this.previewObject == null)
				{
					this.previewObject = new BaseDoor(
						null, null, null, Vector3.negativeUnitY, this.DialogDataObjects, true);
				}
				else
				{
					bool ret = this.previewObject.ApplyDataToObject(this, eventArgs);
				}

				this.preview3D.Scene.ClearScene();
				this.preview3D.Scene.AddObject(this.previewObject.GetVisualizationObject());
				this.preview3D.Refresh();
			}
		}

		#endregion // ICyDialogPreviewProvider Members

		// ------------------------------------------------------------
		#region ICloneable Members
		// ------------------------------------------------------------

		/// <summary>
		/// Implements ICloneable
		/// </summary>
		/// <returns>A clone of this BaseDoorProperties instance.</returns>
		public override object Clone()
		{
			return new BaseDoorProperties(this);
		}

		#endregion // ICloneable Members

		// ------------------------------------------------------------
		#region ISerializable Members
		// ------------------------------------------------------------

		/// <summary>
		/// Implements ISerializable.
		/// </summary>
		/// <param name="info">
		/// Context specific serialization information
		/// </param>
		/// <param name="context">
		/// Serialization target destination
		/// </param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("doorOverlap", this.doorOverlap);
			info.AddValue("doorRebate", this.doorRebate);
			info.AddValue("frameType", this.frameType);
			info.AddValue("frameWidth", this.frameWidth);
			info.AddValue("frameDepth", this.frameDepth);
			info.AddValue("revealDepth", this.revealDepth);
			info.AddValue("frameTexTransform", this.frameTexTransform);
		}

		#endregion	// ISerializable Members

		// ------------------------------------------------------------
		#region Private Functions
		// ------------------------------------------------------------

		/// <summary>
		/// Copies all data members to the specified destination.
		/// </summary>
		/// <param name="destination">
		/// Destination to which data members are copied.
		/// </param>
		private void CopyValuesTo(BaseDoorProperties destination)
		{
			destination.doorOverlap = this.doorOverlap;
			destination.doorRebate  = this.doorRebate;
			destination.frameType   = this.frameType;
			destination.frameWidth  = this.frameWidth;
			destination.frameDepth  = this.frameDepth;
			destination.revealDepth = this.revealDepth;

			// Null transforms are replaced on both the destination and this instance, so
			// CopyValuesFrom always has two objects to work with. This means a copy can modify its
			// source.
			if (destination.frameTexTransform == null)
				destination.frameTexTransform = new Transform3D();
			if (this.frameTexTransform == null)
				this.frameTexTransform = new Transform3D();
			destination.frameTexTransform.CopyValuesFrom(
				this.frameTexTransform);
		}

		#endregion	// Private Functions

		// ------------------------------------------------------------
		#region Abstract Member Overrides
		// ------------------------------------------------------------

		/// <summary>
		/// Derived from BaseProperties
		/// </summary>
		public override void CreateDefaultMaterials()
		{
			// Existing materials have their visualization resources released before the list is
			// cleared, so replacing them does not leave those resources behind.
			if (this.materials.Count > 0)
			{
				this.materials.DisposeVisuMaterials();
				this.materials.Clear();
			}

			AECMaterial mat = AECManager.MaterialDatabase.CreateMaterial(
				AECManager.MaterialDatabase.GetDefaultMaterialName(
				null), false, true);
			if (mat != null)
			{
				int index = this.materials.Add(mat);
			}
		}

		/// <summary>
		/// Returns the name of the object file associated with
		/// this BaseProperties instance.
		/// </summary>
		internal override string DefaultObjectFile
		{
			get
			{
				return String.Format(
					ResourceHelper.GetString("strDefaultObjectFile"),
					ResourceHelper.GetString("PackageAlias"));
			}
		}

		#endregion // Abstract Member Overrides

		// ------------------------------------------------------------
		#region Properties (public)
		// ------------------------------------------------------------

		/// <summary> The name of the door element's object file. </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strObjectFile",
			AssignablePropertyType.All)]
		public override string ObjectFile
		{
			get
			{
				// objectFile is stored relative to the door paths when possible, and this getter
				// turns it back into an absolute path.
				IFileTypeCategory cat =	IOManager.IOCategories[AECCategoryType.Doors];

				if (cat != null)
				{
					return cat.DefaultPaths.GetAbsolutePath(this.objectFile);
				}
				else
				{
					return this.objectFile;
				}
			}
			set
			{
				// A path that does not exist is ignored without any error, and the previous value
				// is kept.
				if (System.IO.File.Exists(value))
				{
					IFileTypeCategory cat =	IOManager.IOCategories[AECCategoryType.Doors];
					if (cat != null)
					{
						this.objectFile = cat.DefaultPaths.GetRelativePath(value);
						// When no relative form can be made, the path given is stored as it is.
						if (this.objectFile == null) this.objectFile = value;
					}
					else
						this.objectFile = value;
				}
			}
		}

		/// <summary> overlap for door element </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strDoorOverlap",
			AssignablePropertyType.All)]
		public double DoorOverlap
		{
			get { return this.doorOverlap; }
			set { this.doorOverlap = value; }
		}

		/// <summary> rebate for door element </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strDoorRebate",
			AssignablePropertyType.All)]
		public double DoorRebate
		{
			get { return this.doorRebate; }
			set { this.doorRebate = value; }
		}

		/// <summary> Which method to use for the frame </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strFrameType",
			AssignablePropertyType.All)]
		public DoorFrameType FrameType
		{
			get { return this.frameType; }
			set { this.frameType = value; }
		}

		/// <summary> width for the frame </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strFrameWidth",
			AssignablePropertyType.All)]
		public double FrameWidth
		{
			get { return this.frameWidth; }
			set { this.frameWidth = value; }
		}

		/// <summary> depth for the frame </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strFrameDepth",
			AssignablePropertyType.All)]
		public double FrameDepth
		{
			get { return this.frameDepth; }
			set { this.frameDepth = value; }
		}

		/// <summary> RevealDepth for the frame </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strRevealDepth",
			AssignablePropertyType.All)]
		public double RevealDepth
		{
			get { return this.revealDepth; }
			set { this.revealDepth = value; }
		}

		/// <summary> Material used by the frame </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strFrameMaterial",
			AssignablePropertyType.Property)]
		public IAECMaterial FrameMaterial
		{
			get
			{
				// With no materials, the shared default material is returned instead of throwing.
				if (this.Materials.Count > 0)
					return this.Materials[0];
				else
					return AECMaterial.Default;
			}
		}

		/// <summary> The texture transform for the door's frame </summary>
		[AssignableProperty(
			typeof(ResourceHelper), "strFrameTexTransform",
			AssignablePropertyType.TextureTransform)]
		public Transform3D FrameTexTransform
		{
			get { return this.frameTexTransform; }
		}

		#endregion // Properties (public)
	}
}
