/*
 * Recolors text in a RichTextBox so that each occurrence of a key from
 * DrawUtil.GlobalTextVariables is shown in the settings' keyword color and all other text in
 * black. Typing recolors only the line around the caret. Bulk changes through the hiding Text,
 * Lines, LoadFile, Paste, Undo and Redo members set delayEvent to skip that per-line pass and then
 * recolor every line. Coloring works by moving the selection, so the static once flag blocks
 * WM_PAINT while it runs, and the caret is restored afterwards.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections.Generic;
using Brivelin.CyGUI.Drawing;

namespace Brivelin.CyGUI.Controls
{
    /// <summary>
    /// An extension of the RichTextBox class that highlights the global text variables.
    /// </summary>
    public class TextVariableRichTextBox : RichTextBox
    {
        #region Private Fields

        /// <summary>
        /// Bounds of the line being colored, as absolute character offsets into Text, shared
        /// between the callers and ColorString.
        /// </summary>
        private int length;
        private int start;
        private int end;
        /// <summary>
        /// While true, OnTextChanged skips its per-line pass, because the caller recolors
        /// afterwards or is already recoloring.
        /// </summary>
        private Boolean delayEvent = false;
        /// <summary>
        /// Static, so it is shared by every instance: while any box is coloring text, paint
        /// messages are dropped in all of them.
        /// </summary>
        private static Boolean once = true;
        private SyntaxSettings syntaxSettings = new SyntaxSettings();
        /// <summary>
        /// Text of the current line. Match indexes inside it are added to start to get positions in
        /// the box.
        /// </summary>
        private String m_LineCache = "";

        #endregion

        #region Constructor(s)
        /// <summary>
        /// initializes a new instance of the TextVariableRichTextBox class.
        /// </summary>
        public TextVariableRichTextBox() { }
        #endregion

        /// <summary>
        /// Gets the syntax highlighting settings.
        /// </summary>
        public SyntaxSettings Settings { get { return syntaxSettings; } }

        #region WndProc
        /// <summary>
        /// While once is false, paint messages are answered with a zero result and not passed on,
        /// so the selection jumps made while coloring are not drawn. All other messages go to the
        /// base class.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            const int WM_PAINT = 15;
            if (m.Msg == WM_PAINT)
                if (once) {
                    base.WndProc(ref m);
                } else {
                    m.Result = IntPtr.Zero;
                }
            else {
                base.WndProc(ref m);
            }
        }
        #endregion

        #region On Text Changed
        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if(delayEvent)
                return;

            // Walks back to just after the previous newline and forward to the next one. For Text
            // "ab\ncd" with the caret at 4, start is 3, end is 5 and the cached line is "cd".
            int caret = SelectionStart;
            once = false;
            start = caret;
            // Find line.
            while (start > 0 && Text[start - 1] != '\n')
                start--;
            end = caret;
            while (end < Text.Length && Text[end] != '\n')
                end++;
            length = end - start;
            m_LineCache = Text.Substring(start, length);
            
            ColorString();
            once = true;
        }
        #endregion

        #region Text Renaming Method Overrides

        /// <summary>
        /// Hidden with new, so these members recolor only when called through this type. Calls
        /// through a RichTextBox reference reach the base members without recoloring.
        /// </summary>
        public new string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                delayEvent = true;
                base.Text = value;
                ColorEverything();
                delayEvent = false;
            }
        }

        public new String[] Lines
        {
            get
            {
                return base.Lines;
            }
            set
            {
                delayEvent = true;
                base.Lines = value;
                ColorEverything();
                delayEvent = false;
            }
        }

        public new void LoadFile(String path)
        {
            delayEvent = true;
            base.LoadFile(path);
            ColorEverything(); 
            delayEvent = false;
        }

        public new void LoadFile(String path, RichTextBoxStreamType fileType)
        {
            delayEvent = true;
            base.LoadFile(path, fileType);
            ColorEverything();
            delayEvent = false;
        }

        public new void LoadFile(System.IO.Stream data, RichTextBoxStreamType fileType)
        {
            delayEvent = true;
            base.LoadFile(data, fileType);
            ColorEverything(); 
            delayEvent = false;
        }

        public new void Paste()
        {
            delayEvent = true;
            base.Paste();
            ColorEverything(); 
            delayEvent = false;
        }

        public new void Paste(DataFormats.Format clipFormat)
        {
            delayEvent = true;
            base.Paste(clipFormat);
            ColorEverything(); 
            delayEvent = false;
        }

        public new void Undo()
        {
            delayEvent = true;
            base.Undo();
            ColorEverything(); 
            delayEvent = false;
        }

        public new void Redo()
        {
            delayEvent = true;
            base.Redo();
            ColorEverything(); 
            delayEvent = false;
        }

        #endregion

        #region Colorizing

        public void UpdateSyntaxHighlighting() {
            ColorEverything();
        }

        /// <summary>
        /// Colorizes the entire code.
        /// </summary>
        private void ColorEverything() {
            once = false;
            int ss = 0;
            foreach (String line in Lines)
            {
                this.m_LineCache = line;
                start = ss;
                end = start + m_LineCache.Length;
                length = end - start;
                ColorString();
                // Advances past the line and one line-break character, so lines "ab" and "cd"
                // start at offsets 0 and 3.
                ss += line.Length + 1;
            }

            once = true;
        }

        private void ColorString()
        {
            // Blackens the whole line and recolors the matches. It then puts the caret back with
            // an empty selection and black color, so typing continues in black.
            int cp = SelectionStart;
            this.SelectionStart = start;
            this.SelectionLength = length;
            SelectionColor = Color.Black;

            ColorStrings(Settings.KeywordColor);

            this.SelectionStart = cp;
            this.SelectionLength = 0;
            SelectionColor = Color.Black;
        }

        void ColorStrings(Color col)
        {
            // Raised so that any TextChanged fired while recoloring skips the per-line pass, then
            // restored to the caller's value.
            Boolean wasDelayed = delayEvent;
            delayEvent = true;
            foreach (var variable in DrawUtil.GlobalTextVariables)
            {
                var findString = variable.Key;
                // Finds every non-overlapping occurrence of each key in the cached line. With key
                // "K" and line "aKbK", the matches at indexes 1 and 3 are colored at start+1 and
                // start+3.
                int index = m_LineCache.IndexOf(findString);
                while (index >= 0)
                {
                    int findSelectionStart = start + index;
                    int findSelectionLength = variable.Key.Length;

                    this.SelectionStart = findSelectionStart;
                    this.SelectionLength = findSelectionLength;
                    SelectionColor = col;
                    index = index + variable.Key.Length;
                    index = m_LineCache.IndexOf(findString, index);
                }
            }
            delayEvent = wasDelayed;
        }

        #endregion

    }

    /// <summary>
    /// Pairs a key list with a color. SyntaxSettings wraps one instance.
    /// </summary>
    public class SyntaxList
    {
        public List<String> keyList = new List<string>();
        public Color color;
    }

    public class SyntaxSettings
    {
        SyntaxList ptSettings = new SyntaxList();

        public SyntaxSettings()
        {            
            
        }

        public List<String> Keywords { get { return ptSettings.keyList; } }
        /// <summary>
        /// The only setting the box reads, since its keys come from DrawUtil.GlobalTextVariables
        /// rather than Keywords. It holds the default Color value until assigned.
        /// </summary>
        public Color KeywordColor { get { return ptSettings.color; } set { ptSettings.color = value; } }
    }
}
