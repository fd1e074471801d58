using System;
using System.Windows.Forms;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// <code>TextWriter</code> implements the IWriter
	/// interface for storing plain text files from a
	/// <code>RichTextBox</code> to disk.
	/// </summary>
	public class TextWriter : Writer, ITextWriter
	{
		/// <summary>
		/// Constructs the Text Writer.
		/// </summary>
		public TextWriter() : base(1)
		{
			// Fills the single slot reserved by base(1), so index 0 is the text type
			// ValidateFileExtension falls back on.
			int i = SupportedFileTypes.Add( 
				new FileTypeDescription( ResourceHelper.GetString("CommonFilterTextFiles"),
				"*.txt")
				);
		}
		
		/// <summary>
		/// Name of the Writer.
		/// </summary>
		public override string Name
		{
			get
			{
				return "Text Writer";
			}
		}

		/// <summary>
		/// Writes the content of the <code>RichTextBox</code> into
		/// a text file.
		/// </summary>
		/// <param name="richTextBox">The textbox</param>
		/// <param name="fileName">Path of the target file</param>
		/// <returns>True if writing the content was successful</returns>
		public virtual bool Write(RichTextBox richTextBox, String fileName)
		{
			if(richTextBox == null)
                throw new BaseArgumentNullException("richTextBox");
			// A null or empty name returns false, but a null text box throws instead.
			if(fileName == null || fileName == String.Empty) return false;
			// Files get a .txt extension when they have none or a foreign one, so the saved name
			// can differ from fileName.
			String fileWithExtension = ValidateFileExtension(fileName);
			try
			{				
				richTextBox.SaveFile(fileWithExtension, RichTextBoxStreamType.PlainText);
				return true;
			}
			catch(Exception ex)
			{
				Logging.Log(this, "Text Writer Exception: ", ex.ToString(), LoggingType.ExceptionCaught);
				return false;
			}
		}
	}
}
