using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// A combo box that completes what the user types from a hidden list of words: the first word
    /// of the hidden list that begins with the typed text (case ignored) is filled in, with the
    /// completed part selected so that typing on replaces it.
    /// </summary>
    [ToolboxItem(true)]
    public class AutoCompleteComboBox : ComboBox
    {
        private StringCollection hiddenList = new StringCollection();

        /// <summary>
        /// Words offered for completion; they are not shown in the drop-down list.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public StringCollection HiddenList
        {
            get { return this.hiddenList; }
        }

        protected override void OnTextUpdate(EventArgs e)
        {
            base.OnTextUpdate(e);

            // Only complete when typing at the end of the text; editing in the middle is left alone.
            string typed = this.Text;
            if (typed.Length == 0 || this.SelectionStart != typed.Length)
            {
                return;
            }

            foreach (string word in this.hiddenList)
            {
                if (word != null && word.Length > typed.Length
                    && word.StartsWith(typed, StringComparison.CurrentCultureIgnoreCase))
                {
                    this.Text = typed + word.Substring(typed.Length);
                    this.SelectionStart = typed.Length;
                    this.SelectionLength = word.Length - typed.Length;
                    return;
                }
            }
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            // Deleting backwards must not be completed again at once: drop the suggested part first.
            if ((e.KeyCode == Keys.Back || e.KeyCode == Keys.Delete) && this.SelectionLength > 0
                && this.SelectionStart + this.SelectionLength == this.Text.Length)
            {
                this.Text = this.Text.Substring(0, this.SelectionStart);
                this.SelectionStart = this.Text.Length;
                e.Handled = true;
                e.SuppressKeyPress = true;
                return;
            }
            base.OnKeyDown(e);
        }
    }
}
