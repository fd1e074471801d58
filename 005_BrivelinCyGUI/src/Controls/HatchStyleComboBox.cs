/*
 * A drop-down list whose items are HatchStyle values, each row painted as its pattern in black
 * with no text. The list is filled only through ISupportInitialize: BeginInit clears it and
 * EndInit adds every value of the enum. Code that creates the control outside the designer must
 * call both before any styles appear. SelectedHatchStyle reads and writes the selection as a
 * HatchStyle.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls
{
    /// <summary> 
    /// A combo box listing all hatch styles, each drawn as its pattern.
    /// </summary>
    [ToolboxItem(true)]
    [ToolboxBitmap(typeof(HatchStyleComboBox), "Brivelin.CyGUI.Controls.HatchStyleComboBox.bmp")]
    public class HatchStyleComboBox : System.Windows.Forms.ComboBox, System.ComponentModel.ISupportInitialize
    {

        public HatchStyleComboBox()
        {
            DropDownStyle = ComboBoxStyle.DropDownList;
            // Owner drawing routes every row through OnDrawItem, and the drop-down-list style
            // allows only listed values to be chosen.
            DrawMode = DrawMode.OwnerDrawVariable;
        }

        public void BeginInit()
        {
            this.Items.Clear();
        }

        public void EndInit()
        {
            AddHatchStyleItems();
        }

        private void AddHatchStyleItems()
        {
            // The items are the boxed enum values themselves, so SelectedItem casts straight back
            // to HatchStyle.
            foreach (HatchStyle patternValue in System.Enum.GetValues(typeof(HatchStyle)))
            {
                int index = this.Items.Add(patternValue);
            }
        }
        #region Properties
        [Browsable(false)]
        [DefaultValue(typeof(System.Drawing.Drawing2D.HatchStyle), "BackwardDiagonal")]
        [Description("Retrieves the currently selected HatchStyle.")]
        public System.Drawing.Drawing2D.HatchStyle SelectedHatchStyle
        {
            get
            {
                // With nothing selected, for instance before EndInit, BackwardDiagonal is
                // returned, matching the DefaultValue.
                if (this.SelectedItem == null)
                {
                    return HatchStyle.BackwardDiagonal;
                }
                return (HatchStyle) this.SelectedItem;
            }
            set
            {
                // Assigns only when the selection differs, avoiding a redundant selection change.
                if (this.SelectedItem == null || (HatchStyle) this.SelectedItem != value)
                {
                    this.SelectedItem = value;
                }
            }
        }
        /// <summary>
        /// Hidden from designer serialization because EndInit regenerates the items rather than
        /// storing them.
        /// </summary>
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        public new ObjectCollection Items
        {
            get
            {
                return base.Items;
            }
        }
        #endregion

        #region Required methods
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            // An index of -1 means there is no item; then only the base call runs.
            if (e.Index > -1)
            {
                HatchBrush brush = null;
                if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
                {
                    // The selected row is drawn in light steel blue rather than the system
                    // highlight. Each brush created here is disposed after drawing.
                    brush = new HatchBrush((HatchStyle) this.Items[e.Index], Color.Black, Color.LightSteelBlue);
                }
                else
                {
                    brush = new HatchBrush((HatchStyle) this.Items[e.Index], Color.Black, Color.White);
                }

                if (brush != null)
                {
                    e.Graphics.FillRectangle(brush, e.Bounds);
                    brush.Dispose();
                }
            }
            // Runs after painting, so DrawItem subscribers can draw over the pattern.
            base.OnDrawItem(e);

        }
        #endregion
    }
}
