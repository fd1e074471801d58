/*
 * Holds the properties of print box elements; unlike the collision properties, it creates no
 * default materials. Copying uses the copy constructor or CopyValuesTo, and both pass through the
 * base copy and then CopyOwnValuesTo. The dialog page support raises the adding and added events.
 * Reading defaults succeeds only when a configuration category is present, and writing defaults
 * reports false.
 */
using System;
using System.Text;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D
{
	[Serializable]
	public class PsiPrintBoxProperties : AECProperties, ICloneable, global::System.Runtime.Serialization.ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Construction and Destruction
		public PsiPrintBoxProperties(Type baseObjectType, int subType) : base(baseObjectType, subType)
		{

		}
		public PsiPrintBoxProperties(PsiPrintBoxProperties source) : base(source)
		{
			source.CopyOwnValuesTo(this);
		}
		protected PsiPrintBoxProperties(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context)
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
			return new PsiPrintBoxProperties(this);
		}
		void CopyOwnValuesTo(PsiPrintBoxProperties destination)
		{

		}
		private static void CopyOwnValues(PsiPrintBoxProperties source, PsiPrintBoxProperties destination)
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
			PsiPrintBoxProperties theOther = destination as PsiPrintBoxProperties;
			if (theOther == null)
			{
				throw new BaseArgumentException(ResourceHelper.GetString("CyCore.RefBaseObject.UI.IncorrectType"), "destination");
			}
			base.CopyValuesTo(destination);
			this.CopyOwnValuesTo(theOther);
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
		/// Raises the adding event and then the added event with the same arguments, and reports
		/// true in every case.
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
