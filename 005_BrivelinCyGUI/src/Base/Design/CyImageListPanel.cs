/*
 * Shows the images of an ImageList as a grid of equal cells and reports clicks by image index.
 * Init sets the list, margins, column count and starting selection, then sizes the control to fit
 * the grid; CellSize and ItemFromPoint use the same cell arithmetic as OnPaint, so hits match what
 * is drawn. The mouse handlers keep one hot index that is painted highlighted: it follows the
 * pointer and falls back to the selected index when the pointer leaves. Dragging an image out of
 * the panel is only possible while EnableDragDrop is set.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base.Design
{
	/// <summary>
	/// A drop-down panel that shows the images of an image list in a grid. The image under the
	/// mouse is highlighted; a click raises <see cref="ItemClick"/> with the image index.
	/// </summary>
	public class CyImageListPanel : Control
	{
		#region " Member Variables "

		private ImageList		_imageList;
		private int				_hMargin;
		private int				_vMargin;
		private int				_columns = 1;
		private int				_rows;
		private int				_selectedItem = -1;
		private int				_hotItem = -1;
		private bool			_enableDragDrop;
		private Point			_mouseDownPoint = Point.Empty;

		private Color			_backgroundColor = SystemColors.Window;
		private Color			_backgroundOverColor = SystemColors.Highlight;
		private Color			_hLinesColor = SystemColors.ControlDark;
		private Color			_vLinesColor = SystemColors.ControlDark;
		private Color			_borderColor = SystemColors.WindowFrame;

		/// <summary>
		/// Raised when an image of the grid is clicked.
		/// </summary>
		public event CyImageListPanelEventHandler ItemClick;

		#endregion

		#region " Constructor/Initialisation "

		/// <summary>
		/// A default contructor.
		/// </summary>
		public CyImageListPanel()
		{
			// Double buffering with user painting lets each Invalidate repaint the whole grid
			// without flicker.
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint, true);
		}

		/// <summary>
		/// Fills the grid with the images of the list: every cell is the image size plus the
		/// margins, the given number of columns wide; the panel takes the size of the grid.
		/// </summary>
		public void Init(ImageList imageList, int hMargin, int vMargin, int columns, int selectedItem)
		{
			_imageList = imageList;
			_hMargin = hMargin;
			_vMargin = vMargin;
			// At least one column is kept, so the row count and the index arithmetic below never
			// divide by zero.
			_columns = Math.Max(1, columns);
			_selectedItem = selectedItem;
			_hotItem = selectedItem;

			int count = (_imageList == null) ? 0 : _imageList.Images.Count;
			// The row count is rounded up, e.g. 10 images in 4 columns give (10 + 3) / 4 = 3 rows,
			// the last holding two images.
			_rows = (count + _columns - 1) / _columns;
			Size cell = CellSize;
			// The extra pixel fits the border that OnPaint draws at Width - 1 and Height - 1; an
			// empty list still gets one row of height.
			Size = new Size(_columns * cell.Width + 1, Math.Max(1, _rows) * cell.Height + 1);
			Invalidate();
		}

		#endregion

		#region " Properties "

		public Color BackgroundColor
		{
			get { return _backgroundColor; }
			set { _backgroundColor = value; Invalidate(); }
		}

		public Color BackgroundOverColor
		{
			get { return _backgroundOverColor; }
			set { _backgroundOverColor = value; Invalidate(); }
		}

		public Color HLinesColor
		{
			get { return _hLinesColor; }
			set { _hLinesColor = value; Invalidate(); }
		}

		public Color VLinesColor
		{
			get { return _vLinesColor; }
			set { _vLinesColor = value; Invalidate(); }
		}

		public Color BorderColor
		{
			get { return _borderColor; }
			set { _borderColor = value; Invalidate(); }
		}

		/// <summary>
		/// When set, an image can be dragged out of the panel.
		/// </summary>
		public bool EnableDragDrop
		{
			get { return _enableDragDrop; }
			set { _enableDragDrop = value; }
		}

		private Size CellSize
		{
			get
			{
				// Without a list, 16 by 16 is assumed; with 16 by 16 images and margins of 4 each
				// cell is 20 by 20.
				Size image = (_imageList == null) ? new Size(16, 16) : _imageList.ImageSize;
				return new Size(image.Width + _hMargin, image.Height + _vMargin);
			}
		}

		#endregion

		#region " Methods "

		private int ItemFromPoint(Point p)
		{
			if (_imageList == null)
			{
				return -1;
			}
			Size cell = CellSize;
			int column = p.X / cell.Width;
			int row = p.Y / cell.Height;
			// Integer division truncates toward zero, so a point at X = -5 would land in column 0;
			// the sign test rejects it.
			if (p.X < 0 || p.Y < 0 || column >= _columns || row >= _rows)
			{
				return -1;
			}
			int index = row * _columns + column;
			// Cells past the last image in the final row are empty, e.g. 10 images, 4 columns and
			// 20 by 20 cells: (50, 45) gives index 10 and so -1.
			return (index < _imageList.Images.Count) ? index : -1;
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			Size cell = CellSize;
			using (SolidBrush back = new SolidBrush(_backgroundColor))
			{
				g.FillRectangle(back, ClientRectangle);
			}
			if (_imageList != null)
			{
				for (int i = 0; i < _imageList.Images.Count; i++)
				{
					Rectangle r = new Rectangle((i % _columns) * cell.Width, (i / _columns) * cell.Height, cell.Width, cell.Height);
					if (i == _hotItem)
					{
						using (SolidBrush over = new SolidBrush(_backgroundOverColor))
						{
							g.FillRectangle(over, r);
						}
					}
					// Half of each margin is put before the image, which centres it in its cell.
					g.DrawImage(_imageList.Images[i], r.X + _hMargin / 2, r.Y + _vMargin / 2, _imageList.ImageSize.Width, _imageList.ImageSize.Height);
				}
			}
			using (Pen h = new Pen(_hLinesColor))
			{
				// Lines are drawn only between rows and between columns; the outer edge comes from
				// the border.
				for (int row = 1; row < _rows; row++)
				{
					g.DrawLine(h, 0, row * cell.Height, Width, row * cell.Height);
				}
			}
			using (Pen v = new Pen(_vLinesColor))
			{
				for (int column = 1; column < _columns; column++)
				{
					g.DrawLine(v, column * cell.Width, 0, column * cell.Width, Height);
				}
			}
			using (Pen border = new Pen(_borderColor))
			{
				g.DrawRectangle(border, 0, 0, Width - 1, Height - 1);
			}
			base.OnPaint(e);
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			int item = ItemFromPoint(e.Location);
			// A drag starts only after the left button has moved more than the system drag size
			// from where it went down, over an image; a plain click therefore still reaches
			// OnMouseUp.
			if (_enableDragDrop && e.Button == MouseButtons.Left && item >= 0 &&
				(Math.Abs(e.X - _mouseDownPoint.X) > SystemInformation.DragSize.Width ||
				 Math.Abs(e.Y - _mouseDownPoint.Y) > SystemInformation.DragSize.Height))
			{
				DoDragDrop(_imageList.Images[item], DragDropEffects.Copy);
				// During a drag the hot item is left as it is.
				return;
			}
			if (item != _hotItem)
			{
				_hotItem = item;
				Invalidate();
			}
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			// The highlight returns to the selected image so that it stays marked while the
			// pointer is outside.
			_hotItem = _selectedItem;
			Invalidate();
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			// Kept as the start point for the drag distance test in OnMouseMove.
			_mouseDownPoint = e.Location;
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			int item = ItemFromPoint(e.Location);
			// A release over an empty area or with another button changes nothing.
			if (e.Button == MouseButtons.Left && item >= 0)
			{
				_selectedItem = item;
				if (ItemClick != null)
				{
					ItemClick(this, new CyImageListPanelEventArgs(item));
				}
			}
		}

		#endregion
	}
}
