using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Printing;
using Brivelin.CyMath;
using Brivelin.CyCore.Serialization;

namespace Brivelin.CyCore
{
   /// <summary>
   /// Interface for basic Map of a view.
   /// </summary>
   public interface IViewMap
   {
      /// <summary>
      /// Takes the world bounds; call it before converting coordinates.
      /// </summary>
      void              InitViewMap( Vector3 wcMin, Vector3 wcMax );    // initializes some map data in 3D and 2D
      /// <summary>
      /// Converts a device pixel to world coordinates; the reverse of WCtoDC.
      /// </summary>
      Vector3           DCtoWC(Point pixPoint);

      /// <summary>
      /// Converts a world point to a device pixel; values are rounded to whole pixels.
      /// </summary>
      Point             WCtoDC(Vector3 worldPoint);

      /// <summary>
      /// True while the view is in the middle of a tool's work (the main program asks it of its views).
      /// </summary>
      bool              IsTransient { get; }


      /// <summary>
      /// The overload without Graphics has to obtain its own drawing surface.
      /// </summary>
      void              UpdateView(ViewUpdateReason reason, IViewMap viewMap);
      /// <summary>
      /// Draws on the Graphics passed in, such as the one from a paint event.
      /// </summary>
      void              UpdateView(ViewUpdateReason reason, IViewMap viewMap, Graphics graphics);
      /// <summary>
      /// Renders the view into an image of the given pixel size.
      /// </summary>
      Image             GetImage(int width, int height);
      /// <summary>
      /// Sends the view to the printer.
      /// </summary>
      void              Print();

      
   #region      --------------- Event handler ---------------

      /// <summary>
      /// Form event handlers; the view form forwards its events to these.
      /// </summary>
      void OnPaint(object sender, PaintEventArgs e);
      void OnSizeChanged(object sender, EventArgs e);
      void OnClosing(object sender, CancelEventArgs e);
      void OnClosed(object sender, EventArgs e);
      void OnVisibleChanged(object sender, EventArgs e);
      void OnActivated(object sender, EventArgs e);
      void OnDeactivated(object sender, EventArgs e);
      void OnMouseEnter(object sender, EventArgs e);
      void OnMouseLeave(object sender, EventArgs e);
      void OnMouseMove(object sender, MouseEventArgs e);
      void OnMouseDown(object sender, MouseEventArgs e);
      /// <summary>
      /// Takes the context menu to show, since a right mouse button can open it.
      /// </summary>
      void OnMouseUp(object sender, MouseEventArgs e, ContextMenu contextMenu);
      void OnMouseWheel(object sender, MouseEventArgs e);
      void OnDoubleClick(object sender, EventArgs e);
      void OnKeyDown(object sender, KeyEventArgs e);
      void OnKeyUp(object sender, KeyEventArgs e);
      /// <summary>
      /// Returns true when the key was handled, so the form does not process it further.
      /// </summary>
      bool ProcessDialogKey(Keys keyData);
      void OnDragDrop(object sender, DragEventArgs e);
      void OnDragEnter(object sender, DragEventArgs e);
      void OnDragLeave(object sender, EventArgs e);
      void OnDragOver(object sender, DragEventArgs e);
      void OnDragGiveFeedback(object sender, GiveFeedbackEventArgs e);
      void OnQueryContinueDrag(object sender, QueryContinueDragEventArgs e);

      /// <summary>
      /// The main view-update method that runs the UpdateTimer thread. This
      /// should call UpdateView with the appropriate reason for the update.
      /// Note that when disabling cursor tracking, it still redraws the 2D
      /// cursor upon request as long as it is enabled.
      /// </summary>

      void OnFormTimer(object sender, EventArgs e);

      /// <summary>
      /// Print page callback used by Print.
      /// </summary>
      void OnPrintPage(object sender, PrintPageEventArgs e);

      /// <summary>
      /// Navigation steps; elapsedTime sets how far to rotate or move in each step.
      /// </summary>
      void RotateViewLeft(object sender, int elapsedTime);
      void RotateViewRight(object sender, int elapsedTime);
      void RotateViewUp(object sender, int elapsedTime);
      void RotateViewDown(object sender, int elapsedTime);
      void MoveViewLeft(object sender, int elapsedTime);
      void MoveViewRight(object sender, int elapsedTime);
      void MoveViewUp(object sender, int elapsedTime);
      void MoveViewDown(object sender, int elapsedTime);
      void MoveViewForward(object sender, int elapsedTime);
      void MoveViewBack(object sender, int elapsedTime);

   #endregion       --------------- Event handler ---------------
   #region      --------------- properties   ---------------

      /// <summary>
      /// Stack of tools active in this view.
      /// </summary>
      ToolStack ToolStack {get;}
      IView View {get;}
      /// <summary>
      /// Form that hosts the view; the 2D cursors check this for null before using it.
      /// </summary>
      Form ViewForm { get;}
      ViewMan ViewMan { get; }
      /// <summary>
      /// Settable, so the view can be given a different view foil.
      /// </summary>
      BView ViewFoil { get; set; }
      /// <summary>
      /// Foil that receives newly created objects in this view.
      /// </summary>
      BFoil ActiveFoil { get; set; }
      
   #endregion   --------------- properties   ---------------

  }

}
