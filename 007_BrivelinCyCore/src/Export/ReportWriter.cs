/*
 * Produces report output through List & Label from either a DataTable or a generic object list,
 * using a ReportData for the template, target file, format and launch flag. Each Write or
 * StartDesigner call builds a fresh ListLabel through InitializeList, which attaches two handlers:
 * one sets the export file and format just before printing, and another adds the variables
 * prepared by CreateProjectData on each new page. Write resolves the template path, prints to the
 * export file and can then open the result; in Designer mode it hands over to StartDesigner
 * instead. The constructor registers itself as the ReportData's Parent, which is how the settings
 * control reaches it.
 */
using System;
using combit.Reporting;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore.Export
{
	public class ReportWriter : IReportWriter, IWriter
	{
		#region Members
		private ListLabel list;
		private StringObjectDictionary exportVariables;
		private ReportData rptData;
		protected DataTable exportTable;
		protected Object genericExportList;
		private FileTypeDescriptionList supportedFileTypes;
		private WriterOptions writerOptions;
		#endregion

		public ReportWriter(ReportData reportProps)
		{
			rptData = reportProps;
			// Assigning a different object through Props later does not set that object's Parent.
			rptData.Parent = this;
			exportVariables = new StringObjectDictionary();
			exportTable = new DataTable();
			supportedFileTypes = new FileTypeDescriptionList();
			int pdf = supportedFileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("Adobe Acrobat pdf"), "pdf"));
			// This entry is created for two extensions and then given "doc" and "rtf". The other
			// three entries each have one extension.
			int rtf = supportedFileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("Rich Text Format rtf"), 2));
			supportedFileTypes[supportedFileTypes.Count - 1].Extensions[0] = "doc";
			supportedFileTypes[supportedFileTypes.Count - 1].Extensions[1] = "rtf";
			int htm = supportedFileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("Hypertext Markup Language htm/html"), "htm"));
			int xls = supportedFileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("Microsoft Excel xls"), "xls"));
		}

		/// <summary>
		/// Runs inside List &amp; Label before printing. The file name and folder of ExportFile
		/// become the export defaults for the format named by DocType. Automatic opening is
		/// switched off because Write opens the file itself when LaunchApp is set. Any error here
		/// is ignored, and printing goes on with whatever was already set.
		/// </summary>
		private void OnDefineListPrintOptions(object sender, System.EventArgs e)
		{
			try
			{
				string docType = Props.DocType.ToString();
				list.Core.LlXSetParameter(LlExtensionType.Export, docType, "DefOutputFileName", Path.GetFileName(Props.ExportFile));
				list.Core.LlXSetParameter(LlExtensionType.Export, docType, "DefOutputFilePath", Path.GetDirectoryName(Props.ExportFile));
				list.Core.LlPrintSetOptionString(LlPrintOptionString.PrintDestinationFilename, Props.ExportFile);
				list.Core.LlPrintSetOptionString(LlPrintOptionString.Export, Props.DocType.ToString());
				list.Core.LlXSetParameter(LlExtensionType.Export, docType, "DefOpenDocumentAfterExport", "0");
			}
			catch (Exception)
			{
			}	
		}

		private void OnExpressionError(object sender, ExpressionErrorEventArgs e)
		{
		}

		/// <summary>
		/// Adds every prepared variable to the ListLabel's variables on each new page. An empty
		/// dictionary adds nothing.
		/// </summary>
		private void OnAutoDefineNewPage(object sender, AutoDefineNewPageEventArgs e)
		{
			foreach(StringObjectPair pair in this.exportVariables)
				list.Variables.Add(pair.Key, pair.Value);
		}

		/// <summary>
		/// Returns false if the user cancels. Otherwise ExportFile is set through its property,
		/// which also derives DocType from the chosen extension.
		/// </summary>
		protected bool GetExportFile()
		{
			CySaveFileDialog saveFileDlg = new CySaveFileDialog(CyFileType.Report, IOManager.IORegistry[CyFileType.Report].Writers);
			saveFileDlg.InitialFile = Props.ExportFile;
			DialogResult result = saveFileDlg.ShowDialog();
			if (result != DialogResult.OK)
				return false;
			Props.ExportFile = saveFileDlg.ChosenFile;
			return true;
		}

		#region Public (write and design)
		public virtual ExportError Write()
		{
			return Write(ExportMode.Printer);
		}

		public virtual ExportError Write(ExportMode exportMode)
		{
			// With no data bound, the result is NoData before anything else runs.
			ExportError initErr = InitializeList();
			if (initErr != ExportError.None)
				return initErr;

			// Validate Template File
			string templFile = Props.TemplateFile;
			bool isDefaultFile = false;
			// A template not found as given is looked up in the first default template folder; for
			// example, "Sales.lst" becomes that folder joined with "Sales.lst". If it is still
			// missing, or the check throws, isDefaultFile is passed as true to the print call.
			if(!File.Exists(templFile))
			{
				templFile = Path.Combine(IOManager.IORegistry[CyFileType.ReportTemplate].DefaultPaths[0].Path, templFile);
				try
				{
					if(!File.Exists(templFile))
						isDefaultFile =  true;
				}
				catch
				{
					isDefaultFile =  true;
				}
			}
			IntPtr ptrErr = IntPtr.Zero;

			// Designer mode goes through StartDesigner, which builds another ListLabel and
			// resolves the template again.
			if (exportMode == ExportMode.Designer)
				return StartDesigner();

			// Write Output
			try
			{
				// Fix for Print and Design command in List and Label
				File.OpenWrite(Props.ExportFile).Close();
				// An error opening the export file just above also lands in the catch below and is
				// reported as PrintErrorUnKnown.
				list.Print(0, LlProject.List | LlProject.FileAlsoNew, templFile, isDefaultFile, 
					LlPrintMode.Export, 
					LlBoxType.EmptyWait, ptrErr, "", false, ""); 
			}
			catch(Exception exc)
			{
				// Only the temp-file exception shows a message, with the export path put in place
				// of "{2}".
				if (exc.GetType() == typeof(LL_CannotCreateTempFile_Exception))
				{
					DialogResult eResult = MessageBox.Show(ResourceHelper.GetString("Unable to write to the file:\n\n{2}\n\nCheck that the file is not locked for writing and is valid (e.g. when creating a new file, its full path has to exist). Check also if your current user account has the needed access rights.").Replace("{2}", Props.ExportFile));
					return ExportError.PrintErrorExportFile;
				}
				return ExportError.PrintErrorUnKnown;
			}			
			// The exported file itself is given as the process file name. A start failure shows
			// the error and returns AppError, even though the export already succeeded.
			if (Props.LaunchApp)
			{
				Process proc = new Process();
				proc.StartInfo.Arguments = "";
				proc.StartInfo.FileName = Props.ExportFile;
				try
				{
					bool started = proc.Start ();
				}
				catch (Exception ex)
				{
					DialogResult eResult = MessageBox.Show(ex.Message);
					return ExportError.AppError;
				}
				finally
				{
					// Runs in finally, so the process object is disposed on both success and
					// failure.
					proc.Dispose();
				}
			}
			return ExportError.None;
		}

		/// <summary>
		/// The previous ListLabel is disposed and replaced, so handlers and bindings never carry
		/// over between runs.
		/// </summary>
		private ExportError InitializeList()
		{
			// Initialize List and Label				
			if (list != null)
				list.Dispose();
			list = new ListLabel();
			
			// Set to current culture 
			switch(System.Windows.Forms.Application.CurrentCulture.Name)
			{
				// Only these three culture names set a language. Any other culture leaves the
				// ListLabel default.
				case "de-DE":
					list.Language = LlLanguage.German;
					break;
				case "en-US":
					list.Language = LlLanguage.English;
					break;
				case "fr-FR":
					list.Language = LlLanguage.French;
					break;
			}

			list.DefinePrintOptions += new DefinePrintOptionsHandler(OnDefineListPrintOptions);
			list.ExpressionError += new ExpressionErrorHandler(OnExpressionError);
			list.AutoDefineNewPage += new AutoDefineNewPageHandler(OnAutoDefineNewPage);
			list.LicensingInfo = "YOUR-LISTLABEL-LICENSING-INFO";
			// The table wins when it has any rows or columns. The constructor's empty table
			// therefore falls through to genericExportList, which is bound with its master data as
			// variables. With neither, the result is NoData.
			if (exportTable != null && (exportTable.Rows.Count > 0 || exportTable.Columns.Count > 0))
				list.SetDataBinding(exportTable, String.Empty);
			else if (genericExportList != null)
			{
				list.SetDataBinding((Object)genericExportList, String.Empty);
				list.AutoMasterMode = LlAutoMasterMode.AsVariables;
			}
			else
				return ExportError.NoData;
			return ExportError.None;
		}
		#endregion

		public virtual ExportError StartDesigner()
		{
			// Initialize List and Label
			ExportError initErr = InitializeList();

			// Validate Template File
			string templFile = Props.TemplateFile;
			bool isDefaultFile = false;
			// Same template resolution as in Write.
			if(!File.Exists(templFile))
			{
				templFile = Path.Combine(IOManager.IORegistry[CyFileType.ReportTemplate].DefaultPaths[0].Path, templFile);
				try
				{
					if(!File.Exists(templFile))
						isDefaultFile =  true;
				}
				catch
				{
					isDefaultFile =  true;
				}
			}

			// Start Designer
			list.AutoProjectFile = Props.TemplateFile;
			try
			{
				list.Design(0, IntPtr.Zero, "", LlProject.List | LlProject.FileAlsoNew, templFile, isDefaultFile);
			}
			catch (Exception ex)
			{
				// A user abort is reported as UserAborted; every other designer error as PrintErrorUnKnown.
				if (ex.GetType() == typeof(LL_User_Aborted_Exception))
					return ExportError.UserAborted;
				return ExportError.PrintErrorUnKnown;
			}				
			return ExportError.None;
		}

		/// <summary>
		/// Replaces the variables with the active document's name and file path, keyed by localized
		/// resource strings, so the variable names follow the UI language. They reach the report
		/// through OnAutoDefineNewPage.
		/// </summary>
		public virtual void CreateProjectData()
		{
			exportVariables.Clear();

			// Document name and path info
			Document doc = Application.ActiveDocument;
			int docPathVarValue = exportVariables.Add(ResourceHelper.GetString("Document Name"), doc.DocumentName);
			int longDocPathVarValue = exportVariables.Add(ResourceHelper.GetString("Document Path"), doc.DocumentFileName);
		}

		#region Public Properties
		public StringObjectDictionary ExportVariables
		{
			get { return this.exportVariables; }
		}

		public DataTable ExportTable
		{
			get { return exportTable; }
			set { exportTable = value; }
		}

		/// <summary>
		/// Replaceable settings. ReportDataControl swaps this value temporarily to run the designer
		/// with unsaved values.
		/// </summary>
		public virtual ReportData Props
		{
			get { return this.rptData; }
			set { this.rptData = value; }
		}
		#endregion

		#region IExporter Members
		///<summary>
		/// Gets the name of the exporter.
		///</summary>
		public virtual string Name
		{
			get { return "ReportWriter"; }
		}

		///<summary>
		/// Gets the file types supported by the exporter.
		///</summary>
		public virtual FileTypeDescriptionList SupportedFileTypes
		{
			get { return this.supportedFileTypes; }
		}

		///<summary>
		/// Gets options for data providing based on file type.
		///</summary>
		WriterOptions IWriter.WriterOptions
		{
			get { return this.writerOptions; }
		}
		#endregion
	}
}
