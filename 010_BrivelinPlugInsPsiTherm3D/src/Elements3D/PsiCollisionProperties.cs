/*
 * Holds the properties of collision elements and gives each new instance one default collision
 * material from the material database. Copying uses the copy constructor or CopyValuesTo, and both
 * pass through the base copy and then CopyOwnValuesTo. As a dialog page provider it raises the
 * adding and added page events. Reading defaults succeeds only when a configuration category is
 * present, and writing defaults reports false.
 */
using System;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Collections;

using Brivelin.PlugIns.PsiTherm3D;
using Brivelin.CyAEC.Materials;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
	[Serializable]
	public class PsiCollisionProperties : AECProperties, ICloneable, global::System.Runtime.Serialization.ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Construction and Destruction
		/// <summary>
		/// A new instance starts with the default collision material, if the database supplies one.
		/// </summary>
		public PsiCollisionProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
		{
			// create default material
			this.CreateDefaultMaterials();
		}
		public PsiCollisionProperties(PsiCollisionProperties source) : base(source)
		{
			source.CopyOwnValuesTo(this);
		}
		protected PsiCollisionProperties(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
			: base(info, context)
		{

		}
		#endregion

		public override void GetObjectData(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);
		}

		public override object Clone()
		{
			return new PsiCollisionProperties(this);
		}
		void CopyOwnValuesTo(PsiCollisionProperties destination)
		{

		}
		private static void CopyOwnValues(PsiCollisionProperties source, PsiCollisionProperties destination)
		{

		}
		/// <summary>
		/// A null destination throws, copying onto itself does nothing, and a destination of
		/// another type throws with a localized message; otherwise the base values are copied
		/// before the own values.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}
			if (destination == this)
			{
				return;
			}
			PsiCollisionProperties theOther = destination as PsiCollisionProperties;
			if (theOther == null)
			{
				throw new BaseArgumentException(ResourceHelper.GetString("CyCore.RefBaseObject.UI.IncorrectType"), "destination");
			}
			base.CopyValuesTo(destination);
			this.CopyOwnValuesTo(theOther);
		}

		/// <summary>
		/// Any existing materials have their visualization materials disposed before the list is
		/// cleared, so no visualization material is left behind for a removed entry.
		/// </summary>
		public override void CreateDefaultMaterials()
		{
			// clear old materials
			if (this.Materials != null)
			{
				if (this.Materials.Count > 0)
				{
					this.Materials.DisposeVisuMaterials();
					this.Materials.Clear();
				}
			}

			// The material is looked up by the database's default name for the collision material
			// type; if the database returns null, the list stays empty.
			AECMaterial matProp = AECManager.MaterialDatabase.CreateMaterial(AECManager.MaterialDatabase.GetDefaultMaterialName(CyConstantsPsiTherm3D.MaterialTypes.Collision), false, true);
			if (matProp != null)
			{
				int nnn = this.Materials.Add(matProp);
			}
		}

		#region IReconstructReferences members
		/// <summary>
		/// Failures while rebuilding references are logged instead of propagated, so loading
		/// continues.
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace);
			}
		}
		#endregion

		#region ICyDialogPageProvider Members
		/// <summary>
		/// Raises the adding event and then the added event with the same arguments, so handlers
		/// can contribute pages; it reports true in every case.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			this.FireAddingDialogPages(eventArgs);
			this.FireAddedDialogPages(eventArgs);
			return true;
		}
		#endregion

		#region ICyDialogDefaultsProvider Members
		/// <summary>
		/// Reports success exactly when the event carries a configuration category; no values are
		/// read from it.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				bool success = false;
				if (eventArgs.ConfigCategory != null)
				{
					success = true;
				}
				return success;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace);
				return false;
			}
		}

		/// <summary>
		/// Always reports false, and also reports false after logging an exception.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				global::Brivelin.PrilaZo.Configuration.CyConfigCategory cat = eventArgs.ConfigCategory;
				return false;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace);
				return false;
			}
		}
		#endregion
	}
}
