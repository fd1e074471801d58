using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Brivelin.CyGUI.Controls;
using Xunit;

namespace Brivelin.CyGUI.Tests
{
    public class NumericEditorTests
    {
        // Leaving the field commits what was typed, as a user tabbing out does.
        private static void TypeAndLeave(NumericEditor editor, string text)
        {
            TextBox box = editor.Controls.OfType<TextBox>().Single();
            if (text != null)
            {
                box.Text = text;
            }
            typeof(Control).GetMethod("OnLeave", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(box, new object[] { EventArgs.Empty });
        }

        [Fact]
        public void TypedText_IsParsedRoundedAndKeptInRange()
        {
            NumericEditor editor = new NumericEditor();
            editor.ValueType = NumericValueType.Common;
            editor.DecimalPlaces = 2;
            editor.MinValue = -10;
            editor.MaxValue = 100;
            int changed = 0;
            editor.ValueChanged += delegate { changed++; };

            TypeAndLeave(editor, "12,345");      // comma as decimal separator, rounded to 2 places
            Assert.Equal(12.35, editor.Value, 9);
            TypeAndLeave(editor, "7.5");         // point as well
            Assert.Equal(7.5, editor.Value, 9);
            TypeAndLeave(editor, "5000");        // above the range: the maximum
            Assert.Equal(100.0, editor.Value, 9);
            TypeAndLeave(editor, "abc");         // no number: the last value stays
            Assert.Equal(100.0, editor.Value, 9);
            Assert.Equal(3, changed);

            editor.Value = -50;                  // set by code: clamped to the minimum too
            Assert.Equal(-10.0, editor.Value, 9);
            editor.Value = 0.004;                // shown rounded as 0.00: leaving it untouched keeps the value
            TypeAndLeave(editor, null);
            Assert.Equal(0.004, editor.Value, 9);
        }
    }
}
