using Brivelin.CyCore;

namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    /// <summary>
    /// The U-value section tool the section's page keeps under its length pick (in no file; written
    /// from its callers): the section tool that takes the page's dialog when it hides and, when the
    /// dialog closes with OK, inserts the section (CreateNewMode) or copies the values into it.
    /// </summary>
    internal class UValueSectionLenghtPageTool : A.ToolUValueSection
    {
        public UValueSectionLenghtPageTool(Document doc, BFoil foil, string undoText)
            : base(doc, foil, undoText)
        {
        }

        /// <summary>The number of picks the tool takes.</summary>
        public int Count;

        public bool CreateNewMode
        {
            get { return !EditExisting; }
            set { EditExisting = !value; }
        }

        public void HandleParentFormHidden(object sender, UValueSectionEventArgs e)
        {
            OnParentFormHiding(sender, e);
        }
    }
}
