using System;
using System.Runtime.Serialization;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CySolid;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// Implements a room properties class for AEC rooms.
	/// </summary>
	[Serializable]
	public partial class RoomAreaProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		// serialization names (stand-in: the table is in no file; each holds its own name)
		private const string ContributionFactorName = "ContributionFactorName";
		private const string AreaTypeName = "AreaTypeName";
		private const string BoundsName = "BoundsName";
		// the room's area data: a sub-type of the room's properties apart from its plain properties (0)
		private static class ElementType { public const int Administration = 1; }

		#region Constructors and Destructor

		/// <summary>
		/// The boundary types for AEC compliance. 
		/// </summary>
		public enum BoundaryType
		{
			/// <summary>
			/// Room enclosed by walls and floor and by ceiling from below.
			/// </summary>
			TypeA,
			/// <summary>
			/// Room enclosed by walls and floor and by roof from below.
			/// </summary>
			TypeB,
			/// <summary>
			/// Room enclosed by roof only.
			/// </summary>
			TypeC
		};
		/// <summary>
		/// Create a new object using only the built-in defaults.
		/// </summary>
		public RoomAreaProperties()
			: base (typeof(BRoom), ElementType.Administration)
		{
			DataVersion = DataVersionValue;
			_contributionFactor = 1.0;
			_areaTypeEntry = RoomAreaTypesFolder;
			_bounds = BoundaryType.TypeA;
		}
		/// <summary>
		/// Creates a new object using the specified data.
		/// </summary>
		public RoomAreaProperties(RoomAreaProperties source)
			: base (source)
		{
			if (source == null)
				throw new BaseArgumentNullException(BaseNames.SourceNullOrEmpty);
			source._CopyValuesTo(this);
		}
		/// <summary>
		/// Creates a new object from serialized data.
		/// </summary>
		protected RoomAreaProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Data written before the current version carries none of these fields, so the
			// built-in defaults are used.
			if (DataVersion >= DataVersionValue)
			{
				_contributionFactor = info.GetDouble(ContributionFactorName);
				_areaTypeEntry = info.GetString(AreaTypeName);
				_bounds = (BoundaryType) info.GetValue(BoundsName, typeof(BoundaryType));
			}
			else
			{
				_contributionFactor = 1.0;
				_areaTypeEntry = RoomAreaTypesFolder;
				_bounds = BoundaryType.TypeA;
			}
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the contribution factor.
		/// </summary>
		public double ContributionFactor
		{
			get{return _contributionFactor;}
			set
			{
				_contributionFactor = value;
				// Values are clamped to the range 0 to 1, for example -0.2 becomes 0 and 1.5
				// becomes 1.
				if (_contributionFactor < 0)
					_contributionFactor = 0;
				if (_contributionFactor > 1)
					_contributionFactor = 1;
			}
		}
		/// <summary>
		/// Gets or sets the area type value.
		/// </summary>
		public string AreaTypeEntry
		{
			get{return _areaTypeEntry;}
			set{_areaTypeEntry = value;}
		}
		/// <summary>
		/// The option of the area type's table entry that holds its usage (stand-in key: its own name).
		/// </summary>
		public string AreaTypeResult
		{
			get { return "AreaTypeResult"; }
		}
		/// <summary>
		/// Gets or sets the room boundary type.
		/// </summary>
		public BoundaryType Bounds
		{
			get{return _bounds;}
			set{_bounds = value;}
		}
		#endregion

		#region ICyDialogData Members

		/// <summary>
		/// Copies all elementary data members from the object to the specified object. 
		/// </summary>
		/// <param name="destination">The <see cref="RoomAreaProperties"/> object copy the members to.</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException(BaseNames.DestinationNullOrEmpty);
			// Copying onto itself is a no-op; a destination of another type raises an exception
			// instead of being ignored.
			if (destination == this)
				return;
			RoomAreaProperties roomProperties = destination as RoomAreaProperties;
			if (roomProperties == null)
				throw new BaseArgumentException(BaseNames.TargetObjectIsNotCompatible);
			this._CopyValuesTo(roomProperties);
		}
		#endregion

		#region ICyDialogPageProvider Members

		/// <summary>
		/// Creates a page which provides the user interface for the room properties dialog.
		/// </summary>
		/// <param name="args">An instance of <see cref="CyDialogPageArgs"/> holding data required for the new page.</param>
		/// <returns>False if no arguments are given, otherwise true.</returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
				return (false);

			RoomAreaPropertiesPage roomAreaPropertiesPage = new RoomAreaPropertiesPage(true);
			roomAreaPropertiesPage.ListImage = ResourceHelper.LoadBitmap (Base.GuiConstants.RoomIcon);
			roomAreaPropertiesPage.TreeImage = ResourceHelper.LoadBitmap (Base.GuiConstants.RoomIcon);
			roomAreaPropertiesPage.SetDataReference (this);
			// The page goes under the parent node when one is given, otherwise at the top level of
			// the container.
			if (args.ParentPageNode != null)
				args.ParentPageNode.PageNodes.Add (roomAreaPropertiesPage);
			else
				args.PageContainer.PageNodes.Add (roomAreaPropertiesPage);

			return (true);
		}
		#endregion

		#region ICyDialogDefaultsProvider Members

		/// <summary>
		/// Reads the default values from the configuration category of the event data.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
				return (false);

			CyConfigOption option = category.Options[ContributionFactorName];
			// Each missing option falls back to its constructor default. The casts assume the
			// stored values keep the types written by WriteDefaults.
			if (option!= null && option.Value != null)
				_contributionFactor = (double) option.Value;
			else
				_contributionFactor = 1.0;

			option = category.Options[AreaTypeName];
			if (option != null && option.Value != null)
				_areaTypeEntry = (string) option.Value;
			else
				_areaTypeEntry = RoomAreaTypesFolder;

			option = category.Options[BoundsName];
			if (option != null && option.Value != null)
			{
				
				_bounds = (BoundaryType) option.Value;
			}
			else
				_bounds = BoundaryType.TypeA;
			return (true);
		}

		/// <summary>
		/// Writes the current values as defaults into the configuration category of the event data.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
				return (false);

			// The second indexer argument is passed so the options can be written even if they do
			// not exist yet.
			CyConfigOption option = category.Options[ContributionFactorName, true];
			if (option!= null)
			{
				option.Value = _contributionFactor;
			}

			option = category.Options[AreaTypeName, true];
			if(option != null)
			{
				option.Value = _areaTypeEntry;
			}

			option = category.Options[BoundsName, true];
			if(option != null)
			{
				option.Value = _bounds;
			}

			// The result reports whether the configuration was saved, not only whether the values
			// were set.
			return(category.Configuration.PersistChanges());
		}
		#endregion

		#region BaseProperties overrides
		/// <summary>
		/// Creates a copy of this object.
		/// </summary>
		public override object Clone()
		{
			return new RoomAreaProperties(this);
		}
		/// <summary>
		/// Writes the object data for serialization.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The current version is written so the deserializing constructor reads the new
			// fields.
			DataVersion = DataVersionValue;
			base.GetObjectData(info, context);
			info.AddValue(ContributionFactorName, _contributionFactor);
			info.AddValue(AreaTypeName, _areaTypeEntry);
			info.AddValue(BoundsName, _bounds);
		}
		#endregion

		#region Private helpers
		private void _CopyValuesTo (RoomAreaProperties destination)
		{
			destination._contributionFactor = _contributionFactor;
			destination._areaTypeEntry = _areaTypeEntry;
			destination._bounds = _bounds;
		}
		#endregion

		#region Private fields
		const int DataVersionValue = 1;
		const string RoomAreaTypesFolder = @"aecTables\DIN277-2:T2\1\1.1";
		double _contributionFactor;
		string _areaTypeEntry;
		BoundaryType _bounds;
		#endregion
	}
}
