using System;

using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyCore.Settings
{
	/// <summary>
	/// Object that contains the unit settings info, derived from <see cref="CyDialogData"/>
	/// </summary>
	public class UnitSettings : 
		CyDialogData,
		ICyDialogPageProvider,
		ICyDialogDefaultsProvider
	{
		#region Methods
		/// <summary>
		/// Initialize members.
		/// </summary>
		public UnitSettings()
		{
			
			// The unit array comes from GlobalConfig; later index-based access assumes its order
			// and length, for example indices 2, 3 and 12 here.
			this.units = GlobalConfig.Units;

			// Hard-coded presentation defaults for three units; ReadDefaults overrides them when
			// the configuration has a value.
			this.units[2].SetPresentationDescription((byte)1);
			this.units[3].SetPresentationDescription((byte)1);
			this.units[12].SetPresentationDescription(2);
			this.unitFlags = Unit.Flags;
			this.fractionalPrecision = Unit.Precision;
		}

		/// <summary>
		/// Copy constructor, performs deep copy.
		/// </summary>
		/// <param name="source">Source <see cref="UnitSettings"/></param>
		public UnitSettings(UnitSettings source)
			: base(source)
		{
			source.CopyValuesTo(this);
		}

		private void CopyValuesTo(
			UnitSettings setting)
		{
			// common members
			if (setting.units == null
				|| (setting.units.Length != this.units.Length))
			{
				// A fresh array of copied units is built when the target has none or a different
				// length; otherwise the target's existing Unit objects are updated in place.
				setting.units = new Unit[this.units.Length];
				for (int i = 0; i < this.units.Length; ++i)
				{
					setting.units[i] = new Unit(this.units[i]);
				}
			}
			else
			{
				for (int i = 0; i < this.units.Length; ++i)
				{
					this.units[i].CopyValuesTo(setting.units[i]);
				}
			}

			setting.unitFlags = this.unitFlags;
			setting.fractionalPrecision = this.fractionalPrecision;
		}
		#endregion

		#region Members

		#region UnitsArray
		private Unit[] units = null;

		/// <summary>
		/// Array of <see cref="Brivelin.CyUtil.Unit"/>s to be used within the document.
		/// </summary>
		public Unit[] Units
		{
			get { return this.units; }
		}
		#endregion

		#region UnitFlags
		private UnitFlags unitFlags;
        
		/// <summary>
		/// Describes where and how <see cref="Unit"/>s should be presented.
		/// </summary>
		public UnitFlags Flags
		{
			get { return this.unitFlags; }
			set { this.unitFlags = value; }
		}
		#endregion

		#region DisplayPrecision
		private FractionalPrecision fractionalPrecision;
		
		/// <summary>
		/// Specifies how many digits to be used when presenting a distance value.
		/// </summary>
		public FractionalPrecision Precision 
		{
			get { return this.fractionalPrecision; }
			set { this.fractionalPrecision = value; }
		}
		#endregion

		#endregion

		#region Methods
		/// <summary>
		/// Copies all member values to the specified target object.
		/// </summary>
		/// <param name="destination">Destination object</param>
		public override void CopyValuesTo(
			CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			// This avoids copying units onto themselves.
			if (destination == this)
				return;

			UnitSettings setting = destination as UnitSettings;

			if (setting == null)
				return;

			CopyValuesTo(setting);
		}

		/// <summary>
		/// Add dialog pages.
		/// </summary>
		/// <param name="args">Arguments</param>
		/// <returns>True on success, otherwise false</returns>
		public bool AddDialogPages(
			CyDialogPageArgs args)
		{
			if (args == null)
				return false;

			// create dialog page
			UnitSettingsPage pageUnit = new UnitSettingsPage();

			pageUnit.SetDataReference(this);
			pageUnit.ListImage = ResourceHelper.LoadBitmap("Brivelin.CyCore.Resources.units_list.bmp");
			pageUnit.TreeImage = ResourceHelper.LoadBitmap("Brivelin.CyCore.Resources.units_tree.bmp");

			// add to page node
			if (args.ParentPageNode != null)
				args.ParentPageNode.PageNodes.Add(pageUnit);
			else
				args.PageContainer.PageNodes.Add(pageUnit);

			return true;
		}

		/// <summary>
		/// Reads settings from config file.
		/// </summary>
		/// <param name="eventArgs">Event arguments</param>
		/// <returns>True on success, otherwise false</returns>
		public bool ReadDefaults(
			CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
				return false;

			// read config data
			foreach (Unit unit in this.units)
			{
				CyConfigOption option = category.Options[unit.Type.ToString()];

				if (option != null && option.Value != null)
				{
					// The stored value is unboxed as a byte; a stored value of any other type
					// makes this cast throw.
					unit.SetPresentationDescription((byte)option.Value);
				}
			}

			this.unitFlags = category.GetValue<UnitFlags>("unitflags",
				UnitFlags.None);

			this.fractionalPrecision = category.GetValue<FractionalPrecision>("fracpres",
				FractionalPrecision.SixtyFourth);

			// Loaded flags and precision are also pushed into Unit's static state, so they take
			// effect globally and not only in this object.
			Unit.Flags = this.unitFlags;
			Unit.Precision = this.fractionalPrecision;

			return true;
		}

		/// <summary>
		/// Writes settings to config file.
		/// </summary>
		/// <param name="eventArgs">Event arguments</param>
		/// <returns>True on success, otherwise false</returns>
		public bool WriteDefaults(
			CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
				return false;

			// write config data
			foreach (Unit unit in this.units)
			{
				CyConfigOption option = category.Options[unit.Type.ToString(), true];

				if (option != null)
					option.Value = unit.PresentationDescription.ID;
			}

			// write config data
			category.SetValue("unitflags", this.unitFlags);
			category.SetValue("fracpres", this.fractionalPrecision);

			// persist changes
			return category.Configuration.PersistChanges();
		}

		/// <summary>
		/// Creates a deep copy of this object.
		/// </summary>
		/// <returns>Cloned object</returns>
		public override object Clone()
		{
			return new UnitSettings(this);
		}

		#region operator ==, operator !=, Equals and GetHashCode

		/// <summary>
		/// Compares objects
		/// </summary>
		/// <param name="unit1">unit 1 to compare.</param>
		/// <param name="unit2">unit 2 to compare.</param>
		/// <returns>True if both value objects are the same, false otherwise.</returns>
		public static bool operator == (
			UnitSettings unit1, 
			UnitSettings unit2)
		{
			// first check reference objects
			if ((object)unit1 == (object)unit2)
			{
				return true;
			}

			// then check if one reference object is null
			else if ((object)unit1 == null || (object)unit2 == null)
			{
				return false;
			}

			// now both are valid, check contents
			else
			{
				// The objects are cast to object above so these checks compare references and do
				// not recurse into this operator.
				return unit1.Equals(unit2);
			}
		}

		/// <summary>
		/// Compares objects
		/// </summary>
		/// <param name="value1">Value 1 to compare.</param>
		/// <param name="value2">Value 2 to compare.</param>
		/// <returns>True if both value objects are not the same, false otherwise.</returns>
		public static bool operator != (
			UnitSettings value1, 
			UnitSettings value2)
		{
			return !(value1 == value2);
		}

		/// <summary>
		/// Compares to an object.
		/// </summary>
		/// <param name="obj">Object value to compare.</param>
		/// <returns>True if both objects are equal, false otherwise</returns>
		public override bool Equals(
			object obj)
		{
			// check if object is valid
			if (obj == null)
			{
				return false;
			}

			UnitSettings unitSettings = obj as UnitSettings;

			if (unitSettings != null)
			{
				// check flags
				if (unitSettings.unitFlags != this.unitFlags
					|| unitSettings.fractionalPrecision != this.fractionalPrecision)
					return false;

				if (unitSettings.units.Length != this.units.Length)
					return false;

				for (int i = 0; i < this.units.Length; ++i)
				{
					// This uses Unit's != operator, so the result depends on how Unit defines
					// equality.
					if (unitSettings.units[i] != this.units[i])
						return false;
				}

				return true;
			}

			return false;
		}

		/// <summary>
		/// Retrieves the hash code.
		/// </summary>
		/// <returns>Object's hash code</returns>
		public override int GetHashCode()
		{
			// The units are left out of the hash; settings that Equals treats as equal always
			// share flags and precision, so they return the same hash code.
			return (unitFlags.GetHashCode()
				^ fractionalPrecision.GetHashCode());
		}
		#endregion
		#endregion
	}
}
