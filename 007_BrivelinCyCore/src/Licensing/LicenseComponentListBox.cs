using System;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using System.Drawing;
using System.Drawing.Drawing2D;
using Brivelin.PrilaZo;

namespace Brivelin.CyCore.Licensing
{
	/// <summary>public class LicenseComponentListBox</summary>
	public class LicenseComponentListBox :ListBox
	{
		//
		//	privat membervariables
		//
		/// <summary>License component font.</summary>
		private Font					    licenseComponentFont;
		/// <summary>Small license component font.</summary>
		private Font					    licenseComponentFontSmall;
		/// <summary>Small bold license component font.</summary>
		private Font				 	    licenseComponentFontBold;
		/// <summary>Flag indicating whether to show checkboxes.</summary>
		private bool						showCheckBoxes;
		/// <summary>Flag indicating whether the object has been disposed.</summary>
		private bool						bDisposed;

		//
		//	defines
		//
		private const int					ICON_SIZE = 48;
		/// <summary>
		/// Horizontal offset of the icon. It is also reused as the icon's vertical offset inside
		/// each row.
		/// </summary>
		private const int                   ICON_MARGIN_LEFT = 8;
		private const int					ICON_MARGIN_TOP = 5;
		/// <summary>
		/// Vertical offset of the description line. It places the description below the 12 pt name
		/// line within the 48 px row.
		/// </summary>
		private const int                   MARGIN_TOP_DESCRIPTION = 28;
		/// <summary>
		/// The check box is inset this far from both the right and the top edge of the row.
		/// </summary>
		private const int                   CHECKBOX_MARGIN = 20;

		///	<summary>Initializes a new instance of the <see cref="LicenseComponentListBox"/> class.</summary>
		public LicenseComponentListBox ()
		{
			// Without owner drawing, OnDrawItem is never called and the rows would show the item's
			// ToString text.
			this.DrawMode = DrawMode.OwnerDrawFixed;
			// The three fonts are created once per list box and released in Dispose. Drawing code
			// must not dispose them.
			this.licenseComponentFont = new Font(SecureStringCache.StringCache(82), 12, FontStyle.Bold, GraphicsUnit.Point);
			this.licenseComponentFontSmall = new Font(SecureStringCache.StringCache(82), 8, FontStyle.Regular, GraphicsUnit.Point);
			this.licenseComponentFontBold = new Font(SecureStringCache.StringCache(82), 8, FontStyle.Bold, GraphicsUnit.Point);
		}

		///	<summary>Releases the unmanaged resources used by the <see cref="LicenseComponentListBox"/> and optionally releases the managed resources.</summary>
		///	<param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
		protected override void Dispose(bool disposing) {
			// The try/finally makes base.Dispose run even if releasing a font or an item throws.
			try {
				if (!this.bDisposed) {
					if (disposing) {
						// Dispose managed resources
						if (this.licenseComponentFont != null) {
							// Dispose
							this.licenseComponentFont.Dispose();
							// Each field is set to null after disposal, so a later pass skips it.
							this.licenseComponentFont = null;
						}
						if (this.licenseComponentFontSmall != null) {
							// Dispose
							this.licenseComponentFontSmall.Dispose();
							this.licenseComponentFontSmall = null;
						}
						if (this.licenseComponentFontBold != null) {
							// Dispose
							this.licenseComponentFontBold.Dispose();
							this.licenseComponentFontBold = null;
						}
						// Dispose all ListItems
						foreach (object item in Items) {
							// check item
							LicenseComponentListBoxItem listBoxItem = item as LicenseComponentListBoxItem;
							// Entries of any other type are left alone. Items of this type are
							// owned by the list box and disposed with it.
							if (listBoxItem != null)
								// Dispose ListBoxItem
								listBoxItem.Dispose();
						}
					}

					// set flag
					this.bDisposed = true;
				}
			} finally {
				// Runs on every call, including repeated ones after bDisposed is already set.
				base.Dispose(disposing);
			}
		}

		//
		//	properties
		//
		/// <summary>Indicating whether to show checkboxes instead of licensing information.</summary>
		[Description("Indicating whether to show checkboxes instead of licensing information.")]
		[DefaultValue(false)]
		[Browsable(true)]
		public bool ShowCheckBoxes {
			get {
				return this.showCheckBoxes;
			}
			set {
				this.showCheckBoxes = value;
			}
		}

		//
		//	overidables
		//
		/// <summary>Gets or sets the height of an item in the System.Windows.Forms.ListBox.</summary>
		public override int ItemHeight {
			// The getter always returns ICON_SIZE, so every row is 48 px high. A value passed to
			// the setter reaches the base but never changes what this getter reports.
			get {
				return ICON_SIZE;
			}
			set {
				base.ItemHeight = value;
			}
		}

