using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Brivelin.CyCore.Editing.AssignProperties;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Tools.MultiCopy;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Files;

namespace Brivelin.CyCore
{
	/// <summary>
	/// Base class of the geometric view maps.
	/// </summary>
	public abstract class ViewMapGeo : IViewMapGeo
	{
		/// <summary>
		///   Zooms the view
		/// </summary>
		protected const double zoomFactor		= 1.4;

		/// <summary>
		///   Pans the view
		/// </summary>
		protected const int panStep				= 10;
        protected Point currentMousePos;

		/// <summary>
		///   View class reference
		/// </summary>
		protected IView view;
		/// <summary>
		///   Active Foil Class reference
		/// </summary>
		protected BFoil activeFoil;

		/// <summary>
		///   View Manager class reference
		/// </summary>
		protected ViewManGeo viewMan;

        /// <summary>
        /// The last point drawn during the last drawing command
        /// </summary>
        protected Vector3 lastPointDrawn;
        /// <summary>
        /// Flag that determines whether the cursor has been cleared.
        /// If not the cursor needs to be cleared before updating the cursor's position.
        /// </summary>
        protected bool cursorCleared;
        /// <summary>
        /// Holds a Snap Record of a Cursor associated with the View
        /// </summary>
        protected SnapInfo cursorSnapInfo;
        /// <summary>
        /// The form associated with the view
        /// </summary>
        protected Form viewForm;
		/// <summary>
		///   BView class reference
		/// </summary>
		protected BView viewFoil;

		#region Last Drag Operation
		protected bool dragStarting;
        protected Point mousePos;
		protected string lastDragFileName;
		protected CyFileType lastDragFileType;
		#endregion Last Drag Operation

		/// <summary>
		///   The minimum drag movement of the mouse before actual drag operation takes place
		/// </summary>
		protected const double dragThreshold = 3.0;

		/// <summary>
		///   Creates the view map and registers it at the view manager
		/// </summary>
		/// <param name="view">
		///   The view owning this view map
		/// </param>
		/// <param name="viewMan">
		///   The view manager
		/// </param>
		public ViewMapGeo(IView view, ViewManGeo viewMan)
		{
			// viewForm is null when the view is not a Form. The drop and focus code below uses
			// viewForm.
			this.view = view;
			viewForm = this.view as Form;
			this.viewMan = viewMan;
			// The map registers itself with the view manager here, and OnClosed removes it again.
			this.viewMan.Add(this);
			// The cursor starts out as cleared, so the first cursor update has nothing to erase.
			cursorCleared = true;
			currentMousePos = new Point(0, 0);
			lastPointDrawn = new Vector3(0.0, 0.0, 0.0);
		}

		#region Public IViewMap Interface Functions
		/// <summary>
		///   Init view map instance
		/// </summary>
		/// <param name="wcMin">
		///      The minimum bounding vector for the view area
		/// </param>
		/// <param name="wcMax">
		///      The maximum bounding vector for the view area
		/// </param>
		public abstract void InitViewMap(Vector3 wcMin, Vector3 wcMax);

		/// <summary>
		///   convert device to world coordinates
		/// </summary>
		/// <param name="pixPoint">
		///   Point in pixel device units to transform.
		/// </param>
		///	<returns>
		///	  The converted coordinates.
		///	</returns>
		public abstract Vector3 DCtoWC(Point pixPoint);

		/// <summary>
		///   convert world to device coordinates
		/// </summary>
		/// <param name="worldPoint">
		///   Point in world units to transform.
		/// </param>
		///	<returns>
		///	  The converted coordinates in device units.
		///	</returns>
		public abstract Point WCtoDC(Vector3 worldPoint);

		/// <summary>
		///   view update from ViewMap to View
		///   
		///   All view updates to this view from a referenced view go here
		///   All view updates from this view to other referenced views also go here
		/// </summary>
		/// <param name="reason">
		///   The view update reason
		/// </param>
		/// <param name="viewMap">
		///   The viewMap where the update originated,
		///   Can be this viewMap
		/// </param>
		public abstract void UpdateView(ViewUpdateReason reason, IViewMap viewMap);

		/// <summary>
		///   view update from ViewMap to View
		///   
		///   All view updates to this view from a referenced view go here
		///   All view updates from this view to other referenced views also go here
		/// </summary>
		/// <param name="reason">
		///   The view update reason
		/// </param>
		/// <param name="viewMap">
		///   The viewMap where the update originated,
		///   Can be this viewMap
		/// </param>
		/// <param name="graphics">
		///   NOT NEEDED ANYMORE. IGNORE!
		/// </param>
        public abstract void UpdateView(ViewUpdateReason reason, IViewMap viewMap, System.Drawing.Graphics graphics);

		/// <summary>
		///	  execute the OnPaint command
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The PaintEventArgs associated with the event.
		///	</param>
        public abstract void OnPaint(object sender, PaintEventArgs e);

		/// <summary>
		///	  execute the OnSizeChanged command
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The EventArgs associated with the event.
		///	</param>
        public abstract void OnSizeChanged(object sender, EventArgs e);
		#endregion Public IViewMap Interface Functions
		#region Framework functions
        public virtual void Print()
        {
        }
        public abstract bool Snap(Vector3 point, SnapInfo snapInfo);

		public abstract bool SelectByPoint(Vector3 point, SelectionList selectedObjects);
        public abstract IMaterial MaterialUnderCursor(Point point, ref Brivelin.CyMath.Transform3D texTrans);

        public abstract Ray GetViewRay(System.Drawing.Point pixPoint);

        public abstract Ray GetViewRay(Brivelin.CyMath.Vector3 worldPoint);

        /// <summary>
        /// Zooms the view by the given factor
        /// </summary>
        /// <param name="factor">
        /// The zoom factor
        /// </param>
        /// <param name="immediateUpdate">
        /// true to update the view immediately
        /// </param>
        public abstract void ZoomFactor(double factor, bool immediateUpdate);

        /// <summary>
        /// Shows the whole content of the view
        /// </summary>
        public abstract void ShowAll();

        /// <summary>
        /// Pans the view in X direction by the given pixel step
        /// </summary>
        /// <param name="panStep">
        /// The step in pixels
        /// </param>
        /// <param name="immediateUpdate">
        /// true to update the view immediately
        /// </param>
        public abstract void PanStepX(int panStep, bool immediateUpdate);

