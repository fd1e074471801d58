// Stand-in for the older version of the report engine (namespace combit.ListLabel23) that the thermal-bridge
// plug-ins use: the same engine as combit.Reporting under that version's names. A print without an export file
// goes, in place of the printer, to a PDF named after the project file in the temp folder.
using System;
using System.ComponentModel;
using System.IO;

namespace combit.ListLabel23
{
    public enum LlProject { List = 1, Label = 2, Card = 3, FileAlsoNew = 0x8000 }
    public enum LlAutoMasterMode { None, AsFields, AsVariables }
    public enum LlLanguage { Default, German, English, French, Polish }
    public enum LlUnits { SystemDefault, Millimeter_1_100, Inch_1_1000, Millimeter_1_10, Millimeter }
    public enum DataBindingMode { Generic, DelayLoad }

    public class AutoDefineNewPageEventArgs : EventArgs
    {
        public AutoDefineNewPageEventArgs(bool isDesignMode) { IsDesignMode = isDesignMode; }
        public bool IsDesignMode { get; }
    }
    public delegate void AutoDefineNewPageHandler(object sender, AutoDefineNewPageEventArgs e);

    public class ListLabel : combit.Reporting.ListLabel
    {
        public ListLabel() { Hook(); }
        public ListLabel(IContainer container) : base(container) { Hook(); }

        private void Hook()
        {
            base.AutoDefineNewPage += (s, e) => AutoDefineNewPage?.Invoke(this, new AutoDefineNewPageEventArgs(e.IsDesignMode));
        }

        public new event AutoDefineNewPageHandler AutoDefineNewPage;
        public new LlAutoMasterMode AutoMasterMode { get { return (LlAutoMasterMode)base.AutoMasterMode; } set { base.AutoMasterMode = (combit.Reporting.LlAutoMasterMode)value; } }
        public new LlLanguage Language { get; set; }
        public new LlUnits Unit { get; set; }
        public new DataBindingMode DataBindingMode { get; set; }
        public new int LockNextChar { get; set; }
        public new int PhantomSpace { get; set; }

        public void Print(LlProject project, string projectFile, bool showFileSelect)
        {
            if (string.IsNullOrEmpty(Core.LlGetOptionString(combit.Reporting.LlOptionString.ExportFile)))
                Core.LlSetOptionString(combit.Reporting.LlOptionString.ExportFile, Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(projectFile ?? "Report") + ".pdf"));
            Print(0, (combit.Reporting.LlProject)project, projectFile, showFileSelect, combit.Reporting.LlPrintMode.Normal, combit.Reporting.LlBoxType.StandardAbort, IntPtr.Zero, "", true, Path.GetTempPath());
        }

        /// <summary>The report designer is not part of the stand-in.</summary>
        public void Design(string title, LlProject project, string projectFile, bool showFileSelect)
        {
            Design(0, (combit.Reporting.LlProject)project, projectFile, showFileSelect);
        }
    }
}
