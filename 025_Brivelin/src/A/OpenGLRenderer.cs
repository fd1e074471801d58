/*
 * Draws scene graphs with OpenGL into a Windows window, on top of RendererBase. GotWindow gets a
 * device context, picks a pixel format, creates and makes current a GL context, reads the driver's
 * capabilities and builds 256 font outline display lists. LostWindow releases these again in
 * reverse order. Render takes the scene manager's render lock, makes the context current, draws
 * through P(scene, camera) and swaps buffers. RenderToImage draws the same way into a temporary
 * framebuffer object and copies its pixels into a Bitmap; when that yields no image it uses a
 * separately created image renderer. Texture and scene-graph notifications are passed on to the ic
 * and id fields.
 */
namespace A
{
	using System;
	using System.Drawing;
	using System.Drawing.Imaging;
	using Tao.OpenGl;
	using Tao.Platform.Windows;
	internal partial class OpenGLRenderer : RendererBase
	{
		private int ft;
		private const int M = 25;
		private const int fu = 200;
		private Brivelin.MeltaBex.Public.IGeometryNode fx;
		private Brivelin.MeltaBex.Public.ITexture fz;
		private Brivelin.MeltaBex.Renderer.OpenGLProperties ib;
		/// <summary>
		/// Framebuffer currently bound as the render target, with 0 meaning the window's default
		/// framebuffer; RenderToImage reads pixels back only while this is nonzero.
		/// </summary>
		private int QR;
		private int UR;
		private Brivelin.MeltaBex.Public.IMaterial ii;
		private Brivelin.MeltaBex.Public.ISceneGraph ik;
		/// <summary>
		/// Counts the frames that got past Render's early-return checks.
		/// </summary>
		private int WR;
		private bool im;
		private double[] io;
		private double[] ip;
		private double[] iq;
		private int[] ir;
		private double[] iw;
		private Brivelin.CyMath.Vector3 iy;
		private double iz;
		private OpenGLRenderer.CC L = new OpenGLRenderer.CC();
		private Brivelin.MeltaBex.Collections.DisplayListList fv = new Brivelin.MeltaBex.Collections.DisplayListList();
		private Brivelin.MeltaBex.Collections.DisplayListList fw = new Brivelin.MeltaBex.Collections.DisplayListList();
		private Brivelin.MeltaBex.Color4 fy = new Brivelin.MeltaBex.Color4(1d, 1d, 1d, 0d);
		private int ga = -1, gb = -1, gc = -1, gd = 2048, ge = -1, gf = -1, gh = -1, gj = -1, gl = -1, gn = -1, gp = -1, gr = -1, gt = -1;
		private int PL = -1, TL = -1, AL = -1, HL = -1, QL = -1, UL = -1, DL = -1, WL = -1, KL = -1, CL = -1, GL = -1, YL = -1, OL = -1;
		private string hh = A.LN.L(20227);
		private int NL = -1;
		private string hi = A.LN.L(20759);
		private int XL = -1, IL = -1, EL = -1, VL = -1, FL = -1, SL = -1;
		private int ZB = -1, LB = -1, BB = -1, RB = -1, JB = -1, MB = -1, PB = -1, TB = -1, AB = -1, HB = -1, QB = -1, UB = -1, DB = -1, WB = -1, KB = -1, GB = -1, YB = -1, OB = -1, NB = -1, XB = -1, IB = -1, EB = -1, VB = -1, FB = -1, SB = -1;
		private int ZR = -1, LR = -1, BR = -1, RR = -1, JR = -1, MR = -1, PR = -1, TR = -1, AR = -1, HR = -1;
		private RG ic = new RG();
		private LG id = new LG();
		/// <summary>
		/// True while P(IDisplayList) may use client-side vertex arrays; cleared when that path
		/// throws, so later draws use immediate mode. Setting DisplayMode turns it back on.
		/// </summary>
		private bool ie = true;
		/// <summary>
		/// Device context from User.GetDC; IntPtr.Zero while no window is attached.
		/// </summary>
		private IntPtr ig = IntPtr.Zero;
		/// <summary>
		/// GL rendering context created on ig; IntPtr.Zero when none exists.
		/// </summary>
		private IntPtr ih = IntPtr.Zero;
		/// <summary>
		/// First of 256 consecutive display list ids holding font glyph outlines, or -1 when none
		/// are allocated.
		/// </summary>
		private int DR = -1;
		/// <summary>
		/// Glyph metrics that wglUseFontOutlines fills in, one entry for each of the 256
		/// characters.
		/// </summary>
		private Gdi.GLYPHMETRICSFLOAT[] ij = new Gdi.GLYPHMETRICSFLOAT[256];
		/// <summary>
		/// Nodes held back for a second drawing pass in P(scene, camera); that method sets it to
		/// null before drawing, and the second pass runs only if the mode-specific drawing leaves a
		/// non-empty list here.
		/// </summary>
		private Brivelin.MeltaBex.Collections.SceneNodeList il = new Brivelin.MeltaBex.Collections.SceneNodeList();
		private float[] it = new float[4], iu = new float[4], iv = new float[4];
		/// <summary>
		/// Cleared at the start of each P(scene, camera); U() runs only when snap points are
		/// visible and this list is non-empty.
		/// </summary>
		private System.Collections.Generic.List<Brivelin.CyMath.Vector4> ix = new System.Collections.Generic.List<Brivelin.CyMath.Vector4>();
		private int KR = -1;
		public OpenGLRenderer(Brivelin.MeltaBex.Public.IRendererFactory L) : base(L)
		{
			// Capabilities are only filled in by AquireProperties in GotWindow, once a context is
			// current.
			this.ib = new Brivelin.MeltaBex.Renderer.OpenGLProperties(true);
		}