        /// <summary>
        /// Pans the view in Y direction by the given pixel step
        /// </summary>
        /// <param name="panStep">
        /// The step in pixels
        /// </param>
        /// <param name="immediateUpdate">
        /// true to update the view immediately
        /// </param>
        public abstract void PanStepY(int panStep, bool immediateUpdate);

        /// <summary>
        /// Renders the view into an image of the given size
        /// </summary>
        /// <param name="width">
        /// Width of the image
        /// </param>
        /// <param name="height">
        /// Height of the image
        /// </param>
        /// <returns>
        /// The rendered image
        /// </returns>
        public abstract System.Drawing.Image GetImage(int width, int height);
        /// <summary>
        ///	  HWND Windows notify messages
        /// </summary>
        ///	<param name="sender">
        ///	  The object that sent the event.
        ///	</param>
        ///	<param name="e">
        ///	  The EventArgs associated with the event.
        ///	</param>
		public virtual void OnActivated(object sender, EventArgs e)
		{
		}

		/// <summary>
		///	  HWND Windows notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The EventArgs associated with the event.
		///	</param>
		public virtual void OnDeactivated(object sender, EventArgs e)
		{
		}

		/// <summary>
		///	  HWND Windows notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The CancelEventArgs associated with the event.
		///	</param>
		public virtual void OnClosing(object sender, CancelEventArgs e)
		{
		}

		/// <summary>
		///	  HWND Windows notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The EventArgs associated with the event.
		///	</param>
		public virtual void OnClosed(object sender, EventArgs e)
		{
			// The tool stack is told about the closing first, while this map is still registered
			// and undisposed. Disposal comes next, and removal from the view manager comes last.
			ToolStack.NotifyViewClosed(this);

			// Disposal happens only if a derived class implements IDisposable. This base class
			// does not.
			IDisposable disposableThis = this as IDisposable;
			if ( disposableThis != null )
				disposableThis.Dispose();

			viewMan.Remove(this);
		}

		/// <summary>
		///	  HWND Windows notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The EventArgs associated with the event.
		///	</param>
        public virtual void OnVisibleChanged(object sender, EventArgs e)
		{
			Form form = sender as Form;
			if ( form == null ) return;

			// Hiding the form freezes the view manager, and showing it unfreezes it. The visible
			// flag is stored in the view's properties as well.
			if ( viewMan != null )
			{
				if (form.Visible)
					viewMan.UnFreeze();
				else
					viewMan.Freeze();
			}
			if(view!=null)
				view.FormProps.FormProps.Visible = form.Visible;
		}
		#endregion                       // Framework functions

		#region Mouse and Keyboard functions
		/// <summary>
		///	  HWND Windows notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The EventArgs associated with the event.
		///	</param>
		public virtual void OnMouseEnter(object sender, EventArgs e)
		{
			ToolStack toolStack = ToolStack;

			toolStack.OnMouseEnter(sender, e, this);
		}

