/*
 * Holds the drawing settings specific to doors on top of the shared opening settings: a default
 * representation type, a double-line flag and a line distance that starts at 0.04. These three
 * values travel together along three paths. Copying goes through the copy constructor or
 * CopyValuesTo, both of which use CopyDoorValuesTo. Binary serialization pairs GetObjectData with
 * the serialization constructor, using matching keys. Configuration defaults go through
 * ReadDefaults and WriteDefaults. In each path the base class handles its own values first and the
 * door fields follow.
 */
namespace Brivelin.CyAEC.Elements.Openings
{
	#region Usings

	using System;
	
	using Brivelin.CyGUI;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyGUI.Drawing;

	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Configuration;

	#endregion

	[Serializable]
	public class DoorRepresentationProperties : OpeningRepresentationProperties, ICyDialogPageProvider
	{
		public enum DoorRepresentationType
		{
			None,
			Simplified,
			Default
		}

		private DoorRepresentationType defaultRepresentationType = DoorRepresentationType.Default;
		
		private bool doubleLineDoor;
		private double lineDistance = 0.04;

		/// <summary>
		/// The 0 is the subtype value passed with typeof(BaseDoor), where hole properties pass
		/// their HoleType. Both edge lines are set to LineStyle.Empty after the base constructor
		/// has run.
		/// </summary>
		public DoorRepresentationProperties() : base(typeof(BaseDoor), 0)
		{
			InnerEdgeLineProps.LineStyle = LineStyle.Empty;
			OuterEdgeLineProps.LineStyle = LineStyle.Empty;
		}

		public DoorRepresentationProperties(DoorRepresentationProperties source) : base(source)
		{
			// The base constructor has already received source before this check runs, so the
			// check here guards only the door-field copy.
			if (source == null)
			{
				throw new BaseArgumentNullException("source");
			}

			source.CopyDoorValuesTo(this);
		}

		/// <summary>
		/// The keys must match those written by GetObjectData, because info.GetValue throws when a
		/// key is absent.
		/// </summary>
		protected DoorRepresentationProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
		{
			this.defaultRepresentationType = (DoorRepresentationType) info.GetValue("DefaultRepresentationType", typeof (DoorRepresentationType));
			this.doubleLineDoor = (bool) info.GetValue("DoubleLineDoor", typeof(bool));
			this.lineDistance = (double) info.GetValue("LineDistance", typeof(double));
		}

		#region ICyDialogPageDataProvider Members

		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}

			// Copying onto itself changes nothing, so it returns before the type check and the
			// base copy.
			if (destination == this)
			{
				return;
			}

			// Any other CyDialogData type throws here, before the base copy runs, so a rejected
			// destination is left untouched.
			DoorRepresentationProperties d = destination as DoorRepresentationProperties;

			if (d == null)
			{
				throw new BaseArgumentException("destination", "destination");
			}

			base.CopyValuesTo(destination);

			this.CopyDoorValuesTo(d);
		}



		/// <summary>
		/// No pages are added here; handlers of the adding and added events receive the same
		/// eventArgs object in that order.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			AddDialogPagesEventArgs eventArgs = new AddDialogPagesEventArgs(args);
			this.FireAddingDialogPages(eventArgs);

			this.FireAddedDialogPages(eventArgs);

			return true;
		}

		#endregion

		#region ICyConfiguration Members

		public override bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool res = base.ReadDefaults(eventArgs);

			CyConfigCategory category = eventArgs.ConfigCategory;

			// A null category reports false, even though the base class may already have read its
			// values.
			if (category == null)
			{
				return false;
			}

			CyConfigOption option;

			// Each option changes its field only when present with a non-null value, so a missing
			// entry keeps the current value; each cast throws if the stored value has another
			// type.
			option = category.Options["DefaultRepresentationType"];

			if (option != null)
			{
				if (option.Value != null)
				{
					this.defaultRepresentationType = (DoorRepresentationType) option.Value;
				}
			}

			option = category.Options["DoubleLineDoor"];

			if (option != null)
			{
				if (option.Value != null)
				{
					this.doubleLineDoor = (bool) option.Value;
				}
			}

			option = category.Options["LineDistance"];

			if (option != null)
			{
				if (option.Value != null)
				{
					this.lineDistance = (double) option.Value;
				}
			}

			return true;
		}

		public override bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			base.WriteDefaults(eventArgs);

			CyConfigCategory category = eventArgs.ConfigCategory;

			if (category == null)
			{
				return false;
			}

			CyConfigOption option;

			// The option lookups here pass true as a second argument and are still null-checked
			// before a value is set.
			option = category.Options["DefaultRepresentationType", true];

			if (option != null)
			{
				option.Value = this.defaultRepresentationType;
			}

			option = category.Options["DoubleLineDoor", true];

			if (option != null)
			{
				option.Value = this.doubleLineDoor;
			}

			option = category.Options["LineDistance", true];

			if (option != null)
			{
				option.Value = this.lineDistance;
			}

			// The result is whatever PersistChanges reports, after all three values have been set.
			return category.Configuration.PersistChanges();
		}

		#endregion

		#region ICloneable Members

		/// <summary>
		/// Goes through the copy constructor, so the clone receives both the base values and the
		/// three door fields.
		/// </summary>
		public override object Clone()
		{
			return new DoorRepresentationProperties(this);
		}

		#endregion

		#region IHasPropertyValues Members

		public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("DefaultRepresentationType", this.defaultRepresentationType);
			info.AddValue("DoubleLineDoor", this.doubleLineDoor);
			info.AddValue("LineDistance", this.lineDistance);
		}

		#endregion

		public DoorRepresentationType DefaultRepresentationType
		{
			get
			{
				return this.defaultRepresentationType;
			}

			set
			{
				this.defaultRepresentationType = value;
			}
		}

		public bool DoubleLineDoor
		{
			get
			{
				return this.doubleLineDoor;
			}

			set
			{
				this.doubleLineDoor = value;
			}
		}

		public double LineDistance
		{
			get
			{
				return this.lineDistance;
			}

			set
			{
				this.lineDistance = value;
			}
		}

		/// <summary>
		/// Shared by the copy constructor and CopyValuesTo so both copy the same fields. A new door
		/// field must be added here, in both serialization members and in the defaults pair to
		/// travel along every path.
		/// </summary>
		private void CopyDoorValuesTo(DoorRepresentationProperties target)
		{
			target.defaultRepresentationType = this.defaultRepresentationType;
			target.doubleLineDoor = this.doubleLineDoor;
			target.lineDistance = this.lineDistance;
		}
	}
}
