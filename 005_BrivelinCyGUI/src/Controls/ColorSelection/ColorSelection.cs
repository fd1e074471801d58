using System;
using System.Data;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using System.Reflection;

using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win;

namespace Brivelin.CyGUI.Controls.ColorSelection
{
	#region WelneRelColorListBox
	/// <summary>
	/// A base class used to declare a ListBox that holds colors to select.
	/// </summary>
	internal abstract class WelneRelColorListBox :
		System.Windows.Forms.ListBox
	{
		#region Member Variables
		/// <summary>
		/// Holds additional event handlers that fire when a color is selected.
		/// </summary>
		private ColorChangedEventHandler colorChanged;
		#endregion

		#region Constructors and Destructors
		/// <summary>
		/// The designer and DrawMode setter are both funnelled here, so item drawing always goes
		/// through OnDrawItem below with a fixed item height.
		/// </summary>
		public WelneRelColorListBox()
		{
			// We only support OwnerDrawFixed, Item heights are passed in to the OnDrawItem event arguments
			// and we do not allow the developer to fiddle with that
			//
			this.DrawMode = DrawMode.OwnerDrawFixed;
		}
		#endregion

		#region Events
		/// <summary>
		/// This event is raised when the color changes
		/// </summary>
		public event ColorChangedEventHandler ColorChanged
		{
			add 
			{
				// Lock-free subscription: build the new delegate list from a snapshot and publish
				// it only if no other thread changed the field meanwhile, otherwise retry with the
				// fresh value.
				ColorChangedEventHandler tempColorChanged = colorChanged;
				ColorChangedEventHandler oldColorChanged;

				do
				{
					oldColorChanged = tempColorChanged;
					ColorChangedEventHandler newColorChanged = (ColorChangedEventHandler)Delegate.Combine(oldColorChanged, value);
					// CompareExchange returns the value it found; if that differs from the
					// snapshot, another add or remove won the race and the loop repeats.
					tempColorChanged = System.Threading.Interlocked.CompareExchange(ref colorChanged, newColorChanged, oldColorChanged);
				} while (tempColorChanged != oldColorChanged);
			}
			remove 
			{
				// Same compare-and-swap loop as add, using Delegate.Remove; removing a handler
				// that was never added leaves the list unchanged.
				ColorChangedEventHandler tempColorChanged = colorChanged;
				ColorChangedEventHandler oldColorChanged;

				do
				{
					oldColorChanged = tempColorChanged;
					ColorChangedEventHandler newColorChanged = (ColorChangedEventHandler)Delegate.Remove(oldColorChanged, value);
					tempColorChanged = System.Threading.Interlocked.CompareExchange(ref colorChanged, newColorChanged, oldColorChanged);
				} while (tempColorChanged != oldColorChanged);
			}
		}
		#endregion

		#region Properties
		/// <summary>
		/// Not to be used. Only owner drawn and fixed item height are supported.
		/// </summary>
		[Browsable(false)]
		public new DrawMode DrawMode
		{
			get 
			{
				return base.DrawMode;
			}
			set 
			{
				// Any value assigned is ignored and OwnerDrawFixed is forced, so the designer
				// cannot switch the list to normal or variable-height drawing.
				base.DrawMode = DrawMode.OwnerDrawFixed;
			}
		}
		/// <summary>
		/// Hides Items from the Property Grid
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public new System.Windows.Forms.ListBox.ObjectCollection Items
		{
			get {return base.Items;}
		}
		#endregion
		#region Virtual Method Implementations
		/// <summary>
		/// Draws the colors in the listbox
		/// </summary>
		/// <param name="e"></param>
		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			base.OnDrawItem(e);

			// Index is -1 when the list is empty or draws with no item, and there is then no color
			// to read.
			if (e.Index > -1)
			{
				// Draw the background of the listbox item
				//
				e.DrawBackground();

				// Draw a square filled with the color of the element in the listbox item area
				//
				Rectangle aRect = new Rectangle(e.Bounds.Left + 3, e.Bounds.Top + 2, (ItemHeight * 3) / 2, e.Bounds.Height - 5);
				Color foreColor = Color.Empty;

				if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
				{
					foreColor = System.Drawing.SystemColors.HighlightText;
				}
				else 
				{
					foreColor = this.ForeColor;
				}

				// Every item is expected to be a boxed Color; anything else added to Items makes
				// this cast throw during painting.
				Color itemColor = (Color)Items[e.Index];

				using(Brush buffBrush = new SolidBrush(itemColor))
				{
					// Fill the square with the color value that we selected
					//
					e.Graphics.FillRectangle(buffBrush, aRect);
				}

				// Draw a border around the little square, which we're doing if the item is not selected
				//
				if ((e.State & DrawItemState.Selected) != DrawItemState.Selected)
				{
					using(Pen buffPen = new Pen(e.ForeColor))
					{
						e.Graphics.DrawRectangle(buffPen, aRect);
					}
				}

				// Draw the color name on the item
				//
				using(Brush textBrush = new SolidBrush(e.ForeColor))
				{
					string colorName;

					// Colors built from raw values have no name, so they are shown as their R,G,B
					// components, for example "12,200,64"; alpha is not shown.
					if (itemColor.IsNamedColor || itemColor.IsSystemColor)
						colorName = itemColor.Name;
					else
						colorName = String.Format("{0},{1},{2}", itemColor.R, itemColor.G, itemColor.B);

					e.Graphics.DrawString(colorName, this.Font, textBrush, aRect.Right + 2, e.Bounds.Top);
				}

				// Draw focus around item if it is the one that is focused on
				//
				e.DrawFocusRectangle();
			}
		}

