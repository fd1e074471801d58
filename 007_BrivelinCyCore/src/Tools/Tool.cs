using System;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Tools.MultiSelection;
using Brivelin.CyCore.Tools.PointConstruction;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Windows.Forms;
using Brivelin.MeltaBex.Public;
using Cursor = Brivelin.CyCore.Cursors.Cursor;

namespace Brivelin.CyCore.Tools
{
   public abstract class Tool
   {
      protected Document document;
      protected BFoil foil;
      protected string undoText;
      protected Cursor cursor;
      protected ExclusiveMode exclusivityMode;
      protected IViewMap startViewMap;
      protected IViewMap currentViewMap;
      protected Vector3List toggleOffsets = new Vector3List();
      protected int toggleIndex;
      protected Vector3 externalOffset;
      protected bool restrictToWorkingPlane = true;
      protected Point currentPixPoint;
      protected Vector3 lastCurrentPoint;
      protected Vector3 currentPoint;
      protected Vector3 currentTransferPoint;
      protected Vector3 lastTransferPoint;
      protected SnapInfo snapInfo;
      protected SnapInfo lastSnapInfo;
      protected ContextMenu menu;
      protected ToolOptionsControl optionsControl;
      protected object resultingObject;
      protected bool restrictToStartViewMap;
      public bool buttonRestrictActionPoint = true;
      protected ToolFlags flags;
      readonly GuidCollList tempHowButtonGuids;
      System.Windows.Forms.Cursor cursorDefault;
      readonly ToolConstraintStack toolConstraintStack;

      public enum ExclusiveMode
      {
         Exclusive,
         Nestable,
         // 006's rectangle tool
         Autoselect,
         // names of another version 010 uses
         ExclusiveToTopPaneStack = Exclusive,
         StayOn = Nestable,
         NoExclusion = Nestable,
         TOOL_MODELESS_ANY = Nestable,
         None = Nestable,
         // names of another version 024 uses
         Always = Exclusive,
         Whole = Exclusive,
         Standard = Exclusive,
         singleActive = Exclusive,
         DisableUI = Exclusive,
         Off = Nestable,
         nonExclusive = Nestable,
         IfPossible = Autoselect,
         // names of another version 024 uses
         AllowAll = Nestable,
         Mutually = Exclusive
      }

      public enum Result
      {
         GoOn,
         Done,
         Point,
         Object,
         Abort,
         Exit,
			// names of another version
			Continue = GoOn,
			Success = Done,
			Exception = Abort,
			// names of another version 010 uses
			OnlyDxPrio = GoOn,
			Running = GoOn,
			CONTINUE = GoOn,
			AtLeastOneStep = GoOn,
			Cancel = Abort,
			Canceled = Abort,
			COMPLETED = Done,
			Finish = Done,
			Finished = Done,
			InputFinished = Done,
			OK = Done,
			CloseTool = Exit,
			PointOK = Point,
			EscapeAndRestart,
			AcceptAndRestart,
         // names of another version 024 uses
         Active = GoOn,
         Continued = GoOn,
         Normal = GoOn,
         normal = GoOn,
         EVENT_AS_HANDLED = GoOn,
         Complete = Done,
         Ok = Done,
         finished = Done,
         FiredAction = Done,
         CancelTool = Done,	// the point a one-point tool takes (ToolBoundaryLegend places its legend on it)
         Cancelled = Abort,
         Error = Abort,
         CleanedUp = Exit,
         EVENT_NOT_HANDLED,
         NoData,
         // names of another version 024 uses
         NotChangedFinished = Done,
         DisregardResult
      }

      [Flags]
      public enum ToolFlags
      {
         DoneByEnter = 1,
         NoPointConstruction = 2,
         ProcessingMouseWheel = 4,
         PermanentOptionsControl = 8,
         NoCursor = 16,
         RetainTransformationCS = 32,
         Universal2D = 64,
         // Named by the 2D graphics plug-in's line selection tools (009).
         UndoOnStop = 128,
         Target = 256,
         // Named by 006's beam tools (another version's flags): kept on the tool, read by none.
         duplicate = 512,
         flag_locked = 1024,
         pointTransfer = 2048,
         FilterActive = 4096
      }

      public Tool(Document doc, BFoil foil, string undoText, Cursor cursor, ExclusiveMode exclusiveMode)
      {
         document = doc;
         this.foil = foil;
         this.undoText = undoText;
         if (cursor == null)
         {
            // When no cursor is passed, a crosswire cursor is used, so cursor is never null after
            // construction.
            this.cursor = new CursorStandard(this, CursorStandard.CursorType.CrossWire);
         }
         else
         {
            this.cursor = cursor;
         }
         exclusivityMode = exclusiveMode;
         // The start view map is captured once, at creation. Validity checks and view updates
         // later refer back to it.
         startViewMap = Application.ActiveViewMap;
         currentViewMap = startViewMap;
         currentPixPoint = new Point(0, 0);
         currentPoint = new Vector3();
         lastCurrentPoint = new Vector3();
         currentTransferPoint = new Vector3();
         externalOffset = new Vector3();
         tempHowButtonGuids = new GuidCollList();
         toolConstraintStack = new ToolConstraintStack();
         menu = null;
         // This guarantees a single zero toggle offset and sets toggleIndex to 0.
         ResetToggleOffsets();
      }

   #region Properties

      /// <summary>
      /// Public read-only access to the document.
      /// </summary>
      public Document Document
      {
         get
         {
            return document;
         }
      }

      /// <summary>
      /// Public read-only access to the current foil.
      /// </summary>
      public BFoil Foil
      {
         get
         {
            return foil;
         }
      }

      public virtual Vector3 CurrentTransferPoint
      {
         get
         {
            return currentTransferPoint;
         }
         set
         {
            currentTransferPoint = value;
         }
      }

      public virtual Vector3 LastTransferPoint
      {
         get
         {
            return lastTransferPoint;
         }
         set
         {
            lastTransferPoint = value;
         }
      }

      /// <summary>
      /// Public read-only access to the current point in world coordinates.
      /// </summary>
      public virtual Vector3 CurrentPoint
      {
         get
         {
            return currentPoint;
         }
      }

      /// <summary>
      /// Public read-only access to the current point in pixel coordinates.
      /// </summary>
      public Point CurrentPixPoint
      {
         get
         {
            return currentPixPoint;
         }
      }

