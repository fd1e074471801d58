/*
 * Holds two independent boolean flags, both false at first, and a picture. Each instance starts
 * with its own blank 32 by 32 pixel bitmap in 32-bit ARGB format. The setters store whatever they
 * are given without any checks, so the Picture setter also accepts a bitmap of any size or a null.
 */
using System.Drawing;
using System.Drawing.Imaging;

namespace A
{
    internal class PictureFlags
    {
        private bool firstFlag;
        private bool secondFlag;
        /// <summary>
        /// 0x20 is 32, so the default picture is a 32 by 32 pixel ARGB bitmap created anew for
        /// every instance.
        /// </summary>
        private Bitmap picture = new Bitmap(0x20, 0x20, PixelFormat.Format32bppArgb);

        public PictureFlags()
        {
        }

        public bool FirstFlag
        {
            get
            {
                return this.firstFlag;
            }
            set
            {
                this.firstFlag = value;
            }
        }

        public bool SecondFlag
        {
            get
            {
                return this.secondFlag;
            }
            set
            {
                this.secondFlag = value;
            }
        }

        public Bitmap Picture
        {
            get
            {
                return this.picture;
            }
            set
            {
                this.picture = value;
            }
        }
    }

}
