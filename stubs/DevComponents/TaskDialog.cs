// Stand-in for the DotNetBar task dialog: shown as a Windows Forms message box.
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public enum eTaskDialogIcon { None, Information, Exclamation, Stop, Help }
    public enum eTaskDialogButton { None = 0, Ok = 1, Yes = 2, No = 4, Cancel = 8, Close = 16 }
    public enum eTaskDialogBackgroundColor { Default, Silver, Tan, DarkBlue, Aqua }
    public enum eTaskDialogResult { None, Ok, Yes, No, Cancel, Close }

    public class Command
    {
        public string Text { get; set; }
        public bool Checked { get; set; }
    }

    public class TaskDialogInfo
    {
        public TaskDialogInfo(string title, eTaskDialogIcon icon, string header, string text, eTaskDialogButton buttons,
            eTaskDialogBackgroundColor color, Command[] radioButtons, Command[] commandButtons, Command checkBox, string footer, Image footerImage)
        { Title = title; Icon = icon; Header = header; Text = text; Buttons = buttons; Footer = footer; }
        public string Title { get; set; }
        public eTaskDialogIcon Icon { get; set; }
        public string Header { get; set; }
        public string Text { get; set; }
        public eTaskDialogButton Buttons { get; set; }
        public string Footer { get; set; }
    }

    public static class TaskDialog
    {
        /// <summary>
        /// Radio, command and check box choices and the footer image are dropped, and Cancel or
        /// Close buttons are not offered. So this returns only Yes, No or Ok, unlike DotNetBar.
        /// </summary>
        public static eTaskDialogResult Show(TaskDialogInfo info)
        {
            var text = info.Header + "\n\n" + info.Text + (string.IsNullOrEmpty(info.Footer) ? "" : "\n\n" + info.Footer);
            var icon = info.Icon == eTaskDialogIcon.Exclamation ? MessageBoxIcon.Exclamation : info.Icon == eTaskDialogIcon.Stop ? MessageBoxIcon.Stop : MessageBoxIcon.Information;
            bool yesNo = (info.Buttons & eTaskDialogButton.Yes) != 0;
            var r = MessageBox.Show(text, info.Title, yesNo ? MessageBoxButtons.YesNo : MessageBoxButtons.OK, icon);
            return r == DialogResult.Yes ? eTaskDialogResult.Yes : r == DialogResult.No ? eTaskDialogResult.No : eTaskDialogResult.Ok;
        }
    }
}
