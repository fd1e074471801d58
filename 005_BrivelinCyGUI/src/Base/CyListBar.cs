/*
 * Shows the items of a collection as stacked tiles inside a scrollable control. Any insert, remove
 * or clear in the collection makes the bar lay out again. LayoutItems stores each item's Bounds in
 * unscrolled content coordinates and sizes the scroll area to fit. The mouse handlers find items
 * through GetItemAt, which undoes the scroll offset. They track the item under the pointer and
 * raise the item's Click and then the bar's ItemClick. OnPaint shifts by the same offset and picks
 * colours, border and image from each item's state.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Base
{
	/// <summary>
	/// A vertical bar of items, each an image above its text, as the list dialog shows its pages.
	/// A click with the select button raises ItemClick; the dialog then selects the item. Colours
	/// and border styles are set per item state.
	/// </summary>
	public class CyListBar : CyScrollableControl, ISupportInitialize
	{
		/// <summary>The items of the bar, in display order.</summary>
		public class CyListBarItemCollection : CollectionBase
		{
			private readonly CyListBar owner;
			internal CyListBarItemCollection(CyListBar owner) { this.owner = owner; }
			public CyListBarItem this[int index] { get { return (CyListBarItem)List[index]; } }
			public int Add(CyListBarItem item) { return List.Add(item); }
			public void AddRange(CyListBarItem[] items) { foreach (CyListBarItem item in items) List.Add(item); }
			/// <summary>
			/// An out-of-range index appends instead of throwing. For example, Insert(-1, item) on
			/// three items puts it at index 3.
			/// </summary>
			public void Insert(int index, CyListBarItem item) { List.Insert(index < 0 || index > Count ? Count : index, item); }
			public void Remove(CyListBarItem item) { List.Remove(item); }
			public bool Contains(CyListBarItem item) { return List.Contains(item); }
			public int IndexOf(CyListBarItem item) { return List.IndexOf(item); }
			/// <summary>
			/// Attaching the bar to the item lets the item's own setters re-layout or repaint this
			/// bar.
			/// </summary>
			protected override void OnInsertComplete(int index, object value) { ((CyListBarItem)value).ListBar = owner; owner.LayoutItems(); }
			/// <summary>
			/// The removed item is detached and also dropped from the selection, so SelectedItem
			/// never returns an item that has left the bar.
			/// </summary>
			protected override void OnRemoveComplete(int index, object value) { ((CyListBarItem)value).ListBar = null; owner.selected.Remove(value); owner.LayoutItems(); }
			protected override void OnClearComplete() { owner.selected.Clear(); owner.LayoutItems(); }
		}

		/// <summary>Border style of an item per state.</summary>
		public class ItemBorderStyleSet
		{
			public ButtonBorderStyle Normal { get; set; } = ButtonBorderStyle.None;
			public ButtonBorderStyle Focus { get; set; } = ButtonBorderStyle.Solid;
			public ButtonBorderStyle Selected { get; set; } = ButtonBorderStyle.Solid;
		}

		/// <summary>Colours of the items per state.</summary>
		public class ItemColorSet
		{
			public Color Background { get; set; } = Color.White;
			public Color BorderColor { get; set; } = Color.Black;
			public Color Divider { get; set; } = Color.Gray;
			public Color Text { get; set; } = Color.Black;
			public Color FocusBackground { get; set; } = SystemColors.ControlLight;
			public Color FocusBorder { get; set; } = SystemColors.ControlDark;
			public Color FocusText { get; set; } = Color.Black;
			public Color SelectedBackground { get; set; } = SystemColors.Highlight;
			public Color SelectedBorder { get; set; } = SystemColors.HotTrack;
			public Color SelectedText { get; set; } = SystemColors.HighlightText;
		}

		/// <summary>Space around each item.</summary>
		public class ItemPadding
		{
			public int Horizontal { get; set; } = 2;
			public int Vertical { get; set; } = 2;
		}

		private readonly CyListBarItemCollection items;
		/// <summary>
		/// Items in the order they were selected; SelectedItem returns the first.
		/// </summary>
		private readonly ArrayList selected = new ArrayList();
		/// <summary>
		/// The item under the mouse pointer, or null. It chooses the focus colours, border style
		/// and FocusImage in OnPaint.
		/// </summary>
		private CyListBarItem focusItem;
		private ImageList imageList;

		public CyListBar()
		{
			items = new CyListBarItemCollection(this);
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
			AutoScroll = true;
		}

		public event CyListBarItemClickEventHandler ItemClick;

		public CyListBarItemCollection Items { get { return items; } }
		public ImageList ImageList { get { return imageList; } set { imageList = value; LayoutItems(); } }
		public Color BorderColor { get; set; } = Color.Gray;
		public ButtonBorderStyle BorderStyle { get; set; } = ButtonBorderStyle.None;
		public ItemBorderStyleSet ItemBorderStyles { get; } = new ItemBorderStyleSet();
		public ItemColorSet ItemColors { get; } = new ItemColorSet();
		public new ItemPadding Padding { get; } = new ItemPadding();
		/// <summary>
		/// Checked in SelectItem: zero or less means no limit.
		/// </summary>
		public int MaxSelectedItems { get; set; } = 1;
		public MouseButtonType SelectButton { get; set; } = MouseButtonType.Left;
		public ListBarStyle Style { get; set; }
		public bool Theme { get; set; }
		public bool Toggle { get; set; }

		public void BeginInit() { }
		public void EndInit() { LayoutItems(); }

		/// <summary>The number of selected items.</summary>
		public int SelectedItems { get { return selected.Count; } }

		/// <summary>The first selected item, or null.</summary>
		public CyListBarItem SelectedItem()
		{
			return selected.Count > 0 ? (CyListBarItem)selected[0] : null;
		}

		public void SelectItem(CyListBarItem item)
		{
			if (item == null || !items.Contains(item)) return;
			// A full selection is cleared entirely, not trimmed. With the default of 1, selecting
			// an item replaces the previous one. Reselecting an already selected item in a full
			// list leaves it as the only one.
			if (MaxSelectedItems > 0 && selected.Count >= MaxSelectedItems) selected.Clear();
			if (!selected.Contains(item)) selected.Add(item);
			Invalidate();
		}

		public void ClearSelection()
		{
			selected.Clear();
			Invalidate();
		}

		public CyListBarItem GetItemAt(int x, int y)
		{
			// Item bounds are in content coordinates and AutoScrollPosition is zero or negative,
			// so subtracting it shifts the point into content space. For example, scrolled down 40
			// px gives AutoScrollPosition.Y = -40, and a click at y = 10 tests content y = 50.
			Point p = new Point(x - AutoScrollPosition.X, y - AutoScrollPosition.Y);
			foreach (CyListBarItem item in items)
				if (item.Bounds.Contains(p)) return item;
			return null;
		}

		/// <summary>Stacks the items top to bottom (left to right for a horizontal bar).</summary>
		internal void LayoutItems()
		{
			// pos walks down the bar from the top padding. across is the client width minus
			// padding on both sides, kept at least 1 where used.
			int pos = Padding.Vertical;
			int across = (Style == ListBarStyle.Vertical ? ClientSize.Width : ClientSize.Height) - 2 * Padding.Horizontal;
			foreach (CyListBarItem item in items)
			{
				Size imageSize = item.Image != null ? item.Image.Size : Size.Empty;
				int textHeight = TextRenderer.MeasureText(item.Text ?? "", Font, new Size(Math.Max(across, 1), 0), TextFormatFlags.WordBreak).Height;
				// Example with image height 32, text height 15 and padding 2: extent = 32 + 15 + 6
				// = 53. The first item sits at y = 2 and pos then becomes 2 + 53 + 2 = 57 for the
				// next. For a non-vertical style the items run left to right instead, each at
				// least its image width plus padding wide.
				int extent = imageSize.Height + textHeight + 3 * Padding.Vertical;
				item.Bounds = Style == ListBarStyle.Vertical
					? new Rectangle(Padding.Horizontal, pos, Math.Max(across, 1), extent)
					: new Rectangle(pos, Padding.Horizontal, Math.Max(extent, imageSize.Width + 2 * Padding.Horizontal), Math.Max(across, 1));
				pos += (Style == ListBarStyle.Vertical ? item.Bounds.Height : item.Bounds.Width) + Padding.Vertical;
			}
			// The scroll area covers every item along the stacking direction only.
			AutoScrollMinSize = Style == ListBarStyle.Vertical ? new Size(0, pos) : new Size(pos, 0);
			Invalidate();
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			LayoutItems();
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			CyListBarItem item = GetItemAt(e.X, e.Y);
			if (item != focusItem) { focusItem = item; Invalidate(); }
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			focusItem = null;
			Invalidate();
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			CyListBarItem item = GetItemAt(e.X, e.Y);
			// Releases over empty space, or with a button other than the select button, do
			// nothing.
			if (item == null || !IsSelectButton(e.Button)) return;
			// With Toggle, clicking a selected item deselects it. Otherwise the bar does not
			// select anything itself and leaves that to ItemClick handlers calling SelectItem. The
			// item's Click fires before the bar's ItemClick.
			if (Toggle && selected.Contains(item)) { selected.Remove(item); Invalidate(); }
			item.OnClick(EventArgs.Empty);
			if (ItemClick != null) ItemClick(this, new CyListBarItemClickEventArgs(item, e.Button));
		}

		private bool IsSelectButton(MouseButtons button)
		{
			switch (SelectButton)
			{
				case MouseButtonType.Left: return button == MouseButtons.Left;
				case MouseButtonType.Middle: return button == MouseButtons.Middle;
				case MouseButtonType.Right: return button == MouseButtons.Right;
				// Any other SelectButton value accepts every mouse button.
				default: return true;
			}
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			e.Graphics.Clear(BackColor);
			// Shifting by the scroll offset draws content-space bounds where they appear on
			// screen. The transform is reset before the outer border so that border stays on the
			// client edge.
			e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y);
			foreach (CyListBarItem item in items)
			{
				bool isSelected = selected.Contains(item);
				bool isFocus = item == focusItem;
				// Selected wins over focus, and focus over normal, for colours, border style and
				// image alike.
				Color back = isSelected ? ItemColors.SelectedBackground : isFocus ? ItemColors.FocusBackground : ItemColors.Background;
				Color fore = isSelected ? ItemColors.SelectedText : isFocus ? ItemColors.FocusText : ItemColors.Text;
				Color border = isSelected ? ItemColors.SelectedBorder : isFocus ? ItemColors.FocusBorder : ItemColors.BorderColor;
				// An item's own colors, when set, win over the bar's item colors.
				if (!item.BackColor.IsEmpty) back = item.BackColor;
				if (!item.ForeColor.IsEmpty) fore = item.ForeColor;
				ButtonBorderStyle borderStyle = isSelected ? ItemBorderStyles.Selected : isFocus ? ItemBorderStyles.Focus : ItemBorderStyles.Normal;
				Rectangle r = item.Bounds;
				using (Brush b = new SolidBrush(back)) e.Graphics.FillRectangle(b, r);
				if (borderStyle != ButtonBorderStyle.None)
					ControlPaint.DrawBorder(e.Graphics, r, border, borderStyle);
				Image image = isSelected && item.SelectedImage != null ? item.SelectedImage : isFocus && item.FocusImage != null ? item.FocusImage : item.Image;
				int y = r.Top + Padding.Vertical;
				if (image != null)
				{
					// The image is centred horizontally at the top of the tile. The text is
					// wrapped into the height left below it.
					e.Graphics.DrawImage(image, r.Left + (r.Width - image.Width) / 2, y, image.Width, image.Height);
					y += image.Height + Padding.Vertical;
				}
				TextRenderer.DrawText(e.Graphics, item.Text ?? "", Font, new Rectangle(r.Left, y, r.Width, r.Bottom - y), fore,
					TextFormatFlags.HorizontalCenter | TextFormatFlags.Top | TextFormatFlags.WordBreak);
			}
			e.Graphics.ResetTransform();
			if (BorderStyle != ButtonBorderStyle.None)
				ControlPaint.DrawBorder(e.Graphics, ClientRectangle, BorderColor, BorderStyle);
		}
	}
}
