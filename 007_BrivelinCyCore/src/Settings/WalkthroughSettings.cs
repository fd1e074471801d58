/*
 * Holds six walkthrough navigation values and keeps them in step across copying, cloning,
 * serialization and configuration defaults. The same six keys are used by the serialization
 * constructor, GetObjectData, ReadDefaults and WriteDefaults. The same defaults appear in the
 * field initializers, the parameterless constructor and each read. AddDialogPages places a
 * WalkthroughSettingsPage bound to this instance into a settings dialog tree. CopyValuesTo, Clone
 * and the copy constructor all route through the private CopyTo.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;
using Brivelin.MeltaBex;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyCore.Settings
{
	#region WalkthroughSettings

	/// <summary>
	/// Serialization works through the protected constructor and GetObjectData, which must agree on
	/// the key strings.
	/// </summary>
	[Serializable]
	public class WalkthroughSettings : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region Constructors

		/// <summary>
		/// Assigns the same values as the field initializers, so a changed default must be changed
		/// in both places. The integer 3 is stored as 3.0.
		/// </summary>
		public WalkthroughSettings() : base(typeof(BView3D), 0)
		{
			movementSpeed = 2.5;
			elevationPerPixel = 0.1;
			rotationSpeed = 0.75;
			rotationSensitivity = 1.0;
			shiftSpeedupFactor = 3;
			initialEyeHeight = 1.7;
		}

		public WalkthroughSettings(WalkthroughSettings source) : base(source)
		{
			source.CopyTo(this);
		}

		/// <summary>
		/// Each read passes the same default as the field initializers as its fallback argument.
		/// </summary>
		protected WalkthroughSettings(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			movementSpeed = Util.Deserialize(info, A.UA.L(43960), 2.5);
			rotationSpeed = Util.Deserialize(info, A.UA.L(43987), 0.75);
			shiftSpeedupFactor = Util.Deserialize(info, A.UA.L(44014), 3.0);
			rotationSensitivity = Util.Deserialize(info, A.UA.L(44051), 1.0);
			elevationPerPixel = Util.Deserialize(info, A.UA.L(44090), 0.1);
			initialEyeHeight = Util.Deserialize(info, A.UA.L(44125), 1.7);
		}

		#endregion Constructors

		#region Properties

		/// <summary>
		/// These properties pass values straight through without checks, so negative or NaN values
		/// are stored as given.
		/// </summary>
		public double MovementSpeed
		{
			get { return movementSpeed; }
			set { movementSpeed = value; }
		}

		public double RotationSpeed
		{
			get { return rotationSpeed; }
			set { rotationSpeed = value; }
		}

		public double ShiftSpeedupFactor
		{
			get { return shiftSpeedupFactor; }
			set { shiftSpeedupFactor = value; }
		}

		public double RotationSensitivity
		{
			get { return rotationSensitivity; }
			set { rotationSensitivity = value; }
		}

		public double ElevationPerPixel
		{
			get { return elevationPerPixel; }
			set { elevationPerPixel = value; }
		}

		public double InitialEyeHeight
		{
			get { return initialEyeHeight; }
			set { initialEyeHeight = value; }
		}

		#endregion Properties

		#region CopyValuesTo

		/// <summary>
		/// Copys all values from the current instance to the specified instance.
		/// </summary>
		/// <param name="destination">The destination object.</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException(A.UA.L(7558));
			}
			// Dont do anything if the instances are the same.
			if (destination == this)
				return;

			// A destination of another CyDialogData type is left unchanged without an error.
			WalkthroughSettings otherPrefix = destination as WalkthroughSettings;

			if (otherPrefix == null)
				return;

			CopyTo(otherPrefix);
		}

		#endregion CopyValuesTo

		#region ICyDialogPageProvider Members

		/// <summary>
		/// A null args returns false and no page is created. The page refers to this instance, not
		/// a copy. It is added under the parent node when one is given, otherwise at the top level
		/// of the page container.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
				return false;

			// create a new page
			WalkthroughSettingsPage page = new WalkthroughSettingsPage();

			// set reference to current data object
			page.SetDataReference(this);

			page.ListImage = ResourceHelper.LoadBitmap(A.UA.L(43907));
			page.TreeImage = null;

			if (args.ParentPageNode != null)
			{
				CyPageNode node = args.ParentPageNode.PageNodes.Add(page);
			}
			else
			{
				CyPageNode node = args.PageContainer.PageNodes.Add(page);
			}

			return true;
		}

		#endregion ICyDialogPageProvider Members

		#region ICyDialogDefaultsProvider Members

		/// <summary>
		/// A missing category returns false and leaves every field unchanged. Otherwise all six
		/// fields are overwritten, each falling back to its usual default.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;

			if (category == null)
				return false;

			movementSpeed = category.GetValue(A.UA.L(43960), 2.5);
			rotationSpeed = category.GetValue(A.UA.L(43987), 0.75);
			shiftSpeedupFactor = category.GetValue(A.UA.L(44014), 3.0);
			rotationSensitivity = category.GetValue(A.UA.L(44051), 1.0);
			elevationPerPixel = category.GetValue(A.UA.L(44090), 0.1);
			initialEyeHeight = category.GetValue(A.UA.L(44125), 1.7);

			return true;
		}

		/// <summary>
		/// A missing category returns false and nothing is written. Otherwise the six values are
		/// set, and the result is whatever PersistChanges reports.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;

			if (category == null)
				return false;

			category.SetValue(A.UA.L(43960), movementSpeed);
			category.SetValue(A.UA.L(43987), rotationSpeed);
			category.SetValue(A.UA.L(44014), shiftSpeedupFactor);
			category.SetValue(A.UA.L(44051), rotationSensitivity);
			category.SetValue(A.UA.L(44090), elevationPerPixel);
			category.SetValue(A.UA.L(44125), initialEyeHeight);

			return category.Configuration.PersistChanges();
		}

		#endregion ICyDialogDefaultsProvider Members

		#region Clone

		/// <summary>
		/// Produces an independent instance through the copy constructor.
		/// </summary>
		public override object Clone()
		{
			return new WalkthroughSettings(this);
		}

		#endregion Clone

		#region GetObjectData

		/// <summary>
		/// Base data is written first, then the six values under the keys the serialization
		/// constructor reads back. Renaming a key here alone would make the reader fall back to
		/// defaults.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue(A.UA.L(43960), movementSpeed);
			info.AddValue(A.UA.L(43987), rotationSpeed);
			info.AddValue(A.UA.L(44014), shiftSpeedupFactor);
			info.AddValue(A.UA.L(44051), rotationSensitivity);
			info.AddValue(A.UA.L(44090), elevationPerPixel);
			info.AddValue(A.UA.L(44125), initialEyeHeight);
		}

		#endregion GetObjectData

		#region CopyTo

		/// <summary>
		/// Copies the six fields directly, bypassing the properties.
		/// </summary>
		private void CopyTo(WalkthroughSettings destination)
		{
			destination.movementSpeed = movementSpeed;
			destination.rotationSpeed = rotationSpeed;
			destination.shiftSpeedupFactor = shiftSpeedupFactor;
			destination.rotationSensitivity = rotationSensitivity;
			destination.elevationPerPixel = elevationPerPixel;
			destination.initialEyeHeight = initialEyeHeight;
		}

		#endregion CopyTo

		#region Fields

		/// <summary>
		/// These initializers run before either constructor body. The parameterless constructor
		/// then assigns the same values again.
		/// </summary>
		private double movementSpeed = 2.5;
		private double rotationSpeed = 0.75;
		private double shiftSpeedupFactor = 3.0;
		private double rotationSensitivity = 1.0;
		private double elevationPerPixel = 0.1;
		private double initialEyeHeight = 1.7;

		#endregion Fields
	}
	#endregion WalkthroughSettings
}