		/// <summary>
		///	  HWND Windows notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The EventArgs associated with the event.
		///	</param>
		public virtual void OnMouseLeave(object sender, EventArgs e)
		{
			ToolStack toolStack = ToolStack;

			toolStack.OnMouseLeave(sender, e, this);
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The MouseEventArgs associated with the event.
		///	</param>
		public virtual void OnMouseMove(object sender, MouseEventArgs e)
		{
			ToolStack toolStack = ToolStack;
			// While the view manager is disabled, moves are neither forwarded nor recorded. The
			// stored cursor position then stays at the last enabled move.
			if ((viewMan != null) && !viewMan.ViewManagerEnabled)
				return;

			toolStack.OnMouseMove(sender, e, this);
            // The position is stored for the keyboard zoom keys, which have no mouse event to read
            // it from. It stays at (0, 0) until the first move.
            currentMousePos.X = e.X;
            currentMousePos.Y = e.Y;
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The MouseEventArgs associated with the event.
		///	</param>
		public virtual void OnMouseDown(object sender, MouseEventArgs e)
		{
            ToolStack toolStack = ToolStack;
			if ((viewMan != null) && !viewMan.ViewManagerEnabled)
				return;

			// With no active tool, a left press pushes a multi-select tool and a middle press
			// pushes a rectangle select tool in pan mode. The push comes before the forwarding
			// below, so the new tool receives this same press.
			if ( toolStack.IsEmpty && (e.Button == MouseButtons.Left || e.Button == MouseButtons.Middle))
			{
				if (e.Button == MouseButtons.Left)
					toolStack.Push(new ToolSelect(view.Document, 
						ToolSelect.BehaviourFlags.MultiSelect), true);
				else if (e.Button == MouseButtons.Middle)
					toolStack.Push(new ToolSelect(view.Document, 
						ToolSelect.BehaviourFlags.RectSelect |
						ToolSelect.BehaviourFlags.PanMode), true);
			}

            toolStack.OnMouseDown(sender, e, this);
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The MouseEventArgs associated with the event.
		///	</param>
		public virtual void OnMouseUp(object sender, MouseEventArgs e, ContextMenu contextMenu)
		{
			// A disabled view manager suppresses the context menu entries as well as the tool
			// handling.
			if ((viewMan != null) && !viewMan.ViewManagerEnabled)
				return;

			if ( e.Button == MouseButtons.Right && contextMenu != null )
			{
				#region Custom tasks
				// Tasks from the BView are appended to the caller's menu, followed by the item
				// from text 12299. This happens only when the provider reports that it added
				// tasks.
				ICustomTaskProvider customTaskProvider = viewFoil as ICustomTaskProvider;
				if (customTaskProvider != null)
				{
					CustomTaskList taskList = new CustomTaskList();
					if (customTaskProvider.AddCustomTasks(taskList))
					{
						foreach (CustomTask task in taskList)
							contextMenu.MenuItems.Add(new System.Windows.Forms.MenuItem(
								task.Text, task.OnClick, task.Shortcut));
						contextMenu.MenuItems.Add(A.UA.L(12299));
					}
			}
				#endregion// Custom tasks

				Menu.MenuItemCollection mic = contextMenu.MenuItems;

				// With a selection, the view commands go into a submenu so that they stay apart
				// from the object commands. Without a selection they are added to the top level.
				if ( view.Document.SelectedObjects.Count > 0 )
{
					MenuItem miModifySelection = new MenuItem(ResourceHelper.GetString(A.UA.L(13269)));
					contextMenu.MenuItems.Add(miModifySelection);
					mic = miModifySelection.MenuItems;
				}

				MenuItem mi;
				mi = new MenuItem( ResourceHelper.GetString(A.UA.L(13292)), 
					new System.EventHandler(OnCmdViewVisibilities), Shortcut.None);
				mic.Add(mi);
				mi = new MenuItem( ResourceHelper.GetString(A.UA.L(13323)), 
					new System.EventHandler(OnCmdViewProperties), Shortcut.None);
				mic.Add(mi);
				mi = new MenuItem( ResourceHelper.GetString(A.UA.L(13350)), 
					new System.EventHandler(OnCmdViewDeleteObjects), Shortcut.None);
				mic.Add(mi);
            }
        }

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The MouseEventArgs associated with the event.
		///	</param>
		public virtual void OnMouseWheel(object sender, MouseEventArgs e)
		{
			ToolStack toolStack = ToolStack;
			// An exclusive tool receives the wheel unless Alt is held. Alt lets the user zoom or
			// pan even while such a tool runs.
			if (!toolStack.IsEmpty )
			{
				if ( toolStack.Peek().ExclusivityMode == Tool.ExclusiveMode.Exclusive ) 
				{
					if ((Control.ModifierKeys & System.Windows.Forms.Keys.Alt) == 0)
					{
					toolStack.OnMouseWheel(sender, e, this);
					return;
				}
			}
			}
            // Ctrl+Shift zooms about the world point under the cursor, and Ctrl alone zooms about
            // the view. Shift pans horizontally, and no modifier pans vertically. A positive delta
            // zooms in or pans left or up. A delta of zero counts as negative.
            if ((Control.ModifierKeys & System.Windows.Forms.Keys.Control) != 0)
            {
                if ((Control.ModifierKeys & System.Windows.Forms.Keys.Shift) != 0)
                {
                    // The cursor is turned into world coordinates so that this point stays fixed
                    // on screen while zooming.
                    Point P = new Point(e.X, e.Y);
                    Vector3 ViewCenter = DCtoWC(P);
                    if (e.Delta > 0)
                        ZoomInAtCursorPos(ViewCenter);
                    else
                        ZoomOutAtCursorPos(ViewCenter);
                }
                else if (e.Delta > 0)
                    ZoomIn();
                else
                    ZoomOut();
            }
            else if ((Control.ModifierKeys & System.Windows.Forms.Keys.Shift) != 0)
            {
                if (e.Delta > 0)
                    PanLeft();
                else
                    PanRight();
            }
            else if (e.Delta > 0)
                PanUp();
            else
                PanDown();
        }

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The EventArgs associated with the event.
		///	</param>
		public virtual void OnDoubleClick(object sender, EventArgs e)
		{
			ToolStack toolStack = ToolStack;

			toolStack.OnDoubleClick(sender, e, this);
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The KeyEventArgs associated with the event.
		///	</param>
		public virtual void OnKeyDown(object sender, KeyEventArgs e)
		{
			ToolStack toolStack = ToolStack;

			switch ( e.KeyCode )
			{
				case Keys.Home:
					ZoomAll();
					break;
				case Keys.Left:
					PanLeft();
					break;
				case Keys.Right:
					PanRight();
					break;
				case Keys.Up:
					PanUp();
					break;
				case Keys.Down:
					PanDown();
					break;
				case Keys.Escape:
				{
					// With an active tool, Escape goes to the tool, for example to cancel it. With
					// no tool, Escape clears the selection instead.
					if ( !toolStack.IsEmpty )
					toolStack.OnKeyDown(sender, e, this);
					else
						view.Document.SelectObjects(null, true);
					break;
				}
				case Keys.NumPad4:
					PanLeft();
					break;
				case Keys.NumPad6:
					PanRight();
					break;
				case Keys.NumPad8:
					PanUp();
					break;
				case Keys.NumPad2:
					PanDown();
					break;
				case Keys.Subtract:
				case Keys.OemMinus:
					ZoomOut();
					break;
				case Keys.Add:
				case Keys.Oemplus:
					ZoomIn();
					break;
				case Keys.Multiply:
					// The pivot is the position from the last mouse move, because key events carry
					// no cursor position.
					Vector3 ViewCenter = DCtoWC(this.currentMousePos);
					ZoomInAtCursorPos(ViewCenter);
					break;
				case Keys.Divide:
					Vector3 ViewCenter2 = DCtoWC(this.currentMousePos);
					ZoomOutAtCursorPos(ViewCenter2);
					break;
				case Keys.NumPad0:
					ZoomAll();
					break;
				// Keys not used for navigation are passed on to the active tool. Navigation keys
				// never reach the tool.
				default:
					toolStack.OnKeyDown(sender, e, this);
					break;
			}
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The KeyEventArgs associated with the event.
		///	</param>
		public virtual void OnKeyUp(object sender, KeyEventArgs e)
		{
			ToolStack toolStack = ToolStack;

			toolStack.OnKeyUp(sender, e, this);
		}

        /// <summary>
        ///	  HWND Window notify messages
        /// </summary>
        ///	<param name="keyData">
        ///	  The keys that were pressed
        ///	</param>
        public virtual bool ProcessDialogKey(Keys keyData)
		{
			// Returning true marks an arrow key as handled, so that Windows Forms does not use it
			// for focus navigation. All other keys return false and are processed normally.
			switch(keyData)
			{
				case Keys.Left:
					PanLeft();
					return true;
				case Keys.Right :
					PanRight();
					return true;
				case Keys.Up :
					PanUp();
					return true;
				case Keys.Down :
					PanDown();
					return true;
				default :
					return false;
			}
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The DragEventArgs associated with the event.
		///	</param>
		public virtual void OnDragDrop(object sender, DragEventArgs e)
		{
			ToolStack toolStack = ToolStack;

			// The drop uses the file name and type cached by OnDragEnter, not e.Data. A drag that
			// entered with no usable file does nothing here.
			if ( string.IsNullOrEmpty(lastDragFileName) ||
				lastDragFileType == CyFileType.Unknown )	// no master file => do nothing
				return;

			StartInsertionTool(lastDragFileName, lastDragFileType, e.KeyState);
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The DragEventArgs associated with the event.
		///	</param>
		public virtual void OnDragEnter(object sender, DragEventArgs e)
		{
			// The effect is set before the cache is updated. An existing file of a supported type
			// shows Copy, and anything else shows None.
			string fileName = GetDragDropFileName(e.Data);

			if ( IsDropableFile(fileName) )
				e.Effect = DragDropEffects.Copy;
			else
				e.Effect = DragDropEffects.None;

			// With no file name, the cache is cleared so that a later drop does nothing.
			if ( string.IsNullOrEmpty(fileName) )
			{
				lastDragFileName = null;
				lastDragFileType = CyFileType.Unknown;
				return;
			}

			Type oldToolType;
            ToolStack toolStack = ToolStack;
            if (!toolStack.IsEmpty)
            {
                oldToolType = toolStack.Peek().GetType();

                // A placement tool from an earlier drag is aborted only when a different file
                // enters. The compare ignores case. Dragging the same file again keeps that tool.
                if (ToolPlaceObject.SpecializedToolTypes.ContainsValue(oldToolType))
                {
                    if (String.Compare(fileName, lastDragFileName, true) != 0)
                        toolStack.Pop(Tool.Result.Abort);
                }
            }
			lastDragFileName = fileName;
			// The type is cached even when the file is not droppable. OnDragDrop refuses only a
			// null or empty name or an Unknown type.
			lastDragFileType = IOManager.GetTypeOfFile(fileName);
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The EventArgs associated with the event.
		///	</param>
		public virtual void OnDragLeave(object sender, EventArgs e)
		{
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The DragEventArgs associated with the event.
		///	</param>
		public virtual void OnDragOver(object sender, DragEventArgs e)
		{
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The GiveFeedbackEventArgs associated with the event.
		///	</param>
		public virtual void OnDragGiveFeedback(object sender, GiveFeedbackEventArgs e)
		{
		}
		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The QueryContinueDragEventArgs associated with the event.
		///	</param>
		public virtual void OnQueryContinueDrag(object sender, QueryContinueDragEventArgs e)
		{
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The EventArgs associated with the event.
		///	</param>
		public virtual void OnFormTimer(object sender, EventArgs e)
		{
		}

		/// <summary>
		///	  HWND Window notify messages
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="e">
		///	  The PrintPageEventArgs associated with the event.
		///	</param>
		public virtual void OnPrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
		{
			// Printing is cancelled right away, so this base view produces no pages.
			e.Cancel = true;
		}

		/// <summary>
		///   Rotate View Left
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void RotateViewLeft(object sender, int elapsedTime)
		{
		}

		/// <summary>
		///   Rotate View Right
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void RotateViewRight(object sender, int elapsedTime)
		{
		}

		/// <summary>
		///   Rotate View Up
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void RotateViewUp(object sender, int elapsedTime)
		{
		}

		/// <summary>
		///   Rotate View Down
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void RotateViewDown(object sender, int elapsedTime)
		{
		}

		/// <summary>
		///   Move View Left
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void MoveViewLeft(object sender, int elapsedTime)
		{
		}

		/// <summary>
		///   Move View Right
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void MoveViewRight(object sender, int elapsedTime)
		{
		}

		/// <summary>
		///   Move View Up
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void MoveViewUp(object sender, int elapsedTime)
		{
		}

		/// <summary>
		///   Move View Down
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void MoveViewDown(object sender, int elapsedTime)
		{
		}

		/// <summary>
		///   Move View Forward
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void MoveViewForward(object sender, int elapsedTime)
		{
		}

		/// <summary>
		///   Move View Backwards
		/// </summary>
		///	<param name="sender">
		///	  The object that sent the event.
		///	</param>
		///	<param name="elapsedTime">
		///	  The elapsed time of the View
		///	</param>
		public virtual void MoveViewBack(object sender, int elapsedTime)
		{
		}
		#endregion                       // Mouse and Keyboard functions

		#region Protected Utility functions
        /// <summary>
        /// Initializes a context menu for a right mouse button click.
        /// </summary>
        /// <param name="contextMenu">Context menu to be initialized.</param>
        protected void CompleteContextMenu(ContextMenu contextMenu)
        {
            // The document is raised twice. The init event comes before the selection entries, and
            // the createItem event comes after them, so that its tasks end up at the bottom of the
            // menu.
            CompleteContextMenuEventArgs evtArgs = new CompleteContextMenuEventArgs(
                CompleteContextMenuEventArgs.ContextMenuType.init);
            view.Document.OnShowContextMenu(evtArgs);

            // Object entries appear only with a selection. One object gets the full set, and
            // several objects get only the default task.
            if (view.Document.SelectedObjects.Count > 0)
            {
                contextMenu.MenuItems.Add(A.UA.L(12299));

                if (view.Document.SelectedObjects.Count == 1)
                {
                    BaseObject bo = view.Document.SelectedObjects[0] as BaseObject;
                    // If the single selected object is not a BaseObject, the method returns here.
                    // The createItem event below is then never raised.
                    if (bo == null)
                        return;

                    contextMenu.MenuItems.Add(ResourceHelper.GetString(A.UA.L(13472)), new System.EventHandler(OnCmdEditProperties));
                    // Copy is offered only when the object allows copy modification. Edit text is
                    // offered only when it supplies item text.
                    if (bo.IsMutableBy(Modifications.Copy))
                        contextMenu.MenuItems.Add(ResourceHelper.GetString(A.UA.L(13519)), new System.EventHandler(OnCmdCopy));
                    if (bo is IItemTextProvider)
                        contextMenu.MenuItems.Add(ResourceHelper.GetString(A.UA.L(13552)), new System.EventHandler(OnCmdEditText));

                    contextMenu.MenuItems.Add(A.UA.L(12299));
                    #region Custom Tasks
                    ICustomTaskProvider customTaskProvider = bo as ICustomTaskProvider;
                    if (customTaskProvider != null)
                    {
                        CustomTaskList taskList = new CustomTaskList();
                        if (customTaskProvider.AddCustomTasks(taskList))
                        {
                            foreach (CustomTask task in taskList)
                                contextMenu.MenuItems.Add(
                                    new System.Windows.Forms.MenuItem(task.Text, task.OnClick, task.Shortcut));
                        }
                    }
                    // An object may replace the default task entry with its own text and handler.
                    // Otherwise the generic default task is used.
                    IDefaultTaskCustomizer defaultTaskCustomizer = bo as IDefaultTaskCustomizer;
                    MenuItem item;
                    if (defaultTaskCustomizer != null)
                        item = new MenuItem(defaultTaskCustomizer.DefaultTaskMenuEntryText, 
                            new System.EventHandler(defaultTaskCustomizer.OnDefaultTask), Shortcut.None);
                    else
                        item = new MenuItem(ResourceHelper.GetString(A.UA.L(13591)), 
                            new System.EventHandler(OnCmdDefaultTask), Shortcut.None);
                    contextMenu.MenuItems.Add( item );
                    #endregion
                }
                else
                {
                    MenuItem item = new MenuItem(ResourceHelper.GetString(A.UA.L(13591)), 
                        new System.EventHandler(OnCmdDefaultTask), Shortcut.None);
                    contextMenu.MenuItems.Add( item );
                }
            }

            evtArgs = new CompleteContextMenuEventArgs(
                    CompleteContextMenuEventArgs.ContextMenuType.createItem);
            view.Document.OnShowContextMenu(evtArgs);
            // Tasks added by createItem handlers are placed behind the item from text 12299, and
            // only if there is at least one task.
            if (evtArgs.CustomTaskList.Count > 0)
            {
                contextMenu.MenuItems.Add(A.UA.L(12299));
                foreach (CustomTask task in evtArgs.CustomTaskList)
                    contextMenu.MenuItems.Add(new System.Windows.Forms.MenuItem(
                        task.Text, task.OnClick, task.Shortcut));
            }

        }

		protected virtual void OnCmdViewVisibilities(object sender, EventArgs e)
		{
			// The dialog result is not used. Closing the dialog has no further effect here.
			ViewVisibilitySettings dlg = new ViewVisibilitySettings(this.ViewMan);
			DialogResult result = dlg.ShowDialog(CyCore.Application.MDIWindow);
		}
		protected virtual void OnCmdViewProperties(object sender, EventArgs e)
		{
			ShowVisibilityDialog();
		}
        protected virtual void OnCmdViewDeleteObjects(object sender, EventArgs e)
        {
        }
		/// <summary>
		///		Show Visibility Dialog
		/// </summary>
		public void ShowVisibilityDialog()
		{
			#region show dialog
			ViewVisibilitySettings dlg = new ViewVisibilitySettings(this.ViewMan);
			// With a BView, its own dialog is shown with the visibility categories and foils added
			// as extra pages. The plain visibility dialog is used only when there is no BView.
			if ((viewFoil != null))
			{
				try
				{
					viewFoil.Properties.Add(dlg.VisibleCategories);
					viewFoil.Properties.Add(dlg.VisibleFoils);
					if (viewFoil.ShowDialog(CyCore.Application.MDIWindow) == DialogResult.OK)
					{
						// The update is started and then finished with the freeze state it
						// returned, so the two calls must stay paired and in this order.
						bool updateFreezed = dlg.InitializeUpdate();
						dlg.FinalizeUpdate(updateFreezed);
					}
                    // This path returns without showing dlg itself. Any exception is swallowed,
                    // but the finally block still runs.
                    return;
				}
				catch { return; }
				finally
				{
					// The extra pages are removed on every exit, so that the BView does not keep
					// them for its next use.
					viewFoil.Properties.Remove(dlg.VisibleCategories);
					viewFoil.Properties.Remove(dlg.VisibleFoils);
				}
			}

			DialogResult intRetVal = dlg.ShowDialog(CyCore.Application.MDIWindow);
			#endregion
		}
        #region Command StandIns
        private void OnCmdEditProperties(object sender, EventArgs e)
        {
            // These command handlers work on the active foil's document, not on view.Document.
            // Each one does nothing when that document has no selection.
            Document doc = this.activeFoil.Document;
            if (doc == null) return;

            if (doc.SelectedObjects.Count < 1) return;
            IBaseObject o = doc.SelectedObjects[0];
            if (o == null) return;

            // Only the first selected object is edited, even when several are selected.
            AssignProperties.AssignObjectProperties(o);
        }
        private void OnCmdDelete(object sender, EventArgs e)
        {
            Document doc = this.activeFoil.Document;
            if (doc == null) return;

            if (doc.SelectedObjects.Count < 1) return;
            doc.DeleteSelectedObjects();
        }
        private void OnCmdCopy(object sender, EventArgs e)
        {
            Document doc = this.activeFoil.Document;
            if (doc == null) return;

            if (doc.SelectedObjects.Count < 1) return;
            if (doc.SelectedObjects[0] == null) return;
            // The copy tool is pushed without the flag that the mouse and drop handlers pass as
            // true.
            doc.ToolStack.Push(new ToolMultiCopy(doc, this.activeFoil), false);
        }
        private void OnCmdEditText(object sender, EventArgs e)
        {
            Document doc = this.activeFoil.Document;
            if (doc == null) return;

            if (doc.SelectedObjects.Count < 1) return;
            IItemTextProvider itp = doc.SelectedObjects[0] as IItemTextProvider;
            if (itp == null) return;

			EditTextDialog dlg = new EditTextDialog(itp.ItemText);
			dlg.Title = ResourceHelper.GetString(A.UA.L(13628));
            if (dlg.ShowDialog(CyCore.Application.MDIWindow) == DialogResult.OK)
            {
                // A change event is raised after the new text is assigned, so that listeners see
                // the updated text. This happens only for BaseObject instances, and only when the
                // dialog returns OK.
                itp.ItemText = dlg.CurrentValue;
                BaseObject bo = itp as BaseObject;
                if (bo != null)
                    bo.RaiseBaseObjectModified(new BaseObjectEventArgs(bo, BaseObjectEventDescription.ObjectChanged, null));
            }
        }

        private void OnCmdDefaultTask(object sender, EventArgs e)
        {
            // The handler passes this view map to the document's properties dialog.
            this.activeFoil.Document.PropertiesDialog(this);
        }
        #endregion
		#endregion                       // Utility functions
		#region Protected Drag and Drop functions
        protected static string GetDragDropFileName(IDataObject dataObject)
        {
            // A null data object yields null, which the drag handlers treat as not droppable.
            if (dataObject == null) return null;

            string fileName = null;

            // Plain text takes precedence over a file list. When the text format is present but
            // not a string, the result is null and the file list is not examined.
            object something = dataObject.GetData(DataFormats.StringFormat);
            if (something != null)
                fileName = something as string;
            else
            {
                // Only the first file of a multi-file drop is used. The rest are ignored.
                Array getArray = dataObject.GetData(DataFormats.FileDrop) as Array;
                if ((getArray != null) && (getArray.Length > 0))
                    fileName = getArray.GetValue(0).ToString();
            }

            return fileName;
        }
		#endregion				// Drag and Drop functions

		#region Scale Properties
		/// <summary>
		///	  The current active Foil owning this ViewMap
		/// </summary>
		public virtual BFoil ActiveFoil
		{
			get {return activeFoil;}
			set 
            {
                DocumentManager docManager;
                docManager = Application.DocManager as DocumentManager;
                if (docManager != null)
                {
                    // The document manager is notified before the field changes, and only on a
                    // real change. That means going from no foil to a foil, or to a foil that is
                    // not Equals to the current one. Setting null while a foil is active also
                    // notifies.
                    if (activeFoil == null)
                        docManager.FireActiveFoilChanged(new FoilEventArgs (value));
                    else if (!activeFoil.Equals(value))
                        docManager.FireActiveFoilChanged(new FoilEventArgs (value));
                }
                // This assignment runs even without a document manager, so the property always
                // takes the value.
                activeFoil = value;
            }
		}
		#endregion					// Scale Properties

		#region Protected Properies
        /// <summary>
        /// ToolStack Object of view
        /// </summary>
        /// <summary>
        /// True while a tool of the document is running.
        /// </summary>
        public virtual bool IsTransient
        {
            get
            {
                ToolStack toolStack = this.View != null && this.View.Document != null ? this.View.Document.ToolStack : null;
                return toolStack != null && !toolStack.IsEmpty;
            }
        }

        public virtual ToolStack ToolStack
        {
            get
            {
                // If the document or its tool stack cannot be reached, the exception message is
                // shown to the user and null is returned.
                try
                {
                    return this.View.Document.ToolStack;
                }
                catch (Exception ex)
                {
                    DialogResult res = MessageBox.Show(ex.Message);
                    return null;
                }
            }
        }
        /// <summary>
        /// Property that returns the view form
        /// </summary>
        public virtual IView View
        {
            get { return view; }
        }
        /// <summary>
        /// Property that returns the form of the view
        /// </summary>
        public virtual Form ViewForm
        {
            get { return viewForm; }
        }
        /// <summary>
        /// Property that returns the ViewMap manager
        /// </summary>
        public virtual ViewMan ViewMan
        {
            get { return viewMan; }
        }
		/// <summary>
		///   Property of BView object
		/// </summary>
		public BView ViewFoil
		{
			get {return viewFoil;}
			set 
			{
				// The field is written only when the new value is a different instance. An equal
				// but separate BView still replaces the old one.
				if ( !object.ReferenceEquals(value, viewFoil) )
				{
					viewFoil = value;
				}
			}
		}

        /// <summary>
        /// Default implementation tells the toolstack that
        /// this ViewMapGeo accepts objects from any
        /// start ViewMapGeo.
        /// </summary>
        /// <param name="startViewMap">
        /// The view map where the operation started.
        /// </param>
        /// <param name="tool">
        /// The tool to be executed.
        /// </param>
        /// <returns>
        /// true if the view map is accepted, false otherwise.
        /// </returns>
        public virtual bool IsValid(IViewMapGeo startViewMap, Tool tool)
        {
            return true;
        }

        /// <summary>
        /// Virtual to implement multi-zoom behaviour
        /// </summary>
        public virtual void ZoomIn()
        {
            // The factor goes to ZoomFactor with an immediate update. Derived views may override
            // this to zoom several views.
            ZoomFactor(zoomFactor, true);
        }
        /// <summary>
        /// Virtual to implement multi-zoom behaviour
        /// </summary>
        public virtual void ZoomOut()
        {
            // The reciprocal exactly undoes ZoomIn.
            ZoomFactor(1.0 / zoomFactor, true);
        }
        /// <summary>
        /// Virtual To Implement Multi-Zoom Behaviour
        /// </summary>
        public virtual void ZoomAll()
        {
            ShowAll();
        }

        /// <summary>
        /// Dummy virtual implementation of function that returns the objects
        /// "inside" the given rect. Meaning to which the polyline representation is
        /// entirely inside the rect. Descendents may change this method
        /// </summary>
        /// <param name="selectionRect">
        /// Rectangle with respect to the World Coordinate System.
        /// </param>
        /// <param name="selectedObjects"> 
        ///		Store structure for selected objects
        ///</param>
        public virtual bool SelectByRect(BBox2 selectionRect, SelectionList selectedObjects)
        {
            // The base view selects nothing by rectangle and returns false.
            return false;
        }
        public virtual BaseObjectCollList ObjectsUnderCursor(System.Drawing.Point point, ObjectDetectionArgs args)
        {
            return null;
        }
        public virtual BaseObjectCollList ObjectsUnderCursor(Vector3 point, ObjectDetectionArgs args)
        {
            return null;
        }
        public virtual IBaseObject ObjectUnderCursor(Point point, ObjectDetectionArgs args)
        {
            return null;
        }
        public virtual IBaseObject ObjectUnderCursor(Vector3 point, ObjectDetectionArgs args)
        {
            return null;
        }
        /// <summary>
        /// Returns all BaseObjects intersected by the given line
        /// </summary>
        /// <param name="line">
        /// Line to test intersection for
        /// </param>
        /// <param name="filterType">
        /// Type of the objects to search for
        /// </param>
        /// <returns>
        /// Collection of BaseObjects. The default implementation returns null.
        /// </returns>
		public virtual BaseObjectCollList ObjectsIntersectedByLine(Line3 line, Type filterType)
        {
            return null;
        }

		/// <summary>
		///	  Check Dragdrop file name
		/// </summary>
		///	<param name="fileName">
		///	  Drop file name
		///	</param>
		///	<returns>
		///	   true for drop able, false for none
		///	</returns>
		public virtual bool IsDropableFile(string fileName)
		{
			// The existence check runs first, so a path to a missing file is refused whatever its
			// extension.
			if ( string.IsNullOrEmpty(fileName) || ! File.Exists(fileName) )
				return false;

			// The four fixed registries are tested before the registered categories, so these
			// standard types are accepted without walking the category list.
			if ( IOManager.IORegistry[CyFileType.Object].IsSupportedFileType(fileName)
				|| IOManager.IORegistry[CyFileType.Texture].IsSupportedFileType(fileName)
				|| IOManager.IORegistry[CyFileType.Material].IsSupportedFileType(fileName)
				|| IOManager.IORegistry[CyFileType.Part].IsSupportedFileType(fileName) )
				return true;

			foreach (IFileTypeCategory cat in IOManager.IOCategories)
				if (cat.IORegister.IsSupportedFileType(fileName))
					return true;

			return false;
		}

		/// <summary>
		///	  Start the insertion tool
		/// </summary>
		///	<param name="fileName">
		///	  The dropped file name
		///	</param>
		/// <param name="fileType">
		///	  The type of the file
		///	</param>
		///	<param name="keyState">
		///	  The key state of the drop operation
		///	</param>
		public virtual void StartInsertionTool(string fileName, CyFileType fileType, int keyState)
		{
			ToolStack toolStack = ToolStack;
			
			// Textures and materials never start a tool. They are applied directly to the
			// construction element under the cursor, if there is one. Dropping onto empty space or
			// onto other objects does nothing.
			if ( fileType == CyFileType.Texture || fileType == CyFileType.Material )
			{
				// check the object under cursor: material is applicable only to construction elements
				// for textures we do not care
				Point dc = viewForm.PointToClient(Cursor.Position);

				ObjectDetectionArgs odArgs = new ObjectDetectionArgs();
				odArgs.IncludeTypes.Add(typeof(BConstructionalElement));

				// The hit test fills odArgs.HitPosition, and the replacement calls below use that
				// value. That is why the same args instance is passed on.
				BaseObject target = ObjectUnderCursor(dc, odArgs) as BaseObject;

				if ( target != null )
				{
					Brivelin.CyMath.Transform3D texTrans = null;
					IMaterial mat = this.MaterialUnderCursor(dc, ref texTrans);
					// Without a material at the hit point there is nothing to replace, so the drop
					// is ignored.
					if (mat == null)
						return;

					if ( fileType == CyFileType.Material )
					{
						IMaterial newMaterial = SceneManager.LoadMaterial(fileName);
						if ( newMaterial != null )
						{
							target.Document.ReplaceMaterialOnBaseObject(target, mat, newMaterial,
								odArgs.HitPosition, null, null, true);
							// The loaded material is disposed right after the replacement.
							SceneManager.DisposeMaterial(newMaterial);
						}
					}
					else if ( fileType == CyFileType.Texture )
					{
						ITexture newTexture = SceneManager.LoadTexture(fileName);
						if ( newTexture != null )
							// key state 8: CTRL key pressed during the drop
							target.Document.ReplaceTextureOnBaseObject(target, mat, newTexture,
								odArgs.HitPosition, ((keyState & 8) != 8), null, null, true);
					}
				}
			}

			else
			{
				bool ignoreLastCmd = false;
				try
				{
					// default tool that is able to place the object
					Type toolType = typeof(ToolPlaceObject);

					ISceneNode newNode = null;
					#region node type determination
					// mesh files are loaded as node, their info chunk determines the tool type
					if ( fileType == CyFileType.Object )
					{
						// A mesh file is loaded as a scene node so that its info chunk can choose
						// a specialised placement tool. Failing to load it throws, and the
						// exception is logged below.
						newNode = SceneManager.LoadSceneNode(fileName);
						if ( newNode == null )
							throw new BaseInvalidOperationException ( 
								String.Format(A.UA.L(13369),fileName));

						// use NonVisualChunks because the file has been loaded as node
						foreach ( FileChunk chunk in newNode.NonVisualChunks )
						{
							if ( chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_INFO )
							{
								CygFileInfo info = CygFile.DecodeInfoChunk(chunk);
								if ( info != null )
								{
									#region Determine object type
									// categories are looked up by their id
									IFileTypeCategory category = FileTypeCategory.Unspecified;
									// Category ids are looked up by value. An object type not
									// listed here leaves the category as Unspecified.
									switch ( info.ObjectType )
									{
										case CygObjectType.Part:
											category = IOManager.IOCategories[(FileTypeCategoryType)101];
											break;
										case CygObjectType.Material:
											category = IOManager.IOCategories[(FileTypeCategoryType)104];
											break;            
										case CygObjectType.Mesh:
											category = IOManager.IOCategories[(FileTypeCategoryType)103];
											break;
									}
									toolType = ToolPlaceObject.SpecializedToolTypes[category];
									#endregion
								}
							}
						}
					}
					else if ( fileType == CyFileType.Any )
					{
						// For the All type, the first category of type All that has a specialised
						// tool wins. If none has one, the generic ToolPlaceObject stays in use.
						foreach (IFileTypeCategory cat in IOManager.IOCategories)
							if ( cat.FileType == CyFileType.Any )
							{
								if (ToolPlaceObject.SpecializedToolTypes.ContainsKey(cat))
								{
									toolType = ToolPlaceObject.SpecializedToolTypes[cat];
									break;
								}
							}
					}
					#endregion

					// A placement tool left from an earlier drag is aborted, so that only one
					// placement tool is ever stacked from drops.
					if ( !toolStack.IsEmpty )
					{
						Type oldToolType = toolStack.Peek().GetType();
						if ( ToolPlaceObject.SpecializedToolTypes.ContainsValue(oldToolType) )
							toolStack.Pop(Tool.Result.Abort);
					}

					// Holding Ctrl forces the generic tool, which wraps the loaded node in a mesh
					// object, even when a specialised tool type was found.
					if ( toolType == typeof(ToolPlaceObject) 
                        || (Control.ModifierKeys & Keys.Control) != 0 ) // create a generic tool and bmeshobject
					{
						BMeshObject newMesh = new BMeshObject(View.Document, newNode, fileName);
						ignoreLastCmd = (newMesh == null);
                        Tool toolPlaceObject = new ToolPlaceObject(newMesh, view.Document, view.ActiveFoil,
                            ResourceHelper.GetString(A.UA.L(13408)),
                            Tool.ExclusiveMode.Exclusive);
						this.ToolStack.Push(toolPlaceObject, true);
					}
					else // create specialised tool type and specialised object
					{
						// The specialised tool is built from its (document, foil) constructor. A
						// tool type without such a constructor throws, and the error is logged.
						Tool newTool = Activator.CreateInstance(toolType, new object[] {view.Document, view.ActiveFoil}) as Tool;
						IFileBasedTool fileBasedTool = newTool as IFileBasedTool;
						// ignoreLastCmd is set only when no tool was created. In that case the
						// view update and focus change at the end are skipped.
						ignoreLastCmd = ((newTool == null) && (fileBasedTool == null));
						if (fileBasedTool != null)
							fileBasedTool.Initialize(fileName);
						if (newTool != null)
							this.ToolStack.Push(newTool, true);
					}
                    // The node is disposed once the tool has been created. It is not reached when
                    // an earlier step throws.
                    if ( newNode != null )
						SceneManager.DisposeSceneNode(newNode);
				}
                catch (Exception ex)
				{
                    // Errors are logged rather than shown. The views are still updated and focused
                    // afterwards.
                    Logging.Log(this, A.UA.L(13451),
						ex.Message, LoggingType.Error);
				}
				if (ignoreLastCmd)
                    return;
			}

			// update all views since a new object might not be there yet
			viewMan.UpdateAllViews(ViewUpdateReason.InvalidateView, this);
			// Focus goes back to the view, so that keys reach the placement tool after the drop.
			bool intRetVal = viewForm.Focus();
		}
		#endregion						// Protected Properties

		#region Cursor Properties
		public virtual bool IsCursorCleared
		{
			get {return cursorCleared;}
			set {cursorCleared = value;}
		}

		public virtual Vector3 LastPointDrawn
		{
			get {return lastPointDrawn;}
			set {lastPointDrawn = value;}
		}

		public virtual SnapInfo CursorSnapInfo
		{
			get {return cursorSnapInfo;}
			set {cursorSnapInfo = value;}
		}

		/// <summary>
		///	  WorkingPlane accessor
		/// </summary>
		///	<returns>
		///	  The current working plane for this view map's active Foil
		///	</returns>
		/// <see cref="WorkingPlane">
		///	  Official plane class
		///	</see>
		public virtual WorkingPlane WorkingPlane
		{
			get 
			{
				return activeFoil.WorkingPlane;
			}
			set
			{
				// A null working plane is ignored, so the foil always keeps a plane.
				if (value != null)
				{
                    activeFoil.WorkingPlane = value;
				}
			}
		}

		/// <summary>
		///	  Help function to get first anchor point
		/// </summary>
		///	<param name="baseObject">
		///	  The base object that we are going to check it anchor point
		///	</param>
		///	<param name="point">
		///	  The 3D point of the base object
		///	</param>
		/// <returns>
		///		Found point's anchor point index
		/// </returns>		
		public virtual int GetAnchorPointIndex(BaseObject baseObject, Vector3 point)
		{
			// -1 means no anchor point was found. Derived views return a real index.
			return -1;
		}
        
		/// <summary>
		///	  Get measure intersection points
		/// </summary>
		///	<param name="baseObject">
		///	  The base object of the object to have a measure
		///	</param>
		///	<param name="ml">
		///	  The infinite line to be intersected with the BaseObject
		///	</param>
		///	<param name="iPoints">
		///	  Output Vector3List of the two intersection points
		///	  (based on the world coordinates) with the BaseObject
		///	</param>
		///	<returns>
		///	   true when found, false when not.
		///	</returns>
		///	<remarks>
		///	  The default implementation finds no intersection points
		///	</remarks>		
		public virtual bool GetMeasureIntersectionPoints(
			BaseObject baseObject, Line3 ml, Vector3List iPoints)
		{
			return false;
		}
		#endregion Cursor Properties

		#region Protected Helper Functions
        /// <summary>
        /// Provide a new Zoom Factor at the cursor pos
        /// </summary>
        /// <param name="p">
        /// PivotPoint
        /// </param>
        public virtual void ZoomInAtCursorPos(Vector3 p)
        {
            // With a factor of 1.4, zooming in twice gives 1.96. One zoom out (1 / 1.4) after a
            // zoom in returns to the starting scale.
            ZoomFactorAtCursorPos(p, zoomFactor);
        }
        /// <summary>
        /// Provide a new Zoom Factor at the cursor pos
        /// </summary>
        /// <param name="p">
        /// PivotPoint
        /// </param>
        public virtual void ZoomOutAtCursorPos(Vector3 p)
        {
            ZoomFactorAtCursorPos(p, 1.0 / zoomFactor);
        }

        public virtual void ZoomRect(BBox2 zoomBox)
        {
        }

        /// <summary>
        /// Provide a new Zoom Factor at the cursor pos
        /// </summary>
        /// <param name="factor">
        /// A zoom factor for x and y
        /// </param>
        /// <param name="p">
        /// PivotPoint
        /// </param>
        public virtual void ZoomFactorAtCursorPos(Vector3 p, double factor)
        {
        }
        /// <summary>
        /// Pans the View Left by a predetermined amount.
        /// </summary>
        public virtual void PanLeft()
        {
            // Steps are in pixels. Left and up use -10, and right and down use +10.
            PanStepX(-panStep, true);
        }
        /// <summary>
        /// Pans the View Right by a predetermined amount.
        /// </summary>
        public virtual void PanRight()
        {
            PanStepX(panStep, true);
        }
        /// <summary>
        /// Pans the View Down by a predetermined amount.
        /// </summary>
        public virtual void PanDown()
        {
            PanStepY(panStep, true);
        }
        /// <summary>
        /// Pans the View Up by a predetermined amount.
        /// </summary>
        public virtual void PanUp()
        {
            PanStepY(-panStep, true);
        }
        /// <summary>
        /// Pans the view up and left in pixel operation
        /// </summary>
        /// <param name="PanStepX">
        /// The incrementation in X value
        /// </param>
        /// <param name="PanStepY">
        /// The incrementation in Y Value
        /// </param>
        public virtual void PanStepXY(int PanStepX, int PanStepY)
        {
        }
        #endregion
		#region ToolTipInfo
        /// <summary>
        /// For the ToolTipController to fetch the tool tip for a special point in
        /// the DC.
        /// </summary>
        /// <param name="point">
        /// Point in DC to fetch the tool tip
        /// </param>
        /// <returns>
        /// The ToolTipInfo. Null if no info available
        /// </returns>
        public virtual ObjectToolTipInfo GetToolTipInfoAtPoint(System.Drawing.Point point)
        {
            // No tool tips are shown while any tool is active.
            if (!ToolStack.IsEmpty)
                return null;

            ObjectDetectionArgs args = new ObjectDetectionArgs();
            // The nearest object is used, so a tip can appear even without an exact hit.
            args.FindNearest = true;

            BaseObject bo = ObjectUnderCursor(point, args) as BaseObject;
            if (bo == null)
                return null;

            // A tip the object builds for this point and view takes precedence over its generic
            // tip.
            ObjectToolTipInfo toolTip = bo.GetToolTipInfoCustomize(point, this);
            if (toolTip == null)
                toolTip = bo.GetToolTipInfo();

            // The object is stored in Tag so that the tool tip controller can tell which object
            // the tip belongs to.
            if (toolTip != null)
                toolTip.Tag = bo;

            return toolTip;
        }
		#endregion
    }
}
