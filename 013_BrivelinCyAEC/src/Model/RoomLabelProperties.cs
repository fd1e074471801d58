/*
 * Stores which labels a room shows, as a set of RoomLabelFlags bits, together with one prefix
 * string for each flag. A prefix is found by the flag's position in Enum.GetValues, so position 0
 * is Name and position 11 is WoFlVArea. The flags and prefixes are serialized under data version
 * 2, and older data falls back to showing only the name with no prefixes. The class also adds its
 * dialog page to a property sheet and reads and writes its values as defaults in a configuration
 * category. Copying is done through PopulateCopy, which gives the target its own prefix list.
 */
using System;
using System.Runtime.Serialization;
using System.Collections.Specialized;

using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyAEC.Model
{
	[ Serializable ]
	public class RoomLabelProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// Each member is a single bit, so several labels can be combined; the comments name the
		/// room value each label shows.
		/// </summary>
		[System.Flags]
		public enum RoomLabelFlags
		{
			Name					= 0x0001,	// room.GetName()
			Apartment				= 0x0002,	// room.GetApartment()
			FloorArea				= 0x0004,	// contour outline area, room.GetArea(BRoom.AreaType.FloorArea)
			FloorOutline			= 0x0008,	// contour outline
			ContourVolume			= 0x0010,	// contour outline volume
			Din277AreaUsage			= 0x0020,	// RoomType + FLS
			Din277NetAreaLower		= 0x0040,	// l
			Din277NetAreaUpper		= 0x0080,	// o
			Din277NetAreaSum		= 0x0100,	// l + o
			Din277NetVolume			= 0x0200,	// V
			WoFlVAreaType			= 0x0400,	// room.GetApartmentAreaTypeString
			WoFlVArea				= 0x0800,	// room.GetApartmentAreaString
		}

		RoomLabelFlags roomLabels;
		StringCollection labelPrefixes;

		public RoomLabelProperties() : base(typeof(BRoom), 0)
		{
			// Version 2 is the layout whose extra fields the serialization constructor reads back.
			DataVersion = 2;
			roomLabels = RoomLabelFlags.Name;
			labelPrefixes = new StringCollection();
		}

		/// <summary>
		/// PopulateCopy creates a new prefix list for this instance, so the copy never shares its
		/// list with the source.
		/// </summary>
		public RoomLabelProperties(RoomLabelProperties source) : base(source)
		{
			if (source == null)
			{
				throw new CyUtil.BaseArgumentNullException("source", "Cannot copy from a null source");
			}

			source.PopulateCopy(this);
		}

		protected RoomLabelProperties(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			// Data older than version 2 does not contain these fields, so the defaults are used
			// instead: only the Name label and no prefixes.
			if (DataVersion >= 2)
			{
				roomLabels = (RoomLabelFlags)info.GetValue("RoomLabels", typeof(RoomLabelFlags));
				labelPrefixes = (StringCollection)info.GetValue("LabelPrefixes", typeof(StringCollection));
			}
			else
			{
				roomLabels = RoomLabelFlags.Name;
				labelPrefixes = new StringCollection();
			}
		}

		#region ICyDialogPageProvider Members
		/// <summary>
		/// The page is built with preInitialize set to true, so no controls are created here, and
		/// this instance becomes its data. The page goes under the parent node when one is given
		/// and at the top level of the container otherwise.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
			{
				return false;
			}

			CyDialogPage page = new RoomLabelPropertiesPage(true);
			page.ListImage = ResourceHelper.LoadBitmap("cy-aec/Icons/32x32.ico");
			page.TreeImage = ResourceHelper.LoadBitmap("cy-aec/Icons/16x16.ico");
			page.SetDataReference(this);

			//  add filter section to the property sheet
			if(args.ParentPageNode != null)
			{
				CyPageNode node = args.ParentPageNode.PageNodes.Add(page);
			}
			else
			{
				args.PageContainer.PageNodes.Add(page);
			}
			
			return true;
		}
		#endregion

		#region ICyDialogDefaultsProvider Members
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
			{
				return false;
			}

			CyConfigOption option;

			option = category.Options["RoomLabels"];
			if (option != null && option.Value != null)
			{
				// When the RoomLabels option is missing or null, the value falls back to the Name
				// label alone.
				roomLabels = (RoomLabelFlags)option.Value;
			}
			else
			{
				roomLabels = RoomLabelFlags.Name;
			}

			// The prefix list is rebuilt with exactly one entry for each flag, from the options
			// Prefix0 to Prefix11; a missing option becomes an empty string, so the positions stay
			// aligned with the enum.
			labelPrefixes.Clear();
			Array values = Enum.GetValues(typeof(RoomLabelFlags));
			for (int i = 0; i < values.Length; i++)
			{
				option = category.Options[string.Format("Prefix{0}", i)];
				if (option != null && option.Value != null)
					labelPrefixes.Add(option.Value as string);
				else
					labelPrefixes.Add(string.Empty);
			}
	
			return true;
		}

		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
			{
				return false;
			}

			CyConfigOption option;

			option = category.Options["RoomLabels", true];
			if (option != null)
			{
				option.Value = roomLabels;
			}

			// One PrefixN option is written for each stored prefix, so a shorter list leaves the
			// higher options untouched. The method returns the result of PersistChanges.
			for (int i = 0; i < labelPrefixes.Count; i++)
			{
				option = category.Options[string.Format("Prefix{0}", i), true];
				if (option != null)
				{
					option.Value = labelPrefixes[i];
				}
			}
	
			return category.Configuration.PersistChanges();
		}
		#endregion

		#region BaseProperties Members
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new CyUtil.BaseArgumentNullException("destination");
			}

			// Copying onto itself would clear the prefix list and then copy from that now-empty
			// list, so this case returns early.
			if (destination == this)
			{
				return;
			}

			RoomLabelProperties target = destination as RoomLabelProperties;
			if (target == null)
			{
				throw new CyUtil.BaseArgumentException("Expected destination to be of the same type");
			}

			PopulateCopy(target);
		}

		public override object Clone()
		{
			return new RoomLabelProperties(this);
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// DataVersion is set before the base writes it, so the stored version always matches
			// the two values added below.
			DataVersion = 2;
			base.GetObjectData (info, context);

			info.AddValue("RoomLabels", roomLabels);
			info.AddValue("LabelPrefixes", labelPrefixes);
		}
		#endregion

	#region Properties
		public RoomLabelFlags RoomLabels
		{
			get
			{
				return roomLabels;
			}

			set
			{
				roomLabels = value;
			}
		}

		/// <summary>
		/// This returns the live collection, so changes made by callers go straight into this
		/// instance.
		/// </summary>
		public StringCollection LabelPrefixes
		{
			get
			{
				return labelPrefixes;
			}
		}

		/// <summary>
		/// Any index outside the list gives an empty string; for example, index 12 on a list of 12
		/// entries.
		/// </summary>
		public string GetLabelPrefix(int index)
		{
			if (index < 0 || index >= labelPrefixes.Count)
				return string.Empty;
			return labelPrefixes[index];
		}

		public void SetLabelPrefix(int index, string prefix)
		{
			if (labelPrefixes == null)
				labelPrefixes = new StringCollection();

			if (index < 0)
				return;

			// The list is padded with empty strings until the index exists. For example,
			// SetLabelPrefix(5, "x") on an empty list adds six entries and then sets entry 5. A
			// negative index is ignored.
			while (index >= labelPrefixes.Count)
				labelPrefixes.Add(string.Empty);

			labelPrefixes[index] = prefix;
		}
	#endregion

	#region internals
		private void PopulateCopy(RoomLabelProperties destination)
		{
			destination.roomLabels = roomLabels;

			if (destination.labelPrefixes == null)
				destination.labelPrefixes = new StringCollection();
			else
				destination.labelPrefixes.Clear();

			// The strings are added one by one into the destination's own list, so source and
			// destination never share a collection.
			foreach (string prefix in labelPrefixes)
				destination.labelPrefixes.Add(prefix);
		}
	#endregion
	}
}
