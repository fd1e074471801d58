using System.Windows.Forms;
using System.ComponentModel;
using System.Resources;

using Brivelin.CyCore;
using Brivelin.CyGUI.Controls;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Image combo box specific for selecting the preview display mode.
    /// </summary>
    public class DisplayModeComboBox : ImageComboBox, ISupportInitialize
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="DisplayModeComboBox"/> class.
        /// </summary>
        public DisplayModeComboBox()
        {
        }

        // ISupportInitialize implementation
        
        /// <summary>
        /// Signals the <see cref="ImageComboBox"/> object that initialization is starting.
        /// </summary>
        public void BeginInit()
        {
        }

        /// <summary>
        /// Signals the <see cref="ImageComboBox"/> object that initialization is complete.
        /// </summary>
        public void EndInit()
        {
            // Items are built only once designer initialization ends, so setting SelectedMode
            // before that finds no matching item.
            Build();
        }

        /// <summary>
        /// Gets or sets the display mode.
        /// </summary>
        /// <value>
        /// One of the <see cref="DisplayMode"/> enumeration values.
        /// </value>
        public DisplayMode SelectedMode
        {
            get
            {
                // With no selection, Default is reported, so no selection and an explicit Default
                // read back the same.
                if (this.SelectedIndex >= 0)
                {
                    DisplayMode dispMode = (DisplayMode)((this.SelectedItem as ImageComboBoxItem).Tag);
                    return dispMode;
                }

                return DisplayMode.FullFeatured;
            }
            set
            {
                foreach (object item in this.Items)
                {
                    ImageComboBoxItem comboItem = item as ImageComboBoxItem;

                    // Assumes every item is an ImageComboBoxItem with a DisplayMode tag; any other
                    // item throws here.
                    if (value == (DisplayMode)comboItem.Tag)
                    {
                        this.SelectedItem = item;
                        return;
                    }
                }

                // A mode with no matching item clears the selection instead of keeping the
                // previous one.
                this.SelectedIndex = -1;
            }
        }

        // helper methods
        private void Build()
        {
            // Clearing first keeps the items from being duplicated if EndInit runs more than once.
            this.Items.Clear();
            ImageComboBoxItem item = new ImageComboBoxItem(ResourceHelper.GetString("DisplayMode_Default"), ResourceHelper.LoadBitmap("Brivelin.CyCore.Resources.Settings.PreviewDisplayModeDefault.bmp"));
            item.Tag = DisplayMode.FullFeatured;

            this.Items.Add(item);

            item = new ImageComboBoxItem(ResourceHelper.GetString("DisplayMode_Rasterized"), ResourceHelper.LoadBitmap("Brivelin.CyCore.Resources.Settings.PreviewDisplayModeRasterized.bmp"));
            item.Tag = DisplayMode.Rasterized;

            int idxRasterized = this.Items.Add(item);

            item = new ImageComboBoxItem(ResourceHelper.GetString("DisplayMode_RasterizedFull"), ResourceHelper.LoadBitmap("Brivelin.CyCore.Resources.Settings.PreviewDisplayModeRasterizedFull.bmp"));
            item.Tag = DisplayMode.RasterizedFull;

            int idxRstrFull = this.Items.Add(item);

            item = new ImageComboBoxItem(ResourceHelper.GetString("DisplayMode_Wireframe"), ResourceHelper.LoadBitmap("Brivelin.CyCore.Resources.Settings.PreviewDisplayModeWireframe.bmp"));
            item.Tag = DisplayMode.Wire;

            this.Items.Add(item);

            item = new ImageComboBoxItem(ResourceHelper.GetString("DisplayMode_Outline"), ResourceHelper.LoadBitmap("Brivelin.CyCore.Resources.Settings.PreviewDisplayModeOutline.bmp"));
            item.Tag = DisplayMode.Outline;

            int idxOutline = this.Items.Add(item);
        }
    }
}
