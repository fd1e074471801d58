/*
 * Writes an in-memory document to a chunked binary file and reads symbol chunks back from files
 * and scene nodes. The path-based Write moves any existing target to a backup name, then calls the
 * stream overload. That overload builds a BrivelinFile in memory: a header, a document chunk, each
 * foil's chunk followed by its groups, objects and black-box chunks, then material, texture,
 * per-locale string and optional preview chunks, and writes it out at the end. The path-based
 * Write then restores or drops the backup depending on the result. Progress steps poll a cancel
 * flag set by the dialog and abort through CancelException. Writer and loader both fill the
 * default formatter's shared SerializationContext before any serialize or deserialize call.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo.Serialization;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Files;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.V2D;
using Brivelin.CyCore.Graphics2D;

namespace Brivelin.CyCore.Serialization
{
  /// <summary>
  /// Each Write resets BugStack and, when progress is shown, the cancel flag, so both fields
  /// describe only the latest call on this instance.
  /// </summary>
  public class DocumentWriter :
    Writer,
    IDocumentWriter
  {
    /// <summary>
    /// Thrown only by CheckCancel; the stream Write catches it, marks the bug stack aborted and
    /// does not push it as an error.
    /// </summary>
    internal class CancelException :
      BaseException
    {
      public CancelException()
      {
      }
    }
    
    /// <summary>
    /// Set by the dialog's cancel event and cleared only when a Write with progress starts; read by
    /// CheckCancel.
    /// </summary>
    private bool cancelRequested;
    /// <summary>
    /// Used as both preview width and height, giving a 256 x 256 default preview.
    /// </summary>
    private const int PreviewSize = 256;
    /// <summary>
    /// Chunk builders push their exceptions here and return null instead of rethrowing, so callers
    /// can inspect failures after Write returns.
    /// </summary>
    private readonly ExceptionStack bugStack = new ExceptionStack();
    public DocumentWriter() :
      base( 1 )
    {
      // Registers the single file type this writer offers.
      SupportedFileTypes.Add( new FileTypeDescription( ResourceHelper.GetString( A.UA.L( 28932 ) ) , A.UA.L( 3054 ) ) );
      // Defaults: preview on at 256 x 256, objects always embedded, textures never embedded.
      base.WriterOptions.AddDefaultPreviewProperties( true , PreviewSize , PreviewSize );
      base.WriterOptions.AddDefaultIncludeObjectsProperty( FileEmbeddingType.Always );
      base.WriterOptions.AddDefaultIncludeTexturesProperty( FileEmbeddingType.Never );
    }
    public override string Name
    {
      get
      {
        return A.UA.L( 28983 );
      }
    }
    public FourCC Signature
    {
      get
      {
        // Written into the file header at the start of the stream Write.
        return BrivelinChunkIDs.CYG_CHUNK_ID_CYP_FILEHEAD;
      }
    }
    public int VersionHigh
    {
      get
      {
        // Together with VersionLow this gives 0.6, copied into the header and the serialization
        // context so serialized types can see the version being written.
        return 0;
      }
    }
    public int VersionLow
    {
      get
      {
        return 6;
      }
    }
    public ExceptionStack BugStack
    {
      get
      {
        return bugStack;
      }
    }
    public virtual bool Write( Document doc , string fileName )
    {
      // Shows a progress dialog by default.
      return Write( doc , fileName , true );
    }
    /// <summary>
    /// A null document throws, while a null or empty name returns false without touching the disk.
    /// </summary>
    public virtual bool Write( Document doc , string fileName , bool showProgress )
    {
      if ( (object) doc == null )
      {
        throw new BaseArgumentNullException(A.UA.L(3275))
        ;
      }
      if ( fileName == null || fileName == string.Empty )
      {
        return false;
      }
      // Every file operation below uses the name returned by the base class check, not the raw
      // argument.
      string validatedName = base.ValidateFileExtension(fileName);
      string fileName_old = null;
      // An existing target is kept under a backup name so it can be restored if writing fails.
      if ( File.Exists( validatedName ) )
      {
        fileName_old = Path.ChangeExtension( validatedName , A.UA.L( 29030 ) );
        if ( File.Exists( fileName_old ) )
        {
          // File.Move throws when the destination exists, so a stale backup is removed first.
          File.Delete( fileName_old );
        }
        File.Move( validatedName , fileName_old );
      }
      Stream outStream = null;
      try
      {
        // FileMode.Create creates the file or truncates an existing one.
        outStream = new FileStream(validatedName, FileMode.Create)
        ;
        bool result = Write(doc, outStream, showProgress)
        ;
        // The stream is closed before the delete and move below, which need the file handle
        // released.
        outStream.Close();
        // On failure the partial file is removed and the backup is moved back under the original
        // name.
        if ( !result )
        {
          if ( File.Exists( validatedName ) )
          {
            File.Delete( validatedName );
          }
          if ( fileName_old != null && File.Exists( fileName_old ) )
          {
            File.Move( fileName_old , validatedName );
          }
        }
        else
        {
          // On success the document records the path actually written and the backup is deleted.
          doc.DocumentFileName = (validatedName);
          if ( fileName_old != null && File.Exists( fileName_old ) )
          {
            File.Delete( fileName_old );
          }
        }
        return result;
      }
      catch ( Exception value )
      {
        // Here the partial file is deleted, but the backup, if any, stays under its backup name.
        Logging.Log( this , A.UA.L(29043), value , LoggingType.Error);
        if ( outStream != null )
        {
          outStream.Close();
        }
        if ( File.Exists( validatedName ) )
        {
          File.Delete( validatedName );
        }
        return false;
      }
    }
    public virtual bool Write( Document doc , Stream outStream )
    {
      // Shows a progress dialog by default.
      return Write( doc , outStream , true );
    }
    /// <summary>
    /// Nothing reaches outStream until the final cygFile.Write, so a cancel or error before that
    /// leaves the stream untouched. The stream is not closed here. A null document or foil chunk,
    /// or a nested foil, aborts the whole write. A null group or object chunk is only skipped.
    /// </summary>
    public virtual bool Write( Document doc , Stream outStream , bool showProgress )
    {
      bugStack.Reset(); CyProgressDialog progressDlg = null; if ( showProgress )
      {
        // The dialog is modeless and owned by the MDI window. Its cancel event sets the flag that
        // the progress helpers poll.
        cancelRequested = false; progressDlg = new CyProgressDialog( ); ((System.Windows.Forms.Form)progressDlg).Text = (ResourceHelper.GetString(A.UA.L(29054))); progressDlg.OverallText = (ResourceHelper.GetString(A.UA.L(29103))); progressDlg.ShowBothBars = (false); progressDlg.CancelClicked += new EventHandler( OnCancelClicked ); progressDlg.Show( Application.MDIWindow );
      }
      try
      {
        // Forces a full collection and waits for finalizers before any chunk is built.
        long memoryBefore = GC.GetTotalMemory( true ); GC.Collect( ); GC.WaitForPendingFinalizers( ); GC.Collect( ); long memoryAfter = GC.GetTotalMemory( true );
        // The using block disposes the in-memory file once it has been written or an exception
        // leaves.
        using ( BrivelinFile cygFile = new BrivelinFile() )
        {
          // The first progress phase counts 1 for the document plus, for each foil, 1 plus its
          // objects and black-box chunks. For example, one foil with 3 objects and 2 black-box
          // chunks gives 1 + 1 + 3 + 2 = 7. StepProgress clamps at that maximum.
          int objectCount = 1; foreach ( BaseObject current in doc.DocumentGroup.BaseObjectList ) { BFoil bFoil = current as BFoil; if ( bFoil != null ) { objectCount++; objectCount += bFoil.BaseObjectList.Count; if ( bFoil.objectBlackBox != null ) { objectCount += bFoil.objectBlackBox.Count; } } } if ( showProgress ) { SetProgressRange( progressDlg , objectCount , 0 ); StepProgress( progressDlg , A.UA.L(29166) ); }
          // The shared context must name this writer and the file version before any Serialize
          // call below, and it clears any previous loader.
          cygFile.Header.Signature = ( BrivelinChunkIDs.CYG_CHUNK_ID_CYP_FILEHEAD ); cygFile.Header.VersionHigh = ( VersionHigh ); cygFile.Header.VersionLow = ( VersionLow ); StreamingContext context = Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Context; SerializationContext serializationContext = context.Context as SerializationContext; if ( serializationContext != null ) { serializationContext.CurrentLoader = ( null ); serializationContext.CurrentWriter = ( this ); serializationContext.FileVersionHigh = ( cygFile.Header.VersionHigh ); serializationContext.FileVersionLow = ( cygFile.Header.VersionLow ); }
          // The document chunk is always the first chunk after the header.
          FileChunk fileChunk = CreateDocumentChunk( doc ); if ( fileChunk == null ) { throw new BaseNullReferenceException(A.UA.L(29215)); }
          cygFile.Chunks.Add( fileChunk ); if ( showProgress ) { StepProgress( progressDlg , A.UA.L(29166) ); }
          // The material, texture and dictionary lists span all foils, so shared materials are
          // written once. An invalid view is skipped with a warning, and none of its chunks are
          // written.
          MaterialList materialList = new MaterialList(); TextureList textureList = new TextureList(); DictionaryEntryList list = new DictionaryEntryList( ); foreach ( BaseObject current in doc.DocumentGroup.BaseObjectList ) { BFoil bFoil = current as BFoil; if ( bFoil != null ) { BView view = bFoil as BView; if ( view != null && !view.IsValid ) { Logging.Log( this , A.UA.L(29043) , A.UA.L(29286) , LoggingType.Warning );
                // Each foil chunk is added immediately before the chunks of its own members.
                continue; } fileChunk = CreateFoilChunk( bFoil ); if ( fileChunk == null ) { throw new BaseNullReferenceException(A.UA.L(29341)); }
                cygFile.Chunks.Add( fileChunk ); if ( showProgress ) { StepProgress( progressDlg , A.UA.L(29166) ); }
                // Foils nested inside a foil are rejected, and the exception aborts the whole
                // write.
                IIBaseObjectEnumerator enumerator = bFoil.BaseObjectList.GetEnumerator(); try { while (enumerator.MoveNext()) { BaseObject baseObject = (BaseObject)enumerator.Current; if ( baseObject is BFoil ) { throw new BaseNotSupportedException(A.UA.L(29400)); }
                // Groups produce only a group chunk and add no materials. Other objects add
                // materials only when their chunk was built.
                if ( baseObject is BGroup ) { fileChunk = CreateGroupChunk( baseObject as BGroup ); if ( fileChunk != null ) { cygFile.Chunks.Add( fileChunk ); if ( showProgress ) { StepProgress( progressDlg , A.UA.L(29166) ); } } } else { fileChunk = CreateObjectChunk( baseObject ); if ( fileChunk != null ) { cygFile.Chunks.Add( fileChunk ); if ( showProgress ) { StepProgress( progressDlg , A.UA.L(29166) ); } CollectMaterials( baseObject , materialList , textureList , list ); } } } } finally { IDisposable disposable = enumerator as IDisposable;  if  ( disposable  !=  null  )  disposable.Dispose();  }
                // Black-box chunks are added as clones after the foil's object chunks. The
                // progress range then restarts at the number of collected materials.
                if ( bFoil.objectBlackBox != null ) { IFileChunkEnumerator enumerator2 = bFoil.objectBlackBox.GetEnumerator(); try { while (enumerator2.MoveNext()) { FileChunk fileChunk2 = enumerator2.Current; if ( fileChunk2 != null ) { cygFile.Chunks.Add( (FileChunk) fileChunk2.Clone() ); if ( showProgress ) { StepProgress( progressDlg , A.UA.L(29166) ); } } } } finally { IDisposable disposable = enumerator2 as IDisposable;  if  ( disposable  !=  null  )  disposable.Dispose();  } } } } if ( showProgress ) { SetProgressRange( progressDlg , materialList.Count , 0); }
          // Each material step happens before its chunk is built, so cancelling here stops before
          // that material.
          for ( int i = 0 ; i < materialList.Count ; i++ ) { if ( showProgress ) { StepProgress( progressDlg , A.UA.L(29461)); }
          fileChunk = CygFile.CreateMaterialChunk( materialList[i] ); if ( fileChunk != null ) { cygFile.Chunks.Add( fileChunk ); } }
          if ( showProgress ) { SetProgressRange( progressDlg , textureList.Count , 0 ); }
          for ( int j = 0 ; j < textureList.Count ; j++ ) { if ( showProgress ) { StepProgress( progressDlg , A.UA.L(29516) ); }
          // The embedding mode is read from the writer options and passed to each texture chunk.
          fileChunk = CygFile.CreateTextureChunk( textureList[j] , (FileEmbeddingType) base.WriterOptions[WriterOptions.IncludeObjectsKey] ); if ( fileChunk != null ) { cygFile.Chunks.Add( fileChunk ); } }
          // Entries are grouped by locale, and each group becomes one string chunk whose locale id
          // comes from the group's first entry.
          DictionaryEntryList[] array = Dictionary.SplitListByLocale( list ); if ( array != null ) { for ( int k = 0 ; k < array.Length ; k++ ) { DictionaryEntryList entries = array[k];
          // Any preview failure is logged and pushed to the bug stack but does not make the write
          // fail.
          fileChunk = BrivelinFile.CreateStringChunk( ((List<DictionaryEntry>) entries)[0].EntryCultureLCID , entries ); if ( fileChunk != null ) { cygFile.Chunks.Add( fileChunk ); } } } if ( (bool) base.WriterOptions[WriterOptions.PreviewKey] ) { try { if ( showProgress ) { StepProgress( progressDlg , A.UA.L(29602) ); }
          // Fallback order: the active view map rendered at the option size, then the document
          // manager's project preview image, then the first 2D view of this document.
          Bitmap bitmap = Application.ActiveViewMap.GetImage( (int) base.WriterOptions[WriterOptions.PreviewWidthKey] , (int) base.WriterOptions[WriterOptions.PreviewHeightKey] ) as Bitmap; if ( bitmap == null ) { DocumentManager documentManager = Application.DocManager as DocumentManager; if ( documentManager != null && documentManager.projPreviewInfo != null ) { bitmap = documentManager.projPreviewInfo.Image as Bitmap; } if ( bitmap == null ) { IIViewEnumerator enumerator3 = doc.Views.GetEnumerator(); try { while (enumerator3.MoveNext()) { IView view2 = enumerator3.Current; if (view2.ViewMap is ViewMap2D) { bitmap = (view2.ViewMap.GetImage((int)base.WriterOptions[WriterOptions.PreviewWidthKey], (int)base.WriterOptions[WriterOptions.PreviewHeightKey]) as Bitmap); break; } } } finally { IDisposable disposable = enumerator3 as IDisposable;  if  ( disposable  !=  null  )  disposable.Dispose();  } } }
          // The bitmap is disposed after its preview chunk has been created.
          if ( bitmap != null ) { fileChunk = BrivelinFile.CreatePreviewChunk( bitmap , doc.DocumentName ); if ( fileChunk != null ) { cygFile.Chunks.Add( fileChunk ); }
          bitmap.Dispose(); } } catch ( Exception value ) { Logging.Log( this , A.UA.L(29043) , value , LoggingType.Error); bugStack.Exceptions.Push( value ); } }
          cygFile.Write( outStream );
        }
        return true;
      }
      catch ( CancelException cancelException )
      {
        // Cancellation is logged as information, and ProcessAborted distinguishes it from a normal
        // failure.
        Logging.Log( this , A.UA.L(29043) , cancelException , LoggingType.Information);
        bugStack.ProcessAborted = (true);
        return false;
      }
      catch ( Exception exception)
      {
        // Any other exception aborts the write and is kept on the bug stack as well as logged.
        Logging.Log( this , A.UA.L(29043) , exception , LoggingType.Error);
        bugStack.Exceptions.Push( exception );
        bugStack.ProcessAborted = (true);
        return false;
      }
      finally
      {
        // Runs on every path, so the dialog is closed after success, cancel or error.
        GC.Collect( ); GC.WaitForPendingFinalizers( ); if ( showProgress && progressDlg != null ) { ((System.Windows.Forms.Form)progressDlg).Close( ); } }
    }
    /// <summary>
    /// Called only from the progress helpers, so a cancel is noticed only at progress updates and
    /// only while progress is shown.
    /// </summary>
    internal void CheckCancel()
    {
      if ( cancelRequested )
      {
        throw new CancelException( );
      }
    }
    /// <summary>
    /// Only sets the flag; the abort happens at the next CheckCancel.
    /// </summary>
    private void OnCancelClicked(object sender , EventArgs e)
    {
      cancelRequested = true;
    }
    /// <summary>
    /// Chunk payload is an Int32 byte count followed by the serialized document. GetBuffer is
    /// paired with Length because the buffer can be larger than its content. Errors are logged and
    /// pushed, and null is returned.
    /// </summary>
    private FileChunk CreateDocumentChunk( Document doc )
    {
      if ( (object) doc == null ) { throw new BaseArgumentNullException(A.UA.L(3275)); }
      FileChunk fileChunk = null;
      try { fileChunk = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_DOC ); BinaryWriter binaryWriter = fileChunk.OpenWrite(); MemoryStream memoryStream = new MemoryStream( ); Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize( memoryStream , doc ); binaryWriter.Write( (int) memoryStream.Length ); binaryWriter.Write( memoryStream.GetBuffer( ) , 0 , (int) memoryStream.Length ); memoryStream.Close( ); fileChunk.Close( ); return fileChunk; }
      catch (Exception exception)
      {
        Logging.Log( this , A.UA.L(29707) , exception , LoggingType.Error);
        bugStack.Exceptions.Push( exception );
        if ( fileChunk != null )
        {
          fileChunk.Close( ); fileChunk.Dispose();
        }
        return null;
      }
    }
    /// <summary>
    /// A black-box foil that carries a stored chunk is copied unchanged as a clone. Any other foil
    /// is serialized with the same length-prefixed layout as the document chunk.
    /// </summary>
    private FileChunk CreateFoilChunk( BFoil foil )
    {
      if ( foil == null ) { throw new BaseArgumentNullException(A.UA.L(3601)); }
      FileChunk fileChunk = null; try { BFoilBlackBox blackBox = foil as BFoilBlackBox; if ( blackBox != null ) { if ( blackBox.FoilChunk != null ) { return ( FileChunk ) blackBox.FoilChunk.Clone( ); } } fileChunk = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_BFOIL ); BinaryWriter binaryWriter = fileChunk.OpenWrite(); MemoryStream memoryStream = new MemoryStream( );
      Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize( memoryStream, foil ); binaryWriter.Write( (int) memoryStream.Length ); binaryWriter.Write( memoryStream.GetBuffer( ) , 0 , (int) memoryStream.Length ); memoryStream.Close( ); fileChunk.Close( ); return fileChunk; }
      catch (Exception exception)
      {
        Logging.Log( this , A.UA.L(29746) , exception , LoggingType.Error);
        bugStack.Exceptions.Push( exception );
        if ( fileChunk != null )
        {
          fileChunk.Close( ); fileChunk.Dispose();
        }
        return null;
      }
    }
    /// <summary>
    /// Uses the same length-prefixed layout as the document chunk under the group chunk id.
    /// </summary>
    private FileChunk CreateGroupChunk( BGroup group )
    {
      if ( group == null ) { throw new BaseArgumentNullException(A.UA.L(29779)); }
      FileChunk fileChunk = null; try { fileChunk = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_BGROUP ); BinaryWriter binaryWriter = fileChunk.OpenWrite(); MemoryStream memoryStream = new MemoryStream( ); Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize( memoryStream , group ); binaryWriter.Write( (int) memoryStream.Length ); binaryWriter.Write( memoryStream.GetBuffer( ) , 0 , (int) memoryStream.Length ); memoryStream.Close( ); fileChunk.Close( ); return fileChunk; }
      catch (Exception exception)
      {
        Logging.Log( this , A.UA.L(29790) , exception , LoggingType.Error);
        bugStack.Exceptions.Push( exception );
        if ( fileChunk != null )
        {
          fileChunk.Close( ); fileChunk.Dispose();
        }
        return null;
      }
    }
    /// <summary>
    /// Layout: the assembly-qualified type name written by BinaryWriter as a length-prefixed
    /// string, then an Int32 byte count and the serialized object.
    /// </summary>
    private FileChunk CreateObjectChunk( BaseObject baseObject )
    {
      FileChunk fileChunk = null; try { fileChunk = new FileChunk( BrivelinChunkIDs.CYG_CHUNK_ID_BASEOBJECT ); BinaryWriter binaryWriter = fileChunk.OpenWrite(); binaryWriter.Write( baseObject.GetType( ).AssemblyQualifiedName ); MemoryStream memoryStream = new MemoryStream( ); Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Serialize( memoryStream , baseObject ); binaryWriter.Write( (int) memoryStream.Length ); binaryWriter.Write( memoryStream.GetBuffer( ) , 0 , (int) memoryStream.Length ); memoryStream.Close( ); fileChunk.Close( ); return fileChunk; }
      catch (Exception exception)
      {
        // The message names the object's type, or a fixed text when the object is null.
        Logging.Log( this , string.Format(A.UA.L(29825), (baseObject == null) ? A.UA.L(29884) : baseObject.GetType().FullName), exception, LoggingType.Error);
        bugStack.Exceptions.Push( exception );
        if ( fileChunk != null )
        {
          fileChunk.Close( ); fileChunk.Dispose();
        }
        return null;
      }
    }
    /// <summary>
    /// Only construction elements contribute. A material is added once, identified with IndexOf,
    /// and its dictionary entries are added only the first time it is seen. Base texture and normal
    /// map are each added once. For example, two elements sharing material M with texture T yield M
    /// once and T once.
    /// </summary>
    private static void CollectMaterials( BaseObject baseObject , MaterialList materials , TextureList textures , DictionaryEntryList entries)
    {
      BConstructionalElement element = baseObject as BConstructionalElement; if ( element != null ) { IMaterialEnumerator enumerator = ((IMaterialCollection) element.VisualizationMaterials).GetEnumerator();
      try
      {
        while ( enumerator.MoveNext() ) { IMaterial material = enumerator.Current; if ( materials.IndexOf( material ) < 0 ) { materials.Add( material ); entries.AddRange( Dictionary.GetEntries( material.NameGUID ) ); ITexture texture = material.BaseTexture; if ( texture != null && textures.IndexOf( texture ) < 0 ) { textures.Add( texture ); }
        texture = material.NormalMap; if ( texture != null ) { if ( textures.IndexOf( texture ) < 0 ) { textures.Add( texture ); } } } }
      }
      finally
      {
        IDisposable disposable = enumerator as IDisposable;  if  ( disposable  !=  null  )  disposable.Dispose();
      } }
    }
    /// <summary>
    /// Cancel is polled after setting the maximum and again after the value.
    /// </summary>
    private void SetProgressRange( CyProgressDialog dialog , int maximum , int value )
    {
      dialog.OverallMaximum = ( maximum );
      CheckCancel();
      dialog.OverallValue = ( value );
      CheckCancel();
    }
    /// <summary>
    /// The value rises by one but never past the maximum, so at 7 of 7 it stays 7. The text is then
    /// formatted with the step label, the current value and the maximum.
    /// </summary>
    private void StepProgress( CyProgressDialog dialog , string textKey )
    {
      dialog.OverallValue = ( Brivelin.CyMath.Util.Min( dialog.OverallValue + 1 , dialog.OverallMaximum ) );
      CheckCancel();
      dialog.OverallText = ( string.Format( A.UA.L(27300), ResourceHelper.GetString( textKey ) , dialog.OverallValue , dialog.OverallMaximum ) );
      CheckCancel();
    }
  }
}
namespace Brivelin.CyCore.Serialization
{
  /// <summary>
  /// Reads symbol files and symbol chunks stored on scene nodes. Its only state is the file type
  /// list.
  /// </summary>
  public class SymbolLoader :
    IBrivelinLoader,
    ILoader,
    ILoaderPreviewProvider,
    IGraphics2DLoader
  {
    private readonly FileTypeDescriptionList fileTypes;
    public SymbolLoader() 
    {
      // Registers the single file type this loader accepts.
      fileTypes = new FileTypeDescriptionList( 1 ); fileTypes.Add( new FileTypeDescription( ResourceHelper.GetString( A.UA.L(30026) ) , A.UA.L(30075) ) );
    }
    public int VersionHigh
    {
      get
      {
        // Together with VersionLow this reports version 0.2.
        return 0;
      }
    }
    public int VersionLow
    {
      get
      {
        return 2;
      }
    }
    public FourCC Signature
    {
      get
      {
        return BrivelinChunkIDs.CYG_CHUNK_ID_CYS_FILEHEAD;
      }
    }
    public PreviewInfo CreatePreviewInfo(string file)
    {
      // Builds the preview from the file itself, treating it as a symbol file.
      return BrivelinFile.CreatePreviewInfo(file, CyFileType.Symbol);
    }
    public string Name
    {
      get
      {
        return A.UA.L(29893);
      }
    }
    public FileTypeDescriptionList SupportedFileTypes
    {
      get
      {
        return fileTypes;
      }
    }
    /// <summary>
    /// Returns the symbol's 2D objects, or null when the symbol cannot be loaded.
    /// </summary>
    public V2DObjectList Load(string fileName)
    {
      V2DObjectList v2DObjectList = null;
      PersistentSymbol persistentSymbol = LoadSymbol( fileName );
      if ( persistentSymbol != null )
      {
        v2DObjectList = persistentSymbol.V2DObjects;
      }
      return v2DObjectList;
    }
    /// <summary>
    /// Returns null for a missing file or any failure. Exceptions are swallowed and the stream is
    /// closed.
    /// </summary>
    public virtual PersistentSymbol LoadSymbol(string fileName)
    {
      Stream stream = null;
      try
      {
        if ( !File.Exists( fileName ) )
        {
          return null;
        }
        // Opened read-only and shared for reading, so other readers can open the file at the same
        // time.
        stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        ;
        PersistentSymbol result = Load(stream)
        ;
        stream.Close();
        return result;
      }
      catch
      {
        if ( stream != null )
        {
          stream.Close( );
        }
        return null;
      }
    }
    /// <summary>
    /// A failed file read throws inside the try and ends in a logged null. Every symbol chunk is
    /// read in order, so the last one wins. The caller keeps ownership of inStream.
    /// </summary>
    public virtual PersistentSymbol Load(Stream inStream)
    {
      PersistentSymbol persistentSymbol = null; try { using ( BrivelinFile brivelinFile = new BrivelinFile() ) { if ( !brivelinFile.Read( inStream ) ) { throw new BaseException(A.UA.L(27225)); }
      // Sets the shared context so deserialized types see this loader and the file's own header
      // version.
      SerializationContext serializationContext = Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Context.Context as SerializationContext; if ( serializationContext != null ) { serializationContext.CurrentLoader = ( this ); serializationContext.CurrentWriter = ( null ); serializationContext.FileVersionHigh = ( brivelinFile.Header.VersionHigh ); serializationContext.FileVersionLow = ( brivelinFile.Header.VersionLow ); }
      IFileChunkEnumerator enumerator = ((IFileChunkCollection) brivelinFile.Chunks).GetEnumerator(); try { while (enumerator.MoveNext()) { FileChunk chunk = enumerator.Current; if ( chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_SYMBOL ) { persistentSymbol = ReadSymbolChunk( chunk ); } } } finally { IDisposable disposable = enumerator as IDisposable;  if  ( disposable  !=  null  )  disposable.Dispose();  } } return persistentSymbol; }
      catch ( Exception exception)
      {
        Logging.Log( this , A.UA.L(27108) , exception.ToString( ) , LoggingType.Error);
        return null;
      }
    }
    /// <summary>
    /// A null node returns null. An error on one chunk is logged and the loop continues, so the
    /// last readable symbol chunk is returned.
    /// </summary>
    public static PersistentSymbol ReadSymbolChunkFromSceneNode(ISceneNode sceneNode)
    {
      if ( (object) sceneNode == null )
      {
        return null;
      }
      PersistentSymbol persistentSymbol = null;
      IFileChunkEnumerator enumerator = ((IFileChunkCollection) sceneNode.NonVisualChunks).GetEnumerator();
      try
      {
        while ( enumerator.MoveNext() ) { FileChunk chunk = enumerator.Current; if ( chunk.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_SYMBOL ) { try { persistentSymbol = ReadSymbolChunk( chunk ); } catch ( Exception exception) { Logging.Log( null , A.UA.L(29938) , exception.ToString( ) , LoggingType.Error); } } }
      }
      finally
      {
        IDisposable disposable = enumerator as IDisposable;  if  ( disposable  !=  null  )  disposable.Dispose();
      }
      return persistentSymbol;
    }
    /// <summary>
    /// Any exception is logged and turned into null. The chunk is closed in the finally block on
    /// every path.
    /// </summary>
    public static PersistentSymbol ReadSymbolChunk(FileChunk theChunk)
    {
      try
      {
        PersistentSymbol persistentSymbol = null;
        BinaryReader reader = theChunk.OpenRead();
        // When the first Int32 equals the marker value, a second Int32 gives the byte count and
        // the payload deserializes directly to a PersistentSymbol. Otherwise the first Int32 is
        // the byte count of a V2DObjectList, which is wrapped in a new PersistentSymbol. For
        // example, a first value of 120 reads 120 bytes as an object list.
        int length = reader.ReadInt32(); if ( length == -87098674 ) { length = reader.ReadInt32(); MemoryStream memoryStream = new MemoryStream( reader.ReadBytes( length ) ); persistentSymbol = ( PersistentSymbol ) Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Deserialize( memoryStream ); memoryStream.Close( ); } else { MemoryStream memoryStream = new MemoryStream( reader.ReadBytes( length ) ); persistentSymbol = new PersistentSymbol( ( V2DObjectList ) Brivelin.PrilaZo.Serialization.Util.DefaultFormatter.Deserialize( memoryStream ) ); memoryStream.Close( ); }
        theChunk.Close();
        return persistentSymbol;
      }
      catch ( SerializationException exception)
      {
        Logging.Log( null , A.UA.L(29995) , exception.ToString( ) , LoggingType.Error);
        return null;
      }
      catch ( Exception exception)
      {
        Logging.Log( null , A.UA.L(29995) , exception.ToString( ) , LoggingType.Error);
        return null;
      }
      finally
      {
        theChunk.Close();
      }
    }
  }
}
