/*
 * Shows a 3D view as a borderless form with no control box, kept off the taskbar and kept on top
 * while active. It closes on Escape or its exit button. A ViewMap3D obtained from the view manager
 * receives paint, resize, mouse, key and drag events and the walkthrough panel's movement
 * requests. Each forward is guarded by a null check, which blocks all of them once Closed clears
 * the map. Right mouse-up builds a context menu that the view map may fill, and the form keeps
 * that menu so it can be disposed on the next right-click or on close.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.PrilaZo.Win32;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;


namespace Brivelin.CyApp
{
    public class View3DFullscreen : MDIChild
    {
        private WalkthroughButton m_btnExit;
        private WalkthroughPanel m_wtPanel;
        private ContextMenu m_ctxMenu;

        internal View3DFullscreen () : this(null, null, null)
        {
        }

        public View3DFullscreen(Form mdiParent, Document document, ViewMan3D viewMan)
            : this(mdiParent, document, viewMan, Guid.Empty, null)
        {
        }

        /// <summary>
        /// The mdiParent argument is taken, but the base constructor receives null as the parent
        /// form.
        /// </summary>
        internal View3DFullscreen(Form mdiParent, Document document, ViewMan3D viewMan, Guid id, CyFormProps properties)
            :
            base(null, document, id, properties)
        {
            // Creates the exit button and the panel and wires their events before the styles and
            // the view map are set.
            InitializeComponent();
            // Same self-painting styles as the windowed view, except that Selectable is not set
            // here.
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.Opaque, true);
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            this.SetStyle(ControlStyles.UserPaint, true);
            this.UpdateStyles();
            // A manager that does not yield a ViewMap3D aborts construction with the exception
            // below.
            ViewMap3D newViewMap = viewMan.CreateViewMap(this) as ViewMap3D;
            if (newViewMap == null)
            {
                throw new BaseInvalidOperationException("ViewManagerMismatch");
            }
            SetViewMap(newViewMap);

            //remaining view initialization
            String viewNameKey = "";
            String viewName = ResourceHelper.GetString(viewNameKey);
            // Title is the document name, the separator and the resource view name, in that order.
            Text = Document.DocumentName + Brivelin.CyCore.Document.docNameViewNameSeperator + viewName;

            // Replaces the update interval of 100 that InitializeComponent assigned.
            m_wtPanel.UpdateInterval = 20;

        }
        /// <summary>
        /// Determines if a view is capable of drawing graphics
        /// </summary>
        public override bool IsGraphicView
        {
            get
            {
                return true;
            }
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                // Whole-window redraw on width or height change, plus a private device context
                // that persists for the window.
                cp.ClassStyle = cp.ClassStyle | (int)WindowClassStyles.CS_HREDRAW | (int)WindowClassStyles.CS_VREDRAW | (int)WindowClassStyles.CS_OWNDC;
                return cp;
            }
        }


        #region View Events

        private void View3D_Load(object sender, EventArgs e)
        {
            if (null != viewMap)
            {
                // Same initial cube from (-1,-1,-1) to (1,1,1) as the windowed view, applied when
                // the form loads.
                viewMap.InitViewMap(new Brivelin.CyMath.Vector3(-1, -1, -1), new Brivelin.CyMath.Vector3(1, 1, 1));
            }
        }

        #region Not used

        /// <summary>
        /// No background erase happens, so the view map's OnPaint alone draws the form.
        /// </summary>
        protected override void OnPaintBackground(PaintEventArgs e)
        {

        }

        #endregion

        private void View3D_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnPaint(sender, e);
            }
        }

        private void View3D_Resize(object sender, System.EventArgs e)
        {
            if (null != viewMap)
            {
                // Every client resize reaches the view map, so it can adapt to the new size.
                viewMap.OnSizeChanged(sender, e);
            }
        }

        private void View3DFullscreen_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {

        }

        private void View3D_Closed(object sender, System.EventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnClosed(sender, e);
            }
            // After this every handler is a no-op. The last context menu is disposed here because
            // no later right-click will replace it.
            viewMap = null;
            if (m_ctxMenu != null)
            {
                m_ctxMenu.Dispose();
                m_ctxMenu = null;
            }
        }

        private void View3DFullscreen_Activated(object sender, System.EventArgs e)
        {
            // Only the undo manager is switched here; the view map gets no activation call.
            Document.DocUndoManager.Activate();
            TopMost = true; // Hack to make sure its on top when invoked from double click
        }

        private void View3DFullscreen_Deactivate(object sender, System.EventArgs e)
        {
            Document.DocUndoManager.Deactivate();
            // Dropping TopMost while inactive lets other windows cover the form until it is
            // activated again.
            TopMost = false;
        }

        private void View3D_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (null != viewMap)
            {
                // A right-button release disposes the previous menu, creates a new one and lets
                // the view map add items. The menu appears at the click's client coordinates only
                // if it has at least one item, so an empty menu shows nothing.
                if (e.Button == MouseButtons.Right)
                {
                    if (m_ctxMenu != null)
                    {
                        m_ctxMenu.Dispose();
                    }
                    ContextMenu ctxMenu = new ContextMenu();
                    m_ctxMenu = ctxMenu;
                    viewMap.OnMouseUp(sender, e, ctxMenu);
                    if (ctxMenu.MenuItems.Count > 0)
                    {
                        ctxMenu.Show(this, new Point(e.X, e.Y));
                    }
                }
                else
                {
                    // Other buttons reach the view map with a null menu.
                    viewMap.OnMouseUp(sender, e, null);
                }
            }
        }

        private void View3D_MouseEnter(object sender, System.EventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnMouseEnter(sender, e);
            }
        }

        private void View3D_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnMouseDown(sender, e);
            }
        }

        private void View3D_MouseLeave(object sender, System.EventArgs e)
        {

        }

        private void View3D_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnMouseMove(sender, e);
            }
        }

        private void View3D_MouseWheel(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnMouseWheel(sender, e);
            }
        }

        private void View3D_DblClick(object sender, System.EventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnDoubleClick(sender, e);
            }
        }

        private void View3D_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnKeyUp(sender, e);
                // Marked handled for every key while a view map exists.
                e.Handled = true;
                // Escape is forwarded first and then closes the form, which raises Closed and
                // clears the map; with no map, Escape does nothing here.
                if (e.KeyCode == Keys.Escape)
                {
                    Close();
                }
            }
        }

        private void View3D_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnKeyDown(sender, e);
                e.Handled = true;
            }
        }

        private void View3D_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnDragDrop(sender, e);
            }
            // Keyboard focus returns to this form after a drop.
            IntPtr prevFocusHandle = User32Api.SetFocus(Handle);
        }

        private void View3D_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // Unlike the windowed view, a drag entering here does not activate any form.
            if (null != viewMap)
            {
                viewMap.OnDragEnter(sender, e);
            }
        }

        private void View3D_DragLeave(object sender, System.EventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnDragLeave(sender, e);
            }
        }

        private void View3D_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnDragOver(sender, e);
            }
        }

        private void View3D_GiveFeedback(object sender, System.Windows.Forms.GiveFeedbackEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnDragGiveFeedback(sender, e);
            }
        }

        private void View3D_QueryContinueDrag(object sender, System.Windows.Forms.QueryContinueDragEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnQueryContinueDrag(sender, e);
            }
        }


        #endregion

        #region WalkthroughPanel View Events

        private void WalkthroughPanel_OnMinimizeChanged(object sender, EventArgs e)
        {
            // Re-anchors the panel to the bottom edge after it resizes. For a client height of 768
            // and a panel height of 120 the top becomes 648, and X is unchanged.
            m_wtPanel.Location = new Point(m_wtPanel.Location.X, this.ClientRectangle.Height - m_wtPanel.Height);
            IntPtr prevFocusHandle = User32Api.SetFocus(Handle);
        }

        /// <summary>
        /// This and the following movement handlers hand the direction and nSpeed to the matching
        /// view-map method, and do nothing without a map.
        /// </summary>
        private void WalkthroughPanel_RotateViewDown(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.RotateViewDown(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_RotateViewLeft(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.RotateViewLeft(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_RotateViewRight(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.RotateViewRight(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_RotateViewUp(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.RotateViewUp(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_MoveViewBack(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.MoveViewBack(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_MoveViewDown(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.MoveViewDown(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_MoveViewForward(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.MoveViewForward(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_MoveViewLeft(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.MoveViewLeft(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_MoveViewRight(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.MoveViewRight(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_MoveViewUp(object sender, int nSpeed)
        {
            if (null != viewMap)
            {
                viewMap.MoveViewUp(sender, nSpeed);
            }
        }

        private void WalkthroughPanel_ActionDone(object sender, EventArgs e)
        {
            // Focus goes back to the form after a panel action, so keys keep reaching the view.
            IntPtr prevFocusHandle = User32Api.SetFocus(Handle);
        }

        private void WalkthroughPanel_ProcessingDialogKey(object sender, KeyEventArgs e)
        {
            if (null != viewMap)
            {
                // Both the panel and the exit button route their dialog keys here, into the view
                // map's shortcut handling.
                bool dummy = viewMap.ProcessDialogKey(e.KeyData);
            }
        }

        #endregion

        /// <summary>
        /// Here we process all shortcut keys
        /// </summary>
        /// <param name="keyData"></param>
        /// <returns></returns>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            // The view map sees each shortcut first, and base processing runs only when the map
            // returns false.
            if (viewMap.ProcessDialogKey(keyData) == false)
            {
                return base.ProcessDialogKey(keyData);
            }
            return true;		// Yes, we handled the key
        }

        private void WalkthroughExitButton_OnMouseClick(object sender, WalkthroughButton.MouseClickEventArgs e)
        {
            // The exit button closes the form, which takes the same Closed path as Escape.
            this.Close();
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(View3DFullscreen));
            this.m_btnExit = new CyGUI.Controls.WalkthroughButton();
            this.m_wtPanel = new WalkthroughPanel();
            this.SuspendLayout();
            // 
            // FullscreenExitButton
            // 
            ((System.Windows.Forms.Control)(this.m_btnExit)).AccessibleDescription = ((string)(resources.GetObject("FullscreenExitButton.AccessibleDescription")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).AccessibleName = ((string)(resources.GetObject("FullscreenExitButton.AccessibleName")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("FullscreenExitButton.Anchor")));
            ((System.Windows.Forms.ScrollableControl)(this.m_btnExit)).AutoScroll = ((bool)(resources.GetObject("FullscreenExitButton.AutoScroll")));
            ((System.Windows.Forms.ScrollableControl)(this.m_btnExit)).AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("FullscreenExitButton.AutoScrollMargin")));
            ((System.Windows.Forms.ScrollableControl)(this.m_btnExit)).AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("FullscreenExitButton.AutoScrollMinSize")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).BackgroundImage = ((System.Drawing.Image)(resources.GetObject("FullscreenExitButton.BackgroundImage")));
            this.m_btnExit.ContinousEvents = false;
            this.m_btnExit.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("FullscreenExitButton.DisabledImage")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("FullscreenExitButton.Dock")));
            this.m_btnExit.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("FullscreenExitButton.DownImage")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).Enabled = ((bool)(resources.GetObject("FullscreenExitButton.Enabled")));
            this.m_btnExit.EventInterval = 100;
            ((System.Windows.Forms.Control)(this.m_btnExit)).Font = ((System.Drawing.Font)(resources.GetObject("FullscreenExitButton.Font")));
            this.m_btnExit.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("FullscreenExitButton.HoverImage")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("FullscreenExitButton.ImeMode")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).Location = ((System.Drawing.Point)(resources.GetObject("FullscreenExitButton.Location")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).Name = "m_btnExit";
            this.m_btnExit.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("FullscreenExitButton.NormalImage")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("FullscreenExitButton.RightToLeft")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).Size = ((System.Drawing.Size)(resources.GetObject("FullscreenExitButton.Size")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).TabIndex = ((int)(resources.GetObject("FullscreenExitButton.TabIndex")));
            ((System.Windows.Forms.Control)(this.m_btnExit)).Visible = ((bool)(resources.GetObject("FullscreenExitButton.Visible")));
            this.m_btnExit.MouseClick += new CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.WalkthroughExitButton_OnMouseClick);
            this.m_btnExit.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.WalkthroughPanel_ProcessingDialogKey);
            // 
            // WTPanel
            // 
            ((System.Windows.Forms.Control)(this.m_wtPanel)).AccessibleDescription = ((string)(resources.GetObject("WTPanel.AccessibleDescription")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).AccessibleName = ((string)(resources.GetObject("WTPanel.AccessibleName")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("WTPanel.Anchor")));
            ((System.Windows.Forms.ScrollableControl)(this.m_wtPanel)).AutoScroll = ((bool)(resources.GetObject("WTPanel.AutoScroll")));
            ((System.Windows.Forms.ScrollableControl)(this.m_wtPanel)).AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("WTPanel.AutoScrollMargin")));
            ((System.Windows.Forms.ScrollableControl)(this.m_wtPanel)).AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("WTPanel.AutoScrollMinSize")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).BackgroundImage = ((System.Drawing.Image)(resources.GetObject("WTPanel.BackgroundImage")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("WTPanel.Dock")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).Enabled = ((bool)(resources.GetObject("WTPanel.Enabled")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).Font = ((System.Drawing.Font)(resources.GetObject("WTPanel.Font")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("WTPanel.ImeMode")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).Location = ((System.Drawing.Point)(resources.GetObject("WTPanel.Location")));
            this.m_wtPanel.Minimized = false;
            ((System.Windows.Forms.Control)(this.m_wtPanel)).Name = "WTPanel";
            ((System.Windows.Forms.Control)(this.m_wtPanel)).RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("WTPanel.RightToLeft")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).Size = ((System.Drawing.Size)(resources.GetObject("WTPanel.Size")));
            ((System.Windows.Forms.Control)(this.m_wtPanel)).TabIndex = ((int)(resources.GetObject("WTPanel.TabIndex")));
            this.m_wtPanel.UpdateInterval = 100;
            ((System.Windows.Forms.Control)(this.m_wtPanel)).Visible = ((bool)(resources.GetObject("WTPanel.Visible")));
            this.m_wtPanel.MinimizeChanged += new System.EventHandler(this.WalkthroughPanel_OnMinimizeChanged);
            this.m_wtPanel.MoveViewLeft += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewLeft);
            this.m_wtPanel.ActionDone += new System.EventHandler(this.WalkthroughPanel_ActionDone);
            this.m_wtPanel.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.WalkthroughPanel_ProcessingDialogKey);
            this.m_wtPanel.MoveViewBack += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewBack);
            this.m_wtPanel.RotateViewRight += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_RotateViewRight);
            this.m_wtPanel.RotateViewUp += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_RotateViewUp);
            this.m_wtPanel.MoveViewRight += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewRight);
            this.m_wtPanel.RotateViewDown += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_RotateViewDown);
            this.m_wtPanel.MoveViewUp += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewUp);
            this.m_wtPanel.MoveViewForward += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewForward);
            this.m_wtPanel.RotateViewLeft += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_RotateViewLeft);
            this.m_wtPanel.MoveViewDown += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewDown);
            // 
            // View3DFullscreen
            // 
            ((System.Windows.Forms.Control)(this)).AccessibleDescription = ((string)(resources.GetObject("$this.AccessibleDescription")));
            ((System.Windows.Forms.Control)(this)).AccessibleName = ((string)(resources.GetObject("$this.AccessibleName")));
            this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
            ((System.Windows.Forms.ScrollableControl)(this)).AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
            ((System.Windows.Forms.ScrollableControl)(this)).AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
            ((System.Windows.Forms.ScrollableControl)(this)).AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
            ((System.Windows.Forms.Control)(this)).BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
            this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
            this.ControlBox = false;
            ((System.Windows.Forms.ContainerControl)(this)).Controls.Add(this.m_wtPanel);
            ((System.Windows.Forms.ContainerControl)(this)).Controls.Add(this.m_btnExit);
            ((System.Windows.Forms.Control)(this)).Enabled = ((bool)(resources.GetObject("$this.Enabled")));
            ((System.Windows.Forms.Control)(this)).Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            ((System.Windows.Forms.Form)(this)).Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            ((System.Windows.Forms.Control)(this)).ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
            this.KeyPreview = true;
            ((System.Windows.Forms.Control)(this)).Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
            this.MaximizeBox = false;
            ((System.Windows.Forms.Form)(this)).MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
            this.MinimizeBox = false;
            ((System.Windows.Forms.Form)(this)).MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
            this.Name = "View3DFullscreen";
            ((System.Windows.Forms.Control)(this)).RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
            this.ShowInTaskbar = false;
            this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
            ((System.Windows.Forms.Control)(this)).Text = resources.GetString("$this.Text");
            this.TopMost = true;
            this.ViewName = "View3DFullscreen";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.View3D_KeyDown);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.View3D_MouseDown);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.View3DFullscreen_Closing);
            this.SizeChanged += new System.EventHandler(this.View3D_Resize);
            this.Load += new System.EventHandler(this.View3D_Load);
            this.DoubleClick += new System.EventHandler(this.View3D_DblClick);
            this.DragOver += new System.Windows.Forms.DragEventHandler(this.View3D_DragOver);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.View3D_DragDrop);
            this.Closed += new System.EventHandler(this.View3D_Closed);
            this.Activated += new System.EventHandler(this.View3DFullscreen_Activated);
            this.QueryContinueDrag += new System.Windows.Forms.QueryContinueDragEventHandler(this.View3D_QueryContinueDrag);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.View3D_Paint);
            this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.View3D_MouseUp);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.View3D_MouseMove);
            this.MouseEnter += new System.EventHandler(this.View3D_MouseEnter);
            this.MouseLeave += new System.EventHandler(this.View3D_MouseLeave);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.View3D_DragEnter);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.View3D_KeyUp);
            this.DragLeave += new System.EventHandler(this.View3D_DragLeave);
            this.GiveFeedback += new System.Windows.Forms.GiveFeedbackEventHandler(this.View3D_GiveFeedback);
            this.Deactivate += new System.EventHandler(this.View3DFullscreen_Deactivate);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