      public virtual Vector3 ToggleOffset
      {
         get
         {
            // toggleIndex stays inside the list because ToggleInputMode wraps it and
            // ResetToggleOffsets keeps at least one entry.
            return toggleOffsets[toggleIndex];
         }
      }

      /// <summary>
      /// Public access to the tool cursor.
      /// </summary>
      public Cursor Cursor
      {
         get
         {
            return cursor;
         }
         set
         {
            cursor = value;
         }
      }


      /// <summary>
      /// Public access to the exclusivity mode of the tool.
      /// </summary>
      public ExclusiveMode ExclusivityMode
      {
         get
         {
            return exclusivityMode;
         }
         set
         {
            exclusivityMode = value;
         }
      }

      /// <summary>
      /// Public access to the context menu.
      /// </summary>
      public ContextMenu Menu
      {
         get
         {
            return menu;
         }
         set
         {
            menu = value;
         }
      }

      /// <summary>
      /// Gets/sets the current snap info.
      /// </summary>
      public virtual SnapInfo SnapInfo
      {
         get
         {
            return snapInfo;
         }
         set
         {
            snapInfo = value;
         }
      }

      /// <summary>
      /// Gets/sets the last snap info.
      /// </summary>
      public virtual SnapInfo LastSnapInfo
      {
         get
         {
            return lastSnapInfo;
         }
         set
         {
            lastSnapInfo = value;
         }
      }

      /// <summary>
      /// Public read-only access to the relevant/resulting object collection.
      /// </summary>
      public virtual BasePropertiesCollList Properties
      {
         get
         {
            return null;
         }
      }

      /// <summary>
      /// Provides access to the attached tool constraint stack.
      /// </summary>
      public ToolConstraintStack ToolConstraintStack
      {
         get
         {
            return toolConstraintStack;
         }
      }

      /// <summary>
      /// Public access to the resulting object.
      /// </summary>
      public object ResultingObject
      {
         get
         {
            return resultingObject;
         }
         set
         {
            resultingObject = value;
         }
      }

      /// <summary>
      /// Provides public read-only access to the toggle offsets.
      /// </summary>
      public Vector3List ToggleOffsets
      {
         get
         {
            return toggleOffsets;
         }
      }

      /// <summary>
      /// Provides public read-only access to the toggle index.
      /// </summary>
      public int ToggleIndex
      {
         get
         {
            return toggleIndex;
         }
      }

      public bool IsInputModeToggled
      {
         get
         {
            return toggleIndex != 0;
         }
      }

      /// <summary>
      /// Provides public read-only access to the start view map.
      /// </summary>
      public IViewMap StartViewMap
      {
         get
         {
            return startViewMap;
         }
      }

      /// <summary>
      /// Provides public read-only access to the current view map.
      /// </summary>
      public IViewMap CurrentViewMap
      {
         get
         {
            return currentViewMap;
         }
      }

      /// <summary>
      /// Public access to the external offset.
      /// </summary>
      public Vector3 ExternalOffset
      {
         get
         {
            return externalOffset;
         }
         set
         {
            // The value is copied into the existing instance, so callers that hold the
            // ExternalOffset vector see the change. Null resets it to zero.
            if (value != null)
            {
               externalOffset.CopyValuesFrom(value);
            }
            else
            {
               externalOffset.SetValues(0, 0, 0);
            }
         }
      }

      /// <summary>
      /// Public access to remember the default/base form cursor.
      /// This is usefull for cursor changes caused by commands.
      /// </summary>
      public System.Windows.Forms.Cursor FormCursor
      {
         get
         {
            return cursorDefault;
         }
         set
         {
            // The view form cursor is set only when the value changes, and null means the default
            // arrow.
            if (cursorDefault != value)
            {
               cursorDefault = value;
               if (currentViewMap != null && currentViewMap.ViewForm != null)
               {
                  currentViewMap.ViewForm.Cursor = (cursorDefault != null)? cursorDefault : System.Windows.Forms.Cursors.Default;
               }
            }
         }
      }

      internal Vector3 LastCurrentPoint
      {
         get
         {
            return lastCurrentPoint;
         }
      }

      internal bool IsDoneByEnter
      {
         get
         {
            return ((flags & ToolFlags.DoneByEnter) == ToolFlags.DoneByEnter);
         }
      }

      internal virtual bool IsProcessingMouseWheel
      {
         get
         {
            return (flags & ToolFlags.ProcessingMouseWheel) == ToolFlags.ProcessingMouseWheel;
         }
      }

      internal ToolOptionsControl OptionsControl
      {
         get
         {
            return optionsControl;
         }
         set
         {
            optionsControl = value;
         }
      }

      protected bool ShouldCloseToolOptionsWindow
      {
         get
         {
            // do not close as usual if should be a permanent control - leave this handling to the subclass
            
            if ((flags & ToolFlags.PermanentOptionsControl) == ToolFlags.PermanentOptionsControl)
               return false;

            return this.optionsControl != null;
         }
      }
      #endregion Properties

   #region notifiers
      /// <summary>
      /// Handles keydown messages.
      /// </summary>
      /// <param name="sender">The sender that has passed the key message to the application.</param>
      /// <param name="e">The key event arguments.</param>
      /// <param name="viewMap"></param>
      /// <returns>Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Result.Done if the command shall be completed,
      /// Result.Abort if the command shall be aborted.</returns>
      public virtual Result OnKeyDown(object sender, KeyEventArgs e, IViewMapGeo viewMap)
      {
         try
         {
            Result result = Result.GoOn;
            switch (e.KeyCode)
            {
               case Keys.Escape:
                  // Escape and Return clear the cursor before they return Abort or Done, so no XOR
                  // cursor is left behind in the view.
                  UpdateAllViews(ViewUpdateReason.ClearCursor);
                  result = Result.Abort;
                  break;
               case Keys.Return:
               {
                  UpdateAllViews(ViewUpdateReason.ClearCursor);
                  result = Result.Done;
               }
               break;
               case Keys.Space:
                  // Space only moves the focus. Any pending edit in the options control is
                  // committed when it loses focus.
                  if (Application.ShowingToolOptionsWindow && optionsControl != null)
                  {
                     // give focus to a child, to enforce commit of changes via lost focus
                     optionsControl.Focus();
                  }
               break;
               case Keys.W:
               {
                  if (Keys.Control == e.Modifiers)
                  {
                     ToggleInputMode();
                  }
               }
               break;
               // These single letters start point construction tools even without modifiers. Only
               // W needs Control.
               case Keys.A:
                  Menu_PCOffsetPointClick(this, System.EventArgs.Empty);
               break;
               case Keys.D:
                  Menu_PCPointInDistanceClick(this, System.EventArgs.Empty);
               break;
               case Keys.E:
                  Menu_PCPointInExtensionClick(this, System.EventArgs.Empty);
               break;
               case Keys.K:
                  Menu_PCCoordinatesClick(this, System.EventArgs.Empty);
               break;
               case Keys.L:
                  Menu_PCPerpendicularClick(this, System.EventArgs.Empty);
               break;
               case Keys.M:
                  Menu_PCMidPointClick(this, System.EventArgs.Empty);
               break;
               case Keys.S:
                  Menu_PCIntersectionPointClick(this, System.EventArgs.Empty);
               break;
               case Keys.J:
                  Menu_PCAngleAndLengthClick(this, System.EventArgs.Empty);
               break;
               case Keys.R:
               {
                  // workaround as alt key combo is already used by framework - relative from local ucs ( in ucs mode )
                  Menu_PCCoordinatesRelClick(this, System.EventArgs.Empty);
               }
               break;
               default:
                  break;
            }
            return result;
         }
         catch (System.Exception exception)
         {
            // Any exception is logged and the key is treated as GoOn, so the tool stack keeps
            // running.
            Logging.Log(this, exception.StackTrace, LoggingType.ExceptionCaught);
         }
         return Result.GoOn;
      }

