/*
 * Hosts a 3D view as an MDI child form. The constructor asks the supplied view manager for a
 * ViewMap3D and stores it. After that, paint, resize, activation, key and drag events, and every
 * movement request from the embedded walkthrough panel, are forwarded to that view map. Each
 * forwarder checks the map for null, so once Closed clears it, later events do nothing. Activation
 * also switches the document's undo manager on and off. Focus is pushed back to the form after
 * panel actions and drops so that keys keep reaching the view.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Win32;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Application = Brivelin.CyCore.Application;

namespace Brivelin.CyApp
{
    public class View3D : MDIChild
    {

        //WalkthroughPanel Internals
        private WalkthroughPanel m_wtPanel;
        //WalkthroughPanel End

        internal View3D() : this(null, null, null)
        {
        }

        public View3D(Form mdiParent, Document document, ViewMan3D viewMan)
            : this(mdiParent, document, viewMan, Guid.Empty, null)
        {
        }

        internal View3D(Form mdiParent, Document document, ViewMan3D viewMan, Guid id, CyFormProps properties)
            :
            base(mdiParent, document, id ,properties)
        {
            // Must run first because it creates m_wtPanel and wires all handlers; the
            // constructor's closing UpdateInterval of 20 then replaces the 100 set there.
            InitializeComponent();

            // These styles make the form paint itself only in its Paint event: background erase is
            // skipped (AllPaintingInWmPaint, Opaque), a resize invalidates the whole client area
            // (ResizeRedraw), and the form can take focus (Selectable). UpdateStyles applies them
            // to the existing window.
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.Opaque, true);
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            this.SetStyle(ControlStyles.UserPaint, true);
            this.SetStyle(ControlStyles.Selectable, true);
            this.UpdateStyles();
            // The manager must produce a ViewMap3D; any other type or null makes the cast yield
            // null, and construction throws below.
            ViewMap3D newViewMap = viewMan.CreateViewMap(this) as ViewMap3D;
            if (newViewMap == null)
            {
                throw new BaseInvalidOperationException("ViewManagerMismatch");
            }
            SetViewMap(newViewMap);

            //remaining view initialization
            String viewNameKey = "";
            String viewName = ResourceHelper.GetString(viewNameKey);
            // The title joins the document name, the document's separator and the view name looked
            // up from resources, in that order.
            Text = Document.DocumentName + Brivelin.CyCore.Document.docNameViewNameSeperator + viewName;

            //Set WalkthroughPanel Interval
            this.m_wtPanel.UpdateInterval = 20;
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                // CS_HREDRAW and CS_VREDRAW redraw the whole window when its width or height
                // changes, and CS_OWNDC gives each window of the class its own device context that
                // persists between paints.
                cp.ClassStyle = cp.ClassStyle | (int)WindowClassStyles.CS_HREDRAW | (int)WindowClassStyles.CS_VREDRAW | (int)WindowClassStyles.CS_OWNDC;
                return cp;
            }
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

        #region Events

        #region View
        private void View3D_Load(object sender, EventArgs e)
        {
            if (null != viewMap)
            {
                // Runs on Load, after the constructor has set the map; the corners (-1,-1,-1) and
                // (1,1,1) span a cube of side 2 centred on the origin.
                viewMap.InitViewMap(new Vector3(-1, -1, -1), new Vector3(1, 1, 1));
            }

        }

        private void View3D_Activated(object sender, System.EventArgs e)
        {
            if (null != viewMap)
            {
                // The view map is told first, then the undo manager is activated; the undo call
                // runs even when the map is gone.
                viewMap.OnActivated(sender, e);
            }
            Document.DocUndoManager.Activate();
        }

        private void View3D_Deactivate(object sender, System.EventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnDeactivated(sender, e);
            }
            Document.DocUndoManager.Deactivate();
        }

        private void View3D_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnPaint(sender, e);
            }
        }

        private void View3D_SizeChanged(object sender, System.EventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnSizeChanged(sender, e);
            }
        }

        private void View3D_Move(object sender, EventArgs e)
        {

        }

        private void View3D_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {

        }

        private void View3D_Closed(object sender, System.EventArgs e)
        {
            if (null != viewMap)
            {
                viewMap.OnClosed(sender, e);
            }
            // Clearing the field turns every handler here into a no-op after close, since each one
            // tests viewMap for null.
            viewMap = null;
        }

        private void View3D_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // Ctrl+Space opens the application settings dialog owned by the MDI window and returns
            // before the view map sees the key.
            if (e.KeyCode == Keys.Space)
            {
                if (e.Control)
                {
                    DialogResult dRes = Application.Settings.ShowDialog(Application.MDIWindow, DialogCreateFlags.DisableUseGuidForStorage | DialogCreateFlags.ShowMessageForGuid, 2);
                    e.Handled = true;
                    return;
                }
            }
            if (null != viewMap)
            {
                viewMap.OnKeyUp(sender, e);
                // Marked handled whenever a view map exists, whether or not the map acted on the
                // key.
                e.Handled = true;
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
            // Moves keyboard focus back to this form's window after a drop.
            IntPtr prevFocusHandle = User32Api.SetFocus(Handle);
        }

        private void View3D_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            // A drag entering the view brings the MDI parent and then this child forward. Activate
            // raises Activated, which activates the view map and the undo manager before the
            // drag-enter reaches the map.
            if (!MdiParent.Focused)
            {
                MdiParent.Activate();
            }
            if (!Focused)
            {
                Activate();
            }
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
            // Keeps the panel against the bottom edge after it resizes. For a client height of 600
            // and a panel height of 24 the new top is 576, and X is unchanged.
            m_wtPanel.Location = new Point(m_wtPanel.Location.X, this.ClientRectangle.Height - m_wtPanel.Height);
            IntPtr prevFocusHandle = User32Api.SetFocus(Handle);
        }

        /// <summary>
        /// This and the following movement handlers pass the direction and the panel's nSpeed to
        /// the matching view-map method; with no map the request is dropped.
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
            // Returns focus to the form after a panel action, so the form's key handling keeps
            // driving the view.
            IntPtr prevFocusHandle = User32Api.SetFocus(Handle);
        }

        private void WalkthroughPanel_ProcessingDialogKey(object sender, KeyEventArgs e)
        {
            if (null != viewMap)
            {
                // Keys from the panel's dialog-key processing enter the view map through the same
                // call the form's ProcessDialogKey uses.
                bool dummy = viewMap.ProcessDialogKey(e.KeyData);
            }
        }

        #endregion

        #endregion

        /// <summary>
        /// Here we process all shortcut keys
        /// </summary>
        /// <param name="keyData"></param>
        /// <returns></returns>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            // The view map gets the first chance at each shortcut. Base processing runs only when
            // there is no map or the map returns false, and returning true stops further
            // processing.
            if (viewMap == null)
            {
                return base.ProcessDialogKey(keyData);
            }
            if (viewMap.ProcessDialogKey(keyData) == false)
            {
                return base.ProcessDialogKey(keyData);
            }
            return true;		// Yes, we handled the key
        }

        #region Not used
        /// <summary>
        /// Nothing is drawn here, so no background erase precedes Paint; the view map's OnPaint is
        /// the only drawing the form gets.
        /// </summary>
        protected override void OnPaintBackground(PaintEventArgs e)
        {

        }
    #endregion

        /// <summary>
        /// Builds the panel minimized with an interval of 100 and subscribes all of its movement,
        /// focus and key events; the panel's KeyUp and KeyDown reuse the form's handlers.
        /// KeyPreview lets the form see keys before child controls, and AllowDrop enables the drag
        /// handlers.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(View3D));
            this.m_wtPanel = new WalkthroughPanel();
            this.SuspendLayout();
            // 
            // WTPanel
            // 
            resources.ApplyResources(this.m_wtPanel, "WTPanel");
            this.m_wtPanel.Minimized = true;
            this.m_wtPanel.Name = "WTPanel";
            this.m_wtPanel.UpdateInterval = 100;
            this.m_wtPanel.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.WalkthroughPanel_ProcessingDialogKey);
            this.m_wtPanel.RotateViewDown += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_RotateViewDown);
            this.m_wtPanel.MoveViewUp += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewUp);
            this.m_wtPanel.ActionDone += new System.EventHandler(this.WalkthroughPanel_ActionDone);
            this.m_wtPanel.MinimizeChanged += new System.EventHandler(this.WalkthroughPanel_OnMinimizeChanged);
            this.m_wtPanel.MoveViewBack += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewBack);
            this.m_wtPanel.RotateViewUp += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_RotateViewUp);
            this.m_wtPanel.MoveViewRight += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewRight);
            this.m_wtPanel.MoveViewForward += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewForward);
            this.m_wtPanel.MoveViewLeft += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewLeft);
            this.m_wtPanel.MoveViewDown += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_MoveViewDown);
            this.m_wtPanel.KeyUp += new System.Windows.Forms.KeyEventHandler(this.View3D_KeyUp);
            this.m_wtPanel.KeyDown += new System.Windows.Forms.KeyEventHandler(this.View3D_KeyDown);
            this.m_wtPanel.RotateViewLeft += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_RotateViewLeft);
            this.m_wtPanel.RotateViewRight += new WalkthroughPanel.MovementEventHandler(this.WalkthroughPanel_RotateViewRight);
            // 
            // View3D
            // 
            this.AllowDrop = true;
            resources.ApplyResources(this, "$this");
            this.BackColor = System.Drawing.Color.LightSteelBlue;
            this.Controls.Add(this.m_wtPanel);
            this.KeyPreview = true;
            this.Name = "View3D";
            this.ViewName = "3D View";
            this.QueryContinueDrag += new System.Windows.Forms.QueryContinueDragEventHandler(this.View3D_QueryContinueDrag);
            this.Deactivate += new System.EventHandler(this.View3D_Deactivate);
            this.DragDrop += new System.Windows.Forms.DragEventHandler(this.View3D_DragDrop);
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.View3D_Paint);
            this.SizeChanged += new System.EventHandler(this.View3D_SizeChanged);
            this.Closed += new System.EventHandler(this.View3D_Closed);
            this.DragOver += new System.Windows.Forms.DragEventHandler(this.View3D_DragOver);
            this.Activated += new System.EventHandler(this.View3D_Activated);
            this.DragLeave += new System.EventHandler(this.View3D_DragLeave);
            this.Move += new System.EventHandler(this.View3D_Move);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.View3D_Closing);
            this.GiveFeedback += new System.Windows.Forms.GiveFeedbackEventHandler(this.View3D_GiveFeedback);
            this.DragEnter += new System.Windows.Forms.DragEventHandler(this.View3D_DragEnter);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.View3D_KeyUp);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.View3D_KeyDown);
            this.Load += new System.EventHandler(this.View3D_Load);
            this.ResumeLayout(false);

        }
    }
}
