/*
 * Reads a chunked document file into a Document. It walks the file's chunks once in order,
 * rebuilding the document, its BFoil objects and their children, and it collects materials,
 * textures and string entries along the way. Later passes resolve material references, call each
 * object's reference, solid-geometry and deserialization-finished hooks, drop empty ViewMan
 * instances and pass the document to the registered load handler. A progress dialog shows each
 * pass, and its cancel button sets a flag that the frequent CheckAbortLoading calls turn into an
 * abort. Failures are logged and pushed onto the exception stack, and a failed or cancelled load
 * returns null with the stream rewound.
 */
namespace Brivelin.CyCore.Serialization
{
	using System;
	using System.IO;
	using System.ComponentModel;
	using System.Runtime.Serialization;

	using System.Collections.Generic;
	using Brivelin.CyGUI;
	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.Globalization;
	using Brivelin.PrilaZo.IO;
	using Brivelin.PrilaZo.Serialization;
	using Brivelin.MeltaBex.Files;
	using Brivelin.MeltaBex.Public;
	using Brivelin.CyCore.Collections;
	using ResourceHelper = Brivelin.CyCore.ResourceHelper;

	/// <summary>
	/// Documentloader
	/// </summary>
	public class DocumentLoader : IDocumentLoader
    {
		#region members

        /// <summary>
        /// Holds the single file type this loader advertises, filled in by the constructor.
        /// </summary>
        private readonly FileTypeDescriptionList fileTypes;

		/// <summary>
		/// Collects materials and string entries while chunks are read, so they can be resolved
		/// after the chunk loop; it is reset at the start of each stream load.
		/// </summary>
		private readonly LoadReferenceContainer loadReferences = new LoadReferenceContainer();

		/// <summary>
		/// Created anew for each stream load; LoadReferenceContainer reads it through
		/// ProgressDialog to report its own passes in the same dialog.
		/// </summary>
		private      CyProgressDialog  progressDlg;
		/// <summary>
		/// Set by the dialog's cancel button and cleared at the start of each stream load;
		/// CheckAbortLoading turns it into a ProgressAbortException.
		/// </summary>
		private      bool              cancelFlag;
		/// <summary>
		/// Collects the exceptions of the current load and is exposed as BugStack, so callers can
		/// see what failed and whether the process was aborted.
		/// </summary>
		private      readonly ExceptionStack exceptionStack = new ExceptionStack();

		/// <summary>
		/// Static, so it is shared by all loaders: it holds the document whose views
		/// CloseDocumentViews is closing, which lets IsClosingDocument answer for code that runs
		/// during that close.
		/// </summary>
		private      static Document   closeDoc;

		#endregion

		#region construction

		/// <summary>
		/// Documentloader Constructor
		/// </summary>
		public DocumentLoader()
		{
			// Capacity of one, for the one file type added below.
			this.fileTypes = new FileTypeDescriptionList(1);
			int descriptionIndex = this.fileTypes.Add(new FileTypeDescription(
				ResourceHelper.GetString("DCU_FileDescriptionCYP"), FileExtensions.ExtensionCYP));
		}

		#endregion

		#region properties

		/// <summary>
		/// Returns the loaders name, eg: CYP for BrivelinDocuments
		/// </summary>
		public virtual String Name
		{
			get
			{
				return "CYP";
			}
		}

		/// <summary>
		/// Returns the list of file types supported by the loader
		/// </summary>
		public virtual FileTypeDescriptionList SupportedFileTypes
		{
			get
			{
				return fileTypes;
			}
		}

		/// <summary>
		/// Creates a CygFileInfoPreview object
		/// </summary>
		/// <param name="file"></param>
		public PreviewInfo CreatePreviewInfo(string file)
		{
			return BrivelinFile.CreatePreviewInfo(file, CyFileType.Document);
		}

		/// <summary>
		/// ChunkID Signature
		/// </summary>
		public FourCC Signature
		{
			get 
			{
				return BrivelinChunkIDs.CYG_CHUNK_ID_CYP_FILEHEAD;
			}
		}