		private static string gg = A.LN.L(14407), gi = A.LN.L(21609), gk = A.LN.L(22221), gm = A.LN.L(24579), go = A.LN.L(27845), gq = A.LN.L(32559), gs = A.LN.L(38609), gu = A.LN.L(40563), gv = A.LN.L(43445), gw = A.LN.L(49369), gx = A.LN.L(56715), gy = A.LN.L(40563), gz = A.LN.L(58701), ha = A.LN.L(65575), hb = A.LN.L(74073), hc = A.LN.L(74685), hd = A.LN.L(76761), he = A.LN.L(77471), hf = A.LN.L(78341), hg = A.LN.L(15054), hj = A.LN.L(78601), hk = A.LN.L(80143), hl = A.LN.L(81685), hm = A.LN.L(88977), hn = A.LN.L(98611), ho = A.LN.L(108021), hp = A.LN.L(120083), hq = A.LN.L(131765), hr = A.LN.L(145809), hs = A.LN.L(157201), ht = A.LN.L(171459), hu = A.LN.L(184421), hv = A.LN.L(200623), hw = A.LN.L(213395), hx = A.LN.L(230119), hy = A.LN.L(232599), hz = A.LN.L(235453), ia = A.LN.L(236775);
		public override Brivelin.MeltaBex.Public.ITexture BackgroundImage
		{
			get
			{
				return base.BackgroundImage;
			}
			set
			{
				// Assigning the instance already held returns early, so ic.um is never given the
				// texture that stays in use; otherwise the outgoing texture goes to ic.um before
				// it is replaced.
				if (object.ReferenceEquals(base.BackgroundImage, value))
					return;
				ic.um(base.BackgroundImage);
				base.BackgroundImage = value;
			}
		}
		public override Brivelin.MeltaBex.Public.DisplayMode DisplayMode
		{
			get
			{
				return base.DisplayMode;
			}
			set
			{
				base.DisplayMode = value;
				// Re-enables the client-side vertex array path, so a fallback to immediate mode
				// taken in an earlier mode is tried again.
				ie = true;
			}
		}
		public override void GotWindow(IntPtr hWnd)
		{
			// A renderer that already has a window ignores further calls, so no second DC or
			// context is created.
			if (this.Window != IntPtr.Zero) return;
			base.GotWindow(hWnd);
			this.ig = User.GetDC(hWnd);
			Gdi.SwapBuffers(this.ig);
			Gdi.PIXELFORMATDESCRIPTOR descriptor = new Gdi.PIXELFORMATDESCRIPTOR();
			descriptor.nVersion = 1;
			descriptor.dwFlags = 37;
			descriptor.iPixelType = 0;
			descriptor.cColorBits = 32;
			descriptor.cRedBits = 0;
			descriptor.cRedShift = 0;
			descriptor.cGreenBits = 0;
			descriptor.cGreenShift = 0;
			descriptor.cBlueBits = 0;
			descriptor.cBlueShift = 0;
			descriptor.cAlphaBits = 0;
			descriptor.cAlphaShift = 0;
			descriptor.cAccumBits = 0;
			descriptor.cAccumRedBits = 0;
			descriptor.cAccumGreenBits = 0;
			descriptor.cAccumBlueBits = 0;
			descriptor.cAccumAlphaBits = 0;
			// Requests 32-bit colour, a 32-bit depth buffer and an 8-bit stencil buffer;
			// ChoosePixelFormat returns the closest format the driver offers, which may differ.
			descriptor.cDepthBits = 32;
			descriptor.cStencilBits = 8;
			descriptor.cAuxBuffers = 0;
			descriptor.iLayerType = 0;
			descriptor.bReserved = 0;
			descriptor.dwLayerMask = 0;
			descriptor.dwVisibleMask = 0;
			descriptor.dwDamageMask = 0;
			int pixelFormat = 0;
			pixelFormat = Gdi.ChoosePixelFormat(this.ig, ref descriptor);
			// Each failed setup step calls LostWindow, which releases whatever has been acquired
			// so far and resets the handles.
			if (pixelFormat == 0)
			{
				this.LostWindow();
				return;
			}
			if (!Gdi.SetPixelFormat(this.ig, pixelFormat, ref descriptor))
			{
				this.LostWindow();
				return;
			}
			this.ih = Wgl.wglCreateContext(this.ig);
			if (this.ih == IntPtr.Zero)
			{
				this.LostWindow();
				return;
			}
			if (!Wgl.wglMakeCurrent(this.ig, this.ih))
			{
				this.LostWindow();
				return;
			}
			// Capability queries need a current context, so this can only run after wglMakeCurrent
			// succeeds.
			this.ib.AquireProperties();
			// Height -12 asks for a 12-unit character height; 900 is the weight.
			IntPtr font = Gdi.CreateFont(-12, 0, 0, 0, 900, false, false, false, 0, 4, 0, 4, 0, A.LN.L(17667));
			IntPtr oldFont = Gdi.SelectObject(this.ig, font);
			// Reserves 256 list ids; wglUseFontOutlines then fills one list for each character
			// code 0 to 255, starting at DR.
			this.DR = Gl.glGenLists(256);
			Wgl.wglUseFontOutlines(this.ig, 0, 255, this.DR, 0f, 0f, 1, this.ij);
			// SelectObject gives back the font it replaces, so reselecting the old font returns
			// the created one, which is then deleted.
			bool deleted = Gdi.DeleteObject(Gdi.SelectObject(this.ig, oldFont)); // delete font
			// Sets default GL state once for the new context.
			this.T();
		}
		public override void LostWindow()
		{
			// Cached GL objects are released while the context is still current, then the font
			// lists, then the context itself, and only then the DC it was created on.
			this.ic.L();
			this.K();
			this.id.L();
			this.V();
			Gl.glDeleteLists(this.DR, 256);
			this.DR = -1;
			if (this.ih != IntPtr.Zero)
			{
				bool result = Wgl.wglMakeCurrent(IntPtr.Zero, IntPtr.Zero);
				Wgl.wglDeleteContext(this.ih);
				this.ih = IntPtr.Zero;
			}
			if (this.ig != IntPtr.Zero)
			{
				bool result = User.ReleaseDC(this.Window, this.ig);
				this.ig = IntPtr.Zero;
			}
			base.LostWindow();
		}
		public override void Resize(int width, int height)
		{
			base.Resize(width, height);
		}
		public override void Render(Brivelin.MeltaBex.Public.ISceneGraph theScene, Brivelin.MeltaBex.Public.ICameraNode theCamera)
		{
			base.Render(theScene, theCamera);
			// base.Render has already run at this point; with no scene, camera, DC or context,
			// nothing is drawn.
			if (theScene == null || theCamera == null) return;
			if (this.ig == IntPtr.Zero) return;
			if (this.ih == IntPtr.Zero) return;
			this.WR++;
			this.ic.P();
			this.id.T();
			// The lock is held across drawing and buffer swap and is always released in finally,
			// after which O() runs, even when drawing threw.
			Brivelin.MeltaBex.Public.SceneManager.GetRenderLock();
			try
			{
				bool current = Wgl.wglMakeCurrent(this.ig, this.ih);
				// P draws the scene in GouraudTextured mode every time; in other modes it draws
				// only when ui returns false.
				if (this.DisplayMode == Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured || !this.ui(theScene, theCamera))
					this.P(theScene, theCamera);
				bool swapped = Gdi.SwapBuffers(this.ig);
			}
			catch { }
			finally
			{
				Brivelin.MeltaBex.Public.SceneManager.ReleaseRenderLock();
				this.O();
			}
		}
		public override Bitmap RenderToImage(Brivelin.MeltaBex.Public.ISceneGraph theScene, Brivelin.MeltaBex.Public.ICameraNode theCamera, int imageWidth, int imageHeight)
		{
			// Returns null for a missing scene or camera or a zero size.
			if (theScene == null || theCamera == null || imageWidth == 0 || imageHeight == 0) return (null);
			if (this.ig == IntPtr.Zero)
				if (this.ih == IntPtr.Zero)
					return (null);
			// Each side is clamped to the largest texture size; for example, with MaxTexSize 2048,
			// a 4096 x 1024 request becomes 2048 x 1024, and the bitmap is returned at that size.
			if (imageWidth > this.ib.MaxTexSize) imageWidth = this.ib.MaxTexSize;
			if (imageHeight > this.ib.MaxTexSize) imageHeight = this.ib.MaxTexSize;
			int oldWidth = this.Width;
			int oldHeight = this.Height;
			// Resizing first makes the viewport and projection used by P match the image; the old
			// size is restored in finally.
			this.Resize(imageWidth, imageHeight);
			base.Render(theScene, theCamera);
			Brivelin.MeltaBex.Public.SceneManager.GetRenderLock();
			int frameBuffer = -1;
			int colorBuffer = -1;
			int depthBuffer = -1;
			int colorTexture = -1;
			int depthTexture = -1;
			Bitmap image = null;
			try
			{
				bool current = Wgl.wglMakeCurrent(this.ig, this.ih);
				// Builds a framebuffer with colour and depth renderbuffers and checks that it is
				// complete before rendering into it.
				if (this.ib.CanDoFrameBufferObjects)
				{
					int[] ids = new int[1];
					Gl.glGenFramebuffersEXT(1, ids); frameBuffer = ids[0];
					Gl.glBindFramebufferEXT(Gl.GL_FRAMEBUFFER_EXT, frameBuffer);
					Gl.glGenRenderbuffersEXT(1, ids); colorBuffer = ids[0];
					Gl.glBindRenderbufferEXT(Gl.GL_RENDERBUFFER_EXT, colorBuffer);
					Gl.glRenderbufferStorageEXT(Gl.GL_RENDERBUFFER_EXT, this.ib.FBOColorMode, imageWidth, imageHeight);
					Gl.glFramebufferRenderbufferEXT(Gl.GL_FRAMEBUFFER_EXT, Gl.GL_COLOR_ATTACHMENT0_EXT, Gl.GL_RENDERBUFFER_EXT, colorBuffer);
					Gl.glGenRenderbuffersEXT(1, ids); depthBuffer = ids[0];
					Gl.glBindRenderbufferEXT(Gl.GL_RENDERBUFFER_EXT, depthBuffer);
					Gl.glRenderbufferStorageEXT(Gl.GL_RENDERBUFFER_EXT, this.ib.FBODepthMode, imageWidth, imageHeight);
					Gl.glFramebufferRenderbufferEXT(Gl.GL_FRAMEBUFFER_EXT, Gl.GL_DEPTH_ATTACHMENT_EXT, Gl.GL_RENDERBUFFER_EXT, depthBuffer);
					if (Gl.glCheckFramebufferStatusEXT(Gl.GL_FRAMEBUFFER_EXT) != Gl.GL_FRAMEBUFFER_COMPLETE_EXT)
					{ // check against frame-buffer incompleteness
						// On an incomplete framebuffer QR stays 0, so no pixels are read, image
						// stays null and the fallback renderer is used.
						this.QR = 0;
						Gl.glBindFramebufferEXT(Gl.GL_FRAMEBUFFER_EXT, this.QR);
						Brivelin.MeltaBex.Renderer.OpenGLProperties.DeleteFBO(ref colorBuffer, ref depthBuffer, ref frameBuffer);
					}
					else
					{
						// Colour and depth textures are then attached to the same attachment
						// points, taking the place of the renderbuffers.
						Gl.glGenTextures(1, ids); colorTexture = ids[0];
						Gl.glBindTexture(Gl.GL_TEXTURE_2D, colorTexture);
						Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, this.ib.FBOColorMode, imageWidth, imageHeight, 0, Gl.GL_RGBA, Gl.GL_UNSIGNED_BYTE, IntPtr.Zero);
						Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_NEAREST);
						Gl.glTexParameterf(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_NEAREST);
						Gl.glGenTextures(1, ids); depthTexture = ids[0];
						Gl.glBindTexture(Gl.GL_TEXTURE_2D, depthTexture);
						Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, this.ib.FBODepthMode, imageWidth, imageHeight, 0, Gl.GL_DEPTH_COMPONENT, Gl.GL_UNSIGNED_BYTE, IntPtr.Zero);
						Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_DEPTH_TEXTURE_MODE, Gl.GL_INTENSITY);
						Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_NEAREST);
						Gl.glTexParameterf(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_NEAREST);
						Gl.glBindTexture(Gl.GL_TEXTURE_2D, 0);
						Gl.glFramebufferTexture2DEXT(Gl.GL_FRAMEBUFFER_EXT, Gl.GL_COLOR_ATTACHMENT0_EXT, Gl.GL_TEXTURE_2D, colorTexture, 0);
						Gl.glFramebufferTexture2DEXT(Gl.GL_FRAMEBUFFER_EXT, Gl.GL_DEPTH_ATTACHMENT_EXT, Gl.GL_TEXTURE_2D, depthTexture, 0);
						// Marks offscreen rendering as active; the readback and the cleanup in
						// finally both depend on this.
						this.QR = frameBuffer;
						Gl.glDrawBuffer(Gl.GL_COLOR_ATTACHMENT0_EXT);
					}
				}
				if (this.DisplayMode == Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured || !this.ui(theScene, theCamera))
					this.P(theScene, theCamera);
				if (this.QR != 0)
				{
					// Each uint holds one RGBA pixel; read as a little-endian integer, red is the
					// low byte, then green, then blue.
					uint[] pixels = new uint[imageWidth * imageHeight];
					Gl.glReadPixels(0, 0, imageWidth, imageHeight, Gl.GL_RGBA, Gl.GL_UNSIGNED_BYTE, pixels);
					image = new Bitmap(imageWidth, imageHeight, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
					BitmapData data = image.LockBits(new Rectangle(0, 0, imageWidth, imageHeight), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format24bppRgb);
					int stride = data.Stride;
					unsafe
					{
						byte* target = (byte*)((void*)data.Scan0);
						uint[] sourcePixels = pixels;
						// Bitmap rows are padded to a multiple of 4 bytes; for example, width 5
						// gives 15 bytes of pixels and a stride of 16, so 1 padding byte is
						// skipped after each row.
						int padding = stride - imageWidth * 3;
						for (int i = 0; i < imageHeight; i++)
						{
							// GL rows start at the bottom and bitmap rows at the top; with height
							// 4, bitmap row 0 is taken from GL row 3, starting at offset 3 *
							// imageWidth.
							int source = (imageHeight - 1 - i) * imageWidth; // Render scene therefore texture is drawn upside-down
							for (int j = 0; j < imageWidth; j++)
							{
								uint pixel = sourcePixels[source];
								// Format24bppRgb stores bytes in blue, green, red order, so red
								// goes to byte 2 and blue to byte 0.
								target[2] = (byte)(pixel & 255);
								target[1] = (byte)((pixel >> 8) & 255);
								*target = (byte)((pixel >> 16) & 255);
								target += 3;
								source++;
							}
							target += padding;
						}
					}
					image.UnlockBits(data);
				}
			}
			catch
			{
				// Any failure discards the partial image, which sends the call to the fallback
				// renderer below.
				image = null;
			}
			finally
			{
				// Rebinds the window framebuffer, restores GL_BACK as the draw buffer, and frees
				// the framebuffer, renderbuffers and textures created above.
				if (this.QR != 0)
				{
					this.QR = 0;
					Gl.glBindFramebufferEXT(Gl.GL_FRAMEBUFFER_EXT, this.QR);
					Gl.glDrawBuffer(Gl.GL_BACK);
					Brivelin.MeltaBex.Renderer.OpenGLProperties.DeleteFBO(ref colorBuffer, ref depthBuffer, ref frameBuffer);
					Gl.glBindTexture(Gl.GL_TEXTURE_2D, 0);
					int[] ids = new int[1];
					if (colorTexture >= 0)
					{
						ids[0] = colorTexture;
						Gl.glDeleteTextures(1, ids);
					}
					if (depthTexture >= 0)
					{
						ids[0] = depthTexture;
						Gl.glDeleteTextures(1, ids);
					}
				}
				Brivelin.MeltaBex.Public.SceneManager.ReleaseRenderLock();
				this.Resize(oldWidth, oldHeight);
			}
			if (image == null)
			{
				// The fallback renderer is created by name and rendered without a window at the
				// clamped size, with this renderer's background settings. Its Target is copied
				// into a new Bitmap before the renderer is disposed.
				Brivelin.MeltaBex.Public.IRendererImage imageRenderer = (Brivelin.MeltaBex.Public.IRendererImage)(Brivelin.MeltaBex.Public.SceneManager.CreateRenderer(LN.L(2130)));
				imageRenderer.GotWindow(System.IntPtr.Zero);
				imageRenderer.Resize(imageWidth, imageHeight);
				imageRenderer.CopyBackgroundSettingsFrom(this);
				imageRenderer.AAMode = Brivelin.Preview.AntialiasMode.Middle;
				imageRenderer.Render(theScene, theCamera);
				image = new Bitmap((System.Drawing.Image)imageRenderer.Target);
				imageRenderer.LostWindow();
				Brivelin.MeltaBex.Public.SceneManager.DisposeRenderer(imageRenderer);
			}
			return image;
		}
		/// <summary>
		/// Pairs the base transform stack with the GL modelview stack; each push must be matched by
		/// PopTransform.
		/// </summary>
		public override void PushTransform()
		{
			base.PushTransform();
			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
		}
		public override void SetTransform(Brivelin.CyMath.Transform3D trans)
		{
			// A null transform or matrix is ignored without calling base. Otherwise the matrix is
			// multiplied onto the current modelview, so it belongs between PushTransform and
			// PopTransform.
			if (trans == null || trans.Matrix == null) return;
			base.SetTransform(trans);
			this.iw = trans.Matrix.AsArray;
			Gl.glMultMatrixd(this.iw);
		}
		public override void PopTransform()
		{
			base.PopTransform();
			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();
		}
		public override void RenderMe(Brivelin.MeltaBex.Public.ISceneNode node)
		{
			base.RenderMe(node);
			// GouraudTextured and FullFeatured both draw through V(node); a mode not listed draws
			// nothing.
			switch (this.DisplayMode)
			{
				case Brivelin.MeltaBex.Public.DisplayMode.Wire:
					this.W(node);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.Flat:
					this.K(node);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.FlatTextured:
					this.O(node);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured:
					this.V(node);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.HiddenLine:
					this.F(node);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.Inklined:
					this.ZL(node);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.FullFeatured:
					this.V(node);
					break;
			}
		}
		public override void TextureDeleted(Brivelin.MeltaBex.Public.ITexture theTexture)
		{
			base.TextureDeleted(theTexture);
			this.ic.um(theTexture);
		}
		public override void TextureChanged(Brivelin.MeltaBex.Public.ITexture theTexture)
		{
			base.TextureChanged(theTexture);
			this.ic.um(theTexture);
		}
		public override void InvalidateTextureCache()
		{
			this.ic.L();
		}
		public override void InvalidateObjectCache()
		{
			this.K();
		}
		public override void ObjectRemovedFromSceneGraph(Brivelin.MeltaBex.Collections.IDisplayListList nodes)
		{
			// An empty or null list returns without notifying id.
			if (nodes == null || nodes.Count == 0) return;
			Brivelin.MeltaBex.Collections.IDisplayListEnumerator enumerator = nodes.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					Brivelin.MeltaBex.Public.IDisplayList displayList = enumerator.Current;
					// Each removed display list goes to T(displayList) before id.P is called once
					// for the whole batch.
					this.T(displayList);
				}
			}
			finally
			{
				if (enumerator is System.IDisposable) ((System.IDisposable)enumerator).Dispose();
			}
			this.id.P();
		}
		public override void ObjectAddedToSceneGraph(Brivelin.MeltaBex.Collections.IDisplayListList nodes)
		{
			this.id.P();
		}
		public override void ObjectTransformed(Brivelin.MeltaBex.Collections.IDisplayListList nodes)
		{
			this.id.P();
		}
		public static void P() {
			// Reads the version string of the current context; the value is not kept.
			string version = Gl.glGetString(Gl.GL_VERSION);
		}

		protected void T()
		{
			Tao.OpenGl.Gl.glShadeModel(Tao.OpenGl.Gl.GL_SMOOTH);
			Tao.OpenGl.Gl.glClearDepth(1.0f);
			Tao.OpenGl.Gl.glEnable(Tao.OpenGl.Gl.GL_DEPTH_TEST);
			Tao.OpenGl.Gl.glDepthFunc(Tao.OpenGl.Gl.GL_LEQUAL);
			Tao.OpenGl.Gl.glHint(Tao.OpenGl.Gl.GL_PERSPECTIVE_CORRECTION_HINT, Tao.OpenGl.Gl.GL_NICEST);
			Tao.OpenGl.Gl.glCullFace(Tao.OpenGl.Gl.GL_BACK);
			// The blend function is set here while blending stays disabled; P disables blending
			// again before each frame.
			Tao.OpenGl.Gl.glBlendFunc(Tao.OpenGl.Gl.GL_ONE_MINUS_SRC_ALPHA, Tao.OpenGl.Gl.GL_SRC_ALPHA);
			Tao.OpenGl.Gl.glDisable(Tao.OpenGl.Gl.GL_BLEND);
			Tao.OpenGl.Gl.glDisable(Tao.OpenGl.Gl.GL_POLYGON_SMOOTH);
			Tao.OpenGl.Gl.glHint(Tao.OpenGl.Gl.GL_LINE_SMOOTH_HINT, Tao.OpenGl.Gl.GL_NICEST);
			Tao.OpenGl.Gl.glLineWidth(1.0f);
			// Normals scaled by model transforms are renormalized, which keeps lighting correct
			// under non-unit scales.
			Tao.OpenGl.Gl.glEnable(Tao.OpenGl.Gl.GL_NORMALIZE);
			// Resets the texture matrix and leaves MODELVIEW as the current matrix mode, which
			// SetTransform relies on.
			Tao.OpenGl.Gl.glMatrixMode(Tao.OpenGl.Gl.GL_TEXTURE);
			Tao.OpenGl.Gl.glLoadIdentity();
			Tao.OpenGl.Gl.glMatrixMode(Tao.OpenGl.Gl.GL_MODELVIEW);
		}
		protected void P(Brivelin.MeltaBex.Public.ISceneGraph L, Brivelin.MeltaBex.Public.ICameraNode M)
		{
			// The viewport comes from the current Width and Height, so the Resize in RenderToImage
			// takes effect here.
			Tao.OpenGl.Gl.glViewport(0, 0, this.Width, this.Height);
			Tao.OpenGl.Gl.glEnable(Tao.OpenGl.Gl.GL_CULL_FACE);
			Tao.OpenGl.Gl.glCullFace(Tao.OpenGl.Gl.GL_BACK);
			Tao.OpenGl.Gl.glDisable(Tao.OpenGl.Gl.GL_BLEND);
			Tao.OpenGl.Gl.glDisable(Tao.OpenGl.Gl.GL_TEXTURE_2D);
			Tao.OpenGl.Gl.glDepthMask(Tao.OpenGl.Gl.GL_TRUE);
			this.H(M);
			Tao.OpenGl.Gl.glMatrixMode(Tao.OpenGl.Gl.GL_PROJECTION);
			// The projection is loaded first, then the pure view matrix becomes the base of the
			// modelview stack onto which SetTransform multiplies node transforms.
			this.iw = base.GetProjectionMatrix().AsArray;
			Tao.OpenGl.Gl.glLoadMatrixd(this.iw);
			Tao.OpenGl.Gl.glMatrixMode(Tao.OpenGl.Gl.GL_MODELVIEW);
			this.iw = this.GetViewMatrix().AsArray;
			Tao.OpenGl.Gl.glLoadMatrixd(this.iw);
			this.BL(L);
			// Per-frame state is reset before the mode-specific drawing runs.
			this.ii = null;
			this.il = null;
			this.ix.Clear();
			this.KR = -1;
			switch (this.DisplayMode)
			{
				case Brivelin.MeltaBex.Public.DisplayMode.Wire:
					this.U(L);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.Flat:
					this.W(L);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.FlatTextured:
					this.K(L);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured:
					this.O(L);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.HiddenLine:
					this.V(L);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.Inklined:
					this.F(L);
					break;
				case Brivelin.MeltaBex.Public.DisplayMode.FullFeatured:
					this.O(L);
					break;
			}
			if (ShowMeasurements)
				this.P(L);
			this.T(L);
			// Held-back nodes are drawn after everything else, with im set to true for the
			// duration; Wire and HiddenLine have no case, so such nodes are skipped in those
			// modes. The list is cleared afterwards.
			if (il != null && il.Count > 0)
			{
				this.K(M);
				this.im = true;
				Brivelin.MeltaBex.Collections.ISceneNodeEnumerator enumerator = this.il.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						Brivelin.MeltaBex.Public.ISceneNode node = enumerator.Current;
						this.PushTransform();
						this.SetTransform(node.WorldTransform);
						switch (this.DisplayMode)
						{
							case Brivelin.MeltaBex.Public.DisplayMode.Flat:
								this.K(node);
								break;
							case Brivelin.MeltaBex.Public.DisplayMode.FlatTextured:
								this.O(node);
								break;
							case Brivelin.MeltaBex.Public.DisplayMode.GouraudTextured:
								this.V(node);
								break;
							case Brivelin.MeltaBex.Public.DisplayMode.Inklined:
								this.ZL(node);
								break;
							case Brivelin.MeltaBex.Public.DisplayMode.FullFeatured:
								this.V(node);
								break;
						}
						this.PopTransform();
					}
				}
				finally
				{
					if (enumerator is System.IDisposable) ((System.IDisposable)enumerator).Dispose();
				}
				this.il.Clear();
				this.im = false;
			}
			if (this.SnapPointsVisible && this.ix.Count > 0)
				this.U();
			this.ii = null;
		}
		private void H(string L, string M)
		{
			// Logs the pair of strings at Error level.
			Brivelin.PrilaZo.Logging.Log(this, L, M, Brivelin.PrilaZo.LoggingType.Error);
		}
		private void P(Brivelin.MeltaBex.Public.IDisplayList L)
		{
			// Three drawing paths are tried in order: vertex buffer objects, client-side double
			// arrays, and immediate mode.
			if (this.ib.CanDoVertexBufferObjects)
			{
				try
				{
					int vbo_vertex, vbo_normal, vbo_texCoord, vbo_faces;
					// When T returns true, the buffers are drawn unindexed with glDrawArrays over
					// FaceCount * 3 vertices, one vertex per triangle corner.
					if (this.T(L, out vbo_vertex, out vbo_normal, out vbo_texCoord, out vbo_faces))
					{
						Gl.glEnableClientState(Gl.GL_VERTEX_ARRAY); Gl.glEnableClientState(Gl.GL_NORMAL_ARRAY); Gl.glEnableClientState(Gl.GL_TEXTURE_COORD_ARRAY);
						Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, vbo_vertex); Gl.glVertexPointer(3, Gl.GL_FLOAT, 0, IntPtr.Zero);
						Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, vbo_normal); Gl.glNormalPointer(Gl.GL_FLOAT, 0, IntPtr.Zero);
						Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, vbo_texCoord); Gl.glTexCoordPointer(2, Gl.GL_FLOAT, 0, IntPtr.Zero);
						Gl.glDrawArrays(Gl.GL_TRIANGLES, 0, L.FaceCount * 3);
						Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, 0); Gl.glBindBufferARB(Gl.GL_ELEMENT_ARRAY_BUFFER_ARB, 0);
						Gl.glDisableClientState(Gl.GL_VERTEX_ARRAY); Gl.glDisableClientState(Gl.GL_NORMAL_ARRAY); Gl.glDisableClientState(Gl.GL_TEXTURE_COORD_ARRAY);
						return;
					}
				}
				catch
				{
					// Buffer objects are switched off for the renderer before the retry, so the
					// recursive call cannot come back into this branch.
					this.ib.CanDoVertexBufferObjects = false;
					this.P(L);
					return;
				}
			}
			this.io = L.Vertices.Vertices;
			this.ip = L.Vertices.Normals;
			this.iq = L.Vertices.TexCoords;
			this.ir = L.Faces;
			// Indexed draw straight from the double arrays, with Faces supplying three vertex
			// indices per triangle.
			if (this.ie)
			{
				try
				{
					Tao.OpenGl.Gl.glVertexPointer(3, Tao.OpenGl.Gl.GL_DOUBLE, 0, this.io);
					Tao.OpenGl.Gl.glEnableClientState(Tao.OpenGl.Gl.GL_VERTEX_ARRAY);
					Tao.OpenGl.Gl.glNormalPointer(Tao.OpenGl.Gl.GL_DOUBLE, 0, this.ip);
					Tao.OpenGl.Gl.glEnableClientState(Tao.OpenGl.Gl.GL_NORMAL_ARRAY);
					Tao.OpenGl.Gl.glTexCoordPointer(2, Tao.OpenGl.Gl.GL_DOUBLE, 0, this.iq);
					Tao.OpenGl.Gl.glEnableClientState(Tao.OpenGl.Gl.GL_TEXTURE_COORD_ARRAY);
					Tao.OpenGl.Gl.glDrawElements(Tao.OpenGl.Gl.GL_TRIANGLES, L.FaceCount * 3, Tao.OpenGl.Gl.GL_UNSIGNED_INT, this.ir);
				}
				catch
				{
					// The flag is cleared before retrying, so the recursive call goes straight to
					// immediate mode.
					this.ie = false;
					this.P(L);
					return;
				}
			}
			if (!this.ie)
			{
				int count = L.FaceCount * 3;
				int[] faces = this.ir;
				double[] vertices = this.io;
				double[] normals = this.ip;
				double[] texCoords = this.iq;
				Tao.OpenGl.Gl.glBegin(Tao.OpenGl.Gl.GL_TRIANGLES);
				try
				{
					for (int i = 0; i < count; i++)
					{
						int index = faces[i];
						// Positions and normals hold three doubles per vertex and texture
						// coordinates two; for example, index 7 reads positions 21 to 23 and
						// texture coordinates 14 and 15.
						int vertexOffset = index * 3;
						int texOffset = index * 2;
						Tao.OpenGl.Gl.glNormal3d(normals[vertexOffset], normals[vertexOffset + 1], normals[vertexOffset + 2]);
						Tao.OpenGl.Gl.glTexCoord2d(texCoords[texOffset], texCoords[texOffset + 1]);
						Tao.OpenGl.Gl.glVertex3d(vertices[vertexOffset], vertices[vertexOffset + 1], vertices[vertexOffset + 2]);
					}
				}
				catch { }
				finally
				{
					Tao.OpenGl.Gl.glEnd();
				}
			}
		}
		private void P(Brivelin.MeltaBex.Public.ISceneNode L)
		{
			Brivelin.MeltaBex.Public.IBounds bounds = L.WorldBounds;
			// The box is enlarged by a margin; for example, BoxMin (0,0,0), SphereCenter (1,1,1)
			// and radius 2 give a margin of (0.1,0.1,0.1), so the box runs from -0.1 to BoxMax +
			// 0.1.
			Brivelin.CyMath.Vector3 margin = (bounds.SphereCenter - bounds.BoxMin) * (bounds.SphereRadius * 0.05);
			Brivelin.CyMath.Vector3 min = bounds.BoxMin - margin;
			Brivelin.CyMath.Vector3 max = bounds.BoxMax + margin;
			Tao.OpenGl.Gl.glMatrixMode(Tao.OpenGl.Gl.GL_MODELVIEW);
			Tao.OpenGl.Gl.glPushMatrix();
			// World bounds need the pure view matrix, and the push and pop leave the caller's
			// modelview as it was.
			this.iw = this.GetViewMatrix().AsArray;
			Tao.OpenGl.Gl.glLoadMatrixd(this.iw);
			Tao.OpenGl.Gl.glColor3d(0f, 1f, 0f);
			Tao.OpenGl.Gl.glBegin(Tao.OpenGl.Gl.GL_LINES);
			// Eight pairs draw the four edges of the min-z face and the four of the max-z face;
			// the last four pairs join them with vertical edges, 12 edges in all.
			Tao.OpenGl.Gl.glVertex3d(min.x, min.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, min.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, min.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, max.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, max.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, max.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, max.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, min.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, min.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, min.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, min.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, max.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, max.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, max.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, max.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, min.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, min.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, min.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, max.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, max.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, min.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(max.x, min.y, min.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, max.y, max.z);
			Tao.OpenGl.Gl.glVertex3d(min.x, max.y, min.z);
			Tao.OpenGl.Gl.glEnd();
			Tao.OpenGl.Gl.glPopMatrix();
		}
	}
}
