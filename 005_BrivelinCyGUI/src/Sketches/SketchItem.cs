using System;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyMath;

namespace Brivelin.CyGUI.Sketches
{
	/// <summary>
	/// Represents an item of a sketch.
	/// </summary>
	public class SketchItem
	{
		/// <summary>
		/// The primitive to manage.
		/// </summary>
		private readonly SketchPrimitive element;

		/// <summary>
		/// The control associated with the primtive.
		/// </summary>
		private readonly Control control;

		/// <summary>
		/// The control's list index (e.g. of a <seealso cref="System.Windows.Forms.ComboBox"/> object); <c>-1</c> if the control
		/// does not have such a context.
		/// </summary>
		private int controlListIndex = -1;

		/// <summary>
		/// The position of the primitive.
		/// </summary>
		private Vector2 position = new Vector2();

		/// <summary>
		/// The size of the primitive.
		/// </summary>
		private Vector2 size = new Vector2();

		/// <summary>
		/// The text of the primitive.
		/// </summary>
		private string text;

		/// <summary>
		/// The color of the primitive.
		/// </summary>
		private Color color = Color.Transparent;

		/// <summary>
		/// The font of the primitive.
		/// </summary>
		private System.Drawing.Font font = new Font(ResourceHelper.GetString("Cambria"), 10, System.Drawing.FontStyle.Bold);

		/// <summary>
		/// An object that contains data to associate with this primitive.
		/// </summary>
		private object tag;

		/// <summary>
		/// The event that is fired when the primitive is clicked.
		/// </summary>
		private EventHandler ItemClickedEvent;