		/// <summary>
		/// High version number for this file format
		/// </summary>
		public int VersionHigh
		{
			get 
			{
				return 0;
			}
		}
		
		/// <summary>
		/// Low version number for this file format
		/// </summary>
		public int VersionLow
		{
			get 
			{
				return 6;
			}
		}

		/// <summary>
		/// Exception stack
		/// </summary>
		public ExceptionStack BugStack
		{
			get 
			{
				return exceptionStack;
			}
		}

		#endregion

		#region methods

		/// <summary>
		/// Loads a file from disk
		/// </summary>
		/// <param name="fileName"></param>
		/// <param name="documentDelegates"></param>
		public virtual Document Load(String fileName, EventHandlerList documentDelegates)
		{
			Stream stream = null;

			exceptionStack.Reset();

			try
			{
				// A missing file becomes a user-facing exception, which the catch below records on
				// the stack instead of rethrowing.
				if (!File.Exists(fileName))
				{
					throw new BaseUserException(
						"File not found",
						String.Format(
						@"{0}:{1}{1}{2}",
						ResourceHelper.GetString("BrivelinDocument file not found"),
						Environment.NewLine,
						fileName
						));
				}

				// Opened read-only, while still letting other readers share the file.
				stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read);
				// The stream overload handles its own errors and returns null on failure, veto or
				// cancel, so the file name is set only on a real result.
				Document returnValue = Load(stream, documentDelegates);
				stream.Close();
				if (returnValue != null)
				{
					returnValue.DocumentFileName = fileName;
				}
				return returnValue;
			}
			catch (Exception exc)
			{
				// Reached mainly when the file is missing or the stream cannot be opened; the
				// caller gets null and finds the cause in BugStack.
				Logging.Log(this, "CygDocLoader::Load", exc, LoggingType.Error);
				AppendExceptionToStack(exc);
				exceptionStack.ProcessAborted = true;
				if (stream != null)
				{
					stream.Close();
				}			
			}
			finally
			{
				GC.Collect();
				GC.WaitForPendingFinalizers();
			}

			return null;
		}

