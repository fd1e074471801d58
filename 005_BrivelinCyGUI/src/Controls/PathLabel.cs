using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// A label for a file or folder path: Text keeps the whole path, and a path too long for the
    /// label is drawn shortened in its middle, so its start and the file name stay visible.
    /// </summary>
    [ToolboxItem(true)]
    public class PathLabel : Label
    {
        public PathLabel()
        {
            this.AutoSize = false;
            this.AutoEllipsis = false;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            using (SolidBrush back = new SolidBrush(this.BackColor))
            {
                e.Graphics.FillRectangle(back, this.ClientRectangle);
            }
            if (this.Image != null)
            {
                e.Graphics.DrawImage(this.Image, this.ClientRectangle.Left, this.ClientRectangle.Top + (this.ClientSize.Height - this.Image.Height) / 2);
            }

            TextFormatFlags flags = TextFormatFlags.PathEllipsis | TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter;
            if (this.TextAlign == ContentAlignment.MiddleRight || this.TextAlign == ContentAlignment.TopRight || this.TextAlign == ContentAlignment.BottomRight)
            {
                flags |= TextFormatFlags.Right;
            }
            else if (this.TextAlign == ContentAlignment.MiddleCenter || this.TextAlign == ContentAlignment.TopCenter || this.TextAlign == ContentAlignment.BottomCenter)
            {
                flags |= TextFormatFlags.HorizontalCenter;
            }
            Color fore = this.Enabled ? this.ForeColor : SystemColors.GrayText;
            TextRenderer.DrawText(e.Graphics, this.Text, this.Font, this.ClientRectangle, fore, flags);
        }
    }
}
