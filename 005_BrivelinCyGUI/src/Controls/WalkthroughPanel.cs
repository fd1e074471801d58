/*
 * Builds a user control that groups thirteen WalkthroughButton children and turns their clicks
 * into panel-level movement and rotation events for a view that lives elsewhere.
 * InitializeComponent creates the buttons from a resource manager and connects each one's
 * MouseClick, ActionDone and ProcessingDialogKey events to private handlers. Those handlers raise
 * the panel's own events with the panel, not the button, as sender, and pass the button's
 * DeltaTime through as elapsedTime. The isMinimized flag is shared state: SetMinimized changes the
 * panel height, swaps which buttons are visible and then raises MinimizeChanged.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design;

namespace Brivelin.CyGUI.Controls
{
	/// <summary>
	/// Hosts the walkthrough buttons and exposes them as one control; host code subscribes to the
	/// Movement events and reacts to ActionDone and ProcessingDialogKey rather than handling the
	/// child buttons directly.
	/// </summary>
	public class WalkthroughPanel : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Child buttons created in InitializeComponent. Ten of them drive movement or rotation and
		/// are set to send continuous events; collapseButton, minimizeButton and restoreButton only
		/// change the minimize state.
		/// </summary>
		private Brivelin.CyGUI.Controls.WalkthroughButton rotateDownButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton collapseButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton minimizeButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton rotateUpButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton moveUpButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton moveForwardButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton moveBackButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton moveLeftButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton moveDownButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton moveRightButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton rotateRightButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton rotateLeftButton;
		private Brivelin.CyGUI.Controls.WalkthroughButton restoreButton;
		/// <summary>
		/// Created with the components container, so disposing the container disposes the tooltip
		/// as well.
		/// </summary>
		private System.Windows.Forms.ToolTip toolTip;
		/// <summary>
		/// Owns the non-control components (here only the tooltip). Dispose releases it; the child
		/// buttons are released through the Controls collection by the base class.
		/// </summary>
		private System.ComponentModel.IContainer components;
		/// <summary>
		/// Starts false, so the panel opens expanded. It changes only through SetMinimized, which
		/// keeps the height and button visibility in step with it.
		/// </summary>
		private bool isMinimized;
		/// <summary>
		/// Backing delegate for MinimizeChanged; null while nothing is subscribed, so every raise
		/// checks for null first.
		/// </summary>
		private EventHandler minimizeChanged;
		/// <summary>
		/// Backing delegate for ActionDone, raised when any of the ten movement buttons reports its
		/// own ActionDone.
		/// </summary>
		private EventHandler actionDone;
		/// <summary>
		/// Backing delegates for the ten Movement events, one per movement button; each stays null
		/// until a handler is added.
		/// </summary>
		private MovementEventHandler rotateViewLeft;
		private MovementEventHandler rotateViewRight;
		private MovementEventHandler rotateViewUp;
		private MovementEventHandler rotateViewDown;
		private MovementEventHandler moveViewLeft;
		private MovementEventHandler moveViewRight;
		private MovementEventHandler moveViewUp;
		private MovementEventHandler moveViewDown;
		private MovementEventHandler moveViewForward;
		private MovementEventHandler moveViewBack;
		/// <summary>
		/// Backing delegate for ProcessingDialogKey, fed both by this panel's own ProcessDialogKey
		/// and by every child button's ProcessingDialogKey.
		/// </summary>
		private System.Windows.Forms.KeyEventHandler processingDialogKey;
		/// <summary>
		/// The button fields are null until InitializeComponent runs, so nothing that touches them
		/// may come before that call.
		/// </summary>
		public WalkthroughPanel()
		{
			this.InitializeComponent();
			// Turns on owner painting into a back buffer so that the panel and its image buttons
			// do not flicker when they are redrawn.
			this.SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
			// Applies the style bits just set to the window that already exists; without this call
			// they would take effect only after the handle is recreated.
			this.UpdateStyles();
		}
		/// <summary>
		/// Reading returns the flag. Writing goes through SetMinimized, so setting the current
		/// value again does nothing and raises no event.
		/// </summary>
		[System.ComponentModel.Category("State"), System.ComponentModel.Description("Current minimize state of this panel.")]
		public bool Minimized
		{
			get
			{
				return this.isMinimized;
			}
			set
			{
				this.SetMinimized(value);
			}
		}
		/// <summary>
		/// Interval of the continuous events on the ten movement buttons; the three minimize and
		/// restore buttons are left at the 100 set in InitializeComponent.
		/// </summary>
		[System.ComponentModel.Category("State"), System.ComponentModel.Description("Update interval in milliseconds of the continous events.")]
		public int UpdateInterval
		{
			get
			{
				// Only rotateLeftButton is read, which is correct as long as every change comes
				// through this setter and all ten buttons hold the same value.
				return this.rotateLeftButton.EventInterval;
			}
			set
			{
				// Assigns the same value to each of the ten continuous buttons, one at a time, so
				// that they all repeat at a single rate.
				this.rotateLeftButton.EventInterval = value;
				this.rotateRightButton.EventInterval = value;
				this.moveRightButton.EventInterval = value;
				this.moveDownButton.EventInterval = value;
				this.moveLeftButton.EventInterval = value;
				this.moveBackButton.EventInterval = value;
				this.moveForwardButton.EventInterval = value;
				this.moveUpButton.EventInterval = value;
				this.rotateUpButton.EventInterval = value;
				this.rotateDownButton.EventInterval = value;
			}
		}
		/// <summary>
		/// Add and remove swap the delegate without a lock. A handler added twice is called twice,
		/// and removing a handler that was never added leaves the list unchanged.
		/// </summary>
		public event EventHandler MinimizeChanged
		{
			add
			{
				// Take a snapshot of the current list, build a new combined delegate from it, and
				// publish it only if the field still holds the snapshot.
				EventHandler eventHandler = this.minimizeChanged;
				EventHandler eventHandler2;
				do
				{
					eventHandler2 = eventHandler;
					// Delegate.Combine returns a new immutable delegate, so a raise that is
					// already running keeps using the old list.
					EventHandler value2 = (EventHandler)System.Delegate.Combine(eventHandler2, value);
					// CompareExchange returns what the field held before the call. If another
					// thread changed the field meanwhile, that value differs from the snapshot and
					// the loop retries with it.
					eventHandler = System.Threading.Interlocked.CompareExchange<System.EventHandler>(ref this.minimizeChanged, value2, eventHandler2);
				}
				while (eventHandler != eventHandler2);
			}
			remove
			{
				EventHandler eventHandler = this.minimizeChanged;
				EventHandler eventHandler2;
				do
				{
					eventHandler2 = eventHandler;
					EventHandler value2 = (EventHandler)System.Delegate.Remove(eventHandler2, value);
					eventHandler = System.Threading.Interlocked.CompareExchange<System.EventHandler>(ref this.minimizeChanged, value2, eventHandler2);
				}
				while (eventHandler != eventHandler2);
			}
		}
		/// <summary>
		/// Relays the ActionDone of any movement button. The sender is always the panel, so
		/// subscribers cannot tell which button finished.
		/// </summary>
		public event EventHandler ActionDone
		{
			add
			{
				EventHandler eventHandler = this.actionDone;
				EventHandler eventHandler2;
				do
				{
					eventHandler2 = eventHandler;
					EventHandler value2 = (EventHandler)System.Delegate.Combine(eventHandler2, value);
					eventHandler = System.Threading.Interlocked.CompareExchange<System.EventHandler>(ref this.actionDone, value2, eventHandler2);
				}
				while (eventHandler != eventHandler2);
			}
			remove
			{
				EventHandler eventHandler = this.actionDone;
				EventHandler eventHandler2;
				do
				{
					eventHandler2 = eventHandler;
					EventHandler value2 = (EventHandler)System.Delegate.Remove(eventHandler2, value);
					eventHandler = System.Threading.Interlocked.CompareExchange<System.EventHandler>(ref this.actionDone, value2, eventHandler2);
				}
				while (eventHandler != eventHandler2);
			}
		}
		/// <summary>
		/// Raised by rotateLeftButton_MouseClick with the button's DeltaTime; its add and remove
		/// use the same compare-and-swap loop as MinimizeChanged.
		/// </summary>
		[System.ComponentModel.Description("The attached view should be rotated to the left."), System.ComponentModel.Category("Movement")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler RotateViewLeft
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.rotateViewLeft;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.rotateViewLeft, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.rotateViewLeft;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.rotateViewLeft, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Raised by rotateRightButton_MouseClick, passing that button's DeltaTime as elapsedTime.
		/// </summary>
		[System.ComponentModel.Description("The attached view should be rotated to the right."), System.ComponentModel.Category("Movement")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler RotateViewRight
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.rotateViewRight;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.rotateViewRight, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.rotateViewRight;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.rotateViewRight, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Raised by rotateUpButton_MouseClick, passing that button's DeltaTime as elapsedTime.
		/// </summary>
		[System.ComponentModel.Description("The attached view should be rotated up."), System.ComponentModel.Category("Movement")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler RotateViewUp
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.rotateViewUp;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.rotateViewUp, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.rotateViewUp;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.rotateViewUp, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Raised by rotateDownButton_MouseClick, passing that button's DeltaTime as elapsedTime.
		/// </summary>
		[System.ComponentModel.Description("The attached view should be rotated down."), System.ComponentModel.Category("Movement")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler RotateViewDown
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.rotateViewDown;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.rotateViewDown, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.rotateViewDown;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.rotateViewDown, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Raised by moveLeftButton_MouseClick, passing that button's DeltaTime as elapsedTime.
		/// </summary>
		[System.ComponentModel.Category("Movement"), System.ComponentModel.Description("The attached view should be moved to the left.")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler MoveViewLeft
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewLeft;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewLeft, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewLeft;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewLeft, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Raised by moveRightButton_MouseClick, passing that button's DeltaTime as elapsedTime.
		/// </summary>
		[System.ComponentModel.Category("Movement"), System.ComponentModel.Description("The attached view should be moved to the right.")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler MoveViewRight
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewRight;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewRight, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewRight;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewRight, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Raised by moveUpButton_MouseClick, passing that button's DeltaTime as elapsedTime.
		/// </summary>
		[System.ComponentModel.Category("Movement"), System.ComponentModel.Description("The attached view should be moved up.")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler MoveViewUp
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewUp;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewUp, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewUp;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewUp, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Raised by moveDownButton_MouseClick, passing that button's DeltaTime as elapsedTime.
		/// </summary>
		[System.ComponentModel.Description("The attached view should be moved down."), System.ComponentModel.Category("Movement")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler MoveViewDown
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewDown;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewDown, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewDown;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewDown, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Raised by moveForwardButton_MouseClick, passing that button's DeltaTime as elapsedTime.
		/// </summary>
		[System.ComponentModel.Description("The attached view should be moved forward."), System.ComponentModel.Category("Movement")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler MoveViewForward
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewForward;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewForward, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewForward;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewForward, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Raised by moveBackButton_MouseClick, passing that button's DeltaTime as elapsedTime.
		/// </summary>
		[System.ComponentModel.Category("Movement"), System.ComponentModel.Description("The attached view should be moved backwards.")]
		public event Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler MoveViewBack
		{
			add
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewBack;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Combine(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewBack, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
			remove
			{
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler = this.moveViewBack;
				Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler movementEventHandler2;
				do
				{
					movementEventHandler2 = movementEventHandler;
					Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler value2 = (Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler)System.Delegate.Remove(movementEventHandler2, value);
					movementEventHandler = System.Threading.Interlocked.CompareExchange<Brivelin.CyGUI.Controls.WalkthroughPanel.MovementEventHandler>(ref this.moveViewBack, value2, movementEventHandler2);
				}
				while (movementEventHandler != movementEventHandler2);
			}
		}
		/// <summary>
		/// Sender is the panel when the key reaches the panel itself, and the originating button
		/// when a child forwards it, so handlers can tell where the key arrived.
		/// </summary>
		public event System.Windows.Forms.KeyEventHandler ProcessingDialogKey
		{
			add
			{
				System.Windows.Forms.KeyEventHandler keyEventHandler = this.processingDialogKey;
				System.Windows.Forms.KeyEventHandler keyEventHandler2;
				do
				{
					keyEventHandler2 = keyEventHandler;
					System.Windows.Forms.KeyEventHandler value2 = (System.Windows.Forms.KeyEventHandler)System.Delegate.Combine(keyEventHandler2, value);
					keyEventHandler = System.Threading.Interlocked.CompareExchange<System.Windows.Forms.KeyEventHandler>(ref this.processingDialogKey, value2, keyEventHandler2);
				}
				while (keyEventHandler != keyEventHandler2);
			}
			remove
			{
				System.Windows.Forms.KeyEventHandler keyEventHandler = this.processingDialogKey;
				System.Windows.Forms.KeyEventHandler keyEventHandler2;
				do
				{
					keyEventHandler2 = keyEventHandler;
					System.Windows.Forms.KeyEventHandler value2 = (System.Windows.Forms.KeyEventHandler)System.Delegate.Remove(keyEventHandler2, value);
					keyEventHandler = System.Threading.Interlocked.CompareExchange<System.Windows.Forms.KeyEventHandler>(ref this.processingDialogKey, value2, keyEventHandler2);
				}
				while (keyEventHandler != keyEventHandler2);
			}
		}
		/// <summary>
		/// Disposes only the components container; the child buttons belong to Controls and are
		/// released by base.Dispose.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (this.components != null)
				{
					// Releases the tooltip that was created with this container.
					this.components.Dispose();
				}
			}
			// Always runs, for both disposing and finalizer calls, so the base control can free
			// its window handle.
			base.Dispose(disposing);
		}
		/// <summary>
		/// Every dialog key (Tab, arrows, Enter and the like) is offered to ProcessingDialogKey
		/// subscribers. base.ProcessDialogKey is never called, so the key is not passed on to the
		/// parent's dialog-key processing.
		/// </summary>
		protected override bool ProcessDialogKey(Keys keyData)
		{
			if (this.processingDialogKey != null)
			{
				// A new KeyEventArgs is built for each key; the return value below ignores
				// anything the handlers set on it.
				this.processingDialogKey(this, new System.Windows.Forms.KeyEventArgs(keyData));
			}
			// Reports the key as not processed in every case, whatever the subscribers did.
			return false;
		}
		/// <summary>
		/// Creates the thirteen buttons and sets them up from resources: layout, images, fonts and
		/// tooltips. The ten movement buttons get ContinousEvents true and EventInterval 100, and
		/// each has its MouseClick routed to its own handler, with ActionDone going to
		/// positionButton_ActionDone. collapseButton and minimizeButton both call
		/// minimizeButton_MouseClick, and restoreButton calls restoreButton_MouseClick. All
		/// thirteen forward ProcessingDialogKey. Layout is suspended while controls are added, and
		/// ResumeLayout(false) ends that without forcing an immediate layout pass.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(Brivelin.CyGUI.Controls.WalkthroughPanel));
			this.rotateDownButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.collapseButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.minimizeButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.rotateUpButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.moveUpButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.moveForwardButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.moveBackButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.moveLeftButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.moveDownButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.moveRightButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.rotateRightButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.rotateLeftButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.restoreButton = new Brivelin.CyGUI.Controls.WalkthroughButton();
			this.toolTip = new System.Windows.Forms.ToolTip(this.components);
			this.SuspendLayout();
			this.rotateDownButton.AccessibleDescription = resources.GetString("lL.AccessibleDescription");
			this.rotateDownButton.AccessibleName = resources.GetString("lL.AccessibleName");
			this.rotateDownButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("lL.Anchor")));
			this.rotateDownButton.AutoScroll = ((bool)(resources.GetObject("lL.AutoScroll")));
			this.rotateDownButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("lL.AutoScrollMargin")));
			this.rotateDownButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("lL.AutoScrollMinSize")));
			this.rotateDownButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("lL.BackgroundImage")));
			this.rotateDownButton.ContinousEvents = true;
			this.rotateDownButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("lL.DisabledImage")));
			this.rotateDownButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("lL.Dock")));
			this.rotateDownButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("lL.DownImage")));
			this.rotateDownButton.Enabled = ((bool)(resources.GetObject("lL.Enabled")));
			this.rotateDownButton.EventInterval = 100;
			this.rotateDownButton.Font = ((System.Drawing.Font)(resources.GetObject("lL.Font")));
			this.rotateDownButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("lL.HoverImage")));
			this.rotateDownButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("lL.ImeMode")));
			this.rotateDownButton.Location = ((System.Drawing.Point)(resources.GetObject("lL.Location")));
			this.rotateDownButton.Name = "pageUp";
			this.rotateDownButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("lL.NormalImage")));
			this.rotateDownButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("lL.RightToLeft")));
			this.rotateDownButton.Size = ((System.Drawing.Size)(resources.GetObject("lL.Size")));
			this.rotateDownButton.TabIndex = ((int)(resources.GetObject("lL.TabIndex")));
			this.rotateDownButton.TabStop = false;
			this.toolTip.SetToolTip(this.rotateDownButton, resources.GetString("lL.ToolTip"));
			this.rotateDownButton.Visible = ((bool)(resources.GetObject("lL.Visible")));
			this.rotateDownButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.rotateDownButton_MouseClick);
			this.rotateDownButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.rotateDownButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.collapseButton.AccessibleDescription = resources.GetString("mL.AccessibleDescription");
			this.collapseButton.AccessibleName = resources.GetString("mL.AccessibleName");
			this.collapseButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("mL.Anchor")));
			this.collapseButton.AutoScroll = ((bool)(resources.GetObject("mL.AutoScroll")));
			this.collapseButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("mL.AutoScrollMargin")));
			this.collapseButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("mL.AutoScrollMinSize")));
			this.collapseButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("mL.BackgroundImage")));
			this.collapseButton.ContinousEvents = false;
			this.collapseButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("mL.DisabledImage")));
			this.collapseButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("mL.Dock")));
			this.collapseButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("mL.DownImage")));
			this.collapseButton.Enabled = ((bool)(resources.GetObject("mL.Enabled")));
			this.collapseButton.EventInterval = 100;
			this.collapseButton.Font = ((System.Drawing.Font)(resources.GetObject("mL.Font")));
			this.collapseButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("mL.HoverImage")));
			this.collapseButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("mL.ImeMode")));
			this.collapseButton.Location = ((System.Drawing.Point)(resources.GetObject("mL.Location")));
			this.collapseButton.Name = "restoreButton";
			this.collapseButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("mL.NormalImage")));
			this.collapseButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("mL.RightToLeft")));
			this.collapseButton.Size = ((System.Drawing.Size)(resources.GetObject("mL.Size")));
			this.collapseButton.TabIndex = ((int)(resources.GetObject("mL.TabIndex")));
			this.collapseButton.TabStop = false;
			this.toolTip.SetToolTip(this.collapseButton, resources.GetString("mL.ToolTip"));
			this.collapseButton.Visible = ((bool)(resources.GetObject("mL.Visible")));
			this.collapseButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.minimizeButton_MouseClick);
			this.collapseButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.minimizeButton.AccessibleDescription = resources.GetString("nL.AccessibleDescription");
			this.minimizeButton.AccessibleName = resources.GetString("nL.AccessibleName");
			this.minimizeButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("nL.Anchor")));
			this.minimizeButton.AutoScroll = ((bool)(resources.GetObject("nL.AutoScroll")));
			this.minimizeButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("nL.AutoScrollMargin")));
			this.minimizeButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("nL.AutoScrollMinSize")));
			this.minimizeButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("nL.BackgroundImage")));
			this.minimizeButton.ContinousEvents = false;
			this.minimizeButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("nL.DisabledImage")));
			this.minimizeButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("nL.Dock")));
			this.minimizeButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("nL.DownImage")));
			this.minimizeButton.Enabled = ((bool)(resources.GetObject("nL.Enabled")));
			this.minimizeButton.EventInterval = 100;
			this.minimizeButton.Font = ((System.Drawing.Font)(resources.GetObject("nL.Font")));
			this.minimizeButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("nL.HoverImage")));
			this.minimizeButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("nL.ImeMode")));
			this.minimizeButton.Location = ((System.Drawing.Point)(resources.GetObject("nL.Location")));
			this.minimizeButton.Name = "minimizeButton";
			this.minimizeButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("nL.NormalImage")));
			this.minimizeButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("nL.RightToLeft")));
			this.minimizeButton.Size = ((System.Drawing.Size)(resources.GetObject("nL.Size")));
			this.minimizeButton.TabIndex = ((int)(resources.GetObject("nL.TabIndex")));
			this.minimizeButton.TabStop = false;
			this.toolTip.SetToolTip(this.minimizeButton, resources.GetString("nL.ToolTip"));
			this.minimizeButton.Visible = ((bool)(resources.GetObject("nL.Visible")));
			this.minimizeButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.minimizeButton_MouseClick);
			this.minimizeButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.rotateUpButton.AccessibleDescription = resources.GetString("oL.AccessibleDescription");
			this.rotateUpButton.AccessibleName = resources.GetString("oL.AccessibleName");
			this.rotateUpButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("oL.Anchor")));
			this.rotateUpButton.AutoScroll = ((bool)(resources.GetObject("oL.AutoScroll")));
			this.rotateUpButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("oL.AutoScrollMargin")));
			this.rotateUpButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("oL.AutoScrollMinSize")));
			this.rotateUpButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("oL.BackgroundImage")));
			this.rotateUpButton.ContinousEvents = true;
			this.rotateUpButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("oL.DisabledImage")));
			this.rotateUpButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("oL.Dock")));
			this.rotateUpButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("oL.DownImage")));
			this.rotateUpButton.Enabled = ((bool)(resources.GetObject("oL.Enabled")));
			this.rotateUpButton.EventInterval = 100;
			this.rotateUpButton.Font = ((System.Drawing.Font)(resources.GetObject("oL.Font")));
			this.rotateUpButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("oL.HoverImage")));
			this.rotateUpButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("oL.ImeMode")));
			this.rotateUpButton.Location = ((System.Drawing.Point)(resources.GetObject("oL.Location")));
			this.rotateUpButton.Name = "pageDown";
			this.rotateUpButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("oL.NormalImage")));
			this.rotateUpButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("oL.RightToLeft")));
			this.rotateUpButton.Size = ((System.Drawing.Size)(resources.GetObject("oL.Size")));
			this.rotateUpButton.TabIndex = ((int)(resources.GetObject("oL.TabIndex")));
			this.rotateUpButton.TabStop = false;
			this.toolTip.SetToolTip(this.rotateUpButton, resources.GetString("oL.ToolTip"));
			this.rotateUpButton.Visible = ((bool)(resources.GetObject("oL.Visible")));
			this.rotateUpButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.rotateUpButton_MouseClick);
			this.rotateUpButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.rotateUpButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.moveUpButton.AccessibleDescription = resources.GetString("pL.AccessibleDescription");
			this.moveUpButton.AccessibleName = resources.GetString("pL.AccessibleName");
			this.moveUpButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("pL.Anchor")));
			this.moveUpButton.AutoScroll = ((bool)(resources.GetObject("pL.AutoScroll")));
			this.moveUpButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("pL.AutoScrollMargin")));
			this.moveUpButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("pL.AutoScrollMinSize")));
			this.moveUpButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("pL.BackgroundImage")));
			this.moveUpButton.ContinousEvents = true;
			this.moveUpButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("pL.DisabledImage")));
			this.moveUpButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("pL.Dock")));
			this.moveUpButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("pL.DownImage")));
			this.moveUpButton.Enabled = ((bool)(resources.GetObject("pL.Enabled")));
			this.moveUpButton.EventInterval = 100;
			this.moveUpButton.Font = ((System.Drawing.Font)(resources.GetObject("pL.Font")));
			this.moveUpButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("pL.HoverImage")));
			this.moveUpButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("pL.ImeMode")));
			this.moveUpButton.Location = ((System.Drawing.Point)(resources.GetObject("pL.Location")));
			this.moveUpButton.Name = "up";
			this.moveUpButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("pL.NormalImage")));
			this.moveUpButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("pL.RightToLeft")));
			this.moveUpButton.Size = ((System.Drawing.Size)(resources.GetObject("pL.Size")));
			this.moveUpButton.TabIndex = ((int)(resources.GetObject("pL.TabIndex")));
			this.moveUpButton.TabStop = false;
			this.toolTip.SetToolTip(this.moveUpButton, resources.GetString("pL.ToolTip"));
			this.moveUpButton.Visible = ((bool)(resources.GetObject("pL.Visible")));
			this.moveUpButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.moveUpButton_MouseClick);
			this.moveUpButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.moveUpButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.moveForwardButton.AccessibleDescription = resources.GetString("qL.AccessibleDescription");
			this.moveForwardButton.AccessibleName = resources.GetString("qL.AccessibleName");
			this.moveForwardButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("qL.Anchor")));
			this.moveForwardButton.AutoScroll = ((bool)(resources.GetObject("qL.AutoScroll")));
			this.moveForwardButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("qL.AutoScrollMargin")));
			this.moveForwardButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("qL.AutoScrollMinSize")));
			this.moveForwardButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("qL.BackgroundImage")));
			this.moveForwardButton.ContinousEvents = true;
			this.moveForwardButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("qL.DisabledImage")));
			this.moveForwardButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("qL.Dock")));
			this.moveForwardButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("qL.DownImage")));
			this.moveForwardButton.Enabled = ((bool)(resources.GetObject("qL.Enabled")));
			this.moveForwardButton.EventInterval = 100;
			this.moveForwardButton.Font = ((System.Drawing.Font)(resources.GetObject("qL.Font")));
			this.moveForwardButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("qL.HoverImage")));
			this.moveForwardButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("qL.ImeMode")));
			this.moveForwardButton.Location = ((System.Drawing.Point)(resources.GetObject("qL.Location")));
			this.moveForwardButton.Name = "down";
			this.moveForwardButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("qL.NormalImage")));
			this.moveForwardButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("qL.RightToLeft")));
			this.moveForwardButton.Size = ((System.Drawing.Size)(resources.GetObject("qL.Size")));
			this.moveForwardButton.TabIndex = ((int)(resources.GetObject("qL.TabIndex")));
			this.moveForwardButton.TabStop = false;
			this.toolTip.SetToolTip(this.moveForwardButton, resources.GetString("qL.ToolTip"));
			this.moveForwardButton.Visible = ((bool)(resources.GetObject("qL.Visible")));
			this.moveForwardButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.moveForwardButton_MouseClick);
			this.moveForwardButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.moveForwardButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.moveBackButton.AccessibleDescription = resources.GetString("rL.AccessibleDescription");
			this.moveBackButton.AccessibleName = resources.GetString("rL.AccessibleName");
			this.moveBackButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("rL.Anchor")));
			this.moveBackButton.AutoScroll = ((bool)(resources.GetObject("rL.AutoScroll")));
			this.moveBackButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("rL.AutoScrollMargin")));
			this.moveBackButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("rL.AutoScrollMinSize")));
			this.moveBackButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("rL.BackgroundImage")));
			this.moveBackButton.ContinousEvents = true;
			this.moveBackButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("rL.DisabledImage")));
			this.moveBackButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("rL.Dock")));
			this.moveBackButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("rL.DownImage")));
			this.moveBackButton.Enabled = ((bool)(resources.GetObject("rL.Enabled")));
			this.moveBackButton.EventInterval = 100;
			this.moveBackButton.Font = ((System.Drawing.Font)(resources.GetObject("rL.Font")));
			this.moveBackButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("rL.HoverImage")));
			this.moveBackButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("rL.ImeMode")));
			this.moveBackButton.Location = ((System.Drawing.Point)(resources.GetObject("rL.Location")));
			this.moveBackButton.Name = "pitchLeft";
			this.moveBackButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("rL.NormalImage")));
			this.moveBackButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("rL.RightToLeft")));
			this.moveBackButton.Size = ((System.Drawing.Size)(resources.GetObject("rL.Size")));
			this.moveBackButton.TabIndex = ((int)(resources.GetObject("rL.TabIndex")));
			this.moveBackButton.TabStop = false;
			this.toolTip.SetToolTip(this.moveBackButton, resources.GetString("rL.ToolTip"));
			this.moveBackButton.Visible = ((bool)(resources.GetObject("rL.Visible")));
			this.moveBackButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.moveBackButton_MouseClick);
			this.moveBackButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.moveBackButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.moveLeftButton.AccessibleDescription = resources.GetString("sL.AccessibleDescription");
			this.moveLeftButton.AccessibleName = resources.GetString("sL.AccessibleName");
			this.moveLeftButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("sL.Anchor")));
			this.moveLeftButton.AutoScroll = ((bool)(resources.GetObject("sL.AutoScroll")));
			this.moveLeftButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("sL.AutoScrollMargin")));
			this.moveLeftButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("sL.AutoScrollMinSize")));
			this.moveLeftButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("sL.BackgroundImage")));
			this.moveLeftButton.ContinousEvents = true;
			this.moveLeftButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("sL.DisabledImage")));
			this.moveLeftButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("sL.Dock")));
			this.moveLeftButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("sL.DownImage")));
			this.moveLeftButton.Enabled = ((bool)(resources.GetObject("sL.Enabled")));
			this.moveLeftButton.EventInterval = 100;
			this.moveLeftButton.Font = ((System.Drawing.Font)(resources.GetObject("sL.Font")));
			this.moveLeftButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("sL.HoverImage")));
			this.moveLeftButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("sL.ImeMode")));
			this.moveLeftButton.Location = ((System.Drawing.Point)(resources.GetObject("sL.Location")));
			this.moveLeftButton.Name = "pitchDown";
			this.moveLeftButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("sL.NormalImage")));
			this.moveLeftButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("sL.RightToLeft")));
			this.moveLeftButton.Size = ((System.Drawing.Size)(resources.GetObject("sL.Size")));
			this.moveLeftButton.TabIndex = ((int)(resources.GetObject("sL.TabIndex")));
			this.moveLeftButton.TabStop = false;
			this.toolTip.SetToolTip(this.moveLeftButton, resources.GetString("sL.ToolTip"));
			this.moveLeftButton.Visible = ((bool)(resources.GetObject("sL.Visible")));
			this.moveLeftButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.moveLeftButton_MouseClick);
			this.moveLeftButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.moveLeftButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.moveDownButton.AccessibleDescription = resources.GetString("tL.AccessibleDescription");
			this.moveDownButton.AccessibleName = resources.GetString("tL.AccessibleName");
			this.moveDownButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("tL.Anchor")));
			this.moveDownButton.AutoScroll = ((bool)(resources.GetObject("tL.AutoScroll")));
			this.moveDownButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("tL.AutoScrollMargin")));
			this.moveDownButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("tL.AutoScrollMinSize")));
			this.moveDownButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("tL.BackgroundImage")));
			this.moveDownButton.ContinousEvents = true;
			this.moveDownButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("tL.DisabledImage")));
			this.moveDownButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("tL.Dock")));
			this.moveDownButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("tL.DownImage")));
			this.moveDownButton.Enabled = ((bool)(resources.GetObject("tL.Enabled")));
			this.moveDownButton.EventInterval = 100;
			this.moveDownButton.Font = ((System.Drawing.Font)(resources.GetObject("tL.Font")));
			this.moveDownButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("tL.HoverImage")));
			this.moveDownButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("tL.ImeMode")));
			this.moveDownButton.Location = ((System.Drawing.Point)(resources.GetObject("tL.Location")));
			this.moveDownButton.Name = "rollCounterclockwise";
			this.moveDownButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("tL.NormalImage")));
			this.moveDownButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("tL.RightToLeft")));
			this.moveDownButton.Size = ((System.Drawing.Size)(resources.GetObject("tL.Size")));
			this.moveDownButton.TabIndex = ((int)(resources.GetObject("tL.TabIndex")));
			this.moveDownButton.TabStop = false;
			this.toolTip.SetToolTip(this.moveDownButton, resources.GetString("tL.ToolTip"));
			this.moveDownButton.Visible = ((bool)(resources.GetObject("tL.Visible")));
			this.moveDownButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.moveDownButton_MouseClick);
			this.moveDownButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.moveDownButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.moveRightButton.AccessibleDescription = resources.GetString("uL.AccessibleDescription");
			this.moveRightButton.AccessibleName = resources.GetString("uL.AccessibleName");
			this.moveRightButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("uL.Anchor")));
			this.moveRightButton.AutoScroll = ((bool)(resources.GetObject("uL.AutoScroll")));
			this.moveRightButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("uL.AutoScrollMargin")));
			this.moveRightButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("uL.AutoScrollMinSize")));
			this.moveRightButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("uL.BackgroundImage")));
			this.moveRightButton.ContinousEvents = true;
			this.moveRightButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("uL.DisabledImage")));
			this.moveRightButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("uL.Dock")));
			this.moveRightButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("uL.DownImage")));
			this.moveRightButton.Enabled = ((bool)(resources.GetObject("uL.Enabled")));
			this.moveRightButton.EventInterval = 100;
			this.moveRightButton.Font = ((System.Drawing.Font)(resources.GetObject("uL.Font")));
			this.moveRightButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("uL.HoverImage")));
			this.moveRightButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("uL.ImeMode")));
			this.moveRightButton.Location = ((System.Drawing.Point)(resources.GetObject("uL.Location")));
			this.moveRightButton.Name = "rollClockwise";
			this.moveRightButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("uL.NormalImage")));
			this.moveRightButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("uL.RightToLeft")));
			this.moveRightButton.Size = ((System.Drawing.Size)(resources.GetObject("uL.Size")));
			this.moveRightButton.TabIndex = ((int)(resources.GetObject("uL.TabIndex")));
			this.moveRightButton.TabStop = false;
			this.toolTip.SetToolTip(this.moveRightButton, resources.GetString("uL.ToolTip"));
			this.moveRightButton.Visible = ((bool)(resources.GetObject("uL.Visible")));
			this.moveRightButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.moveRightButton_MouseClick);
			this.moveRightButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.moveRightButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.rotateRightButton.AccessibleDescription = resources.GetString("vL.AccessibleDescription");
			this.rotateRightButton.AccessibleName = resources.GetString("vL.AccessibleName");
			this.rotateRightButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("vL.Anchor")));
			this.rotateRightButton.AutoScroll = ((bool)(resources.GetObject("vL.AutoScroll")));
			this.rotateRightButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("vL.AutoScrollMargin")));
			this.rotateRightButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("vL.AutoScrollMinSize")));
			this.rotateRightButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("vL.BackgroundImage")));
			this.rotateRightButton.ContinousEvents = true;
			this.rotateRightButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("vL.DisabledImage")));
			this.rotateRightButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("vL.Dock")));
			this.rotateRightButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("vL.DownImage")));
			this.rotateRightButton.Enabled = ((bool)(resources.GetObject("vL.Enabled")));
			this.rotateRightButton.EventInterval = 100;
			this.rotateRightButton.Font = ((System.Drawing.Font)(resources.GetObject("vL.Font")));
			this.rotateRightButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("vL.HoverImage")));
			this.rotateRightButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("vL.ImeMode")));
			this.rotateRightButton.Location = ((System.Drawing.Point)(resources.GetObject("vL.Location")));
			this.rotateRightButton.Name = "yawRight";
			this.rotateRightButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("vL.NormalImage")));
			this.rotateRightButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("vL.RightToLeft")));
			this.rotateRightButton.Size = ((System.Drawing.Size)(resources.GetObject("vL.Size")));
			this.rotateRightButton.TabIndex = ((int)(resources.GetObject("vL.TabIndex")));
			this.rotateRightButton.TabStop = false;
			this.toolTip.SetToolTip(this.rotateRightButton, resources.GetString("vL.ToolTip"));
			this.rotateRightButton.Visible = ((bool)(resources.GetObject("vL.Visible")));
			this.rotateRightButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.rotateRightButton_MouseClick);
			this.rotateRightButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.rotateRightButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.rotateLeftButton.AccessibleDescription = resources.GetString("wL.AccessibleDescription");
			this.rotateLeftButton.AccessibleName = resources.GetString("wL.AccessibleName");
			this.rotateLeftButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("wL.Anchor")));
			this.rotateLeftButton.AutoScroll = ((bool)(resources.GetObject("wL.AutoScroll")));
			this.rotateLeftButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("wL.AutoScrollMargin")));
			this.rotateLeftButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("wL.AutoScrollMinSize")));
			this.rotateLeftButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("wL.BackgroundImage")));
			this.rotateLeftButton.ContinousEvents = true;
			this.rotateLeftButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("wL.DisabledImage")));
			this.rotateLeftButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("wL.Dock")));
			this.rotateLeftButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("wL.DownImage")));
			this.rotateLeftButton.Enabled = ((bool)(resources.GetObject("wL.Enabled")));
			this.rotateLeftButton.EventInterval = 100;
			this.rotateLeftButton.Font = ((System.Drawing.Font)(resources.GetObject("wL.Font")));
			this.rotateLeftButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("wL.HoverImage")));
			this.rotateLeftButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("wL.ImeMode")));
			this.rotateLeftButton.Location = ((System.Drawing.Point)(resources.GetObject("wL.Location")));
			this.rotateLeftButton.Name = "yawLeft";
			this.rotateLeftButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("wL.NormalImage")));
			this.rotateLeftButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("wL.RightToLeft")));
			this.rotateLeftButton.Size = ((System.Drawing.Size)(resources.GetObject("wL.Size")));
			this.rotateLeftButton.TabIndex = ((int)(resources.GetObject("wL.TabIndex")));
			this.rotateLeftButton.TabStop = false;
			this.toolTip.SetToolTip(this.rotateLeftButton, resources.GetString("wL.ToolTip"));
			this.rotateLeftButton.Visible = ((bool)(resources.GetObject("wL.Visible")));
			this.rotateLeftButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.rotateLeftButton_MouseClick);
			this.rotateLeftButton.ActionDone += new System.EventHandler(this.positionButton_ActionDone);
			this.rotateLeftButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.restoreButton.AccessibleDescription = resources.GetString("rllcbtn.AccessibleDescription");
			this.restoreButton.AccessibleName = resources.GetString("rllcbtn.AccessibleName");
			this.restoreButton.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("rllcbtn.Anchor")));
			this.restoreButton.AutoScroll = ((bool)(resources.GetObject("rllcbtn.AutoScroll")));
			this.restoreButton.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("rllcbtn.AutoScrollMargin")));
			this.restoreButton.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("rllcbtn.AutoScrollMinSize")));
			this.restoreButton.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("rllcbtn.BackgroundImage")));
			this.restoreButton.ContinousEvents = false;
			this.restoreButton.DisabledImage = ((System.Drawing.Bitmap)(resources.GetObject("rllcbtn.DisabledImage")));
			this.restoreButton.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("rllcbtn.Dock")));
			this.restoreButton.DownImage = ((System.Drawing.Bitmap)(resources.GetObject("rllcbtn.DownImage")));
			this.restoreButton.Enabled = ((bool)(resources.GetObject("rllcbtn.Enabled")));
			this.restoreButton.EventInterval = 100;
			this.restoreButton.Font = ((System.Drawing.Font)(resources.GetObject("rllcbtn.Font")));
			this.restoreButton.HoverImage = ((System.Drawing.Bitmap)(resources.GetObject("rllcbtn.HoverImage")));
			this.restoreButton.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("rllcbtn.ImeMode")));
			this.restoreButton.Location = ((System.Drawing.Point)(resources.GetObject("rllcbtn.Location")));
			this.restoreButton.Name = "rllcbtn";
			this.restoreButton.NormalImage = ((System.Drawing.Bitmap)(resources.GetObject("rllcbtn.NormalImage")));
			this.restoreButton.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("rllcbtn.RightToLeft")));
			this.restoreButton.Size = ((System.Drawing.Size)(resources.GetObject("rllcbtn.Size")));
			this.restoreButton.TabIndex = ((int)(resources.GetObject("rllcbtn.TabIndex")));
			this.toolTip.SetToolTip(this.restoreButton, resources.GetString("rllcbtn.ToolTip"));
			this.restoreButton.Visible = ((bool)(resources.GetObject("rllcbtn.Visible")));
			this.restoreButton.MouseClick += new Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventHandler(this.restoreButton_MouseClick);
			this.restoreButton.ProcessingDialogKey += new System.Windows.Forms.KeyEventHandler(this.positionButton_ProcessingDialogKey);
			this.toolTip.ShowAlways = true;
			this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
			this.AccessibleName = resources.GetString("$this.AccessibleName");
			this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
			this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
			this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.Controls.Add(this.restoreButton);
			this.Controls.Add(this.rotateLeftButton);
			this.Controls.Add(this.rotateRightButton);
			this.Controls.Add(this.moveRightButton);
			this.Controls.Add(this.moveDownButton);
			this.Controls.Add(this.moveLeftButton);
			this.Controls.Add(this.moveBackButton);
			this.Controls.Add(this.moveForwardButton);
			this.Controls.Add(this.moveUpButton);
			this.Controls.Add(this.rotateUpButton);
			this.Controls.Add(this.minimizeButton);
			this.Controls.Add(this.collapseButton);
			this.Controls.Add(this.rotateDownButton);
			this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
			this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
			this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
			this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
			this.Name = "WalkthroughPanel";
			this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
			this.Size = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
			this.toolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
			this.ResumeLayout(false);
		}
		/// <summary>
		/// Central path for minimize state; both the Minimized setter and the minimize and restore
		/// button handlers come through here.
		/// </summary>
		private void SetMinimized(bool value)
		{
			// The early return makes repeated calls cheap and ensures that MinimizeChanged fires
			// only on a real state change.
			if (this.isMinimized == value)
			{
				return;
			}
			// The flag is stored first, because the height and visibility steps below read it.
			this.isMinimized = value;
			if (this.isMinimized)
			{
				// When minimized, the panel shrinks to exactly the restore button's height, which
				// is the only button left visible.
				this.Height = this.restoreButton.Height;
			}
			else
			{
				// When restored, the panel's height is taken from collapseButton.Height.
				this.Height = this.collapseButton.Height;
			}
			// restoreButton is visible only while the panel is minimized and every other button
			// only while it is not. Example: SetMinimized(true) shows restoreButton and hides the
			// other twelve.
			this.restoreButton.Visible = this.isMinimized;
			this.rotateLeftButton.Visible = !this.isMinimized;
			this.rotateRightButton.Visible = !this.isMinimized;
			this.moveRightButton.Visible = !this.isMinimized;
			this.moveDownButton.Visible = !this.isMinimized;
			this.moveLeftButton.Visible = !this.isMinimized;
			this.moveBackButton.Visible = !this.isMinimized;
			this.moveForwardButton.Visible = !this.isMinimized;
			this.moveUpButton.Visible = !this.isMinimized;
			this.rotateUpButton.Visible = !this.isMinimized;
			this.minimizeButton.Visible = !this.isMinimized;
			this.collapseButton.Visible = !this.isMinimized;
			this.rotateDownButton.Visible = !this.isMinimized;
			// Raised last, so handlers see the final height and visibility. The event carries no
			// state; handlers read Minimized.
			if (this.minimizeChanged != null)
			{
				this.minimizeChanged(this, new System.EventArgs());
			}
		}
		/// <summary>
		/// Also attached to collapseButton, so both buttons minimize the panel.
		/// </summary>
		private void minimizeButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			this.SetMinimized(true);
		}
		/// <summary>
		/// The only button that stays visible while minimized, and the only way back from the
		/// buttons alone.
		/// </summary>
		private void restoreButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			this.SetMinimized(false);
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged; if nobody has subscribed, the click has no
		/// effect.
		/// </summary>
		private void rotateDownButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.rotateViewDown != null)
			{
				this.rotateViewDown(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged to RotateViewUp subscribers, if there are any.
		/// </summary>
		private void rotateUpButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.rotateViewUp != null)
			{
				this.rotateViewUp(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged to MoveViewUp subscribers, if there are any.
		/// </summary>
		private void moveUpButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.moveViewUp != null)
			{
				this.moveViewUp(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged to MoveViewDown subscribers, if there are any.
		/// </summary>
		private void moveDownButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.moveViewDown != null)
			{
				this.moveViewDown(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged to MoveViewForward subscribers, if there are
		/// any.
		/// </summary>
		private void moveForwardButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.moveViewForward != null)
			{
				this.moveViewForward(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged to MoveViewBack subscribers, if there are any.
		/// </summary>
		private void moveBackButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.moveViewBack != null)
			{
				this.moveViewBack(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged to MoveViewLeft subscribers, if there are any.
		/// </summary>
		private void moveLeftButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.moveViewLeft != null)
			{
				this.moveViewLeft(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged to MoveViewRight subscribers, if there are
		/// any.
		/// </summary>
		private void moveRightButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.moveViewRight != null)
			{
				this.moveViewRight(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged to RotateViewLeft subscribers, if there are
		/// any.
		/// </summary>
		private void rotateLeftButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.rotateViewLeft != null)
			{
				this.rotateViewLeft(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Forwards the button's DeltaTime unchanged to RotateViewRight subscribers, if there are
		/// any.
		/// </summary>
		private void rotateRightButton_MouseClick(object sender, Brivelin.CyGUI.Controls.WalkthroughButton.MouseClickEventArgs e)
		{
			if (this.rotateViewRight != null)
			{
				this.rotateViewRight(this, e.DeltaTime);
			}
		}
		/// <summary>
		/// Shared by all ten movement buttons. It drops the button sender and the original args and
		/// raises ActionDone with the panel and a new EventArgs.
		/// </summary>
		private void positionButton_ActionDone(object sender, System.EventArgs e)
		{
			if (this.actionDone != null)
			{
				this.actionDone(this, new System.EventArgs());
			}
		}
		/// <summary>
		/// Shared by all thirteen buttons. Unlike ProcessDialogKey, it keeps the original sender
		/// and passes the same KeyEventArgs instance on to subscribers.
		/// </summary>
		private void positionButton_ProcessingDialogKey(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if (this.processingDialogKey != null)
			{
				this.processingDialogKey(sender, e);
			}
		}
		/// <summary>
		/// Signature of the ten Movement events: sender is the panel, and elapsedTime is the int
		/// DeltaTime taken from the button's click args.
		/// </summary>
		public delegate void MovementEventHandler(object sender, int elapsedTime);
	}
}
