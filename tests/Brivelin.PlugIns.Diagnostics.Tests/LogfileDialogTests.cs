/*
 * Drives the log file dialog against a real log file written by the test. One test answers the
 * delete question Yes and expects the file gone, the text replaced by the no-log message and the
 * delete button disabled; the other answers No and expects file and text unchanged. The static
 * constructor has to redirect the environment before LogFileWriter.GetLogFileName is asked, which
 * WriteLog checks through the folder prefix.
 */
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Xunit;

namespace Brivelin.PlugIns.Diagnostics.Tests
{
    /// <summary>The log file dialog shows the program's log file and deletes it when the question is answered Yes. The
    /// log of this test process lies in a folder of its own (the program's folders follow XDG_DATA_HOME and TMPDIR), so
    /// the other test processes that log meanwhile don't write into it.</summary>
    public class LogfileDialogTests
    {
        static LogfileDialogTests()
        {
            // The "N" format gives the GUID as 32 hex digits without hyphens, so each test process
            // gets a distinct folder name.
            string own = Path.Combine(Path.GetTempPath(), "diagnostics-tests-" + System.Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(own);
            System.Environment.SetEnvironmentVariable("XDG_DATA_HOME", own);
            System.Environment.SetEnvironmentVariable("TMPDIR", own);
        }

        private static T Field<T>(object owner, string name)
        {
            // Reads a non-public instance field by name; a misspelt name makes GetField return
            // null and the call throw.
            return (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(owner);
        }

        /// <summary>Clicks the dialog's delete button, answering the question it asks.</summary>
        private static void ClickDelete(Button delete, DialogResult answer)
        {
            // Clicking delete shows a modal question that blocks; this Windows Forms timer ticks
            // from the modal message loop and answers it.
            using (Timer answerer = new Timer { Interval = 100 })
            {
                answerer.Tick += delegate
                {
                    // The open forms are copied to a list first because setting DialogResult
                    // closes a modal form and changes OpenForms.
                    foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                        if (form.Modal)
                            form.DialogResult = answer;
                };
                answerer.Start();
                delete.PerformClick();
            }
        }

        private static string WriteLog()
        {
            string file = LogFileWriter.GetLogFileName();
            // The log path must lie in this process's own folder, proving the environment
            // variables took effect.
            Assert.Contains("diagnostics-tests-", file);
            // The folder may not exist yet, and WriteAllText does not create it.
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllText(file, "first entry\nsecond entry");
            return file;
        }

        [Fact]
        public void TheLogIsShownAndDeletedWhenTheQuestionIsAnsweredYes()
        {
            string file = WriteLog();
            using (LogfileDialog dialog = new LogfileDialog())
            {
                dialog.Show();
                TextBox text = Field<TextBox>(dialog, "txtLogfile");
                Button delete = Field<Button>(dialog, "btnDeleteOld");
                Assert.Equal("first entry\nsecond entry", text.Text);
                Assert.True(delete.Enabled);

                ClickDelete(delete, DialogResult.Yes);

                Assert.False(File.Exists(file));
                // After deletion the text box shows the resource text for a missing log file.
                Assert.Equal(ResourceHelper.GetString("NoLogfile"), text.Text);
                Assert.False(delete.Enabled);
            }
        }

        [Fact]
        public void TheLogStaysWhenTheQuestionIsAnsweredNo()
        {
            string file = WriteLog();
            using (LogfileDialog dialog = new LogfileDialog())
            {
                dialog.Show();
                ClickDelete(Field<Button>(dialog, "btnDeleteOld"), DialogResult.No);

                Assert.True(File.Exists(file));
                Assert.Equal("first entry\nsecond entry", Field<TextBox>(dialog, "txtLogfile").Text);
            }
            // Answering No keeps the file, so it is deleted here, after the dialog is disposed.
            File.Delete(file);
        }
    }
}
