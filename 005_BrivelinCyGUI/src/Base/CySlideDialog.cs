using System;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// A tool window that slides out from one edge of its owner dialog and back in. Each timer tick
	/// grows (or shrinks) it by the given fraction of its full extent.
	/// </summary>
	public class CySlideDialog : Form
	{
		public enum SlideDirectionType
		{
			Left,
			Right,
			Top,
			Bottom
		}

		private readonly Form owner;
		private readonly float step;
		private readonly Timer timer = new Timer();
		private SlideDirectionType slideDirection = SlideDirectionType.Right;
		private bool expanded;
		private bool expanding;
		private float progress;
		private Size fullSize;

		public CySlideDialog() : this(null, 0.1F)
		{
		}

		public CySlideDialog(Form owner, float step)
		{
			this.owner = owner;
			this.step = step > 0F && step <= 1F ? step : 1F;
			FormBorderStyle = FormBorderStyle.SizableToolWindow;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			timer.Interval = 15;
			timer.Tick += new EventHandler(OnTimerTick);
		}

		public SlideDirectionType SlideDirection
		{
			get { return slideDirection; }
			set { slideDirection = value; }
		}

		/// <summary>True once the window has slid out fully.</summary>
		public bool IsExpanded
		{
			get { return expanded; }
		}

		/// <summary>Slides the window out when it is in, and in when it is out.</summary>
		public void Slide()
		{
			if (timer.Enabled)
				return;
			expanding = !expanded;
			if (expanding)
			{
				if (fullSize.IsEmpty)
					fullSize = Size;
				progress = 0F;
				if (owner != null && !Visible)
					Show(owner);
				else if (!Visible)
					Show();
			}
			else
				progress = 1F;
			timer.Start();
		}

		private void OnTimerTick(object sender, EventArgs e)
		{
			progress += expanding ? step : -step;
			if (progress >= 1F || progress <= 0F)
			{
				timer.Stop();
				progress = Math.Max(0F, Math.Min(1F, progress));
				expanded = expanding;
			}
			PlaceBesideOwner();
			if (!expanding && progress <= 0F)
				Hide();
		}

		/// <summary>Puts the window against the owner's edge, at the current part of its full size.</summary>
		private void PlaceBesideOwner()
		{
			Rectangle o = owner != null ? owner.Bounds : new Rectangle(Location, Size.Empty);
			int w = Math.Max(1, (int)(fullSize.Width * progress));
			int h = Math.Max(1, (int)(fullSize.Height * progress));
			switch (slideDirection)
			{
				case SlideDirectionType.Right:
					Bounds = new Rectangle(o.Right, o.Top, w, fullSize.Height);
					break;
				case SlideDirectionType.Left:
					Bounds = new Rectangle(o.Left - w, o.Top, w, fullSize.Height);
					break;
				case SlideDirectionType.Bottom:
					Bounds = new Rectangle(o.Left, o.Bottom, fullSize.Width, h);
					break;
				default:
					Bounds = new Rectangle(o.Left, o.Top - h, fullSize.Width, h);
					break;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				timer.Dispose();
			base.Dispose(disposing);
		}
	}
}