		/// <summary>
		/// Initializes a new instance of the <see cref="SketchItem"/> class.
		/// </summary>
		/// <param name="control">The control to manage.</param>
		/// <param name="position">The position of the item in display coordinates.</param>
		/// <param name="text">The text of the item.</param>
		public SketchItem(Control control, Vector2 position, string text)
		{
			// For these text items, control must be non-null, because its font is read below.
			this.control = control;
			this.position = position;
			this.text = text;

			// Assign default font of the control.
			this.font.Dispose();
			this.font = control.Font;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SketchItem"/> class.
		/// </summary>
		/// <param name="control">The control to manage.</param>
		/// <param name="position">The position of the item in display coordinates.</param>
		/// <param name="text">The text of the item.</param>
		/// <param name="fontSize">The size of the font used to display text in this sketch item.</param>
		public SketchItem(Control control, Vector2 position, string text, float fontSize)
			: this(control, position, text)
		{
			// Only the family name of the control's font is kept; the style falls back to regular.
			this.font = new Font(control.Font.Name, fontSize);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SketchItem"/> class.
		/// </summary>
		/// <param name="control">The control to manage.</param>
		/// <param name="position">The position of the item in display coordinates.</param>
		/// <param name="text">The text of the item.</param>
		/// <param name="font">The font used to display text in this sketch item.</param>
		public SketchItem(Control control, Vector2 position, string text, Font font)
			: this(control, position, text)
		{
			this.font = font;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SketchItem"/> class.
		/// </summary>
		/// <param name="control">The control to manage.</param>
		/// <param name="position">The position of the item in display coordinates.</param>
		/// <param name="text">The text of the item.</param>
		/// <param name="font">The font used to display text in this sketch item.</param>
		/// <param name="clr">The color of the primitive.</param>
		public SketchItem(Control control, Vector2 position, string text, Font font, Color clr)
			: this(control, position, text, font)
		{
			this.color = clr;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SketchItem"/> class.
		/// </summary>
		/// <param name="control">The control to manage.</param>
		/// <param name="position">The position of the item in display coordinates.</param>
		/// <param name="text">The text of the item.</param>
		/// <param name="size">The absolute size of the item.</param>
		/// <param name="clr">The color of the primitive.</param>
		public SketchItem(Control control, Vector2 position, string text, Vector2 size, Color clr)
				: this(control, position, text)
		{
			this.size = size;
			this.color = clr;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SketchItem"/> class.
		/// </summary>
		/// <param name="element">The primitive to manage.</param>
		/// <param name="control">The control associated with the primtive.</param>
		public SketchItem(SketchPrimitive element, Control control)
			: this(element, control, -1, null)
		{ 
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SketchItem"/> class.
		/// </summary>
		/// <param name="element">The primitive to manage.</param>
		/// <param name="control">The control associated with the primtive.</param>
		/// <param name="controlListIndex">The control's list index; <c>-1</c> if the control does not have such a context.</param>
		/// <param name="tag">An object that contains data to associate with this primitive (if no control is assigned).</param>
		public SketchItem(SketchPrimitive element, Control control, int controlListIndex, object tag)
		{
			this.element = element;
			this.control = control;
			this.controlListIndex = controlListIndex;
			this.tag = tag;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="SketchItem"/> class that is a copy of the specified object.
		/// </summary>
		/// <param name="sourceItem">The item to copy.</param>
		public SketchItem(SketchItem sourceItem)
		{
			// The element is deep-cloned, so the copy can be changed or disposed without affecting
			// the source. The control and tag are shared by reference.
			if (sourceItem.element != null)
				this.element = (SketchPrimitive)sourceItem.Element.Clone();

			this.control = sourceItem.Control;
			this.controlListIndex = sourceItem.ControlListIndex;
			this.tag = sourceItem.tag;

			this.position = (Vector2)sourceItem.Position.Clone();
			this.size = (Vector2)sourceItem.Size.Clone();
			this.text = sourceItem.Text;
			// The font is cloned because the Font setter disposes the old font; sharing it would
			// let one item dispose another item's font.
			this.font = (System.Drawing.Font)sourceItem.Font.Clone();
			this.color = sourceItem.Color;
		}

		#region Event handling

		/// <summary>
		/// Event that is fired when the item is clicked.
		/// </summary>	
		public event EventHandler ItemClicked
		{
			// Handlers are combined by hand into the private delegate that FireClickedEvent
			// invokes.
			add { this.ItemClickedEvent = (EventHandler)System.Delegate.Combine(this.ItemClickedEvent, value); }
			remove { this.ItemClickedEvent = (EventHandler)System.Delegate.Remove(this.ItemClickedEvent, value); }
		}

		/// <summary>
		/// Emits the <seealso cref="ItemClicked"/> event.
		/// </summary>
		protected internal void FireClickedEvent()
		{
			// Handlers receive null event args, not EventArgs.Empty.
			if (this.ItemClickedEvent != null) this.ItemClickedEvent(this, null);
		}
		#endregion

		#region Properties

		/// <summary>
		/// The control managed by this item.
		/// </summary>
		public Control Control
		{
			get { return this.control; }
		}

		/// <summary>
		/// The primitive managed by this item.
		/// </summary>
		public SketchPrimitive Element
		{
			get { return this.element; }
		}

		/// <summary>
		/// Gets or sets the position of the item.
		/// </summary>
		public Vector2 Position
		{
			get { return this.position; }
			set { this.position = value; }
		}

		/// <summary>
		/// Gets or sets the absolute size of the item.
		/// </summary>
		public Vector2 Size
		{
			get { return this.size; }
			set { this.size = value; }
		}

		/// <summary>
		/// Gets or sets the font of the <see cref="SketchItem"/> object.
		/// </summary>
		public Font Font
		{
			get { return this.font; }
			set 
			{ 
				// The font being replaced is disposed, so a font passed to a constructor or setter
				// must not be used elsewhere afterwards.
				if (this.font != null && (this.control == null || this.font != this.control.Font)) this.font.Dispose();
				this.font = value; 
			}
		}

		/// <summary>
		/// Gets or sets the color of the <see cref="SketchItem"/> object.
		/// </summary>
		public Color Color
		{
			get { return this.color; }
			set { this.color = value; }
		}

		/// <summary>
		/// Gets or sets the text of the <see cref="SketchItem"/> object.
		/// </summary>
		public string Text
		{
			get { return this.text; }
			set 
			{ 
				// The text of the item is replaced by the new value.
				this.text = value; 
			}
		}

		/// <summary>
		/// Gets or sets the control's list index (e.g. of a <seealso cref="System.Windows.Forms.ComboBox"/> object); <c>-1</c> if the control
		/// does not have such a context.
		/// </summary>
		public int ControlListIndex 
		{ 
			get { return this.controlListIndex; }
			set { this.controlListIndex = value; }
		}

		/// <summary>
		/// Gets or sets the selected index of a <seealso cref="System.Windows.Forms.ComboBox"/> object; <c>-1</c> if the control
		/// does not have such a context.
		/// </summary>
		public int ControlSelectedIndex
		{
			get 
			{
				// For anything other than a ComboBox, reading gives -1 and writing does nothing.
				var cb = this.control as System.Windows.Forms.ComboBox;
				if (cb == null) return -1;

				return cb.SelectedIndex; 
			}
			set 
			{
				var cb = this.control as System.Windows.Forms.ComboBox;
				if (cb != null) cb.SelectedIndex = value;
			}
		}

		/// <summary>
		/// An object that contains data to associate with this item.
		/// </summary>
		public object Tag 
		{ 
			get { return this.tag; }
			set { this.tag = value; }
		}

		#endregion
	}
}
