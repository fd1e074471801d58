// Stand-in for the report engine (namespace combit.Reporting): a print or export fills the project file (a text
// template, see Template.cs) with the variables and the bound data and writes the result to the output file (a text
// PDF for .pdf, else text with a form feed between pages); a new project (FileAlsoNew) that has no file yet gets the
// project name, all variables and the data. The designer is not there.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace combit.Reporting
{
    public enum LlProject { List = 1, Label = 2, Card = 3, FileAlsoNew = 0x8000 }
    public enum LlPrintMode { Normal = 0, Export = 4, Preview = 1 }
    public enum LlBoxType { None = 0, StandardWait = 1, StandardAbort = 2, EmptyWait = 3 }
    public enum LlAutoMasterMode { None, AsFields, AsVariables }
    public enum LlExportTarget { Pdf, Preview, Rtf, Html, Xlsx }
    public enum LlOptionString { ExportsAllowed = 36, ExportFile = 46 }
    public enum LlProjectParameter { }
    [Flags] public enum LlProjectParameterType { Normal = 0 }
    public enum LlButtonState { Default, Enabled, Disabled, Hidden }
    public enum LlUnits { SysDefault, Millimeter_1_100, Inch_1_1000, Millimeter_1_10 }
    public enum DataBindingMode { Generic, DelayLoad }
    public enum LlLanguage { Default, German, English, French }
    public enum LlExtensionType { Export }
    public enum LlPrintOptionString { Export, PrintDestinationFilename }

    public class ExpressionErrorEventArgs : EventArgs
    {
        public ExpressionErrorEventArgs(string expression, string error) { Expression = expression; Error = error; }
        public string Expression { get; }
        public string Error { get; }
    }
    public delegate void ExpressionErrorHandler(object sender, ExpressionErrorEventArgs e);
    public delegate void DefinePrintOptionsHandler(object sender, EventArgs e);

    public class AutoDefineNewPageEventArgs : EventArgs
    {
        public AutoDefineNewPageEventArgs(bool isDesignMode) { IsDesignMode = isDesignMode; }
        public bool IsDesignMode { get; }
    }
    public delegate void AutoDefineNewPageHandler(object sender, AutoDefineNewPageEventArgs e);

    public class ListLabelException : Exception { public ListLabelException(string message) : base(message) { } }
    public class LL_User_Aborted_Exception : ListLabelException { public LL_User_Aborted_Exception() : base("Aborted by the user.") { } }
    public class LL_CannotCreateTempFile_Exception : ListLabelException { public LL_CannotCreateTempFile_Exception(string message) : base(message) { } }

    /// <summary>Named values given to the report.</summary>
    public class VariableCollection : IEnumerable<KeyValuePair<string, string>>
    {
        private readonly List<KeyValuePair<string, string>> items = new List<KeyValuePair<string, string>>();
        public void Add(string name, object value)
        {
            items.RemoveAll(i => i.Key == name);
            items.Add(new KeyValuePair<string, string>(name, Convert.ToString(value, System.Globalization.CultureInfo.CurrentCulture)));
        }
        public void Clear() { items.Clear(); }
        public int Count { get { return items.Count; } }
        public IEnumerator<KeyValuePair<string, string>> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    public class DesignerWorkspace { public List<string> ReadOnlyObjects { get; } = new List<string>(); }

    public class ProjectParameter
    {
        public ProjectParameter(string name, string value) { Name = name; Value = value; }
        public string Name { get; set; }
        public string Value { get; set; }
        public LlProjectParameterType ParameterType { get; set; }
    }

    public class ProjectParameterCollection
    {
        private readonly Dictionary<string, ProjectParameter> items = new Dictionary<string, ProjectParameter>();
        public ProjectParameter this[string name] { get { items.TryGetValue(name, out var p); return p ?? (items[name] = new ProjectParameter(name, "")); } }
        public ProjectParameter this[LlProjectParameter id] { get { return this[((int)id).ToString()]; } }
        public void Add(ProjectParameter p) { items[p.Name] = p; }
        public void Add(string name, string value) { items[name] = new ProjectParameter(name, value); }
    }

    public class ExportOptionCollection : List<KeyValuePair<string, string>>
    {
        public void Add(string key, string value) { Add(new KeyValuePair<string, string>(key, value)); }
    }

    public class ExportConfiguration
    {
        public ExportConfiguration(LlExportTarget target, string exportFile, string projectFile) { Target = target; ExportFile = exportFile; ProjectFile = projectFile; }
        public LlExportTarget Target { get; }
        public string ExportFile { get; }
        public string ProjectFile { get; }
        public bool ShowResult { get; set; }
    }

    /// <summary>Low-level options of the engine.</summary>
    public class LlCore
    {
        internal readonly Dictionary<LlOptionString, string> Options = new Dictionary<LlOptionString, string>();
        public int LlSetOptionString(LlOptionString option, string value) { Options[option] = value; return 0; }
        public string LlGetOptionString(LlOptionString option) { Options.TryGetValue(option, out var v); return v ?? ""; }
        /// <summary>Export parameters by format and name; DefOutputFilePath and DefOutputFileName give the output file.</summary>
        internal readonly Dictionary<string, string> ExportParameters = new Dictionary<string, string>();
        /// <summary>
        /// The type and format arguments are ignored and parameters are keyed by name alone. The
        /// same name set for two export formats therefore overwrites here, while the real engine
        /// keeps parameters per format.
        /// </summary>
        public int LlXSetParameter(LlExtensionType type, string format, string name, string value) { ExportParameters[name] = value; return 0; }
        /// <summary>PrintDestinationFilename is the output file of the next print.</summary>
        public int LlPrintSetOptionString(LlPrintOptionString option, string value)
        {
            if (option == LlPrintOptionString.PrintDestinationFilename) Options[LlOptionString.ExportFile] = value;
            return 0;
        }
    }

    public class ListLabel : Component
    {
        private object dataSource;
        public ListLabel() { }
        public ListLabel(IContainer container) { container?.Add(this); }
        public VariableCollection Variables { get; } = new VariableCollection();
        public VariableCollection Fields { get; } = new VariableCollection();
        public ProjectParameterCollection ProjectParameters { get; } = new ProjectParameterCollection();
        public ExportOptionCollection ExportOptions { get; } = new ExportOptionCollection();
        public LlCore Core { get; } = new LlCore();
        public LlAutoMasterMode AutoMasterMode { get; set; }
        public string LicensingInfo { get; set; }
        public DataBindingMode DataBindingMode { get; set; }
        public Stream AutoPrinterSettingsStream { get; set; }
        public Stream AutoProjectStream { get; set; }
        public bool DrilldownAvailable { get; set; }
        public int EMFResolution { get; set; }
        public object FileRepository { get; set; }
        public int GenericMaximumRecordCount { get; set; }
        public string LockNextChar { get; set; }
        public int MaxRTFVersion { get; set; }
        public string PhantomSpace { get; set; }
        public ListLabelPreviewControl PreviewControl { get; set; }
        public bool Printerless { get; set; }
        public LlUnits Unit { get; set; }
        public bool UseHardwareCopiesForLabels { get; set; }
        public bool UseTableSchemaForDesignMode { get; set; }
        public DesignerWorkspace DesignerWorkspace { get; } = new DesignerWorkspace();
        public DataBindingMode NewDataBindingMode { get; set; }
        public event AutoDefineNewPageHandler AutoDefineNewPage;
        public LlLanguage Language { get; set; }
        public string AutoProjectFile { get; set; }
        /// <summary>Raised before each print, so the caller can set the print options.</summary>
        public event DefinePrintOptionsHandler DefinePrintOptions;
        /// <summary>The stand-in evaluates no expressions, so it never raises this.</summary>
        public event ExpressionErrorHandler ExpressionError { add { } remove { } }

        /// <summary>
        /// The dataMember argument is ignored and the whole source object is kept, while the real
        /// engine uses it to choose the table to bind.
        /// </summary>
        public void SetDataBinding(object source, string dataMember) { dataSource = source; }

        /// <summary>
        /// Unlike the other overload, this one does not raise DefinePrintOptions. Both ignore mode,
        /// box, showFileSelect and showPrintOptions, open no dialog, and write straight to the file
        /// in the ExportFile option rather than to a printer or preview.
        /// </summary>
        public void Print(LlProject project, string projectFile, bool showFileSelect, LlPrintMode mode, LlBoxType box, string boxTitle, bool showPrintOptions, string tempPath)
        {
            Write(project, projectFile, Core.LlGetOptionString(LlOptionString.ExportFile));
        }

        public void Print(int userData, LlProject project, string projectFile, bool showFileSelect, LlPrintMode mode, LlBoxType box, IntPtr window, string boxTitle, bool showPrintOptions, string tempPath)
        {
            DefinePrintOptions?.Invoke(this, EventArgs.Empty);
            Write(project, projectFile, Core.LlGetOptionString(LlOptionString.ExportFile));
        }

        /// <summary>
        /// Target and ShowResult are ignored: the output format comes only from the ExportFile
        /// extension (.pdf gives the text PDF, anything else plain text), and the project type is
        /// always List.
        /// </summary>
        public void Export(ExportConfiguration config) { Write(LlProject.List, config.ProjectFile, config.ExportFile); }

        /// <summary>The report designer is not part of the stand-in.</summary>
        public void Design(int userData, IntPtr window, string title, LlProject project, string projectFile, bool showFileSelect)
        {
            Design(userData, project, projectFile, showFileSelect);
        }

        /// <summary>The report designer is not part of the stand-in.</summary>
        public void Design(int userData, LlProject project, string projectFile, bool showFileSelect)
        {
            AutoDefineNewPage?.Invoke(this, new AutoDefineNewPageEventArgs(true));
            MessageBox.Show("The report designer is not available.", "Report", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>Fills the project file and writes the pages to the output file; no output file means no output.</summary>
        private void Write(LlProject project, string projectFile, string outputFile)
        {
            AutoDefineNewPage?.Invoke(this, new AutoDefineNewPageEventArgs(false));
            // With no ExportFile set, the print fails with a ListLabelException, where the real
            // engine would print to the printer.
            if (string.IsNullOrEmpty(outputFile)) throw new ListLabelException("No output file given.");
            List<string> lines;
            if (!string.IsNullOrEmpty(projectFile) && File.Exists(projectFile)) lines = Template.Fill(File.ReadAllLines(projectFile), Variables, dataSource);
            else if ((project & LlProject.FileAlsoNew) != 0) lines = Dump(projectFile);
            else throw new ListLabelException("Project file not found: " + projectFile);
            var dir = Path.GetDirectoryName(outputFile);
            if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
            if (outputFile.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase)) PdfEngine.TextPdf.Write(outputFile, lines);
            else File.WriteAllText(outputFile, string.Join("\f", Template.Pages(lines).ConvertAll(p => string.Join(Environment.NewLine, p))));
        }

        private List<string> Dump(string projectFile)
        {
            var lines = new List<string> { "Report: " + Path.GetFileName(projectFile ?? ""), "" };
            foreach (var v in Variables) lines.Add(v.Key + ": " + v.Value);
            if (dataSource != null)
            {
                lines.Add("");
                lines.Add("Data: " + dataSource.GetType().Name);
                if (dataSource is IEnumerable rows && !(dataSource is string))
                    foreach (var row in rows) lines.Add("  " + Describe(row));
            }
            return lines;
        }

        private static string Describe(object row)
        {
            if (row == null) return "";
            var parts = new List<string>();
            foreach (var p in row.GetType().GetProperties())
                if (p.GetIndexParameters().Length == 0 && (p.PropertyType.IsPrimitive || p.PropertyType == typeof(string) || p.PropertyType == typeof(decimal)))
                    parts.Add(p.Name + "=" + p.GetValue(row, null));
            foreach (var f in row.GetType().GetFields())
                if (f.FieldType.IsPrimitive || f.FieldType == typeof(string)) parts.Add(f.Name + "=" + f.GetValue(row));
            return parts.Count > 0 ? string.Join("; ", parts) : row.ToString();
        }
    }

    /// <summary>A preview file: appending another appends its text.</summary>
    public class PreviewFile : IDisposable
    {
        private readonly string file;
        public PreviewFile(string fileName, bool readOnly) { file = fileName; }
        /// <summary>
        /// Here the other file's text is appended after a form feed, and only when both files
        /// exist; the real class merges preview files page by page.
        /// </summary>
        public void Append(string other) { if (File.Exists(other) && File.Exists(file)) File.AppendAllText(file, "\f" + File.ReadAllText(other)); }
        /// <summary>
        /// Close and Dispose release nothing in this stub.
        /// </summary>
        public void Close() { }
        public void Dispose() { }
    }

    public class ToolbarButtons
    {
        public LlButtonState Exit { get; set; }
        public LlButtonState GotoFirst { get; set; }
        public LlButtonState GotoLast { get; set; }
        public LlButtonState GotoNext { get; set; }
        public LlButtonState GotoPrev { get; set; }
        public LlButtonState MouseModeMove { get; set; }
        public LlButtonState MouseModeZoom { get; set; }
        public LlButtonState NextFile { get; set; }
        public LlButtonState PageRange { get; set; }
        public LlButtonState PreviousFile { get; set; }
        public LlButtonState PrintAllPages { get; set; }
        public LlButtonState PrintCurrentPage { get; set; }
        public LlButtonState PrintToFax { get; set; }
        public LlButtonState SaveAs { get; set; }
        public LlButtonState SearchNext { get; set; }
        public LlButtonState SearchOptions { get; set; }
        public LlButtonState SearchStart { get; set; }
        public LlButtonState SearchText { get; set; }
        public LlButtonState SendTo { get; set; }
        public LlButtonState SlideshowMode { get; set; }
        public LlButtonState ZoomCombo { get; set; }
        public LlButtonState ZoomReset { get; set; }
        public LlButtonState ZoomRevert { get; set; }
        public LlButtonState ZoomTimes2 { get; set; }
    }

    /// <summary>The preview area: a panel; the stand-in prints to files, so it shows nothing but counts the pages of
    /// the file given (pages of a printed file are split by form feeds).</summary>
    public class ListLabelPreviewControl : Panel
    {
        public ListLabelPreviewControl() { }
        public ListLabelPreviewControl(IContainer container) { container?.Add(this); }
        public bool AllowRbuttonUsage { get; set; }
        public int CurrentPage { get; set; }
        public bool ForceReadOnly { get; set; }
        public bool ShowThumbnails { get; set; }
        public string FileName { get; set; }
        /// <summary>
        /// An existing empty file counts as one page, since splitting an empty text gives one part.
        /// </summary>
        public int PageCount { get { return File.Exists(FileName) ? File.ReadAllText(FileName).Split('\f').Length : 0; } }
        public bool ShowToolbar { get; set; }
        public bool SlideshowMode { get; set; }
        public ToolbarButtons ToolbarButtons { get; } = new ToolbarButtons();
    }

    /// <summary>The engine's rich text control: a rich text box.</summary>
    public class ListLabelRTFControl : RichTextBox
    {
        public ListLabelRTFControl() { }
        public ListLabelRTFControl(IContainer container) { container?.Add(this); }
        public ListLabel ParentComponent { get; set; }
        public string Content { get { return Rtf; } set { if (value != null && value.StartsWith("{\\rtf")) Rtf = value; else Text = value ?? ""; } }
    }
}

namespace combit.ListLabel27 { }
