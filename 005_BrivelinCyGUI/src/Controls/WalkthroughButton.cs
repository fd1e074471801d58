using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.PrilaZo.Win32;
using ElapsedEventArgs = System.Timers.ElapsedEventArgs;
using Timer = System.Timers.Timer;

namespace Brivelin.CyGUI.Controls
{
	/// <summary>
	/// A flyby button supporting three different state images.
	/// </summary>
	public class WalkthroughButton : UserControl
	{
		#region EventArgs class

		/// <summary>
		/// Argument for the MouseClickEventHandler.
		/// </summary>
		public class MouseClickEventArgs : EventArgs
		{
			#region Construction

			/// <summary>
			/// Initializes a new instance of the MouseClickEventArgs class.
			/// </summary>
			/// <param name="deltaTime">Time difference in millseconds since last call of the event.</param>
			public MouseClickEventArgs(int deltaTime)
			{
				// Milliseconds elapsed between mouse down or the previous repeat and this event.
				this.deltaTime = deltaTime;
			}
			#endregion

			#region Public properties

			/// <summary>
			/// Returns the timespan which passed by since the last call of this event.
			/// </summary>
			public int DeltaTime
			{
				get
				{
					return this.deltaTime;
				}
			}

			#endregion

			#region Class-local data

			/// <summary>
			/// Last call time.
			/// </summary>
			private int deltaTime;

			#endregion
		}
		#endregion

		#region Construction

		/// <summary>
		/// Initializes a new instance of the WalkthroughButton class.
		/// </summary>
		public WalkthroughButton()
		{
			this.InitializeComponent();

			// Painting happens only in OnChangeImage; double buffering prevents flicker when
			// images swap.
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
			UpdateStyles();
		}
		#endregion

		#region Public properties

		/// <summary>
		/// Unpressed image state.
		/// </summary>
		[
		Category("State Images"),
		Description("This bitmap is displayed in normal, unpressed state.")
		]
		public Bitmap NormalImage
		{
			get
			{ 
				return(this.normalImage);
			}
			set
			{
				this.normalImage = value;
			}
		}

		/// <summary>
		/// Hover image state.
		/// </summary>
		[
		Category("State Images"),
		Description("This bitmap is displayed in hovered state.")
		]
		public Bitmap HoverImage
		{
			get
			{
				return(this.hoverImage);
			}
			set
			{
				this.hoverImage = value;
			}
		}

		/// <summary>
		/// Push image state.
		/// </summary>
		[
		Category("State Images"),
		Description("This bitmap is displayed when the button is down.")
		]
		public Bitmap DownImage
		{
			get
			{
				return(this.downImage);
			}
			set
			{
				this.downImage = value;
			}
		}

		/// <summary>
		/// Disabled image state.
		/// </summary>
		[
		Category("State Images"),
		Description("This bitmap is displayed when the button is disabled.")
		]
		public Bitmap DisabledImage
		{
			get
			{ 
				return(this.disabledImage);
			}
			set
			{
				this.disabledImage = value;
			}
		}

		/// <summary>
		/// Gets or sets whether to send event continously.
		/// </summary>
		[
		Category("Misc"), 
		Description("This control keeps sending MouseClick events while the button is pressed.")
		]
		public bool ContinousEvents
		{ 
			get
			{ 
				return(this.continousEvents);
			}
			set
			{
				this.continousEvents= value;
			}
		}

		/// <summary>
		/// Gets or sets the interval in which continuous events appear in milliseconds.
		/// </summary>
		[Category("Misc"), Description("Interval of the continuos MouseClick events in milliseconds.")]
		public int EventInterval
		{
			get
			{
				return this.eventInterval; 
			}
			set
			{ 
				this.eventInterval = value; 
				// Also updates the live timer. The timer's interval is never set from
				// eventInterval at startup, so the 100 ms default takes effect only after this
				// setter runs.
				this.timer.Interval = value;
			}
		}

		#endregion

		#region Public events

		/// <summary>
		/// Defines a delegate for the MouseClick event.
		/// </summary>
		public delegate void MouseClickEventHandler(object sender, MouseClickEventArgs e);

