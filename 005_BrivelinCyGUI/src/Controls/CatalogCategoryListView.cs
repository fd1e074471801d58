/*
 * Shows catalog files in a list view whose root folder and file filter come from a catalog
 * category and an optional file-type category. Setting Category or FileTypeCategory calls
 * InternalUpdate while AutoUpdate is on. InternalUpdate finds the default path and loadable file
 * types for the category, lets a non-null file-type category replace both, then points RootPath
 * and CurrentPath at that path. GetIORegister uses the same category-then-subcategory precedence
 * to return a register without touching any view, so other controls can read files the same way.
 * InitialUpdate runs the refresh for callers that set both properties with AutoUpdate off.
 */
#region Using directives

using System.IO;
using System.ComponentModel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

#endregion

namespace Brivelin.CyGUI.Controls
	{
	[ToolboxItem( true )]
	public class CatalogCategoryListView : CatalogListView
		{
		#region Private Fields

		/// <summary>
		/// Textures matches the DefaultValue attribute on Category, and the default branches of
		/// both switches handle it together with any value they do not list.
		/// </summary>
		private CatalogCategoryType category = CatalogCategoryType.Textures;
		/// <summary>
		/// When non-null, this takes precedence over category for the path and filter in
		/// InternalUpdate and for the register in GetIORegister.
		/// </summary>
		private IFileTypeCategory subCategory = null;

		#endregion
		
		#region Initialization & Disposal

		public CatalogCategoryListView() : this( null )
			{
			}

		public CatalogCategoryListView( IContainer container ) : base( container )
			{
			}

		#endregion
		
		#region Public Properties

		[Category( "Paths" )]
		[DefaultValue( CatalogCategoryType.Textures )]
		[Browsable( true )]
		[Description( "The current category shown in this ListView." )]
		public CatalogCategoryType Category
			{
			get
				{
				return category;
				}

			set
				{
				// Assigning the value already held does not reload the list.
				if ( category != value )
					{
					category = value;
					if ( AutoUpdate )
						InternalUpdate();
					}
				}
			}

		[Category( "Paths" )]
		[DefaultValue( null )]
		[Description( "The current file-type-category shown in this ListView." )]
		[Browsable( false )]
		public IFileTypeCategory FileTypeCategory
			{
			get
				{
				return subCategory;
				}

			set
				{
				// This is a reference comparison, so assigning the same object again does not
				// refresh.
				if ( subCategory != value )
					{
					subCategory = value;
					if ( AutoUpdate )
						InternalUpdate();
					}
				}
			}

		/// <summary>
		/// The override only changes designer attributes, so paths set by InternalUpdate are not
		/// serialized into designer code.
		/// </summary>
		[Category( "Paths" )]
		[Browsable( false )]
		[Description( "The current path shown in this ListView." )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public override string CurrentPath
			{
			get
				{
				return base.CurrentPath;
				}

			set
				{
				base.CurrentPath = value;
				}
			}

		[Category( "Paths" )]
		[Browsable( false )]
		[Description( "The root path of this ListView." )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public override string RootPath
			{
			get
				{
				return base.RootPath;
				}

			set
				{
				base.RootPath = value;
				}
			}

		[Browsable( false )]
		[DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		[Description( "The IORegister of the current category/subCategory." )]
		public IORegister IORegister
			{
			get
				{
				return GetIORegister( category, subCategory );
				}
			}

		#endregion

		#region Public Static Methods

		/// <summary>
		/// Backgrounds and NormalMaps fall to the default branch and get the Texture register, and
		/// AECElements gives null unless subCategory is set. For example, Objects with a
		/// subcategory whose FileType is Material returns the Material register.
		/// </summary>
		public static IORegister GetIORegister( CatalogCategoryType category, IFileTypeCategory subCategory )
			{
			IORegister ret = null;
			
			switch ( category )
				{
				case CatalogCategoryType.Objects:
					ret = IOManager.IORegistry[CyFileType.Object];
					break;
				
				case CatalogCategoryType.AECElements:
					// Callers must handle a null register for this category.
					ret = null;
					break;
				
				case CatalogCategoryType.Materials:
					ret = IOManager.IORegistry[CyFileType.Material];
					break;
				
				case CatalogCategoryType.Projects:
					ret = IOManager.IORegistry[CyFileType.Document];
					break;
				
				case CatalogCategoryType.Graphics2D:
					ret = IOManager.IORegistry[CyFileType.Graphics2D];
					break;

				case CatalogCategoryType.Patterns:
					ret = IOManager.IORegistry[CyFileType.Pattern];
					break;	

				default:
					ret = IOManager.IORegistry[CyFileType.Texture];
					break;
				}

			if ( subCategory != null )
				{
				// Custom file types are looked up by their CustomFileTypeID instead of by
				// FileType.
				if ( subCategory.FileType == CyFileType.Custom )
					ret = IOManager.IORegistry[subCategory.CustomFileTypeID];
				else
					ret = IOManager.IORegistry[subCategory.FileType];
				}

			return ret;
			}
		#endregion

		#region InitialUpdate

		public void InitialUpdate()
			{
			InternalUpdate();
			}

		#endregion

		#region Private Methods

		private void InternalUpdate()
			{
			PathListItem pli = null;
			switch ( category )
				{
				case CatalogCategoryType.Objects:
					pli = IOManager.IORegistry[CyFileType.Object].DefaultPaths.GetDefaultPathListItem();
					FilterList = IOManager.IORegistry[CyFileType.Object].LoadableFileTypes;
					break;
				
				case CatalogCategoryType.Materials:
					pli = IOManager.IORegistry[CyFileType.Material].DefaultPaths.GetDefaultPathListItem();
					FilterList = IOManager.IORegistry[CyFileType.Material].LoadableFileTypes;
					break;

				case CatalogCategoryType.AECElements:
					// FilterList is not assigned here, so the filter from the previous category
					// stays in effect.
					pli = GlobalConfig.AECPaths.GetDefaultPathListItem();
					break;
				
				case CatalogCategoryType.Projects:
					pli = IOManager.IORegistry[CyFileType.Document].DefaultPaths.GetDefaultPathListItem();
					FilterList = IOManager.IORegistry[CyFileType.Document].LoadableFileTypes;
					break;
				
				case CatalogCategoryType.Backgrounds:
					// These categories take their path from the matching file-type category but
					// filter with the texture types. If that category is missing, pli stays null
					// and the method returns early, after the filter has already changed.
					IFileTypeCategory ftcBG = IOManager.IOCategories[ (FileTypeCategoryType)FileTypeCategoryType.Backgrounds ];
					if ( ftcBG != null )
						pli = ftcBG.DefaultPaths.GetDefaultPathListItem();
					FilterList = IOManager.IORegistry[CyFileType.Texture].LoadableFileTypes;
					break;

				case CatalogCategoryType.NormalMaps:
					IFileTypeCategory ftcNM = IOManager.IOCategories[ (FileTypeCategoryType)FileTypeCategoryType.NormalMaps ];
					if ( ftcNM != null )
						pli = ftcNM.DefaultPaths.GetDefaultPathListItem();
					FilterList = IOManager.IORegistry[CyFileType.Texture].LoadableFileTypes;
					break;

				case CatalogCategoryType.Graphics2D:
					pli = IOManager.IORegistry[CyFileType.Graphics2D].DefaultPaths.GetDefaultPathListItem();
					FilterList = IOManager.IORegistry[CyFileType.Graphics2D].LoadableFileTypes;	
					break;

				case CatalogCategoryType.Patterns:
					pli = IOManager.IORegistry[CyFileType.Pattern].DefaultPaths.GetDefaultPathListItem();
					FilterList = IOManager.IORegistry[CyFileType.Pattern].LoadableFileTypes;
					break;

				default:
					pli = IOManager.IORegistry[CyFileType.Texture].DefaultPaths.GetDefaultPathListItem();
					FilterList = IOManager.IORegistry[CyFileType.Texture].LoadableFileTypes;
					break;
				}

			if ( subCategory != null )
				{
				// The subcategory path always replaces the category path, but the filter changes
				// only when a register is found for its file type.
				pli = subCategory.DefaultPaths.GetDefaultPathListItem();
				IORegister ior;
				if ( subCategory.FileType == CyFileType.Custom )
					ior = IOManager.IORegistry[subCategory.CustomFileTypeID];
				else
					ior = IOManager.IORegistry[subCategory.FileType];
				if ( ior != null )
					FilterList = ior.LoadableFileTypes;
				}

			// With no default path, RootPath and CurrentPath keep their previous values.
			if ( pli == null )
				return;

			string path = pli.Path;

			// AutoUpdate is cleared only around the RootPath assignment and is left true
			// afterwards, even when InitialUpdate was called with it off.
			AutoUpdate = false;
			RootPath = path;
			AutoUpdate = true;

			CurrentPath = path;
			}

 		#endregion
		}
	}
