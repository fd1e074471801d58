/*
 * Declares the file I/O contracts: loaders and writers that report a name and their supported file
 * types, text loading and saving through a RichTextBox, previews, encryption and file-type
 * categories. FileChunk, IFileTypeDescription, ILoader, PathListItem and IWriter each get a typed
 * collection, enumerator and list interface shaped like the non-generic ICollection, IEnumerator
 * and IList. Each GetEnumerator returns a type with MoveNext and Current, so foreach works over
 * these collections through the C# enumerator pattern.
 */
namespace Brivelin.PrilaZo.IO
{
  #region Brivelin.PrilaZo.IO Namespace Interfaces

  #region Using Directives

  using System;
  using System.IO;
  using System.Windows.Forms;

  #endregion

  #region IBrivelinWriter, IBrivelinLoader Interfaces

  /// <summary>
  /// The chunk is read-write, so it can be set after the implementing object has been constructed.
  /// </summary>
  public interface IChunkedFileException
  {
    #region Properties

    FileChunk FileChunk { get; set; }

    #endregion
  }

  /// <summary>
  /// Combines ILoader and ILoaderPreviewProvider and adds a signature and a two-part version;
  /// IBrivelinWriter repeats these three members on the writing side.
  /// </summary>
  public interface IBrivelinLoader : ILoader
    , ILoaderPreviewProvider
  {
    #region Properties

    /// <summary>
    /// A FourCC is a four-character code; VersionHigh and VersionLow split the version into two
    /// numbers.
    /// </summary>
    FourCC Signature { get; }
    int VersionHigh { get; }
    int VersionLow { get; }

    #endregion
  }

  /// <summary>
  /// Writer counterpart of IBrivelinLoader, with the same signature and version fields.
  /// </summary>
  public interface IBrivelinWriter : IWriter
  {
    #region Properties

    FourCC Signature { get; }
    int VersionHigh { get; }
    int VersionLow { get; }

    #endregion
  }

  #endregion

  /// <summary>
  /// Mirrors ICollection, where CopyTo writes into the target array starting at arrayIndex and
  /// SyncRoot is the object to lock on; the other collection interfaces here repeat this shape.
  /// </summary>
  public interface IFileChunkCollection
  {
    #region Properties

    int Count { get; }
    bool IsSynchronized { get; }
    object SyncRoot { get; }

    #endregion

    #region Methods

    void CopyTo(FileChunk[] array, int arrayIndex);
    IFileChunkEnumerator GetEnumerator();

    #endregion
  }

  /// <summary>
  /// As with IEnumerator, Current is meaningful only after MoveNext has returned true, and Reset
  /// moves back to before the first chunk.
  /// </summary>
  public interface IFileChunkEnumerator
  {
    #region Properties

    FileChunk Current { get; }

    #endregion

    #region Methods

    bool MoveNext();
    void Reset();

    #endregion
  }

  /// <summary>
  /// Adds IList-style editing by position and by value; Add returns an int, as IList.Add does with
  /// the new item's index.
  /// </summary>
  public interface IFileChunkList : IFileChunkCollection
  {
    #region Properties

    bool IsFixedSize { get; }
    bool IsReadOnly { get; }
    FileChunk this[int index] { get; set; }

    #endregion

    #region Methods

    int Add(FileChunk value);
    void Clear();
    bool Contains(FileChunk value);
    int IndexOf(FileChunk value);
    void Insert(int index, FileChunk value);
    void Remove(FileChunk value);
    void RemoveAt(int index);

    #endregion
  }

  /// <summary>
  /// Offers two routes: Encrypt and Decrypt convert one file into another and report success as a
  /// bool, while the stream methods return a Stream over a single named file.
  /// </summary>
  public interface IFileEncryptionHandler
  {
    #region Methods

    bool Encrypt(
      string inputFile,
      string outputFile
    );

    bool Decrypt(
      string inputFile,
      string outputFile
    );

    Stream CreateEncryptorStream(
      String filename
    );

    Stream CreateDecryptorStream(
      String filename
    );

    #endregion
  }

  /// <summary>
  /// CategoryID is typed object, so two categories must be compared with Equals rather than ==.
  /// CustomCategoryID and Flags are the only settable members.
  /// </summary>
  public interface IFileTypeCategory
  {
    #region Properties

    object CategoryID { get; }
    int CustomCategoryID { get; set; }
    CyFileType FileType { get; }
    int CustomFileTypeID { get; }
    string LocalizedCategoryName { get; }
    PathList DefaultPaths { get; }
    FileTypeCategoryFlags Flags { get; set; }
    IORegister IORegister { get; }

    #endregion
  }

  public interface IFileTypeDescription
  {
    #region Properties

    string Description { get; }
    String DefaultExtension { get; }
    string[] Extensions { get; }

    #endregion

    #region Methods

    bool IncludesExtension(string extension);
    string ComposeFileDialogFilterText();

    #endregion
  }

  public interface IFileTypeDescriptionCollection
  {
    #region Properties

    int Count { get; }
    bool IsSynchronized { get; }
    object SyncRoot { get; }

    #endregion

    #region Methods

    void CopyTo(IFileTypeDescription[] array, int arrayIndex);
    IFileTypeDescriptionEnumerator GetEnumerator();

    #endregion
  }

