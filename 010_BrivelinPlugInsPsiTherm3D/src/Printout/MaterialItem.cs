using System;
using System.Drawing;
using A;
using Brivelin.PlugIns.PsiTherm3D.Utils;

namespace Brivelin.PlugIns.PsiTherm3D.Printout
{
    /// <summary>
    /// Helper class for printing
    /// </summary>
    public class MaterialItem
    {
        // members
        private string name = "";
        private double lambdaX;
        private double lambdaY;
        private double lambdaZ;
        /// <summary>
        /// Stays null until it is assigned; the constructor does not create a picture.
        /// </summary>
        private Bitmap pictureMaterial;
        private Brush brush;

		/// <summary>
		/// Contructor of MaterialItem
		/// </summary>
        public MaterialItem(string name, double lambdaX, double lambdaY, double lambdaZ, Brush brush)
        {
            this.name = name;
            this.lambdaX = lambdaX;
            this.lambdaY = lambdaY;
            this.lambdaZ = lambdaZ;
            this.brush = brush;

        }

		/// <summary>
		/// Name
		/// </summary>
        public string Name
        {
            get
            {
                // Below license level 1, the name is returned with a demo prefix; the stored name
                // is unchanged. FindMaterial compares these getter values, so both sides carry the
                // prefix.
                if (PsiTherm3D.LicenseLevel < 1L) {
                    return PictureMgr.DemoPrefix + CLL.L(1) + name;
                }
                return name;
            }
            set
            {
                name = value;
            }
        }

		/// <summary>
		/// X-direction of Lambda
		/// </summary>
        public double LambdaX
        {
            get
            {
                return lambdaX;
            }
            set
            {
                lambdaX = value;
            }
        }

		/// <summary>
		/// Y-direction of Lambda
		/// </summary>
        public double LambdaY
        {
            get
            {
                return lambdaY;
            }
            set
            {
                lambdaY = value;
            }
        }
		
		/// <summary>
		/// Z-direction of Lambda
		/// </summary>
        public double LambdaZ
        {
            get
            {
                return lambdaZ;
            }
            set
            {
                lambdaZ = value;
            }
        }

		/// <summary>
		/// Image of the material
		/// </summary>
        public Bitmap PictureMaterial
        {
            get
            {
                return pictureMaterial;
            }
            set
            {
                pictureMaterial = value;
            }
        }

		/// <summary>
		/// Returns the used Brush
		/// </summary>
        public Brush GetBrush()
        {
            return brush;
        }

        /// <summary>
        /// Make a picture of the material.
        /// </summary>
        public Bitmap CreateMaterialPicture()
        {
            Bitmap returnBitmap = null;

            try
            {
                // The swatch is a square of this many pixels per side.
                int pictPath = 32;

                // Create image
                returnBitmap = new Bitmap(pictPath, pictPath);

                // transparent bitmaps black background, not white
                returnBitmap.MakeTransparent(Color.White);

                // Without a brush, the resource image replaces the blank bitmap.
                if (brush != null)
                {
                    // create graphics object for the image
                    Graphics graphics = Graphics.FromImage(returnBitmap);

                    // transparency only possible in Bitmap-Format
                    graphics.FillRectangle(brush, 0, 0, pictPath, pictPath);

                    // In demo mode, text is drawn over the swatch.
                    if (PsiTherm3D.LicenseLevel < 1L)
                    {
                        Font objectFont = new Font(CLL.L(25057), 6);
                        RectangleF rectangle = new RectangleF(1f, 11f, 30f, 10f);

                        // draw DEMO string
                        graphics.DrawString(PictureMgr.DemoText, objectFont, Brushes.Gray, rectangle);
                        objectFont.Dispose();
                    }
                    graphics.Dispose();
                }
                else
                {
                    // Image from resources
                    returnBitmap.Dispose();
                    returnBitmap = new Bitmap(typeof(PsiTherm3D), CLL.L(25068));
                }

                // return with image
                return returnBitmap;

            }
            catch (Exception ex)
            {
                CyUtil.Logging.Log(null, ex.StackTrace, CyUtil.LoggingType.Error);
                // On any failure, the same resource image is returned, so callers always receive a
                // bitmap.
                return new Bitmap(typeof(PsiTherm3D), CLL.L(25068));
            }
        }
    }
}
