/*
 * Saves a bar arrangement as a chunked file. Write checks its arguments and adjusts the file name.
 * It can render a preview bitmap from the bar editor's shared 2D view. It then builds a file with
 * a header, a data chunk and, if one was made, a preview chunk. CreateChunkForBarArrangement
 * serializes the arrangement through the shared default formatter and stores it as a
 * length-prefixed byte block, which BarArrangementLoader reads back as an int length followed by
 * that many bytes. The signature and version properties fill the header, and the loader exposes
 * the same signature field.
 */
namespace Brivelin.CyAEC.Elements.OpeningConstruction {
	using System;
	using System.IO;
	using System.Drawing;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.IO;
	using Brivelin.PrilaZo.Serialization;
	using Brivelin.CyCore.V2D;
	using Brivelin.CyAEC.Controls.OpeningConstruction;

	//*********************************************************
	/// <summary>Writes barArrangement data to a *.CyBarArrangement file.
	/// </summary>
	/// <version major="1", minor="0", revision="0" date="2006-08-06" />
	//*********************************************************
	public partial class BarArrangementWriter : Writer, IBarArrangementWriter, IBrivelinWriter, IWriter {
		// stand-in: the bar arrangement file extension is in no file; it holds its own name.
		internal const string FILE_TYPE_EXTENSION = "FILE_TYPE_EXTENSION";

		#region Construction / Destruction
		//============================================================
		// Construction / Destruction
		//============================================================
		//------------------------------------------------------------
		/// <summary>Constructor.</summary>
		//------------------------------------------------------------
		public BarArrangementWriter()
			: base(1) {
			// Registers the one file type this writer offers; the loader registers the same
			// extension constant, so files written here match what it lists.
			int idx = this.SupportedFileTypes.Add(
				new FileTypeDescription(
				ResourceHelper.GetString("Writer.BarArrangementFileFilterText"),
				FILE_TYPE_EXTENSION));

			// Sets up the preview options that Write later reads by key; the size constants below
			// give a 64 by 64 pixel image.
			WriterOptions.AddDefaultPreviewProperties(true, PREVIEW_IMAGE_WIDTH, PREVIEW_IMAGE_HEIGHT);
			WriterOptions.AddPreviewNameProperty("");
		}
		#endregion

