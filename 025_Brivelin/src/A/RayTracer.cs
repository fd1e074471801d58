/*
 * Renders a scene graph into a 32-bit ARGB frame buffer by ray tracing it on one worker thread per
 * logical processor. Render builds the camera, light and acceleration data, splits the frame into
 * 32-pixel tiles, and then polls on the calling thread, pumping window messages and reporting
 * progress, while each RenderWorker takes tile indices from GetNextTile under a shared mutex. For
 * each pixel, RenderPixel casts one centred ray or several jittered rays through InitRay and
 * TraceRay. TraceRay recurses up to MaxDepth for refraction, reflection and one-sided back faces,
 * and adds emissive, ambient or occlusion, direct and environment light. Finished pixels are
 * packed into frameBuffer, copied to Window each time a tile is requested, and copied into a
 * Bitmap on the first read of Target.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Brivelin.PrilaZo.Win32;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Renderer;
using Brivelin.Preview;

namespace A
{
    /// <summary>
    /// Every worker thread shares one instance. The fields set up in Render before the threads
    /// start are only read while tracing. The exceptions are nextTile, which is guarded by
    /// tileMutex, abortRender, and frameBuffer, where each thread writes only the pixels of the
    /// tiles it was given.
    /// </summary>
    internal class RayTracer : RendererBase, Brivelin.MeltaBex.Public.IRendererImage, Brivelin.MeltaBex.Public.IRenderer
    {
        // Progress event
        private ProgressEventFunc progressHandler;
        // Private constants
        private const double RayOffset = 0.0005;
        /// <summary>
        /// TraceRay returns black once depth reaches this value. Each worker's stacks hold MaxDepth
        /// + 1 entries, and RenderPixel uses the last entry for accumulating samples.
        /// </summary>
        private const int MaxDepth = 6;
        /// <summary>
        /// Edge tiles are clipped to the frame, so they can be narrower or shorter than this.
        /// </summary>
        private const int TileSize = 32; // tile size
        // Private temporary renderer variables
        private bool abortRender = false; // abort render function?
        /// <summary>
        /// Render pumps window messages while it waits, so this flag makes Render and Resize return
        /// at once if they are re-entered during a render.
        /// </summary>
        private bool renderInProgress = false; // render function in progress?
        private int aoSamples = 10; // ambient occlusion samples
        private ThreadPriority threadPriority = ThreadPriority.Normal; // priority of rendering threads
        /// <summary>
        /// Serializes tile handout and the window blit in GetNextTile. A new mutex is created for
        /// each render.
        /// </summary>
        private Mutex tileMutex; // rendering thread synchronization
        /// <summary>
        /// Indexed by each worker's threadIndex, so no generator is used by two threads. All are
        /// built with the same seed, so every thread draws the same sequence.
        /// </summary>
        private RandomGenerator[] randomGenerators; // random number generators for each thread
        private int tileCount; // nr of tiles
        private Tile[] tiles; // tiles array
        /// <summary>
        /// Index of the next tile to hand out. The wait loop in Render ends when it reaches
        /// tileCount, and an abort sets it to tileCount so no further tiles are given out.
        /// </summary>
        private int nextTile; // tile iterator
        /// <summary>
        /// After InitCamera, camDirection holds the unnormalized direction through screen point (0,
        /// 0), and the step vectors give the change per pixel. A ray through the frame centre
        /// therefore gets the camera's own direction back.
        /// </summary>
        private Vector3 camPosition, camDirection, camStepX, camStepY; // position, direction, horizontal and vertical step vectors
        /// <summary>
        /// Sub-pixel sample positions, each kept near the centre of its own grid cell. They are
        /// shared read-only by all workers.
        /// </summary>
        private Vector2[] jitterOffsets; // jittered grid offsets
        /// <summary>
        /// Radians per pixel, set by InitCamera only in panorama mode.
        /// </summary>
        private double panoramaFactorY, panoramaFactorX; // factors for panorama mode
        private double aoIntensity = 1.0; // AO intensity
        private int envSamples = 20; // EnvLight samples
        private double envIntensity = 3.0; // EnvLight intensity
        private bool envShadows = true; // EnvLight cast shadows
        /// <summary>
        /// Counts the scene lights plus one when the environment light is used.
        /// </summary>
        private int lightCount; // nr of lights
        private LightInfo[] lights; // lights array
        /// <summary>
        /// Sum of LightColor * AmbientIntensity over every enabled light that has ambient,
        /// including lights with neither direction nor position.
        /// </summary>
        private Color4 ambientColor; // ambient color of the lights
        /// <summary>
        /// Largest channel of ambientColor. It is used only as a threshold that decides whether
        /// flat ambient light is added.
        /// </summary>
        private double ambientIntensity; // ambient color intensity
        private bool useEnvLight; // is EnvLight used?
        private TriRayAccelerator accelerator; // ray-tri accelerator
        /// <summary>
        /// Header describing frameBuffer to GDI when it is stretched onto Window.
        /// </summary>
        private Gdi32Api.BITMAPINFO bitmapInfo; // frame buffer bitmap header
        /// <summary>
        /// One packed ARGB value per pixel, stored row by row from the top. Allocated anew by each
        /// Render.
        /// </summary>
        private int[] frameBuffer = null; // frame buffer for rendering
        /// <summary>
        /// Row stride used when writing pixels, captured from Width at the start of Render.
        /// </summary>
        private int bufferWidth; // frame buffer width
        /// <summary>
        /// Integer value of AAMode. Values above 1 switch RenderPixel to multi-sampling over
        /// (gridSize - 1)^2 jittered offsets.
        /// </summary>
        private int gridSize; // jittered grid size

        // Properties
        private Brivelin.Preview.AntialiasMode aaMode = AntialiasMode.None;
        private bool ambientOcclusion = false; // AO on/off
        private int shadowSamples = -1; // overall shadow samples; <= 0 = use the light's own
        private bool environmentLighting = false; // environment lighting on/off
        private bool panorama = false; // panorama on/off
        private bool smoothShadows = false; // smooth shadows on/off
        private Bitmap targetImage = null; // output image

        /// <summary>
        /// Only forwards the factory. All render data is built per call in Render.
        /// </summary>
        public RayTracer(Brivelin.MeltaBex.Public.IRendererFactory factory) : base(factory) {}

        // JB - Override
        public override void Resize(int width, int height)
        {
            // Ignored during a render, so Width and Height cannot change while workers index
            // frameBuffer with them.
            if(renderInProgress) return;
            base.Resize(width, height);
        }

        // BC - Override
        public override void Render(ISceneGraph theScene, Brivelin.MeltaBex.Public.ICameraNode theCamera)
        {
            // check if render is in progress
            if(renderInProgress) return;
            // Set before any setup work, so that a re-entrant call coming through
            // Application.DoEvents below returns at once.
            renderInProgress = true;

            // set Preview-specific stuff
            base.Render(theScene, theCamera);

            // frame dimensions
            int width = bufferWidth = Width;
            int height = Height;
            // One worker thread and one random generator per logical processor. The same count is
            // passed to the accelerator, which receives each worker's index.
            int numthreads = System.Environment.ProcessorCount;

            // dispose of current image
            if(targetImage != null) targetImage.Dispose();
            targetImage = null;

            // initialize offscreen device context
            bitmapInfo.biSize = 40; bitmapInfo.biWidth = width; bitmapInfo.biHeight = -height; bitmapInfo.biPlanes = 1;
            // 32 bits per pixel with compression 0, which is uncompressed BI_RGB, so every int of
            // frameBuffer is one pixel.
            bitmapInfo.biBitCount= 32; bitmapInfo.biCompression = 0; bitmapInfo.biSizeImage = 0; bitmapInfo.biXPelsPerMeter = 0;
            bitmapInfo.biYPelsPerMeter = 0; bitmapInfo.biClrUsed = 0; bitmapInfo.biClrImportant = 0; bitmapInfo.colors = 0;

            // Fresh zeroed buffer, so tiles not yet rendered show as black in the window blits.
            frameBuffer = new int[width * height];

            // initialize progress data
            RenderProgressEventArgs progressargs = null;
            // The argument object exists only when a handler is attached, and the same instance is
            // reused for every progress call.
            if(progressHandler != null) progressargs = new RenderProgressEventArgs();

            // initialize rendering thread random number generators
            randomGenerators = new RandomGenerator[numthreads];
            for(int i = 0; i < numthreads; i++) randomGenerators[i] = new RandomGenerator(0x1267);

            // initialize camera
            InitCamera(theCamera);

            // initialize scene
            InitScene(theScene);

            // initialize ray accelerator
            accelerator = new TriRayAccelerator();
            // Compiled for numthreads, matching the threadIndex values 0 to numthreads - 1 passed
            // into every intersection call.
            accelerator.Compile(theScene.DrawableObjects, numthreads);

            // initialize rendering area
            nextTile = 0;
            // Rounds up so the tile grid covers the frame. For example, width 100 gives 100 / 32 =
            // 3, and since 96 < 100 that becomes 4 columns, the last spanning pixels 96 to 99.
            int w = width / TileSize;
            if(w * TileSize < width) w++;
            int h = height / TileSize;
            if(h * TileSize < height) h++;
            tileCount = w * h;
            tiles = new Tile[tileCount];
            // Walks rows then columns in the same order the count was made, so the loops fill
            // exactly tileCount entries.
            for(int y = 0, i = 0; y < height; y += TileSize)
            {
                for(int x = 0; x < width; x += TileSize, i++)
                {
                    tiles[i] = new Tile();
                    // Right and Bottom are exclusive bounds. The following two lines clip edge
                    // tiles to the frame.
                    tiles[i].Left = x; tiles[i].Top = y; tiles[i].Right = x + TileSize; tiles[i].Bottom = y + TileSize;
                    if(tiles[i].Right > width) tiles[i].Right = width;
                    if(tiles[i].Bottom > height) tiles[i].Bottom = height;
                }
            }

            // Cleared before the threads start, so an abort left over from a previous render does
            // not stop the new one.
            abortRender = false;
            if(tileMutex != null) tileMutex.Close();
            tileMutex = new Mutex(false);
            RenderWorker[] threads = new RenderWorker[numthreads];
            Thread[] ts = new Thread[numthreads];

            // create rendering threads
            for(int i = 0; i < numthreads; i++)
            {
                // Each worker is constructed here on the calling thread, after InitScene, so its
                // stacks and caches exist before its thread runs.
                threads[i] = new RenderWorker(this, i);
                ts[i] = new Thread(new ThreadStart(threads[i].Run));
                ts[i].Priority = threadPriority; ts[i].Start();
            }

            // wait for all the rendering threads to finish
            while(nextTile < tileCount)
            {
                Application.DoEvents();
                if(progressHandler != null)
                {
                    progressargs.Abort = false;
                    // Progress is the share of tiles handed out. For example, 10 of 40 tiles gives
                    // 25.
                    progressargs.Progress = (double) nextTile / (double) tileCount * 100.0;
                    progressHandler((object) this, progressargs);
                    // On abort, setting nextTile to tileCount makes GetNextTile return false.
                    // abortRender makes workers leave even in the middle of a tile.
                    if(progressargs.Abort)
                    {
                        nextTile = tileCount;
                        abortRender = true;
                        break;
                    }
                }
                Thread.Sleep(200);
            }
            // Waits for every worker, so the accelerator is cleared and renderInProgress reset
            // only after no thread still traces.
            for(int i = 0; i < numthreads; i++) ts[i].Join();
            // Final report. After an abort nextTile equals tileCount, so this call also reports
            // 100.
            if(progressHandler != null)
            {
                progressargs.Abort = false;
                progressargs.Progress = (double) nextTile / (double) tileCount * 100.0;
                progressHandler((object) this, progressargs);
            }

            renderInProgress = false;

            // release memory of temporary rendering data
            accelerator.Clear();
        }

        // BC - Override
        public override Bitmap RenderToImage(ISceneGraph theScene, ICameraNode theCamera, int imageWidth, int imageHeight)
        {
            // Returns null for a missing scene or camera, or a zero width or height. The render
            // itself runs at the requested size.
            if(theScene == null || theCamera == null || imageWidth == 0 || imageHeight == 0) return null;
            int width, height;
            width = Width; height = Height;
            // Renders at the requested size and then restores the previous size. The size change
            // happens while no render is in progress, so Resize is not ignored.
            Resize(imageWidth, imageHeight);
            Render(theScene, theCamera);
            // Copies Target, so the returned image does not depend on targetImage, which the next
            // Render disposes.
            Bitmap image = new Bitmap(Target);
            Resize(width, height);
            return image;
        }

        //****************************************************************
        // IMAGE RENDERER INTERFACE

        // AAMode - get
        // AAMode - set
        public virtual AntialiasMode AAMode { get { return aaMode; } set { aaMode = value; } }

        // Target - get
        public unsafe virtual Bitmap Target
        {
            // Built lazily from frameBuffer on the first read after a render and cached until the
            // next Render disposes it.
            get
            {
                // create image first
                if(targetImage == null)
                {
                    // safety
                    if(frameBuffer == null) throw new BaseInvalidOperationException(LN.L(0x3A3C9));
                    // Uses the current Width and Height, which match frameBuffer because Render
                    // allocates it at that size and Resize is refused while rendering.
                    targetImage = new Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
                    System.Drawing.Imaging.BitmapData data = targetImage.LockBits(new Rectangle(0, 0, Width, Height),
                        System.Drawing.Imaging.ImageLockMode.ReadWrite,
                        System.Drawing.Imaging.PixelFormat.Format32bppArgb);
                    int lis, i;
                    uint* pixels = (uint*) data.Scan0.ToPointer();
                    lis = data.Height * data.Width;
                    // Copies the packed ints in one run. At 32 bits per pixel each row is exactly
                    // Width * 4 bytes, so rows follow each other, and the a<<24 | r<<16 | g<<8 | b
                    // layout is the memory layout of Format32bppArgb.
                    for(i = 0; i < lis; i++) { *(pixels++) = (uint) frameBuffer[i]; }
                    targetImage.UnlockBits(data);
                }
                return targetImage;
            }
        }

        // AmbientOcclusion - get
        // AmbientOcclusion - set
        public virtual bool AmbientOcclusion { get { return ambientOcclusion; } set { ambientOcclusion = value; } }

        // AmbientOcclusionIntensity - get
        // AmbientOcclusionIntensity - set
        public virtual double AmbientOcclusionIntensity { get { return aoIntensity; } set { aoIntensity = value; } }

        // AmbientOcclusionSamples - get
        // AmbientOcclusionSamples - set
        public virtual int AmbientOcclusionSamples { get { return aoSamples; } set { aoSamples = value; } }

        // EnvironmentLighting - get
        // EnvironmentLighting - set
        public virtual bool EnvironmentLighting { get { return environmentLighting; } set { environmentLighting = value; } }

        // EnvironmentLightingSamples - get
        // EnvironmentLightingSamples - set
        public virtual int EnvironmentLightingSamples { get { return envSamples; } set { envSamples = value; } }

        // EnvironmentLightingIntensity - get
        // EnvironmentLightingIntensity - set
        public virtual double EnvironmentLightingIntensity { get { return envIntensity; } set { envIntensity = value; } }

        // EnvironmentLightingShadows - get
        // EnvironmentLightingShadows - set
        public virtual bool EnvironmentLightingShadows { get { return envShadows; } set { envShadows = value; } }

        // Priority - get
        // Priority - set
        public virtual ThreadPriority Priority { get { return threadPriority; } set { threadPriority = value; } }

        // Panorama - get
        // Panorama - set
        public virtual bool Panorama { get { return panorama; } set { panorama = value; } }

        // SmoothShadows - get
        // SmoothShadows - set
        public virtual bool SmoothShadows { get { return smoothShadows; } set { smoothShadows = value; } }

        // ShadowSampleCount - get
        // ShadowSampleCount - set
        public virtual int ShadowSampleCount { get { return shadowSamples; } set { shadowSamples = value; } }

        // ProgressAbort - add
        // ProgressAbort - remove
        public event ProgressEventFunc ProgressAbort
        {
            // Lock-free add. It combines with the handler it read and retries whenever another
            // thread replaced progressHandler before the compare-exchange.
            add { ProgressEventFunc oldvalue, newvalue;
                do { oldvalue = progressHandler; newvalue = (ProgressEventFunc)Delegate.Combine(oldvalue, value);
                } while((object)oldvalue != (object)System.Threading.Interlocked.CompareExchange<ProgressEventFunc>(ref progressHandler, newvalue, oldvalue));
            }
            // Same retry loop as add, removing the delegate instead of combining it.
            remove { ProgressEventFunc oldvalue, newvalue; do { oldvalue = progressHandler;
                newvalue = (ProgressEventFunc)Delegate.Remove(oldvalue, value);
                } while((object)oldvalue != (object)System.Threading.Interlocked.CompareExchange<ProgressEventFunc>(ref progressHandler, newvalue, oldvalue));
            }
        }
        // IMAGE RENDERER INTERFACE
        //****************************************************************

        /// <summary>get next tile</summary>
        private bool GetNextTile(out int tile)
        {
            // Stays -1 when the method returns false.
            tile = -1;
            // Everything up to the release runs for one worker at a time, including the window
            // update below.
            tileMutex.WaitOne();

            // Each tile request repaints the whole window from frameBuffer, so finished tiles
            // appear while the render runs. Doing it under the mutex keeps the window DC used by
            // one thread at a time.
            if(Window != IntPtr.Zero)
            {
                IntPtr hdc = User32Api.GetDC(Window);
                // Source and destination have the same size, so the frame is copied without
                // scaling.
                Gdi32Api.StretchDIBits(hdc, 0, 0, Width, Height, 0, 0, Width, Height, frameBuffer, ref bitmapInfo, 0, 0x00CC0020);
                User32Api.ReleaseDC(Window, hdc);
            }

            // Hands out indices 0 to tileCount - 1 exactly once each, across all workers.
            if(nextTile < tileCount)
            {
                tile = nextTile; nextTile++;
                tileMutex.ReleaseMutex();
                return true;
            }

            tileMutex.ReleaseMutex();
            return false;
        }

        /// <summary>get background color</summary>
        private void GetBackgroundColor(Ray ray, double screenX, double screenY, bool screenSpace, Color4 color)
        {
            // Writes into color in place. screenSpace is true for primary rays, which lets the
            // image modes use the pixel position directly.
            BackgroundMode mode = BackgroundMode;
            if(mode == BackgroundMode.SingleColor)
            {
                color.CopyValuesFrom(BackgroundColor);
                return;
            }
            // The sign of the direction's z picks the upper or lower blend. For example, z = 0.5
            // lies halfway from HighColor to TopColor, and z = -0.25 gives t = 0.75, three
            // quarters from BottomColor to LowColor. Straight down gives BottomColor, and z = 0
            // gives LowColor.
            if(mode == BackgroundMode.GradientColors)
            {
                double t;
                if(ray.direction.z > 0.0)
                {
                    t = ray.direction.z;
                    color.r = HighColor.r + (TopColor.r - HighColor.r) * t;
                    color.g = HighColor.g + (TopColor.g - HighColor.g) * t;
                    color.b = HighColor.b + (TopColor.b - HighColor.b) * t;
                }
                else
                {
                    t = ray.direction.z + 1.0;
                    color.r = BottomColor.r + (LowColor.r - BottomColor.r) * t;
                    color.g = BottomColor.g + (LowColor.g - BottomColor.g) * t;
                    color.b = BottomColor.b + (LowColor.b - BottomColor.b) * t;
                }
                return;
            }

            ITexture texture = BackgroundImage;
            // Every image mode falls back to BackgroundColor when no image is set.
            if(texture == null) { color.CopyValuesFrom(BackgroundColor); return; }
            // Equirectangular lookup. envU is the polar angle over pi, so z = 1 gives 0 and z = -1
            // gives 1. envV is the azimuth taken from x over 2 pi, mirrored when y >= 0. The
            // azimuth is passed as the first texture coordinate.
            if(mode == BackgroundMode.ImageEnvMap)
            {
                double envU, envV, maxU, maxV;
                envU = Math.Acos(ray.direction.z) / Math.PI;
                envV = Math.Sin(envU * Math.PI);
                if(envV < Double.MaxValue || envV > Double.MinValue) { envV = Math.Acos(ray.direction.x / envV) / (2.0 * Math.PI); }
                if(ray.direction.y >= 0.0) envV = 1.0 - envV;
                // Clamps each coordinate one texel short of 1 so the lookup stays inside the
                // image. For example, a width of 512 gives a maximum of 0.998046875.
                maxV = 1.0 - 1.0 / texture.Width;
                maxU = 1.0 - 1.0 / texture.Height;
                if(envV < 0.0) envV = 0.0;
                if(envV > maxV) envV = maxV;
                if(envU < 0.0) envU = 0.0;
                if(envU > maxU) envU = maxU;
                texture.GetTexel(envV, envU, true, color);
                return;
            }

            // Rays that are not primary are projected onto the faces of a box, which gives u and v
            // in [0, 1] on the first face the ray crosses. side only records whether a face has
            // matched yet.
            int side;
            double u, v;
            side = -1;
            u = v = 0.0;
            if(!screenSpace)
            {
                double dist;
                // dist * direction / 100 equals direction / |direction.z|, the point on the plane
                // |z| = 1. For example, direction (0, 0, 1) gives u = v = 0.5 on side 4, after
                // which u becomes 0.5.
                dist = Math.Abs(100.0 / ray.direction.z);
                u = ((dist * ray.direction.y / 100.0) + 1.0) / 2.0;
                v = ((dist * ray.direction.x / 100.0) + 1.0) / 2.0;
                if(ray.direction.z > 0.0 && u >= 0.0 && u <= 1.0 && v >= 0.0 && v <= 1.0)
                {
                    side = 4; u = 1.0 - u;
                }
                else if(ray.direction.z < 0.0 && u >= 0.0 && u <= 1.0 && v >= 0.0 && v <= 1.0)
                {
                    side = 5; u = 1.0 - u;
                    v = 1.0 - v;
                }
                if(side < 0)
                {
                    dist = Math.Abs(100.0 / ray.direction.y);
                    u = ((dist * ray.direction.x / 100.0) + 1.0) / 2.0;
                    v = ((dist * ray.direction.z / 100.0) + 1.0) / 2.0;
                    if(ray.direction.y > 0.0 && u >= 0.0 && u <= 1.0 && v >= 0.0 && v <= 1.0)
                    {
                        side = 0; v = 1.0 - v;
                    }
                    else if(ray.direction.y < 0.0 && u >= 0.0 && u <= 1.0 && v >= 0.0 && v <= 1.0)
                    {
                        side = 2; u = 1.0 - u;
                        v = 1.0 - v;
                    }
                }
                if(side < 0)
                {
                    dist = Math.Abs(100.0 / ray.direction.x);
                    u = ((dist * ray.direction.y / 100.0) + 1.0) / 2.0;
                    v = ((dist * ray.direction.z / 100.0) + 1.0) / 2.0;
                    if(ray.direction.x > 0.0 && u >= 0.0 && u <= 1.0 && v >= 0.0 && v <= 1.0)
                    {
                        side = 1; u = 1.0 - u;
                        v = 1.0 - v;
                    }
                    else if(ray.direction.x < 0.0 && u >= 0.0 && u <= 1.0 && v >= 0.0 && v <= 1.0)
                    {
                        side = 3; v = 1.0 - v;
                    }
                }
            }

            // Screen-space rays stretch the image over the frame using the pixel position. Other
            // rays keep the box coordinates computed above.
            if(mode == BackgroundMode.ImageStretch)
            {
                if(screenSpace)
                {
                    u = screenX / (double) Width;
                    v = screenY / (double) Height;
                }
            }
            else if(mode == BackgroundMode.ImageCenter)
            {
                double xoffset, yoffset;
                xoffset = (Width - texture.Width) / 2.0;
                yoffset = (Height - texture.Height) / 2.0;
                if(screenSpace)
                {
                    if(screenX < xoffset || screenX >= xoffset + texture.Width) { color.CopyValuesFrom(BackgroundColor); return; }
                    if(screenY < yoffset || screenY >= yoffset + texture.Height) { color.CopyValuesFrom(BackgroundColor); return; }
                    u = (screenX - xoffset) / (double) texture.Width;
                    v = (screenY - yoffset) / (double) texture.Height;
                } else
                {
                    // Maps the box coordinates to a virtual screen position, then applies the same
                    // centring test.
                    screenX = Width * u; screenY = Height * v;
                    if(screenX < xoffset || screenX >= xoffset + texture.Width) { color.CopyValuesFrom(BackgroundColor); return; }
                    if(screenY < yoffset || screenY >= yoffset + texture.Height) { color.CopyValuesFrom(BackgroundColor); return; }
                    u = (screenX - xoffset) / (double) texture.Width;
                    v = (screenY - yoffset) / (double) texture.Height;
                }
            }
            else if(mode == BackgroundMode.ImageTile)
            {
                double xoffset, yoffset;
                // Tiling starts at the configured offsets, and the loops wrap the position into
                // one image period before it is normalized.
                xoffset = ImageOffsetX; yoffset = ImageOffsetY;
                if(screenSpace)
                {
                    while(screenX < xoffset) screenX += texture.Width;
                    while(screenX > texture.Width) screenX -= texture.Width;
                    while(screenY < yoffset) screenY += texture.Height;
                    while(screenY > texture.Height) screenY -= texture.Height;
                    u = screenX / (double) texture.Width;
                    v = screenY / (double) texture.Height;
                }
                else
                {
                    screenX = Width * u; screenY = Height * v;
                    while(screenX < xoffset) screenX += texture.Width;
                    while(screenX > texture.Width) screenX -= texture.Width;
                    while(screenY < yoffset) screenY += texture.Height;
                    while(screenY > texture.Height) screenY -= texture.Height;
                    u = screenX / (double) texture.Width;
                    v = screenY / (double) texture.Height;
                }
            }
            texture.GetTexel(u, v, true, color);
        }

        /// <summary>get color by tracing a ray</summary>
        private void TraceRay(Ray ray, double screenX, double screenY, int depth, bool primary, Color4 result, Color4[] colorStack, Ray[] rayStack, int[] occluders, int threadIndex, MediumStack media)
        {
            // Every path starts from opaque black. At MaxDepth this is the final result, which
            // bounds the recursion.
            result.Set(0, 0, 0, 1);
            if(depth == MaxDepth) return;

            TriRayAccelerator.IntersectionResult x;
            x = new TriRayAccelerator.IntersectionResult();

            // A miss returns the background. primary decides whether the background is looked up
            // by screen position.
            if(!accelerator.Intersection(ray, ref x, threadIndex))
            {
                GetBackgroundColor(ray, screenX, screenY, primary, result);
                return;
            }

            Color4 texel;
            Ray nextRay;
            bool sndpass;
            double r, g, b, a;

            // Scratch objects are indexed by depth, and recursive calls use depth + 1, so a callee
            // never overwrites its caller's texel or nextRay. The callee writes its result into
            // the caller's texel.
            texel = colorStack[depth];
            nextRay = rayStack[depth];
            // The ray hit the back of the geometric normal fnrm. The shading normal is flipped to
            // face the ray, and the flag also routes one-sided materials to the pass-through
            // branch below.
            sndpass = x.fnrm_x * ray.direction.x + x.fnrm_y * ray.direction.y + x.fnrm_z * ray.direction.z > 0.0;
            if(sndpass)
            {
                x.nrm_x = -x.nrm_x; x.nrm_y = -x.nrm_y; x.nrm_z = -x.nrm_z;
            }

            // bump mapping
            if(x.mat.NormalMap != null)
            {
                // Channels map from [0, 1] to [-1, 1] with their sign flipped, and x and y are
                // scaled by NormalMapGain. For example, a texel (0.5, 0.5, 0) gives (0, 0, 1)
                // before normalization. Mip filtering is requested only at depth 0.
                x.mat.NormalMap.GetTexel(x.tex_x, x.tex_y, (depth == 0), texel);
                double px, py, pz, ol;
                px = ((texel.r - 0.5) * -2.0) * x.mat.NormalMapGain;
                py = ((texel.g - 0.5) * -2.0) * x.mat.NormalMapGain;
                pz = ((texel.b - 0.5) * -2.0);
                ol = Math.Sqrt(px*px + py*py + pz*pz);
                if(ol > Double.MinValue)
                {
                    ol = 1.0 / ol;
                    px *= ol; py *= ol; pz *= ol;
                    // rotate the map normal onto the surface normal
                    double s, c;
                    double m11, m12, m13, m21, m22, m23, m31, m32, m33;
                    double nx, ny, nz;
                    s = Math.Sin(Math.Acos((double)x.nrm_z));
                    c = 1.0 - x.nrm_z;
                    m11 = c * (x.nrm_y*x.nrm_y - 1.0) + 1.0;
                    m12 = -(c * (x.nrm_y*x.nrm_x));
                    m13 = -x.nrm_x * s;
                    m21 = -(c * (x.nrm_y*x.nrm_x));
                    m22 = c * (x.nrm_x*x.nrm_x - 1.0) + 1.0;
                    m23 = -x.nrm_y * s;
                    m31 = x.nrm_x * s;
                    m32 = x.nrm_y * s;
                    m33 = x.nrm_z;
                    // apply to nrm
                    nx = px * m11 + py * m21 + pz * m31;
                    ny = px * m12 + py * m22 + pz * m32;
                    nz = px * m13 + py * m23 + pz * m33;
                    ol = 1.0 / Math.Sqrt(nx*nx + ny*ny + nz*nz);
                    nx *= ol; ny *= ol; nz *= ol;
                    // The bumped normal is oriented to the side of the geometric normal fnrm and
                    // stored as the new shading normal.
                    if(nx*x.fnrm_x + ny*x.fnrm_y + nz*x.fnrm_z < 0.0)
                    {
                        x.nrm_x = (float) -nx;
                        x.nrm_y = (float) -ny;
                        x.nrm_z = (float) -nz;
                    } else
                    {
                        x.nrm_x = (float) nx;
                        x.nrm_y = (float) ny;
                        x.nrm_z = (float) nz;
                    }
                }
            }

            // initial color
            r = x.mat.BaseColor.r;
            g = x.mat.BaseColor.g;
            b = x.mat.BaseColor.b;
            a = x.mat.BaseColor.a;

            // sample texture
            if(x.mat.BaseTexture != null)
            {
                // Reflection maps take their coordinates from the ray direction instead of the
                // surface. For example, direction z = 1 and x = 0 give (1.0, 0.5).
                if(x.mat.ReflectionMap)
                {
                    x.tex_x = ((float) ray.direction.z / 2.0f) + 0.5f;
                    x.tex_y = ((float) ray.direction.x / 2.0f) + 0.5f;
                }
                x.mat.BaseTexture.GetTexel(x.tex_x, x.tex_y, true, texel);
                if(x.mat.TextureModulation)
                {
                    // TextureMix blends the base colour toward white before it multiplies the
                    // texel. At mix 1 the result is base * texel, at mix 0 it is the texel alone,
                    // and at mix 0.5 with base 0.4 and texel 0.8 it is (0.2 + 0.5) * 0.8 = 0.56.
                    // Alpha always comes from the texel.
                    r = (r * (1.0 * x.mat.TextureMix) + (1.0 - x.mat.TextureMix)) * texel.r;
                    g = (g * (1.0 * x.mat.TextureMix) + (1.0 - x.mat.TextureMix)) * texel.g;
                    b = (b * (1.0 * x.mat.TextureMix) + (1.0 - x.mat.TextureMix)) * texel.b;
                    a = texel.a;
                } else
                {
                    r = texel.r; g = texel.g; b = texel.b; a = texel.a;
                }
            }

            // transparency
            double transmitted = 1.0;
            if(x.mat.HasTransparency)
            {
                double alpha, beta;
                bool inside;
                // Opacity is turned into a transmitted share clamped to [0, 1]. For example, texel
                // alpha 1 and Transparency 0.3 give 0.3.
                alpha = 1.0 - a + x.mat.Transparency;
                if(alpha > 1.0) alpha = 1.0; else if(alpha < 0.0) alpha = 0.0;
                // If the object's id is already on the medium stack, the ray is inside the object
                // and this hit is its exit.
                inside = media.Contains((int) x.objID);
                if(alpha > 0.01)
                {
                    double k1, k2, k3, k4, k5, r0, t, prob;
                    // Cosine of the incidence angle. The shading normal faces the ray, so the
                    // negated dot product is positive.
                    k1 = 0.0 - ray.direction.x * x.nrm_x + 0.0 - ray.direction.y * x.nrm_y + 0.0 - ray.direction.z * x.nrm_z;
                    k2 = Math.Acos(k1);
                    // Ratio of refractive indices for the crossing. For example, entering glass of
                    // index 1.5 from the outside medium of index 1.0 gives 0.667.
                    if(inside) k3 = x.mat.Refraction / media.CurrentIndex();
                    else k3 = media.CurrentIndex() / x.mat.Refraction;

                    // approximated Fresnel reflectance
                    k4 = k3 - 1.0; k5 = k3 + 1.0;
                    // Reflectance approximation from r0 = ((k3 - 1) / (k3 + 1))^2. With k3 =
                    // 0.667, r0 = 0.04, which is the value at normal incidence. At grazing
                    // incidence it tends to 1, and the result is clamped to [0.01, 0.99].
                    r0 = (k4*k4)/(k5*k5);
                    t = 1.0 - k1;
                    prob = r0 + t*t*t*(1.0 - r0);
                    if(prob < 0.01) prob = 0.01;
                    else if(prob > 0.99) prob = 0.99;

                    // The reflected share is taken away from what passes through.
                    alpha = alpha * (1.0 - prob);

                    // Snell's law gives the sine of the refraction angle. When it leaves [-1, 1],
                    // no refracted ray is traced and transmitted stays 1. For example, leaving
                    // glass (k3 = 1.5) at 45 degrees gives 1.06.
                    beta = k3 * Math.Sin(k2);
                    if(beta >= -1.0 && beta <= 1.0)
                    {
                        double beta2, prpx, prpy, prpz;
                        beta2 = Math.Cos(Math.Asin(beta));
                        // Builds a tangent from the normal and the ray direction. The refracted
                        // direction is tangent * sin minus normal * cos, which points into the
                        // surface.
                        prpx = x.nrm_y * ray.direction.z - x.nrm_z * ray.direction.y;
                        prpy = x.nrm_z * ray.direction.x - x.nrm_x * ray.direction.z;
                        prpz = x.nrm_x * ray.direction.y - x.nrm_y * ray.direction.x;
                        k4 = 1.0 / Math.Sqrt(prpx*prpx + prpy*prpy + prpz*prpz);
                        k5 = prpy * k4 * x.nrm_z - prpz * k4 * x.nrm_y;
                        k3 = prpz * k4 * x.nrm_x - prpx * k4 * x.nrm_z;
                        k1 = prpx * k4 * x.nrm_y - prpy * k4 * x.nrm_x;
                        nextRay.direction.x = k5 * beta - x.nrm_x * beta2;
                        nextRay.direction.y = k3 * beta - x.nrm_y * beta2;
                        nextRay.direction.z = k1 * beta - x.nrm_z * beta2;
                        k2 = nextRay.direction.Normalize();
                        nextRay.origin.x = x.pos_x + nextRay.direction.x * RayOffset;
                        nextRay.origin.y = x.pos_y + nextRay.direction.y * RayOffset;
                        nextRay.origin.z = x.pos_z + nextRay.direction.z * RayOffset;
                        // Entering the object pushes its index. On exit the entry is removed below
                        // instead.
                        if(!inside) media.Push((int) x.objID, x.mat.Refraction);
                        TraceRay(nextRay, screenX, screenY, depth + 1, primary, texel, colorStack, rayStack, occluders, threadIndex, media);
                        if(alpha < 1.1)
                        {
                            // Adds the refracted colour weighted by alpha and scales the surface's
                            // own colour by the remainder for the lighting below. For example,
                            // alpha 0.6 keeps 40 percent of r, g and b.
                            result.r += texel.r * alpha;
                            result.g += texel.g * alpha;
                            result.b += texel.b * alpha;
                            r *= (1.0 - alpha);
                            g *= (1.0 - alpha);
                            b *= (1.0 - alpha);
                        }
                        else
                        {
                            result.r += texel.r;
                            result.g += texel.g;
                            result.b += texel.b;
                            r = 0.0; g = 0.0; b = 0.0;
                        }
                        transmitted = prob;
                    }
                }
                // Leaving the object pops its medium. A one-sided material then returns with only
                // the refracted contribution.
                if(inside)
                {
                    media.Remove((int) x.objID);
                    if(!x.mat.TwoSided) return;
                }
            }

            // A one-sided surface seen from behind is skipped: the ray continues straight on from
            // slightly beyond the hit, and its colour becomes the whole result.
            if(sndpass)
            {
                if(!x.mat.TwoSided)
                {
                    nextRay.direction.CopyValuesFrom(ray.direction);
                    nextRay.origin.x = x.pos_x + nextRay.direction.x * .005;
                    nextRay.origin.y = x.pos_y + nextRay.direction.y * .005;
                    nextRay.origin.z = x.pos_z + nextRay.direction.z * .005;
                    TraceRay(nextRay, screenX, screenY, depth + 1, primary, result, colorStack, rayStack, occluders, threadIndex, media);
                    return;
                }
            }

            // reflection
            if(x.mat.IsReflective)
            {
                // Mirror direction d - 2(d·n)n. The recursive call passes primary = false, so a
                // miss behind it uses the box mapping of the background.
                double k1 = (ray.direction.x * x.nrm_x + ray.direction.y * x.nrm_y + ray.direction.z * x.nrm_z) * 2.0;
                nextRay.direction.x = ray.direction.x - x.nrm_x * k1;
                nextRay.direction.y = ray.direction.y - x.nrm_y * k1;
                nextRay.direction.z = ray.direction.z - x.nrm_z * k1;
                nextRay.direction.Normalize();
                nextRay.origin.x = x.pos_x + nextRay.direction.x * RayOffset;
                nextRay.origin.y = x.pos_y + nextRay.direction.y * RayOffset;
                nextRay.origin.z = x.pos_z + nextRay.direction.z * RayOffset;
                TraceRay(nextRay, screenX, screenY, depth + 1, false, texel, colorStack, rayStack, occluders, threadIndex, media);
                // specular
                k1 = x.mat.SpecularIntensity * transmitted;
                result.r += texel.r * x.mat.SpecularColor.r * k1;
                result.g += texel.g * x.mat.SpecularColor.g * k1;
                result.b += texel.b * x.mat.SpecularColor.b * k1;
            }

            // emissive
            if(x.mat.EmissiveIntensity > .004)
            {
                // Emission is added unlit. Intensities at or below 0.004 are skipped.
                result.r += x.mat.EmissiveColor.r * x.mat.EmissiveIntensity;
                result.g += x.mat.EmissiveColor.g * x.mat.EmissiveIntensity;
                result.b += x.mat.EmissiveColor.b * x.mat.EmissiveIntensity;
            }

            // ambient occlusion
            if(ambientOcclusion)
            {
                // raycast x amount of times, count hits
                int ntests, hits, n;
                double factor;
                // Rejection sampling picks points in the unit ball that are not too close to the
                // centre and lie at least 0.1 along the normal, then normalizes them. Any hit at
                // any distance counts as occluded.
                ntests = aoSamples;
                hits = 0;
                for(n = 0; n < ntests; n++)
                {
                    double dx, dy, dz, dot;
                    do
                    {
                        dx = randomGenerators[threadIndex].NextSigned();
                        dy = randomGenerators[threadIndex].NextSigned();
                        dz = randomGenerators[threadIndex].NextSigned();
                        dot = dx * dx + dy * dy + dz * dz;
                    } while(dot < 0.005 || dot > 1.0 || (dx * x.nrm_x + dy * x.nrm_y + dz * x.nrm_z) < 0.1);
                    dot = 1.0 / Math.Sqrt(dot);
                    dx *= dot;
                    dy *= dot;
                    dz *= dot;
                    nextRay.origin.x = x.pos_x + x.nrm_x * RayOffset;
                    nextRay.origin.y = x.pos_y + x.nrm_y * RayOffset;
                    nextRay.origin.z = x.pos_z + x.nrm_z * RayOffset;
                    nextRay.direction.x = dx;
                    nextRay.direction.y = dy;
                    nextRay.direction.z = dz;
                    if(accelerator.Intersects(nextRay, 1e30f, ref dx, ref dy, ref dz, texel, threadIndex) >= 0) hits++;
                }
                // Unoccluded share times the intensities. For example, 3 hits out of 10 with
                // aoIntensity 1 and DiffuseIntensity 0.8 give 0.7 * 0.8 = 0.56 of the surface
                // colour.
                factor = (1.0 - (double) hits / (double) ntests) * aoIntensity * x.mat.DiffuseIntensity;
                result.r += r * factor;
                result.g += g * factor;
                result.b += b * factor;
            }

            // ambient lighting
            else if(ambientIntensity * x.mat.DiffuseIntensity > .004)
            {
                result.r += ambientColor.r * (r * x.mat.DiffuseIntensity);
                result.g += ambientColor.g * (g * x.mat.DiffuseIntensity);
                result.b += ambientColor.b * (b * x.mat.DiffuseIntensity);
            }

            // step through lights
            double rx, ry, rz, kk;
            // Unit vector from the hit point back to the ray origin, used as the view direction
            // for the specular half vector.
            rx = ray.origin.x - x.pos_x; ry = ray.origin.y - x.pos_y; rz = ray.origin.z - x.pos_z;
            kk = 1.0 / Math.Sqrt(rx*rx + ry*ry + rz*rz);
            rx *= kk; ry *= kk; rz *= kk;
            // For each light this computes a unit direction toward the light, its colour, its
            // distance attenuation and spot factor, then tests shadows, then averages diffuse and
            // specular over SampleCount. The environment entry has neither position nor direction
            // and skips the three branches.
            for(int i = 0; i < lightCount; i++)
            {
                double dist, diskDist, atten, spot, lx, ly, lz, lr, lg, lb, sumR, sumG, sumB;
                dist = 1e10; diskDist = 1.0; atten = 1.0; spot = 1.0;
                lx = ly = lz = 0.0;
                lr = lg = lb = 0.0;
                sumR = sumG = sumB = 0.0;

                if(lights[i].Direction != null && lights[i].Position == null) // directional
                {
                    // The stored direction is negated so that l points toward the light. dist
                    // stays at 1e10, so shadow rays are tested almost without limit.
                    lx = -lights[i].Direction.x; ly = -lights[i].Direction.y; lz = -lights[i].Direction.z;
                    lr = lights[i].Color.r; lg = lights[i].Color.g; lb = lights[i].Color.b;
                }
                else if(lights[i].Direction == null && lights[i].Position != null) // point
                {
                    // (hit - light) / -dist is the unit vector toward the light.
                    lx = x.pos_x - lights[i].Position.x; ly = x.pos_y - lights[i].Position.y; lz = x.pos_z - lights[i].Position.z;
                    dist = Math.Sqrt(lx*lx + ly*ly + lz*lz);
                    if(dist < RayOffset) continue;
                    kk = 1.0 / -(dist);
                    lx *= kk; ly *= kk; lz *= kk;
                    // atten is 1 / (kc + kl*d + kq*d^2). For example, kc 1, kl 0.1, kq 0 at d = 10
                    // give 0.5. Lights that end up too weak are skipped.
                    diskDist = dist; atten = lights[i].ConstantAttenuation;
                    atten += dist * lights[i].LinearAttenuation;
                    atten += (dist * dist) * lights[i].QuadraticAttenuation;
                    if(atten < RayOffset) continue;
                    atten = 1.0 / atten;
                    if(atten < .004) continue;
                    lr = lights[i].Color.r; lg = lights[i].Color.g; lb = lights[i].Color.b;
                }
                else if(lights[i].Direction != null && lights[i].Position != null) // spot
                {
                    lx = x.pos_x - lights[i].Position.x; ly = x.pos_y - lights[i].Position.y; lz = x.pos_z - lights[i].Position.z;
                    dist = Math.Sqrt(lx*lx + ly*ly + lz*lz);
                    if(dist < RayOffset) continue;
                    kk = 1.0 / -(dist);
                    lx *= kk; ly *= kk; lz *= kk;
                    diskDist = dist; atten = lights[i].ConstantAttenuation;
                    atten += dist * lights[i].LinearAttenuation;
                    atten += (dist * dist) * lights[i].QuadraticAttenuation;
                    if(atten < RayOffset) continue;
                    atten = 1.0 / atten;
                    if(atten < .004) continue;
                    double angle;
                    // Angle between the spot axis and the direction from the light to the point.
                    angle = Math.Acos(lights[i].Direction.x * -lx + lights[i].Direction.y * -ly + lights[i].Direction.z * -lz);
                    if(angle > lights[i].OuterAngle) continue;
                    else if(angle < lights[i].InnerAngle) spot = 1.0;
                    else
                    {
                        // Linear falloff between the inner and outer angle. For example, inner
                        // 0.2, outer 0.4 and angle 0.3 with AngleFactor 5 give spot 0.5.
                        spot = (lights[i].OuterAngle - angle) * lights[i].AngleFactor;
                        if(spot < .004) continue;
                    }
                    if(atten * spot < .004) continue;
                    lr = lights[i].Color.r; lg = lights[i].Color.g; lb = lights[i].Color.b;
                }

                // shadows of directional, point and spot lights
                if(lights[i].CastsShadows && (lights[i].Direction != null || lights[i].Position != null))
                {
                    nextRay.origin.x = x.pos_x + x.nrm_x * RayOffset;
                    nextRay.origin.y = x.pos_y + x.nrm_y * RayOffset;
                    nextRay.origin.z = x.pos_z + x.nrm_z * RayOffset;
                    // The shadow ray stops just short of the light, so the light's own position is
                    // not tested.
                    float maxdist = (float) (dist - 0.0025);
                    // Soft shadows jitter each shadow ray over a disc of radius Radius at the
                    // light's distance. The colours of unblocked samples are summed and divided by
                    // ShadowSamples, so with 8 samples of which 6 are unblocked the light is
                    // scaled to 6/8.
                    if(lights[i].SoftShadows)
                    {
                        double sr, sg, sb;
                        bool lit = false;
                        sr = sg = sb = 0.0;
                        for(int s = 0; s < lights[i].ShadowSamples; s++)
                        {
                            // jitter the shadow ray over the light's disc
                            while(true)
                            {
                                double n1, n2, n3, m, t1;
                                n1 = randomGenerators[threadIndex].NextSigned(); n2 = randomGenerators[threadIndex].NextSigned();
                                m = n1 * n1 + n2 * n2;
                                if(m < 0.005 || m > 1.0) continue;
                                n1 = n1 * lights[i].Radius; n2 = n2 * lights[i].Radius;
                                n3 = diskDist;
                                m = 1.0 / Math.Sqrt(n1*n1 + n2*n2 + n3*n3);
                                n1 = n1 * m; n2 = n2 * m; n3 = n3 * m;
                                t1 = Math.Sqrt(ly*ly + lz*lz);
                                nextRay.direction.x = t1 * n1 + lx * n3;
                                nextRay.direction.y = 0.0 - lx * ly * n1 / t1 + lz * n2 / t1 + ly * n3;
                                nextRay.direction.z = 0.0 - lx * lz * n1 / t1 - ly * n2 / t1 + lz * n3;
                                // Retries until the jittered direction has a usable length.
                                if(nextRay.direction.Normalize() > Double.Epsilon) break;
                            }

                            // occluders[i] caches, per worker and light, the last value returned
                            // by Intersects for a blocked ray. It is retested alone first, and
                            // reset to -1 once it no longer blocks.
                            if(occluders[i] >= 0)
                            {
                                if(accelerator.IntersectsTriangle(nextRay, maxdist, occluders[i])) continue;
                                occluders[i] = -1;
                            }
                            double tr, tg, tb;
                            tr = lr;
                            tg = lg;
                            tb = lb;
                            // The colour starts from the light's colour and is passed by reference
                            // to Intersects. It is summed only when the result is negative,
                            // meaning unblocked.
                            occluders[i] = accelerator.Intersects(nextRay, maxdist, ref tr, ref tg, ref tb, texel, threadIndex);
                            if(occluders[i] < 0) { lit = true; sr += tr; sg += tg; sb += tb; }
                        }

                        // every shadow ray did intersect
                        if(!lit) continue;
                        lr = sr / lights[i].ShadowSamples;
                        lg = sg / lights[i].ShadowSamples;
                        lb = sb / lights[i].ShadowSamples;
                    }
                    else
                    {
                        nextRay.direction.x = lx; nextRay.direction.y = ly; nextRay.direction.z = lz;
                        if(occluders[i] >= 0)
                        {
                            if(accelerator.IntersectsTriangle(nextRay, maxdist, occluders[i])) continue;
                            occluders[i] = -1;
                        }
                        occluders[i] = accelerator.Intersects(nextRay, maxdist, ref lr, ref lg, ref lb, texel, threadIndex);

                        // the shadow ray did intersect
                        if(occluders[i] >= 0) continue;
                    }
                }

                // SampleCount is 1 for scene lights and envSamples for the environment entry.
                for(int s = 0; s < lights[i].SampleCount; s++)
                {
                    // Environment samples pick a random direction above the surface by rejection,
                    // light it with the map texel in that direction times envIntensity, and test
                    // shadows with dist still at 1e10.
                    if(lights[i].Direction == null && lights[i].Position == null)
                    {
                        // environment lighting: random direction above the surface
                        double q;
                        do
                        {
                            lx = randomGenerators[threadIndex].NextSigned();
                            ly = randomGenerators[threadIndex].NextSigned();
                            lz = randomGenerators[threadIndex].NextSigned();
                            q = (lx * lx) + (ly * ly) + (lz * lz);
                        } while(q < 0.005 || q > 1.0 || (lx * x.nrm_x + ly * x.nrm_y + lz * x.nrm_z) < 0.005);
                        q = 1.0 / Math.Sqrt(q);
                        lx *= q; ly *= q; lz *= q;
                        double envU, envV, maxU, maxV;
                        envV = Math.Acos(lz) / Math.PI;
                        envU = Math.Sin(envV * Math.PI);
                        // Same equirectangular mapping as GetBackgroundColor, with the names of
                        // the coordinates swapped. The azimuth is again passed first.
                        if(envU < Double.MaxValue || envU > Double.MinValue) { envU = Math.Acos(lx / envU) / (2.0 * Math.PI); }
                        if(ly >= 0.0) envU = 1.0 - envU;
                        maxU = 1.0 - 1.0 / BackgroundImage.Width;
                        maxV = 1.0 - 1.0 / BackgroundImage.Height;
                        if(envU < 0.0) envU = 0.0;
                        if(envU > maxU) envU = maxU;
                        if(envV < 0.0) envV = 0.0;
                        if(envV > maxV) envV = maxV;
                        BackgroundImage.GetTexel(envU, envV, false, texel);
                        lr = texel.r * envIntensity;
                        lg = texel.g * envIntensity;
                        lb = texel.b * envIntensity;
                        if(lights[i].CastsShadows)
                        {
                            nextRay.origin.x = x.pos_x + x.nrm_x * RayOffset;
                            nextRay.origin.y = x.pos_y + x.nrm_y * RayOffset;
                            nextRay.origin.z = x.pos_z + x.nrm_z * RayOffset;
                            nextRay.direction.x = lx; nextRay.direction.y = ly; nextRay.direction.z = lz;
                            float maxdist = (float) (dist - 0.0025);
                            if(occluders[i] >= 0)
                            {
                                // A blocked sample skips only itself, but the sum is still divided
                                // by SampleCount. For example, 5 blocked of 20 leaves the average
                                // taken over 20.
                                if(accelerator.IntersectsTriangle(nextRay, maxdist, occluders[i])) continue;
                                occluders[i] = -1;
                            }
                            occluders[i] = accelerator.Intersects(nextRay, maxdist, ref lr, ref lg, ref lb, texel, threadIndex);
                            if(occluders[i] >= 0) continue;
                        }
                    }

                    // it's a light
                    double dot;
                    // Lambert term. Back-facing and very small contributions are dropped.
                    dot = (lx * x.nrm_x + ly * x.nrm_y + lz * x.nrm_z);
                    if(dot > .004)
                    {
                        double fprb;
                        fprb = dot * atten * spot * x.mat.DiffuseIntensity;
                        if(fprb > .004)
                        {
                            sumR += lr * r * fprb;
                            sumG += lg * g * fprb;
                            sumB += lb * b * fprb;

                            // specular
                            double aa, ab, ac, gcd, z;
                            // Half vector between the light and view directions. The exponent is
                            // Shininess * 128, so shininess 0.25 gives 32.
                            aa = lx + rx;
                            ab = ly + ry;
                            ac = lz + rz;
                            gcd = 1.0 / Math.Sqrt(aa*aa + ab*ab + ac*ac);
                            z = x.nrm_x * aa * gcd + x.nrm_y * ab * gcd + x.nrm_z * ac * gcd;
                            if(!(z < 0.0))
                            {
                                z = Math.Pow(z, x.mat.Shininess * 128.0) * atten * spot * x.mat.SpecularIntensity;
                                if(z > .004)
                                {
                                    sumR += lr * x.mat.SpecularColor.r * z;
                                    sumG += lg * x.mat.SpecularColor.g * z;
                                    sumB += lb * x.mat.SpecularColor.b * z;
                                }
                            }
                        }
                    }
                }
                // Averages over every sample of the light, including skipped ones.
                result.r += sumR / lights[i].SampleCount;
                result.g += sumG / lights[i].SampleCount;
                result.b += sumB / lights[i].SampleCount;
            }
        }

        /// <summary>render a single pixel</summary>
        private void RenderPixel(int px, int py, Ray ray, Color4 color, Color4[] colorStack, Ray[] rayStack, int[] occluders, int threadIndex, MediumStack media)
        {
            // Multi-sampling averages the jittered rays into color. cc uses the spare top stack
            // entry, which TraceRay never takes as a texel.
            if(gridSize > 1)
            {
                Color4 cc;
                double ra, rb, rc, rd, re, rf;
                ra = rb = rc = 1e30;
                rd = re = rf = -1e30;
                cc = colorStack[MaxDepth];
                color.Set(0, 0, 0, 0);
                int n, count;
                count = 0;
                n = jitterOffsets.Length;
                for(int i = 0; i < n; i++)
                {
                    double sx, sy;
                    sx = px + jitterOffsets[i].x; sy = py + jitterOffsets[i].y;
                    InitRay(sx, sy, ray);
                    media.Reset();
                    TraceRay(ray, sx, sy, 0, true, cc, colorStack, rayStack, occluders, threadIndex, media);
                    color.r += cc.r; color.g += cc.g; color.b += cc.b; color.a += cc.a;
                    // After the first five samples, which InitCamera orders to lie near the centre
                    // and the corners when p > 3, sampling stops if each channel's spread is below
                    // 0.075. This test is off when ambient occlusion or environment light is used.
                    if(i < 5 && !ambientOcclusion && !useEnvLight)
                    {
                        if(cc.r < ra) ra = cc.r;
                        if(cc.g < rb) rb = cc.g;
                        if(cc.b < rc) rc = cc.b;
                        if(cc.r > rd) rd = cc.r;
                        if(cc.g > re) re = cc.g;
                        if(cc.b > rf) rf = cc.b;
                        if(i == 4)
                        {
                            // break out of loop if enough samples are similar
                            double hh, iii, jjj;
                            hh = rd - ra; iii = re - rb; jjj = rf - rc;
                            double alpha = 0.075;
                            // Increments before breaking so that the fifth sample is counted in
                            // the average.
                            if(hh < alpha && iii < alpha && jjj < alpha) { count++; break; }
                        }
                    }
                    count++;
                }
                // Divides by the number of samples actually traced, which can be 5 instead of the
                // full grid.
                color.r /= count; color.g /= count; color.b /= count; color.a /= count;
            } else
            {
                // Without multi-sampling, one ray is cast through the pixel centre.
                InitRay(px + 0.5, py + 0.5, ray);
                media.Reset();
                TraceRay(ray, px + 0.5, py + 0.5, 0, true, color, colorStack, rayStack, occluders, threadIndex, media);
            }

            // clamp
            color.Normalize();

            // write color
            frameBuffer[py * bufferWidth + px] = (int) (uint) (color.a * 255.0) << 24 |
                (int) (uint) (color.r * 255.0) << 16 |
                (int) (uint) (color.g * 255.0) << 8 |
                (int) (uint) (color.b * 255.0);
        }

        /// <summary>initialize a primary ray</summary>
        private void InitRay(double sx, double sy, Ray ray)
        {
            double x, y, z, q;
            // Panorama maps rows to the polar angle 0..pi from +z and columns to the azimuth 0..2
            // pi. The middle row, sy = h / 2, gives horizontal rays.
            if(panorama)
            {
                double r = panoramaFactorY * sy;
                double s = panoramaFactorX * sx;
                double t = Math.Sin(r);
                x = t * Math.Cos(s);
                y = t * Math.Sin(s);
                z = Math.Cos(r);
            }
            else
            {
                // Moving right adds camStepX, and moving down subtracts camStepY, from the corner
                // direction.
                x = camDirection.x + camStepX.x * sx - camStepY.x * sy;
                y = camDirection.y + camStepX.y * sx - camStepY.y * sy;
                z = camDirection.z + camStepX.z * sx - camStepY.z * sy;
            }
            q = Math.Sqrt(x*x + y*y + z*z);
            ray.origin.CopyValuesFrom(camPosition);
            ray.direction.SetValues(x / q, y / q, z / q);
        }

        /// <summary>initialize camera-related control variables</summary>
        private void InitCamera(ICameraNode camera)
        {
            // Copies the camera position, so later camera changes do not affect a running render.
            camPosition = new Vector3(camera.Position);
            double w = Width;
            double h = Height;
            if(panorama)
            {
                panoramaFactorY = Math.PI / h;
                panoramaFactorX = 2.0 * Math.PI / w;
            }
            else
            {
                camDirection = new Vector3(camera.Direction);
                // Right and down step vectors from the up and view vectors. camStepX is normalized
                // before scaling.
                camStepX = Vector3.CrossProduct(camera.Up, camDirection);
                camStepX.Normalize();
                camStepY = Vector3.CrossProduct(camStepX, camDirection);
                double a, b, c, d, e, f;
                a = 2.0/w;
                b = 2.0/h;
                c = camera.FieldOfView / 2.0;
                d = h / w;
                // e = tan(fov / 2) sets the vertical extent, and f widens it by the aspect ratio.
                // For example, 800 x 600 at 90 degrees gives e 1 and f 1.333, so both steps are
                // about 0.00333 per pixel, which keeps pixels square.
                e = Math.Sin(c) / Math.Cos(c);
                f = e / d;
                camStepX.Scale(-f * a, -f * a, -f * a);
                camStepY.Scale(-e * b, -e * b, -e * b);
                // Shifts the direction from the frame centre to screen point (0, 0), so InitRay
                // needs no centring.
                camDirection -= camStepX * (w * 0.5);
                camDirection -= camStepY * (h * -0.5);
            }
            // initialize jittered grid size
            gridSize = (int) AAMode;
            int p = (gridSize - 1);

            // initialize jittered grid
            RandomGenerator g = new RandomGenerator(0x1267);
            if(p > 0)
            {
                double step, half;
                step = 1.0 / p;
                half = 0.5 / p;
                jitterOffsets = new Vector2[p * p];
                int i = 0;
                // Places p points per axis at cell centres. For example, p = 4 gives 0.125, 0.375,
                // 0.625 and 0.875, each jittered by at most plus or minus 0.03125.
                for(double gy = half; gy < 0.99; gy += step)
                {
                    for(double gx = half; gx < 0.99; gx += step, i++)
                    {
                        double ox = gx + (g.NextDouble() - 0.5) * (half / 2.0);
                        double oy = gy + (g.NextDouble() - 0.5) * (half / 2.0);
                        jitterOffsets[i] = new Vector2(ox, oy);
                    }
                }

                // put the samples nearest to the centre and the corners first
                if(p > 3)
                {
                    int[] nearest = new int[5];
                    Vector2[] anchors = new Vector2[5];
                    anchors[0] = new Vector2(0.5, 0.5);
                    anchors[1] = new Vector2(0.0, 0.0);
                    anchors[2] = new Vector2(1.0, 0.0);
                    anchors[3] = new Vector2(0.0, 1.0);
                    anchors[4] = new Vector2(1.0, 1.0);
                    for(int j = 0; j < p * p; j++)
                        for(int k = 0; k < 5; k++)
                            if(anchors[k].GetDistanceTo(jitterOffsets[j]) < anchors[k].GetDistanceTo(jitterOffsets[nearest[k]])) nearest[k] = j;
                    for(int k = 0; k < 5; k++)
                    {
                        Vector2 tmp = jitterOffsets[k];
                        jitterOffsets[k] = jitterOffsets[nearest[k]];
                        jitterOffsets[nearest[k]] = tmp;
                    }
                }
            }
        }

        /// <summary>scene-related control variables</summary>
        private void InitScene(ISceneGraph scene)
        {
            // Only enabled ILightNode objects count. All of them add to ambient, but only those
            // with a direction or a position become entries in lights.
            List<ILightNode> sceneLights = new List<ILightNode>();
            ambientColor = new Color4(); ambientColor.Set(0.0, 0.0, 0.0);
            foreach(object node in scene.Lights)
            {
                ILightNode light = node as ILightNode;
                if(light != null)
                {
                    if(light.Enabled == false) continue;
                    if(light.HasAmbient) ambientColor += light.LightColor * light.AmbientIntensity;
                    if(light.HasDirection || light.HasPosition) sceneLights.Add(light);
                }
            }

            // is environment lighting enabled?
            useEnvLight = (environmentLighting && BackgroundMode == BackgroundMode.ImageEnvMap && BackgroundImage != null);
            lightCount = sceneLights.Count + ((useEnvLight)? 1 : 0);
            if(lightCount > 0)
            {
                lights = new LightInfo[lightCount];
                int i = 0;
                // The environment entry goes in slot 0 with no position or direction, which
                // TraceRay treats as the environment light.
                if(useEnvLight)
                {
                    lights[i] = new LightInfo();
                    lights[i].SampleCount = envSamples; // num env samples
                    lights[i].CastsShadows = envShadows; // cast shadows
                    i++;
                }
                foreach(ILightNode al in sceneLights)
                {
                    lights[i] = new LightInfo();
                    lights[i].SampleCount = 1; // num samples
                    // The colour is multiplied by the light's intensity once here, instead of at
                    // every shading point.
                    lights[i].Color = al.LightColor * al.Intensity;
                    lights[i].CastsShadows = al.CastsShadows;
                    // Soft shadows need the global option, the light's own flag, shadow casting, a
                    // radius above 0.01 and more than one sample. A positive ShadowSampleCount
                    // overrides the light's count, so 16 replaces a light's 4.
                    if(smoothShadows && al.CastsSmoothShadows && lights[i].CastsShadows)
                    {
                        if(al.HasPosition || al.HasDirection)
                        {
                            int bd = (shadowSamples > 0)? shadowSamples : al.ShadowSamples;
                            if(al.Radius > 0.01 && bd > 1)
                            {
                                lights[i].ShadowSamples = bd;
                                lights[i].Radius = al.Radius;
                                lights[i].SoftShadows = true;
                            }
                        }
                    }
                    if(al.HasPosition)
                    {
                        // Position and direction are converted to world space once per render.
                        lights[i].Position = al.Position.Transformed(al.WorldTransform.Matrix);
                        lights[i].ConstantAttenuation = al.ConstantAttenuation;
                        lights[i].LinearAttenuation = al.LinearAttenuation;
                        lights[i].QuadraticAttenuation = al.QuadraticAttenuation;
                    }
                    if(al.HasDirection)
                    {
                        lights[i].Direction = new Vector3(al.Direction);
                        lights[i].Direction.TransformDirection(al.WorldTransform.Matrix);
                        lights[i].Direction.Normalize(); // safety check
                        // Directions within 0.999 of the +z or -z axis are replaced by a slightly
                        // tilted unit vector.
                        if(lights[i].Direction.z > 0.999) { lights[i].Direction.SetValues(0.001, 0.001, 0.999998); lights[i].Direction.Normalize(); }
                        else if(lights[i].Direction.z < -0.999) { lights[i].Direction.SetValues(0.001, 0.001, -0.999998); lights[i].Direction.Normalize(); }
                        if(al.HasCone)
                        {
                            // The outer angle is half the cutoff, and the inner angle shrinks it
                            // by the exponent. For example, cutoff 1.0 and exponent 0.4 give outer
                            // 0.5, inner 0.3 and AngleFactor 5.
                            lights[i].InnerAngle = al.CutoffAngle * (1.0 - al.CutoffExponent) / 2.0;
                            lights[i].OuterAngle = al.CutoffAngle / 2.0;
                            lights[i].AngleFactor = 1.0 / (lights[i].OuterAngle - lights[i].InnerAngle);
                        }
                    }
                    i++;
                }
            }
            // ambientIntensity is the largest channel of the summed ambient colour.
            ambientIntensity = ambientColor.r;
            if(ambientColor.g > ambientIntensity) ambientIntensity = ambientColor.g;
            if(ambientColor.b > ambientIntensity) ambientIntensity = ambientColor.b;
        }

        //********************************************

        /// <summary>transparent material medium stack</summary>
        private class MediumStack
        {
            /// <summary>
            /// Parallel arrays of object ids and refractive indices. Slot 0 is the outside medium,
            /// with id -1 and index 1.0, and top indexes the medium the ray is currently in. There
            /// are 512 fixed slots.
            /// </summary>
            private int[] ids; // stack of ids
            private double[] indices; // stack of refractive indices

            private int top; // next valid element in stack

            /// <summary>gets ready to push</summary>
            public void Reset() { top = 0; }

            /// <summary>returns true if medium is already in stack</summary>
            public bool Contains(int id)
            {
                // Scans slot 0 through top, so the id -1 also matches.
                for(int i = 0; i <= top; i++) { if(ids[i] == id) return true; }
                return false;
            }

            /// <summary>gets the index of refraction of the current medium</summary>
            public double CurrentIndex() { return indices[top]; }

            /// <summary>pushes a new medium onto the stack</summary>
            public void Push(int id, double index) {top++; ids[top] = id; indices[top] = index; }

            /// <summary>pops a medium off the stack by id</summary>
            public void Remove(int id)
            {
                // Pops when the id is on top. Otherwise it searches slots 1 to top - 1, shifts the
                // entries above down to keep their order, and ignores an id it does not find. Slot
                // 0 is never removed.
                if(ids[top] == id) { top--; return; }
                int j = -1;
                for(int i = 1; i < top; i++) { if(ids[i] == id) { j = i; break; } }
                if(j < 0) return; // not in stack?
                for(int i = j; i < top; i++) {ids[i] = ids[i + 1]; indices[i] = indices[i + 1];}
                top--;
            }

            /// <summary>constructor</summary>
            public MediumStack()
            {
                ids = new int[512];
                indices = new double[512];
                ids[0] = -1; indices[0] = 1.0; top = 0;
            }
        }

        /// <summary>multi-thread support</summary>
        private class RenderWorker
        {
            /// <summary>
            /// Per-thread scratch: recursion stacks, the occluder cache, the medium stack, and one
            /// ray and colour reused for every pixel.
            /// </summary>
            private RayTracer renderer;
            private Color4[] colorStack;
            private int[] occluders;
            private Ray[] rayStack;
            private MediumStack media;
            private int threadIndex = -1;
            private Ray ray = new Ray();
            private Color4 color = new Color4();

            public RenderWorker(RayTracer owner, int index) {threadIndex = index; renderer = owner;
                colorStack = new Color4[MaxDepth + 1]; rayStack = new Ray[MaxDepth + 1];
                for(int i = 0; i <= MaxDepth; i++)
                {
                    colorStack[i] = new Color4();
                    rayStack[i] = new Ray();
                }
                // Sized from lightCount when the worker is built, so workers must be created after
                // InitScene.
                occluders = new int[owner.lightCount];
                for(int i = 0; i < owner.lightCount; i++) occluders[i] = -1;
                media = new MediumStack();
            }
            public void Run()
            {
                while(true)
                {
                    int tileIndex;
                    // Takes tiles until none are left, then ends the thread.
                    if(!renderer.GetNextTile(out tileIndex)) break;
                    Tile tile = renderer.tiles[tileIndex];
                    for(int y = tile.Top; y < tile.Bottom; y++)
                        for(int x = tile.Left; x < tile.Right; x++)
                        {
                            renderer.RenderPixel(x, y, ray, color, colorStack, rayStack, occluders, threadIndex, media);
                            // Checked after each pixel, so an abort takes effect inside a tile.
                            if(renderer.abortRender) return;
                        }
                }
            }
        }

        /// <summary>Mersenne Twister RNG, one per thread</summary>
        private class RandomGenerator
        {
            /// <summary>
            /// Mersenne Twister generator with 624 words of state (0x270). index counts the words
            /// used since the last state refresh.
            /// </summary>
            private uint[] mag01;
            private int index;
            private uint[] state;

            /// <summary>constructor</summary>
            public RandomGenerator(uint seed)
            {
                state = new uint[624];
                mag01 = new uint[] {0x00000000, 0x9908b0df};
                // Seeding fills the state with a multiplicative sequence from the seed and then
                // XORs in a second sequence from a fixed start. Equal seeds always give equal
                // streams.
                uint a = 373737;
                state[0] = seed & uint.MaxValue;
                index = 1;
                while(index < 0x270)
                {
                    state[index] = 69069u * state[index - 1] & uint.MaxValue;
                    index++;
                }
                index = 1;
                while(index < 0x270)
                {
                    state[index] ^= a;
                    a = a * 5531u + 81547u;
                    a ^= a >> 9 ^ a << 19;
                    index++;
                }
            }

            /// <summary>next random double precision float in range [0, 1)</summary>
            public double NextDouble()
            {
                uint y;
                // Refreshes all 624 words once they are used up, using the standard offset 0x18D
                // and the matrix constant in mag01.
                if(index >= 0x270)
                {
                    int kk = 0;
                    for(; kk < 0x270 - 0x18D; kk++)
                    {
                        y = (state[kk] & 0x80000000) | (state[kk + 1] & 0x7fffffff);
                        state[kk] = state[kk + 0x18D] ^ (y >> 1) ^ mag01[(int) y & 0x01];
                    }
                    for(; kk < 0x270 - 1; kk++)
                    {
                        y = (state[kk] & 0x80000000) | (state[kk + 1] & 0x7fffffff);
                        state[kk] = state[kk + (0x18D - 0x270)] ^ (y >> 1) ^ mag01[(int) y & 0x01];
                    }
                    y = ((state[0x270 - 1] & 0x80000000) | (state[0] & 0x7fffffff));
                    state[0x270 - 1] = state[0x18C] ^ (y >> 1) ^ mag01[(int) y & 0x01];
                    index = 0;
                }
                y = state[index];
                index++;
                // Tempering shifts and masks turn the state word into the output.
                y ^= (y >> 11);
                y ^= (y << 7) & 0x9d2c5680;
                y ^= (y << 15) & 0xefc60000;
                y ^= (y >> 18);
                // Scaling by 2^-32 maps the 32-bit value into [0, 1).
                return y * (1.0 / 4294967296.0);
            }

            /// <summary>next random double in range [-1, 1)</summary>
            public double NextSigned() { return (NextDouble() - 0.5) * 2.0; }
        }

        /// <summary>render chunk type</summary>
        private struct Tile { public int Left, Top, Right, Bottom; }

        /// <summary>preconverted lights</summary>
        private struct LightInfo
        {
            // general
            public int SampleCount; // samples per shading point
            /// <summary>
            /// Which of Position and Direction are null decides the kind: direction only is
            /// directional, position only is point, both is spot, and neither is environment.
            /// </summary>
            public Vector3 Position;
            public Vector3 Direction;
            public Color4 Color;
            public bool CastsShadows;

            // pointlight/spotlight
            public double ConstantAttenuation, LinearAttenuation, QuadraticAttenuation; // k_c, k_l, k_q
            public double InnerAngle, OuterAngle, AngleFactor; // spot: inner angle, outer angle, 1 / (outer - inner)

            // soft shadow samples
            public bool SoftShadows;
            /// <summary>
            /// Radius of the disc that soft-shadow rays are jittered over.
            /// </summary>
            public double Radius; // radius
            /// <summary>
            /// Shadow rays traced per shading point when SoftShadows is set.
            /// </summary>
            public int ShadowSamples;
        }
    }
}