		/// <summary>
		/// Invoked when the selected color in the listbox changes
		/// </summary>
		/// <param name="e"></param>
		protected override void OnSelectedIndexChanged(EventArgs e)
		{
			base.OnSelectedIndexChanged (e);

			// Every index change, including the reset to -1 done by the parent control, raises
			// ColorChanged.
			OnSelectedColorChanged();
		}

		/// <summary>
		/// Catches presses on the return key and fires the ColorChanged event
		/// </summary>
		/// <param name="e"></param>
		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			switch(e.KeyChar)
			{
				// Enter re-raises ColorChanged for the current item even when the selection did
				// not move, letting the user confirm a color by keyboard.
				case '\r':
					OnSelectedColorChanged();
					e.Handled = true;
					break;
			}

			base.OnKeyPress(e);
		}
		#endregion

		#region Methods
		/// <summary>
		/// Fires the ColorChanged event.
		/// </summary>
		private void OnSelectedColorChanged()
		{
			if (this.colorChanged != null)
			{
				// With no selection the event carries Color.Empty rather than null, since Color is
				// a value type.
				colorChanged(this, new ColorChangedEventArgs(((SelectedItem != null) ? (Color)SelectedItem : Color.Empty)));
			}
		}
		#endregion
	}

	#endregion

	#region WelneRelKnownColors
	/// <summary>
	/// A collection of commonly used colors. Colors are kept as members of this structure
	/// in a .NET Color array, and changes are saved through Brivelin.CyUtil.Configuration. 
	/// This class is not meant to be exposed to users as it uses the underlying .NET Color structure.
	/// </summary>
	internal class WelneRelKnownColors
	{
		#region Member Variables
		/// <summary>
		/// This holds our types colors
		/// </summary>
		private static ArrayList _Colors;

		/// <summary>
		/// This holds our custom colors
		/// </summary>
		private static ArrayList _Custom;

		/// <summary>
		/// This holds our color table
		/// </summary>
		private static ArrayList _ColorTable;

		/// <summary>
		/// The size of our known colors array
		/// </summary>
		public static int COLOR_COUNT = 32;
		#endregion


		#region Constructors and Destructors
		private WelneRelKnownColors()
		{
		}

		/// <summary>
		/// Creates and Initializes this class
		/// </summary>
		static WelneRelKnownColors()
		{
			_Colors = GetColorsFromConfiguration();
			_Custom = GetCustomColors(typeof(Color));
			_ColorTable = GetCustomColors(typeof(SystemColors));
		}
		#endregion

		#region Properties
		/// <summary>
		/// All the colors currently stored in the known colors configuration
		/// </summary>
		public static object[] Colors()
		{
			// Returns a copy, so callers can fill a list box without being able to change the
			// stored favourites.
			return (object[])_Colors.ToArray(typeof(object));
		}

		/// <summary>
		/// Returns all the colors in the SystemColors table in .NET
		/// </summary>
		public static object[] ColorTable()
		{
			return (object[])_ColorTable.ToArray(typeof(object));
		}

		/// <summary>
		/// Returns all named colors in the requested order
		/// </summary>
		public static object[] CustomColors(ColorSorting sorting)
		{
			// We want to copy our new custom color source and create a new array so we don't have to worry about modifications to it outside this class
			//
			ArrayList sortedCustomColorsArrayList = new ArrayList(_Custom);

			switch (sorting)
			{
				case ColorSorting.ByHue: 
					sortedCustomColorsArrayList.Sort(new WelneRelColorSortByHue());
					break;
				case ColorSorting.ByName:
					sortedCustomColorsArrayList.Sort(new WelneRelColorSortByName());
					break;
				// Any other sorting value keeps the order in which reflection returned the
				// properties.
				default:
					break;
			}

			return (object[])sortedCustomColorsArrayList.ToArray(typeof(object));
		}

		#endregion

		#region Methods
		/// <summary>
		/// Sets a color and saves it in the configuration
		/// </summary>
		/// <param name="index"></param>
		/// <param name="color"></param>
		public static void SetColor(int index, Color color)
		{
			// Define some bounds
			//
			if (index < 0 || index >= COLOR_COUNT)
				return;

			// Update our color array
			//
			_Colors[index] = color;

			// Update our storage in the configuration
			//
			Brivelin.PrilaZo.Configuration.CyConfigCategory knownColorsCategory = Brivelin.PrilaZo.GlobalConfig.Categories["KnownColors", true];

			// Check if values are null
			//
			if (knownColorsCategory != null)
			{
				Brivelin.PrilaZo.Configuration.CyConfigOption aConfigOption = knownColorsCategory.Options[String.Format("C{0}",index), true];
				if (aConfigOption != null)
				{
					aConfigOption.Value = color;
					bool result = Brivelin.PrilaZo.GlobalConfig.UserConfig.PersistChanges();
				}
			}
		}
		/// <summary>
		/// Collects the static Color properties of a type, types are System.Color and System.SystemColors
		/// </summary>
		/// <param name="colorType"></param>
		/// <returns></returns>
		private static ArrayList GetCustomColors(Type colorType)
		{
			// Only properties whose type is exactly Color are kept, which skips other statics such
			// as Color.Empty's sibling members that are not colors.
			Type baseColorType = typeof(Color);

			// Load the public static properties of the type
			//
			PropertyInfo[] properties = colorType.GetProperties(BindingFlags.Static | BindingFlags.Public);
			ArrayList colors = new ArrayList();

			// Find color properties and store them
			//
			foreach (PropertyInfo property in properties)
			{
				if (property.PropertyType.Equals(baseColorType))
				{
					// Static properties need no instance; the argument passed here is not used for
					// a static getter.
					Color color = (Color)property.GetValue(colorType, null);
					colors.Add(color);
				}
			}

			return colors;
		}

		/// <summary>
		/// Retrieve a list of colors from our configuration settings
		/// </summary>
		/// <returns></returns>
		private static ArrayList GetColorsFromConfiguration()
		{
			ArrayList colorsList = new ArrayList();
			// Unlike SetColor, this lookup does not ask for creation, so a fresh configuration
			// results in a null category and all-white favourites.
			Brivelin.PrilaZo.Configuration.CyConfigCategory knownColorsCategory = Brivelin.PrilaZo.GlobalConfig.Categories["KnownColors"];
			Brivelin.PrilaZo.Configuration.CyConfigOption knownColor;

			for (int i = 0; i < COLOR_COUNT; i++)
			{
				knownColor = null;
				if (knownColorsCategory != null)
				{
					knownColor = knownColorsCategory.Options[String.Format("C{0}",i)] as Brivelin.PrilaZo.Configuration.CyConfigOption;
				}
				if (knownColor != null && knownColor.Value != null)
				{
					// The stored value is added as it is, without checking it is a Color; the list
					// box later casts every item to Color when drawing.
					colorsList.Add(knownColor.Value);
				}
				else
				{
					colorsList.Add(Color.White);
				}
			}

			return colorsList;
		}
		#endregion
	}

	#endregion

	#region WelneRelColorControl
	/// <summary>
	/// A control that lets the user select from three different sources: Known Colors, Named Colors, and
	/// System Colors.
	/// </summary>
	[ToolboxItem(true)]
	[DefaultEvent("ColorChanged")]
	internal class WelneRelColorControl :
		System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.Panel panel1;
		private Infragistics.Win.UltraWinTabControl.UltraTabControl ultraTabControl2;
		private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage2;
		private System.Windows.Forms.ContextMenu knownColorIndexMenu; //--For changing a known color

		//Colors tab container
		private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl1;
		private WelneRelKnownColorsListBox kownColorsListBox;

        //Named Colors tab container
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl2;
		private WelneRelNamedColorsListBox namedColorsListBox;

        //System colors tab container
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl3;
		private WelneRelSystemColorsListBox systemColorsListBox;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

		/// <summary>
		/// Holds event handlers for when a user selects a color.
		/// </summary>
		private ColorChangedEventHandler colorChanged;

		/// <summary>
		/// Default to white
		/// </summary>
		private Color selectedColor = Color.White;

		/// <summary>
		/// Set to true when ColorProperty is changed by user via code
		/// </summary>
		private bool colorPropertySet;

		#region Constructors and Destructors
		/// <summary>
		/// Creates and Initializes the WelneRelColorControl
		/// </summary>
		public WelneRelColorControl()
		{
			// The list boxes exist only after this call, so handlers are attached afterwards.
			this.InitializeComponents();

			// Handle Known Colors Changes
			//
			kownColorsListBox.ColorChanged += new ColorChangedEventHandler(HandleColorChanged);

			// Handle Named Colors Changes
			//
			namedColorsListBox.ColorChanged += new ColorChangedEventHandler(HandleColorChanged);

			// Handle System Colors Changes
			//
			systemColorsListBox.ColorChanged += new ColorChangedEventHandler(HandleColorChanged);

			// Handle any Known Color color changes
			//
			this.knownColorIndexMenu = new System.Windows.Forms.ContextMenu();
			// The menu is built here but only attached to the favourites list while one of its
			// items is selected, see HandleColorChanged.
			MenuItem addColor = this.knownColorIndexMenu.MenuItems.Add(
				Brivelin.CyGUI.ResourceHelper.GetString("cmidUseNewColor"), 
				new EventHandler(HandleUseColorFromMenu));
		}

		#endregion
		#region Events
		/// <summary>
		/// This event is firs when color changes in the control
		/// </summary>
		[Description("Event fired when user changes or selects a color."), Category("Behavior")]
		public event ColorChangedEventHandler ColorChanged
		{
			// Same compare-and-swap subscription loop as in WelneRelColorListBox.
			add 
			{
				ColorChangedEventHandler tempColorChanged = colorChanged;
				ColorChangedEventHandler oldColorChanged;

				do
				{
					oldColorChanged = tempColorChanged;
					ColorChangedEventHandler newColorChanged = (ColorChangedEventHandler)Delegate.Combine(oldColorChanged, value);
					tempColorChanged = System.Threading.Interlocked.CompareExchange(ref colorChanged, newColorChanged, oldColorChanged);
				} while (tempColorChanged != oldColorChanged);
			}
			remove 
			{
				ColorChangedEventHandler tempColorChanged = colorChanged;
				ColorChangedEventHandler oldColorChanged;

				do
				{
					oldColorChanged = tempColorChanged;
					ColorChangedEventHandler newColorChanged = (ColorChangedEventHandler)Delegate.Remove(oldColorChanged, value);
					tempColorChanged = System.Threading.Interlocked.CompareExchange(ref colorChanged, newColorChanged, oldColorChanged);
				} while (tempColorChanged != oldColorChanged);
			}
		}
		#endregion
		#region Properties

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Removing a freshly created delegate works because delegates to the same method
				// on the same target compare equal.
				kownColorsListBox.ColorChanged -= new ColorChangedEventHandler(HandleColorChanged);
				namedColorsListBox.ColorChanged -= new ColorChangedEventHandler(HandleColorChanged);
				systemColorsListBox.ColorChanged -= new ColorChangedEventHandler(HandleColorChanged);

				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Methods
		/// <summary>
		/// This is the main property, if the user sets this property the listboxes will be set 
		/// accordingly and so will the internal selected color property
		/// </summary>
		public Color SelectedColor
		{
			get
			{
				return this.selectedColor;
			}
			set
			{
				// While this flag is set, HandleColorChanged records the color but does not
				// forward the events caused by the resets and selection below to subscribers.
				this.colorPropertySet = true;

				// Reset the selection in all listboxes
				//
				this.kownColorsListBox.SelectedIndex = -1;
				this.namedColorsListBox.SelectedIndex = -1;
				this.systemColorsListBox.SelectedIndex = -1;

				// Select the color in the listbox matching its kind
				// 
				if (value.IsSystemColor)
				{
					// Switch Tabs and select
					//
					this.ultraTabControl2.SelectedTab = this.ultraTabPageControl3.Tab;
					// Selecting by value needs an equal Color in the list; if none matches,
					// nothing is selected on that tab but the value is still stored below.
					this.systemColorsListBox.SelectedItem = value;
				}
				else if (value.IsNamedColor)
				{
					// Switch tabs and select
					//
					this.ultraTabControl2.SelectedTab = this.ultraTabPageControl2.Tab;
					this.namedColorsListBox.SelectedItem = value;
				}
				else
				{
					// Switch to Known Color tab and select
					//
					this.ultraTabControl2.SelectedTab = this.ultraTabPageControl1.Tab;
					this.kownColorsListBox.SelectedItem = value;
				}

				// Save it for later access
				//
				this.selectedColor = value;
				this.colorPropertySet = false;
			}
		}

		/// <summary>
		/// Sort order of the named colors listbox
		/// </summary>
		[Category("Appearance"), DefaultValue(ColorSorting.ByName), Description("Sort order for colors in the named colors listbox.")]
		public ColorSorting SortOrder
		{
			get
			{
				return this.namedColorsListBox.SortOrder;
			}
			set
			{
				// Setting the order rebuilds the named list, which drops its current selection.
				this.namedColorsListBox.SortOrder = value;
			}
		}
		#endregion

		#endregion
		#region Designer Stuff
		/// <summary>
		/// Create our tab control
		/// </summary>
		private void InitializeComponents()
		{
			// Texts, sizes and tab captions come from the control's resource file under the names
			// given below.
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WelneRelColorControl));

			this.panel1 = new System.Windows.Forms.Panel();
			this.ultraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.kownColorsListBox = new Brivelin.CyGUI.Controls.ColorSelection.WelneRelKnownColorsListBox();
			this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.namedColorsListBox = new Brivelin.CyGUI.Controls.ColorSelection.WelneRelNamedColorsListBox();
			this.ultraTabPageControl3 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
			this.systemColorsListBox = new Brivelin.CyGUI.Controls.ColorSelection.WelneRelSystemColorsListBox();
			this.ultraTabControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
			this.ultraTabSharedControlsPage2 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
			this.ultraTabPageControl1.SuspendLayout();
			this.ultraTabPageControl2.SuspendLayout();
			this.ultraTabPageControl3.SuspendLayout();
			this.panel1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ultraTabControl2)).BeginInit();
			this.ultraTabControl2.SuspendLayout();
			this.SuspendLayout();
			// 
			// ultraTabPageControl1
			// 
			this.ultraTabPageControl1.Controls.Add(this.kownColorsListBox);
			resources.ApplyResources(this.ultraTabPageControl1, "ultraTabPageControl1");
			this.ultraTabPageControl1.Name = "ultraTabPageControl1";
			// 
			// kownColorsListBox
			// 
			this.kownColorsListBox.BackColor = System.Drawing.SystemColors.Window;
			this.kownColorsListBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.kownColorsListBox, "kownColorsListBox");
			this.kownColorsListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.kownColorsListBox.Name = "kownColorsListBox";
			// 
			// ultraTabPageControl2
			// 
			this.ultraTabPageControl2.Controls.Add(this.namedColorsListBox);
			resources.ApplyResources(this.ultraTabPageControl2, "ultraTabPageControl2");
			this.ultraTabPageControl2.Name = "ultraTabPageControl2";
			// 
			// namedColorsListBox
			// 
			this.namedColorsListBox.BackColor = System.Drawing.SystemColors.Window;
			this.namedColorsListBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.namedColorsListBox, "namedColorsListBox");
			this.namedColorsListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.namedColorsListBox.Name = "namedColorsListBox";
			this.namedColorsListBox.SortOrder = Brivelin.CyGUI.Controls.ColorSelection.ColorSorting.ByName;
			// 
			// ultraTabPageControl3
			// 
			this.ultraTabPageControl3.Controls.Add(this.systemColorsListBox);
			resources.ApplyResources(this.ultraTabPageControl3, "ultraTabPageControl3");
			this.ultraTabPageControl3.Name = "ultraTabPageControl3";
			// 
			// systemColorsListBox
			// 
			this.systemColorsListBox.BackColor = System.Drawing.SystemColors.Window;
			this.systemColorsListBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.systemColorsListBox, "systemColorsListBox");
			this.systemColorsListBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.systemColorsListBox.Name = "systemColorsListBox";
			// 
			// panel1
			// 
			this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.panel1.Controls.Add(this.ultraTabControl2);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// ultraTabControl2
			// 
			this.ultraTabControl2.Controls.Add(this.ultraTabSharedControlsPage2);
			this.ultraTabControl2.Controls.Add(this.ultraTabPageControl1);
			this.ultraTabControl2.Controls.Add(this.ultraTabPageControl2);
			this.ultraTabControl2.Controls.Add(this.ultraTabPageControl3);
			resources.ApplyResources(this.ultraTabControl2, "ultraTabControl2");
			this.ultraTabControl2.Name = "ultraTabControl2";
			this.ultraTabControl2.SharedControlsPage = this.ultraTabSharedControlsPage2;
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			ultraTab3.TabPage = this.ultraTabPageControl1;
			resources.ApplyResources(ultraTab3, "ultraTab3");
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			ultraTab2.TabPage = this.ultraTabPageControl2;
			resources.ApplyResources(ultraTab2, "ultraTab2");
			Infragistics.Win.UltraWinTabControl.UltraTab ultraTab4 = new Infragistics.Win.UltraWinTabControl.UltraTab();
			ultraTab4.TabPage = this.ultraTabPageControl3;
			resources.ApplyResources(ultraTab4, "ultraTab4");
			this.ultraTabControl2.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
																									   ultraTab3,
																									   ultraTab2,
																									   ultraTab4});
			// 
			// ultraTabSharedControlsPage2
			// 
			resources.ApplyResources(this.ultraTabSharedControlsPage2, "ultraTabSharedControlsPage2");
			this.ultraTabSharedControlsPage2.Name = "ultraTabSharedControlsPage2";
			// 
			// WelneRelColorControl
			// 
			this.Controls.Add(this.panel1);
			this.Name = "WelneRelColorControl";
			resources.ApplyResources(this, "$this");
			this.ultraTabPageControl1.ResumeLayout(false);
			this.ultraTabPageControl2.ResumeLayout(false);
			this.ultraTabPageControl3.ResumeLayout(false);
			this.panel1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ultraTabControl2)).EndInit();
			this.ultraTabControl2.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
		

		/// <summary>
		/// Moves focus to the next control in tab order, wrapping around and including nested
		/// controls.
		/// </summary>
		private void MoveOnFromListBox(object sender, EventArgs e)
		{
			this.SelectNextControl((System.Windows.Forms.Control)sender, true, true, true, true);
		}

		/// <summary>
		/// Invoked when a new color has been selected or typed in
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected virtual void HandleColorChanged(object sender, ColorChangedEventArgs e)
		{
			// Every list reports here, so the last list to change wins, including the Color.Empty
			// sent when a list loses its selection.
			this.selectedColor = e.CurrentColor;

			// If this is our known color, enable our known color context menu.
			//
			if ( (sender == this.kownColorsListBox) && (this.kownColorsListBox.SelectedItem != null))
				this.kownColorsListBox.ContextMenu = this.knownColorIndexMenu;
			else
				this.kownColorsListBox.ContextMenu = null;


			// Notify people that have subscribed to the ColorChanged event
			//
			if (this.colorPropertySet == false && colorChanged != null)
			{
				colorChanged(sender, e);
			}
		}

		/// <summary>
		/// Changes the currently selected color on the known colors listbox
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void HandleUseColorFromMenu(Object sender, EventArgs e)
		{
			if (this.kownColorsListBox != null)
			{
				if (this.kownColorsListBox.SelectedItem != null)
				{
					using (ColorDialog aColorDialog = new ColorDialog())
					{
					aColorDialog.Color = (Color)this.kownColorsListBox.SelectedItem;

					if (aColorDialog.ShowDialog() == DialogResult.OK)
					{
						// Override the color at this index with the selected index
						//
						WelneRelKnownColors.SetColor(this.kownColorsListBox.SelectedIndex, aColorDialog.Color);

						// Update interface
						//
						this.kownColorsListBox.Items[this.kownColorsListBox.SelectedIndex] = aColorDialog.Color;
						this.kownColorsListBox.SelectedItem = this.kownColorsListBox.Items[this.kownColorsListBox.SelectedIndex];
						this.kownColorsListBox.Invalidate();
					}
					}
				}
			}
		}
	}
	#endregion
}
