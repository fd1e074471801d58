/*
 * Shows every LinearGradientMode in a drop-down list, each item painted as a black-to-white
 * gradient swatch. BeginInit clears the items and EndInit adds them, so the list stays empty until
 * a caller runs that pair, as designer code does. SelectedLinearGradientMode reads and writes the
 * selection as a mode value, and OnDrawItem paints each item from the mode stored in Items.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls
{
    /// <summary> 
    /// A combo box listing all linear gradient modes, each drawn as a black-to-white gradient.
    /// </summary>
    [ToolboxItem(true)]
    public class LinearGradientModeComboBox : System.Windows.Forms.ComboBox, System.ComponentModel.ISupportInitialize
    {
        public LinearGradientModeComboBox()
        {
            // DropDownList keeps the user from typing free text, so the user can only pick one of
            // the listed modes.
            DropDownStyle = ComboBoxStyle.DropDownList;
            // OwnerDrawFixed sends the painting of every item through OnDrawItem below.
            DrawMode = DrawMode.OwnerDrawFixed;
        }

        public void BeginInit()
        {
            // The list is rebuilt in EndInit, like the hatch style combo box.
            this.Items.Clear();
        }

        public void EndInit()
        {
            foreach (LinearGradientMode mode in System.Enum.GetValues(typeof(LinearGradientMode)))
            {
                this.Items.Add(mode);
            }
        }

        #region Properties
        [Browsable(false)]
        [DefaultValue(typeof(System.Drawing.Drawing2D.LinearGradientMode), "Horizontal")]
        public System.Drawing.Drawing2D.LinearGradientMode SelectedLinearGradientMode
        {
            get
            {
                if (this.SelectedItem == null)
                {
                    // No selection reads as Horizontal, the same mode the DefaultValue attribute
                    // names.
                    return LinearGradientMode.Horizontal;
                }
                return (LinearGradientMode) this.SelectedItem;
            }
            set
            {
                // The assignment is skipped when the given mode is already the selected item.
                if (this.SelectedItem == null || (LinearGradientMode) this.SelectedItem != value)
                {
                    this.SelectedItem = value;
                }
            }
        }
        #endregion

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            e.DrawBackground();
            // Index -1 means there is no item to draw. The size check keeps the rectangle shrunk
            // by 2 on each side non-empty: bounds of 20 by 16 give a 16 by 12 swatch, while a
            // width of 4 would give 0, too small for the gradient brush.
            if (e.Index > -1 && e.Bounds.Width > 4 && e.Bounds.Height > 4)
            {
                Rectangle r = Rectangle.Inflate(e.Bounds, -2, -2);
                // Items hold boxed LinearGradientMode values, so the cast gives the gradient
                // direction for this item.
                using (LinearGradientBrush brush = new LinearGradientBrush(r, Color.Black, Color.White, (LinearGradientMode) this.Items[e.Index]))
                {
                    e.Graphics.FillRectangle(brush, r);
                }
            }
            e.DrawFocusRectangle();
            base.OnDrawItem(e);
        }
    }
}
