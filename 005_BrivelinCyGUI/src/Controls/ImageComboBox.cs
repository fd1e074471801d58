using System;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// ImageComboBox allows for an image along with text to appear in a dropdown control.
    /// </summary>
    public class ImageComboBox : System.Windows.Forms.ComboBox
    {
        private int m_horizSpace = 2;
        private int m_vertSpace = 2;

        public ImageComboBox()
        {
            this.DropDownStyle = ComboBoxStyle.DropDownList;
            this.DrawMode = DrawMode.OwnerDrawVariable;
        }

        /// <summary>
        /// Only ImageComboBoxItem entries get a height from their image. Other entries keep the
        /// base height.
        /// </summary>
        protected override void OnMeasureItem(MeasureItemEventArgs e)
        {
            base.OnMeasureItem (e);

            // This is an exact type match, so subclasses of ImageComboBoxItem are measured and
            // drawn as plain items. An item with a null Image keeps the base height.
            if (e.Index > -1 && this.Items[e.Index].GetType() == typeof(ImageComboBoxItem) &&
                ((ImageComboBoxItem) this.Items[e.Index]).Image != null)
            {
                // Make the height big enough to fit the text and image plus a little extra
                e.ItemHeight = 2*m_vertSpace + (((ImageComboBoxItem) this.Items[e.Index]).Image).Height;
            }
        }

        protected override void OnDrawItem(System.Windows.Forms.DrawItemEventArgs e)
        {
            e.DrawBackground();

            if (e.Index > -1 && this.Items[e.Index].GetType() == typeof(ImageComboBoxItem) &&
                ((ImageComboBoxItem) this.Items[e.Index]).Image != null)
            {
                // Draw formatted combo item
                Rectangle r = new Rectangle(e.Bounds.Location, e.Bounds.Size);
                // The image is drawn at its natural size, 2 px in from the top-left of the row.
                r.Offset(m_horizSpace, m_vertSpace);                

                // Draw the image
                e.Graphics.DrawImageUnscaled(((ImageComboBoxItem) this.Items[e.Index]).Image, r);  
            
                // Calculate how many pixels we have to offset in order to have the text aligned
                // with the middle of the image
                SizeF textSize = e.Graphics.MeasureString(((ImageComboBoxItem) this.Items[e.Index]).Text, e.Font);             
                // This centres the text on the image. For example, a 16 px image and 13 px text
                // give (int)(8-6.5) = 1 px down. Text taller than the image gives a negative
                // value, moving the text up.
                int indent = (int)(0.5f*((ImageComboBoxItem) this.Items[e.Index]).Image.Height -
                    0.5f*textSize.Height);               
                // The text starts 2 px past the right edge of the image.
                r.Offset(((ImageComboBoxItem) this.Items[e.Index]).Image.Width + m_horizSpace, indent);

                // Draw the text
                using(Brush textBrush = new SolidBrush(e.ForeColor))
                    e.Graphics.DrawString(((ImageComboBoxItem) this.Items[e.Index]).Text, e.Font, textBrush, r);
            }
            else if (e.Index > -1)
            {
                // Draw a plain item as text only
                object item = this.Items[e.Index];
                string text = item is ImageComboBoxItem ? ((ImageComboBoxItem) item).Text : this.GetItemText(item);
                using(Brush textBrush = new SolidBrush(e.ForeColor))
                    e.Graphics.DrawString(text, e.Font, textBrush, e.Bounds);
            }

            base.OnDrawItem(e);
        }
    }

    /// <summary>
    /// Simple class which associates a string to an image and holds a tag.
    /// </summary>
    public class ImageComboBoxItem
    {
        /// <summary>
        /// Held as object and cast in the Image getter. Only an Image can be set through the
        /// constructors or the setter.
        /// </summary>
        private object m_image;
        private object m_tag;
        private string m_text = String.Empty;

        public ImageComboBoxItem()
        {
        }

        public ImageComboBoxItem(string text, Image image)
        {
            this.m_text = text;
            this.m_image = image;
        }

        public ImageComboBoxItem(string text, Image image, object tag)
        {
            this.m_text = text;
            this.m_image = image;
            this.m_tag = tag;
        }

        public Image Image
        {
            get { return (Image) this.m_image;  }
            set { this.m_image = value; }
        }

        public string Text
        {
            get { return this.m_text; }
            set { this.m_text = value; }
        }

        public object Tag
        {
            get { return this.m_tag; }
            set { this.m_tag = value; }
        }
    }
}
