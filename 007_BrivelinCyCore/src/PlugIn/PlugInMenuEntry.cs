using System;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.PlugIn;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.PlugIn
{
	/// <summary>
	/// Provides the class to store plug-in menu entry data.
	/// </summary>
	public class PlugInMenuEntry
	{
		/// <summary>
		/// Caption of plug-in menu object to add
		/// </summary>
		private string entryName = String.Empty;

		/// <summary>
		/// Category of the menu item
		/// </summary>
		private MenuCategories entryCategory = MenuCategories.Output;
		/// <summary>
		/// Sub-Category of the menu item
		/// </summary>
		private SubMenuCategories entrySubCategory = SubMenuCategories.ReportsLists;
		/// <summary>
		/// Custom-Category of the menu item
		/// </summary>
		private string customCategory = String.Empty;
		/// <summary>
		/// Custom-Sub-Category of the menu item
		/// </summary>
		private string customSubCategory = String.Empty;

		/// <summary>
		/// Event handler to call if menu entry is clicked
		/// </summary>
		private MenuEntryEventHandler entryHandler;

		/// <summary>
		/// Activation filter calling the entry handler
		/// </summary>
		private MenuEntryActivation entryActivation;

		/// <summary>
		/// Saves the required plug-in instance in this case.
		/// </summary>
		private readonly IPlugIn plugIn;

		/// <summary>
		/// Target object this entry will be shown with.
		/// </summary>
		private TypeList targetObjects;

		/// <summary>
		/// Constructor of menu entry
		/// </summary>
		/// <param name="plugIn">Required. Plug-in.</param>
		/// <param name="entryName">Required. Caption of plug-in menu item to add</param>
		/// <param name="entryCategory">Required. Category of the menu item to add</param>
		/// <param name="entrySubCategory">Required. Sub-Category of the menu item to add</param>
		/// <param name="entryHandler">Required. Event handler to call if menu entry is clicked</param>
		public PlugInMenuEntry( IPlugIn plugIn , string entryName , MenuCategories entryCategory , SubMenuCategories entrySubCategory , MenuEntryEventHandler entryHandler )
		{
			// A null name throws a null-argument exception and an empty name an out-of-range
			// exception. The plug-in is not checked and may be null.
			if ( entryName == null )
			{
				throw new BaseArgumentNullException( "entryName" );
			}
			if ( entryName == string.Empty )
			{
				throw new BaseArgumentOutOfRangeException( "entryName" );
			}
			if ( entryHandler == null )
			{
				throw new BaseArgumentNullException( "entryHandler" );
			}
			this.plugIn = plugIn;
			this.entryName = entryName;
			this.entryCategory = entryCategory;
			this.entrySubCategory = entrySubCategory;
			this.entryHandler = entryHandler;
		}

		/// <summary>
		/// Gets the containing plug-in.
		/// </summary>
		public IPlugIn PlugIn
		{
			get { return plugIn; }
		}

		/// <summary>
		/// Caption of plug-in menu object to add
		/// </summary>
		public string Name
		{
			get { return entryName; }
			set
			{
				// Null or empty values are ignored and the previous name is kept, so after
				// construction Name is never empty.
				if ( value != null && value != string.Empty )
				{
					entryName = value;
				}
			}
		}

		/// <summary>
		/// Category of the menu item to add
		/// </summary>
		public MenuCategories Category
		{
			get { return entryCategory; }
			set
			{
				entryCategory = value;
			}
		}

		/// <summary>
		/// Sub-Category of the menu item to add
		/// </summary>
		public SubMenuCategories SubCategory
		{
			get { return entrySubCategory; }
			set
			{
				entrySubCategory = value;
			}
		}

		/// <summary>
		/// Activation filter calling the entry handler
		/// </summary>
		public MenuEntryActivation Activate
		{
			get { return entryActivation; }
			set { entryActivation = value; }
		}

		/// <summary>
		/// Event handler to call if menu entry is clicked
		/// </summary>
		public MenuEntryEventHandler EventHandler
		{
			get { return entryHandler; }
			set
			{
				// A null handler is ignored, so the handler set in the constructor can be replaced
				// but never cleared.
				if ( value != null )
				{
					entryHandler = value;
				}
			}
		}

		/// <summary>
		/// Enlists the target objects this entry is allowed to appear with.
		/// </summary>
		public TypeList TargetObjects
		{
			// Null until set; the constructor does not create a list.
			get { return targetObjects; }
			set { targetObjects = value; }
		}


		/// <summary>
		/// Custom-Category of the menu item to add
		/// </summary>
		public string CustomCategory
		{
			get { return customCategory; }
			set
			{
				// Null or empty values are ignored, so once set a custom category cannot be
				// cleared back to empty.
				if ( value != null && value != string.Empty )
				{
					customCategory = value;
				}
			}
		}

		/// <summary>
		/// Custom-Sub-Category of the menu item to add
		/// </summary>
		public string CustomSubCategory
		{
			get { return customSubCategory; }
			set
			{
				if ( value != null && value != string.Empty )
				{
					customSubCategory = value;
				}
			}
		}

		/// <summary>
		/// Returns the menu entry key string.
		/// </summary>
		public string Key
		{
			get
			{
				string category;
				// CategoryOffset marks a custom category: the custom string replaces the enum name
				// in the key, and it stays empty if never set.
				if ( entryCategory == MenuCategories.PlugInDefined )
				{
					category = customCategory;
				}
				else
				{
					category = entryCategory.ToString();
				}

				string subCategory;
				if ( entrySubCategory == SubMenuCategories.PlugInDefined )
				{
					subCategory = customSubCategory;
				}
				else
				{
					subCategory = entrySubCategory.ToString();
				}
				// Parts are joined without a separator. For example, category Output, sub-category
				// ReportsLists and name "Print" give "OutputReportsListsPrint".
				return string.Format( "{0}{1}{2}" , category , subCategory , entryName );
			}
		}

	}
}