		/// <summary>Raises the <see ref="Control.MouseClick"/> event.</summary>
		/// <param name="e">An <see ref="EventArgs"/> that contains the event data.</param>
		protected override void OnClick(EventArgs e) {
			// base
			base.OnClick(e);
			// get selected licensing component
			LicenseComponentListBoxItem listBoxItem = this.SelectedItem as LicenseComponentListBoxItem;
			// Any click on the selected row flips ItemChecked, even when ShowCheckBoxes is false
			// and no check box is drawn.
			if (listBoxItem != null) {
				// toggle checked mode
				listBoxItem.ItemChecked = !listBoxItem.ItemChecked;
				// repaint
				this.Refresh();
			}
		}

		/// <summary>Raises the <see cref="ListControl.DrawItem"/> event.</summary>
		/// <param name="e">A <see cref="DrawItemEventArgs"/> that contains the event data.</param>
		protected override void OnDrawItem(DrawItemEventArgs e) {
			// get new graphics object
			Graphics graphics = e.Graphics;
			// check item index
			if (e.Index < 0)
				return;
			// check item index
			if (e.Index >= this.Items.Count)
				return;
			// get list box item
			LicenseComponentListBoxItem listBoxItem = this.Items[e.Index] as LicenseComponentListBoxItem;
			// For entries of another type nothing is drawn at all, not even the background.
			if (listBoxItem == null)
				return;

			// selection state
			bool selected = ((e.State & DrawItemState.Selected) == DrawItemState.Selected);

			// set to default
			bool haslicense = true;
			// check if there is license set
			if (listBoxItem.LicenseComponentDlg!= null)
			{
				// set flag to desabled license
				if(listBoxItem.LicenseComponentDlg.DisabledLicense)
				{
					// set license flag
					haslicense = false;
				}
			}

			// get repaint
			Brush backgroundBrush;
			// draw selected
			if ((selected) && haslicense)
				// set to selected color
				backgroundBrush = new LinearGradientBrush(e.Bounds, Color.FromArgb(217,226,234),Color.FromArgb(184,200,216), LinearGradientMode.Vertical);
			else
				// set to window color
				backgroundBrush = new SolidBrush(Color.White);

			// paint control
			graphics.FillRectangle(backgroundBrush, e.Bounds);
			// draw icon
			graphics.DrawImage(listBoxItem.ItemImage, ICON_MARGIN_LEFT, e.Bounds.Top + ICON_MARGIN_LEFT);
			// measure string
			SizeF nameSize = graphics.MeasureString(listBoxItem.ItemName, this.licenseComponentFont);
			// The version is drawn 5 px right of the name and shifted down to share its baseline.
			// For example, a name 20 px high and a version 13 px high put the version 7 px lower.
			SizeF versionSize = graphics.MeasureString(listBoxItem.ItemVersion, this.licenseComponentFontSmall);

			// determine drawing color
			Brush brushForProperty;
			// set to default
 			if (listBoxItem.LicenseComponentDlg!= null)
			{
				// set flag to desabled license
				if(listBoxItem.LicenseComponentDlg.DisabledLicense)
					// set to flag
 					brushForProperty = Brushes.Gray;
				else
					// set to flag
					brushForProperty = Brushes.Black;
			}
			else
				// set to flag
				brushForProperty = Brushes.Black;

			// draw item name
			graphics.DrawString(listBoxItem.ItemName, this.licenseComponentFont, brushForProperty, ICON_SIZE, e.Bounds.Top + ICON_MARGIN_TOP);
			// draw item version
			graphics.DrawString(listBoxItem.ItemVersion, this.licenseComponentFontSmall, brushForProperty, ICON_SIZE + nameSize.Width + 5, e.Bounds.Top + ICON_MARGIN_TOP + (nameSize.Height - versionSize.Height));
			// draw item description
			graphics.DrawString(listBoxItem.ItemDescription, this.licenseComponentFontSmall, brushForProperty, ICON_SIZE, e.Bounds.Top + MARGIN_TOP_DESCRIPTION);

			// check license info flag
			if (this.showCheckBoxes) {
				// get checkbox location
				Point p = new Point(e.Bounds.Right - CHECKBOX_MARGIN, e.Bounds.Top + CHECKBOX_MARGIN);
				// Evaluate CheckBoxState
				CheckBoxState state;
				// A selected row uses the Hot check box states, so selection is visible on the box
				// itself.
				if (listBoxItem.ItemChecked) {
					// Checkbox is checked
					state = selected ? CheckBoxState.CheckedHot : CheckBoxState.CheckedNormal;
				} else {
					// Checkbox is not checked
					state = selected ? CheckBoxState.UncheckedHot : CheckBoxState.UncheckedNormal;
				}
				// Draw CheckBox
				CheckBoxRenderer.DrawCheckBox(graphics, p, state);
			} else if (listBoxItem.LicenseComponent != null) {
				// license text
				string licenseInfo;
				// brush
				Brush licenseBrush;
				// check application version
				if (Application.Version.IsDemo) {
					// set format
					StringBuilder result = new StringBuilder();
					// In a demo build every component shows the demo text, whatever its own
					// licence state.
					result.Append(ResourceHelper.GetString(66));
					result.Append(Environment.NewLine);
					// set
					licenseInfo = result.ToString();
					// The blue brush may still be replaced by gray further down when the
					// component's licence is disabled.
					licenseBrush = Brushes.Blue;
				} else if (Application.Version.IsViewer) {
					// set format
					StringBuilder result = new StringBuilder();
					// Viewer builds are handled the same way as demo builds, with their own text.
					result.Append(ResourceHelper.GetString(96));
					result.Append(Environment.NewLine);
					// set
					licenseInfo = result.ToString();
					licenseBrush = Brushes.Blue;
				} else {
					// check license
					if (listBoxItem.LicenseComponent.IsLicensed && listBoxItem.LicenseComponent.TrialDaysLeft > 0) {
						// check whether the license expires soon
						if (listBoxItem.LicenseComponent.TrialDaysLeft < 15) {
							// set format
							StringBuilder result = new StringBuilder();
							// This branch is reached only when the component is licensed and
							// TrialDaysLeft is between 1 and 14. At 15 days or more the plain
							// licensed text is shown in green instead.
							result.Append(ResourceHelper.GetString("LicenseExpiringSoon"));
							result.Append(Environment.NewLine);
							// add string
							int daysLeft = Math.Abs(listBoxItem.LicenseComponent.TrialDaysLeft);
							// A single remaining day uses its own singular text, not the formatted
							// plural.
							if (daysLeft == 1) {
								result.Append(ResourceHelper.GetString(185));
							} else {
								result.Append(string.Format(ResourceHelper.GetString(152), daysLeft));
							}
							// set
							licenseInfo = result.ToString();
							// Orange marks licences that expire soon as well as unlicensed
							// components in the branch below.
							licenseBrush = Brushes.Orange;
						} else {
							// set
							licenseInfo = ResourceHelper.GetString(80);
							// set
							licenseBrush = Brushes.Green;
						}
					} else {
						// set format
						StringBuilder result = new StringBuilder();
						// Reached when the component is not licensed or has no days left.
						// TrialDaysLeft is shown unchanged, so 0 or a negative count can appear in
						// the text.
						result.Append(ResourceHelper.GetString(67));
						result.Append(Environment.NewLine);
						// add string
						int daysLeft = listBoxItem.LicenseComponent.TrialDaysLeft;
						if (daysLeft == 1) {
							result.Append(ResourceHelper.GetString(185));
						} else {
							result.Append(string.Format(ResourceHelper.GetString(152), daysLeft));
						}
						// set
						licenseInfo = result.ToString();
						licenseBrush = Brushes.Orange;
					}
				}
				// check license flag
				if (listBoxItem.LicenseComponentDlg!= null)
				{
					// set flag to desabled license
					if(listBoxItem.LicenseComponentDlg.DisabledLicense)
						// set color to gray
						licenseBrush = Brushes.Gray;
				}
				// check
				if (!string.IsNullOrEmpty(licenseInfo) && licenseBrush != null) {
					// create String format info
					StringFormat format = new StringFormat();
					// The licence text is right-aligned and anchored to the top of the row, just
					// below ICON_MARGIN_TOP.
					format.Alignment = StringAlignment.Far;
					format.LineAlignment = StringAlignment.Near;
					// create rectangle
					Rectangle r = new Rectangle(e.Bounds.Left, e.Bounds.Top + ICON_MARGIN_TOP, e.Bounds.Width, e.Bounds.Height - ICON_MARGIN_TOP);
					// draw the license information
					graphics.DrawString(licenseInfo, this.licenseComponentFontBold, licenseBrush, r, format);
				}
			}

			// cleanup
			backgroundBrush.Dispose();
		}
	}