		/// <summary>
		/// Gets fired when the user pressed and released the mouse button ontop of the button.
		/// </summary>
		public event MouseClickEventHandler MouseClick;

		/// <summary>
		/// Gets fired when the user is finished performing an action.
		/// </summary>
		public event EventHandler ActionDone;

		/// <summary>
		/// This event is called when the control has to process dialogue keys in the 
		/// course of pressing tab or mnemonic keys.
		/// </summary>
		public event KeyEventHandler ProcessingDialogKey;
		#endregion

		#region Protected methods

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing) 
			{
				if(this.components != null)
				{
					this.components.Dispose();
				}
				this.timer.Dispose();
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// Passes the keypress to the parent.
		/// </summary>
		protected override bool ProcessDialogKey(Keys keyData)
		{ 
			// Fire Event
			if (this.ProcessingDialogKey != null)
				this.ProcessingDialogKey(this, new KeyEventArgs(keyData));

			// The base implementation continues normal dialog-key processing, which hands the
			// key on to the parent.
			return base.ProcessDialogKey(keyData);
		}
		#endregion

		#region Private methods

		/// <summary>
		/// Sets up the component.
		/// </summary>
		private void InitializeComponent()
		{
			// 
			// timer
			// 
			this.timer = new Timer();
			((System.ComponentModel.ISupportInitialize)(this.timer)).BeginInit();
			this.SuspendLayout();
			this.timer.AutoReset = false;
			this.timer.SynchronizingObject = this;
			this.timer.Elapsed += new System.Timers.ElapsedEventHandler(this.OnTimerTick);
			// 
			// Button
			//
			this.Name = "WalkthroughButton";
			this.Size = new System.Drawing.Size(32, 32);
			this.MouseDown += new MouseEventHandler(this.OnButtonDown);
			this.MouseMove += new MouseEventHandler(this.OnMouseMove);
			this.MouseEnter += new EventHandler(this.OnMouseEnter);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.OnChangeImage);
			this.MouseLeave += new EventHandler(this.OnMouseLeave);
			this.MouseUp += new MouseEventHandler(this.OnMouseUp);
			this.EnabledChanged += new EventHandler(this.OnEnabledChanged);
			//
			((System.ComponentModel.ISupportInitialize)(this.timer)).EndInit();
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Changes the bitmap depending on the mouse state.
		/// </summary>
		private void OnChangeImage(object sender, PaintEventArgs e)
		{
			Bitmap bitmap = null;

			// Select the image.
			if (!this.Enabled)
				bitmap = this.disabledImage;
			else
			{
				// The pressed image needs both hover and a held left button; dragging out while
				// held shows the normal image.
				if(this.m_hovered && Control.MouseButtons == MouseButtons.Left)
				{
					bitmap = this.downImage;
				}
				else
				{
					if(this.m_hovered)
						bitmap = this.hoverImage;
					else
						bitmap = this.normalImage;
				}
			}

			// Draw the element.
			if(bitmap != null)
				e.Graphics.DrawImageUnscaled(bitmap, 0, 0);
		}

		/// <summary>
		/// Handles MouseDown-events.
		/// </summary>
		private void OnButtonDown(object sender, MouseEventArgs e)
		{
			if (!this.Enabled)
				return;

			if(e.Button == MouseButtons.Left)
			{
				this.Invalidate();

				// Start continuous event timer.
				if( MouseClick != null && this.continousEvents)
				{
					this.timer.Enabled = true;
				}

				this.m_lastCallTime = WinMMAPI.timeGetTime();
				// Capture makes MouseUp arrive here even when the button is released outside the
				// control.
				this.Capture = true;
			}
		}

		/// <summary>
		/// Handles MouseUp-events.
		/// </summary>
		private void OnMouseUp(object sender, MouseEventArgs e)
		{
			if (!this.Enabled)
				return;

			if(e.Button == MouseButtons.Left)
			{
				uint clickTime = WinMMAPI.timeGetTime();

				// Full click.
				if(this.MouseClick != null)
				{
					Rectangle area = ClientRectangle;

					// In continuous mode the release fires no extra click, since the timer already
					// delivered the repeats. A plain click counts only when released inside the
					// control.
					if(area.Contains(e.X, e.Y) && !this.continousEvents)
					{
						// Unsigned subtraction stays correct if timeGetTime wraps around, e.g. 5 -
						// 4294967291 = 10.
						MouseClick(this, new MouseClickEventArgs((int)(clickTime - this.m_lastCallTime)));
					}
				}

				this.Invalidate();

				// Stop continuous event timer.
				if(MouseClick != null && this.continousEvents)
				{
					this.timer.Enabled = false;
				}

				this.m_lastCallTime = 0;

				if( this.ActionDone != null )
				{
					// Raised on every left release, whether or not a click fired, so listeners can
					// finish a repeated action.
					this.ActionDone(this, new EventArgs());
				}

				this.Capture = false;
			}
		}

		/// <summary>
		/// Handles MouseEnter-events.
		/// </summary>
		private void OnMouseEnter(object sender, EventArgs e)
		{
			if (!this.Enabled)
				return;

			this.m_hovered = true;
			this.Invalidate();
		}

		/// <summary>
		/// Handles MouseLeave-events.
		/// </summary>
		private void OnMouseLeave(object sender, EventArgs e)
		{
			this.m_hovered = false;
			this.Invalidate();
		}

		private void OnMouseMove(object sender, MouseEventArgs e)
		{
			if (!this.Enabled)
				return;
		}

		/// <summary>
		/// Handles enabled state changes.
		/// </summary>
		private void OnEnabledChanged(object sender, System.EventArgs e)
		{
			this.Invalidate();
		}

		/// <summary>
		/// Handles timer-events.
		/// </summary>
		private void OnTimerTick(object sender, ElapsedEventArgs e)
		{
			// There are mouse click event handlers ==> Send an event to all.
			if(MouseClick != null)
			{
				// Continuous events ==> Don't allow reentrant code ==> The user can stop the program within the callback!
				if(this.continousEvents && !this.m_callBlocked)
				{
					// The handler may pump messages; this flag stops a nested tick from firing
					// MouseClick again.
					this.m_callBlocked = true;

					// Compute time difference.
					uint clickTime = WinMMAPI.timeGetTime();
					// The first repeat reports the time since mouse down, later ones the time
					// since the previous repeat, e.g. 100, 100, ...
					MouseClick(this, new MouseClickEventArgs((int)(clickTime - this.m_lastCallTime)));
					this.m_lastCallTime = clickTime;

					// Reenable the timer while the mouse is still captured.
					if(this.Capture)
						this.timer.Start();

					// Cleared after the handler returns so the next tick can fire. If the handler
					// throws, it stays set and repeats stop.
					this.m_callBlocked = false;
				}
			}
		}
		#endregion
		#region Local data

		/// <summary>
		/// Normal bitmap.
		/// </summary>
		private Bitmap normalImage;

		/// <summary>
		/// Hovered bitmap.
		/// </summary>
		private Bitmap hoverImage;

		/// <summary>
		/// Push bitmap.
		/// </summary>
		private Bitmap downImage;

		/// <summary>
		/// Disabled bitmap.
		/// </summary>
		private Bitmap disabledImage;

		/// <summary>
		/// Continuous events?
		/// </summary>
		private bool continousEvents = false;

		/// <summary>
		/// Interval of the continuous events.
		/// </summary>
		private int eventInterval = 100;

		/// <summary>
		/// Mouse hovered upon button?
		/// </summary>
		private bool m_hovered;

		/// <summary>
		/// Mouse click time.
		/// </summary>
		private uint m_lastCallTime;

		/// <summary>
		/// Timer used for continuous events.
		/// </summary>
		private Timer timer;

		/// <summary>
		/// Blocks reentrant calls of the mouse click event for continous events.
		/// </summary>
		private bool m_callBlocked = false;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		#endregion
	}
}
