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
	/// Holds properties for the HeatFlowIso-Element
	/// </summary>
	[Serializable]
	public class HeatFlowIsoProperties : AECProperties
													, ICloneable, ISerializable, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		/// <summary>The parameter name and message CopyValuesTo throws with (the message key the
		/// material legend's properties throw with for the same error).</summary>
		private const string copyValuesToParameterName = "destination";
		private const string copyValues2ndParameterError = GUIMessages.MESSAGE_CANT_CAST_TO;

		/// <summary>
		/// Initializes a new instance of the <see cref="HeatFlowIsoProperties"/> class.
		/// </summary>
		/// <param name="baseObjectType">Type of the base object.</param>
		/// <param name="subType">Type of the subs.</param>
		public HeatFlowIsoProperties(Type baseObjectType, int subType)
			: base(baseObjectType, subType)
		{
		}


		/// <summary>
		/// Copying initializing a new instance of the <see cref="HeatFlowIsoProperties"/> class.
		/// </summary>
		/// <param name="source">The source.</param>
		public HeatFlowIsoProperties(HeatFlowIsoProperties source)
			: base(source)
		{
			// The base constructor copies the base state first, then AssignTo copies this class's
			// own values from the source into the new instance.
			source.AssignTo(this);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="HeatFlowIsoProperties"/> class.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="context">The context.</param>
		protected HeatFlowIsoProperties(SerializationInfo info, StreamingContext context)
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
			// Cloning goes through the copying constructor, so the clone carries both base and
			// class values.
			return new HeatFlowIsoProperties(this);
		}

		/// <summary>
		/// Assignment.
		/// </summary>
		/// <param name="target"></param>
		private void AssignTo(HeatFlowIsoProperties target)
		{
		}

		/// <summary>
		/// Equality comparison.
		/// </summary>
		/// <param name="first"></param>
		/// <param name="second"></param>
		private static void CompareValues(HeatFlowIsoProperties first, HeatFlowIsoProperties second)
		{
		}

		/// <summary>
		/// Copies the values to destination.
		/// </summary>
		/// <param name="destination">The destination.</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			// A null destination throws; copying onto itself returns early and changes nothing.
			if (destination == null)
				throw new BaseArgumentNullException(copyValuesToParameterName);

			if (destination == this)
				return;

			// The destination must be this properties type or a subtype. Any other dialog data
			// throws instead of receiving a partial copy.
			HeatFlowIsoProperties propertiesTarget = destination as HeatFlowIsoProperties;
			if (propertiesTarget == null)
				throw new BaseArgumentException(copyValues2ndParameterError, copyValuesToParameterName);

			// Base values are copied before this class's own values, so the base state is in place
			// before AssignTo runs.
			base.CopyValuesTo(destination);

			AssignTo(propertiesTarget);
		}

		/// <summary>
		/// Called on reconstruct references.
		/// </summary>
		public override void OnReconstructReferences()
		{
			// A failure while rebuilding base references is only logged at debug level, so loading
			// goes on instead of stopping on one bad reference.
			try
			{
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
			// The same event args object goes to both the adding and the added notification, so
			// pages appended by listeners in the first are visible in the second.
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(eventArgs);

			FireAddedDialogPages(eventArgs);

		   // Always reports success; errors from listeners are not reflected in the return value.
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
				// Returns true only when a config category is supplied. A null category yields
				// false.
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
