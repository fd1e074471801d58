/*
 * A property set for the print box, adding no values of its own to AECProperties. Cloning,
 * serialization and copying into a dialog destination rest on the base class. CopyValuesTo checks
 * first that the destination is a PsiPrintBoxProperties. Dialog pages come only from handlers of
 * the adding and added events, and the defaults interface reports whether a config category is
 * present.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.CyAEC.Elements;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	[Serializable]
	public class PsiPrintBoxProperties : AECProperties, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		
		public PsiPrintBoxProperties(Type baseObjectType, int subType)
			: base(baseObjectType, subType)
		{

		}
		
		public PsiPrintBoxProperties(PsiPrintBoxProperties source)
			: base(source)
		{
			// The base constructor copies the inherited state; CopyValues has no fields of this
			// class to copy.
			source.CopyValues(this);
		}
		
		protected PsiPrintBoxProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{

		}
		
		#region AECProperties Member
		
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
		}
		
		public override object Clone()
		{
			return new PsiPrintBoxProperties(this);
		}
		
		private void CopyValues(PsiPrintBoxProperties L)
		{
		}
		
		
		private static void CopyValues(PsiPrintBoxProperties L, PsiPrintBoxProperties M)
		{
		}
		
		/// <summary>
		/// A null destination or one of another type throws, and copying onto itself does nothing;
		/// otherwise the base values are copied.
		/// </summary>
		public override void CopyValuesTo(CyGUI.Base.CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}
			if (destination == this)
			{
				return;
			}
			PsiPrintBoxProperties dest = destination as PsiPrintBoxProperties;
			if (dest == null)
			{
				throw new BaseArgumentException("destination must be a PsiPrintBoxProperties", "destination");
			}
			base.CopyValuesTo(destination);
			this.CopyValues(dest);
		}
		
		/// <summary>
		/// Failures in the base reconstruction are logged with their stack trace and not rethrown,
		/// so loading goes on.
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				base.OnReconstructReferences();
			}
			catch (Exception exc)
			{
				Logging.Log(this, exc.StackTrace);
			}
		}
		
		#endregion
		
		#region ICyDialogPageProvider Members
		
		/// <summary>
		/// Returns true after firing both events; pages come from the event handlers.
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
		/// Returns true only when the event carries a config category; an exception is logged and
		/// gives false.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				bool ret = false;
				if (eventArgs.ConfigCategory != null)
				{
					ret = true;
				}
				return ret;
			}
			catch (Exception Exc)
			{
				Logging.Log(this, Exc.StackTrace);
				return false;
			}
		}
		
		/// <summary>
		/// Returns false whatever the category holds; an exception while reading it is logged and
		/// also gives false.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				Brivelin.PrilaZo.Configuration.CyConfigCategory confCategory = eventArgs.ConfigCategory;
				
				return false;
			}
			catch (Exception Exc)
			{
				Logging.Log(this, Exc.StackTrace);
				return false;
			}
		}
		
		#endregion
	}
}