	///	<summary>Type Specific ListBox Item.</summary>
	public class LicenseComponentListBoxItem : System.IDisposable
	{
		//
		//	privat membervariables
		//
		private Image					    licenseIcon;
		/// <summary>
		/// The strings start empty, so an item built from a null component still draws without a
		/// null string.
		/// </summary>
		private string						itemName = string.Empty;
		private string						itemDescription = string.Empty;
		private string						itemVersion = string.Empty;
		private bool						itemChecked;
		private readonly ILicenseComponent	licenseComponent;
		private readonly ILicenseComponentDialog licenseComponentDlg;
		private bool						disposed;

		///	<summary>Initializes a new instance of the <see cref="LicenseComponentListBoxItem"/> class.</summary>
		///	<param name="data">A <see cref="PlugIn.PlugInData"/> which should associated with this <see cref="LicenseComponentListBoxItem"/>.</param>
		public LicenseComponentListBoxItem(PlugIn.PlugInData data) {
			// check data
			if (data == null)
				throw new BaseArgumentNullException("data");

			// set license icon
			this.licenseIcon = ResourceHelper.LoadBitmap(2200);
			// set members
			this.itemName = data.PlugIn.Name;
			this.itemDescription = data.PlugIn.Description;
			this.itemVersion = data.PlugIn.Version;
			// Either cast yields null when the plug-in lacks that interface. The drawing code
			// checks both for null before use.
			this.licenseComponent = data.PlugIn as ILicenseComponent;
			this.licenseComponentDlg = data.PlugIn as ILicenseComponentDialog;
		}

