using System;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTree;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.PrilaZo.Serialization;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyAEC.Model
{
	/// <summary>
	/// Holds the settings for transferring a story to a new story.
	/// </summary>
	public partial class StoryTransferProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		#region class members

		/// <summary>
		/// Only a reference is held, and CopyValuesTo passes the same reference on to copies.
		/// </summary>
		private BStory				sourceStory;						// Story to transfer from.

		/// <summary>
		/// Holds the story properties.
		/// </summary>
		private StoryProperties		storyProps;

		/// <summary>
		/// Holds the location of the new story.
		/// </summary>
		/// <value><c>true</c> if the story will be added above, <c>false</c>
		/// if it will be placed below.</value>
		/// <remarks>Initialized to <c>true</c>.</remarks>
		private bool				above					= true;
		
		/// <summary>
		/// Holds the type of the object transfer.
		/// </summary>
		/// <remarks>Initialized to <see cref="ObjectTransferType.All"/>.</remarks>
		private ObjectTransferType	objectTransfer			= ObjectTransferType.All;
		
		/// <summary>
		/// Holds the types of objects to transfer to the new story.
		/// </summary>
		private TypeList			objectTransferList		= new TypeList();
		
		/// <summary>
		/// Holds, if the foilings of the floors should be transferred.
		/// </summary>
		/// <value>If <see langword="true"/>, the foilings should be transferred.</value>
		/// <remarks>Initialized to <c>true</c>.</remarks>
		private bool				foilTransferAll			= true;

		/// <summary>
		/// Holds the selected foils to include to transfer to the new story.
		/// </summary>
		private GuidCollList		foilTransferGuids		= new GuidCollList();

		/// <summary>
		/// The type of transfer operation to perform.
		/// </summary>
		public enum ObjectTransferType
		{
			None,
			All,
			Selection
		}

		/// <summary>
		/// Fills the types to transfer for the transfer type: for All every element type of the
		/// AEC library, for None none; a selection keeps the list the user built.
		/// </summary>
		private void UpdateObjectTransferList()
		{
			if (objectTransfer == ObjectTransferType.Selection)
				return;
			objectTransferList.Clear();
			if (objectTransfer != ObjectTransferType.All)
				return;
			foreach (System.Type type in typeof(Brivelin.CyAEC.Elements.AECElement).Assembly.GetTypes())
			{
				if (!type.IsAbstract && typeof(Brivelin.CyAEC.Elements.AECElement).IsAssignableFrom(type))
					objectTransferList.Add(type);
			}
		}

		#endregion class members
		#region constructors

		/// <summary>
		/// Constructs an instance of the <see cref="StoryTransferProperties"/> class.
		/// </summary>
		public StoryTransferProperties() : base(typeof(BBuilding), 0)
		{
			// Without a source story, the foil list starts empty.
			storyProps = new StoryProperties();
			UpdateObjectTransferList();
		}

		/// <summary>
		/// Constructs an instance of the <see cref="StoryTransferProperties"/> class.
		/// </summary>
		/// <param name="story">Story to transfer from.</param>
		public StoryTransferProperties(BStory story) : base(typeof(BBuilding), 0)
		{
			this.sourceStory = story;
			// The new story's properties start as a clone of the source story's properties, so
			// editing them here works on the clone.
			storyProps = (StoryProperties)story.Props.Clone();
			// By default every floor foil of the source story is selected for transfer. Null
			// entries are skipped.
			foreach (BFoil floor in this.sourceStory.Foils.BaseObjectList)
			{
				if (floor != null)
				{
					this.foilTransferGuids.Add(floor.ObjectGuid);
				}
			}
			// The type list is filled to match the initial transfer type, which is All.
			UpdateObjectTransferList();
		}

		/// <summary>
		/// Constructs an instance of the <see cref="StoryTransferProperties"/> class as
		/// a copy of an existing object.
		/// </summary>
		/// <param name="source">The object to copy data from.</param>
		public StoryTransferProperties(StoryTransferProperties source) : base(source)
		{
			if (source == null)
			{
				throw new BaseArgumentNullException("source", "AEC.Error.BaseArgumentNull");
			}
			// storyProps must exist before CopyValuesFrom runs, because the copy writes into this
			// instance's storyProps instead of replacing it.
			storyProps = new StoryProperties();
			CopyValuesFrom(source);
		}

		#endregion constructors
		#region properties

		#region SourceStory property
		/// <summary>
		/// Gets or sets the story to transfer from.
		/// </summary>
		/// <value>The story to transfer from.</value>
		/// <remarks>If the new value is <see langword="null"/>, the value remains unchanged.</remarks>
		public BStory SourceStory 
		{ 
			get
			{
				return this.sourceStory;
			}
			set
			{
				// A null value is ignored, so once a source story is set it cannot be cleared
				// through this property.
				if (value != null)
				{
					this.sourceStory = value;
				}
			}
		}
		#endregion SourceStory property

		#region StoryProps property
		/// <summary>
		/// Gets the properties of the end story.
		/// </summary>
		/// <value>The properties of the end story.</value>
		public StoryProperties StoryProps
		{
			get
			{
				return storyProps;
			}
		}
		#endregion StoryProps property

	#region Above property
		/// <summary>
		/// Gets or sets the location of the new story.
		/// </summary>
		/// <value><c>true</c> if the story will be added above, <c>false</c>
		/// if it will be placed below.</value>
		public bool Above 
		{ 
			get
			{
				return this.above;
			}
			set	
			{
				this.above = value;
			}
		}
		#endregion Above property

		#region ObjectTransfer property
		/// <summary>
		/// Gets or sets the type of the object transfer.
		/// </summary>
		/// <value>The type of the object transfer.</value>
		public ObjectTransferType ObjectTransfer 
		{ 
			get
			{
				return this.objectTransfer;
			}
			set
			{
				this.objectTransfer = value;
				// A Selection keeps the list the user built. Any other transfer type rebuilds the
				// list to match.
				if (this.objectTransfer != ObjectTransferType.Selection)
				{
					UpdateObjectTransferList();
				}
			}
		}
		#endregion ObjectTransfer property

		#region ObjectTransferList property
		/// <summary>
		/// Gets the types of objects to transfer to the new story.
		/// </summary>
		/// <value>The types of objects to transfer to the new story.</value>
		public TypeList ObjectTransferList
		{
			get
			{
				return this.objectTransferList;
			}
		}
		#endregion ObjectTransferList property

		#region FoilTransferAll property
		/// <summary>
		/// Gets or sets, if the foilings of the floors should be transferred.
		/// </summary>
		/// <value>If <see langword="true"/>, the foilings should be transferred.</value>
		public bool FoilTransferAll 
		{ 
			get
			{
				return this.foilTransferAll;
			}
			set	
			{
				this.foilTransferAll = value;
			}
		}
		#endregion FoilTransferAll property

		#region FoilTransferGuids property
		/// <summary>
		/// Gets the selected foils to include to transfer to the new story.
		/// </summary>
		/// <value>The selected foils to include to transfer to the new story.</value>
		/// <remarks>All foils, which to include to the new story have to be added
		/// manually, there is no check to ensure, that all existing foils are used.</remarks>
		public GuidCollList FoilTransferGuids
		{
			get
			{
				return this.foilTransferGuids;
			}
		}
		#endregion FoilTransferGuids property
		
		#endregion properties
		#region methods

		#region CyProductData.CopyValuesTo method
		/// <summary>
		/// Copies the values of the object to an other layout data object.
		/// </summary>
		/// <param name="destination">Object to copy data to.</param>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
			{
				throw new BaseArgumentNullException("destination");
			}
			// Copying onto itself returns early. Otherwise the Clear calls below would empty the
			// lists before they are read.
			if (destination == this)
			{
				return; // no copy required since objects are the same
			}

			// Copy our properties to the layout data object
			StoryTransferProperties storyTransferProperties = destination as StoryTransferProperties;
			if (storyTransferProperties == null)
			{
				throw new BaseArgumentException("AEC.Error.CopyValuesTo");
			}

			storyTransferProperties.sourceStory = this.sourceStory;
			this.storyProps.CopyValuesTo(storyTransferProperties.storyProps);
			storyTransferProperties.above = this.above;
			storyTransferProperties.objectTransfer = this.objectTransfer;
			// Both lists are cleared and refilled item by item, so the destination keeps its own
			// list instances and drops its earlier entries.
			storyTransferProperties.objectTransferList.Clear();
			foreach (Type type in this.objectTransferList)
			{
				storyTransferProperties.objectTransferList.Add(type);
			}
			storyTransferProperties.foilTransferAll = this.foilTransferAll;
			storyTransferProperties.foilTransferGuids.Clear();
			foreach (Guid guid in this.foilTransferGuids)
			{
				storyTransferProperties.foilTransferGuids.Add(guid);
			}
		}
		#endregion CyProductData.CopyValuesTo method

		#region AddDialogPages method
		/// <summary>
		/// Adds the special dialog pages for this product data class.
		/// </summary>
		/// <param name="args">A reference to the CyDialogPageArgs data.</param>
		/// <returns><see langword="true"/> if pages have being added, 
		/// <see langword="false"/> if not.</returns>
		public bool AddDialogPages(CyDialogPageArgs args)
		{	
			// do nothing if args are invalid:
			if (args == null)
				return false;

			// The page receives a reference to this object, not a copy, so edits on the page
			// change this instance.
			StoryTransferPropertiesPage dPage		= new StoryTransferPropertiesPage();
			dPage.SetDataReference(this);
			dPage.ListImage = ResourceHelper.LoadBitmap("CyAEC.ENG3D_Story");
			
			// The page is nested under the parent node if there is one, and is added at the top
			// level otherwise.
			if (args.ParentPageNode != null)
			{
				args.ParentPageNode.PageNodes.Add(dPage);
			}
			else
			{
				args.PageContainer.PageNodes.Add(dPage);
			}

			return true;
		}
		#endregion AddDialogPages 

		#region IDialogDefaults implementation
		
		/// <summary>
		/// Reads the values of this object from a configuration category.
		/// </summary>
		/// <param name="eventArgs">Event argument object containing the configuration 
		/// category to read the data from.</param>
		/// <returns><c>true</c> if successfull, <c>false</c> otherwise.</returns>
		public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			// Are the arguments valid?
			if (configCategory == null)
				return false;

			// Type entries are stored under keys of the form "ObjectTransferList" + separator +
			// index, starting at 0. Reading stops at the first index that is missing, so the
			// indices must have no gaps.
			int i = 0;
			CyConfigOption objectTransferListOption = configCategory.Options
				[string.Format("ObjectTransferList{0}{1}", CyConfig.DefaultTypeSubTypeSeparator, i)];
			// The current list is cleared only when entry 0 exists. With no stored entries, the
			// list built from the transfer type stays as it is.
			if (objectTransferListOption != null && objectTransferListOption.Value != null)
			{
				this.objectTransferList.Clear();
				while (objectTransferListOption != null && objectTransferListOption.Value != null)
				{
					// A type name that cannot be resolved is skipped, but the index still
					// advances, so later entries are still read.
					Type type = Type.GetType((string)objectTransferListOption.Value);
					if (type != null)
					{
						this.objectTransferList.Add(type);
					}
					++i;
					objectTransferListOption = configCategory.Options
						[string.Format("ObjectTransferList{0}{1}", CyConfig.DefaultTypeSubTypeSeparator, i)];
				}
			}
			
			// A missing option falls back to All and true, the same as the field initializers. The
			// foil GUID selection is never stored as a default.
			CyConfigOption option = configCategory.Options["ObjectTransfer"];
			if (option != null && option.Value != null)
			{
				// The stored value is cast back to the enum and bool types that WriteDefaults
				// stored.
				this.objectTransfer = (ObjectTransferType)option.Value;
			}
			else
			{
				this.objectTransfer = ObjectTransferType.All;
			}

			option = configCategory.Options["FoilTransferAll"];
			if (option != null && option.Value != null)
			{
				this.foilTransferAll = (bool)option.Value;
			}
			else
			{
				this.foilTransferAll = true;
			}

			return true;
		}

		/// <summary>
		/// Writes the values of the object to a configureation category.
		/// </summary>
		/// <param name="eventArgs">Event argument object containing the configuration 
		/// category to write the data to.</param>
		/// <returns><c>true</c> if successfull, <c>false</c> otherwise.</returns>
		public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			// Are the arguments valid?
			if (configCategory == null)
				return false;

			CyConfigOption option = null;

			// The whole category is cleared first. Otherwise entries left over from an earlier,
			// longer type list would be read back as extra types.
			configCategory.Options.Clear();
			int i = 0;
			foreach (Type type in this.objectTransferList)
			{
				// The true argument makes the option be created if it does not exist yet.
				option = configCategory.Options[string.Format("ObjectTransferList{0}{1}", CyConfig.DefaultTypeSubTypeSeparator, i), true];
				if (option != null)
				{
					option.Value = Util.GetSmartTypeDescription(type);
					// The index advances only when an option was actually written, so the keys
					// stay contiguous as ReadDefaults requires.
					++i;
				}
			}

			option = configCategory.Options["ObjectTransfer", true];
			if (option != null)
			{
				option.Value = this.objectTransfer;
			}

			option = configCategory.Options["FoilTransferAll", true];
			if (option != null)
			{
				option.Value = this.foilTransferAll;
			}

			// The result reports whether the configuration was persisted, not only whether the
			// options were set.
			return configCategory.Configuration.PersistChanges();
		}

		#endregion

		#region Clone method
		/// <summary>
		/// Makes a copy of the object.
		/// </summary>
		/// <returns>An object which is a copy of the object.</returns>
		public override object Clone()
		{
			// Goes through the copy constructor, so the clone gets its own lists and
			// StoryProperties but shares the source story reference.
			return new StoryTransferProperties(this);
		}
		#endregion Clone method
		
		#endregion methods
	}
}