		#region IBrivelinWriter Members
		/// <summary>
		/// Used both as this writer's header signature and as the loader's Signature, so the two
		/// sides agree on the file head.
		/// </summary>
		public static FourCC CYG_CHUNK_ID_BARARRANGEMENT_FILEHEAD = new FourCC("BA_F");
		//============================================================
		// IBrivelinWriter Members
		//============================================================
		//------------------------------------------------------------
		/// <summary>Gets the Name of the CyGrafik writer.</summary>
		//------------------------------------------------------------
		public override string Name {
			get { return "CyGrafik BarArrangmenent Writer"; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>Gets the file signature, e.g. for CyGrafik native format it is "CYG\0" or "CGP\0".</summary>
		//------------------------------------------------------------
		public FourCC Signature {
			get { return CYG_CHUNK_ID_BARARRANGEMENT_FILEHEAD; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>Gets the file version high for CyGrafik native format. Set to 0.</summary>
		//------------------------------------------------------------
		public int VersionHigh {
			get { return 0; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>Gets the file version low for CyGrafik native format. Set to 1.</summary>
		//------------------------------------------------------------
		public int VersionLow {
			get { return 1; }
		} //---------------------
		#endregion

		#region Public Methods
		//============================================================
		// Public Methods
		//============================================================
		//------------------------------------------------------------
		/// <summary>Writes the given BarArrangement to a specified CyGrafik compliant barArrangement file.
		/// <param name="barArrangement">BarArrangement to write.</param>
		/// <param name="fileName">Single output file name.</param>
		/// </summary>
		/// <exception cref="BaseArgumentNullException" />
		//------------------------------------------------------------
		public virtual bool Write(
			BarArrangement barArrangement,
			string fileName) {

			if (barArrangement == null) {
				throw new BaseArgumentNullException("barArrangement");
			}

			// A null or empty name returns false without throwing, while a null arrangement
			// throws.
			if (fileName == null || fileName == string.Empty) {
				return false;
			}
			string targetFileName = ValidateFileExtension(fileName);

			//-----------------------------
			// create and save preview bitmap first
			//-----------------------------
			FileChunk fileChunkPreview = null;
			// The preview comes from a static view on the bar editor dialog; when that view is
			// null, the file is written without a preview chunk.
			View2DControl view = BarEditorDialog._2DControl;
			if ((bool)base.WriterOptions[Brivelin.PrilaZo.IO.WriterOptions.PreviewKey] && view != null) {
				// Preview errors are logged and swallowed so that the data file is still written.
				try {
					Bitmap bitmap = view.GetImage(
						(int)base.WriterOptions[Brivelin.PrilaZo.IO.WriterOptions.PreviewWidthKey],
						(int)base.WriterOptions[Brivelin.PrilaZo.IO.WriterOptions.PreviewHeightKey]) as Bitmap;

					if (bitmap != null) {
						fileChunkPreview = BrivelinFile.CreatePreviewChunk(
							bitmap, (string)base.WriterOptions[Brivelin.PrilaZo.IO.WriterOptions.PreviewNameKey], targetFileName);

						bitmap.Dispose();
					}
				}
				catch (Exception ex) {
					Logging.Log(this, "Writer.ErrorMessageBoxText", ex, LoggingType.Error);
				}
			}

			//-----------------------------
			// now create main chunk containing the actual CyBarArrangement data
			//-----------------------------
			Stream stream = null;
			try {
				// FileMode.Create replaces the contents of any existing file with this name.
				stream = new FileStream(targetFileName, FileMode.Create);
				bool ret = false;

				using (BrivelinFile cygFile = new BrivelinFile()) {
					cygFile.Header.Signature = CYG_CHUNK_ID_BARARRANGEMENT_FILEHEAD;
					cygFile.Header.VersionHigh = VersionHigh;
					cygFile.Header.VersionLow = VersionLow;

					// configure the serialization context for direct serialization/deserialization
					SerializationContext context =
						(Util.DefaultFormatter.Context.Context as SerializationContext);
					// The shared context must point at this writer and the header version before
					// CreateChunkForBarArrangement runs, because that is where serialization
					// happens.
					if (context != null) {
						context.CurrentLoader = null;
						context.CurrentWriter = this;
						context.FileVersionHigh = cygFile.Header.VersionHigh;
						context.FileVersionLow = cygFile.Header.VersionLow;
					}

					FileChunk fileChunk = CreateChunkForBarArrangement(barArrangement);
					if (fileChunk != null) {
						int idx = cygFile.Chunks.Add(fileChunk);
					}
					if (fileChunkPreview != null) {
						int idx = cygFile.Chunks.Add(fileChunkPreview);
					}

					// The && means cygFile.Write runs only when the data chunk exists; if chunk
					// creation failed, nothing is written to the stream and the result is false.
					ret = fileChunk != null && cygFile.Write(stream);
				}

				stream.Close();
				return ret;
			}
			catch (Exception ex) {
				// Any exception from creating the stream or writing the file ends here: it is
				// logged, the stream is closed if it was opened, and false is returned.
				Logging.Log(this, "Writer.ErrorMessageBoxText", ex, LoggingType.Error);
				if (stream != null) {
					stream.Close();
				}
				return false;
			}
		}
		#endregion

		#region Private Methods
		//============================================================
		// Private Methods
		//============================================================
		//------------------------------------------------------------
		/// <summary>This method does the actual writing work.
		/// <param name="barArrangement">barArrangement to write.</param>
		/// </summary>
		//------------------------------------------------------------
		private FileChunk CreateChunkForBarArrangement(BarArrangement barArrangement) {
			FileChunk fileChunk = null;
			try {
				fileChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_BAR_ARRANGEMENT);
				BinaryWriter writer = fileChunk.OpenWrite();

				// Serializing into memory first gives the byte count, which is written as an int
				// prefix ahead of the data.
				MemoryStream memStream = new MemoryStream();
				Util.DefaultFormatter.Serialize(memStream, barArrangement);
				writer.Write((int)memStream.Length);
				// GetBuffer returns the whole internal buffer, which can be larger than the data,
				// so the count is bounded by Length. For example, with 180 bytes serialized into a
				// 256-byte buffer, the prefix is 180 and only bytes 0 to 179 are written.
				writer.Write(memStream.GetBuffer(), 0, (int)memStream.Length);
				memStream.Close();
				fileChunk.Close();
				return fileChunk;
			}
			catch (Exception ex) {
				Logging.Log(this, "Writer.ErrorMessageBoxText", ex.ToString(), LoggingType.Error);
				// A partly built chunk is closed and disposed here; the null result tells Write
				// not to add it and to report failure.
				if (fileChunk != null) {
					fileChunk.Close();
					fileChunk.Dispose();
				}
				return null;
			}
		}
		#endregion

		#region Private Fields
		//============================================================
		// Private Fields
		//============================================================
		private const int PREVIEW_IMAGE_WIDTH = 64;
		private const int PREVIEW_IMAGE_HEIGHT = 64;
		#endregion
	}
}
