/*
 * Holds the settings of one report export (export file, template file, output format, output mode
 * and whether to open the result afterwards) and carries them between configuration defaults, a
 * dialog page and serialization. The default constructor fills the fields from the configuration
 * category for default dialog data through ReadDefaults, and WriteDefaults stores them back.
 * AddDialogPages contributes a ReportDataPage bound to this instance, so edits on that page land
 * directly in these fields. Copies go through one Clone helper, which the copy constructor,
 * CopyValuesTo and Clone() all use.
 */
using System;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyCore.Export
{
	[Serializable]
	public class ReportData : CyDialogData, ICyDialogPageProvider, ICyDialogDefaultsProvider
	{
		/// <summary>
		/// Built once when the type is first used, so it already carries the configured defaults
		/// read by the default constructor.
		/// </summary>
		public static ReportData Empty = new ReportData();
		
		private ExportType docType;
		public ExportType DocType { get { return docType; } set { docType = value; } }

		private string exportFile = string.Empty;
		/// <summary>
		/// Assigning a path also derives DocType from its extension. ReadDefaults and the
		/// serialization constructor write the field directly and skip that step.
		/// </summary>
		public string ExportFile 
		{ 
			get { return exportFile; } 
			set 
			{ 
				exportFile = value; 

				// Get document type from file name
				if (!exportFile.EndsWith(Constants.ListLabelFill + DocType.ToString()))
				{
					if (exportFile != null && exportFile != string.Empty)
					{
						try
						{
							// For "C:\out\report.pdf", GetExtension gives ".pdf", ToUpper gives
							// ".PDF" and Remove strips the dot, leaving "PDF". A path without an
							// extension gives an empty string, Remove then throws, and the catch
							// below logs it.
							string extension = System.IO.Path.GetExtension(exportFile).ToUpper().Remove(0, 1);	// Remove '.'
							if (extension == "XLS")
								docType = ExportType.HTML;						// ListLabel does not support XLS printing
							else
							{
								// Matching is by exact upper-case name. An extension with no
								// matching name leaves docType unchanged.
								string[] names = Enum.GetNames(typeof(ExportType));
								for (int i=0; i < names.Length; i++)
									if (names[i] == extension)
									{
										// Casting the index assumes each member's value equals its
										// position in GetNames.
										docType = (ExportType)i;
										break;
									}
							}
						}
						catch (Exception ex)
						{
							// A failure only logs a warning. exportFile keeps the new value.
							Logging.Log(this, "ExportFile", ex, LoggingType.Warning);
						}
					}
				}
			} 
		}
		
		private string templateFile = string.Empty;
		public string TemplateFile { get { return templateFile; } set { templateFile = value; } }

		private bool launchApp = true;
		public bool LaunchApp { get { return launchApp; } set { launchApp = value; } }

		private ExportMode outputMode;
		public ExportMode OutputMode { get { return outputMode; } set { outputMode = value; } }

		public ReportData() 
		{ 
			CyDialogDefaultsEventArgs eventArgs = new CyDialogDefaultsEventArgs();
			// Looks up the configuration category for default dialog data for this instance and
			// reads the stored defaults into the fields. A missing category still gives LaunchApp
			// true and Printer mode.
			eventArgs.ConfigCategory = GlobalConfig.Categories[GlobalConfig.GetCategoryName(CyConfigCategoryType.DefaultDialogData, this)];
			ReadDefaults(eventArgs);
		}
		/// <summary>
		/// The copy constructor reads no configuration defaults, and every value comes from source.
		/// </summary>
		public ReportData(ReportData source) 
		{ 
			if (source == null)
				throw new BaseArgumentNullException("source", "Value could not be null."); 
			Clone(source, this);
		}

		#region Private
		private void Clone(ReportData source, ReportData dest)
		{
			// DocType is copied before ExportFile because the ExportFile setter compares the path
			// with the current DocType and may replace it from the extension.
			dest.DocType = source.docType;
			dest.ExportFile = source.exportFile;
			dest.TemplateFile = source.templateFile;
			dest.launchApp = source.launchApp;
			dest.outputMode = source.outputMode;
			// The Parent reference is shared, not duplicated, so a copy still points at the same
			// owner, such as the ReportWriter that registered itself.
			dest.Parent = source.Parent;
		}
		#endregion

		#region ICyDialogData Members
		/// <summary>
		/// Accepts only ReportData destinations. Null or another CyDialogData type throws.
		/// </summary>
		public override void CopyValuesTo(CyDialogData destination)
		{
			if (destination == null)
				throw new BaseArgumentNullException("destination"); 
			// Copying onto itself does nothing.
			if (destination == this)
				return;
			ReportData d = destination as ReportData;
			if (d == null)
				throw new BaseArgumentException("The destination is not of type ExportData.");
			Clone(this, d);
		}
		#endregion

		#region ICyDialogPageProvider Members
		/// <summary>
		/// Adds one export settings page under the given parent node if there is one, otherwise at
		/// the top level of the page container. Returns false only for null args.
		/// </summary>
		public virtual bool AddDialogPages(CyDialogPageArgs args)
		{
			if (args == null)
				return false;

			// Create Export page
			ReportDataPage exportPage = new ReportDataPage();
			exportPage.ListImage = ResourceHelper.LoadBitmap("Brivelin.CyCore.Images.Page.bmp");
			exportPage.TreeImage = ResourceHelper.LoadBitmap("Brivelin.CyCore.Images.TreeNode.bmp");
			// The page edits this instance directly through this reference.
			exportPage.SetDataReference(this);
			if (args.ParentPageNode != null)
				args.ParentPageNode.PageNodes.Add(exportPage);
			else
				args.PageContainer.PageNodes.Add(exportPage);

			return true;
		}
		#endregion

		#region ICyDialogDefaultsProvider Members
		/// <summary>
		/// Each of the five options is read on its own. A missing option makes the result false,
		/// but the others are still applied. An option with a null value falls back to an empty
		/// string, PDF, Printer or true.
		/// </summary>
		public virtual bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			bool success = true;
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			if (configCategory != null)
			{
				CyConfigOption option = configCategory.Options["TemplateFile"];
				if (option == null) success = false; else templateFile = option.Value != null ? (string)option.Value : string.Empty;
				option = configCategory.Options["ExportFile"];
				if (option == null) success = false; else exportFile = option.Value != null ? (string)option.Value : string.Empty;
				option = configCategory.Options["DocType"];
				if (option == null) success = false; else docType = option.Value != null ? (ExportType)option.Value : ExportType.PDF;
				option = configCategory.Options["OutputMode"];
				if (option == null) success = false; else outputMode = option.Value != null ? (ExportMode)option.Value : ExportMode.Printer;
				option = configCategory.Options["LaunchApp"];
				if (option == null) success = false; else launchApp = option.Value != null ? (bool)option.Value : true;
			}
			else
			{
				// Without a category, only LaunchApp and OutputMode are reset. The template,
				// export file and document type keep their current values.
				success = false;
				launchApp = true;
				outputMode = ExportMode.Printer;
			}
			return success;
		}

		/// <summary>
		/// Returns false without a category. Otherwise the result is whatever PersistChanges
		/// reports.
		/// </summary>
		public virtual bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
		{
			CyConfigCategory configCategory = eventArgs.ConfigCategory;
			if (configCategory == null)
				return false;

			CyConfigOption option;
			// An option is overwritten only when it was found and already holds a non-null value.
			option = configCategory.Options["TemplateFile", true];
			if (option != null)
				if (option.Value != null) option.Value = templateFile; 
			option = configCategory.Options["ExportFile", true];
			if (option != null)
				if (option.Value != null) option.Value = exportFile; 
			option = configCategory.Options["DocType", true];
			if (option != null)
				if (option.Value != null) option.Value = docType;
			option = configCategory.Options["OutputMode", true];
			if (option != null)
				if (option.Value != null) option.Value = outputMode;
			option = configCategory.Options["LaunchApp", true];
			if (option != null)
				if (option.Value != null) option.Value = launchApp;
			return configCategory.Configuration.PersistChanges();
		}
		#endregion

		#region ICloneable Members
		public override object Clone()
		{
			return new ReportData(this);
		}
		#endregion

		#region ISerializable Members
		/// <summary>
		/// These key names must match the ones read back in the protected constructor below,
		/// including the lower-case "docType".
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("docType", docType);
			info.AddValue("ExportFile", exportFile);
			info.AddValue("TemplateFile", templateFile);
			info.AddValue("LaunchApp", launchApp);
			info.AddValue("OutputMode", outputMode);
		}

		/// <summary>
		/// Restores the fields directly, so the ExportFile setter's type inference does not run and
		/// the stored DocType is kept.
		/// </summary>
		protected ReportData(SerializationInfo info, StreamingContext context) : base(info, context)
		{
			docType = (ExportType)info.GetValue("docType", typeof(ExportType));
			exportFile = (string)info.GetValue("ExportFile", typeof(string));
			templateFile = (string)info.GetValue("TemplateFile", typeof(string));
			launchApp = (bool)info.GetValue("LaunchApp", typeof(bool));
			outputMode = (ExportMode)info.GetValue("OutputMode", typeof(ExportMode));
		}
		#endregion
	}
}
