using System;
using System.Runtime.Serialization;

using Brivelin.PlugIns.PsiTherm.Properties;

using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyAEC.Elements;

namespace Brivelin.PlugIns.PsiTherm.Elements
{
	/// <summary>
	/// Eigenschaften des Isothermen-Elements
	/// </summary>
	[Serializable]
	public class PsiIsoProperties : AECProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Constructors

		public PsiIsoProperties(Type baseObjectType, int subType)
			: base(baseObjectType, subType)
		{
		}

		/// <summary>
		/// The copy constructor copies the base values first and then this class's own values, of
		/// which there are none yet.
		/// </summary>
		public PsiIsoProperties(PsiIsoProperties source)
			: base(source)
		{
			// Werte übernehmen
			source.CopyValues(this);
		}

		/// <summary>
		/// Deserialisierungs-Konstruktor
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected PsiIsoProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
		#endregion

		#region ViseObject

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Basisklasse zuerst
			base.GetObjectData(info, context);
		}
		#endregion
		#region Clone()

		public override object Clone()
		{
			// Deep-Copy-Konstruktor aufrufen
			return new PsiIsoProperties(this);
		}

		#endregion

		#region Copy-Members

		private void CopyValues(PsiIsoProperties destination)
		{
		}

		private static void XCopy(PsiIsoProperties source, PsiIsoProperties destination)
		{
		}


		#endregion

		#region BaseObject Implementation

		/// <summary>
		/// Kopiert die Values in die übergebene Dest.
		/// </summary>
		/// <param name="destination"></param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			// A null destination throws; copying onto itself does nothing.
			if (destination == null)
			{
				throw new BaseArgumentNullException(A.TF.L(26066));
			}

			if (destination == this)
			{
				return;
			}

			// A destination of a different type yields null and is rejected by the null check.
			PsiIsoProperties dest = destination as PsiIsoProperties;
			if (dest == null)
			{
				throw new BaseArgumentException(A.TF.L(52515), A.TF.L(26066));
			}

			// Base values are copied first, then this class's values.
			base.CopyValuesTo(destination);

			CopyValues(dest);
		}

		/// <summary>
		/// Wird aufgerufen wenn die Referenzen wiederhergestellt werden müssen.
		/// Z.B. nach dem Holen aus der UndoBuffer-Kiste.
		/// </summary>
		public override void OnReconstructReferences()
		{
			// A failure while restoring references after undo is logged and not passed on, so undo
			// can still go on.
			try
			{
				base.OnReconstructReferences();
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Production);
			}
		}
		#endregion

		#region Implementing ICyDialogPageProvider

		/// <summary>
		/// Ruft FireAddingDialogPages(...) auf bevor man sich selbst zu den Dialog-Pages adden darf.
		/// Dann folgt der Aufruf von FireAddedDialogPages(...).
		/// </summary>
		/// <param name="args">Dialog Page Args</param>
		/// <returns>true wenn OK, ansonsten false</returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			// Listeners get both the adding and added events with the same args; this class adds
			// no pages of its own, so it always returns true.
			AddDialogPagesEventArgs ap_PageArgs = new AddDialogPagesEventArgs(args);
			FireAddingDialogPages(ap_PageArgs);
			FireAddedDialogPages(ap_PageArgs);

			return true;
		}

		#endregion

		#region Implementing ICyDialogDefaultsProvider

		/// <summary>
		/// Die Defaults werden aus der Configuration gelesen (z.B. an OK-Button der jeweiligen Dialogseite).
		/// </summary>
		/// <param name="eventArgs">Event args which gives further informations about the context.</param>
		/// <returns>True if successfull</returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				bool ap_Result = false;

				// Reading succeeds whenever a configuration category is given, even though no
				// values are read yet.
				if (eventArgs.ConfigCategory != null)
				{
					ap_Result = true;
				}

				return ap_Result;

			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Production);
				return false;
			}

		}

		/// <summary>
		/// Die Defaults werden in der Configuration gespeichert (z.B. an OK-Button der jeweiligen Dialogseite).
		/// </summary>
		/// <param name="eventArgs">Event args which gives further informations about the context.</param>
		/// <returns>True if successfull</returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			try
			{
				// Writing always reports false, because no defaults are stored.
				CyConfigCategory ap_Config = eventArgs.ConfigCategory;
				return false;
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Production);
				return false;
			}
		}
		#endregion
	}
}
