/*
 * Pairs a file type with an optional loader or writer so it can be one entry of a file-filter
 * combo box. The text shown for the entry is what ToString returns.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyGUI {
	public class FileFilterComboItem {
		#region Member variables

        IFileTypeDescription fileType;
		ILoader loader;
		IWriter writer;
		string text = String.Empty;

		#endregion

		#region Constructors

		/// <summary>
		/// This is the show-all-files entry: it has no file type, loader or writer, only a
		/// localized label.
		/// </summary>
		public FileFilterComboItem () {
			this.text = ResourceHelper.GetString ("CyGUI.LoadSaveCommon.ShowAllFiles");
		}

		public FileFilterComboItem (IFileTypeDescription fileType) {
			// A null file type leaves text as String.Empty and FileType as null, so the entry
			// shows blank.
			if (fileType != null) {
				text = fileType.ComposeFileDialogFilterText ();
				this.fileType = fileType;
			}
		}

		/// <summary>
		/// Chains to the file-type constructor first, so the text still comes from the file type.
		/// </summary>
		public FileFilterComboItem (IFileTypeDescription fileType, ILoader loader) : this (fileType) {
			this.loader = loader;
		}

		public FileFilterComboItem (IFileTypeDescription fileType, IWriter writer) : this (fileType) {
			this.writer = writer;
		}

		#endregion

		#region Properties

		public string Text {
			get {
				return text;
			}
		}

		public IFileTypeDescription FileType {
			get {
				return fileType;
			}
		}

		public ILoader Loader {
			get {
				return loader;
			}
		}	
		
		public IWriter Writer {
			get {
				return writer;
			}
		}		

		#endregion

		#region Methods

		#region ToString

		/// <summary>
		/// Handles the ToString () call.
		/// For combo boxes etc this will determine the displayed text.
		/// </summary>
		public override string ToString () {
			return text;
		}

		#endregion

		#endregion
	}
}
