using System;
using System.Collections.Generic;
using System.IO;
using Brivelin.PrilaZo;
using System.Drawing;
using System.Resources;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Internal
{
    /// <summary>
    /// Implements a standard texture object.
    /// </summary>
    internal class DefTexture : ITexture, ICloneable
    {
        #region Protected fields

		/// <summary>
		/// Contains the name of the texture.
		/// </summary>
		protected string name = "";

        /// <summary>
        /// Holds the unique guid of the texture.
        /// </summary>
        private Guid _guid = Guid.NewGuid();

        /// <summary>
        /// Holds a reference to the factory used to created this object.
        /// </summary>
        private ITextureFactory _factoryRef;

        /// <summary>
        /// Holds the width of the texture.
        /// </summary>
        protected int width;

        /// <summary>
        /// Holds the height of the texture.
        /// </summary>
        protected int height;
        
        /// <summary>
        /// Specifies whether the texture has an alpha channel.
        /// Defaults to false.
        /// </summary>
        protected bool hasAlphaChannel = false;

        /// <summary>
        /// Holds the pixels in the texture.
        /// </summary>
        protected uint[] pixels;

        /// <summary>
        /// Holds a user-defined tag object. Defaults to null.
        /// </summary>
        protected object tag = null;

        /// <summary>
        /// Holds the reference count of this object.
        /// </summary>
        private int _refCount = 0;

        /// <summary>
        /// Specifies whether the object should never be disposed. Defaults to false.
        /// </summary>
        protected bool lockDispose = false;

		/// <summary>
		/// Specifies the physical width of the texture in game units when applied once. Defaults to 1.0.
		/// </summary>
		protected double physicalWidth = 1;

		/// <summary>
		/// Specifies the physical height of the texture in game units when applied once. Defaults to 1.0.
		/// </summary>
		protected double physicalHeight = 1;

        #endregion

        #region Methods

        /// <summary>
        /// Constructs a new texture.
        /// </summary>
        public DefTexture(ITextureFactory factory)
        {
            // set the factory
            this._factoryRef = factory;
        }

        /// <summary>
        /// Clones this texture. You need to cast the return object as an ITexture interface.
        /// </summary>
        /// <returns>A clone of this texture.</returns>
        /// <remarks>The cloned texture is not registered with the scene manager, and the caller is
        /// responsible for its management.</remarks>
        public virtual object Clone()
        {
            // call the scene manager to create the texture for correct sizing
            ITexture newTex = SceneManager.CreateTexture(this.Factory.Name);
            // copy settings
            newTex.CopyFrom(this);

            // The clone copies name, size, pixels and alpha flag; GUID, physical size and
            // reference count are not copied.
            return newTex;
        }

        #endregion

        #region ITexture properties

        /// <summary>
        /// See <see cref="ITexture.Name"/>.
        /// </summary>
        public virtual string Name
        {
            get { return name; }
            set { name = value; }
        }

        /// <summary>
        /// See <see cref="ITexture.GUID"/>.
        /// </summary>
        public virtual Guid GUID
        {
            get
            {
                return _guid;
            }
            set
            {
                Guid oldGuid = _guid;
                _guid = value;
                // The scene manager is told about the change so it can re-key its lookup.
                SceneManager.OnTextureGuidChanged(this, oldGuid, _guid);
            }
        }

        /// <summary>
        /// Returns a reference to the factory used to created this object.
        /// </summary>
        public virtual ITextureFactory Factory
        {
            get { return _factoryRef; }
        }

        /// <summary>
        /// See <see cref="ITexture.Width"/>.
        /// </summary>
        public virtual int Width
        {
            get { return width; }
        }

        /// <summary>
        /// See <see cref="ITexture.Height"/>.
        /// </summary>
        public virtual int Height
        {
            get { return height; }
        }

        /// <summary>
        /// See <see cref="ITexture.AlphaChannel"/>.
        /// </summary>
        public virtual bool AlphaChannel
        {
            get { return hasAlphaChannel; }
            set { hasAlphaChannel = value; }
        }

        /// <summary>
        /// See <see cref="ITexture.Pixels"/>.
        /// </summary>
        public virtual uint[] Pixels
        {
            get { return pixels; }
        }

        /// <summary>
        /// See <see cref="ITexture.Tag"/>.
        /// </summary>
        public virtual object Tag
        {
            get { return tag; }
            set { tag = value; }
        }

        /// <summary>
        /// See <see cref="ITexture.ReferenceCount"/>.
        /// </summary>
        public virtual int ReferenceCount
        {
            get { return _refCount; }
            set
            {
                _refCount = value;
                if (_refCount <= 0)
                {
                    // Setting the count to zero or below removes the texture from the scene
                    // manager at once.
                    SceneManager.RemoveTexture(this);
                }
            }
        }

        /// <summary>
        /// See <see cref="ITexture.LockDispose"/>.
        /// </summary>
        public virtual bool LockDispose
        {
            get { return lockDispose; }
            set { lockDispose = value; }
        }

        #endregion

        #region ITexture methods

        /// <summary>
        /// See <see cref="ITexture.CreateNew"/>.
        /// </summary>
        public virtual void CreateNew(int newWidth, int newHeight)
        {
            // Both sizes must be positive, so a texture that has pixels always has at least one
            // pixel.
            if (newWidth <= 0) { throw new BaseArgumentOutOfRangeException(A.LN.L(240945)); }
            if (newHeight <= 0) { throw new BaseArgumentOutOfRangeException(A.LN.L(240962)); }

            // no need to allocate a new buffer if the widths and heights are the same.
            if (width == newWidth && height == newHeight) { return; }

            // allocate new pixels
            pixels = new uint[newWidth * newHeight];
            // A same-size call returns early and keeps the old pixel contents, so callers must not
            // count on a cleared buffer.
            width = newWidth;
            height = newHeight;
        }

        /// <summary>
        /// See <see cref="ITexture.CreateFromImage"/>.
        /// </summary>
        bool ITexture.CreateFromImage(Bitmap image)
        {
            if (image == null) { throw new BaseArgumentNullException(A.LN.L(240981)); }

            // allocate a new pixel buffer
            int imageWidth = image.Width;
            int imageHeight = image.Height;
            // Pixels are stored row by row from the top: index = row * width + column.
            CreateNew(imageWidth, imageHeight);

            // check whether image has alpha channel
            hasAlphaChannel = (
                (image.PixelFormat == System.Drawing.Imaging.PixelFormat.Alpha) ||
                (image.PixelFormat == System.Drawing.Imaging.PixelFormat.Format16bppArgb1555) ||
                (image.PixelFormat == System.Drawing.Imaging.PixelFormat.Format32bppArgb) ||
                (image.PixelFormat == System.Drawing.Imaging.PixelFormat.Format64bppArgb) ||
                (image.PixelFormat == System.Drawing.Imaging.PixelFormat.Format32bppPArgb) ||
                (image.PixelFormat == System.Drawing.Imaging.PixelFormat.Format64bppPArgb) ||
                (image.PixelFormat == System.Drawing.Imaging.PixelFormat.PAlpha)
                );

            // if a 24 bit image, quickly convert to BGR
            if (image.PixelFormat == System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            {
                // The bytes are stored in blue, green, red order, so red is at offset 2. Each
                // 3-byte pixel becomes 0x00RRGGBB with alpha 0, which this texture reads as
                // opaque.
                System.Drawing.Imaging.BitmapData imageData = image.LockBits(new Rectangle(0, 0, imageWidth, imageHeight), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
                unsafe
                {
                    // shift to the end of the image
                    int shift = imageData.Stride - (imageWidth * 3);
                    byte* s = (byte*)imageData.Scan0;
                    int i = 0;
                    for (int r = 0; r < imageHeight; r++)
                    {
                        for (int c = 0; c < imageWidth; c++)
                        {
                            uint red = *(s + 2); uint green = *(s + 1);
                            uint blue = *(s + 0);
                            pixels[i] = (red << 16) | (green << 8) | blue;
                            s += 3; i++;
                        }
                        // Stride can be longer than width*3; for a 5-pixel row, 15 data bytes are
                        // padded to a stride of 16, so 1 byte is skipped.
                        s += shift;
                    }
                }
                image.UnlockBits(imageData);
            }
            // otherwise if 32 bit image (ARGB) and we have an alpha channel
            else if (image.PixelFormat == System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            {
                System.Drawing.Imaging.BitmapData imageData = image.LockBits(new Rectangle(0, 0, imageWidth, imageHeight), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
                unsafe
                {
                    // Rows are read as one continuous run, with no stride padding; for 32-bit
                    // pixels the row length is already a multiple of 4 bytes.
                    int pixCount = imageData.Height * imageData.Width;
                    uint* imagePixels = (uint*)imageData.Scan0;
                    if (this.hasAlphaChannel)
                    {
                        for (int i = 0; i < pixCount; i++)
                        {
                            // XOR with 0xFF000000 inverts alpha: an opaque 0xFF becomes 0x00, the
                            // stored form the rest of this class expects.
                            pixels[i] = (uint)(0xFF000000 ^ *imagePixels);
                            imagePixels++;
                        }
                    }
                    else
                    {
                        for (int i = 0; i < pixCount; i++)
                        {
                            pixels[i] = *imagePixels;
                            imagePixels++;
                        }
                    }
                }
                image.UnlockBits(imageData);
            }
            // otherwise if 8 bit
            else if (image.PixelFormat == System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
            {
                // convert to a 32 bit image, and copy
                int paletteCount = Math.Min(256, image.Palette.Entries.Length);
                Color[] palette = new Color[paletteCount];
                image.Palette.Entries.CopyTo(palette, 0);
                uint[] colorPalette = new uint[paletteCount];
                for (int i = 0; i < paletteCount; i++)
                {
                    // Palette alpha is inverted, as in the other alpha paths.
                    colorPalette[i] = (uint)(0xFF000000 ^ palette[i].ToArgb());
                }
                System.Drawing.Imaging.BitmapData imageData = image.LockBits(new Rectangle(0, 0, imageWidth, imageHeight), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format8bppIndexed);
                unsafe
                {
                    byte* imageScan = (byte*)imageData.Scan0;
                    int i = 0;
                    for (int r = 0; r < imageData.Height; r++)
                    {
                        // rows are padded to the stride
                        byte* imagePixels = imageScan + r * imageData.Stride;
                        for (int c = 0; c < imageData.Width; c++)
                        {
                            pixels[i] = colorPalette[*imagePixels];
                            imagePixels++;
                            i++;
                        }
                    }
                }
                image.UnlockBits(imageData);
            }
            // otherwise if we have an alpha channel
            else if (this.hasAlphaChannel)
            {
                int i = 0;
                // copy pixels, converting to 32-bits 0xAARRGGBB format
                for (int r = 0; r < imageHeight; r++)
                {
                    for (int c = 0; c < imageWidth; c++)
                    {
                        // GetPixel is slow but handles any pixel format not covered above.
                        Color pixel = image.GetPixel(c, r);
                        // need to reverse the alpha channel because its inverted
                        // in opengl
                        uint val = (uint)(0xFF000000 ^ pixel.ToArgb());

                        pixels[i] = val;

                        i++;
                    }
                }
            }
            // otherwise copy quickly
            else
            {
                int i = 0;
                for (int r = 0; r < imageHeight; r++)
                {
                    for (int c = 0; c < imageWidth; c++)
                    {
                        // Alpha is inverted, so an opaque source pixel (alpha 0xFF) is stored
                        // with alpha 0, which this texture reads as opaque.
                        pixels[i] = (uint)(0xFF000000 ^ image.GetPixel(c, r).ToArgb());
                        i++;
                    }
                }
            }


            return true;
        }

        /// <summary>
        /// See <see cref="ITexture.CreateBitmap"/>.
        /// </summary>
        Bitmap ITexture.CreateBitmap()
        {
            // return null if we don't have any pixels
            if (this.pixels == null) { return null; }

            // Any failure while building the bitmap returns null instead of throwing.
            try
            {
                // remember the local texture width and height for easy access
                int textureWidth = this.width;
                int textureHeight = this.height;
                

                // if we don't have an alpha channel, create a Bitmap BGR image
                // and copy the pixels.
                if (!this.hasAlphaChannel)
                {
                    // Without an alpha channel, the stored alpha byte is dropped and the bitmap is
                    // opaque.
                    Bitmap bitmap = new Bitmap(textureWidth, textureHeight, System.Drawing.Imaging.PixelFormat.Format24bppRgb);

                    // make sure bitmap got allocated
                    if (bitmap == null)
                    {
                        return null;
                    }


                    System.Drawing.Imaging.BitmapData bitmapData = bitmap.LockBits(new Rectangle(0, 0, textureWidth, textureHeight), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
                    unsafe
                    {
                        // shift to the end of the image
                        int shift = bitmapData.Stride - (textureWidth * 3);
                        byte* bitmapScan = (byte*)bitmapData.Scan0;
                        uint[] pixs = this.pixels;
                        uint p;
                        int i = 0;
                        for (int r = 0; r < textureHeight; r++)
                        {
                            for (int c = 0; c < textureWidth; c++)
                            {
                                p = pixs[i];
                                *(bitmapScan + 0) = (byte)((p >> 00) & 0xFF);
                                *(bitmapScan + 1) = (byte)((p >> 08) & 0xFF);
                                *(bitmapScan + 2) = (byte)((p >> 16) & 0xFF);

                                bitmapScan += 3; i++;
                            }
                            // Skips the row padding, matching the step used in CreateFromImage.
                            bitmapScan += shift;
                        }
                    }
                    bitmap.UnlockBits(bitmapData);

                    return bitmap;
                }
                // otherwise if we have an alpha channel, create an Argb bitmap
                // with alpha flipped and copy
                else
                {
                    Bitmap bitmap = new Bitmap(textureWidth, textureHeight, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

                    // make sure bitmap got allocated
                    if (bitmap == null)
                    {
                        return null;
                    }

                    System.Drawing.Imaging.BitmapData bitmapData = bitmap.LockBits(new Rectangle(0, 0, textureWidth, textureHeight), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
                    unsafe
                    {
                        uint* bitmapScan = (uint*)bitmapData.Scan0;
                        uint[] pixs = this.pixels;
                        int cnt = textureWidth * textureHeight;
						for (int i = 0; i < cnt; i++)
                        {
                            // Alpha is inverted back, so stored alpha 0 becomes an opaque 0xFF in
                            // the bitmap.
                            bitmapScan[i] = (uint)(0xFF000000 ^ pixs[i]);
                        }
                    }
                    bitmap.UnlockBits(bitmapData);

                    return bitmap;

                }
            }
            catch
            {
                // there was some sort of failure
                return null;
            }
        }

        /// <summary>
        /// See <see cref="ITexture.Clear"/>.
        /// </summary>
        void ITexture.Clear(uint color)
        {
            // Fills width*height entries; pixels must have been allocated by CreateNew first.
            for (int i = 0; i < width * height; i++)
            {
                pixels[i] = color;
            }
        }

        /// <summary>
        /// See <see cref="ITexture.GetTexel"/>.
        /// </summary>
        public virtual void GetTexel(double u, double v, bool filter, Color4 outColor)
        {
            // check for bad texture coordinates
            if (double.IsNaN(u)) { u = 0; }
            // NaN coordinates sample the first texel instead of spreading NaN.
            if (double.IsNaN(v)) { v = 0; }

            // wrap texture coordinates on u
            if (u < 0)
            {
                // see if we have an infinity or value outside of useful range
                if (double.IsNegativeInfinity(u) || u < -1e6)
                {
                    // A coordinate beyond a million in size, or infinite, falls back to 0 instead
                    // of wrapping, since precision is mostly lost there.
                    u = 0;
                }
                else
                {
                    // wrap into range ( == % 1.0)
                    u -= Math.Truncate(u);

                    // get it into the 0..1 range
                    while (u < 0) { u += 1; }
                }
            }
            else if (u >= 1.0)
            {
                // see if we have an infinity or value outside of useful range
                if (double.IsPositiveInfinity(u) || u > 1e6)
                {
                    // Example: u = 3.25 drops its whole part to 0.25; for u = -0.25 the loop above
                    // adds 1 to give 0.75.
                    u = 0;
                }
                else
                {
                    // wrap into range ( == % 1.0)
                    u -= Math.Truncate(u);
                    // get it into the 0..1 range
                    while (u >= 1.0) { u -= 1; }
                }
            }

            // wrap texture coordinates on v
            if (v < 0)
            {
                // see if we have an infinity or value outside of useful range
                if (double.IsNegativeInfinity(v) || v < -1e6)
                {
                    v = 0;
                }
                else
                {
                    // wrap into range ( == % 1.0)
                    v -= Math.Truncate(v);

                    // get it into the 0..1 range
                    while (v < 0) { v += 1; }
                }
            }
            else if (v >= 1.0)
            {
                // see if we have an infinity or value outside of useful range
                if (double.IsPositiveInfinity(v) || v > 1e6)
                {
                    v = 0;
                }
                else
                {
                    // wrap into range ( == % 1.0)
                    v -= Math.Truncate(v);
                    // get it into the 0..1 range
                    while (v >= 1.0) { v -= 1; }
                }
            }


            // map to two-dimensional texel space
            int x = (int)(u * this.width);
            // Example: u = 0.75 on a width of 4 gives x = 3.
            int y = (int)(v * this.height);

            // clip to image bounds
            if (x >= this.width || x < 0) { x = 0; }
            // This guards against rounding that could put x or y on the edge; any index outside
            // the image becomes 0.
            if (y >= this.height || y < 0) { y = 0; }

            // if we're not filtering, access texel and exit
            if (!filter)
            {
                // Without filtering, the single nearest lower texel is used, with no blending.
                outColor.CopyValuesFrom(System.Drawing.Color.FromArgb((int)this.pixels[y * this.width + x]));
            }
            // otherwise apply bilinear filter
            else
            {
                int x2 = x + 1;
                int y2 = y + 1;

                // clip to bounds
                if (x2 >= this.width || x2 < 0) { x2 = 0; }
                // The neighbour past the last column or row wraps to index 0, so filtering tiles
                // across the edge.
                if (y2 >= this.height || y2 < 0) { y2 = 0; }

                // get distribution factors
                double xDist = u * this.width - x;
                // Example: u = 0.6 on a width of 4 gives 2.4, so x = 2 and xDist = 0.4; the texel
                // at x2 gets weight 0.4 and the one at x gets 0.6.
                double yDist = v * this.height - y;
                double xInvDist = 1.0 - xDist;
                double yInvDist = 1.0 - yDist;

                // apply bilinear filter
                System.Drawing.Color p1 = System.Drawing.Color.FromArgb((int)this.pixels[y * this.width + x]);
                System.Drawing.Color p2 = System.Drawing.Color.FromArgb((int)this.pixels[y * this.width + x2]);
                System.Drawing.Color p3 = System.Drawing.Color.FromArgb((int)this.pixels[y2 * this.width + x]);
                System.Drawing.Color p4 = System.Drawing.Color.FromArgb((int)this.pixels[y2 * this.width + x2]);
                outColor.r = (xInvDist * yInvDist * p1.R + xDist * yInvDist * p2.R + xInvDist * yDist * p3.R + xDist * yDist * p4.R) / 255.0;
                outColor.g = (xInvDist * yInvDist * p1.G + xDist * yInvDist * p2.G + xInvDist * yDist * p3.G + xDist * yDist * p4.G) / 255.0;
                outColor.b = (xInvDist * yInvDist * p1.B + xDist * yInvDist * p2.B + xInvDist * yDist * p3.B + xDist * yDist * p4.B) / 255.0;
                // The four weights always add up to 1, so each channel stays in 0..1.
                outColor.a = (xInvDist * yInvDist * p1.A + xDist * yInvDist * p2.A + xInvDist * yDist * p3.A + xDist * yDist * p4.A) / 255.0;
            }

            // invert the alpha channel
            outColor.a = 1.0 - outColor.a;
        }

        /// <summary>
        /// See <see cref="ITexture.CopyFrom"/>.
        /// </summary>
        /// <exception cref="BaseArgumentNullException"><paramref name="sourceTexture"/> is null.</exception>
        public virtual void CopyFrom(ITexture sourceTexture)
        {
            if (sourceTexture == null) { throw new BaseArgumentNullException(A.LN.L(240992)); }
            this.name = sourceTexture.Name;
            this.CreateNew(sourceTexture.Width, sourceTexture.Height);
            // The pixel array is copied, not shared; this assumes the source array holds exactly
            // Width*Height entries.
            sourceTexture.Pixels.CopyTo(this.pixels, 0);
            // The alpha flag is copied after the pixels, since CreateNew does not touch it.
            this.hasAlphaChannel = sourceTexture.AlphaChannel;
        }

        /// <summary>
        /// See <see cref="ITexture.CopyTo"/>.
        /// </summary>
        /// <exception cref="BaseArgumentNullException"><paramref name="targetTexture"/> is null.</exception>
        public virtual void CopyTo(ITexture targetTexture)
        {
            if (targetTexture == null) { throw new BaseArgumentNullException(A.LN.L(241019)); }
            targetTexture.CopyFrom(this);
        }


        /// <summary>
        /// See <see cref="ITexture.WriteChunk"/>.
        /// </summary>
        int ITexture.WriteChunk(Stream outStream)
        {
            BinaryWriter br = new BinaryWriter(outStream);

            // write physicalWidth and physicalHeight
            br.Write((float)physicalWidth);
            br.Write((float)physicalHeight);
            // Two 4-byte floats make 8 bytes.
            return 8;
        }

        /// <summary>
        /// See <see cref="ITexture.ReadChunk"/>.
        /// </summary>
        bool ITexture.ReadChunk(Stream inStream, int chunkSize)
        {
            // A chunk shorter than 8 bytes is treated as success and leaves the default physical
            // size of 1. This is not an error.
            if (chunkSize < 8) { return true; }

            BinaryReader br = new BinaryReader(inStream);

            // read physicalWidth and physicalHeight
            physicalWidth = br.ReadSingle();
            physicalHeight = br.ReadSingle();
            return true;
        }


		/// <summary>
		/// See <see cref="ITexture.PhysicalWidth"/>.
		/// </summary>
		double ITexture.PhysicalWidth
		{
			get { return physicalWidth; }
			// Zero, negative and NaN values are silently ignored, so the physical size always
			// stays positive.
			set { if (value > double.Epsilon) { physicalWidth = value; } }
		}

		/// <summary>
		/// See <see cref="ITexture.PhysicalHeight"/>.
		/// </summary>
		double ITexture.PhysicalHeight
		{
			get { return physicalHeight; }
			set { if (value > double.Epsilon) { physicalHeight = value; } }
		}

        #endregion
    }
}
