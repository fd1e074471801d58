using System;
using System.Text;

namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// One file type: its description and extensions. Extensions may be given as "txt", ".txt"
	/// or "*.txt"; they are kept as ".txt", and the first one is the default.
	/// </summary>
	[Serializable]
	public class FileTypeDescription : IFileTypeDescription
	{
		private readonly string _description;
		private readonly string[] _extensions;

		public FileTypeDescription(string description, params string[] extensions)
		{
			_description = description;
			_extensions = new string[(extensions != null) ? extensions.Length : 0];
			for (int i = 0; i < _extensions.Length; i++)
				_extensions[i] = Normalize(extensions[i]);
		}

		/// <summary>
		/// A description with room for extensionCount extensions, which the caller sets through
		/// Extensions.
		/// </summary>
		public FileTypeDescription(string description, int extensionCount)
		{
			_description = description;
			_extensions = new string[extensionCount];
		}

		public string Description
		{
			get { return _description; }
		}

		/// <summary>
		/// The first extension, or an empty string when there is none.
		/// </summary>
		public string DefaultExtension
		{
			get { return (_extensions.Length > 0) ? _extensions[0] : string.Empty; }
		}

		public string[] Extensions
		{
			get { return _extensions; }
		}

		/// <summary>
		/// Compares without regard to case; "TXT", ".txt" and "*.txt" all match ".txt".
		/// </summary>
		public bool IncludesExtension(string extension)
		{
			string ext = Normalize(extension);
			foreach (string e in _extensions)
			{
				if (string.Compare(e, ext, StringComparison.OrdinalIgnoreCase) == 0)
					return true;
			}
			return false;
		}

		/// <summary>
		/// "Text files (*.txt;*.log)|*.txt;*.log"
		/// </summary>
		public string ComposeFileDialogFilterText()
		{
			StringBuilder patterns = new StringBuilder();
			for (int i = 0; i < _extensions.Length; i++)
			{
				if (i > 0)
					patterns.Append(';');
				patterns.Append('*').Append(_extensions[i]);
			}
			return _description + " (" + patterns + ")|" + patterns;
		}

		public override string ToString()
		{
			return _description;
		}

		private static string Normalize(string extension)
		{
			if (extension == null)
				return string.Empty;
			string ext = extension.Trim().TrimStart('*');
			if (ext.Length > 0 && ext[0] != '.')
				ext = "." + ext;
			return ext;
		}
	}
}
