/*
 * Holds two flags for child text objects, automatic placement and automatic text, and connects
 * them to the dialog framework. It supplies an editing page bound to itself and reads and writes
 * both flags as configuration defaults. It also carries them through cloning, copying and
 * serialization under the names autoPlace and autoText. Only the public property setters raise the
 * per-flag change events that other pages can watch. Loading defaults, copying and deserialization
 * write the fields directly and raise nothing.
 */
using System;
using Brivelin;
using System.Windows.Forms;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;


namespace Brivelin.CyCore.Text
{
	[Serializable]
	public class ChildTextProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region  Private data members (structs to be copied cannot contain properties)

		private bool autoPlace;
		private bool autoText;
		#endregion

		#region  Constructors / Destructor

		/// <summary>
		/// A fresh instance starts with both flags true.
		/// </summary>
		public ChildTextProperties(Type baseObjectType, Int32 subType)
			: base(baseObjectType, subType)
		{
			autoPlace = true;
			autoText = true;
		}
		/// <summary>
		/// The base copies inherited state first. Then the private typed overload copies the two
		/// flags, since it is the better match for a ChildTextProperties argument.
		/// </summary>
		public ChildTextProperties(ChildTextProperties source)
			: base(source)
		{
			if (source == null)
				throw new BaseArgumentNullException("source", "ChildTextProperties");

			source.CopyValuesTo(this);
		}
		/// <summary>
		/// The key names read here must match those written in GetObjectData.
		/// </summary>
		protected ChildTextProperties(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			autoPlace = (bool)info.GetValue("autoPlace", typeof(bool));
			autoText = (bool)info.GetValue("autoText", typeof(bool));
		}
		#endregion

		#region  Events

		public event EventHandler AutoPlaceChanged;
		public event EventHandler AutoTextChanged;
		#endregion
		#region  Public properties

		/// <summary>
		/// Assigning the current value again does nothing, so AutoPlaceChanged fires only on a real
		/// change.
		/// </summary>
		public bool AutoPlace
		{
			set
			{
				if (autoPlace != value)
				{
					autoPlace = value;
					OnAutoPlaceChanged();
				}
			}
			get { return autoPlace; }
		}
		public bool AutoText
		{
			set
			{
				if (autoText != value)
				{
					autoText = value;
					OnAutoTextChanged();
				}
			}
			get { return autoText; }
		}
		#endregion
		#region  Public methods

		/// <summary>
		/// Copying onto itself returns at once, and a destination of any other type throws. The
		/// call at the end binds to the private typed overload.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination");

			if (destination == (CyDialogData)this)
				return;

			ChildTextProperties destinationT = destination as ChildTextProperties;
			if (destinationT == null)
				throw new BaseArgumentException("Destination is not of type ChildTextProperties");

			CopyValuesTo(destinationT);
		}
		#endregion
		#region  ICyDialogPageProvider members

		/// <summary>
		/// Hangs the new page under the parent page node when one is given, otherwise at the top of
		/// the page container. Returns false only for null args.
		/// </summary>
		public bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
				return false;

			ChildTextPropertiesPage page = new ChildTextPropertiesPage();
			page.ListImage = ResourceHelper.LoadBitmap("ModifyTextListPic");
			page.TreeImage = ResourceHelper.LoadBitmap("ModifyTextTreePic");
			page.SetDataReference(this);

			if (args.ParentPageNode != null)
			{
				CyPageNode n = args.ParentPageNode.PageNodes.Add(page);
			}
			else
			{
				CyPageNode n = args.PageContainer.PageNodes.Add(page);
			}

			return true;
		}
		#endregion
		#region  ICyDialogDefaultsProvider members

		/// <summary>
		/// A missing option, or one with a null value, leaves the current flag unchanged. Returns
		/// false when there is no category.
		/// </summary>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
				return false;

			Brivelin.PrilaZo.Configuration.CyConfigOption option;

			option = category.Options["autoPlace"];
			if ((option != null) && (option.Value != null))
				autoPlace = (bool)option.Value;

			option = category.Options["autoText"];
			if ((option != null) && (option.Value != null))
				autoText = (bool)option.Value;

			return true;
		}
		/// <summary>
		/// Options are fetched with a second indexer argument of true here, unlike ReadDefaults,
		/// and a null option is skipped. The result is whatever PersistChanges reports.
		/// </summary>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			Brivelin.PrilaZo.Configuration.CyConfigCategory category = eventArgs.ConfigCategory;
			if (category == null)
				return false;

			Brivelin.PrilaZo.Configuration.CyConfigOption option;

			option = category.Options["autoPlace", true];
			if (option != null)
				option.Value = autoPlace;

			option = category.Options["autoText", true];
			if (option != null)
				option.Value = autoText;

			return category.Configuration.PersistChanges();
		}
		#endregion
		#region  Inherited members

		/// <summary>
		/// Goes through the copy constructor, so both base state and the two flags are copied.
		/// </summary>
		public override object Clone()
		{
			return new ChildTextProperties(this);
		}
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);

			info.AddValue("autoPlace", autoPlace);
			info.AddValue("autoText", autoText);
		}
		#endregion

		#region  Copy helper methods

		private void CopyValuesTo(ChildTextProperties destination)
		{
			destination.autoPlace = autoPlace;
			destination.autoText = autoText;
		}
		#endregion

		#region  Event handlers

		/// <summary>
		/// Raises the event only when a handler is attached.
		/// </summary>
		private void OnAutoPlaceChanged()
		{
			if (AutoPlaceChanged != null)
				AutoPlaceChanged(this, EventArgs.Empty);
		}
		private void OnAutoTextChanged()
		{
			if (AutoTextChanged != null)
				AutoTextChanged(this, EventArgs.Empty);
		}
		#endregion
	}
}
