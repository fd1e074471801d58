namespace Brivelin.CyApp
{
  using System;
  using System.Diagnostics.CodeAnalysis;
  using System.Drawing;
  using System.Windows.Forms;
  using System.ComponentModel;

  using Infragistics.Win;
  using Infragistics.Win.UltraWinStatusBar;
  using Infragistics.Win.UltraWinToolTip;

  using Brivelin.CyCore;
  using Brivelin.CyGUI.Base;
  using Brivelin.CyDocMan;
  using Brivelin.PrilaZo;
  using Brivelin.MeltaBex;

  /// <summary>
  /// Summary description for MDIChild.
  /// </summary>
  public class MDIChild : Form, IView
  {
    protected IViewMap viewMap;
    // see the IVIEW interface for description of data members

    protected Form mainForm;
    protected Document document;
    private ICyPersistFormProps formProps;
    private Guid viewGuid;
    private ViewMapHookDelegate viewMapHookHandler;
    private readonly Timer formTimer = new Timer();

    internal MDIChild() : this(null, null)
    {
    }

    public MDIChild(Form mdiParent, Document viewDocument) : this(mdiParent, viewDocument, Guid.Empty, CyFormProps.Empty)
    {
    }

    // called by all subclasses
    internal MDIChild(Form mainForm, Document document, Guid viewGuid, CyFormProps formProps)
    {
      this.Create();

      this.MdiParent = mainForm;
      this.mainForm = mainForm;
      this.document = document;
      // An empty Guid means "new view", so each such view gets a fresh identity; a given Guid is
      // kept so a persisted view can be restored under the same one.
      this.viewGuid = viewGuid == Guid.Empty ? Guid.NewGuid() : viewGuid;
      this.viewMap = null;

      // Only the window size is persisted for this view.
      this.formProps = new CyPersistFormProps(this, CyPersistFormProps.PersistType.AllProps, formProps, Rectangle.Empty);

      this.Closing += new System.ComponentModel.CancelEventHandler(this.ViewClosing);
      this.Closed += new System.EventHandler(this.ViewClosed);
      this.formTimer.Tick += new System.EventHandler(this.OnFormTimer);
    }

    #region Property Accessors

    // Returns Guid which identifies view.
    public Guid ViewGuid
    {
      get { return this.viewGuid; }
    }

    // Indicates if this is a graphic view.
    public virtual bool IsGraphicView { get { return false; } }

    // Returns container document object.
    public Document Document
    {
      get { return this.document; }
    }

    // Returns active foil of document.
    public BFoil ActiveFoil
    {
      get
      {
        // A hook, when set, takes precedence over the stored view map for choosing the active
        // foil; a null hook result gives no foil rather than falling back.
        if (this.viewMapHookHandler == null)
        {
          return this.viewMap == null ? null : this.viewMap.ActiveFoil;
        }

        IViewMap viewMap = this.viewMapHookHandler();
        return viewMap == null ? null : viewMap.ActiveFoil;
      }
    }

    public IViewMap ViewMap
    {
      get
      {
        // Unlike ActiveFoil, a null result or an exception from the hook falls back to the stored
        // view map.
        if (this.viewMapHookHandler != null)
        {
          try
          {
            IViewMap viewMap = this.viewMapHookHandler();
            if (viewMap != null)
            {
              return viewMap;
            }
            else
            {
              return this.viewMap;
            }
          }
          catch
          {
            return this.viewMap;
          }
        }
        else
        {
          return this.viewMap;
        }
      }
    }

    public string ViewName
    {
      get
      {
        return this.Text;
      }
      set
      {
        // A null title is ignored so the form text is never cleared this way.
        if (value != null)
        {
          this.Text = value;
        }
      }
    }

    public ICyPersistFormProps FormProps
    {
      get { return this.formProps; }
    }

    // Exposed to base.
    // Necessary because the MDI parent doesn't know about the constituent which
    // has the timer.
    public Timer FormTimer
    {
      get { return this.formTimer; }
    }

    // Exposed to base MDI child
    public ViewMapHookDelegate ViewMapHook
    {
      set { this.viewMapHookHandler = value; }
    }

    #endregion Property Accessors

    #region Event Handlers

    /// <summary>
    /// Delegates to Kernel to determine whether or not we want to close the view.
    /// </summary>
    protected virtual void ViewClosing(object sender, System.ComponentModel.CancelEventArgs ce)
    {
      // CancelEventArgs is passed on so the application can veto the close.
      Brivelin.CyCore.Application.OnMdiChildClosing(sender as IView, ce);

      // click tool timer stops on hide/close
      this.DoStopTooltipTimer();
    }

    protected virtual void ViewClosed(object sender, System.EventArgs e)
    {
      Brivelin.CyCore.Application.OnMdiChildClosed(sender as IView);
    }

    private void OnVisibleChanged(object sender, System.EventArgs ea)
    {
      if (this.viewMap != null)
        this.viewMap.OnVisibleChanged(sender, ea);
    }

    private void OnFormTimer(object sender, System.EventArgs ea)
    {
      if (this.viewMap != null)
        this.viewMap.OnFormTimer(sender, ea);
    }

    // Timer to display the tooltip when the mouse has hovered for a while.

    private void TTTimerFired(object sender, System.EventArgs e)
    {
      // blocks this procedure to be reentrant
      if (this.isTooltipActive)
      {
        // A tooltip is already showing; the timer stops so it is not rebuilt until the mouse moves
        // again.
        this.ttTimer.Stop();
        this.ttTimer.Enabled = false;
        return;
      }

      // Tooltips only come from geometry views; other view maps never show one.
      ViewMapGeo geo = this.viewMap as ViewMapGeo;
      if (geo == null)
      {
        return;
      }

      if (!this.ToolTipEnabled)
      {
        return;
      }

      Point clickPoint = Cursor.Position;
      ObjectToolTipInfo ttInfo
        = geo.GetToolTipInfoAtPoint(this.PointToClient(clickPoint));
      if (ttInfo != null)
      {
        UltraToolTipInfo toolTip
          = this.ttManager.GetUltraToolTip(this);

        toolTip.ToolTipText = ttInfo.ToolTipText;
        toolTip.ToolTipTextFormatted = ttInfo.ToolTipText;
        toolTip.ToolTipTitle = ttInfo.ToolTipTitle;
        toolTip.Appearance.Image = ttInfo.ToolTipImage;
        toolTip.ToolTipImage = ttInfo.ToolTipImage != null ? ToolTipImage.Custom : ToolTipImage.None;
        // Re-enabled on each show because DoStopTooltipTimer disables the tooltip for this
        // control.
        toolTip.Enabled = DefaultableBoolean.True;

        this.ttManager.ShowToolTip(this);
        this.isTooltipActive = true;
      }
      this.ttTimer.Stop();
      this.ttTimer.Enabled = false;
    }

    private void OnDoubleClick(object sender, System.EventArgs e)
    {
      if (this.viewMap != null)
        this.viewMap.OnDoubleClick(sender, e);

      this.DoStopTooltipTimer();
    }

    private void OnMouseDown(object sender, System.Windows.Forms.MouseEventArgs mea)
    {
      if (!this.ContainsFocus) this.Focus();	// Mono does not hand a clicked MDI child the keyboard focus, as Windows does
      if (this.viewMap != null)
        this.viewMap.OnMouseDown(sender, mea);

      this.DoStopTooltipTimer();
    }

    private void OnMouseEnter(object sender, System.EventArgs ea)
    {
      // Used to ensure the view has focus, but we don't want to steal focus away from a
      // document when the mouse moves over one of its views.

      // do not pull focus from the title bar !!! 
      if (this is View3DFullscreen)
      {
        return;
      }
      // otherwise the foil listbox becomes the activeControl and the SelectedIndexChanged will trigger when foil is changed
      if (this.MdiParent != null && (this.MdiParent.ActiveControl == null || !this.MdiParent.ActiveControl.GetType().IsSubclassOf(typeof(MDIChild)) || this.MdiParent.ActiveControl.GetType().IsSubclassOf(typeof(CyBaseChild))))
      {
        if (this.MdiParent.ActiveMdiChild != null)
          this.MdiParent.ActiveControl = this.MdiParent.ActiveMdiChild;
        else
          this.MdiParent.ActiveControl = this;
      }
      if (this.viewMap != null)
        this.viewMap.OnMouseEnter(sender, ea);

      this.DoStopTooltipTimer();
    }

    private void OnMouseLeave(object sender, System.EventArgs ea)
    {
      if (this is View3DFullscreen)
      {
        return;
      }

      if (this.viewMap != null)
        this.viewMap.OnMouseLeave(sender, ea);

      this.DoStopTooltipTimer();
    }

    private void OnMouseMove(object sender, System.Windows.Forms.MouseEventArgs mea)
    {
      // OnMouseMove gets called when the window is exposed.
      // reject all of these to avoid stealing idle time!
      if (mea.Location == this.prevClickPoint)
      {
        return;
      }
      this.prevClickPoint = mea.Location;

      if (this.viewMap != null)
      {
        try
        {
          this.viewMap.OnMouseMove(sender, mea);
        }
        catch (System.Exception e)
        {
          // Errors in the view map are logged and swallowed, so the tooltip handling below still
          // runs.
          Logging.Log(this, e.StackTrace, LoggingType.Debug);
        }
      }

      // no flicking, but tooltips should reappear once cursor not moving again.
      if (this.isTooltipActive)
      {
        this.ttManager.HideToolTip();
        this.isTooltipActive = false;
      }
      // Moving with a button held, such as dragging, restarts no tooltip timer.
      if (mea.Button == MouseButtons.None && this.ToolTipEnabled)
      {
        this.ttTimer.Enabled = true;
        this.ttTimer.Start();
      }
    }

    private void OnMouseUp(object sender, System.Windows.Forms.MouseEventArgs mea)
    {
      if (mea.Button == MouseButtons.Right)
      {
        // A fresh menu is made per right click; the view map fills it, and an empty menu is not
        // shown. The previous one is released first.
        if (this.contextMenu != null)
          this.contextMenu.Dispose();
        ContextMenu cm = this.contextMenu = new System.Windows.Forms.ContextMenu();
        if (this.viewMap != null)
          this.viewMap.OnMouseUp(sender, mea, cm);

        if (cm.MenuItems.Count > 0)
        {
          cm.Show(this, new System.Drawing.Point(mea.X, mea.Y));
        }
      }
      else
      {
        if (this.viewMap != null)
          this.viewMap.OnMouseUp(sender, mea, null);
      }
      this.DoStopTooltipTimer();
    }

    private void OnMouseWheel(object sender, System.Windows.Forms.MouseEventArgs mea)
    {
      if (this.viewMap != null)
        this.viewMap.OnMouseWheel(sender, mea);
      this.DoStopTooltipTimer();

    }
    #endregion Event Handlers

    #region Service Utilities
    public string GetViewTitle()
    {
      int idx = this.Text.IndexOf(Document.docNameViewNameSeperator);
      if (idx >= 0)
      {
        // For a title "doc<sep>view" this returns "view"; with no separator the whole text is
        // returned.
        int idxOfViewTitle = idx + Document.docNameViewNameSeperator.Length;
        string vTitle = this.Text.Substring(idxOfViewTitle, this.Text.Length - idxOfViewTitle);
        return vTitle;
      }
      else
      {
        return this.Text;
      }
    }
    #endregion Service Utilities

    #region View Utilities
    //////////////////////////////////////////////////////////////////////////
    // Set the current view map, which responds to events.
    protected void SetViewMap(IViewMap viewMap)
    {
      this.viewMap = viewMap;
    }

    // To prevent reentrancy of tooltip activity and when turning the tool tip
    // features on and off in the File Preferences.
    private void DoStopTooltipTimer()
    {
      this.ttTimer.Stop();
      this.ttManager.HideToolTip();
      this.ttTimer.Enabled = false;
      this.isTooltipActive = false;

      // Disables the tooltip for this control so the tooltip manager's own hover display cannot
      // reappear until the timer shows it again.
      this.ttManager.GetUltraToolTip(this).Enabled = DefaultableBoolean.False;
    }

    private bool ToolTipEnabled
    {
      get
      {
        MDIParent parent = this.MdiParent as MDIParent;
        return parent != null ? parent.ToolTipEnabled : false;
      }
    }
    #endregion View Utilities

    #region Windows Form Designer generated code

    // Required Dispose
    private IContainer components;
    private UltraToolTipManager ttManager;
    private bool isTooltipActive;

    // cursor moves within pixel
    private Point prevClickPoint = new Point(-1, -1);

    // timer for the cursor idle duration to show the tooltip.
    private Timer ttTimer;

    // the context menu of the last right click.
    private ContextMenu contextMenu;

    protected override void Dispose(bool disposing)
    {
      if (disposing && this.components != null)
      {
        this.components.Dispose();
      }
      if (disposing && this.contextMenu != null)
        this.contextMenu.Dispose();
      base.Dispose(disposing);
    }

    private void Create()
    {
      this.components = new System.ComponentModel.Container();
      this.ttManager = new UltraToolTipManager(this.components);
      this.ttTimer = new Timer(this.components);
      this.SuspendLayout();
      // 
      // ttManager
      // 
      this.ttManager.ContainingControl = this;
      this.ttManager.DisplayStyle = ToolTipDisplayStyle.Office2007;
      // The cursor must rest for 1000 ms before a tooltip is shown.
      this.ttTimer.Interval = 1000;
      this.ttTimer.Tick += new System.EventHandler(this.TTTimerFired);

      // 
      // MDIChild
      // 
      this.ClientSize = new System.Drawing.Size(292, 266);
      this.Name = "MDIChild";
      this.MouseWheel += new System.Windows.Forms.MouseEventHandler(this.OnMouseWheel);
      this.MouseEnter += new System.EventHandler(this.OnMouseEnter);
      this.DoubleClick += new System.EventHandler(this.OnDoubleClick);
      this.VisibleChanged += new System.EventHandler(this.OnVisibleChanged);
      this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.OnMouseUp);
      this.MouseLeave += new System.EventHandler(this.OnMouseLeave);
      this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.OnMouseMove);
      this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.OnMouseDown);
      this.ResumeLayout(false);
    }
    #endregion
  } // class
} // namespace