      /// <summary>
      /// Handles keyup messages.
      /// </summary>
      /// <param name="sender">The sender that has passed the key message to the application.</param>
      /// <param name="e">The key up event arguments.</param>
      /// <param name="viewMap"></param>
      /// <returns>Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Result.Done if the command shall be completed,
      /// Result.Abort if the command shall be aborted.</returns>
      public virtual Result OnKeyUp(object sender, KeyEventArgs e, IViewMapGeo viewMap)
      {
         return Result.GoOn;
      }

      /// <summary>
      /// Handles mouse enter messages.
      /// </summary>
      /// <param name="sender">The sender of the mouse enter event.</param>
      /// <param name="e">The mouse event arguments.</param>
      /// <param name="viewMap"></param>
      /// <returns>Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Result.Done if the command shall be completed,
      /// Result.Abort if the command shall be aborted.</returns>
      public virtual Result OnMouseEnter(object sender, EventArgs e, IViewMapGeo viewMap)
      {
         UpdateAllViews(ViewUpdateReason.DrawCursor);
         return Result.GoOn;
      }

      /// <summary>
      /// Handles mouse leave messages.
      /// </summary>
      /// <param name="sender">The sender of the mouse leave event.</param>
      /// <param name="e">The mouse event arguments.</param>
      /// <param name="viewMap"></param>
      /// <returns>Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Result.Done if the command shall be completed,
      /// Result.Abort if the command shall be aborted.</returns>
      public virtual Result OnMouseLeave(object sender, EventArgs e, IViewMapGeo viewMap)
      {
         UpdateAllViews(ViewUpdateReason.ClearCursor);
         return Result.GoOn;
      }

