using System.Collections.Generic;
using System.Windows.Forms;

namespace Brivelin.CyCore.Tests
{
    /// <summary>
    /// Closes the message boxes the core shows (a missing data file warns with one) on the
    /// thread that creates it, as a user would (with No where it asks), and keeps their texts.
    /// </summary>
    public class BoxCloser : System.IDisposable
    {
        public readonly List<string> Texts = new List<string>();
        /// <summary>The button pressed (No: a question whether to save is answered no).</summary>
        public DialogResult Answer = DialogResult.No;
        /// <summary>A form the test drives itself is left open.</summary>
        public System.Predicate<Form> Spare;
        private readonly Timer timer = new Timer();

        public BoxCloser()
        {
            timer.Interval = 100;
            timer.Tick += delegate
            {
                foreach (Form form in new List<Form>(System.Windows.Forms.Application.OpenForms.Cast()))
                {
                    if (form.Modal && (Spare == null || !Spare(form)))
                    {
                        foreach (Control c in form.Controls)
                            Texts.Add(c.Text);
                        Texts.Add(form.Text);
                        form.DialogResult = Answer;
                    }
                }
            };
            timer.Start();
        }

        public void Dispose()
        {
            timer.Dispose();
        }
    }

    internal static class FormCollectionExtensions
    {
        public static IEnumerable<Form> Cast(this FormCollection forms)
        {
            foreach (Form f in forms)
                yield return f;
        }
    }
}
