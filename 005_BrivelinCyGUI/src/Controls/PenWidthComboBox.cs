/*
 * Backs a combo box where the user picks a pen width from preset values or types one in. The
 * PenWidth setter selects the preset equal to the value, or else clears the selection and shows
 * the number as text. While it does this, the applyingValue flag is set so that the selection
 * change does not raise PenWidthChanged. A user's pick (OnSelectedIndexChanged) or typed text
 * (OnTextUpdate through UpdateText) stores the new width and raises PenWidthChanged with the old
 * and new values. Widths below 0.01 are raised to 0.01 on every path that stores a width.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using Brivelin.PrilaZo;

namespace Brivelin.CyGUI.Controls
{
	/// <summary>
	/// Represents the the PenWidthComboBox class.
	/// </summary>
	[ToolboxItem(true)]
	[DefaultEvent("PenWidthChanged")]
	public class PenWidthComboBox : ComboBox
	{
		/// <summary>
		/// Pairs the text shown in the list with its width, and ToString returns that text so the
		/// combo box displays it.
		/// </summary>
		private class Pair
		{
			private readonly string text;
			private readonly float value;
			public Pair(string text, float value) {this.text = text; this.value = value;}

			public override string ToString()
			{
				return this.text;
			}

			public float Value
			{
				get{return this.value;}
			}
		}

		#region Members
		private float penWidth;
		/// <summary>
		/// Set only while the PenWidth setter changes the selection or text, so
		/// OnSelectedIndexChanged skips raising the event for those changes.
		/// </summary>
		private bool applyingValue;
		private PenWidthChangedEventHandler penWidthChanged;
		/// <summary>
		/// The constructor replaces this with the current culture's decimal separator, which
		/// UpdateText uses as the one separator for typed text.
		/// </summary>
		private readonly string groupSeparator = ".";
		#endregion

		#region Construction
		/// <summary>
		/// Initializes a new instance of the <see cref="PenWidthComboBox"/> class.
		/// </summary>
		public PenWidthComboBox()
		{
			this.DropDownStyle = ComboBoxStyle.DropDown;
			// The localized first entry stands for 0.01, the same floor that PenWidth and
			// UpdateText clamp to.
			this.Items.Add(new Pair(ResourceHelper.GetString("Pen.Thinner"), 0.01f));
			this.Items.Add(new Pair("0.13", 0.13f));
			this.Items.Add(new Pair("0.18", 0.18f));
			this.Items.Add(new Pair("0.25", 0.25f));
			this.Items.Add(new Pair("0.35", 0.35f));
			this.Items.Add(new Pair("0.50", 0.50f));
			this.Items.Add(new Pair("0.70", 0.70f));
			this.Items.Add(new Pair("1.00", 1f));
			this.Items.Add(new Pair("1.40", 1.4f));
			this.Items.Add(new Pair("2.00", 2f));
			this.groupSeparator = Application.CurrentCulture.NumberFormat.NumberDecimalSeparator;
		}
		#endregion

		#region Events
		/// <summary>
		/// Occurs when the user changed the pen width.
		/// </summary>
		[Description("Occurs when the user changed the pen width.")]
		public event PenWidthChangedEventHandler PenWidthChanged
		{
			add
			{
				PenWidthChangedEventHandler priorHandler;
				PenWidthChangedEventHandler lockedNewValue;
				// Retries until CompareExchange finds the field unchanged since it was read, so
				// concurrent subscriptions do not overwrite each other; remove works the same way.
				do{priorHandler=this.penWidthChanged;lockedNewValue=(PenWidthChangedEventHandler) Delegate.Combine(priorHandler, value);}
				while (priorHandler != System.Threading.Interlocked.CompareExchange(ref this.penWidthChanged, lockedNewValue, priorHandler));
			}

			remove
			{
				PenWidthChangedEventHandler priorHandler;
				PenWidthChangedEventHandler lockedNewValue;
				do{priorHandler=this.penWidthChanged;lockedNewValue=(PenWidthChangedEventHandler) Delegate.Remove(priorHandler, value);}
				while (priorHandler != System.Threading.Interlocked.CompareExchange(ref this.penWidthChanged, lockedNewValue, priorHandler));
			}
		}
		#endregion

		#region Property accessor
		/// <summary>
		/// Gets or sets the pen width.
		/// </summary>
		public float PenWidth
		{
			get
			{
				return this.penWidth;
			}
			set
			{
				this.penWidth = value;
				if (this.penWidth < 0.01f)
					this.penWidth = 0.01f;

				for (int i=0;i<this.Items.Count;i++)
				{
					Pair item = Items[i] as Pair;
					if (item!=null)
					{
						// Compares floats exactly: 0.35f selects the 0.35 preset, while 0.3f
						// matches no preset and falls through to the free-text path below.
						if (item.Value==this.penWidth)
						{
							this.applyingValue = true;
							this.SelectedIndex = i;
							this.applyingValue = false;
							return;
						}
					}
				}

				this.applyingValue = true;
				this.SelectedIndex = -1;
				// Formats with two decimals in the current culture, so 0.3 is shown as 0.30 or
				// 0,30.
				this.Text = string.Format("{0:f2}", this.penWidth);
				this.applyingValue = false;
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Fires the <see cref="PenWidthComboBox.PenWidthChanged"/> event.
		/// </summary>
		/// <param name="e">A <see cref="PenWidthChangedEventArgs"/> that contains the event data.</param>
		protected virtual void FirePenWidthChanged(PenWidthChangedEventArgs e)
		{
			if(this.penWidthChanged!=null){this.penWidthChanged(this, e);}
		}
		#endregion

		#region Event Handling
		/// <summary>
		/// Raises the <see cref="ComboBox.SelectedIndexChanged"/> event.
		/// </summary>
		/// <param name="e">An <see cref="EventArgs"/> that contains the event data.</param>
		protected override void OnSelectedIndexChanged(EventArgs e)
		{
			base.OnSelectedIndexChanged (e);
			if (this.applyingValue)
				return;

			if (this.SelectedIndex>=0)
			{
				Pair item = Items[this.SelectedIndex] as Pair;
				if (item!=null)
				{
					float oldVal = this.penWidth;
					this.penWidth = item.Value;
					FirePenWidthChanged(new PenWidthChangedEventArgs(oldVal, this.penWidth));
				}
			}
		}

		/// <summary>
		/// Raises the <see cref="ComboBox.TextUpdate"/> event.
		/// </summary>
		/// <param name="e">An <see cref="EventArgs"/> that contains the event data.</param>
		protected override void OnTextUpdate(EventArgs e)
		{
			base.OnTextUpdate (e);

			float oldVal = this.penWidth;
			// UpdateText stores the parsed width itself and returns true only on success, which is
			// why the old value is read first.
			if (this.UpdateText())
				FirePenWidthChanged(new PenWidthChangedEventArgs(oldVal, this.penWidth));
		}

		/// <summary>
		/// Raises the <see cref="Control.KeyDown"/> event.
		/// </summary>
		/// <param name="e">A <see cref="KeyEventArgs"/> that contains the event data.</param>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown (e);

			// Any key not in the list, such as a letter or minus sign, is suppressed and never
			// reaches the text.
			if (!IsKeyAllowed(e.KeyCode))
				e.SuppressKeyPress = true;
		}

		private static bool IsKeyAllowed(Keys keyCode)
		{
			switch (keyCode)
			{
				case Keys.D0:
				case Keys.D1:
				case Keys.D2:
				case Keys.D3:
				case Keys.D4:
				case Keys.D5:
				case Keys.D6:
				case Keys.D7:
				case Keys.D8:
				case Keys.D9:
				case Keys.NumPad0:
				case Keys.NumPad1:
				case Keys.NumPad2:
				case Keys.NumPad3:
				case Keys.NumPad4:
				case Keys.NumPad5:
				case Keys.NumPad6:
				case Keys.NumPad7:
				case Keys.NumPad8:
				case Keys.NumPad9:
				case Keys.Oemcomma:
				case Keys.OemPeriod:
				case Keys.Decimal:
				case Keys.Delete:
				case Keys.Back:
				case Keys.Home:
				case Keys.End:
				case Keys.Left:
				case Keys.Right:
					return true;
			}
			return false;
		}

		/// <summary>
		/// Turns the typed text into penWidth. For example, with ',' as the culture's separator,
		/// ".5." becomes ",5," and then ",5". After that, ",5" becomes "0,5" and is parsed as 0.5.
		/// On empty text or a parse failure it returns false and penWidth keeps its old value.
		/// </summary>
		bool UpdateText()
		{
			string newText = this.Text;
			if (newText.Length==0)
				return false;

			//German
			if (string.Compare(".", this.groupSeparator)!=0)
				newText = newText.Replace(".", this.groupSeparator);

			//Japanese
			if (string.Compare(",", this.groupSeparator)!=0)
				newText = newText.Replace(",", this.groupSeparator);


			//only one separator allowed
			int firstSeparator = newText.IndexOf(this.groupSeparator);
			if (firstSeparator>=0)
			{
				int lastSep;
				// Remove(lastSep) cuts everything from the later separator to the end, so "1.2.3"
				// becomes "1.2".
				while((lastSep=newText.LastIndexOf(this.groupSeparator))>firstSeparator)
					newText = newText.Remove(lastSep);
			}

			if (newText.Length==0)
				return false;

			//remove it if at the last position
			if (newText[newText.Length-1] ==this.groupSeparator[0])
				newText = newText.Remove(newText.Length-1);

			if (newText.Length==0)
				return false;

			//insert zero if at pos 0
			if (newText[0] ==this.groupSeparator[0])
				newText = newText.Insert(0, "0");

			try
			{
				// Convert.ToSingle parses with the current culture, so the separator normalization
				// above must happen first. Text "0" ends up as 0.01 after the clamp.
				this.penWidth = Convert.ToSingle(newText);
				if (this.penWidth < 0.01f)
					this.penWidth = 0.01f;
			}
			catch (Exception exc)
			{
				// A failed parse is only logged at debug level and raises no event.
				Logging.Log(this, "UpdateText", exc.Message, LoggingType.Debug);
				return false;
			}

			return true;
		}
		#endregion
	}
}
