using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC.Elements;
using Brivelin.PlugIns.PsiTherm.V2D;
using Brivelin.CyMath;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	/// <summary>
	/// Holds properties for the PsiColor-Element
	/// </summary>
	[Serializable]
	public class PsiColorProperties : AECProperties
													, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		/// <summary>The parameter name and message CopyValuesTo throws with (the message key the
		/// material legend's properties throw with for the same error).</summary>
		private const string copyValuesToParameterName = "destination";
		private const string copyValues2ndParameterError = GUIMessages.MESSAGE_CANT_CAST_TO;

		/// <summary>
		/// Initializes a new instance of the <see cref="PsiColorProperties"/> class.
		/// </summary>
		/// <param name="baseObjectType">Type of the base object.</param>
		/// <param name="subType">Type of the subs.</param>
		public PsiColorProperties(Type baseObjectType, int subType)
			: base(baseObjectType, subType)
		{
		}


		/// <summary>
		/// Copying initializing a new instance of the <see cref="PsiColorProperties"/> class.
		/// </summary>
		/// <param name="source">The source.</param>
		public PsiColorProperties(PsiColorProperties source)
			: base(source)
		{
			// The base constructor copies the base state; AssignTo then copies this class's own
			// values from the source.
			source.AssignTo(this);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="PsiColorProperties"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		protected PsiColorProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}

		/// <summary>
		/// Gets the object data.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// add base objects here
			base.GetObjectData(info, context);
		}

		/// <summary>
		/// Clones this instance.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			// Cloning uses the copying constructor, so base and class values both carry over.
			return new PsiColorProperties(this);
		}

		/// <summary>
		/// Assignment.
		/// </summary>
		/// <param name="target"></param>
		private void AssignTo(PsiColorProperties target)
		{
		}

		/// <summary>
		/// Equality comparison.
		/// </summary>
		/// <param name="first"></param>
		/// <param name="second"></param>
		private static void CompareValues(PsiColorProperties first, PsiColorProperties second)
		{
		}

		/// <summary>
		/// Copies the values to destination.
		/// </summary>
		/// <param name="destination">The destination.</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			// A null destination throws; a self-copy returns early and changes nothing.
			if (destination == null)
				throw new BaseArgumentNullException(copyValuesToParameterName);

			if (destination == this)
				return;

			// Only this properties type or a subtype is accepted. Other dialog data throws rather
			// than receiving a partial copy.
			PsiColorProperties propertiesTarget = destination as PsiColorProperties;
			if (propertiesTarget == null)
				throw new BaseArgumentException(copyValues2ndParameterError, copyValuesToParameterName);

			// Base values are copied first, then this class's own values through AssignTo.
			base.CopyValuesTo(destination);

			AssignTo(propertiesTarget);
		}

		/// <summary>
		/// Called on reconstruct references.
		/// </summary>
		public override void OnReconstructReferences()
		{
			try
			{
				// A failure in base reference rebuilding is logged at debug level only, so loading
				// continues.
				base.OnReconstructReferences();
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
			}
		}

		#region ICyDialogPageProvider-Member

		/// <summary>
		/// Adds the dialog pages.
		/// </summary>
		/// <param name="args">The CyDialogPageArgs.</param>
		/// <returns>
		/// Returns false if an error occurred.
		/// </returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// One event args object is shared by the adding and the added notification, so pages
			// added in the first are seen in the second.
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(eventArgs);

			FireAddedDialogPages(eventArgs);

		   // Always returns true; listener errors do not change the result.
		   return true;
		}
		#endregion

		#region ICyDialogDefaultsProvider-Member

		/// <summary>
		/// Reads the user defaults.
		/// </summary>
		/// <param name="eventArgs">The event args.</param>
		/// <returns>True if successfull.</returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				bool fromSource = false;
				// True only when a config category is present. A null category gives false.
				if (eventArgs.ConfigCategory != null)
				{
					fromSource = true;
				}
				return fromSource;
			}
			catch (Exception e)
			{
				// Any exception, including one from a null eventArgs, is logged and reported as
				// false.
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
				return false;
			}
		}

		/// <summary>
		/// Writes the user defaults.
		/// </summary>
		/// <param name="eventArgs">The event args.</param>
		/// <returns>True if successfull.</returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				CyConfigCategory configCategory = eventArgs.ConfigCategory;
				return false;
			}
			catch (Exception e)
			{
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
				return false;
			}
		}
		#endregion
	}
}
