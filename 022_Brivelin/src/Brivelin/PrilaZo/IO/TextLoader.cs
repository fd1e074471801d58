using System;
using System.Windows.Forms;
using System.IO;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// A Loader for plain text files.
	/// </summary>
	public class TextLoader : ITextLoader
	{
		private FileTypeDescriptionList _supportedFileTypes;

		/// <summary>
		/// Constructs the Loader.
		/// </summary>
		public TextLoader()
		{
			_supportedFileTypes = new FileTypeDescriptionList(1);
			// Text files are the only supported type; the returned index is not used.
			int i = _supportedFileTypes.Add( 
				new FileTypeDescription(ResourceHelper.GetString("CommonFilterTextFiles"),
				"*.txt")
				);
		}

		/// <summary>
		/// The name of the Loader.
		/// </summary>
		public virtual string Name
		{
			get
			{
				return "Text Loader";
			}
		}

		/// <summary>
		/// All supported file types.
		/// </summary>
		public virtual FileTypeDescriptionList SupportedFileTypes
		{
			get
			{
				return _supportedFileTypes;
			}
		}
		
		/// <summary>
		/// Loads a plain text file into the <see cref="RichTextBox"/>.
		/// </summary>
		public virtual bool Load(RichTextBox richTextBox, String fileName)
		{
			if(richTextBox == null)
				return false;

			try
			{
				// A missing file gives false rather than an exception, as do any load errors
				// caught below.
				if(!File.Exists(fileName))
					return false;
				// PlainText mode reads the file as plain text, not as RTF markup.
				richTextBox.LoadFile(fileName, RichTextBoxStreamType.PlainText);				
				return true;
			}
			catch(Exception ex)
			{
				Logging.Log(this, "Text Loader Exception: ", ex.ToString(), LoggingType.ExceptionCaught);
				return false;
			}
		}
	}
}