		///	<summary>Initializes a new instance of the <see cref="LicenseComponentListBoxItem"/> class.</summary>
		///	<param name="licenseComponent">A license component which should associated with this <see cref="LicenseComponentListBoxItem"/>.</param>
		internal LicenseComponentListBoxItem(A.TA licenseComponent) {
			// check component
			if (licenseComponent == null)
				return;

            // set license icon
            this.licenseIcon = ResourceHelper.LoadBitmap(2200);
			// set members
			this.itemName = licenseComponent.Text;
			this.itemDescription = licenseComponent.ManageDescription;
			this.itemVersion = licenseComponent.Version;
			// The component is stored both as ILicenseComponent and, when it implements it, as
			// ILicenseComponentDialog.
			this.licenseComponent = licenseComponent;
			this.licenseComponentDlg = licenseComponent as ILicenseComponentDialog;
		}

		//
		//	methods
		//
		///	<summary>Prefix of the version string.</summary>
		private static readonly string licenseStr = ResourceHelper.GetString(108) + ": ";
        /// <summary>Releases resources.</summary>
        /// <param name="disposing">A <see cref="Boolean"/> that indicates whether explicit disposing has been performed.</param>
        private void Dispose(bool disposing) {
			// check flag
			if (!this.disposed) {
				// dispose component license image
				if (disposing && this.licenseIcon != null)
					// Dispose
					this.licenseIcon.Dispose();
			}

			// set flag
			this.disposed = true;
		}

		///<summary>Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.</summary>
		public void Dispose() {
			// Dispose all resources
			this.Dispose(true);
		}

		//
		//	properties
		//
		/// <summary>Gets or sets the image of the item.</summary>
		public Image ItemImage {
			get {
				return this.licenseIcon;
			}
			// The item owns its image. Assigning a new one disposes the previous image first, so
			// an image shared with other code must not be handed over here.
			set {
				// cleanup currently stored image
				if (this.licenseIcon != null)
					// Dispose
					this.licenseIcon.Dispose();
				// set new image
				this.licenseIcon = value;
			}
		}

		/// <summary>Get or sets the item's name.</summary>
		public string ItemName {
			get {
				return this.itemName;
			}
			set {
				this.itemName = value;
			}
		}

		/// <summary>Gets or sets the item's description.</summary>
		public string ItemDescription {
			get {
				return this.itemDescription;
			}
			set {
				this.itemDescription = value;
			}
		}

		/// <summary>Gets or sets the component's version.</summary>
		/// <remarks>The returned version string is prefixed by a predefined string.</remarks>
		public string ItemVersion {
			// The getter adds the licenseStr prefix but the setter stores the raw value. Writing
			// back a value read from here therefore doubles the prefix.
			get {
				return licenseStr + this.itemVersion;
			}
			set {
				this.itemVersion = value;
			}
		}

		/// <summary>Get or sets a flag indicating whether item is checked.</summary>
		public bool ItemChecked {
			get {
				return this.itemChecked;
			}
			set {
				this.itemChecked = value;
            }
		}

		/// <summary>Gets assoziated license component.</summary>
		public ILicenseComponent LicenseComponent {
			get {
				return this.licenseComponent;
			}
		}
		/// <summary>Gets assoziated license component.</summary>
		public ILicenseComponentDialog LicenseComponentDlg {
			get {
				return this.licenseComponentDlg;
			}
		}
	}


}
