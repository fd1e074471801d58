/*
 * Lets the user set up and run image renders of 3D view points. RenderHandler lists render
 * settings for the active 3D view's current view point and for each view point in the document's
 * internal object list; each entry keeps a Parent link back to its view point. On apply, the
 * settings are copied back and views marked Create are cloned. The user confirms overwriting
 * existing files, and then non-raytraced views render at once with the active view's renderer.
 * Raytraced views go to a background RenderThread, which works on a clone of the scene graph with
 * its own renderer. Both paths save through RenderThread.SaveImage, which writes a file or, for
 * MemoryBmp format, puts the image on the clipboard.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Windows.Forms;
using System.IO;

using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Threading;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Settings;

namespace Brivelin.CyCore.Graphics3D
{
    /// <summary>
    /// Dialog data source whose data objects are RenderSettings entries; each entry's Parent is the
    /// view point it belongs to, and ApplyDataToObject relies on that link to write settings back.
    /// </summary>
    public class RenderHandler : CyDialogObject
    {
        #region Member

        /// <summary>
        /// Internal foil object of the document; its BaseObjectList supplies the saved view points,
        /// and fillData skips that part when this is null.
        /// </summary>
        private BFoilInternal m_pObject = null;
        private Document m_pDocument = null;

        #endregion

        #region Constructors

        /// <summary>
        /// The data object list is filled here, so it is complete before the dialog asks for pages.
        /// </summary>
        public RenderHandler(Document doc)
        {
            m_pDocument = doc;
            m_pObject = doc.FoilInternal;
            fillData();
        }

        #endregion

        /// <summary>
        /// Builds the list in a fixed order: the active 3D view's current view point first, then
        /// each BViewPoint of the internal object list. When the active view is not a ViewMap3D,
        /// only internal view points are listed.
        /// </summary>
        private void fillData()
        {
            // ====> Copy View Settings
            ViewMap3D viewMap = Application.ActiveView.ViewMap as ViewMap3D;
            if (viewMap != null)
            {
                // ExtractViewPoint yields a view point for the active view's current camera; its
                // render settings become the first data object.
                BViewPoint view = viewMap.ExtractViewPoint();
                // Make sure that active view is rendered as default
                if(viewMap == Application.ActiveViewMap)
                    view.RenderProps.Create = true;

                // Every " - " sequence is removed from the view name, so "Top - View" becomes
                // "TopView".
                view.Props.ObjectName = viewMap.View.ViewName.Replace(" - ", "");

                // Unless the user fixed an image size, the output defaults to the pixel height and
                // width of the active view's form; if that view is not a Form, the stored size
                // stays.
                if (!view.RenderProps.SizeUserDefined)
                {
                    System.Windows.Forms.Form form = Application.ActiveViewMap.View as System.Windows.Forms.Form;
                    if (form != null)
                    {
                        view.RenderProps.ImageHeight = form.Height;
                        view.RenderProps.ImageWidth = form.Width;
                    }
                }

                // Parent is set on the last entry, which is the one just added.
                this.dataObjects.Add(view.RenderProps);
                this.dataObjects[this.dataObjects.Count - 1].Parent = view;

                // The entry's text 0 is set to the view point name only when the entry is a
                // RenderSettings.
                RenderSettings settings = this.dataObjects[this.dataObjects.Count - 1] as RenderSettings;
                if (settings != null)
                {
                    settings.CustomizeText(0, view.Props.ObjectName);
                }
            }
            // ====> Internal Object Views
            if (m_pObject != null)
            {
                // Only objects that are BViewPoint contribute settings; all other objects are
                // skipped.
                foreach (BaseObject obj in m_pObject.BaseObjectList)
                {
    	            BViewPoint view = obj as BViewPoint;
                    if (view != null)
                    {
                        this.dataObjects.Add(view.RenderProps);
                        this.dataObjects[this.dataObjects.Count - 1].Parent = view;

                        RenderSettings settings = this.dataObjects[this.dataObjects.Count - 1] as RenderSettings;
                        if (settings != null)
                        {
                            settings.CustomizeText(0, view.Props.ObjectName);
                        }
                    }
                }
            }
        }


        #region CyDialog Methods

        /// <summary>
        /// Sets the page title from resources and sets both data and defaults event handling to
        /// EachDataObjectOnce before the base prepares the page.
        /// </summary>
        public override IList PreparePageDialog(CyDialogPageArgs args)
        {
            args.PageDialog.Text = ResourceHelper.GetString("Graphic3D.Render.PageTitle");
            args.PageDialog.DataEventHandling = PageEventHandlingType.EachDataObjectOnce;
            args.PageDialog.DefaultsEventHandling = PageEventHandlingType.EachDataObjectOnce;

            return base.PreparePageDialog(args);
        }

        /// <summary>
        /// Returns false when the base apply fails or the user declines to overwrite files;
        /// otherwise it returns true, even if nothing was rendered. The steps must run in this
        /// order: copy settings, collect views, confirm files, render.
        /// </summary>
        public override bool ApplyDataToObject(IList modifiedDataObjects, CyDialogChangeEventArgs eventArgs)
        {
            if(!base.ApplyDataToObject(dataObjects, eventArgs))
                return false;

            IList<BViewPoint> renderViews = new List<BViewPoint>();

            // 1st Copy Properties
            foreach (RenderSettings settings in modifiedDataObjects)
            {
                // Settings whose Parent is not a BViewPoint are not applied; the copy goes into
                // the view point's own RenderProps, so it stays with the view point.
                BViewPoint view = settings.Parent as BViewPoint;
                if (view != null)
                {
                    settings.CopyValuesTo(view.RenderProps);
                    if (settings.Create)
                    {
                        // A clone is queued rather than the view point itself, so rendering uses
                        // the settings as they are at apply time.
                        renderViews.Add(view.Clone() as BViewPoint);
                    }
                }
            }

            // 2nd check Filename, which still exists
            StringCollection existingFileNames = new StringCollection();
            foreach (BViewPoint pView in renderViews)
            {
                // A view's file is tested only if it has not been checked already and its format
                // is a real file; MemoryBmp goes to the clipboard.
                if (!pView.RenderProps.FileChecked)
                {
                    if (pView.RenderProps.CurrentFileFormat != ImageFormat.MemoryBmp)
                    {
                        if (File.Exists(pView.RenderProps.FileName))
                            existingFileNames.Add(pView.RenderProps.FileName);
                    }
                }
            }

            if (existingFileNames.Count > 0)
            {
                // Each name gets a trailing newline, so a.png and b.png give "a.png\nb.png\n".
                string fileNames = "";
                foreach (string s in existingFileNames)
                {
                    fileNames += s + "\n";
                }
                if (fileNames != string.Empty)
                {
                    string infoText = ResourceHelper.GetString("Graphic3D.Render.FileExisting");
                    // More than one file selects the plural text; the format gets the name list as
                    // {0} and a newline character as {1}.
                    if (existingFileNames.Count > 1)
                        infoText = ResourceHelper.GetString("Graphic3D.Render.FilesExisting");
                    // Answering No cancels the whole apply before anything is rendered.
                    if (System.Windows.Forms.MessageBox.Show(string.Format(infoText, fileNames, '\n'), ResourceHelper.GetString("Graphic3D.Render.FileExistingTitle"), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.No)
                        return false;
                }
            }

            // 3th start rendering

            IList<BViewPoint> normalViews = new List<BViewPoint>();
            IList<BViewPoint> raytraceViews = new List<BViewPoint>();

            // make sure to render non-raytrace views first!!
            foreach (BViewPoint viewPoint in renderViews)
            {
                // Views are split by RaytraceView so that non-raytraced views finish synchronously
                // before any background raytrace starts.
                if (viewPoint.RenderProps.RaytraceView)
                    raytraceViews.Add(viewPoint);
                else
                    normalViews.Add(viewPoint);
            }

            if (normalViews.Count > 0)
            {
                // Normal views use the live scene graph and renderer of the active view; if the
                // active view is not a ViewMap3D, they are not rendered.
                ViewMap3D viewMap = Application.ActiveView.ViewMap as ViewMap3D;
                if (viewMap != null)
                {
                    ISceneGraph    pGraph    = viewMap.SceneGraph;
                    IRenderer      pRenderer = viewMap.Renderer;
                    // One temporary camera is reused for every view and is disposed in finally,
                    // even when rendering or saving throws.
                    ICameraNode    pCamera   = SceneManager.CreateCameraNode();
                    try
                    {
                        foreach (BViewPoint viewPoint in normalViews)
                        {
                            // The vectors are cloned so the camera does not hold the view point's
                            // own instances.
                            pCamera.Position = viewPoint.Position.Clone() as Vector3;
                            pCamera.Target = viewPoint.Target.Clone() as Vector3;
                            pCamera.Up = viewPoint.Up.Clone() as Vector3;
                            pCamera.Ortho = viewPoint.Ortho;
                            pCamera.FieldOfView = viewPoint.FieldOfView;

                            // Raytrace only in thread
                            Bitmap image = pRenderer.RenderToImage(pGraph, pCamera, viewPoint.RenderProps.ImageWidth, viewPoint.RenderProps.ImageHeight);
                            // The bitmap is disposed whatever SaveImage does; its result is not
                            // used here, so a cancelled save only skips that image.
                            try
                            {
                                bool ok = RenderThread.SaveImage(viewPoint, image);
                            }
                            finally
                            {
                                image.Dispose();
                            }
                        }
                    }
                    finally
                    {
                        SceneManager.DisposeSceneNode(pCamera);
                    }
                }
            }
            // The sink is registered with the thread controller before Start, and this method
            // returns without waiting for the raytrace to finish.
            if (raytraceViews.Count > 0 && Application.ActiveView.ViewMap is ViewMap3D)
            {
                RenderThread renderThread = new RenderThread(raytraceViews);
                ThreadSink sink           = new ThreadSink(renderThread);
                CyAsyncProgressDialog showThread = new CyAsyncProgressDialog(renderThread);
                // The progress dialog's StatusTick receives the thread's status ticks through the
                // sink.
                sink.SetListener(showThread, new StatusTickHandler(showThread.StatusTick));
                showThread.Show();
                Application.ThreadController.AddThreadSink(sink);
                sink.Start();
            }


            return true;
        }

        #endregion

    }

    /// <summary>
    /// Background thread that raytraces view points and saves the images.
    /// </summary>
    public class RenderThread : ThreadBase, IProgressDataProvider
    {
        /// <summary>
        /// Progress state read by the progress dialog through IProgressDataProvider.
        /// </summary>
        private SharedProgressData progressData;
        private IList<BViewPoint> viewPoints;
        /// <summary>
        /// The renderer and the cloned scene graph are created in the constructor; both stay null
        /// if the active view was not a ViewMap3D at that time.
        /// </summary>
        private IRendererImage renderer;
        private ISceneGraph graph;
        /// <summary>
        /// Number of views completed so far; the progress handler uses it as the base of the
        /// overall progress.
        /// </summary>
        private int finishedViews;

        /// <summary>
        /// Clones the active view's scene graph and creates a RENDERER_VECTOR renderer. It copies
        /// the background color, image, mode and the top, high, low and bottom colors from that
        /// view's renderer.
        /// </summary>
        public RenderThread(IList<BViewPoint> viewPoints)
            : base()
        {
            this.progressData = new SharedProgressData();
            this.viewPoints = viewPoints;
            ViewMap3D viewMap = Application.ActiveView.ViewMap as ViewMap3D;
            if (viewMap != null)
            {
                this.graph = viewMap.SceneGraph.Clone();
                this.renderer = SceneManager.CreateRenderer("RENDERER_VECTOR") as IRendererImage;
                this.renderer.BackgroundColor = viewMap.Renderer.BackgroundColor;
                this.renderer.BackgroundImage = viewMap.Renderer.BackgroundImage;
                this.renderer.BackgroundMode = viewMap.Renderer.BackgroundMode;
                this.renderer.TopColor = viewMap.Renderer.TopColor;
                this.renderer.HighColor = viewMap.Renderer.HighColor;
                this.renderer.LowColor = viewMap.Renderer.LowColor;
                this.renderer.BottomColor = viewMap.Renderer.BottomColor;
            }
        }

        /// <summary>
        /// Returns false only when the user cancels the replacement-file dialog. The target file is
        /// first probed for write access: an existing file is opened for writing and closed, and a
        /// missing one is created and deleted again.
        /// </summary>
        public static bool SaveImage(BViewPoint viewPoint, Bitmap bmp)
        {
            if (viewPoint.RenderProps.CurrentFileFormat != ImageFormat.MemoryBmp)
            {
                try
                {
                    if (File.Exists(viewPoint.RenderProps.FileName))
                    {
                        File.OpenWrite(viewPoint.RenderProps.FileName).Close();
                    }
                    else
                    {
                        File.Create(viewPoint.RenderProps.FileName).Close();
                        File.Delete(viewPoint.RenderProps.FileName);
                    }
                }
                catch
                {
                    // Any failure of the probe shows an error and asks for another name; the
                    // chosen name is stored in RenderProps and used without a second probe.
                    System.Windows.Forms.MessageBox.Show(string.Format(ResourceHelper.GetString("Graphic3D.Render.WritingError"), viewPoint.RenderProps.FileName), ResourceHelper.GetString("ErrorTitle"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    // ====> Ask for new Filename
                    CySaveFileDialog cyDialog = new CySaveFileDialog(CyFileType.Image);
                    if (cyDialog.ShowDialog() == DialogResult.OK)
                    {
                        viewPoint.RenderProps.FileName = cyDialog.ChosenFile;
                    }
                    else
                    {
                        return false;
                    }
                }

                // JPEG uses the encoder whose MIME type is image/jpeg, with Compression passed as
                // GDI+ Quality, so Compression 85 saves at quality 85.
                if (viewPoint.RenderProps.CurrentFileFormat == ImageFormat.Jpeg)
                {
                    EncoderParameters encoderParams = new EncoderParameters(1);
                    ImageCodecInfo codecInfo = null;
                    foreach (ImageCodecInfo encoder in ImageCodecInfo.GetImageEncoders())
                    {
                        if (encoder.MimeType == "image/jpeg")
                        {
                            codecInfo = encoder;
                            break;
                        }
                    }
                    encoderParams.Param[0] = new EncoderParameter(Encoder.Quality, (long)viewPoint.RenderProps.Compression);
                    bmp.Save(viewPoint.RenderProps.FileName, codecInfo, encoderParams);
                }
                else
                {
                    // Every other format is saved directly with the chosen ImageFormat.
                    bmp.Save(viewPoint.RenderProps.FileName, viewPoint.RenderProps.CurrentFileFormat);
                }

            }
            else
            {
                // A copy goes to the clipboard because both callers dispose bmp right after this
                // returns.
                System.Windows.Forms.Clipboard.SetDataObject(new Bitmap(bmp));
            }
            return true;
        }

        /// <summary>
        /// Renders the queued views in order, saving each image; the overall maximum is 100 per
        /// view, so three views give 300. The camera and the cloned graph are disposed even if a
        /// view throws, then a Stopping tick is sent and 0 is returned.
        /// </summary>
        public override int Run()
        {
            this.finishedViews = 0;
            this.progressData.OverallMaximum = this.viewPoints.Count * 100;
            this.progressData.OverallText    = ResourceHelper.GetString("Graphic3D.Render.RenderProgress");
 
            ICameraNode camera = SceneManager.CreateCameraNode();
            try
            {
                foreach (BViewPoint viewPoint in this.viewPoints)
                {
                    this.progressData.CurrentMaximum = 100;
                    this.progressData.CurrentProgress = 0;
                    this.progressData.CurrentText = Path.GetFileName(viewPoint.RenderProps.FileName);
                    base.FireStatusTick(ThreadBaseState.Progress);
                    camera.Position = viewPoint.Position.Clone() as Vector3;
                    camera.Target = viewPoint.Target.Clone() as Vector3;
                    camera.Up = viewPoint.Up.Clone() as Vector3;
                    camera.Ortho = viewPoint.Ortho;
                    camera.FieldOfView = viewPoint.FieldOfView;
                    // The renderer is resized to the requested output size before the raytrace
                    // settings are applied.
                    this.renderer.Resize(viewPoint.RenderProps.ImageWidth, viewPoint.RenderProps.ImageHeight);

                    viewPoint.RaytraceProps.ApplyToRenderer(this.renderer);

                    // A per-view color replaces the current renderer color only when it is set;
                    // otherwise the last value stays, which may come from an earlier view in the
                    // same run.
                    if (viewPoint.RenderProps.BackColor != null)
                    {
                        this.renderer.BackgroundColor = viewPoint.RenderProps.BackColor;
                    }
                    if (viewPoint.RenderProps.BottomColor != null)
                    {
                        this.renderer.BottomColor = viewPoint.RenderProps.BottomColor;
                    }
                    if (viewPoint.RenderProps.TopColor != null)
                    {
                        this.renderer.TopColor = viewPoint.RenderProps.TopColor;
                    }
                    if (viewPoint.RenderProps.LowColor != null)
                    {
                        this.renderer.LowColor = viewPoint.RenderProps.LowColor;
                    }
                    if (viewPoint.RenderProps.HighColor != null)
                    {
                        this.renderer.HighColor = viewPoint.RenderProps.HighColor;
                    }

                    // Unlike the colors, the background mode is always taken from the view point.
                    this.renderer.BackgroundMode = viewPoint.RenderProps.BackMode;

                    // Renderer progress events drive the progress dialog while Render runs.
                    this.renderer.ProgressAbort += new ProgressEventFunc(renderer_ProgressAbort);

                    this.renderer.Render(this.graph, camera);

                    // The render target is copied into a new Bitmap, which is disposed after
                    // saving.
                    Bitmap image = new Bitmap(this.renderer.Target);
                    try
                    {
                        // finishedViews rises for every view; only a cancelled save also moves
                        // overall progress to the end of that view.
                        if(!SaveImage(viewPoint, image))
                        {
                            finishedViews++;
                            this.progressData.SetRawProgressOverall(finishedViews * 100);
                        }
                        else
                        {
                            finishedViews++;
                        }
                    }
                    finally
                    {
                        image.Dispose();
                    }
                }
            }
            finally
            {
                SceneManager.DisposeSceneNode(camera);
                SceneManager.DisposeSceneGraph(this.graph);
            }
            base.FireStatusTick(ThreadBaseState.Stopping);
            return 0;
        }

        /// <summary>
        /// Maps renderer progress onto the current bar and onto the overall bar offset by finished
        /// views; with one view done and progress 40, overall is 140.
        /// </summary>
        void renderer_ProgressAbort(object sender, RenderProgressEventArgs e)
        {
            this.progressData.CurrentProgress = (int)e.Progress;
            this.progressData.SetRawProgressOverall(finishedViews * 100 + (int)e.Progress);
            base.FireStatusTick(ThreadBaseState.Progress);
        }

        #region IProgressDataProvider Members

        /// <summary>
        /// The object the progress dialog reads from.
        /// </summary>
        public SharedProgressData ProgressData
        {
            get { return this.progressData; }
        }

        #endregion
    }
}