		/// <summary>
		/// Loads a file from a stream
		/// </summary>
		/// <param name="inStream"></param>
		/// <param name="documentDelegates"></param>
		public virtual Document Load(Stream inStream, EventHandlerList documentDelegates)
		{
			// Remembered so every failure, veto or cancel path can rewind the stream to where the
			// caller left it.
			long streamPos = inStream.Position;
			exceptionStack.Reset();
			Document returnValue = null;
			cancelFlag = false;
			progressDlg = new CyProgressDialog();
			progressDlg.Text = ResourceHelper.GetString("PRD_LoadDocumentCaption");
			progressDlg.OverallText = ResourceHelper.GetString("PRD_LoadDocumentInProgress");
			progressDlg.ShowBothBars = false;
			// A cancel click only takes effect at the next CheckAbortLoading call, which throws
			// ProgressAbortException into the catch below.
			progressDlg.CancelClicked += new EventHandler(this.progressDialog_CancelClick);
			progressDlg.Show(Application.MDIWindow);
			try
			{
				// Drops materials and strings left over from an earlier load by this loader.
				loadReferences.Reset();
				int numBFoils     = 0;
				int numChildren   = 0;

				using (BrivelinFile cygFile = new BrivelinFile())
				{
					// Reads the whole chunk list from the stream up front; the loop below then
					// walks Chunks in file order.
					if (!cygFile.Read(inStream))
					{
						throw new BaseException("Failed to read BrivelinFile");	
					}

					// in serialization context remember current loader
					// the first chunk enumerated must be the document chunk!
					// for all other publics of Document::Load we don't
					// need this, since the cypfilehead chunk is written within Write
					StreamingContext strmContext = Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Context;
					// Objects deserialized below can call CheckFileVersion with this context,
					// which reads the loader and the header versions set here. If the formatter's
					// context is not a SerializationContext, nothing is set and that check returns
					// false.
					SerializationContext cyContext = strmContext.Context as SerializationContext;
					if (cyContext != null)
					{
						cyContext.CurrentLoader        = this;
						cyContext.CurrentWriter        = null;
						cyContext.FileVersionHigh      = cygFile.Header.VersionHigh;
						cyContext.FileVersionLow       = cygFile.Header.VersionLow;
					}
				    
					int count = 1;
					// First pass: progress counts chunks, with count running from 1 to
					// Chunks.Count.
					progressDlg.OverallMaximum = cygFile.Chunks.Count;
					CheckAbortLoading();

					// Only the latest BFoil is tracked, so each BGroup and BaseObject chunk
					// attaches to the BFoil chunk read most recently before it.
					BFoil tempFoil    = null;
					BGroup tempGroup  = null;
					BaseObject tempBaseObject = null;

					foreach (FileChunk chunk in cygFile.Chunks)
					{
						progressDlg.OverallValue = count;
						CheckAbortLoading();
						
						progressDlg.OverallText = String.Format(
                            ResourceHelper.GetString("PRD_PassReading"),
                            ResourceHelper.GetString("LDR_ChunkCaption"),
                            count,
					        cygFile.Chunks.Count
					        );
						CheckAbortLoading();
					
						// The document chunk must come before any BFoil chunk: ReadBFoilChunk
						// throws while returnValue is still null, and that aborts the whole load.
						if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_DOC)
						{
							returnValue = ReadDocument(chunk, cygFile.Header);
							if (returnValue == null)
							{
								throw new BaseNullReferenceException("document read failed");
							}

							// Lets the caller veto the load after seeing the decoded document and
							// any exceptions so far.
							DocumentCancelEventArgs doce      = new DocumentCancelEventArgs(returnValue, exceptionStack);
							DocumentCancelEventHandler handler = documentDelegates[DocumentDelegateTypes.CancelLoadDocumentDelegate] as DocumentCancelEventHandler;
							if (handler != null)
							{
								handler(doce);
							}
							if (doce.Cancel)
							{
								// A vetoed load returns null with the stream rewound; the finally
								// block still closes the dialog, and the exception stack is not
								// marked aborted.
								inStream.Position = streamPos;
								return null;
							}
						}
						else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_BFOIL)
						{
							// A BFoil that fails with a SerializationException comes back as a
							// BFoilBlackBox and is still added; any other failure yields null, and
							// the throw below aborts the load.
							tempFoil = ReadBFoilChunk(chunk, returnValue);
							if (tempFoil != null && returnValue != null)
							{
								tempFoil.Document = returnValue;
								returnValue.DocumentGroup.AddBaseObject(tempFoil);
								++numBFoils;
							}
							else
							{
								throw new BaseNullReferenceException("read BFoil failed");
							}
						}
						else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_BGROUP)
						{
							// A BGroup that fails to read, or that arrives before any BFoil, is
							// dropped without aborting and is not counted in numChildren.
							tempGroup = ReadBGroupChunk(chunk, returnValue);
							if (tempGroup != null && tempFoil != null)
							{
								tempGroup.Document = returnValue;
								tempFoil.AddBaseObject(tempGroup);
								++numChildren;
							}
						}
						else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_BASEOBJECT)
						{
							// Counts the exceptions first, so the code below can tell whether this
							// read pushed a new one.
							int stackedBefore = exceptionStack.Exceptions != null ? exceptionStack.Exceptions.Count : 0;
							tempBaseObject = ReadBaseObjectChunk(chunk);
							if (tempBaseObject != null && tempFoil != null)
							{
								tempBaseObject.Document = returnValue;
								tempFoil.AddBaseObject(tempBaseObject);
								++numChildren;
							}
							else if (tempFoil != null)
							{
								// try to load item as black box
								if (tempFoil.objectBlackBox == null)
								{
									tempFoil.objectBlackBox = new FileChunkList();
								}

								// An unreadable object is kept as a clone of its raw chunk in the
								// current BFoil's black-box list, so its bytes survive; an object
								// that arrives before any BFoil is dropped.
								FileChunk clonedChunk = (FileChunk)chunk.Clone();
								if (exceptionStack.Exceptions != null)
								{
									// The newest exception is tagged with the BFoil and the cloned
									// chunk only when this read added it; ReadBaseObjectChunk does
									// not push SerializationExceptions, so those items are stored
									// untagged.
									if (exceptionStack.Exceptions.Count > stackedBefore)
									{
										IDocumentException dce = exceptionStack.Exceptions.Peek() as IDocumentException;
										if (dce != null)
										{
											dce.Foil      = tempFoil;
											dce.FileChunk = clonedChunk;
										}
									}
								}

								int index = tempFoil.objectBlackBox.Add(clonedChunk);
							}
						}
						else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_MATERIAL)
						{
							// Materials are only decoded here. Their texture and name references
							// are resolved after the loop, once every texture and string chunk has
							// been read, so the order of those chunks relative to materials does
							// not matter.
							LoadMaterialAndReferences materialAndRefs = new LoadMaterialAndReferences();
							materialAndRefs.Mat = CygFile.DecodeMaterialChunk(chunk,
								out materialAndRefs.FirstTextureRef,
								out materialAndRefs.SecondTextureRef,
								out materialAndRefs.NormalMapRef, 
								out materialAndRefs.MaterialNameRef, 
								true);
							loadReferences.ReferencedMaterials.Add(materialAndRefs);
						}
						else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_TEXTURE)
						{
							ITexture newTexture = CygFile.DecodeTextureChunk(chunk);
							if (newTexture != null)
							{
								SceneManager.AddTexture(newTexture);
							}
						}
						else if (chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_STRINGS)
						{
							// Entries from several string chunks accumulate into one list.
							DictionaryEntryList dels = BrivelinFile.DecodeStringChunk(chunk);
							if (loadReferences.DictionaryEntries == null)
							{
								loadReferences.DictionaryEntries = dels;
							}
							else
							{
								loadReferences.DictionaryEntries.AddRange(dels);
							}
						}
						++count;
					}
				} // end using(BrivelinFile cygFile = ...)

				// The later passes run only if a document chunk was found; a file without one
				// returns null without any exception being recorded.
				if (returnValue != null)
				{
					loadReferences.ReconstructMaterialAndTextureReferences(returnValue, this);
					int loadCounter = 1;
					// Second pass, one step per BFoil and per child: for example, 2 BFoil objects
					// with 3 children each give a maximum of 8, with 1 for the first BFoil, 2 to 4
					// for its children, 5 for the second and 6 to 8 for its children.
					progressDlg.OverallMaximum = numBFoils + numChildren;
					CheckAbortLoading();
					foreach (BFoil bfoil in returnValue.DocumentGroup.BaseObjectList)
					{
						progressDlg.OverallText = String.Format(
							ResourceHelper.GetString("PRD_PassReading"),
							ResourceHelper.GetString("LDR_ChunkCaptionObject"),
							loadCounter,
							progressDlg.OverallMaximum
							);
						CheckAbortLoading();
						progressDlg.OverallValue = loadCounter;
						CheckAbortLoading();

						try
						{
							// A failing hook is only logged, so one broken object neither stops
							// the load nor reaches the exception stack.
							bfoil.OnReconstructReferences();
						}
						catch (Exception exc)
						{
							Logging.Log(this, "CygDocLoader::TryCatch::ReconstructReferences for BFoil", exc, LoggingType.Error);
						}
						++loadCounter;

						foreach (BaseObject bo in bfoil.BaseObjectList)
						{
							progressDlg.OverallText = String.Format(
								ResourceHelper.GetString("PRD_PassReading"),
								ResourceHelper.GetString("LDR_ChunkCaptionObject"),
								loadCounter,
								progressDlg.OverallMaximum
								);
							CheckAbortLoading();
							progressDlg.OverallValue = loadCounter;
							CheckAbortLoading();

							try
							{
								bo.OnReconstructReferences();
							}
							catch (Exception exc)
							{
								Logging.Log(this, "CygDocLoader::TryCatch::ReconstructReferences for BaseObject", exc, LoggingType.Error);
							}
							++loadCounter;
						}
						// Clears changed-property state once this BFoil's references are rebuilt;
						// the document is cleared the same way after the loop.
						bfoil.ResetChangedProperties(null);
					}
				
					returnValue.ResetChangedProperties(null);

					// even Solid-Geometry
					loadCounter = 1;
					// The third pass runs over children only. Only BConstructionalElement items
					// rebuild solid geometry, but every child advances the counter.
					progressDlg.OverallMaximum = numChildren;
					CheckAbortLoading();
					foreach (BFoil bfoil in returnValue.DocumentGroup.BaseObjectList)
					{
						foreach (BaseObject bo in bfoil.BaseObjectList)
						{

							progressDlg.OverallText = String.Format(
								ResourceHelper.GetString("PRD_PassReading"),
								ResourceHelper.GetString("LDR_ReconstructGeometry"),
								loadCounter,
								progressDlg.OverallMaximum
								);
							CheckAbortLoading();
							progressDlg.OverallValue = loadCounter;
							CheckAbortLoading();


							BConstructionalElement bce = bo as BConstructionalElement;
							if (bce != null)
							{
								try
								{
									bce.OnReconstructSolidGeometry();
								}
								catch (Exception exc)
								{
									Logging.Log(this, "CygDocLoader::TryCatch::ReconstructSolidGeometry for BaseObject", exc, LoggingType.Error);
								}
							}
							++loadCounter;
						}
					}
				
					// call deserialization finished for viewman instances
					// by first pass, since the order of deserializations for viewmans is crucial!

					// view mans
					loadCounter = 1;
					// The fourth pass keeps one counter over the ViewMan instances, then over each
					// BFoil followed by its children, so the maximum is their combined count.
					progressDlg.OverallMaximum = returnValue.ViewManContainer.Count + numBFoils + numChildren;
					CheckAbortLoading();
					foreach (ViewMan viewMan in returnValue.ViewManContainer)
					{
						progressDlg.OverallText = String.Format(
							ResourceHelper.GetString("PRD_PassReading"),
							ResourceHelper.GetString("LDR_RealizingVisibility"),
							loadCounter,
							progressDlg.OverallMaximum
							);
						CheckAbortLoading();
						progressDlg.OverallValue = loadCounter;
						CheckAbortLoading();
				
						try
						{
							viewMan.OnDeserializationFinished();
						}
						catch (Exception exc)
						{
							Logging.Log(this, "CygDocLoader::TryCatch::OnDeserializationFinished for view man", exc, LoggingType.Error);
						}
						++loadCounter;
					}

					// BFoils
					foreach (BFoil bfoil in returnValue.DocumentGroup.BaseObjectList)
					{
						progressDlg.OverallText = String.Format(
							ResourceHelper.GetString("PRD_PassReading"),
							ResourceHelper.GetString("LDR_RealizingVisibility"),
							loadCounter,
							progressDlg.OverallMaximum
							);
						CheckAbortLoading();
						progressDlg.OverallValue = loadCounter;
						CheckAbortLoading();
						
						try
						{
							bfoil.OnDeserializationFinished();
						}
						catch (Exception exc)
						{
							Logging.Log(this, "CygDocLoader::TryCatch::OnDeserializationFinished for BFoil", exc, LoggingType.Error);
						}
						++loadCounter;

						foreach (BaseObject bo in bfoil.BaseObjectList)
						{
							progressDlg.OverallText = String.Format(
								ResourceHelper.GetString("PRD_PassReading"),
								ResourceHelper.GetString("LDR_RealizingVisibility"),
								loadCounter,
								progressDlg.OverallMaximum
								);
							CheckAbortLoading();
							progressDlg.OverallValue = loadCounter;
							CheckAbortLoading();

							try
							{
								bo.OnDeserializationFinished();
							}
							catch (Exception exc)
							{
								Logging.Log(this, "CygDocLoader::TryCatch::OnDeserializationFinished for BaseObject", exc, LoggingType.Error);
							}
							++loadCounter;
						}
					}

					// remove viewmans with 0 objects
					ViewManCollList vmRemovals = null;
					// Empty ViewMan instances are gathered first and removed afterwards, so
					// ViewManContainer is not changed while it is being enumerated.
					foreach (ViewMan viewMan in returnValue.ViewManContainer)
					{
						if (viewMan.Count == 0)
						{
							if (vmRemovals == null)
							{
								vmRemovals = new ViewManCollList();
							}
							int index = vmRemovals.Add(viewMan);
						}
					}
				
					if (vmRemovals != null)
					{
						Logging.Log(this, "CygDocLoader::Load", "removing open view man", LoggingType.Information);
						foreach (ViewMan vw in vmRemovals)
						{
							returnValue.ViewManContainer.Remove(vw);
						}
					}


					// ViewMan updates are suspended around the load handler and the view filling
					// below, and they are re-enabled only if this call actually suspended them.
					bool suspended = returnValue.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);

					try
					{
						// Exceptions from the caller's load handler are recorded but do not fail
						// the load; the document is still returned.
						DocumentEventHandler docHandler = documentDelegates[DocumentDelegateTypes.LoadDocumentDelegate] as DocumentEventHandler;
						if (docHandler != null)
						{
							docHandler(new DocumentEventArgs(returnValue));
						}
					}
					catch (Exception exc)
					{
						AppendExceptionToStack(exc);
					}
					finally
					{
						// Runs even when the handler throws, inserting the loaded objects into
						// each view. It calls CheckAbortLoading, so a cancel here still ends in
						// the catch below.
						LoadReferenceContainer.ForceViewingLoadedObjects(returnValue, this);
						if (suspended)
						{
							returnValue.EnableAllViewMans(true);
						}
					}
				}
			}
			catch (ProgressAbortException pae)
			{
				// This catch must stay ahead of the general one. A cancel is logged at debug level
				// and is not pushed onto the stack, but it otherwise unwinds like a failure,
				// closing any views of the partly built document.
				Logging.Log(this, "CygDocLoader::Load", pae, LoggingType.Debug);
				exceptionStack.ProcessAborted = true;
				CloseDocumentViews(returnValue);
				inStream.Position = streamPos;
				return null;
			}
            catch (Exception exc)
			{
				Logging.Log(this, "CygDocLoader::Load", exc, LoggingType.Error);
				// Any other failure is recorded on the stack, the views of a partial document are
				// closed, and the stream is rewound.
				AppendExceptionToStack(exc);
				exceptionStack.ProcessAborted = true;
                CloseDocumentViews(returnValue);
				inStream.Position = streamPos;
				return null;
			}
			finally
			{
				// Closes the dialog on every path, including the veto return inside the loop.
				if (progressDlg != null)
				{
					progressDlg.Close();
				}
			}

			return returnValue;
		}

		#endregion

		#region misc

		/// <summary>
		/// Lets LoadReferenceContainer report through the dialog of the stream load that is
		/// running.
		/// </summary>
		internal CyProgressDialog ProgressDialog
		{
			get 
			{
				return progressDlg;
			}
		}

		/// <summary>
		/// Called between progress updates throughout loading; the exception unwinds to the cancel
		/// catch in Load(Stream).
		/// </summary>
		internal void CheckAbortLoading()
		{
			if (cancelFlag)
			{
				throw new ProgressAbortException();
			}
		}

		private void progressDialog_CancelClick(object sender, EventArgs e)
		{
			cancelFlag = true;
		}

		/// <summary>
		/// Reads a document chunk, decodes and reconstructs the document
		/// </summary>
		/// <param name="chunk"></param>
		/// <param name="fileHeader"></param>
		private Document ReadDocument(FileChunk chunk, BrivelinHeader fileHeader)
		{
			// raw  data
			try
			{
				// A document chunk holds a 32-bit byte count followed by that many bytes of
				// formatter output.
				BinaryReader reader = chunk.OpenRead();
				int dataLen              = reader.ReadInt32();
				MemoryStream memStream   = new MemoryStream(reader.ReadBytes(dataLen));
				Document doc             = (Document)Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Deserialize(memStream);
				memStream.Close();
				chunk.Close();
				if (doc != null)
				{
					// Any failure returns null instead, which Load(Stream) turns into an aborting
					// exception.
					doc.OnReconstructVersion(fileHeader.VersionHigh, fileHeader.VersionLow);
				}
				return doc;
			}
			catch (Exception exc)
			{
				Logging.Log(this, "CygDocLoader::ReadDocument", exc, LoggingType.Error);
				AppendExceptionToStack(exc);
				chunk.Close();
				return null;
			}
		}
		
		/// <summary>
		/// Reads a BFoil chunk, decodes and reconstructs the foil
		/// </summary>
		/// <param name="chunk"></param>
		/// <param name="doc"></param>
		private BFoil ReadBFoilChunk(FileChunk chunk, Document doc)
		{
			// Thrown outside the try, so it reaches the general catch of Load(Stream) and aborts
			// the load; this happens when a BFoil chunk comes before the document chunk.
			if (doc == null)
			{
				throw new BaseArgumentNullException("document", "activeDoc");
			}
			
			try
			{
				BinaryReader reader = chunk.OpenRead();
				int dataLen             = reader.ReadInt32();
				MemoryStream memStream  = new MemoryStream(reader.ReadBytes(dataLen));
				BFoil tempFoil          = (BFoil)Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Deserialize(memStream);
				memStream.Close();
				chunk.Close();
				return tempFoil;
			}
			catch (SerializationException se)
			{
				if (GlobalConfig.LoggingLevel == LoggingLevelType.Verbose)
				{
					Logging.Log(this, "CygDocLoader::ReadBFoilChunk", se, LoggingType.Error);
				}
				// Format errors keep the BFoil as a black box that holds the document and the raw
				// chunk. They are logged only at verbose level and are not pushed onto the stack.
				return new BFoilBlackBox(doc, chunk);
			}
			catch (Exception exc)
			{
				Logging.Log(this, "CygDocLoader::ReadBFoilChunk", exc, LoggingType.Error);
				AppendExceptionToStack(exc);
				chunk.Close();

				return null;
			}
		}

		/// <summary>
		/// Reads a BGroup chunk, decodes and reconstructs the group
		/// </summary>
		/// <param name="chunk"></param>
		/// <param name="doc"></param>
		private BGroup ReadBGroupChunk(FileChunk chunk, Document doc)
		{
			// Same null-document rule as ReadBFoilChunk: this throw also aborts the whole load.
			if (doc == null)
			{
				throw new BaseArgumentNullException("document", "document");
			}
			
			try
			{
				BinaryReader reader = chunk.OpenRead();
				int dataLen             = reader.ReadInt32();
				MemoryStream memStream  = new MemoryStream(reader.ReadBytes(dataLen));
				BGroup deserializedObj  = (BGroup)Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Deserialize(memStream);
				memStream.Close();
				chunk.Close();

				return deserializedObj;
			}
			catch (Exception exc)
			{
				Logging.Log(this, "CygDocLoader::ReadBGroupChunk", exc, LoggingType.Error);
				AppendExceptionToStack(exc);
				chunk.Close();

				return null;
			}
		}

		/// <summary>
		/// Reads any serializable BaseObject chunk, decodes and reconstructs the object
		/// </summary>
		/// <param name="chunk"></param>
		private BaseObject ReadBaseObjectChunk(FileChunk chunk)
		{
			String typeString = String.Empty;
			
			try
			{
				BinaryReader reader = chunk.OpenRead();
				// Layout: a length-prefixed type-name string, then a 32-bit byte count and the
				// formatter output; the type name is used only in log messages.
				typeString = reader.ReadString();
				int dataLen             = reader.ReadInt32();
				MemoryStream memStream  = new MemoryStream(reader.ReadBytes(dataLen));
				BaseObject deserializedObj  = (BaseObject)Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Deserialize(memStream);
				memStream.Close();
				
				return deserializedObj;
			}
			catch (SerializationException se)
			{
				// Format errors return null without touching the exception stack, so the caller
				// stores the chunk as an untagged black box; other errors are pushed and then
				// tagged by the caller.
				if (GlobalConfig.LoggingLevel == LoggingLevelType.Verbose)
				{
					Logging.Log(this, String.Format(@"Failed to deserialize baseobject '{0}'", typeString), se, LoggingType.Error);
				}
				return null;
			}
			catch (Exception exc)
			{
				Logging.Log(this, String.Format(@"Failed to deserialize baseobject '{0}'", typeString), exc, LoggingType.Error);
				AppendExceptionToStack(exc);
				return null;
			}
			finally
			{
				// Closes the chunk on every path, including after the successful return.
				chunk.Close();
			}
		}

        /// <summary>
        /// Pushes the excetion onto the stack, introduced this function to
        /// handle inner exceptions of SerializationExceptions -detected while testing loading process
        /// </summary>
        /// <param name="exc"></param>
		private void AppendExceptionToStack(Exception exc)
        {
            // Does nothing when given a null exception or when no Exceptions collection exists.
            if (exceptionStack == null || exceptionStack.Exceptions == null || exc == null)
			{
                return;
			}
            // Only one level is unwrapped, and when an inner exception exists the outer one is not
            // recorded.
            if (exc.InnerException != null)
            {
                exceptionStack.Exceptions.Push(exc.InnerException);
            }
            else
            {
                exceptionStack.Exceptions.Push(exc);
            }
        }

		#endregion

		#region document file version checking

		/// <summary>
		/// convinient function that
		///  checks first do context is subclass of cyg serialization context
		///  checks if current loader is instance of cructiface document loader
		///  checks if file major version number is smaller, checks minor version number respectively
		///  returns true if that is the case otherwise false
		/// </summary>
		/// <param name="context"></param>
		/// <param name="minVersionHigh"></param>
		/// <param name="minVersionLow"></param>
		public static bool CheckFileVersion(StreamingContext context, int minVersionHigh, int minVersionLow)
		{
			// Returns false outside a DocumentLoader load, and also when the context is not a
			// SerializationContext. With a minimum of 0.5: file 0.6 passes both tests and returns
			// true; file 0.4 has 4 < 5 and returns 0 > 0, which is false; file 1.2 has 2 < 5 but
			// returns 1 > 0, which is true.
			SerializationContext cyContext = context.Context as SerializationContext;
			if (cyContext != null)
			{
                if (cyContext.CurrentLoader is DocumentLoader)
				{
					if (cyContext.FileVersionLow < minVersionLow || cyContext.FileVersionHigh < minVersionHigh)
					{
						return (cyContext.FileVersionHigh > minVersionHigh);
					}
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// sets a flag to indicate a document close
		/// such that upon remove operations of base objects
		/// special document close handling can take place
		/// </summary>
		public static void CloseDocumentViews(Document doc)
		{
			if (doc != null)
			{
				// Set before closing, so IsClosingDocument(doc) is true while the views close; the
				// finally block clears it even if a close throws.
				closeDoc              = doc;
				try
				{
	                // Bounds the loop by the starting view count, so it ends even if closing a
	                // view does not remove it from doc.Views; for example, 3 views allow at most 3
	                // iterations.
	                int stopCount         = doc.Views.Count;
					while (doc.Views.Count > 0 && stopCount > 0)
					{
						// Always takes the first view, and removes its ViewMan from the document
						// before closing the view itself.
						IView curView = doc.Views[0];
						if (curView.ViewMap != null)
						{
							if (curView.ViewMap.ViewMan != null)
							{
								doc.RemoveViewMan(curView.ViewMap.ViewMan);
							}
						}
						Application.MDIParent.CloseView(curView);
						--stopCount;
					}
				}
				finally
				{
	                closeDoc = null;
				}
			}
		}

		/// <summary>
		/// returns wheter a document close is active
		/// </summary>
		/// <param name="doc"></param>
		public static bool IsClosingDocument(Document doc)
		{
			// With no close in progress closeDoc is null, so a null argument then returns true.
			return (closeDoc == doc);
		}

		#endregion
	}
}
