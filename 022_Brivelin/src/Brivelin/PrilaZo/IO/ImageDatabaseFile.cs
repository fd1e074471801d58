using System;
using System.IO;
using System.Collections.Generic;
using Brivelin.PrilaZo.Collections;

namespace Brivelin.PrilaZo.IO
{
	public class ImageDatabaseFile : BrivelinFile
	{
		#region Private Fields

		private ImageDatabase _ImageDatabase;

		#endregion

		#region Public Static Fields

		/// <summary>
		/// Default Image Database file name.
		/// </summary>
		public const string FileName = "images.dat";

		#endregion

		#region Constructors

		public ImageDatabaseFile()
		{
			this._ImageDatabase = new ImageDatabase();
		}

		public ImageDatabaseFile(ImageDatabase imageDatabase)
		{
			this._ImageDatabase = imageDatabase;
		}

		public ImageDatabaseFile(string path)
		{
			this._ImageDatabase = new ImageDatabase();

			bool dummy = this.Update(path);
		}

		#endregion

		#region Public Properties

		public ImageDatabase ImageDatabase
		{
			get { return this._ImageDatabase; }
		}

		#endregion

		#region Base Class Overrides

		public override bool Read(string fileName)
		{
			bool successState = base.Read(fileName);
			
			if(successState)
			{
				foreach(FileChunk chunk in this.Chunks)
				{
					if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_IMAGEDB)
					{
						// A chunk that cannot be decoded keeps the database as it was and fails the
						// read, so a caller does not write the empty database over the file.
						ImageDatabase database = this.ReadImageDatabase(chunk);
						if (database != null)
							this._ImageDatabase = database;
						else
							successState = false;
					}
					if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_STRINGS)
					{
						foreach(Brivelin.PrilaZo.Globalization.DictionaryEntry entry in BrivelinFile.DecodeStringChunk(chunk))
						{
							Brivelin.PrilaZo.Globalization.Dictionary.AddEntry(entry);
						}
					}
				}
			}

