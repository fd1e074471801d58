/*
 * A WinForms user control that lets the user browse a file library, a producer database or an
 * address list, one view at a time. The file view is listView, rooted at ROOT joined with a
 * subfolder for the current CatalogCategoryType. The database view pairs a tree with a thumbnail
 * list, and the address view is _addressInfo. Toolbar clicks go through onTBInitializeToolClick,
 * which changes currentCategory or activeCategory and always ends by calling onCatalogInvalidate
 * to bring tool visibility and check states back in line. Between BeginInit and EndInit the
 * property setters skip that refresh, and EndInit applies visibility and refreshes once.
 * Double-clicks and drags raise FileExecuted or DragStart and open info dialogs chosen by file
 * type.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;

using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Controls.CatalogTreeView;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

using Brivelin.CyCore;
using Brivelin.CyCore.Graphics3D;

using Brivelin.CyCatalog.ProducerCatalog;
using Brivelin.CyCatalog.Addresses;

namespace Brivelin.CyCatalog
{
	/// <summary>
	/// Catalog is the control for the library database control.
	/// </summary>
	[DesignerAttribute(typeof(Design.CatalogDesigner))]
	[ToolboxItem(true)]
	public class Catalog : UserControl, ISupportInitialize
	{
		#region Events
		/// <summary>
		/// The Event occurs when the user invoked a double click on a file.
		/// </summary>
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Occurs when a file is double-clicked.")]
		public event FileEventHandler FileExecuted;
		//
		/// <summary>
		/// The Event occurs when a file has been dragged.
		/// </summary>
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Occurs when a file is dragged.")]
		public event FileEventHandler DragStart;
		//
		/// <summary>
		/// The Event occurs when the visibility of the producer database was changed.
		/// </summary>
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Occurs when the producer database visibility changes.")]
		public event CatalogVisibilityEventHandler DatabaseVisibleChange;
		//
		#endregion

		#region Dataelements eines Katalog-Controls
		//
		private IContainer components;
		//
		private readonly ContextMenu objectContextMenu = new ContextMenu();
		/// <summary>
		/// The three menus are created with the control and never replaced. onSetContextMenu
		/// assigns one of them to this.ContextMenu by category, and each Popup handler rebuilds its
		/// items from the current selection.
		/// </summary>
		private readonly ContextMenu textureContextMenu = new ContextMenu();
		private readonly ContextMenu materialContextMenu = new ContextMenu();
		//
		//
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsManager myToolbarsManager;
		/// <summary>
		/// These dock areas are bound to myToolbarsManager in InitializeComponent, so the manager
		/// can place its toolbars along each edge of the control.
		/// </summary>
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockAreaTop;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockAreaBottom;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockAreaLeft;
		private Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea _dockAreaRight;
		//
		private Brivelin.CyGUI.Controls.CatalogListView listView;
		//
		private String ROOT;
		/// <summary>
		/// This file name is combined with the folder of an unpacked info archive and started by
		/// onEditItemPath.
		/// </summary>
		private String _viewerFile = "index.html";
		/// <summary>
		/// This is the extra "ProductIndex" entry for the search-type combo. A null Tag marks it as
		/// not yet added to the combo's value list.
		/// </summary>
		private Infragistics.Win.ValueListItem searchTypeProductItem = new Infragistics.Win.ValueListItem();

		/// <summary>
		/// Holds one relative folder per CatalogCategoryType, indexed by the enum's integer value.
		/// The constructor fills only slots 0, 1, 2, 6 and 8, so the other slots stay null.
		/// </summary>
		private readonly String[] subDirectories;
		/// <summary>
		/// Holds the absolute folder last shown for each category, written by
		/// onListView_CatalogPathChanged. A null or empty entry makes UpdateListView start at that
		/// category's root folder.
		/// </summary>
		private readonly String[] subDirectoriesLastAccessed;
		/// <summary>
		/// Selects the subfolder slot, the file filter (GetFilterList), the context menu and
		/// whether product search is allowed.
		/// </summary>
		private CatalogCategoryType currentCategory;
		/// <summary>
		/// Saved when the database view opens and restored when the user returns to the Catalog
		/// view.
		/// </summary>
		private CatalogCategoryType lastCategory;
		/// <summary>
		/// Decides which of the three panels is visible and which toolbar tools apply.
		/// </summary>
		private ActiveCategory activeCategory;
		/// <summary>
		/// When true, drags start a DoDragDrop from the source list. When false, DragStart is
		/// raised instead; the control's own DoDragDrop follows in both cases.
		/// </summary>
		private bool _internalDragDrop;
		//
		private CatalogToolbarFlags catalogToolbarFlags;
		/// <summary>
		/// Bit flags tested in onListView_ItemAction. A set flag makes a double-click on a file of
		/// that type do nothing.
		/// </summary>
		private SuppressedDialogFlags suppressedDialogFlags;
		//
		/// <summary>
		/// Maps folder paths to the file type category whose loadable file types are shown there.
		/// </summary>
		public static Dictionary<string, IFileTypeCategory> FileTypeCategoryFolders = new Dictionary<string, IFileTypeCategory>();
		//
		#endregion

		#region Producer-Catalog Dataelements
		//
		private Brivelin.CyGUI.Controls.CatalogTreeView.CatalogTreeView _catalogTreeViewDataBase;
		/// <summary>
		/// Created on first use from GlobalConfig.DatabasePath by the filter and preview handlers.
		/// </summary>
		private AccessProvider _producerDataElementsDataBase;
		/// <summary>
		/// Created on first use by getDatabaseSqlToolbox and then reused.
		/// </summary>
		private DatabaseDataElements _knowledgeDataBase;
		//
		private ProducerCatalogFilterProduct _databaseFilter;
		/// <summary>
		/// Keeps the last product filter so that picking "ProductIndex" in the combo can run that
		/// search again.
		/// </summary>
		private ProducerCatalogFilterProduct _databaseCatalogFilterResetter;
		//
		#region Subcatalog-Components
		//
		private Splitter _splitterDataBase;
		/// <summary>
		/// Mirrors the children of the tree node last opened. Each item's Tag is the TreeNode, and
		/// that node's Tag is the CatalogTreeNode, which is the chain the selection helpers follow.
		/// </summary>
		private ListView _listViewDataBase;
		#endregion

		/// <summary>
		/// The leading images are fixed icons addressed through ProducerCatImageIndex. Product
		/// previews are appended after them and trimmed again by updateLargeIconsFromTreeNodes.
		/// </summary>
		private ImageList imageList16;
		private ImageList imageList24;
		//
		// der ComboBox-Tool im Werkzeug-Menu
		private readonly Infragistics.Win.UltraWinToolbars.ComboBoxTool _productSearchTypeToolItem;
		//
		#endregion

		#region Adress-Catalog dataelements

		private Brivelin.CyCatalog.Addresses.AdressDataInfoControl _addressInfo;
		/// <summary>
		/// Set by BeginInit and cleared by EndInit. While it is true, the ActiveCategory,
		/// ToolbarFlags and SuppressedDialogs setters skip onCatalogInvalidate.
		/// </summary>
		private bool suppressUpdate;

		/// <summary>
		/// Width of Parent.Parent saved when leaving the Catalog view and restored on return.
		/// </summary>
		private int catalogLastWidth;

		/// <summary>
		/// Width of the address panel, seeded from its designer width and saved each time the
		/// address view is left.
		/// </summary>
		private int _addressCatalogWidth;

		/// <summary>
		/// Index 0 is the database tree width and index 1 is the list width. Both are saved when
		/// leaving the database view and reapplied when it opens.
		/// </summary>
		private int[] _databaseTreeWidthAndListWidth = new int[2];

		/// <summary>
		/// onTBInitializeToolClick returns at once while this is true. Any ToolClick raised while
		/// onCatalogInvalidate changes tool states is therefore not handled as a user action.
		/// </summary>
		private bool _suppressToolbarUpdate;
		/// <summary>
		/// The filter from the last address search. A newly created AddressSearchForm is given it.
		/// </summary>
		private AddressDataFilter _addressDataFilter;
		#endregion


		#region Catalog (ctor und so)
		/// <summary>
		/// Constructs a new Catalog.
		/// </summary>
		public Catalog()
		{
			//
			// Fuer die Unterstuetzung des Designers benoetigt.
			// 
			InitializeComponent();
			//
			_databaseTreeWidthAndListWidth[0] = 200;
			// These default widths apply the first time the database view opens: the parent
			// becomes 200 + 200 + 31 = 431 wide.
			_databaseTreeWidthAndListWidth[1] = 200;
			// Taken from the designer layout so that leaving the address view before it was ever
			// shown still has a width to restore.
			_addressCatalogWidth = _addressInfo.Width;
			currentCategory = CatalogCategoryType.Objects;

			// The menus are initialized at declaration, so these checks pass. Each menu's items
			// are only built when it pops up.
			if (this.objectContextMenu != null)
			{
				this.objectContextMenu.Popup += new EventHandler(cmPopup);
			}

			if (this.textureContextMenu != null)
			{
				this.textureContextMenu.Popup += new EventHandler(cmPopupTexture);
			}

			if (this.materialContextMenu != null)
			{
				this.materialContextMenu.Popup += new EventHandler(cmPopupMaterial);
			}
			//
			// EnumArr ist vom Typ System.Array
			Array EnumArr = Enum.GetValues(typeof(CatalogCategoryType));
			// Both arrays get one slot per CatalogCategoryType member. Later indexing by
			// (int)category therefore needs every enum value to be below the member count.
			subDirectories = new String[EnumArr.Length];
			subDirectoriesLastAccessed = new String[EnumArr.Length];
			//
			ROOT = "C:\\";
			// The slot numbers line up with the categories tested in the matching property
			// setters, for example slot 6 with Graphics2D and slot 8 with AECElements.
			subDirectories[0] = "Objects";
			subDirectories[1] = "Textures";
			subDirectories[2] = "Materials";
			subDirectories[6] = "Graphics2D";
			subDirectories[8] = "AEC";
			//

			//
			activeCategory = ActiveCategory.Catalog;
			currentCategory = CatalogCategoryType.Objects;
			_internalDragDrop = false;
			//
			_listViewDataBase.SmallImageList = imageList16;
			_listViewDataBase.LargeImageList = imageList24;
			//

			//
			_productSearchTypeToolItem = this.myToolbarsManager.Tools["ProductSearchType"] as Infragistics.Win.UltraWinToolbars.ComboBoxTool;

			_addressDataFilter = new AddressDataFilter();
			// With the defaults this opens C:\Objects. If that folder is missing, UpdateListView
			// returns without touching the list.
			UpdateListView();


		}

		#endregion
		#region Aufräumen von Ressourcen

		/// <summary>
		/// Cleans up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Only the designer container is disposed here. The child controls and menus are not
			// released explicitly by this method.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion

		#region Properties
		
		/// <summary>
		/// Gets or sets the base library path of the catalog control. 
		/// </summary>
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Base library path of this control.")]
		[DefaultValueAttribute(@"C:\")]
		public String RootDirectory
		{
			get
			{
				return ROOT;
			}
			set
			{
				// A null or nonexistent folder is ignored silently, and the previous root stays in
				// effect.
				if ((value == null) || (!Directory.Exists(value)))
				{
					return;
				}
				
				ROOT = value;

				// Every remembered folder lies under the old root, so all of them are cleared
				// before the list is refreshed.
				cleanSubDirectories();
				UpdateListView();
			}
		}
		//
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Relative library path for objects.")]
		[DefaultValueAttribute("Objects")]
		public String ObjectsDirectory
		{
			get
			{
				return subDirectories[0];
			}
			set
			{
				if (value == null)
				{
					return;
				}

				// Clearing the remembered folder makes the next UpdateListView open the new folder
				// itself rather than a path under the old one. The list is refreshed only when
				// Objects is showing.
				subDirectories[0] = value;
				subDirectoriesLastAccessed[0] = String.Empty;

				if (currentCategory == CatalogCategoryType.Objects)
				{
					UpdateListView();
				}
			}
		}
		//
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Relative library path for textures.")]
		[DefaultValueAttribute("Textures")]
		public String TexturesDirectory
		{
			get
			{
				return subDirectories[1];
			}
			set
			{
				if (value == null)
				{
					return;
				}

				// Same pattern as ObjectsDirectory, for slot 1.
				subDirectories[1] = value;
				subDirectoriesLastAccessed[1] = String.Empty;

				if (currentCategory == CatalogCategoryType.Textures)
				{
					UpdateListView();
				}
			}
		}
		//
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Relative library path for materials.")]
		[DefaultValueAttribute("Materials")]
		public String MaterialsDirectory
		{
			get
			{
				return subDirectories[2];
			}
			set
			{
				if (value == null)
				{
					return;
				}

				// Same pattern, for slot 2.
				subDirectories[2] = value;
				subDirectoriesLastAccessed[2] = String.Empty;

				if (currentCategory == CatalogCategoryType.Materials)
				{
					UpdateListView();
				}
			}
		}
		//
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Relative library path for 2D graphics.")]
		[DefaultValueAttribute("Graphics2D")]
		public String Graphics2DDirectory
		{
			get
			{
				return subDirectories[6];
			}
			set
			{
				if (value == null)
				{
					return;
				}

				// Same pattern, for slot 6, which the refresh check ties to Graphics2D.
				subDirectories[6] = value;
				subDirectoriesLastAccessed[6] = String.Empty;

				if (currentCategory == CatalogCategoryType.Graphics2D)
				{
					UpdateListView();
				}
			}
		}
		//
		/// <summary>
		/// Gets or sets the relative library path of the AEC elements of the catalog control. 
		/// </summary>
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Relative library path for AEC elements.")]
		[DefaultValueAttribute("AEC")]
		public String AECDirectory
		{
			get
			{
				return subDirectories[8];
			}
			set
			{
				if (value == null)
				{
					return;
				}

				// Same pattern, for slot 8, which the refresh check ties to AECElements.
				subDirectories[8] = value;
				subDirectoriesLastAccessed[8] = String.Empty;

				if (currentCategory == CatalogCategoryType.AECElements)
				{
					UpdateListView();
				}
			}
		}
		//
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Indicating whether the producer database is currently visible or not.")]
		[DefaultValueAttribute(ActiveCategory.Catalog)]
		public ActiveCategory ActiveCategory
		{
			get
			{
				return activeCategory;
			}
			set
			{
				// The field is assigned directly and onChangeActiveCategory is bypassed. Panel
				// widths are not saved or restored, and visibility only changes when EndInit calls
				// applyActiveCategoryVisibility.
				activeCategory = value;

				//
				if (!suppressUpdate)
				{
					onCatalogInvalidate();
				}
				//
			}
		}
		//
		/// <summary>
		/// Gets or sets a value indicating whether you can drag and drop the browsed assemblys into the map.
		/// </summary>
		public bool InternalDragDrop
		{
			get
			{
				return _internalDragDrop;
			}
			set
			{
				_internalDragDrop = value;
			}
		}
		//
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Indicating which toolbar items should not be visible.")]
		[DefaultValueAttribute(CatalogToolbarFlags.None)]
		public CatalogToolbarFlags ToolbarFlags
		{
			get
			{
				return catalogToolbarFlags;
			}
			set
			{
				//
				if (catalogToolbarFlags == value)
				{
					return;
				}
				//
				catalogToolbarFlags = value;

				//
				if (!suppressUpdate)
				{
					onCatalogInvalidate();
				}
				//
			}
			//
		}
		//
		[CategoryAttribute("Catalog")]
		[DescriptionAttribute("Indicating which item dialog should not be visible.")]
		[DefaultValueAttribute(SuppressedDialogFlags.None)]
		public SuppressedDialogFlags SuppressedDialogs
		{
			get
			{
				return suppressedDialogFlags;
			}
			set
			{
				//
				if (suppressedDialogFlags == value)
				{
					return;
				}
				//
				suppressedDialogFlags = value;

				//
				if (!suppressUpdate)
				{
					onCatalogInvalidate();
				}
				//
			}
			//
		}
		#endregion

		#region Un-/Suppression of update methods during initialization
		/// <summary>
		/// Suppresses Invalidation, etc.
		/// </summary>
		public void BeginInit()
		{
			//
			suppressUpdate = true;
		}

		//
		/// <summary>
		/// Ends suppression of Invalidation, etc.
		/// </summary>
		public void EndInit()
		{
			// The flag is cleared first, then visibility is applied, then the toolbar is
			// refreshed. Both the panels and the tools then reflect whatever ActiveCategory and
			// flags were set during initialization.
			suppressUpdate = false;
			applyActiveCategoryVisibility();
			onCatalogInvalidate();
		}
		#endregion

		#region General
		/// <summary>
		/// Updates the list of the catalog.
		/// 
		/// </summary>
		protected void UpdateListView()
		{
			// Prefers the folder last visited in the current category. For example, with ROOT
			// "C:\\" and nothing visited in Objects, both values end up as C:\Objects.
			String lastSubDir = subDirectoriesLastAccessed[(int)currentCategory];
			String path = System.IO.Path.Combine(ROOT, subDirectories[(int)currentCategory]);

			if(( lastSubDir == null ) || (lastSubDir == String.Empty) )
			{
				lastSubDir = path;
			}

			// When the target folder is missing, nothing changes: the list keeps its old root and
			// the Up button keeps its state.
			if( !Directory.Exists(lastSubDir) )
				return;

			// RootPath is assigned while AutoUpdate is off. CurrentPath is assigned after
			// AutoUpdate is back on, and it may be the root itself or a folder below it.
			listView.AutoUpdate = false;

			listView.RootPath = path;
			listView.AutoUpdate = true;
			listView.CurrentPath = lastSubDir;

			// Check if we are on the "first level"
			if(listView.IsRoot)
			{
				// Up is enabled only while the list reports it is below its root.
				this.myToolbarsManager.Tools["Up"].SharedProps.Enabled = false;
			}
			else
			{
				this.myToolbarsManager.Tools["Up"].SharedProps.Enabled = true;
			}

			// Keeps the context menu in step with the category just shown.
			this.onSetContextMenu();
		}
		#endregion
		#region UI-Events
		/// <summary>
		/// Handles every toolbar click by tool key. Category buttons switch folders, search buttons
		/// open search forms, view buttons switch panels, and address buttons reload or sort.
		/// onCatalogInvalidate always runs at the end, even for keys that change nothing.
		/// </summary>
		private void onTBInitializeToolClick(object inSender, Infragistics.Win.UltraWinToolbars.ToolClickEventArgs inArguments)
		{
			if (_suppressToolbarUpdate)
			{
				return;
			}

			//
			String productOptionKeyString = inArguments.Tool.Key;
			//
			switch (productOptionKeyString)
			{
				//
				// Kladse der UI
				//
				case "Up":
					// Moves the list up one folder. onListView_CatalogPathChanged then records the
					// new folder and updates Up.
					listView.InvokeDirUp();
					break;
				//
				// fokusiert das AEC-Verzeichnis
				// 
				case "fiberAEC":
					// Each category button sets currentCategory first, so UpdateListView picks
					// that category's subfolder and remembered folder.
					currentCategory = CatalogCategoryType.AECElements;
					UpdateListView();
					//
					if (SystemConfig.IsDwmCompositionEnabled) this.Refresh();

					break;
				//
				// fokusiert das Objects-Verzeichnis
				//
				case "Objects":
					currentCategory = CatalogCategoryType.Objects;
					UpdateListView();
					//
					if (SystemConfig.IsDwmCompositionEnabled) this.Refresh();

					break;
				//
				// fokusiert das Textures-Verzeichnis
				// 
				case "Textures":
					currentCategory = CatalogCategoryType.Textures;
					UpdateListView();
					//
					if (SystemConfig.IsDwmCompositionEnabled) this.Refresh();

					break;
				//
				// fokusiert das Materials-Verzeichnis
				// 
				case "Materials":
					currentCategory = CatalogCategoryType.Materials;
					UpdateListView();
					//
					if (SystemConfig.IsDwmCompositionEnabled) this.Refresh();

					break;
				//
				// fokusiert das Graphics2D-Verzeichnis
				// 
				case "Graphics2D":
					currentCategory = CatalogCategoryType.Graphics2D;
					UpdateListView();
					//
					if (SystemConfig.IsDwmCompositionEnabled) this.Refresh();

					break;
				//
				// Herstellersuche in der Datenbank
				//
				case "SearchDatabase":
					// Opens the producer search form, or focuses it if it is already open.
					SearchDatabase();
					break;
				//
				// Produktsuche in der Datenbank
				//
				case "SearchProductInDatabase":
					SearchProductInDatabase();
					break;
				//
				// Abfrage ob es sich um ein "Wechselbild kram handelt
				//
				case "fiberProductView":
					// The state button's Checked value switches both lists together, small icons
					// when checked and large icons otherwise.
					if (((Infragistics.Win.UltraWinToolbars.StateButtonTool)(this.myToolbarsManager.Tools["fiberProductView"])).Checked)
					{
						listView.CatalogView = CatalogViewType.SmallItems;
						_listViewDataBase.View = View.SmallIcon;
					}
					else
					{
						listView.CatalogView = CatalogViewType.LargeItems;
						_listViewDataBase.View = View.LargeIcon;
					}
					//
					if (SystemConfig.IsDwmCompositionEnabled) this.Refresh();

					break;
				//
				// Aufruf des SearchProduct
				// 
				case "SearchProducts":
					SearchProducts();
					break;
				//
				// Fokus auf den Produktkatalog setzen
				//
				case "ProducerCatalog":
					// The tree is only reset when switching in. The view opens with an empty
					// Producer filter listing every producer, while a repeat click only re-raises
					// DatabaseVisibleChange.
					if (activeCategory != ActiveCategory.DataBase)
					{
						onChangeActiveCategory(ActiveCategory.DataBase);
						// onChangeActiveCategory does not touch currentCategory, so this saves the
						// file-view category that was in use before the switch.
						lastCategory = currentCategory;
						//
						_databaseFilter
							= new ProducerCatalogFilterProduct(
							"" // blank for reset
							, "" // blank fo reset
							, CatalogFilterEnum.Producer
							, false // ignores case when searching
							);
						//
						if (_databaseCatalogFilterResetter == null)
						{
							// An existing resetter is kept, so a previous product-search filter
							// survives reopening the database view.
							_databaseCatalogFilterResetter = _databaseFilter;
						}
						//

						onInvokeFilter(true, false, false);
						//
					}

					//
					if (DatabaseVisibleChange != null)
					{
						// The argument is true when the database view ended up active.
						DatabaseVisibleChange(this, new CatalogVisibilityEventArgs(activeCategory == ActiveCategory.DataBase));
					}
					//
					if (SystemConfig.IsDwmCompositionEnabled) this.Parent.Parent.Refresh();

					break;
				//
				// Umschaltung zum Adresscatalog
				//
				case "ArchitectCatalog":
					// Switches panels only. The address list is filled by UpdateAdresses or a
					// search.
					onChangeActiveCategory(ActiveCategory.Addresses);

					break;
				//
				// Fokus auf den Hauptkatalog setzen
				//
				case "Catalog":
					if (activeCategory != ActiveCategory.Catalog)
					{
						onChangeActiveCategory(ActiveCategory.Catalog);

						// Restores the category from before the database view, because
						// listView_SelectedIndexChanged may have changed currentCategory to match
						// a selected product.
						currentCategory = lastCategory;
						onSetContextMenu();
					}

					break;
				//
				// Suche im Adresscatalog
				//
				case "SearchAdresses":
					SearchAddresses();

					break;
				//
				// Aktualisert die Anzeige im Adresscatalog
				//
				case "UpdateAdresses":
					// Reloads every address without a filter, then disables the button until the
					// next filtered search enables it again.
					AddressDataHandler myAddressDataHandler = new AddressDataHandler();
					List<AddressData> allAddressDatasList = myAddressDataHandler.ReadAddressData();
					//
					_addressInfo.FillList(allAddressDatasList);
					//
					myToolbarsManager.Tools["UpdateAdresses"].SharedProps.Enabled = false;
					break;
				//
				// Sortiert die Anzeige im Adresscatalog
				//
				case "SortAdresses":
					// Sorts the entries already shown in the address panel; nothing is reloaded.
					_addressInfo.Sort();
					break;
			}

			//
			onCatalogInvalidate();
			//
		}


		//
		private void onTBInitializeToolValueChanged(object inSender, Infragistics.Win.UltraWinToolbars.ToolEventArgs inArguments)
		{
			// Only the search-type combo is handled here. Its selection is turned into a filter
			// reset followed by a tree reload.
			String toolKey = inArguments.Tool.Key;

			//
			if (toolKey == "ProductSearchType")
			{
				// The mode comes from the selected item's Tag, not its text. The designer tags are
				// "Producer", "Categorie" and "Type", and "ProductIndex" is added later by the
				// search handlers.
				toolKey = ((Infragistics.Win.ValueListItem)(_productSearchTypeToolItem.SelectedItem)).Tag.ToString();
				//
				if (toolKey == "Producer")
				{
					((Control)_catalogTreeViewDataBase).Focus();
					// Producer mode uses a fresh empty Producer filter and reloads all producers
					// (first flag).
					_databaseFilter = new ProducerCatalogFilterProduct("", "", CatalogFilterEnum.Producer, false); // blank for reset
					//
					this.onInvokeFilter(true, false, false);
				}
				else if (toolKey == "Categorie")
				{
					((Control)_catalogTreeViewDataBase).Focus();
					// Categorie mode reloads through the third flag, which lists
					// GetArchitectsFromDatabase results as category nodes.
					_databaseFilter = new ProducerCatalogFilterProduct("", "", CatalogFilterEnum.Category, false); // blank for reset
					//
					this.onInvokeFilter(false, false, true);
				}
				else if (toolKey == "Type")
				{
					((Control)_catalogTreeViewDataBase).Focus();
					// Type mode reloads through the second flag, which lists
					// GetProductsFromDatabase results as category nodes.
					_databaseFilter = new ProducerCatalogFilterProduct("", "", CatalogFilterEnum.Category, false); // blank for reset
					//
					//
					onInvokeFilter(false, true, false);
				}
				else if (toolKey == "ProductIndex")
				{
					((Control)_catalogTreeViewDataBase).Focus();
					// Runs the stored product filter again through the same handler the product
					// search form uses.
					ProducerCatalogSearchEventArgs myProductCatalogSearchEventArgs
					= new ProducerCatalogSearchEventArgs(_databaseCatalogFilterResetter);

					catalogSearch_ProductSearchClicked(this, myProductCatalogSearchEventArgs);
				}
			}
			//
		}
		/// <summary>
		/// Handles a double-click on a file in the file list. Folders and suppressed types are
		/// ignored; otherwise FileExecuted is raised and the matching info dialog is opened.
		/// </summary>
		private void onListView_ItemAction(object inSender, CatalogItemEventArgs inArguments)
		{

			// call each action occurs from IO-library
			if (inArguments.Item.IsDir) return;

			// Each flag stops only its own file type. With Material set, a double-clicked material
			// raises nothing, while objects still open.
			if ((suppressedDialogFlags & SuppressedDialogFlags.Material) == SuppressedDialogFlags.Material)
			{
				if (IOManager.GetTypeOfFile(inArguments.Item.FileName) == CyFileType.Material)
				{
					return;
				}
			}
			//
			if ((suppressedDialogFlags & SuppressedDialogFlags.Object) == SuppressedDialogFlags.Object)
			{
				if (IOManager.GetTypeOfFile(inArguments.Item.FileName) == CyFileType.Object)
				{
					return;
				}
			}
			//
			if ((suppressedDialogFlags & SuppressedDialogFlags.Textures) == SuppressedDialogFlags.Textures)
			{
				if (IOManager.GetTypeOfFile(inArguments.Item.FileName) == CyFileType.Texture)
				{
					return;
				}
			}
			//
			if (FileExecuted != null)
			{
				// Hosts are notified before the dialog opens, whatever the file type.
				FileExecuted(this, new CatalogFileEventArgs(inArguments.Item.FileName));
			}
			onItemDoubeClick(inArguments.Item.FileName, inArguments.Item.Text);
			//
		}
		#endregion

		#region Catalog-Events
		/// <summary>
		/// Sets the file filter of the list before the current path changes.
		/// </summary>
		private void onListView_CatalogPathChanging(object inSender, CatalogPathEventArgs inArguments)
		{
			// Each time the folder changes, the filter is taken from the current category. A
			// registered folder in FileTypeCategoryFolders can override it.
			if (string.IsNullOrEmpty(inArguments.Folder.Path))
				return;
			//		
			listView.AutoUpdate = false;
			// This is the category default. Any registered folder that is a case-insensitive
			// prefix of the new path replaces it, and the first match in dictionary order wins.
			// For example, a key "D:\\Lib" also matches "D:\\Library\\x".
			listView.FilterList = (IFileTypeDescriptionList)GetFilterList();
			//
			//
			foreach (KeyValuePair<string, IFileTypeCategory> aPair in FileTypeCategoryFolders)
			{
				//
				if (inArguments.Folder.Path.StartsWith(aPair.Key, StringComparison.CurrentCultureIgnoreCase))
				{
					// Only the first matching entry is used.
					listView.FilterList = (IFileTypeDescriptionList)aPair.Value.IORegister.LoadableFileTypes;
					break;
				}
				//
			}
			//
			listView.AutoUpdate = true;
		}

		/// <summary>
		/// Records the new folder and updates Up after the list has moved.
		/// </summary>
		private void onListView_CatalogPathChanged(object inSender, CatalogPathEventArgs inArguments)
		{
			if (inArguments.Folder.Path == null || inArguments.Folder.Path.Length == 0)
				return;

			// Remembering the folder per category lets UpdateListView come back to it when the
			// category is picked again.
			subDirectoriesLastAccessed[(int)currentCategory] = inArguments.Folder.Path;

			if (listView.IsRoot)
			{
				this.myToolbarsManager.Tools["Up"].SharedProps.Enabled = false;
			}
			else
			{
				this.myToolbarsManager.Tools["Up"].SharedProps.Enabled = true;
			}
			if (SystemConfig.IsDwmCompositionEnabled) this.Refresh();
		}

		/// <summary>
		/// Starts a drag from the file list with the file path as data. Folders are not draggable.
		/// </summary>
		private void onListView_SearchDialogIconDragged(object inSender, ItemDragEventArgs inArguments)
		{
			String recipientPath = ((CatalogListViewItem)(inArguments.Item)).FileName;
			//

			if (((CatalogListViewItem)(inArguments.Item)).IsDir)
				return;

			// Object aufloesen
			//
			if (_internalDragDrop)
			{
				//
				// internal D&D
				//
				DragDropEffects outDropEffects = listView.DoDragDrop(recipientPath, DragDropEffects.All);
			}
			else
			{
				//
				// exported D&D
				//
				if (DragStart != null)
				{
					// The host receives the path and handles the drag itself.
					DragStart(this, new CatalogFileEventArgs(recipientPath));
				}

			}
			//
			DragDropEffects outDropEffectsOuter = this.DoDragDrop(recipientPath, DragDropEffects.All);
		}

		//
		private void onEditItemInfo(Object inSender, EventArgs inArguments)
		{
			// An empty string means nothing editable is selected: no item, a folder, or a database
			// entry that is not a product.
			String _currentSelectedItemPath_Editable = CreateAssemblyDrawingPathFromSelections();
			//
			if (_currentSelectedItemPath_Editable.Length == 0) return;

			// Modal edit dialog for the selected file's data; its result is not used.
			ChunkEditDialog auxEditForm = new ChunkEditDialog(_currentSelectedItemPath_Editable);
			// the line below appropiate edit dialog
			System.Windows.Forms.DialogResult fiberDialogResult = auxEditForm.ShowDialog(this);
		}
		/// <summary>
		/// Same as onEditItemInfo, but opens the snap editor.
		/// </summary>
		private void onEditItemInfoSnaps(Object inSender, EventArgs inArguments)
		{
			String _currentSelectedItemPath_Editable = CreateAssemblyDrawingPathFromSelections();
			//
			if (_currentSelectedItemPath_Editable.Length == 0) return;

			SnapEditDialog auxEditForm = new SnapEditDialog(_currentSelectedItemPath_Editable);
			// the line below appropiate edit dialog
			System.Windows.Forms.DialogResult fiberDialogResult = auxEditForm.ShowDialog(this);
		}

		/// <summary>
		/// The Preview menu entry behaves like a double-click on the selected item.
		/// </summary>
		private void onItemPreview(Object inSender, EventArgs inArguments)
		{
			this.onPreviewSelectedItem();
		}

		/// <summary>
		/// Reads the selected image's data from the visible list, shows its dimensions, and on OK
		/// assigns that image data back to the list for that path.
		/// </summary>
		private void onCreateImage(Object inSender, EventArgs inEvent)
		{
			// Filled from whichever list is showing: the file item's FileName, or the
			// AssemblyDrawingPath of the product behind the database item.
			String _path = null;
			//
			// access selected item
			//
			if (activeCategory == ActiveCategory.Catalog && listView.Visible)
			{
				if (listView.SelectedItems.Count == 0) return;
				//
				CatalogListViewItem selectedItem = (CatalogListViewItem)(listView.SelectedItems[0]);
				if (selectedItem.IsDir) return;
				//
				_path = selectedItem.FileName;
			}
			else if (activeCategory == ActiveCategory.DataBase && _listViewDataBase.Visible)
			{
				if (_listViewDataBase.SelectedItems.Count == 0) return;
				//
				TreeNode selectedTreeNode = _listViewDataBase.SelectedItems[0].Tag as TreeNode;
				if (selectedTreeNode != null)
				{
					CatalogTreeNodeProduct selectedProduct = selectedTreeNode.Tag as CatalogTreeNodeProduct;
					if ((CatalogTreeNode)selectedProduct != null)
					{
						_path = selectedProduct.AssemblyDrawingPath;
					}
				}
			}
			//
			if (string.IsNullOrEmpty(_path)) return;
			// Stops when no path was found or the file no longer exists on disk.
			if (!File.Exists(_path)) return;
			//
			// access ImageData
			//
			ImageData _mySourceImage = null;
			if (activeCategory == ActiveCategory.Catalog && listView.Visible)
			{
				// The file view reads through listView.GetCurrentImageData, while the database
				// view reads the file with ImageData.ReadImageData.
				_mySourceImage = listView.GetCurrentImageData(listView, _path);
			}
			else if (activeCategory == ActiveCategory.DataBase)
			{
				if (_listViewDataBase.Visible)
				{
					_mySourceImage = ImageData.ReadImageData(_path, true);
				}
			}

			//
			if (_mySourceImage == null)
			{
				return;
			}

			// Nothing is assigned unless the user confirms with OK.
			if (MessageBox.Show(
			(String.Format(ResourceHelper.GetString("image dimension: {0} x {1}"), _mySourceImage.Width, _mySourceImage.Height))
			, ResourceHelper.GetString("Captcha")
			, MessageBoxButtons.OKCancel
			, MessageBoxIcon.Information) == DialogResult.OK)
			{
				//
				if (activeCategory == ActiveCategory.Catalog && listView.Visible)
				{
					listView.OnImageDataAssign(listView, _path, _mySourceImage);
				}
				else if (activeCategory == ActiveCategory.DataBase)
				{
					if (_listViewDataBase.Visible)
					{
						// Even in the database view the assignment goes through listView's method,
						// with _listViewDataBase as the target.
						listView.OnImageDataAssign(_listViewDataBase, _path, _mySourceImage);
					}
				}
			}

		}
		#endregion

		#region Specializations
		//
		private void item12_PreviewEvent(Object inSender, CatalogTreeViewEventArgs inArguments)
		{
			// Handles a double-click on a database tree node, or a thumbnail double-click
			// forwarded by listView_OnDoubleClick, and sends it to the handler for the node's
			// type.
			if (inArguments != null)
			{
				TreeNode selectedNode = inArguments.Node;
				// The node Tag must be a CatalogTreeNode. A direct cast of another type throws,
				// and a null Tag fails on the NodeType read below.
				CatalogTreeNode listTag = (CatalogTreeNode)selectedNode.Tag;
				//
				if (listTag.NodeType == CatalogTreeNodeType.Producer)
				{
					// The producer node is cast to CatalogTreeNodeProducerInfo here, and each
					// handled type returns once its handler has run.
					onItem12_PreviewProducerEvent((CatalogTreeNodeProducerInfo)listTag, selectedNode);
					return;
				}
				//
				if (listTag.NodeType == CatalogTreeNodeType.Category)
				{
					onItem12_PreviewCategoryEvent((CatalogTreeNodeCategory)listTag, selectedNode);
					return;
				}

				if (listTag.NodeType == CatalogTreeNodeType.Product)
				{
					// Products either expand into their sub-products or open a preview.
					onItem12_PreviewProductEvent((CatalogTreeNodeProduct)listTag, selectedNode);
					return;
				}

				if (listTag.NodeType == CatalogTreeNodeType.Information)
				{
					// Information nodes open their unpacked HTML documentation.
					onItem12_PreviewModelEvent((CatalogTreeNodeInfo)listTag, selectedNode);
					return;
				}

				if (listTag.NodeType == CatalogTreeNodeType.Producer)
				{
					onItem12_PreviewArchitectEvent((CatalogTreeNodeProducer)listTag, selectedNode);
				}
			}
		}

		/// <summary>
		/// Only Product nodes can be dragged. The data is the drawing path with every ".vwd"
		/// replaced by ".vwd-aecdb", so "a\\b.vwd" becomes "a\\b.vwd-aecdb".
		/// </summary>
		private void catalogTreeView12_ItemDrag(Object inSender, ItemDragEventArgs inArguments)
		{
			CatalogTreeNode auxCatalogTreeNode
			= (CatalogTreeNode)((TreeNode)inArguments.Item).Tag;
			//
			if (auxCatalogTreeNode.NodeType == CatalogTreeNodeType.Product)
			{
				//
				if (_internalDragDrop)
				{
					DragDropEffects outDropEffects
					= _catalogTreeViewDataBase.DoDragDrop(
					((CatalogTreeNodeProduct)auxCatalogTreeNode).AssemblyDrawingPath.Replace(".vwd",
					".vwd-aecdb"), DragDropEffects.All);
				}
				else
				{
					//
					if (DragStart != null)
					{
						DragStart(this, new CatalogFileEventArgs(((CatalogTreeNodeProduct)auxCatalogTreeNode).AssemblyDrawingPath.Replace(".vwd", ".vwd-aecdb")));
					}
				}
				//
				DragDropEffects outDropEffectsOuter = this.DoDragDrop(
					((CatalogTreeNodeProduct)auxCatalogTreeNode).AssemblyDrawingPath.Replace(".vwd", ".vwd-aecdb"), DragDropEffects.All);

			}
		}

		/// <summary>
		/// Shows the results of a product filter in the tree and records that filter for later
		/// replay. A filter that is not a ProducerCatalogFilterProduct clears the list and does
		/// nothing else.
		/// </summary>
		private void catalogSearch_ProductSearchClicked(object inSender, ProducerCatalogSearchEventArgs inArguments)
		{
			//
			_listViewDataBase.Clear();


			//
			// Zurücksetzen des Framefocus
			//
			((Control)_catalogTreeViewDataBase).Focus();

			//
			// Check ob es sich um ein Product

			_databaseFilter = inArguments.Filter as ProducerCatalogFilterProduct;

			//
			// Check ob Filter Product und Search (not hide)
			//
			if (_databaseFilter != null)
			{
				//
				// angeforderten Produkt-Array abfragen
				// und wiedergabe modellieren
				//
				TreeNode foundRootNode = _producerDataElementsDataBase.FillTreeView(_databaseFilter, false);
				// A null result leaves the tree unchanged. An empty root is replaced by one
				// placeholder child showing "No results found."
				if (foundRootNode != null)
				{
					if (foundRootNode.Nodes.Count > 0)
					{
						_catalogTreeViewDataBase.ShowNodeList(foundRootNode, true);
					}
					else
					{
						// add dummy information
						CatalogTreeNodeInfo infoString = new CatalogTreeNodeInfo();
						infoString.NodeType = CatalogTreeNodeType.Information;
						infoString.PreviewDescription = ResourceHelper.GetString("No results found.");

						//
						foundRootNode = new TreeNode();
						TreeNode nn = foundRootNode.Nodes.Add(infoString.PreviewDescription);
						//
						_catalogTreeViewDataBase.ShowNodeList(foundRootNode, true);
						//
					}
				}

				// finde heraus ob der ComboBox-Tool korrekt bestueckt ist
				if (searchTypeProductItem.Tag == null)
				{
					// The entry is only configured and added while its Tag is still null. Setting
					// the Tag here stops this handler from adding it a second time. The filter is
					// then kept as the replay filter.
					searchTypeProductItem.DataValue = "Products"; searchTypeProductItem.DisplayText = ResourceHelper.GetString("Product Search"); searchTypeProductItem.Tag = "ProductIndex"; // key of method for UI
					//
					// adding value
					//
					int auxPosition = _productSearchTypeToolItem.ValueList.ValueListItems.Add(searchTypeProductItem);
					// Re-sorts so the new entry falls into alphabetical place among the designer
					// items.
					_productSearchTypeToolItem.ValueList.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
					//
				}
				//
				_databaseCatalogFilterResetter = _databaseFilter;
			}
			//
		}

		/// <summary>
		/// Shows producers matching the search form's filter. The filter is passed on with an "as"
		/// cast to ProducerCatalogFilterProducer, so another filter type arrives as null.
		/// </summary>
		private void catalogSearch_ProducerSearchClicked(object inSender, ProducerCatalogSearchEventArgs inArguments)
		{
			((Control)_catalogTreeViewDataBase).Focus();

			ProducerCatalogFilter auxFilterFromSearchEvent = inArguments.Filter;

			if (auxFilterFromSearchEvent != null)
			{
				//
				// angeforderten Hersteller-Array abfragen
				// und wiedergabe modellieren
				//
				//
				ArrayList foundRootNodeList
				= _producerDataElementsDataBase.GetProducerNodesByFilter(
				auxFilterFromSearchEvent as ProducerCatalogFilterProducer);


				// A null list leaves the tree unchanged. An empty list becomes a single info node
				// with "No results found."
				if (foundRootNodeList != null)
				{
					if (foundRootNodeList.Count > 0)
					{
						_catalogTreeViewDataBase.ShowNodeList(foundRootNodeList, true);
					}
					else
					{
						// add dummy information
						CatalogTreeNodeInfo infoString = new CatalogTreeNodeInfo();
						infoString.NodeType = CatalogTreeNodeType.Information;

						//
						infoString.PreviewDescription = ResourceHelper.GetString("No results found.");
						//

						foundRootNodeList = new ArrayList();
						int numberInArryList = foundRootNodeList.Add(infoString);
						//
						_catalogTreeViewDataBase.ShowNodeList(foundRootNodeList, true);
						//
					}
				}

				// finde heraus ob der ComboBox-Tool korrekt bestueckt ist
				//
				if (_databaseCatalogFilterResetter == null)
				{
					// Here the ProductIndex entry is added only while no product filter has been
					// stored; the entry's Tag is not consulted.
					searchTypeProductItem.DataValue = "Products"; searchTypeProductItem.DisplayText = ResourceHelper.GetString("Product Search"); searchTypeProductItem.Tag = "ProductIndex"; // key of method for UI
					//
					// adding value
					//
					int auxPosition = _productSearchTypeToolItem.ValueList.ValueListItems.Add(searchTypeProductItem);
					_productSearchTypeToolItem.ValueList.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;

					//

				}
				//
			}
			//
		}



		/// <summary>
		/// Forwards a double-click in the database list as if the item's tree node had been
		/// double-clicked. Events from any other sender are ignored.
		/// </summary>
		private void listView_OnDoubleClick(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (sender != _listViewDataBase)
			{
				return;
			}
			//
			CatalogTreeViewEventArgs myCatalogArgs = new CatalogTreeViewEventArgs();
			// Items without a TreeNode Tag, such as plain placeholders, do nothing.
			if (_listViewDataBase.SelectedItems[0].Tag == null)
			{
				return;
			}
			//
			TreeNode listItemTag = _listViewDataBase.SelectedItems[0].Tag as TreeNode;
			//  
			if (listItemTag == null)
			{
				return;
			}

			// Reuses the tree's event args so item12_PreviewEvent takes the same path as a tree
			// double-click.
			myCatalogArgs.Node = listItemTag;
			//
			item12_PreviewEvent(sender, myCatalogArgs);
		}

		/// <summary>
		/// Syncs currentCategory to the selected product's type so the context menu matches. Image
		/// maps to Textures, and other types leave the category unchanged.
		/// </summary>
		private void listView_SelectedIndexChanged(object sender, EventArgs e)
		{
			CatalogTreeNodeProduct selectedProduct = GetSelectedDatabaseProduct();
			if ((CatalogTreeNode)selectedProduct != null)
			{
				switch (selectedProduct.ProductType)
				{
					case CyFileType.Object:
						currentCategory = CatalogCategoryType.Objects;
						break;
					case CyFileType.Image:
						currentCategory = CatalogCategoryType.Textures;
						break;
					case CyFileType.Material:
						currentCategory = CatalogCategoryType.Materials;
						break;
				}
				//
				onSetContextMenu();
			}
		}

		/// <summary>
		/// Drags the drawing path of the product behind a database list item. Every link in item →
		/// TreeNode → product must exist, otherwise the drag is skipped.
		/// </summary>
		private void listView_ItemDrag(object sender, ItemDragEventArgs e)
		{
			ListViewItem draggedItem = e.Item as ListViewItem;
			if (draggedItem == null)
			{
				return;
			}
			//
			TreeNode draggedNode = draggedItem.Tag as TreeNode;
			if (draggedNode == null)
			{
				return;
			}
			//
			CatalogTreeNodeProduct draggedProduct = draggedNode.Tag as CatalogTreeNodeProduct;
			if ((CatalogTreeNode)draggedProduct == null)
			{
				return;
			}
			//
			String drawingPath = draggedProduct.AssemblyDrawingPath;
			// Same split as the file list: an internal DoDragDrop from the list, or a DragStart
			// event for the host.
			if (_internalDragDrop)
			{
				DragDropEffects outDropEffects = _listViewDataBase.DoDragDrop(drawingPath, DragDropEffects.All);
			}
			else
			{
				if (DragStart != null)
				{
					DragStart(this, new CatalogFileEventArgs(drawingPath));
				}
			}
			//
			this.DoDragDrop(drawingPath, DragDropEffects.All);
		}


		/// <summary>
		/// Fills the address panel with the filtered result and keeps the filter for the next
		/// search form.
		/// </summary>
		private void onAddressCatalogSearchClicked(object inSender, AddressCatalogSearchEventArgs inArguments)
		{
			AddressDataHandler myAdressDataHndl = new AddressDataHandler();
			List<AddressData> outDataList = myAdressDataHndl.ReadFilteredAddressData(inArguments.Filter);
			_addressInfo.FillList(outDataList);

			// Enabling UpdateAdresses lets the user return to the unfiltered list.
			_addressDataFilter = inArguments.Filter;
			//
			myToolbarsManager.Tools["UpdateAdresses"].SharedProps.Enabled = true;

		}
		#endregion





		#region "ChunkData / Preview Events"
		/// <summary>
		/// Routes changed image data from a texture dialog to whichever list is visible. If neither
		/// list is visible, the change is not forwarded.
		/// </summary>
		private void listView_ChunkDataChanged(object inSender, ImageDataEventArgs inEventArgs)
		{
			if (listView.Visible)
			{
				listView.OnImageDataChanged(listView, inEventArgs.FilePath, inEventArgs.ImageData);
			}
			else if (_listViewDataBase.Visible)
			{
				listView.OnImageDataChanged(_listViewDataBase, inEventArgs.FilePath, inEventArgs.ImageData);
			}
		}
		#endregion

		#region "Custom Variables Auslieferung"


		/// <summary>
		/// Rebuilds the object menu on every popup. An editable file or product gets Edit Info,
		/// Edit Info (Snaps) and Preview; a selected folder gets New Folder; anything else gets an
		/// empty menu.
		/// </summary>
		private void cmPopup(Object sender, EventArgs e)
		{

			if (sender == objectContextMenu)
			{

				objectContextMenu.MenuItems.Clear();
				if (onCanEditItemPath())
				{
					objectContextMenu.MenuItems.Add(ResourceHelper.GetString("Edit Info"), new System.EventHandler(onEditItemInfo));
					objectContextMenu.MenuItems.Add(ResourceHelper.GetString("Edit Info (Snaps)"), new System.EventHandler(onEditItemInfoSnaps));

					MenuItem itemCommand12_27
					= objectContextMenu.MenuItems.Add(ResourceHelper.GetString("Preview"), new System.EventHandler(onItemPreview));
				}
				else
				{
					//
					if (CanAddFolder())
					{
						// 
						MenuItem itemCommand12_28
						= objectContextMenu.MenuItems.Add(ResourceHelper.GetString("New Folder"), new System.EventHandler(onItemCreateFolder));
					}
				}
			}
			//
		}
		//
		private void cmPopupTexture(Object sender, EventArgs e)
		{
			if (sender == textureContextMenu)
			{

				textureContextMenu.MenuItems.Clear();
				if (onCanEditItemPath())
				{
					// For textures the only item-level command is onCreateImage.
					textureContextMenu.MenuItems.Add(ResourceHelper.GetString("Captcha"), new System.EventHandler(onCreateImage));
				}
				else
				{
					//
					if (CanAddFolder())
					{
						// 
						MenuItem itemCommand24_21
						= textureContextMenu.MenuItems.Add(ResourceHelper.GetString("New Folder"), new System.EventHandler(onItemCreateFolder));
					}
				}
			}
		}

		//
		private void cmPopupMaterial(Object sender, EventArgs e)
		{
			if (sender == materialContextMenu)
			{

				materialContextMenu.MenuItems.Clear();
				if (onCanEditItemPath())
				{
					// Materials only offer Preview, which opens the material dialog through
					// onItemDoubeClick.
					MenuItem itemCommand48_21
					= materialContextMenu.MenuItems.Add(ResourceHelper.GetString("Preview"), new System.EventHandler(onItemPreview));
				}
				else
				{
					//
					if (CanAddFolder())
					{
						// 
						MenuItem itemCommand48_22
						= materialContextMenu.MenuItems.Add(ResourceHelper.GetString("New Folder"), new System.EventHandler(onItemCreateFolder));
					}
				}
			}
		}


		//

		//
		private void onEditItemPath(CatalogTreeNodeInfo inInfoString)
		{
			// Opens an information node's documentation. The archive is unpacked into a temp
			// folder and the viewer file inside it is started.
			String _viewerExe = _viewerFile;
			//
			if (inInfoString.InfoFile.Length > 0)
			{
				// AdvancedDataContainer names the unpack subfolder. Without it nothing happens.
				if (((CatalogTreeNode)inInfoString).AdvancedDataContainer == null) return;
				//
				DatabaseHandler dbh = new DatabaseHandler();
				dbh.InfoFile = inInfoString.InfoFile;
				// Each container value gets its own folder under TempDataPath\Info. For producer
				// documentation that value is the producer's description (see
				// onItem12_PreviewProducerEvent).
				dbh.UnpackFolder = Path.Combine(Path.Combine(GlobalConfig.TempDataPath, "Info"), ((CatalogTreeNode)inInfoString).AdvancedDataContainer.ToString());
				//
				// ist das File extrahiert?
				//
				if (dbh.UnpackArchive())
				{
					#region Viewer :)
					try
					{
						string path = Path.Combine(dbh.UnpackFolder, _viewerExe);
						// Process.Start with a file path opens it through its shell association.
						System.Diagnostics.Process.Start(path);
					}
					catch (System.ComponentModel.Win32Exception wex)
					{
						// Errors with this one code are also logged, and every Win32 error is
						// shown in a message box.
						if (wex.ErrorCode == -2147467259)
						{
							Logging.Log(this, "Sichtausgabe", wex.Message, LoggingType.Error);
						}

						MessageBox.Show(wex.Message);
					}
					catch (System.Exception ex)
					{
						// Any other failure is shown to the user and then logged.
						DialogResult result = MessageBox.Show(ex.Message);
						Logging.Log(this, "Sichtausgabe", ex.Message, LoggingType.Error);
					}
					#endregion
				}
			}
		}


		/// <summary>
		/// Expands a producer node into its products, preceded by company and documentation
		/// entries, and then rebuilds the thumbnail list from the new children.
		/// </summary>
		private void onItem12_PreviewProducerEvent(CatalogTreeNodeProducerInfo inTreeNode, TreeNode selectedNode)
		{
			if (_producerDataElementsDataBase == null)
				_producerDataElementsDataBase = new AccessProvider(GlobalConfig.DatabasePath);

			// _databaseFilter is read directly below, so a filter must already exist. The
			// ProducerCatalog button and the search-type combo both set one.
			ArrayList productList
			= _producerDataElementsDataBase.GetProductNodes(inTreeNode, _databaseFilter);
			//
			if (_databaseFilter.Type != CatalogFilterEnum.Textphrase)
			{
				// Text-phrase searches show only products. Otherwise both inserts go to index 0,
				// which leaves the company node first and the documentation entry second.
				if (inTreeNode.PathToHTMLInfo.Length > 0)
				{
					CatalogTreeNodeInfo pdinf = new CatalogTreeNodeInfo();
					pdinf.InfoFile = inTreeNode.PathToHTMLInfo;
					pdinf.PreviewDescription = ResourceHelper.GetString("Documentation");
					pdinf.AdvancedDataContainer =((CatalogTreeNode) inTreeNode).PreviewDescription;
					//
					productList.Insert(0, pdinf);
				}
				//
				productList.Insert(0, _producerDataElementsDataBase.GetCompanyNode(((CatalogTreeNode)inTreeNode).RootDirectory));
			}
			
			
			
			// The children are shown under the selected node and the thumbnail list is rebuilt
			// from them, so the two views stay in step.
			_catalogTreeViewDataBase.ShowNodeListForParentNode( productList, selectedNode, false);
			updateLargeIconsFromTreeNodes(selectedNode.Nodes);
		}

		/// <summary>
		/// Rebuilds the database list from one node collection. It first trims the preview images
		/// added last time, then gives each node a fixed icon or, for a product with a preview
		/// loader, a freshly appended preview image.
		/// </summary>
		private void updateLargeIconsFromTreeNodes(TreeNodeCollection nodec)
		{

			_listViewDataBase.Clear();
			// clear additional thumbnails
			while (_listViewDataBase.LargeImageList.Images.Count > Enum.GetValues(typeof(ProducerCatImageIndex)).Length)
			{
				_listViewDataBase.LargeImageList.Images.RemoveAt(_listViewDataBase.LargeImageList.Images.Count - 1);
			}
			while (_listViewDataBase.SmallImageList.Images.Count > Enum.GetValues(typeof(ProducerCatImageIndex)).Length)
			{
				_listViewDataBase.SmallImageList.Images.RemoveAt(_listViewDataBase.SmallImageList.Images.Count - 1);
			}

			// insert new Thumbnails
			for (int i = 0; i < nodec.Count; i++)
			{
				// Nodes whose Tag is not a CatalogTreeNode are skipped, such as the untagged "No
				// results found." child from a product search.
				CatalogTreeNode auxNode = nodec[i].Tag as CatalogTreeNode;
				if (auxNode != null)
				{
					ListViewItem lvi = new ListViewItem();

					lvi.Text = auxNode.PreviewDescription;
					// Storing the TreeNode lets the selection, double-click and drag handlers get
					// back to the catalog node.
					lvi.Tag = nodec[i];

					// These are independent checks. If a node matches more than one type, the last
					// matching assignment wins.
					if (auxNode is CatalogTreeNodeCategory)
					{
						lvi.ImageIndex = (int)ProducerCatImageIndex.Category;
					}
					//

					//
					if (auxNode is CatalogTreeNodeProducer)
					{
						lvi.ImageIndex = (int)ProducerCatImageIndex.Company;

					}
					//
					if (auxNode is CatalogTreeNodeProduct)
					{
						//
						lvi.ImageIndex = (int) ProducerCatImageIndex.Product;
						// The loader is found by file extension. Products without a
						// preview-capable loader keep the Product icon.
						ILoaderPreviewProvider previewProvider = IOManager.FindLoaderByExtension(((CatalogTreeNodeProduct)auxNode).AssemblyDrawingPath) as ILoaderPreviewProvider;
						if (previewProvider != null)
						{
							PreviewInfo previewInfo = previewProvider.CreatePreviewInfo(((CatalogTreeNodeProduct)auxNode).AssemblyDrawingPath);
							if (previewInfo != null && previewInfo.Image != null)
							{
								// The image goes into both lists so the index taken from the large
								// list is also valid for the small one. With 5 fixed icons, the
								// first preview gets index 5.
								_listViewDataBase.LargeImageList.Images.Add(previewInfo.Image);
								//
								_listViewDataBase.SmallImageList.Images.Add(previewInfo.Image);
								lvi.ImageIndex = _listViewDataBase.LargeImageList.Images.Count - 1;
							}
							else
							{
								lvi.ImageIndex = 4;
							}
						}
					}
					//
					if (auxNode is CatalogTreeNodeInfo)
					{
						lvi.ImageIndex = ((int)ProducerCatImageIndex.Information);
					}
					//
					if (auxNode is CatalogTreeNodeProducerInfo)
					{
						lvi.ImageIndex = (int)ProducerCatImageIndex.Company;
					}
					//
					_listViewDataBase.Items.Add(lvi);
				}
			}
			//


		}

		/// <summary>
		/// Expands a category node and rebuilds the thumbnails from its children. Categories built
		/// by TransformUPList branch on their stored ID; catalog-included categories list their
		/// products.
		/// </summary>
		private void onItem12_PreviewCategoryEvent(CatalogTreeNodeCategory inCategoryNode, TreeNode selectedNode)
		{
			//
			if (_producerDataElementsDataBase == null)
				_producerDataElementsDataBase
					= new AccessProvider(GlobalConfig.DatabasePath);

			//
			// alle Hersteller
			//

			ArrayList productList = null;
			if (inCategoryNode.CategoryType == CatalogTreeNodeCategoryType.ExternalDefined)
			{
				// TransformUPList stores the UpObject here, so the ID compared below is the one
				// originally read from the database.
				UpObject _auxObject = (UpObject)((CatalogTreeNode)inCategoryNode).AdvancedDataContainer;
				//
				if (_auxObject.ID == ProducerConstants.ProducerBranchId)
				{
					// The producer-branch ID lists architect data, wrapped as further category
					// nodes.
					productList
					= Catalog.TransformUPList(this.getDatabaseSqlToolbox().GetDataFromArchitect(_auxObject.ID));
					//
					_catalogTreeViewDataBase.ShowNodeListForParentNode(productList, selectedNode, true);
				}// alle Architekten
				else
				if (_auxObject.ID == ProducerConstants.ProducerProductId)
				{
					//
					if (_databaseFilter != null)
					{
						// The product-level ID is written into the shared filter, which later
						// GetProductNodes calls receive.
						_databaseFilter.ID = _auxObject.ID;
					}
					//
					//
					productList = _producerDataElementsDataBase.GetNodeList(_auxObject.ID, null);
					//
					_catalogTreeViewDataBase.ShowNodeListForParentNode(productList, selectedNode, true);
				}// die Produktebene
				//
			}
			//
			else
				if (inCategoryNode.CategoryType == CatalogTreeNodeCategoryType.CatalogIncluded)
				{
					// Catalog-included categories list their products through the current filter,
					// and the node is then selected in the tree.
					productList
					= _producerDataElementsDataBase.GetProductNodes(inCategoryNode, _databaseFilter);

					//
					_catalogTreeViewDataBase.ShowNodeListForParentNode( productList, selectedNode, true);
					//
					((TreeView)_catalogTreeViewDataBase).SelectedNode = selectedNode;

				}
			//
			// ALle Produkte der Hersteller
			//
			updateLargeIconsFromTreeNodes(selectedNode.Nodes);
		}

		/// <summary>
		/// Opens a product node: shows its sub-products if it has any, otherwise treats it as a
		/// leaf and previews it.
		/// </summary>
		private void onItem12_PreviewProductEvent(CatalogTreeNodeProduct inProductNode, TreeNode selectedNode)
		{
			//
			if (_producerDataElementsDataBase == null)
				_producerDataElementsDataBase
					= new AccessProvider(GlobalConfig.DatabasePath);
			//
			ArrayList productList
			= _producerDataElementsDataBase.GetProductNodes(inProductNode, _databaseFilter);
			//
			if (productList.Count > 0)
			{
				// A product with sub-products expands. A leaf raises FileExecuted with its drawing
				// path and opens the dialog for its type.
				_catalogTreeViewDataBase.ShowNodeListForParentNode( productList, selectedNode, true);
			}
			else
			{
				if (FileExecuted != null)
				{
					FileExecuted(this, new CatalogFileEventArgs(inProductNode.AssemblyDrawingPath));
				}

				onProductPreview(inProductNode);
			}
		}

		/// <summary>
		/// Information nodes open their documentation through onEditItemPath.
		/// </summary>
		private void onItem12_PreviewModelEvent(CatalogTreeNodeInfo inModellNode, TreeNode selectedNode)
		{
			if ((CatalogTreeNode)inModellNode != null)
			{

				onEditItemPath(inModellNode);
			}
		}

		/// <summary>
		/// Shows the producer information modally. If the form reports changed data, the company
		/// node is filled again from the database.
		/// </summary>
		private void onItem12_PreviewArchitectEvent(CatalogTreeNodeProducer inArchitectNode, TreeNode selectedNode)
		{
			ProducerInfoForm myProducerInfoForm = new ProducerInfoForm(inArchitectNode);
			System.Windows.Forms.DialogResult resultsParserDialog = myProducerInfoForm.ShowDialog(this);
			//
			if (myProducerInfoForm.DataChanged)
			{
				// refresh tree!
				_producerDataElementsDataBase.FillCompanyNode(inArchitectNode);
			}
		}
		//
		#endregion



		//
		#region "Catalogue von SOAP method "aufrufe ummuenzen"
		//

		private void onInvokeFilter(bool auxProducerType, bool auxProductType, bool auxArchitectType)
		{
			// Reloads the whole tree from one of three sources. The flags are tested in order
			// producer, product, architect; the first true flag clears the tree and loads, and all
			// false leaves the tree untouched.
			if (_producerDataElementsDataBase == null)
				_producerDataElementsDataBase = new AccessProvider(GlobalConfig.DatabasePath);

			if (auxProducerType)
			{
				_catalogTreeViewDataBase.ClearTree();
				ArrayList databaseObjProducerList
				= _producerDataElementsDataBase.GetProducerNodes();
				//
				_catalogTreeViewDataBase.ShowNodeList(databaseObjProducerList, true);
			}
			else
					if (auxProductType)
					{
						_catalogTreeViewDataBase.ClearTree();
						// Product rows are wrapped as category nodes by TransformUPList, so
						// opening one runs onItem12_PreviewCategoryEvent.
						ArrayList databaseObjProductList
						= Catalog.TransformUPList(this.getDatabaseSqlToolbox().GetProductsFromDatabase());
						//
						_catalogTreeViewDataBase.ShowNodeList(databaseObjProductList, true);
					}

			else
						if (auxArchitectType)
						{
							_catalogTreeViewDataBase.ClearTree();
							ArrayList databaseObjProductList
							= Catalog.TransformUPList(this.getDatabaseSqlToolbox().GetArchitectsFromDatabase());
							//
							_catalogTreeViewDataBase.ShowNodeList(databaseObjProductList, true);

						}
			//
		}

		/// <summary>
		/// Returns the one shared DatabaseDataElements, creating it on first call.
		/// </summary>
		private DatabaseDataElements getDatabaseSqlToolbox()
		{
			if ( _knowledgeDataBase == null )
			{
				_knowledgeDataBase = new DatabaseDataElements(GlobalConfig.DatabasePath);
			}
			return _knowledgeDataBase;
		}

		/// <summary>
		/// Wraps each UpObject in an ExternalDefined category node and keeps the object in
		/// AdvancedDataContainer so its ID can be read back later. Null or empty input returns an
		/// empty list, never null.
		/// </summary>
		private static ArrayList TransformUPList(ArrayList inUpList)
		{
			ArrayList outProductList =new ArrayList();
			if(inUpList != null )
			{
				if( inUpList.Count > 0 )
				{
					foreach(UpObject inUPItem in inUpList)
					{
						CatalogTreeNodeCategory auxCatalogTreeNodeCategory
						= new CatalogTreeNodeCategory();
						//
						auxCatalogTreeNodeCategory.CategoryType = CatalogTreeNodeCategoryType.ExternalDefined;
						auxCatalogTreeNodeCategory.NodeType = CatalogTreeNodeType.Category;
						auxCatalogTreeNodeCategory.PreviewDescription = inUPItem.Preview;
						//
						auxCatalogTreeNodeCategory.CategoryDBID = inUPItem.ID;
						auxCatalogTreeNodeCategory.AdvancedDataContainer = inUPItem;
						//

						int linePosition = outProductList.Add(auxCatalogTreeNodeCategory);
					}
				}
			}
			//
			return outProductList;
		}
		#endregion

		#region Catalog-Handling-Methoden
		//

		/// <summary>
		/// This method defines the activity of the user control.
		/// There are three states: Catalog, DataBase and Addresses.
		/// </summary>
		/// <param name="inNewActiveCategory"></param>
		private void onChangeActiveCategory(ActiveCategory inNewActiveCategory)
		{
			//
			if (inNewActiveCategory == activeCategory)
			{
				// Switching to the view already active does nothing, so widths are neither saved
				// nor reapplied.
				return;
			}

			#region wiederherstellung des letzten benutzten catalogs -> extrahieren in ein methode
			if (activeCategory == ActiveCategory.Catalog)
			{
				// The view being left saves its width first. The Catalog width is read from
				// Parent.Parent, so the control must sit two levels below the host being resized.
				catalogLastWidth = this.Parent.Parent.Width;
			}
			else
				if (activeCategory == ActiveCategory.DataBase)
				{
					_databaseTreeWidthAndListWidth[0] = ((Control)_catalogTreeViewDataBase).Width;
					_databaseTreeWidthAndListWidth[1] = _listViewDataBase.Width;
				}
			else
					if (activeCategory == ActiveCategory.Addresses)
					{
						_addressCatalogWidth = _addressInfo.Width;
					}
			#endregion



			if (inNewActiveCategory == ActiveCategory.Catalog)
			{
				this.Parent.Parent.Width = catalogLastWidth;
			}

			else
				if (inNewActiveCategory == ActiveCategory.DataBase)
				{
					// The host is sized from the saved tree and list widths. With both at 200 it
					// becomes 431 wide, and the tree and list get 200 each.
					this.Parent.Parent.Width = _databaseTreeWidthAndListWidth[0] + _databaseTreeWidthAndListWidth[1] + 31;
					((Control)_catalogTreeViewDataBase).Width= _databaseTreeWidthAndListWidth[0];
					_listViewDataBase.Width = _databaseTreeWidthAndListWidth[1];
					//
					_catalogTreeViewDataBase.ClearTree();
					// The database view always opens empty. The caller fills it afterwards, as the
					// ProducerCatalog click does with onInvokeFilter.
					_listViewDataBase.Clear();
				}
			else
					if (inNewActiveCategory == ActiveCategory.Addresses)
					{
						// The address view restores the width saved when it was last left.
						this.Parent.Parent.Width = _addressCatalogWidth;
					}



			//
			activeCategory = inNewActiveCategory;
			//
			// Preparations!!!
			//
			applyActiveCategoryVisibility();
		}

		/// <summary>
		/// Shows the controls of the active category and hides the others.
		/// </summary>
		private void applyActiveCategoryVisibility()
		{
			((Control)listView).Visible = ( activeCategory == ActiveCategory.Catalog );


			//
			((Control)_catalogTreeViewDataBase).Visible = ( activeCategory == ActiveCategory.DataBase );
			// The splitter follows the database panel, so exactly one view's controls end up
			// visible.
			_splitterDataBase.Visible = ( activeCategory == ActiveCategory.DataBase );
			_listViewDataBase.Visible = ( activeCategory == ActiveCategory.DataBase );
			//
			_addressInfo.Visible = (activeCategory == ActiveCategory.Addresses);
			((Control)listView).Visible = (activeCategory == ActiveCategory.Catalog);

		}

		/// <summary>
		/// Clears every category's remembered folder, typically after the root changes.
		/// </summary>
		private void cleanSubDirectories()
		{
			foreach(CatalogCategoryType auxCatalogType in Enum.GetValues(typeof(CatalogCategoryType)))
			{
				// An empty string is treated the same as null by UpdateListView, which then opens
				// the category root.
				subDirectoriesLastAccessed[(int)auxCatalogType] = String.Empty;
			}
		}

		#endregion

		#region ItemHandler-Methoden
		//
		private void onItemDoubeClick(String inFilePath, String inFileName)
		{
			// Opens the info dialog that matches a file's type. Object and material dialogs
			// refresh the file list on OK, and other types change nothing here.
			CyFileType auxFileType;
			auxFileType = IOManager.GetTypeOfFile(inFilePath);
			//
			if (auxFileType == CyFileType.Object)
			{

				InfoObject io = new InfoObject(inFilePath, inFileName);
				// OK refreshes the file list so changes made in the dialog show up.
				if (io.ShowDialog() == DialogResult.OK)
				{
					listView.UpdateListView();
				}
			}
			else
			if (auxFileType == CyFileType.Texture)
			{
				// The texture dialog gets the list's current image data. Its ImageDataChanged
				// event is routed back so the visible list's image data is updated for that path.
				InfoTexture etd = new InfoTexture(inFilePath, inFileName, listView.GetCurrentImageData(listView, inFilePath));
				etd.ImageDataChanged += new ImageDataEventHandler(this.listView_ChunkDataChanged);
				//

				DialogResult ddres = etd.ShowDialog();
				//
			}
			else
			if (auxFileType == CyFileType.Material)
			{
				MaterialHandler _materialHandler = new MaterialHandler(inFilePath);
				// The material dialog is owned by Parent.Parent, the same host that
				// onChangeActiveCategory resizes.
				if (_materialHandler.ShowDialog(this.Parent.Parent, DialogCreateFlags.None) == DialogResult.OK)
				{
					listView.UpdateListView();
				}
			}
			else
				if (auxFileType == CyFileType.Graphics2D)
				{
					// The 2D symbol dialog is informational; its result is ignored.
					InfoSymbol is2D = new InfoSymbol(inFilePath, inFileName);
					DialogResult ddres = is2D.ShowDialog();
				}
		}


		//
		private void onProductPreview(CatalogTreeNodeProduct inCatalogTreeNodeProduct)
		{
			//
			if (inCatalogTreeNodeProduct.ProductType == CyFileType.Object)
			{
				// Follows the same dispatch as onItemDoubeClick but uses the product's
				// ProductType. Image opens the texture dialog, and its image data is read through
				// the database list.
				InfoObject io = new InfoObject(inCatalogTreeNodeProduct.AssemblyDrawingPath, String.Empty);
				if (io.ShowDialog() == DialogResult.OK)
				{
					listView.UpdateListView();
				}
			}
			else
			if (inCatalogTreeNodeProduct.ProductType == CyFileType.Image)
			{
				InfoTexture it = new InfoTexture(inCatalogTreeNodeProduct.AssemblyDrawingPath, inCatalogTreeNodeProduct, listView.GetCurrentImageData(_listViewDataBase,inCatalogTreeNodeProduct.AssemblyDrawingPath));
				it.ImageDataChanged += new ImageDataEventHandler(this.listView_ChunkDataChanged);
				DialogResult ddres = it.ShowDialog();
			}
			else
			if (inCatalogTreeNodeProduct.ProductType == CyFileType.Material)
			{
				//
				if (new MaterialHandler(inCatalogTreeNodeProduct.AssemblyDrawingPath).ShowDialog(Brivelin.CyCore.Application.MDIWindow, DialogCreateFlags.None) == DialogResult.OK)
				{
					listView.UpdateListView();
				}
			}
				else
				if (inCatalogTreeNodeProduct.ProductType == CyFileType.Graphics2D)
				{
					InfoSymbol is2D = new InfoSymbol(inCatalogTreeNodeProduct.AssemblyDrawingPath, String.Empty);
					DialogResult ddres = is2D.ShowDialog();
				}
		}

		/// <summary>
		/// Sets the context menu depending on the current category.
		/// </summary>
		private void onSetContextMenu()
		{
			// AEC shares the object menu. Graphics2D and every other unlisted category get no
			// context menu.
			switch (currentCategory)
			{
				case CatalogCategoryType.Objects:
				case CatalogCategoryType.AECElements:
					this.ContextMenu =objectContextMenu;
					break;
				case CatalogCategoryType.Materials:
					this.ContextMenu =materialContextMenu;
					break;
				case CatalogCategoryType.Textures:
					this.ContextMenu =textureContextMenu;
					break;
				default:
					this.ContextMenu =null;
					break;
			}
		}
		//
		// Methode wird aufgrufen wenn der Nutzer die UI auswählt (grosses Bild)
		private void onPreviewSelectedItem()
		{			
			#region Vorwegnehmen des Objektes
			//
			if (activeCategory != ActiveCategory.DataBase)
			{
				// Everything except the database view uses listView here, including the address
				// view.
				if (listView.SelectedItems.Count == 0) return;
				//
				CatalogListViewItem itemToOpen = (CatalogListViewItem)(listView.SelectedItems[0]);
				if (itemToOpen.IsDir) return;
				
				if (FileExecuted != null)
				{
					FileExecuted(this, new CatalogFileEventArgs(itemToOpen.FileName));
				}

				onItemDoubeClick(itemToOpen.FileName, itemToOpen.Text);
			}
			else
			{
				if (_listViewDataBase.SelectedItems.Count == 0) return;

				// Only items whose Tag leads to a product open anything; other database entries
				// are ignored.
				TreeNode selectedTreeNode = _listViewDataBase.SelectedItems[0].Tag as TreeNode;
				//
				// prüfung ob es sich um property handelt
				if (selectedTreeNode != null)
				{
					CatalogTreeNodeProduct cln
					= selectedTreeNode.Tag as CatalogTreeNodeProduct;
					//
					// verzweigung in die jeweiligen hotspot-editaufrufe
					if ((CatalogTreeNode)cln != null) onItemDoubeClick(cln.AssemblyDrawingPath, ((CatalogTreeNode)cln).PreviewDescription);
				}
			}
			#endregion
		}
		#endregion

		#region ItemPath-Methoden
			//

			// deren Aufruf ist daran gebunden, daß ein akptuelles Item in der aktuell dargestellten Liste ausgewählt wurde!
			private bool onCanEditItemPath()
			{
				#region Zuerst einmal checken um welche ListView es geht :)
				// Returns true when a non-folder file is selected, or, in the database view, when
				// the first selected item stands for a product node.
				if (activeCategory != ActiveCategory.DataBase)
				{
					if (listView.SelectedItems.Count == 0) return false;
					//
					CatalogListViewItem itemToOpen = (CatalogListViewItem)(listView.SelectedItems[0]);
					return !itemToOpen.IsDir;		
				}
				else
				{
					if (_listViewDataBase.SelectedItems.Count > 0)
					{
						ListViewItem selectedCatalogItem = _listViewDataBase.SelectedItems[0];
						if (selectedCatalogItem.Tag != null)
						{
							if (!(selectedCatalogItem.Tag is TreeNode))return false;
							//
							if ((CatalogTreeNode)GetSelectedDatabaseProduct() != null) return true;
						}
					}
				}
				return false;
			
				#endregion
			}

		/// <summary>
		/// New Folder is offered only in the file views and only when a folder is selected.
		/// </summary>
		private bool CanAddFolder()
		{
			#region Zuerst einmal checken um welche ListView es geht :)
			if (activeCategory != ActiveCategory.DataBase)
			{
				if (listView.SelectedItems.Count == 0) return false;
				//
				CatalogListViewItem itemToOpen = (CatalogListViewItem)(listView.SelectedItems[0]);
				return itemToOpen.IsDir;
			}

			else
			{
				// 
				return false;
			}
			#endregion
		}

		/// <summary>
		/// Returns the selected file path or product drawing path, or String.Empty (never null)
		/// when nothing usable is selected. Callers test the result's Length.
		/// </summary>
		private String CreateAssemblyDrawingPathFromSelections()
		{
			if (activeCategory != ActiveCategory.DataBase)
			{
				if (listView.SelectedItems.Count == 0) return String.Empty;
				//
				CatalogListViewItem selectedItem = (CatalogListViewItem)(listView.SelectedItems[0]);
				if (selectedItem.IsDir) return String.Empty;
				//
				return selectedItem.FileName;
			}

			CatalogTreeNodeProduct selectedProduct = GetSelectedDatabaseProduct();
			if ((CatalogTreeNode)selectedProduct != null) return selectedProduct.AssemblyDrawingPath;

			return String.Empty;
		}

		/// <summary>
		/// Follows item → TreeNode Tag → CatalogTreeNodeProduct and returns null if any step is
		/// missing or the node is not a product.
		/// </summary>
		private CatalogTreeNodeProduct GetSelectedDatabaseProduct()
		{
			if (_listViewDataBase.SelectedItems.Count == 0) return null;
			//
			ListViewItem selectedItem = _listViewDataBase.SelectedItems[0];
			if (selectedItem != null)
			{
				TreeNode selectedNode = selectedItem.Tag as TreeNode;
				if (selectedNode != null)
				{
					return selectedNode.Tag as CatalogTreeNodeProduct;
				}
			}
			return null;
		}

		/// <summary>
		/// The dialog starts at the selected folder when one is selected, and otherwise with its
		/// own default. OK refreshes the file list.
		/// </summary>
		private void onItemCreateFolder(Object inSender, EventArgs inEvent)
		{
			EditFolderDialog _editDialog = new EditFolderDialog();

			if (activeCategory != ActiveCategory.DataBase)
			{
				if (listView.SelectedItems.Count > 0)
				{
					CatalogListViewItem itemToOpen = (CatalogListViewItem)(listView.SelectedItems[0]);
					if (itemToOpen.IsDir)
					{
						_editDialog.Folder = itemToOpen.FileName;
					}
				}
			}

			if (_editDialog.ShowDialog(Brivelin.CyCore.Application.MDIWindow) == DialogResult.OK)
			{
				listView.UpdateListView();
			}
		}


		//
		#endregion

		#region Toolbar-Methods
		//
		private void onCatalogInvalidate()
		{
			//
			this._suppressToolbarUpdate = true;
			//
			if (FlagSet.AnyFlagsSet(catalogToolbarFlags, CatalogToolbarFlags.NoAEC) || (activeCategory != ActiveCategory.Catalog))
			{
				// Each category button is shown only in the Catalog view and only when its
				// ToolbarFlags bit is clear. For example, NoTextures hides Textures and leaves the
				// others visible.
				myToolbarsManager.Tools["fiberAEC"].SharedProps.Visible = false;
			}
			else
			{
				myToolbarsManager.Tools["fiberAEC"].SharedProps.Visible = true;
			}
			
			
			//

			//
			if (FlagSet.AnyFlagsSet(catalogToolbarFlags, CatalogToolbarFlags.NoObjects) || (activeCategory != ActiveCategory.Catalog))
			{
				myToolbarsManager.Tools["Objects"].SharedProps.Visible = false;
			}
			else
			{
				myToolbarsManager.Tools["Objects"].SharedProps.Visible = true;
			}
			
			//
			if (FlagSet.AnyFlagsSet(catalogToolbarFlags, CatalogToolbarFlags.NoTextures) || (activeCategory != ActiveCategory.Catalog))
			{
				myToolbarsManager.Tools["Textures"].SharedProps.Visible = false;
			}
			else
			{
				myToolbarsManager.Tools["Textures"].SharedProps.Visible = true;
			}
			

			//
			if (FlagSet.AnyFlagsSet(catalogToolbarFlags, CatalogToolbarFlags.NoMaterials) || (activeCategory != ActiveCategory.Catalog))
			{
				myToolbarsManager.Tools["Materials"].SharedProps.Visible = false;
			}
			else
			{
				myToolbarsManager.Tools["Materials"].SharedProps.Visible = true;
			}
			
			//
			if (FlagSet.AnyFlagsSet(catalogToolbarFlags, CatalogToolbarFlags.NoGraphics2D) || (activeCategory != ActiveCategory.Catalog))
			{
				myToolbarsManager.Tools["Graphics2D"].SharedProps.Visible = false;
			}
			else
			{
				myToolbarsManager.Tools["Graphics2D"].SharedProps.Visible = true;
			}

			//
			if (FlagSet.AnyFlagsSet(catalogToolbarFlags, CatalogToolbarFlags.NoProducer) || !Directory.Exists(GlobalConfig.DatabasePath))
			{
				// The producer and architect buttons also need GlobalConfig.DatabasePath to exist
				// as a folder, which is checked on every refresh.
				myToolbarsManager.Tools["ProducerCatalog"].SharedProps.Visible = false;
			}
			else
			{
				myToolbarsManager.Tools["ProducerCatalog"].SharedProps.Visible = true;
			}
			
			//
			if (FlagSet.AnyFlagsSet(catalogToolbarFlags, CatalogToolbarFlags.NoArchitects) || !Directory.Exists(GlobalConfig.DatabasePath))
			{
				myToolbarsManager.Tools["ArchitectCatalog"].SharedProps.Visible = false;
			}
			else
			{
				myToolbarsManager.Tools["ArchitectCatalog"].SharedProps.Visible = true;
			}
			//
			if (!myToolbarsManager.Tools["ArchitectCatalog"].SharedProps.Visible)
			{
				
				// When neither database view is reachable, the Catalog button is hidden too. This
				// method never sets it back to visible.
				if (!myToolbarsManager.Tools["ProducerCatalog"].SharedProps.Visible)
				{
					myToolbarsManager.Tools["Catalog"].SharedProps.Visible = false;
				}
			}
			//
			//

			((Infragistics.Win.UltraWinToolbars.StateButtonTool)(myToolbarsManager.Tools["Catalog"])).Checked = (activeCategory == ActiveCategory.Catalog);
			((Infragistics.Win.UltraWinToolbars.StateButtonTool)(myToolbarsManager.Tools["ProducerCatalog"])).Checked = (activeCategory == ActiveCategory.DataBase);
			((Infragistics.Win.UltraWinToolbars.StateButtonTool)(myToolbarsManager.Tools["ArchitectCatalog"])).Checked = (activeCategory == ActiveCategory.Addresses);

			//
			myToolbarsManager.Tools["fiberProductView"].SharedProps.Enabled = (activeCategory == ActiveCategory.Catalog);
			// Product search is enabled only in the Catalog view for Objects, AEC or Graphics2D,
			// and its Checked state is cleared on every refresh.
			myToolbarsManager.Tools["SearchProducts"].SharedProps.Enabled = ((activeCategory == ActiveCategory.Catalog) && onCanProductSearch());
			((Infragistics.Win.UltraWinToolbars.StateButtonTool)(myToolbarsManager.Tools["SearchProducts"])).Checked = (false);

			// The database search tools show only in the database view, and the address tools only
			// in the address view.
			myToolbarsManager.Tools["ProductSearchType"].SharedProps.Visible = (activeCategory == ActiveCategory.DataBase);
			//
			myToolbarsManager.Tools["SearchProductInDatabase"].SharedProps.Visible = (activeCategory == ActiveCategory.DataBase);
			myToolbarsManager.Tools["SearchDatabase"].SharedProps.Visible = (activeCategory == ActiveCategory.DataBase);
			//
			myToolbarsManager.Tools["SearchAdresses"].SharedProps.Visible = (activeCategory == ActiveCategory.Addresses);
			myToolbarsManager.Tools["UpdateAdresses"].SharedProps.Visible = (activeCategory == ActiveCategory.Addresses);
			myToolbarsManager.Tools["SortAdresses"].SharedProps.Visible = (activeCategory == ActiveCategory.Addresses);

			// From here on, tool clicks are handled again.
			this._suppressToolbarUpdate = false;
			//
		}

		#region Aufruf der Applikationstoolbox
		// per catologContext = standard

		private void SearchProducts()
		{
			// Unknown stays for every other category, so textures and materials do nothing here.
			CyFileType searchType = CyFileType.Unknown;

			switch (currentCategory)
			{
				case CatalogCategoryType.Objects:
				case CatalogCategoryType.AECElements:
					searchType = CyFileType.Object;
					break;
				case CatalogCategoryType.Graphics2D:
					searchType = CyFileType.Graphics2D;
					break;
			}


			if (searchType == CyFileType.Object || searchType == CyFileType.Graphics2D)
			{
				// The dialog lists the loaders registered for the chosen file type.
				CyOpenFileDialog myOpenFileDialog
				= new CyOpenFileDialog(searchType, IOManager.IORegistry[searchType].Loaders);
				//
				if (myOpenFileDialog.ShowDialog(this) == DialogResult.OK)
				{
					// The chosen file is handed to the insertion tool only when the active view is
					// an IViewMapGeo; otherwise it is dropped.
					IViewMapGeo activeViewMap = Brivelin.CyCore.Application.ActiveViewMap as IViewMapGeo;
					if (activeViewMap != null)
					{
						activeViewMap.StartInsertionTool(myOpenFileDialog.ChosenFile, IOManager.GetTypeOfFile(myOpenFileDialog.ChosenFile), 0);
					}
				}

			}

		}
		#endregion

		//
		#region Aufruf der Applikationstoolbox
		// per catologContext = DatabaseCatalog

		private void SearchAddresses()
		{
			// Looks for a form of exactly this type among MDIForm.OwnedForms. Only when none is
			// found is a new one created, subscribed and shown owned by MDIWindow, and the form is
			// focused either way.
			AddressSearchForm atdForm = null;
			foreach (Form owned in Brivelin.CyCore.Application.MDIForm.OwnedForms)
			{
				if (owned.GetType() == typeof(AddressSearchForm))
				{
					atdForm = owned as AddressSearchForm;
					break;
				}
			}

			if (atdForm == null)
			{
				atdForm = new AddressSearchForm(_addressDataFilter);
				atdForm.AddressSearchClicked += new Brivelin.CyCatalog.Addresses.AddressCatalogSearchHandler(onAddressCatalogSearchClicked);
				atdForm.Show(Brivelin.CyCore.Application.MDIWindow);
			}
			atdForm.Focus();
		}

		//

		private void SearchDatabase()
		{
			// Same reuse rule as SearchAddresses. Results come back through
			// catalogSearch_ProducerSearchClicked.
			ProducerSearchForm psfForm = null;
			// 
			foreach (Form owned in Brivelin.CyCore.Application.MDIForm.OwnedForms)
			{
				if (owned.GetType() == typeof(ProducerSearchForm))
				{
					psfForm = owned as ProducerSearchForm;
					break;
				}
			}

			if (psfForm == null)
			{
				psfForm = new ProducerSearchForm();
				psfForm.ProducerCatalogSearchClicked += new ProducerCatalogSearchHandler(catalogSearch_ProducerSearchClicked);
				psfForm.Show(Brivelin.CyCore.Application.MDIWindow);
			}
			psfForm.Focus();
		}



		//

		private void SearchProductInDatabase()
		{
			// Same reuse rule. Results come back through catalogSearch_ProductSearchClicked, which
			// also stores the filter for ProductIndex replay.
			ProductSearchForm poff = null;
			foreach (Form owned in Brivelin.CyCore.Application.MDIForm.OwnedForms)
			{
				if (owned.GetType() == typeof(ProductSearchForm))
				{
					poff = owned as ProductSearchForm;
					break;
				}
			}

			if (poff == null)
			{
				poff = new ProductSearchForm();
				poff.ProducerCatalogSearchClicked += new ProducerCatalogSearchHandler(catalogSearch_ProductSearchClicked);
				poff.Show(Brivelin.CyCore.Application.MDIWindow);
			}
			poff.Focus();
		}

		#endregion


		//
		//
		private Boolean onCanProductSearch()
		{
			// These are the categories that SearchProducts can turn into a file dialog.
			if (currentCategory == CatalogCategoryType.Objects ||
					currentCategory == CatalogCategoryType.AECElements ||
					currentCategory == CatalogCategoryType.Graphics2D)
				return true;

			return false;
		}
		//
		//
		private FileTypeDescriptionList GetFilterList()
		{
			// Maps the current category to loadable file types. Symbols2D and Backgrounds share
			// the texture types, Graphics3D uses the Language entry, and unlisted categories
			// return null.
			switch (currentCategory)
			{
				case CatalogCategoryType.Objects:
				case CatalogCategoryType.AECElements:
					return IOManager.IORegistry[CyFileType.Object].LoadableFileTypes;
				case CatalogCategoryType.Textures:
				case CatalogCategoryType.Symbols2D:
				case CatalogCategoryType.Backgrounds:
					return IOManager.IORegistry[CyFileType.Texture].LoadableFileTypes;
				case CatalogCategoryType.Materials:
					return IOManager.IORegistry[CyFileType.Material].LoadableFileTypes;
				case CatalogCategoryType.Scripts:
					return IOManager.IORegistry[CyFileType.Script].LoadableFileTypes;
				case CatalogCategoryType.Graphics2D:
					return IOManager.IORegistry[CyFileType.Graphics2D].LoadableFileTypes;
				case CatalogCategoryType.Graphics3D:
					return IOManager.IORegistry[CyFileType.Language].LoadableFileTypes;
				default:
					return null;
			}
		}
		#endregion
	
		#region InitializeComponent
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Catalog));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.OptionSet catalogOptionSet = new Infragistics.Win.UltraWinToolbars.OptionSet("rvCatalogOptionSet");
			Infragistics.Win.UltraWinToolbars.UltraToolbar catalogToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("rvCatalogToolbar");
			Infragistics.Win.UltraWinToolbars.ButtonTool upButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Up");
			Infragistics.Win.UltraWinToolbars.StateButtonTool aecButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("fiberAEC", "rvCatalogOptionSet");
			Infragistics.Win.UltraWinToolbars.StateButtonTool objectsButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Objects", "rvCatalogOptionSet");
			Infragistics.Win.UltraWinToolbars.StateButtonTool texturesButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Textures", "rvCatalogOptionSet");
			Infragistics.Win.UltraWinToolbars.StateButtonTool materialsButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Materials", "rvCatalogOptionSet");
			Infragistics.Win.UltraWinToolbars.StateButtonTool graphics2DButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Graphics2D", "rvCatalogOptionSet");
			Infragistics.Win.UltraWinToolbars.ButtonTool searchDatabaseButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SearchDatabase");
			Infragistics.Win.UltraWinToolbars.ComboBoxTool productSearchTypeComboBoxTool1 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("ProductSearchType");
			Infragistics.Win.UltraWinToolbars.ButtonTool searchProductInDatabaseButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SearchProductInDatabase");
			Infragistics.Win.UltraWinToolbars.StateButtonTool searchAdressesButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("SearchAdresses", "");
			Infragistics.Win.UltraWinToolbars.ButtonTool updateAdressesButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("UpdateAdresses");
			Infragistics.Win.UltraWinToolbars.ButtonTool sortAdressesButtonTool1 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SortAdresses");
			Infragistics.Win.UltraWinToolbars.UltraToolbar viewToolbar = new Infragistics.Win.UltraWinToolbars.UltraToolbar("rvViewToolbar");
			Infragistics.Win.UltraWinToolbars.StateButtonTool productViewButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("fiberProductView", "");
			Infragistics.Win.UltraWinToolbars.StateButtonTool searchProductsButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("SearchProducts", "");
			Infragistics.Win.UltraWinToolbars.StateButtonTool catalogButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Catalog", "");
			Infragistics.Win.UltraWinToolbars.StateButtonTool producerCatalogButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ProducerCatalog", "");
			Infragistics.Win.UltraWinToolbars.StateButtonTool architectCatalogButtonTool1 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ArchitectCatalog", "");
			Infragistics.Win.UltraWinToolbars.ButtonTool upButtonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("Up");
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool aecButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("fiberAEC", "rvCatalogOptionSet");
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool objectsButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Objects", "rvCatalogOptionSet");
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool texturesButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Textures", "rvCatalogOptionSet");
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool productViewButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("fiberProductView", "");
			Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool materialsButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Materials", "rvCatalogOptionSet");
			Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool graphics2DButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Graphics2D", "rvCatalogOptionSet");
			Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ComboBoxTool productSearchTypeComboBoxTool2 = new Infragistics.Win.UltraWinToolbars.ComboBoxTool("ProductSearchType");
			Infragistics.Win.ValueList productSearchTypeValueList = new Infragistics.Win.ValueList(0);
			Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
			Infragistics.Win.UltraWinToolbars.ButtonTool searchProductInDatabaseButtonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SearchProductInDatabase");
			Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool searchDatabaseButtonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SearchDatabase");
			Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool searchAdressesButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("SearchAdresses", "");
			Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool catalogButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("Catalog", "");
			Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool producerCatalogButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ProducerCatalog", "");
			Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool architectCatalogButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("ArchitectCatalog", "");
			Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.TextBoxTool captionTextBoxTool13 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("Capt13");
			Infragistics.Win.UltraWinToolbars.TextBoxTool captionTextBoxTool12 = new Infragistics.Win.UltraWinToolbars.TextBoxTool("Capt12");
			Infragistics.Win.UltraWinToolbars.ButtonTool updateAdressesButtonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("UpdateAdresses");
			Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.StateButtonTool searchProductsButtonTool2 = new Infragistics.Win.UltraWinToolbars.StateButtonTool("SearchProducts", "");
			Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinToolbars.ButtonTool sortAdressesButtonTool2 = new Infragistics.Win.UltraWinToolbars.ButtonTool("SortAdresses");
			Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
			this._splitterDataBase = new System.Windows.Forms.Splitter();
			this._listViewDataBase = new System.Windows.Forms.ListView();
			this.imageList16 = new System.Windows.Forms.ImageList(this.components);
			this.imageList24 = new System.Windows.Forms.ImageList(this.components);
			this._catalogTreeViewDataBase = new Brivelin.CyGUI.Controls.CatalogTreeView.CatalogTreeView(this.components);
			this.listView = new Brivelin.CyGUI.Controls.CatalogListView(this.components);
			this._addressInfo = new Brivelin.CyCatalog.Addresses.AdressDataInfoControl();
			this._dockAreaTop = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this.myToolbarsManager = new Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(this.components);
			this._dockAreaBottom = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._dockAreaLeft = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			this._dockAreaRight = new Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea();
			((System.ComponentModel.ISupportInitialize)(this.listView)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.myToolbarsManager)).BeginInit();
			this.SuspendLayout();
			// 
			// _splitterDataBase
			// 
			resources.ApplyResources(this._splitterDataBase, "_splitterDataBase");
			this._splitterDataBase.Name = "_splitterDataBase";
			this._splitterDataBase.TabStop = false;
			// 
			// _listViewDataBase
			// 
			resources.ApplyResources(this._listViewDataBase, "_listViewDataBase");
			this._listViewDataBase.Name = "_listViewDataBase";
			this._listViewDataBase.UseCompatibleStateImageBehavior = false;
			this._listViewDataBase.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listView_OnDoubleClick);
			this._listViewDataBase.SelectedIndexChanged += new System.EventHandler(this.listView_SelectedIndexChanged);
			this._listViewDataBase.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.listView_ItemDrag);
			// 
			// imageList16
			// 
			this.imageList16.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList16.ImageStream")));
			this.imageList16.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList16.Images.SetKeyName(0, "SmallImagesInfo.gif");
			this.imageList16.Images.SetKeyName(1, "SmallImagesFolder.gif");
			this.imageList16.Images.SetKeyName(2, "SmallImagesItem1.gif");
			this.imageList16.Images.SetKeyName(3, "SmallImagesItem2.gif");
			this.imageList16.Images.SetKeyName(4, "SmallImagesMaterial.gif");
			// 
			// imageList24
			// 
			this.imageList24.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList24.ImageStream")));
			this.imageList24.TransparentColor = System.Drawing.Color.Transparent;
			this.imageList24.Images.SetKeyName(0, "LargeImagesInfo.gif");
			this.imageList24.Images.SetKeyName(1, "LargeImagesFolder.gif");
			this.imageList24.Images.SetKeyName(2, "LargeImagesItem1.gif");
			this.imageList24.Images.SetKeyName(3, "LargeImagesItem2.gif");
			this.imageList24.Images.SetKeyName(4, "LargeImagesMaterial.gif");
			// 
			// _catalogTreeViewDataBase
			// 
			resources.ApplyResources(this._catalogTreeViewDataBase, "_catalogTreeViewDataBase");
			((System.Windows.Forms.TreeView)(this._catalogTreeViewDataBase)).HideSelection = false;
			this._catalogTreeViewDataBase.Name = "_catalogTreeViewDataBase";
			this._catalogTreeViewDataBase.CatalogTreeNodeDoubleClick += new Brivelin.CyGUI.Controls.CatalogTreeView.TreeNodeEventHandler(this.item12_PreviewEvent);
			this._catalogTreeViewDataBase.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.catalogTreeView12_ItemDrag);
			// 
			// listView
			// 
			this.listView.AutoUpdate = true;
			this.listView.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.listView.CatalogView = Brivelin.CyGUI.Controls.CatalogViewType.LargeItems;
			this.listView.CurrentPath = "";
			resources.ApplyResources(this.listView, "listView");
			this.listView.Name = "listView";
			this.listView.RootPath = "";
			this.listView.CurrenPathChanging += new Brivelin.CyGUI.Controls.CatalogPathEventHandler(this.onListView_CatalogPathChanging);
			this.listView.CurrenPathChanged += new Brivelin.CyGUI.Controls.CatalogPathEventHandler(this.onListView_CatalogPathChanged);
			this.listView.ItemDoubleClick += new Brivelin.CyGUI.Controls.CatalogItemEventHandler(this.onListView_ItemAction);
			this.listView.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.onListView_SearchDialogIconDragged);
			// 
			// _addressInfo
			// 
			this._addressInfo.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(204)))), ((int)(((byte)(220)))), ((int)(((byte)(240)))));
			this._addressInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			resources.ApplyResources(this._addressInfo, "_addressInfo");
			this._addressInfo.MinimumSize = new System.Drawing.Size(282, 4);
			this._addressInfo.Name = "_addressInfo";
			// 
			// _dockAreaTop
			// 
			this._dockAreaTop.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockAreaTop.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(170)))), ((int)(((byte)(200)))));
			this._dockAreaTop.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			this._dockAreaTop.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this._dockAreaTop, "_dockAreaTop");
			this._dockAreaTop.Name = "_dockAreaTop";
			this._dockAreaTop.ToolbarsManager = this.myToolbarsManager;
			// 
			// myToolbarsManager
			// 
			this.myToolbarsManager.AlwaysShowMenusExpanded = Infragistics.Win.DefaultableBoolean.True;
			appearance1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(170)))), ((int)(((byte)(200)))));
			appearance1.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(228)))), ((int)(((byte)(238)))), ((int)(((byte)(248)))));
			appearance1.BackColorDisabled = System.Drawing.Color.FromArgb(((int)(((byte)(227)))), ((int)(((byte)(235)))), ((int)(((byte)(242)))));
			appearance1.BackColorDisabled2 = System.Drawing.Color.FromArgb(((int)(((byte)(249)))), ((int)(((byte)(252)))), ((int)(((byte)(254)))));
			appearance1.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
			appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
			this.myToolbarsManager.Appearance = appearance1;
			this.myToolbarsManager.DesignerFlags = 1;
			this.myToolbarsManager.DockWithinContainer = this;
			this.myToolbarsManager.ImageSizeLarge = new System.Drawing.Size(24, 24);
			this.myToolbarsManager.ImageSizeSmall = new System.Drawing.Size(24, 24);
			this.myToolbarsManager.LockToolbars = true;
			this.myToolbarsManager.MdiMergeable = false;
			catalogOptionSet.AllowAllUp = false;
			this.myToolbarsManager.OptionSets.Add(catalogOptionSet);
			this.myToolbarsManager.ShowFullMenusDelay = 0;
			catalogToolbar.DockedColumn = 0;
			catalogToolbar.DockedRow = 0;
			objectsButtonTool1.Checked = true;
			catalogToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				upButtonTool1,
				aecButtonTool1,
				objectsButtonTool1,
				texturesButtonTool1,
				materialsButtonTool1,
				graphics2DButtonTool1,
				searchDatabaseButtonTool1,
				productSearchTypeComboBoxTool1,
				searchProductInDatabaseButtonTool1,
				searchAdressesButtonTool1,
				updateAdressesButtonTool1,
				sortAdressesButtonTool1});
			catalogToolbar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			catalogToolbar.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
			catalogToolbar.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
			catalogToolbar.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
			catalogToolbar.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.False;
			catalogToolbar.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			catalogToolbar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			resources.ApplyResources(catalogToolbar, "rvCatalogToolbar");
			viewToolbar.DockedColumn = 0;
			viewToolbar.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top;
			viewToolbar.DockedRow = 0;
			searchProductsButtonTool1.InstanceProps.IsFirstInGroup = true;
			catalogButtonTool1.InstanceProps.IsFirstInGroup = true;
			viewToolbar.NonInheritedTools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				productViewButtonTool1,
				searchProductsButtonTool1,
				catalogButtonTool1,
				producerCatalogButtonTool1,
				architectCatalogButtonTool1});
			viewToolbar.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.False;
			viewToolbar.Settings.AllowDockBottom = Infragistics.Win.DefaultableBoolean.False;
			viewToolbar.Settings.AllowDockLeft = Infragistics.Win.DefaultableBoolean.False;
			viewToolbar.Settings.AllowDockRight = Infragistics.Win.DefaultableBoolean.False;
			viewToolbar.Settings.AllowDockTop = Infragistics.Win.DefaultableBoolean.False;
			viewToolbar.Settings.AllowFloating = Infragistics.Win.DefaultableBoolean.False;
			viewToolbar.Settings.AllowHiding = Infragistics.Win.DefaultableBoolean.False;
			resources.ApplyResources(viewToolbar, "rvViewToolbar");
			this.myToolbarsManager.Toolbars.AddRange(new Infragistics.Win.UltraWinToolbars.UltraToolbar[] {
				catalogToolbar,
				viewToolbar});
			appearance2.Image = resources.GetObject("appearance2.Image");
			upButtonTool2.SharedProps.AppearancesLarge.Appearance = appearance2;
			appearance3.Image = resources.GetObject("appearance3.Image");
			upButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance3;
			upButtonTool2.SharedProps.Caption = resources.GetString("upButtonTool2.Caption");
			upButtonTool2.SharedProps.Enabled = false;
			aecButtonTool2.OptionSetKey = "rvCatalogOptionSet";
			appearance4.Image = resources.GetObject("appearance4.Image");
			aecButtonTool2.SharedProps.AppearancesLarge.Appearance = appearance4;
			appearance5.Image = resources.GetObject("appearance5.Image");
			aecButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance5;
			aecButtonTool2.SharedProps.Caption = resources.GetString("aecButtonTool2.Caption");
			objectsButtonTool2.Checked = true;
			objectsButtonTool2.OptionSetKey = "rvCatalogOptionSet";
			appearance6.Image = resources.GetObject("appearance6.Image");
			objectsButtonTool2.SharedProps.AppearancesLarge.Appearance = appearance6;
			appearance7.Image = resources.GetObject("appearance7.Image");
			objectsButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance7;
			objectsButtonTool2.SharedProps.Caption = resources.GetString("objectsButtonTool2.Caption");
			texturesButtonTool2.OptionSetKey = "rvCatalogOptionSet";
			appearance8.Image = resources.GetObject("appearance8.Image");
			texturesButtonTool2.SharedProps.AppearancesLarge.Appearance = appearance8;
			appearance9.Image = resources.GetObject("appearance9.Image");
			texturesButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance9;
			texturesButtonTool2.SharedProps.Caption = resources.GetString("texturesButtonTool2.Caption");
			appearance10.Image = resources.GetObject("appearance10.Image");
			productViewButtonTool2.SharedProps.AppearancesLarge.Appearance = appearance10;
			appearance11.Image = resources.GetObject("appearance11.Image");
			productViewButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance11;
			productViewButtonTool2.SharedProps.Caption = resources.GetString("productViewButtonTool2.Caption");
			materialsButtonTool2.OptionSetKey = "rvCatalogOptionSet";
			appearance12.Image = resources.GetObject("appearance12.Image");
			materialsButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance12;
			materialsButtonTool2.SharedProps.Caption = resources.GetString("materialsButtonTool2.Caption");
			graphics2DButtonTool2.OptionSetKey = "rvCatalogOptionSet";
			appearance13.Image = resources.GetObject("appearance13.Image");
			graphics2DButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance13;
			graphics2DButtonTool2.SharedProps.Caption = resources.GetString("graphics2DButtonTool2.Caption");
			productSearchTypeComboBoxTool2.MaxLength = 30;
			productSearchTypeComboBoxTool2.SharedProps.MaxWidth = 30;
			productSearchTypeComboBoxTool2.SharedProps.MinWidth = 20;
			productSearchTypeComboBoxTool2.SharedProps.Width = 148;
			resources.ApplyResources(productSearchTypeComboBoxTool2, "ProductSearchType");
			productSearchTypeValueList.DropDownListWidth = 148;
			productSearchTypeValueList.MaxDropDownItems = 100;
			productSearchTypeValueList.SortStyle = Infragistics.Win.ValueListSortStyle.Ascending;
			valueListItem1.DataValue = "Producers";
			resources.ApplyResources(valueListItem1, "valueListItem1");
			valueListItem1.Tag = "Producer";
			valueListItem2.DataValue = "Categories";
			resources.ApplyResources(valueListItem2, "valueListItem2");
			valueListItem2.Tag = "Categorie";
			valueListItem3.DataValue = "Types";
			resources.ApplyResources(valueListItem3, "valueListItem3");
			valueListItem3.Tag = "Type";
			productSearchTypeValueList.ValueListItems.AddRange(new Infragistics.Win.ValueListItem[] {
				valueListItem1,
				valueListItem2,
				valueListItem3});
			productSearchTypeComboBoxTool2.ValueList = productSearchTypeValueList;
			appearance14.Image = resources.GetObject("appearance14.Image");
			searchProductInDatabaseButtonTool2.SharedProps.AppearancesLarge.Appearance = appearance14;
			appearance15.Image = resources.GetObject("appearance15.Image");
			searchProductInDatabaseButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance15;
			searchProductInDatabaseButtonTool2.SharedProps.Caption = resources.GetString("searchProductInDatabaseButtonTool2.Caption");
			appearance16.Image = resources.GetObject("appearance16.Image");
			searchDatabaseButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance16;
			searchDatabaseButtonTool2.SharedProps.Caption = resources.GetString("searchDatabaseButtonTool2.Caption");
			appearance17.Image = resources.GetObject("appearance17.Image");
			searchAdressesButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance17;
			searchAdressesButtonTool2.SharedProps.Caption = resources.GetString("searchAdressesButtonTool2.Caption");
			appearance18.Image = resources.GetObject("appearance18.Image");
			catalogButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance18;
			catalogButtonTool2.SharedProps.Caption = resources.GetString("catalogButtonTool2.Caption");
			appearance19.Image = resources.GetObject("appearance19.Image");
			producerCatalogButtonTool2.SharedProps.AppearancesLarge.Appearance = appearance19;
			appearance20.Image = resources.GetObject("appearance20.Image");
			producerCatalogButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance20;
			producerCatalogButtonTool2.SharedProps.Caption = resources.GetString("producerCatalogButtonTool2.Caption");
			appearance21.Image = resources.GetObject("appearance21.Image");
			architectCatalogButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance21;
			architectCatalogButtonTool2.SharedProps.Caption = resources.GetString("architectCatalogButtonTool2.Caption");
			captionTextBoxTool13.SharedProps.Caption = resources.GetString("captionTextBoxTool13.Caption");
			captionTextBoxTool13.SharedProps.Width = 30;
			captionTextBoxTool12.SharedProps.Caption = resources.GetString("captionTextBoxTool12.Caption");
			captionTextBoxTool12.SharedProps.Width = 30;
			appearance22.Image = resources.GetObject("appearance22.Image");
			updateAdressesButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance22;
			updateAdressesButtonTool2.SharedProps.Caption = resources.GetString("updateAdressesButtonTool2.Caption");
			updateAdressesButtonTool2.SharedProps.Enabled = false;
			appearance23.Image = resources.GetObject("appearance23.Image");
			searchProductsButtonTool2.SharedProps.AppearancesLarge.Appearance = appearance23;
			appearance24.Image = resources.GetObject("appearance24.Image");
			searchProductsButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance24;
			searchProductsButtonTool2.SharedProps.Caption = resources.GetString("searchProductsButtonTool2.Caption");
			appearance25.Image = resources.GetObject("appearance25.Image");
			sortAdressesButtonTool2.SharedProps.AppearancesLarge.Appearance = appearance25;
			appearance26.Image = resources.GetObject("appearance26.Image");
			sortAdressesButtonTool2.SharedProps.AppearancesSmall.Appearance = appearance26;
			sortAdressesButtonTool2.SharedProps.Caption = resources.GetString("sortAdressesButtonTool2.Caption");
			this.myToolbarsManager.Tools.AddRange(new Infragistics.Win.UltraWinToolbars.ToolBase[] {
				upButtonTool2,
				aecButtonTool2,
				objectsButtonTool2,
				texturesButtonTool2,
				productViewButtonTool2,
				materialsButtonTool2,
				graphics2DButtonTool2,
				productSearchTypeComboBoxTool2,
				searchProductInDatabaseButtonTool2,
				searchDatabaseButtonTool2,
				searchAdressesButtonTool2,
				catalogButtonTool2,
				producerCatalogButtonTool2,
				architectCatalogButtonTool2,
				captionTextBoxTool13,
				captionTextBoxTool12,
				updateAdressesButtonTool2,
				searchProductsButtonTool2,
				sortAdressesButtonTool2});
			this.myToolbarsManager.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
			this.myToolbarsManager.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
			this.myToolbarsManager.ToolValueChanged += new Infragistics.Win.UltraWinToolbars.ToolEventHandler(this.onTBInitializeToolValueChanged);
			this.myToolbarsManager.ToolClick += new Infragistics.Win.UltraWinToolbars.ToolClickEventHandler(this.onTBInitializeToolClick);
			// 
			// _dockAreaBottom
			// 
			this._dockAreaBottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockAreaBottom.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(170)))), ((int)(((byte)(200)))));
			this._dockAreaBottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom;
			this._dockAreaBottom.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this._dockAreaBottom, "_dockAreaBottom");
			this._dockAreaBottom.Name = "_dockAreaBottom";
			this._dockAreaBottom.ToolbarsManager = this.myToolbarsManager;
			// 
			// _dockAreaLeft
			// 
			this._dockAreaLeft.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockAreaLeft.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(170)))), ((int)(((byte)(200)))));
			this._dockAreaLeft.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left;
			this._dockAreaLeft.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this._dockAreaLeft, "_dockAreaLeft");
			this._dockAreaLeft.Name = "_dockAreaLeft";
			this._dockAreaLeft.ToolbarsManager = this.myToolbarsManager;
			// 
			// _dockAreaRight
			// 
			this._dockAreaRight.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping;
			this._dockAreaRight.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(170)))), ((int)(((byte)(200)))));
			this._dockAreaRight.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right;
			this._dockAreaRight.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this._dockAreaRight, "_dockAreaRight");
			this._dockAreaRight.Name = "_dockAreaRight";
			this._dockAreaRight.ToolbarsManager = this.myToolbarsManager;
			// 
			// Catalog
			// 
			this.AllowDrop = true;
			this.Controls.Add(this._addressInfo);
			this.Controls.Add(this._listViewDataBase);
			this.Controls.Add(this._splitterDataBase);
			this.Controls.Add(this._catalogTreeViewDataBase);
			this.Controls.Add(this.listView);
			this.Controls.Add(this._dockAreaTop);
			this.Controls.Add(this._dockAreaBottom);
			this.Controls.Add(this._dockAreaLeft);
			this.Controls.Add(this._dockAreaRight);
			this.Name = "Catalog";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this.listView)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.myToolbarsManager)).EndInit();
			this.ResumeLayout(false);

		}

        #endregion

    }
}
