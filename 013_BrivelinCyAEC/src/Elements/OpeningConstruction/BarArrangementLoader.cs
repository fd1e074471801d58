using System;
using System.IO;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.PrilaZo.Serialization;

namespace Brivelin.CyAEC.Elements.OpeningConstruction {
	//*********************************************************
	/// <summary>Loads BarArrangements from *.cyBarArrangement file format.
	/// </summary>
	/// <version major="1", minor="0", revision="0" date="2006-08-06" />
	//*********************************************************
	public class BarArrangementLoader : IBarArrangementLoader, ILoader, IBrivelinLoader, ILoaderPreviewProvider {
		#region Construction / Destruction
		//============================================================
		// Construction / Destruction
		//============================================================
		//------------------------------------------------------------
		/// <summary>Constructor.</summary>
		//------------------------------------------------------------
		public BarArrangementLoader() {
			supportedFileTypes = new FileTypeDescriptionList(1);
			supportedFileTypes.Add(
				new FileTypeDescription(ResourceHelper.GetString("Loader.BarArrangementFileFilterText"), BarArrangementWriter.FILE_TYPE_EXTENSION));
		}
		#endregion

		#region Public Properties
		//============================================================
		// Public Properties
		//============================================================
		//------------------------------------------------------------
		/// <summary>Gets the name of the loader.</summary>
		//------------------------------------------------------------
		public virtual string Name {
			get { return "CyGrafik BarArrangmenent Loader"; }
		} //---------------------

		//------------------------------------------------------------
		/// <summary>Gets the list of supported file types.</summary>
		//------------------------------------------------------------
		public virtual FileTypeDescriptionList SupportedFileTypes {
			get { return supportedFileTypes; }
		} //---------------------
		#endregion

		#region IBrivelinLoader Members
		//============================================================
		// IBrivelinLoader Members
		//============================================================

		//------------------------------------------------------------
		/// <summary>Gets the file signature, e.g. for CyGrafik native format it is "CYG\0" or "CGP\0".</summary>
		//------------------------------------------------------------
		public FourCC Signature {
			get { return BarArrangementWriter.CYG_CHUNK_ID_BARARRANGEMENT_FILEHEAD; }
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

		#region ILoaderPreviewProvider Members
		//============================================================
		// ILoaderPreviewProvider Members
		//============================================================
		//------------------------------------------------------------
		/// <summary>Creates the preview information.
		/// <param name="file">File to load preview from.</param>
		/// </summary>
		//------------------------------------------------------------
		public PreviewInfo CreatePreviewInfo(string file) {
			return BrivelinFile.CreatePreviewInfo(file, IOManager.IORegistry[AECManager.CustomBarArrangementFileTypeID]);
		}
		#endregion

		#region Loader Methods
		//============================================================
		// Loader Methods
		//============================================================
		//------------------------------------------------------------
		/// <summary>
		/// Try to load a single barArrangement from the given file.
		/// </summary>
		/// <param name="fileName">Source file name.</param>
		/// <returns>Returns the loaded barArrangement or null if an error occurred.</returns>
		//------------------------------------------------------------
		public virtual BarArrangement Load(string fileName) {
			BarArrangement barArrangement = null;
			Stream stream = null;

			try {
				if (!File.Exists(fileName)) {
					return null;
				}

				stream = new FileStream(
					fileName, FileMode.Open, FileAccess.Read, FileShare.Read);

				// load a FileChunk chunk from file
				using (BrivelinFile cygFile = new BrivelinFile()) {
					if (!cygFile.Read(stream)) {
						throw new BaseException("Could not read CyGrafik file.");
					}

					// configure the serialization context for direct serialization/deserialization
					SerializationContext context =
						(Util.DefaultFormatter.Context.Context as SerializationContext);
					if (context != null) {
						context.CurrentLoader = this;
						context.CurrentWriter = null;
						context.FileVersionHigh = cygFile.Header.VersionHigh;
						context.FileVersionLow = cygFile.Header.VersionLow;
					}

					// look for the targeted chunk
					foreach (FileChunk chunk in cygFile.Chunks) {
						if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_BAR_ARRANGEMENT) {
							barArrangement = LoadBarArrangementFromChunk(chunk);
							if (barArrangement == null) {
								throw new BaseNullReferenceException("Error when loading BarArrangement from chunk.");
							}
						}
					}
				}
				
				stream.Close();
				return barArrangement;
			}
			catch (Exception ex) {
				Logging.Log(this, "Loader.ErrorMessageBoxText", ex.ToString(), LoggingType.Error);
				if (stream != null) {
					stream.Close();
				}
				return null;
			}
		}

		//------------------------------------------------------------
		/// <summary>Loads barArrangement data from chunk with single object.</summary>
		/// <param name="fileChunk">FileChunk with the coded object data.</param>
		//------------------------------------------------------------
		private BarArrangement LoadBarArrangementFromChunk(FileChunk fileChunk) {
			try {
				BinaryReader reader = fileChunk.OpenRead();

				int length = reader.ReadInt32();
				byte[] objectData = reader.ReadBytes(length);
				MemoryStream memStream = new MemoryStream(objectData);
				BarArrangement barArrangement = (BarArrangement)Util.DefaultFormatter.Deserialize(memStream);
				memStream.Close();
				fileChunk.Close();
				return barArrangement;
			}
			catch (System.Runtime.Serialization.SerializationException ex) {
				Logging.Log(this, "Loader.ErrorMessageBoxText", ex.ToString(), LoggingType.Error);
				return null;
			}
			catch (Exception ex) {
				Logging.Log(this, "Loader.ErrorMessageBoxText", ex.ToString(), LoggingType.Error);
				return null;
			}
			finally {
				fileChunk.Close();
			}
		}
		#endregion

		#region Private Fields
		//============================================================
		// Private Fields
		//============================================================
		private readonly FileTypeDescriptionList supportedFileTypes;
		#endregion
	}
}