			return successState;
		}

		public override bool Write(string fileName)
		{
			FileChunk imageDatabaseChunk;

			// Clear chunks
			for(int count = 0; count < this.Chunks.Count; ++count)
			{
				FileChunk tmp = this.Chunks[count];
				this.Chunks[count] = null;
				tmp.Dispose();
			}
			this.Chunks.Clear();

			// Set header info...
			this.Header.Signature = BrivelinChunkIDs.CYG_CHUNK_ID_IMDB_FILEHEAD;
			this.Header.VersionHigh = 0;
			this.Header.VersionLow = 1;

			imageDatabaseChunk = this.CreateImageDatabaseChunk(this._ImageDatabase);
			if (imageDatabaseChunk == null)
			{
				return false;
			}
			this.Chunks.Add(imageDatabaseChunk);

			// String dictionary chunk(s)...
			Brivelin.PrilaZo.Globalization.DictionaryEntryList dictionaryEntries = 
				new Brivelin.PrilaZo.Globalization.DictionaryEntryList();
			foreach(KeyValuePair<string, ImageData> image in _ImageDatabase)
			{
				dictionaryEntries.AddRange(Brivelin.PrilaZo.Globalization.Dictionary.GetEntries(image.Value.NameGuid));
			}
			Brivelin.PrilaZo.Globalization.DictionaryEntryList[] dictionaryByCultre = 
				Brivelin.PrilaZo.Globalization.Dictionary.SplitListByLocale(dictionaryEntries);
			if (dictionaryByCultre != null)
			{
				for (int localeIndex = 0; localeIndex < dictionaryByCultre.Length; localeIndex++)
				{
					Brivelin.PrilaZo.Globalization.DictionaryEntryList entryList = dictionaryByCultre[localeIndex];
					FileChunk stringsChunk = BrivelinFile.CreateStringChunk(entryList[0].EntryCultureLCID, entryList);

					if (stringsChunk != null)
					{
						int dummyIndex = this.Chunks.Add(stringsChunk);
					}
				}
			}

			// Test, if base write succeeds...
			if (base.Write(fileName))
			{
				// Hide the file...
				File.SetAttributes(fileName, FileAttributes.Hidden);
				return true;
			}
			else
			{
				return false;
			}
		}
		#endregion

		#region Public Methods

		public bool Update(string path)
		{
			bool valueChanged = false;

			// Get Image files from path...
			string[] files = Directory.GetFiles(path);
			// Create image file list...
			BaseList<string> imagesList = new BaseList<string>(files.Length);

			foreach (string file in files)
			{
				// Add image file to list...
				if (IOManager.IORegistry[CyFileType.Image].IsSupportedFileType(file))
				{
					// User string type for case-insensitive search...
					imagesList.Add(Path.GetFileName(file).ToLower());
				}
			}

			// Sweep unused entries from database... We can not simply remove the removed files
			// from our database, as maintence user comments entered into the database might otherwise
			// be lost...
			BaseList<string> garbageList = null; // allocation on demand...
			foreach (KeyValuePair<string, ImageData> entry in this._ImageDatabase)
			{
				// If this image file is not known to our database, store it for asynchroneus removal...
				if (!imagesList.Contains(entry.Key))
				{
					if (garbageList == null)
						garbageList = new BaseList<string>(files.Length);

					garbageList.Add(entry.Key);
					continue;
				}
			}

			// If we found an orphaned image file name, remove all entries referencing this
			// orphaned file name...
			if (garbageList != null)
			{
				valueChanged = (garbageList.Count > 0);

				foreach (string garbage in garbageList)
				{
					Brivelin.PrilaZo.Globalization.Dictionary.RemoveEntry(this._ImageDatabase[garbage].NameGuid);
					this._ImageDatabase.Remove(garbage);
				}
			}

			// Create new entries for all found files that are unknown to our database...
			foreach (string imageFile in imagesList)
			{
				// add image...
				if (!this._ImageDatabase.ContainsKey(imageFile))
				{
					// Set change flag if any new files have been added...
					valueChanged = true;

					ImageData data = new ImageData();
					// add to database
					this._ImageDatabase.Add(imageFile, data);
					// add name to dictionary...
					Brivelin.PrilaZo.Globalization.Dictionary.AddEntry(data.NameGuid, imageFile);
				}
			}

			return valueChanged;
		}

		#endregion

		#region Private Methods

		private ImageDatabase ReadImageDatabase(FileChunk imageDatabaseChunk)
		{
			ImageDatabase database = null;
			MemoryStream databaseStream = null;
			BinaryReader reader = null;

			try
			{
				reader = imageDatabaseChunk.OpenRead();

				int databaseBytes = reader.ReadInt32();
				byte[] databaseBuffer = reader.ReadBytes(databaseBytes);
				databaseStream = new MemoryStream(databaseBuffer);
				database = (ImageDatabase)Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Deserialize(databaseStream);

				databaseStream.Close();
				
				imageDatabaseChunk.Close();

				return database;
			}
			catch (Exception e)
			{
				Logging.Log(this, "Could not read image database",e.ToString(), LoggingType.ExceptionCaught);
				return null;
			}
			finally
			{
				imageDatabaseChunk.Close();
			}
		}

		private FileChunk CreateImageDatabaseChunk(ImageDatabase imageDatabase)
		{
			FileChunk imageDatabaseChunk = null;
			MemoryStream databaseStream = null;
			BinaryWriter writer = null;

			try
			{
				imageDatabaseChunk = new FileChunk(BrivelinChunkIDs.CYG_CHUNK_ID_IMAGEDB);
				writer = imageDatabaseChunk.OpenWrite();
				databaseStream = new MemoryStream();

				Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize(databaseStream, imageDatabase);

				writer.Write((int)databaseStream.Length);
				writer.Write(databaseStream.GetBuffer(), 0, (int)databaseStream.Length);

				databaseStream.Close();

				imageDatabaseChunk.Close();

				return imageDatabaseChunk;
			}
			catch (Exception e)
			{
				Logging.Log(this, "Could not create image database chunk",e.ToString(), LoggingType.ExceptionCaught);
				if (imageDatabaseChunk != null)
				{
					imageDatabaseChunk.Close();
					imageDatabaseChunk.Dispose();
				}
				return null;
			}
		}
		#endregion
	}
}