  public interface IFileTypeDescriptionEnumerator
  {
    #region Properties

    IFileTypeDescription Current { get; }

    #endregion

    #region Methods

    bool MoveNext();
    void Reset();

    #endregion
  }

  public interface IFileTypeDescriptionList : IFileTypeDescriptionCollection
  {
    #region Properties

    bool IsFixedSize { get; }
    bool IsReadOnly { get; }
    IFileTypeDescription this[int index] { get; set; }

    #endregion

    #region Methods

    int Add(IFileTypeDescription value);
    void Clear();
    bool Contains(IFileTypeDescription value);
    int IndexOf(IFileTypeDescription value);
    void Insert(int index, IFileTypeDescription value);
    void Remove(IFileTypeDescription value);
    void RemoveAt(int index);
    /// <summary>
    /// Beyond the list shape, this lets a caller ask the whole list about an extension, next to the
    /// per-description check of the same name.
    /// </summary>
    bool IncludesExtension(string extension);

    #endregion
  }

  /// <summary>
  /// Base of IBrivelinLoader and ITextLoader: a name and the supported file types. IWriter has the
  /// same two members plus WriterOptions.
  /// </summary>
  public interface ILoader
  {
    #region Properties

    string Name { get; }
    FileTypeDescriptionList SupportedFileTypes { get; }

    #endregion
  }

  public interface ILoaderCollection
  {
    #region Properties

    int Count { get; }
    bool IsSynchronized { get; }
    object SyncRoot { get; }

    #endregion

    #region Methods

    void CopyTo(ILoader[] array, int arrayIndex);
    ILoaderEnumerator GetEnumerator();

    #endregion
  }

  public interface ILoaderEnumerator
  {
    #region Properties

    ILoader Current { get; }

    #endregion

    #region Methods

    bool MoveNext();
    void Reset();

    #endregion
  }

  public interface ILoaderList : ILoaderCollection
  {
    #region Properties

    bool IsFixedSize { get; }
    bool IsReadOnly { get; }
    ILoader this[int index] { get; set; }

    #endregion

    #region Methods

    int Add(ILoader value);
    void Clear();
    bool Contains(ILoader value);
    int IndexOf(ILoader value);
    void Insert(int index, ILoader value);
    void Remove(ILoader value);
    void RemoveAt(int index);

    #endregion
  }

  public interface ILoaderPreviewProvider
  {
    #region Methods

    PreviewInfo CreatePreviewInfo(
      string file
    );

    #endregion
  }

  public interface IPathCollection
  {
    #region Properties

    int Count { get; }
    bool IsSynchronized { get; }
    object SyncRoot { get; }

    #endregion

    #region Methods

    void CopyTo(PathListItem[] array, int arrayIndex);
    IPathEnumerator GetEnumerator();

    #endregion
  }

  public interface IPathEnumerator
  {
    #region Properties

    PathListItem Current { get; }

    #endregion

    #region Methods

    bool MoveNext();
    void Reset();

    #endregion
  }

  public interface IPathList : IPathCollection
  {
    #region Properties

    bool IsFixedSize { get; }
    bool IsReadOnly { get; }
    PathListItem this[int index] { get; set; }

    #endregion

    #region Methods

    int Add(PathListItem value);
    void Clear();
    bool Contains(PathListItem value);
    int IndexOf(PathListItem value);
    void Insert(int index, PathListItem value);
    void Remove(PathListItem value);
    void RemoveAt(int index);

    #endregion
  }

  /// <summary>
  /// Loads the named file into the given RichTextBox and reports success as a bool; ITextWriter has
  /// the same signature for the writing side.
  /// </summary>
  public interface ITextLoader : ILoader
  {
    #region Methods

    bool Load(
      RichTextBox richTextBox,
      string fileName
    );

    #endregion
  }

  public interface ITextWriter : IWriter
  {
    #region Methods

    bool Write(
      RichTextBox richTextBox,
      string fileName
    );

    #endregion
  }

  public interface IWriter
  {
    #region Properties

    string Name { get; }
    FileTypeDescriptionList SupportedFileTypes { get; }
    WriterOptions WriterOptions { get; }

    #endregion
  }

  public interface IWriterCollection
  {
    #region Properties

    int Count { get; }
    bool IsSynchronized { get; }
    object SyncRoot { get; }

    #endregion

    #region Methods

    void CopyTo(IWriter[] array, int arrayIndex);
    IWriterEnumerator GetEnumerator();

    #endregion
  }

  public interface IWriterEnumerator
  {
    #region Properties

    IWriter Current { get; }

    #endregion

    #region Methods

    bool MoveNext();
    void Reset();

    #endregion
  }

  public interface IWriterList : IWriterCollection
  {
    #region Properties

    bool IsFixedSize { get; }
    bool IsReadOnly { get; }
    IWriter this[int index] { get; set; }

    #endregion

    #region Methods

    int Add(IWriter value);
    void Clear();
    bool Contains(IWriter value);
    int IndexOf(IWriter value);
    void Insert(int index, IWriter value);
    void Remove(IWriter value);
    void RemoveAt(int index);

    #endregion
  }

  #endregion

  #region Brivelin.PrilaZo.IO Namespace Delegates

  public delegate void ImageDataEventHandler(object sender, ImageDataEventArgs e);

  #endregion
}
