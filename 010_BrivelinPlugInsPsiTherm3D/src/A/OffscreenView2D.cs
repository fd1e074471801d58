/*
 * Renders document objects into bitmaps without showing a window. An invisible form stands in for
 * a view, and a ViewMan2D/ViewMap2D pair built on a free document does the drawing. The
 * constructors call Initialize, which picks the view manager from the optional BView (plain,
 * section or graphics) and fits the view map to the given box. Callers add objects, then call
 * CreateImage, CreateThumbnail or Draw. Objects go either straight into the view manager or into
 * one shared BSymbol that is re-inserted on each addition. If Initialize fails, the form is null
 * and Draw paints a blue cross instead.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.V2D;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

namespace A
{
  class OffscreenView2D
  {
    /// <summary>
    /// Invisible form that satisfies IView so a ViewMap2D has a sized host; it stores document,
    /// foil and map but has no persisted properties, timer or hook.
    /// </summary>
    private class HiddenViewForm : Form, IView
    {
      private string viewName = CLL.L(19110);
      private Guid viewGuid = Guid.NewGuid();
      private Document document;
      private BFoil activeFoil;
      private ViewMap2D viewMap;

      /// <summary>
      /// Position and client size come from the owner's view rectangle, so the map's drawing area
      /// matches viewRect.
      /// </summary>
      public HiddenViewForm(Rectangle bounds)
      {
        this.Location = bounds.Location;
        ClientSize = bounds.Size;
        this.Visible = false;
      }

      public Guid ViewGuid
      {
        get { return viewGuid; }
      }
      public bool IsGraphicView
      {
        get { return true; }
      }

      public Document Document
      {
        get { return document; }
        set { document = value; }
      }

      public BFoil ActiveFoil
      {
        get { return activeFoil; }
        set { activeFoil = value; }
      }

      public IViewMap ViewMap
      {
        get { return viewMap; }
        // Any map that is not a ViewMap2D is stored as null.
        set { viewMap = value as ViewMap2D; }
      }

      public string ViewName
      {
        get { return viewName; }
        set { viewName = value; }
      }

      public ICyPersistFormProps FormProps
      {
        get { return null; }
      }

      public System.Windows.Forms.Timer FormTimer
      {
        get { return null; }
      }

      public ViewMapHookDelegate ViewMapHook
      {
        // The hook is accepted and discarded.
        set { }
      }
    }

    private HiddenViewForm viewForm;
    private Document document;
    private BFoil foil;
    private ViewMap2D viewMap;
    private ViewMan2D viewMan;
    private BSymbol symbol;
    private System.Drawing.Color backColor = System.Drawing.Color.White;
    /// <summary>
    /// Default 512 by 512 pixel drawing area; the three-argument constructor replaces it before
    /// Initialize sizes the hidden form.
    /// </summary>
    private Rectangle viewRect = new Rectangle(0, 0, 512, 512);

    //==========================================================================

    public OffscreenView2D()
      : this(new BBox3(new Vector3(-2, -2, 0), new Vector3(+2, +2, 0)), null)
    {
    }

    /// <summary>
    /// Keeps the default 512 by 512 rectangle; the parameterless constructor passes a box from
    /// (-2,-2) to (2,2) and no source view.
    /// </summary>
    public OffscreenView2D(BBox3 box, BView view)
    {
      this.Initialize(box, view);
    }

    public OffscreenView2D(BBox3 box, Rectangle rect, BView view)
    {
      // Must be set before Initialize, because the hidden form takes its bounds from viewRect.
      viewRect = rect;
      this.Initialize(box, view);
    }

    public BFoil Foil
    {
      get { return foil; }
      set { foil = value; }
    }

    public ViewMap2D ViewMap
    {
      get { return viewMap; }
      set { viewMap = value; }
    }

    public ViewMan2D ViewMan
    {
      get { return viewMan; }
      set { viewMan = value; }
    }

    /// <summary>
    /// Shows or hides the isotherms (PsiIsoElement) in the view.
    /// </summary>
    public bool IsothermsVisible
    {
      // Toggles the PsiIsoElement type in the view manager's visibility settings; viewMan must
      // exist, which it does not when Initialize failed before creating it.
      set
      {
        if (value)
          viewMan.ViewVisibilities.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm3D.Elements3D.PsiIsoElement));
        else
          viewMan.ViewVisibilities.SetBaseObjectTypeInvisible(typeof(Brivelin.PlugIns.PsiTherm3D.Elements3D.PsiIsoElement));
      }
    }

    /// <summary>
    /// Inserts a representation for a base object directly into the view manager. Objects already
    /// in ObjectV2DDictionary are skipped, so repeated calls do not duplicate them. Any failure
    /// while inserting or zooming is swallowed.
    /// </summary>
    public void AddObject(BaseObject baseObject, bool zoomAll)
    {
      if (baseObject == null)
      {
        throw new BaseArgumentNullException(CLL.L(19026));
      }
      if (viewMan != null)
      {
        try
        {
          if (!viewMan.ObjectV2DDictionary.ContainsKey(baseObject))
          {
            viewMan.InsertRepresentation(baseObject);
            if (zoomAll)
            {
              viewMap.ZoomAll();
            }
          }
        }
        catch
        {
        }
      }
    }

    /// <summary>
    /// Gathers loose 2D objects into one BSymbol owned by this instance: the first call creates it
    /// from the list, later calls append to it, and any failure is rethrown.
    /// </summary>
    public void AddObjects(V2DObjectList objects, bool zoomAll)
    {
      if (objects == null)
      {
        throw new BaseArgumentNullException(CLL.L(19047));
      }
      if (viewMan != null)
      {
        try
        {
          V2DObjectList v2DObjectList = objects;
          bool created = false;
          if (this.symbol == null)
          {
            this.symbol = new BSymbol(this.document, v2DObjectList, CLL.L(19068));
            created = true;
          }
          else
          {
            foreach (V2DObject current in v2DObjectList)
            {
              this.symbol.V2DObjects.Add(current);
            }
            // Makes the symbol the owner of every item, including the newly appended ones.
            this.symbol.V2DObjects.PromoteOwner(this.symbol);
          }
          // An existing symbol is removed and re-inserted so the view manager rebuilds its
          // representation with the appended items.
          if (!created)
          {
            this.viewMan.RemoveBaseObject(this.symbol, false);
          }
          this.viewMan.InsertRepresentation(this.symbol);
          if (zoomAll)
          {
            this.viewMap.ZoomAll();
          }
        }
        catch
        {
          throw;
        }
      }
    }

    /// <summary>
    /// Same flow as AddObjects, with the single object wrapped in a one-element list.
    /// </summary>
    public void AddObject(V2DObject v2DObject, bool zoomAll)
    {
      if (v2DObject == null)
      {
        throw new BaseArgumentNullException(CLL.L(19091));
      }
      if (viewMan != null)
      {
        try
        {
          V2DObjectList v2DObjectList = new V2DObjectList();
          v2DObjectList.Add(v2DObject);
          bool created = false;
          if (this.symbol == null)
          {
            this.symbol = new BSymbol(this.document, v2DObjectList, CLL.L(19068));
            created = true;
          }
          else
          {
            foreach (V2DObject current in v2DObjectList)
            {
              this.symbol.V2DObjects.Add(current);
            }
            this.symbol.V2DObjects.PromoteOwner(this.symbol);
          }
          if (!created)
          {
            viewMan.RemoveBaseObject(symbol, false);
          }
          viewMan.InsertRepresentation(symbol);
          if (zoomAll)
          {
            viewMap.ZoomAll();
          }
        }
        catch
        {
          throw;
        }
      }
    }

    /// <summary>
    /// Empties the view manager's object dictionary and the symbol's contents but keeps the symbol
    /// itself, so the next AddObject or AddObjects call appends to it and re-inserts it; failures
    /// are swallowed.
    /// </summary>
    public void Clear()
    {
      if (viewMan != null)
      {
        try
        {
          viewMan.ObjectV2DDictionary.Clear();
          if (symbol != null)
          {
            symbol.V2DObjects.Clear();
          }
        }
        catch
        {
        }
      }
    }

    /// <summary>
    /// Returns a new bitmap the size of the hidden form's client area on a white background; the
    /// caller owns it and disposes it.
    /// </summary>
    public System.Drawing.Image CreateImage()
    {
      System.Drawing.Image ret = new System.Drawing.Bitmap(viewMap.ViewForm.ClientRectangle.Width, viewMap.ViewForm.ClientRectangle.Height);
      using (Graphics gr = Graphics.FromImage(ret))
      {
        gr.Clear(System.Drawing.Color.White);
        this.Draw(gr);
        gr.Flush();
      }
      return ret;
    }

    /// <summary>
    /// Renders at full size and scales down with GetThumbnailImage. The full-size bitmap is
    /// disposed when the using block ends, after the thumbnail exists, and the thumbnail belongs to
    /// the caller.
    /// </summary>
    public System.Drawing.Image CreateThumbnail(int width, int height)
    {
      System.Drawing.Image ret = new System.Drawing.Bitmap(viewMap.ViewForm.ClientRectangle.Width, viewMap.ViewForm.ClientRectangle.Height);
      using (ret)
      {
        using (var gr = Graphics.FromImage(ret))
        {
          gr.Clear(System.Drawing.Color.White);
          this.Draw(gr);
          gr.Flush();
        }
        return ret.GetThumbnailImage(width, height, new System.Drawing.Image.GetThumbnailImageAbort(ThumbnailAbort), IntPtr.Zero);
      }
    }

    /// <summary>
    /// Draws into any Graphics with viewRect as the target area; a null Graphics does nothing.
    /// </summary>
    public void Draw(Graphics graphics)
    {
      if (graphics == null)
      {
        return;
      }
      if (viewForm != null)
      {
        try
        {
          viewMap.DrawAll(graphics, viewRect);
        }
        catch
        {
          // If drawing throws, the area is cleared to backColor and crossed out in red so the
          // failure shows in the output.
          graphics.Clear(backColor);
          graphics.DrawLine(System.Drawing.Pens.Red, 0, 0, viewRect.Width, viewRect.Height);
          graphics.DrawLine(System.Drawing.Pens.Red, 0, viewRect.Height, viewRect.Width, 0);
        }
      }
      else
      {
        // A blue cross marks a view that Initialize could not build.
        graphics.DrawLine(System.Drawing.Pens.Blue, 0, 0, viewRect.Width, viewRect.Height);
        graphics.DrawLine(System.Drawing.Pens.Blue, 0, viewRect.Height, viewRect.Width, 0);
      }
    }

    /// <summary>
    /// Builds the hidden form, a free document and a BView2D foil, then one of three view managers
    /// depending on the source view.
    /// </summary>
    private void Initialize(BBox3 box, BView view)
    {
      try
      {
        viewForm = new OffscreenView2D.HiddenViewForm(viewRect);
        document = Document.CreateFreeDocument();
        viewForm.Document = document;

        foil = new BView2D(viewForm, document, CLL.L(19110), new WorkingPlane(CLL.L(19139)), new BasePropertiesCollList());

        // Without a source view a plain ViewMan2D is used and the new foil is the active one.
        if (view == null)
        {
          viewMan = new ViewMan2D(document, null);
          viewMap = new ViewMap2D(viewForm, viewMan);

          viewForm.ActiveFoil = foil;

          viewMap.InitViewMap(box.min, box.max);
        }
        else if (view.View.ViewMap.ViewMan is ViewManSection)
        {
          // For a section view the new manager copies the source's transform and section data, so
          // the offscreen image shows the same cut.
          ViewManSection sourceViewMan;
          sourceViewMan = view.View.ViewMap.ViewMan as ViewManSection;

          Matrix4 transform;
          transform = sourceViewMan.Transform;

          ViewManSection sectionViewMan;
          sectionViewMan = new ViewManSection(document, transform, sourceViewMan.SectionData);
          sectionViewMan.ViewManKey = Brivelin.PlugIns.PsiTherm3D.PsiTherm3D.VIEMAN_PERSPECTIVE_GUID;

          sectionViewMan.HiddenLineRemoval = true;

          sectionViewMan.CopyGuidFrom(view.View.ViewMap.ViewMan);

          viewMan = sectionViewMan;

          viewMap = new ViewMap2D(viewForm, viewMan);

          viewForm.ActiveFoil = view;

          viewMap.ActiveFoil = view;

          Vector3 min;
          // Corners are cloned before transforming so the caller's box is not changed; they are
          // moved into the section's coordinates before the map is fitted.
          min = box.min.Clone() as Vector3;

          Vector3 max;
          max = box.max.Clone() as Vector3;

          min.Transform(transform);
          max.Transform(transform);

          viewMap.InitViewMap(min, max);
        }
        else
        {
          // Any other source view gets a ViewManGraphics that takes over the source manager's
          // guid, and the box is used as given.
          viewMan = new ViewManGraphics(document, null);
          viewMan.CopyGuidFrom(view.View.ViewMap.ViewMan);
          viewMap = new ViewMap2D(viewForm, viewMan);
          viewForm.ActiveFoil = view;
          viewMap.ActiveFoil = view;

          viewMap.InitViewMap(box.min, box.max);
        }

        viewForm.ViewMap = viewMap;
        viewMap.WithCheckPale = false;
      }
      catch (System.Exception)
      {
        // On failure the form is disposed and nulled even if disposing throws, which leaves the
        // instance in the state Draw reports with a blue cross.
        if (viewForm != null)
        {
          #region catch
          try
          {
            DisposeForm();
          }
          catch
          {
          }
          finally
          {
            viewForm = null;
          }
          #endregion catch
        }
      }
    }

    private void DisposeForm()
    {
      viewForm.Dispose();
      viewForm = null;
    }

    /// <summary>
    /// Abort callback required by GetThumbnailImage; returning false lets the thumbnail always
    /// finish.
    /// </summary>
    private bool ThumbnailAbort()
    {
      return false;
    }

    //==========================================================================

    public bool HiddenLineRemoval
    {
      // Only a section view manager has hidden-line removal; for other managers the value is
      // ignored.
      set
      {
        if (viewMan is ViewManSection)
        {
          (viewMan as ViewManSection).HiddenLineRemoval = value;
        }
      }
    }

    public Rectangle ViewRectangle
    {
      get { return viewRect; }
    }
  }
}