      /// <summary>
      /// Handles mouse move messages.
      /// </summary>
      /// <param name="sender">The sender of the mouse move event.</param>
      /// <param name="e">The mouse event arguments.</param>
      /// <param name="viewMap"></param>
      /// <returns>Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Result.Done if the command shall be completed,
      /// Result.Abort if the command shall be aborted.</returns>
      public virtual Result OnMouseMove(object sender, MouseEventArgs e, IViewMapGeo viewMap)
      {
         try
         {
            // update the internal coordinates
            UpdateCurrentFields(viewMap, e.X, e.Y);
            UpdateSnapInfo();
            if (toolConstraintStack != null)
            {
               // Constraints are applied after snapping, so a constraint can override a snapped
               // position.
               toolConstraintStack.ConstrainPoint(this, ref currentPoint);
            }
            Application.SetCurrentCoordinates(currentPoint);
            SetStatusbarText();
            // The cursor is redrawn only when the constrained point changed, which avoids flicker
            // when the mouse moves inside a snap radius.
            if (currentPoint != lastCurrentPoint)
            {
               UpdateAllViews(ViewUpdateReason.ReplaceCursor);
            }
            return Result.GoOn;
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
         return Result.GoOn;
      }

      public virtual Result MouseDownResult()
      {
         return Result.Done;
      }

      /// <summary>
      /// Handles mouse down messages.
      /// </summary>
      /// <param name="sender">The sender of the mouse down event.</param>
      /// <param name="e">The mouse event arguments.</param>
      /// <param name="viewMap"></param>
      /// <returns>Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Result.Done if the command shall be completed,
      /// Result.Abort if the command shall be aborted.</returns>
      public virtual Result OnMouseDown(object sender, MouseEventArgs e, IViewMapGeo viewMap)
      {
         try
         {
            // Clicks in a view that does not match the start view map are ignored and the tool
            // goes on.
            if (!IsContextValid(viewMap))
            {
               return Result.GoOn;
            }

            // update the internal coordinates
            UpdateCurrentFields(viewMap, e.X, e.Y);
            UpdateSnapInfo();
            // The external offset is added here only after snapping. TransferPoint later subtracts
            // it again, so lastTransferPoint holds the unshifted position.
            currentPoint += externalOffset;

            // A right button press still updates the point and snap info, but it transfers
            // nothing. The context menu is built on mouse up instead.
            if (e.Button == MouseButtons.Right)
            {
               return Result.GoOn;
            }
            // The transfer happens before the options window is shown, so a derived tool can
            // create optionsControl while it handles the point.
            Result result = TransferPoint(CurrentPoint);
            ShowToolOptionsWindow();
            return result;
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
         return Result.GoOn;
      }

      /// <summary>
      /// Handles mouse up messages.
      /// </summary>
      /// <param name="sender">The sender of the mouse down event.</param>
      /// <param name="e">The mouse event arguments.</param>
      /// <param name="viewMap"></param>
      /// <param name="contextMenu"></param>
      /// <returns>Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Result.Done if the command shall be completed,
      /// Result.Abort if the command shall be aborted.</returns>
      public virtual Result OnMouseUp(object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu)
      {
         try
         {
            if (e.Button == MouseButtons.Right)
            {
               if (contextMenu != null)
               {
                  menu = contextMenu;
                  UpdateContextMenu();
               }
            }

            return Result.GoOn;
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
         return Result.GoOn;
      }

      /// <summary>
      /// Handles mouse double click messages.
      /// </summary>
      /// <param name="sender">The sender of the mouse double click event.</param>
      /// <param name="e">The mouse event arguments.</param>
      /// <param name="viewMap"></param>
      /// <returns>Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Result.Done if the command shall be completed,
      /// Result.Abort if the command shall be aborted.</returns>
      public virtual Result OnDoubleClick(object sender, EventArgs e, IViewMapGeo viewMap)
      {
         return Result.GoOn;
      }

      /// <summary>
      /// Handles mouse wheel messages.
      /// </summary>
      /// <param name="sender">The sender of the double click event.</param>
      /// <param name="e">The mouse event arguments.</param>
      /// <param name="viewMap"></param>
      /// <returns>Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Result.Done if the command shall be completed,
      /// Result.Abort if the command shall be aborted.</returns>
      public virtual Result OnMouseWheel(object sender, MouseEventArgs e, IViewMapGeo viewMap)
      {
         return Result.GoOn;
      }
   #endregion notifiers

   #region menu handling
      public virtual void Menu_CancelClick(object sender, System.EventArgs e)
      {
         try
         {
            UpdateAllViews(ViewUpdateReason.ClearCursor);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               // Finish(true) normally returns Abort. A derived tool that returns GoOn stays on
               // the stack.
               Tool.Result result = Finish(true);
               if (result != Tool.Result.GoOn)
               {
                  Tool tool = toolStack.Pop(result);
               }
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_DoneClick(object sender, EventArgs e)
      {
         try
         {
            UpdateAllViews(ViewUpdateReason.ClearCursor);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               Tool.Result result = Finish(false);
               if (result != Tool.Result.GoOn)
               {
                  Tool tool = toolStack.Pop(result);
               }
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_ExitClick(object sender, EventArgs e)
      {
         try
         {
            UpdateAllViews(ViewUpdateReason.ClearCursor);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               // Exit pops the tool whatever Finish returns. Finish is still called so the tool
               // can clean up.
               Tool.Result result = Finish(true);
               Tool tool = toolStack.Pop(Tool.Result.Exit);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }

      }

      public virtual void Menu_PropertiesClick(object sender, DialogEventArgs e)
      {
         try
         {
            BasePropertiesCollList baseProperties = Properties;
            if (baseProperties != null)
            {
               e.DialogResult = baseProperties.ShowDialog(Application.MDIWindow);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_PCMidPointClick(object sender, System.EventArgs e)
      {
         try
         {
            ToolMidPoint tool = new ToolMidPoint(this, document, foil, null);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               toolStack.Push(tool, true);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_PCAngleAndLengthClick(object sender, System.EventArgs e)
      {
         try
         {
            Vector3 lineOrigin = new Vector3();
            Vector3 vector = new Vector3();
            // lineOrigin is never null at this point unless Clone fails. In that case the current
            // point is used as the origin instead.
            if (LastTransferPoint != null)
            {
               lineOrigin = LastTransferPoint.Clone() as Vector3;
            }

            if (currentPoint != null)
            {
               // vector takes the currentPoint reference itself, not a copy, so the nested tool
               // shares that instance with this tool.
               vector = currentPoint;
            }

            if (lineOrigin == null)
            {
               lineOrigin = vector.Clone() as Vector3;
            }

            ToolPointAngleAndLength tool = new ToolPointAngleAndLength(this, document, foil, null, null, ExclusiveMode.Nestable, lineOrigin, vector);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               toolStack.Push(tool, true);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_PCIntersectionPointClick(object sender, EventArgs e)
      {
         try
         {
            ToolIntersectionPoint tool = new ToolIntersectionPoint(this, document, foil, null);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               toolStack.Push(tool, true);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_PCPerpendicularClick(object sender, EventArgs e)
      {
         try
         {
            ToolPerpendicularLinePoint tool = new ToolPerpendicularLinePoint(this, document, foil, null);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               toolStack.Push(tool, true);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_PCPointInDistanceClick(object sender, EventArgs e)
      {
         try
         {
            ToolConstraintLinePoint tool = new ToolConstraintLinePoint(this, document, foil, null, true);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               toolStack.Push(tool, true);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_PCPointInExtensionClick(object sender, EventArgs e)
      {
         try
         {
            ToolConstraintLinePoint tool = new ToolConstraintLinePoint(this, document, foil, null, false);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               toolStack.Push(tool, true);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_PCCoordinatesClick(object sender, EventArgs e)
      {
         try
         {
            // The coordinates tool starts from the current point, also passed by reference.
            ToolPointCoordinates tool = new ToolPointCoordinates(this, document, foil, (string)null, (Cursor)null, ExclusiveMode.Nestable, currentPoint);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               toolStack.Push(tool, true);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_PCCoordinatesRelClick(object sender, EventArgs e)
      {
         try
         {
            Vector3 center = new Vector3();
            Vector3 vector = new Vector3();
            if (LastTransferPoint != null)
            {
               center = LastTransferPoint.Clone() as Vector3;
            }

            if(null != currentPoint)
            {
               vector = currentPoint;
            }

            if (null == center)
            {
               center = vector.Clone() as Vector3;
            }

            // The relative coordinates tool is centred on the last transfer point, or on the
            // current point when there is none.
            ToolPointCoordinates tool = new ToolPointCoordinates(this, document, foil, (string)null, (Cursor)null, ExclusiveMode.Nestable, center, vector);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               toolStack.Push(tool, true);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void Menu_PCOffsetPointClick(object sender, EventArgs e)
      {
         try
         {
            ToolPointWithOffset tool = new ToolPointWithOffset(this, document, foil, null);
            ToolStack toolStack = document.ToolStack;
            if (toolStack != null)
            {
               toolStack.Push(tool, true);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }
   #endregion menu handling

   #region static helpers
      public static void EnsureVisibiliy(IView view, Type baseObjectType)
      {
         try
         {
            // are we in a view at all?
            if (view == null)
               return;

            // check/fix view visibility
            ViewVisibilitySettings visSettings = new ViewVisibilitySettings(view.ViewMap.ViewMan);
            // The type is found only if it is excluded exactly. Then only that type is made
            // visible again, and the change is wrapped in a redraw update.
            int nIndex = visSettings.VisibleCategories.ExcludedTypes.IndexOf(baseObjectType);
            if (nIndex >= 0)
            {
               bool boOldRedrawState = visSettings.InitializeUpdate();
               visSettings.VisibleCategories.ExcludedTypes.RemoveAt(nIndex);
               visSettings.FinalizeUpdate(boOldRedrawState);
            }
         }
         catch (System.Exception e)
         {
            Logging.Log(null, e.StackTrace, LoggingType.ExceptionCaught);
         }
      }
   #endregion static helpers

   #region virtuals

      public virtual Result Finish(bool aborted)
      {
         if (aborted)
         {
            return  Result.Abort;
         }
         return Result.Done;
      }

      protected virtual Result TransferPoint(Vector3 point)
      {
         try
         {
            UpdateAllViews(ViewUpdateReason.ClearCursor);
            currentPoint = point;
            if (toolConstraintStack != null)
            {
               toolConstraintStack.ConstrainPoint(this, ref currentPoint);
            }
            // The external offset is removed again. For example, a click at (10, 0, 0) with offset
            // (2, 0, 0) makes currentPoint (12, 0, 0), while lastTransferPoint stays (10, 0, 0).
            // Relative point construction starts from this value.
            lastTransferPoint = currentPoint - externalOffset;
            // The result comes from MouseDownResult, so derived tools decide whether one
            // transferred point ends the tool.
            return MouseDownResult();
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
         return Result.GoOn;
      }

      /// <summary>
      /// Virtual method that starts the transfer of the current transfer point to the software.
      /// This method is used to transfer points other than the current point (eg - mid point
      /// tool). It calls a proticted method that notifies the derived tool that the point is ready to be
      /// processed.
      /// </summary>
      /// <returns>Tool.Result.GoOn if the tool allows for further tool selection or command invocation,
      /// Tool.Result.Done upon completion of the point transfer (this simulates Mouse Up),
      /// Tool.Result.Abort if the command shall be aborted.</returns>
      public virtual Result TransferPoint()
      {
         // start the process of point transfer from the previously specified transfer point
         currentPoint = currentTransferPoint;
         return TransferPoint(currentTransferPoint);
      }

      /// <summary>
      /// Starts a new transfer point, so the next typed point does not change the one just transferred.
      /// </summary>
      public virtual void RestartPoint()
      {
         currentTransferPoint = new Vector3(currentPoint);
      }

      /// <summary>
      /// Toggle input mode.
      /// </summary>
      public virtual void ToggleInputMode()
      {
         try
         {
            // Cycles through toggleOffsets and wraps back to 0 after the last entry. With a single
            // entry the index always stays 0.
            toggleIndex++;
            if (toggleIndex >= toggleOffsets.Count)
            {
               toggleIndex = 0;
            }
            if (toolConstraintStack != null)
            {
               // The point is constrained again because constraints may read ToggleOffset, which
               // has just changed.
               toolConstraintStack.ConstrainPoint(this, ref currentPoint);
            }
            UpdateAllViews(ViewUpdateReason.ReplaceCursor);
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void UpdateAllViews(ViewUpdateReason reason)
      {
         // Updates go to the view map the tool started in. currentViewMap is used only when no
         // view map was active when the tool was created.
         if (startViewMap != null)
         {
            document.UpdateAllViews(reason, startViewMap);
         }
         else
         {
            document.UpdateAllViews(reason, currentViewMap);
         }
      }

      public virtual void SetStatusbarText()
      {
         Application.StatusbarText = string.Empty;
      }

      /// <summary>
      /// Sets the current position.
      /// </summary>
      /// <param name="newPos">The new position in world coordinates.</param>
      /// <param name="doSnapping">Whether snapping is applied.</param>
      public virtual void SetCurrentPoint(Vector3 newPos, bool doSnapping)
      {
         try
         {
            // SetCurrentPoint follows the same update order as OnMouseMove: remember the old
            // point, convert, snap, constrain, publish, redraw. The incoming vector is copied, so
            // the caller's instance is never changed.
            lastCurrentPoint = currentPoint;
            currentPoint = new Vector3(newPos);
            // This throws if currentViewMap has been set to null by NotifyViewClosed. The
            // exception is caught and logged below.
            currentPixPoint = currentViewMap.WCtoDC(currentPoint);
            // calc current snap info
            if (doSnapping)
            {
               UpdateSnapInfo();
            }
            if (toolConstraintStack != null)
            {
               toolConstraintStack.ConstrainPoint(this, ref currentPoint);
            }
            Application.SetCurrentCoordinates(currentPoint);
            SetStatusbarText();
            if (currentPoint != lastCurrentPoint)
            {
               UpdateAllViews(ViewUpdateReason.ReplaceCursor);
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }
   #endregion virtuals

   #region non virtual methods
      public void RemoveAllTemporaryHowButtons()
      {
         // RemoveTemporaryHowButton removes items from tempHowButtonGuids, so a copy of the
         // list is enumerated.
         foreach(Guid guid in tempHowButtonGuids.ToArray())
         {
            RemoveTemporaryHowButton(guid);
         }
      }
      #endregion non virtual methods

   #region indirect overridable virtual methods
      public virtual bool IsContextValid(IViewMapGeo candidateViewMap)
      {
         if (candidateViewMap == null)
         {
            return false;
         }
         // The candidate checks itself against the start view map. This keeps cursor drawing and
         // clicks limited to views compatible with the one the tool began in.
         return candidateViewMap.IsValid(startViewMap as IViewMapGeo, this);
      }

      public virtual void DrawCursor(System.Drawing.Graphics graphics, IViewMapGeo viewMap, Vector3 point)
      {
         try
         {
            // is the view the current one or not? hatching state may cause trouble
            if (!IsContextValid(viewMap))
            {
               return;
            }

            // IsCursorCleared works as a toggle for XOR-style drawing. The cursor is drawn only
            // when it is currently cleared, so it is never drawn twice.
            if (viewMap.IsCursorCleared)
            {
               // A null point falls back to the current point.
               if (point == null)
               {
                  point = currentPoint;
               }

               cursor.DrawOldCursor = false;
               // A 3D view uses a 3D cursor object. In 2D the cursor and its snap marker are drawn
               // onto the Graphics.
               if (viewMap is ViewMap3D)
               {
                  cursor.Draw3D(viewMap, point);
               }
               else
               {
                  cursor.Draw(graphics, viewMap, point);
                  cursor.DrawSnap(graphics, viewMap, point);
               }
               // LastPointDrawn is stored so that DrawOldCursor can redraw the cursor at the same
               // place later.
               viewMap.LastPointDrawn = point;
               viewMap.IsCursorCleared = false;
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void ReplaceCursor(System.Drawing.Graphics graphics, IViewMapGeo viewMap)
      {
         try
         {
            if (!IsContextValid(viewMap))
            {
               return;
            }

            // A cleared cursor is drawn fresh at currentPoint. A cursor that is still visible is
            // moved by cursor.Replace instead.
            if (viewMap.IsCursorCleared)
            {
               cursor.DrawOldCursor = false;
               // changes the cursor shape if needed
               ModifyCursorOnReplace(viewMap);
               if (viewMap is ViewMap3D)
               {
                  cursor.Draw3D(viewMap, currentPoint);
               }
               else
               {
                  cursor.Draw(graphics, viewMap, currentPoint);
                  cursor.DrawSnap(graphics, viewMap, currentPoint);
               }
               viewMap.IsCursorCleared = false;
            }
            else
            {
               cursor.Replace(graphics, viewMap);
            }

            viewMap.LastPointDrawn = currentPoint;
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void ModifyCursorOnReplace(IViewMapGeo viewMap)
      {
      }

      public virtual void ClearCursor(System.Drawing.Graphics graphics, IViewMapGeo viewMap)
      {
         try
         {
            if (!IsContextValid(viewMap))
            {
               return;
            }

            if (!viewMap.IsCursorCleared)
            {
               // In 2D the cursor is erased by repainting the whole view. In 3D the cursor object
               // removes itself.
               cursor.DrawOldCursor = true;
               if (viewMap is ViewMap3D)
               {
                  cursor.Clear3D(viewMap);
               }
               else
               {
                  ViewMap2D viewMap2D = viewMap as ViewMap2D;
                  if (viewMap2D != null)
                  {
                     viewMap2D.Repaint(graphics);
                  }
               }
               viewMap.IsCursorCleared = true;
            }
         }
         catch (System.Exception ex)
         {
            Logging.Log(this, ex.StackTrace, LoggingType.ExceptionCaught);
         }
      }

      public virtual void DrawOldCursor(System.Drawing.Graphics graphics, IViewMapGeo viewMap)
      {
         if (!IsContextValid(viewMap))
         {
            return;
         }

         // This only runs while the cursor is visible, and it draws at the last stored position
         // without changing it.
         if (!viewMap.IsCursorCleared)
         {
            cursor.DrawOldCursor = false;
            if (viewMap is ViewMap3D)
            {
               cursor.Draw3D(viewMap, viewMap.LastPointDrawn);
            }
            else
            {
               cursor.Draw(graphics, viewMap, viewMap.LastPointDrawn);
               cursor.DrawSnap(graphics, viewMap, viewMap.LastPointDrawn);
            }
            viewMap.IsCursorCleared = false;
         }
      }

      public virtual void OnActivate()
      {
         if (toolConstraintStack != null)
         {
            toolConstraintStack.OnToolActivate(this);
         }
         SetStatusbarText();
         // The options window is shown on activation if a derived tool has already created
         // optionsControl.
         ShowToolOptionsWindow();
      }

      public virtual void OnDataReceived(Result result)
      {
      }

      public virtual void OnDeactivate()
      {
         if (toolConstraintStack != null)
         {
            toolConstraintStack.OnToolDeactivate(this);
         }

         Application.StatusbarText = string.Empty;

         // The window is closed only when this tool has an options control that is not permanent,
         // because it is shared with other tools.
         if (ShouldCloseToolOptionsWindow)
         {
            Application.CloseToolOptionsWindow();
         }
      }

      /// <summary>
      /// Informs the tool that it's view is closed.
      /// </summary>
      public virtual void NotifyViewClosed(IViewMap viewMap)
      {
         // Only the current view map is cleared. startViewMap keeps its reference, so
         // UpdateAllViews still targets it.
         if (currentViewMap == viewMap)
         {
            currentViewMap = null;
         }
      }
   #endregion indirect overridable virtual methods

   #region new extensible virtual methods
      /// <summary>
      /// Converts the snap radius setting from pixels into world units at the given point. It
      /// returns 0 for a null view map or on error.
      /// </summary>
      public static double GetSnapRadiusWC(Vector3 point3D, ViewMapGeo viewMapGeo)
      {
         try
         {
            int radiusDC = Application.Settings.Snap.SnapRadius;
            double snapRadiusWC = 0;

            // 3d mode ?
            if (viewMapGeo is ViewMap3D )
            {
               // In 3D, the point and a point radiusDC pixels to its right are each cast as a view
               // ray. The distance between their foot points at the depth of point3D gives the
               // radius in world units.
               Point point2D = viewMapGeo.WCtoDC(point3D);
               Point pointPlus = new Point(point2D.X + radiusDC, point2D.Y);
               Ray ray = viewMapGeo.GetViewRay(point2D);
               Ray rayPlus = viewMapGeo.GetViewRay(pointPlus);
               double factor = 0;
               Vector3 plumbPtView = Vector3.PlumbPoint(point3D, ray.origin, ray.origin + ray.direction, ref factor);
               Vector3 plumbPtViewPlus = Vector3.PlumbPoint(plumbPtView, rayPlus.origin, rayPlus.origin + rayPlus.direction, ref factor);
               if (plumbPtViewPlus != null)
               {
                  // The radius is clamped to at least 0.0005 so it never becomes zero, for example
                  // when the rays are degenerate.
                  snapRadiusWC = Math.Max(0.0005, plumbPtView.GetDistanceTo(plumbPtViewPlus));
               }
            }
            else if (viewMapGeo != null)      // 2d mode ?
            {
               // In 2D the scale is the same everywhere, so the distance between pixel 0 and pixel
               // radiusDC along x is enough. For example, at 0.1 units per pixel and a radius of
               // 8, the result is 0.8.
               Vector3 wcPointOrigin = viewMapGeo.DCtoWC(new Point(0, 0));
               snapRadiusWC = viewMapGeo.DCtoWC(new Point(radiusDC, 0)).GetDistanceTo(wcPointOrigin);
            }

            return snapRadiusWC;
         }
         catch (System.Exception ex)
         {
            Logging.Log(null, ex.StackTrace, LoggingType.ExceptionCaught);
         }
         return 0;
      }

      public static Vector3 GetSnapRadiusDiagonalpoint(Vector3 point3D, ViewMapGeo viewMapGeo, bool xNegativ)
      {
         try
         {
            int radiusDC = Application.Settings.Snap.SnapRadius;

            // 3d mode ?
            if (viewMapGeo is ViewMap3D)
            {
               // This is the per-axis pixel step of a 45 degree diagonal with length radiusDC,
               // since 0.70711 is about 1 divided by the square root of 2. The cast truncates, so
               // a radius of 10 gives 7.
               int sqrt = (int)(radiusDC * 0.70711);

               Point point2D = viewMapGeo.WCtoDC(point3D);
               Point pointPlus;
               if (xNegativ)
               {
                  pointPlus = new Point(point2D.X - sqrt, point2D.Y + sqrt);
               }
               else
               {
                  pointPlus = new Point(point2D.X + sqrt, point2D.Y + sqrt);
               }

               Ray ray = viewMapGeo.GetViewRay(point2D);
               Ray rayPlus = viewMapGeo.GetViewRay(pointPlus);
               double factor = 0;
               Vector3 plumbPtView = Vector3.PlumbPoint(point3D, ray.origin, ray.origin + ray.direction, ref factor);
               Vector3 plumbPtViewPlus = Vector3.PlumbPoint(plumbPtView, rayPlus.origin, rayPlus.origin + rayPlus.direction, ref factor);
               if (plumbPtViewPlus != null)
               {
                  return plumbPtViewPlus;
               }
            }
            // 2D views get null here. Callers have to handle a missing diagonal point.
            return null;
         }
         catch (System.Exception ex)
         {
            Logging.Log(null, ex.StackTrace, LoggingType.ExceptionCaught);
            return null;
         }
      }

      internal void ShowToolOptionsWindow()
      {
         // delay activation to main window activity and activate window afterwards
         if (optionsControl!=null)
         {
            // The window is created only when no tool options window is shown yet. An existing
            // window keeps its current control.
            if (!Application.ShowingToolOptionsWindow)
            {
               ToolOptionsWindow toolOptionsWindow = Application.InitToolOptionsWindow();
               if (toolOptionsWindow != null)
               {
                  toolOptionsWindow.Controls.Add(optionsControl);
                  // remind this - otherwise the docking arrangement will produce huge structure pros
                  toolOptionsWindow.ClientSize = new System.Drawing.Size(optionsControl.Width, optionsControl.Height);
                  toolOptionsWindow.Show();
                  // make sure main window remains in focus
                  Application.ActivateView(Application.ActiveView);
               }
            }
         }
      }

      protected virtual void AddTemporaryHowButton(ButtonDescriptor buttonDescriptor)
      {
         if (buttonDescriptor == null)
         {
            throw new BaseArgumentNullException("buttonDescriptor");
         }
         else if (buttonDescriptor.ButtonGuid == Guid.Empty)
         {
            throw new BaseArgumentException("buttonDescriptor.ButtonGuid", "Empty guid passed.");
         }

         // keep direct reference for local cleanup
         this.tempHowButtonGuids.Add(buttonDescriptor.ButtonGuid);
         Application.MDIParent.AddTemporaryHowButton(buttonDescriptor);
      }

      protected virtual void RemoveTemporaryHowButton(ButtonDescriptor buttonDescriptor)
      {
         if (buttonDescriptor != null)
         {
            this.RemoveTemporaryHowButton(buttonDescriptor.ButtonGuid);
         }
      }

      protected virtual void RemoveTemporaryHowButton(Guid guid)
      {
         // pass guid to main MDI window for global removal
         if (guid != Guid.Empty)
         {
            Application.MDIParent.RemoveTemporaryHowButton(guid);
         }

         // keep direct reference for local cleanup
         this.tempHowButtonGuids.Remove(guid);
      }

      protected void ResetToggleOffsets()
      {
         if(toggleOffsets == null)
         {
            toggleOffsets = new Vector3List();
         }

         // A list with exactly one entry is kept as it is. Two or more entries are cleared and
         // replaced by a single zero offset. This way ToggleOffset always has an element to index.
         if(toggleOffsets.Count > 1)
         {
            toggleOffsets.Clear();
         }

         if(toggleOffsets.Count == 0)
         {
            toggleOffsets.Add(new Vector3(Vector3.zeroVector));
         }

         toggleIndex = 0;
      }

      protected virtual void CustomizeSnapInfo()
      {
         // Without a cursor nothing is added, not even the selected objects of a multi-selection
         // tool.
         if (this.cursor == null)
         {
            return;
         }

         // add all selected objects to ignore list
         IMultiSelectionTool multiTool = this as IMultiSelectionTool;
         // Objects that belong to the current multi-selection are ignored, so a transformed object
         // cannot snap to itself.
         if (multiTool != null)
         {
            foreach(MultiSelectionModification mod in multiTool.MultiSelection)
            {
               BConstructionalElement element = mod.TransformableObject as BConstructionalElement;
               if (element != null)
               {
                  ISceneNode visObj = element.GetVisualizationObject();
                  if (visObj != null)
                  {
                     int idx = snapInfo.IgnoreObjects.Add(visObj);
                  }
               }
            }
         }

         // also add temporary 3d cursor
         if (cursor.Cursor3D != null)
         {
            int idx = snapInfo.IgnoreObjects.Add(cursor.Cursor3D);
         }
      }

      protected virtual void CreateOptionsControl()
      {
         // do nothing by default
      }
   #endregion new extensible virtual methods

   #region newprivate/internal methods

      void Menu_ToolPropertiesClick(object sender, System.EventArgs e)
      {
         Menu_PropertiesClick(sender, new Brivelin.PrilaZo.Windows.Forms.DialogEventArgs());
      }

   /// <summary>
   /// Build up new menu from existing with minor extension.
   /// </summary>
      void UpdateContextMenu()
      {
         if (menu == null)
         {
            menu = new ContextMenu();
         }

         MenuItem oldRootMenu = null;
         MenuItem oldActiveEntryMenu = null;

         // remove old items - they are collected for the recreated list
         if(menu.MenuItems.Count > 0)
         {
            // If the incoming menu is flat, all its items are moved under a history entry. If its
            // first item has children, those children become the history and the remaining items
            // become the active entry. Adding a MenuItem to another collection takes it out of the
            // old one, which is why these loops end.
            if (menu.MenuItems[0].MenuItems.Count == 0)
            {
               // no subentries - an additional root entry is needed
               oldRootMenu = new MenuItem(ResourceHelper.GetString("Menu_HistoryEntry"));
               while (menu.MenuItems.Count > 0 && menu.MenuItems[0] != null)
               {
                  oldRootMenu.MenuItems.Add(menu.MenuItems[0]);
               }
            }
            else
            {
               // already subentries exist
               oldRootMenu = new MenuItem(ResourceHelper.GetString("Menu_HistoryEntry"));
               oldActiveEntryMenu = new MenuItem(ResourceHelper.GetString("Menu_ToolActiveEntry"));
               while (menu.MenuItems[0].MenuItems.Count > 0 && menu.MenuItems[0].MenuItems[0] != null)
               {
                  oldRootMenu.MenuItems.Add(menu.MenuItems[0].MenuItems[0]);
               }
               menu.MenuItems.Remove(menu.MenuItems[0]);

               // The old active entry should be a single, container is no longer needed
               if (menu.MenuItems.Count > 0)
               {
                  // remove separator
                  menu.MenuItems.Remove(menu.MenuItems[0]);
               }

               while (menu.MenuItems.Count > 0 && menu.MenuItems[0] != null)
               {
                  oldActiveEntryMenu.MenuItems.Add(menu.MenuItems[0]);
               }
            }
         }
    
         // always add default cancel, done, exit to bottom
         menu.MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_Cancel"), new EventHandler(Menu_CancelClick)));
         if ((flags & ToolFlags.DoneByEnter) == ToolFlags.DoneByEnter)
         {
            menu.MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_Done"), new EventHandler(Menu_DoneClick)));
         }

         // Add default variations from points (right-click)
         if (!Brivelin.PrilaZo.FlagSet.AllFlagsSet(flags, ToolFlags.NoPointConstruction))
         {
            menu.MenuItems.Add(("-"));
            int pointConstructMenu = menu.MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PointConstruction")));
            menu.MenuItems[pointConstructMenu].MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PCCoordinates"), new EventHandler(Menu_PCCoordinatesClick)));
            menu.MenuItems[pointConstructMenu].MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PCCoordinatesRel"), new EventHandler(Menu_PCCoordinatesRelClick)));
            menu.MenuItems[pointConstructMenu].MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PCAngleAndLength"), new EventHandler(Menu_PCAngleAndLengthClick)));
            menu.MenuItems[pointConstructMenu].MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PCMidPoint"), new EventHandler(Menu_PCMidPointClick)));
            menu.MenuItems[pointConstructMenu].MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PCIntersectionPoint"), new EventHandler(Menu_PCIntersectionPointClick)));
            menu.MenuItems[pointConstructMenu].MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PCOffsetPoint"), new EventHandler(Menu_PCOffsetPointClick)));
            menu.MenuItems[pointConstructMenu].MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PCPerpendicular"), new EventHandler(Menu_PCPerpendicularClick)));
            menu.MenuItems[pointConstructMenu].MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PCPointInDistance"), new EventHandler(Menu_PCPointInDistanceClick)));
            menu.MenuItems[pointConstructMenu].MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_PCPointInExtension"), new EventHandler(Menu_PCPointInExtensionClick)));
         }

         if (oldRootMenu != null)
         {
            menu.MenuItems.Add("-");
            menu.MenuItems.Add(oldRootMenu);
         }

         // An empty active-entry container is not added.
         if (oldActiveEntryMenu != null && oldActiveEntryMenu.MenuItems.Count > 0)
         {
            menu.MenuItems.Add(oldActiveEntryMenu);
         }

         // add properties for the tool itself if wanted (always custom as last entry, as properties dialog might change visibility or set checkmarks)
         menu.MenuItems.Add("-");
         menu.MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_ToolProperties"), new EventHandler(this.Menu_ToolPropertiesClick)));

         // trail - always an exit at bottom
         menu.MenuItems.Add("-");
         menu.MenuItems.Add(new MenuItem(ResourceHelper.GetString("Menu_Exit"), new EventHandler(Menu_ExitClick)));
      }

   /// <summary>
   /// Updates the current fields.
   /// </summary>
   /// <param name="newViewMap">The new view map.</param>
   /// <param name="newMousePosX">The new mouse pos X.</param>
   /// <param name="newMousePosY">The new mouse pos Y.</param>
      protected void UpdateCurrentFields(IViewMapGeo newViewMap, int newMousePosX, int newMousePosY)
      {
         currentViewMap = newViewMap;
         currentPixPoint.X = newMousePosX;
         currentPixPoint.Y = newMousePosY;
         lastCurrentPoint = currentPoint;
         // Converts the mouse pixel to world coordinates. The previous value is kept first in
         // lastCurrentPoint so callers can test whether the cursor really moved.
         currentPoint = newViewMap.DCtoWC(currentPixPoint);

         // In a 2D view the depth coordinate is forced onto the working plane of the foil. A 3D
         // view keeps whatever depth DCtoWC produced.
         if (restrictToWorkingPlane)
         {
            if (newViewMap is ViewMap2D)
            {
               // in 2-D mode always remain in the working plane
               currentPoint.z = foil.WorkingPlane.PlanePoint.z;
            }
         }
      }

      protected void UpdateSnapInfo()
      {
         // The previous snap result is kept in lastSnapInfo before a fresh SnapInfo replaces it.
         // The new one starts empty, so nothing from the last move carries over.
         lastSnapInfo = snapInfo;
         snapInfo = new SnapInfo();

         // This must run before viewMap.Snap so the ignore list is filled first. Otherwise the
         // tool would snap to its own selected objects or its 3D cursor.
         CustomizeSnapInfo();
         // When the current view map is not geometric, or is null after NotifyViewClosed, the new
         // empty SnapInfo stays and currentPoint is left unsnapped.
         IViewMapGeo viewMap = currentViewMap as IViewMapGeo;
         if (viewMap == null)
         {
            return;
         }
         // Only the first snap candidate (index 0) is used for the point.
         if (viewMap.Snap(currentPoint, snapInfo))
         {
            if (restrictToWorkingPlane)
            {
               // don't change coordinate - backup
               double z = currentPoint.z;
               // The snapped x and y are taken, but the depth from UpdateCurrentFields is
               // restored. For example, a snap point (3, 4, 9) on a plane at z = 0 gives (3, 4,
               // 0).
               currentPoint.CopyValuesFrom(snapInfo[0].SnapPointWC);

               // restore saved coordinate
               currentPoint.z = z;
            }
            else
            {
               // When the tool is not restricted to the working plane, all three coordinates come
               // from the snap point.
               currentPoint.CopyValuesFrom(snapInfo[0].SnapPointWC);
            }
         }
      }
   #endregion newprivate/internal methods
   }
}
