using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore.Export
{
	/// <summary>
	/// Registers .lst files as report templates for the open file dialogs.
	/// </summary>
	public class ReportTemplateLoader : ILoader
	{
		#region Private Members
		private FileTypeDescriptionList fileTypes;
		#endregion

		public ReportTemplateLoader()
		{
			this.fileTypes = new FileTypeDescriptionList(1);
			// Single entry, matching the capacity of 1 above.
			int loaderIndex = fileTypes.Add(new FileTypeDescription(ResourceHelper.GetString("Report Templates"), "lst"));
		}

		#region ILoader Members
		///<summary>
		/// Gets the name of the loader.
		///</summary>
		public virtual string Name
		{
			get { return "ReportTemplateLoader"; }
		}

		///<summary>
		/// Gets the file types supported by the loader.
		///</summary>
		public virtual FileTypeDescriptionList SupportedFileTypes
		{
			get { return this.fileTypes; }
		}
		#endregion
	}
}
