namespace Brivelin.PrilaZo.IO
{
  using System;

  #region Brivelin.PrilaZo.IO Namespace Enums

  /// <summary>
  /// Unknown is pinned at 0x62, so Custom comes after it at 0x63.
  /// </summary>
  public enum CyFileType
  {
    Any = 0,
    Document,
    Object,
    Image,
    Material,
    Graphics2D,
    Pattern,
    Report,
    ReportTemplate,
    Text,
    CyDaf,
    XML,
    CyExtern,
    Texture,
    USER_DATA,
    CYFILE_CAM,
    CYFILE_CYRR,
    /// <summary>
    /// Module symbol files (BB2); after the numbered run, so the registry finds it by its index.
    /// </summary>
    ModuleSymbol,
    Unknown = 0x62,
    Custom,
    Mesh,
    Part,
    Symbol,
    Script,
    Language,
    // names of other versions the 013 files use: same-meaning values, the rest added at the end.
    DXF,
    // names of another version 010 uses (added at the end: the registry takes one entry a value)
    LlFile,
    CyFComponentDefinition
  }

  /// <summary>
  /// When a referenced file is embedded.
  /// </summary>
  public enum FileEmbeddingType
  {
    Never
    , Always
    , OnlyIfNotFound
    , OnlyIfNotLocal
    , Verify
  }

  [Flags]
  public enum FileTypeCategoryFlags
  {
    None = 0x0,
    AllowUseObjectSize = 0x1,
    // names of other versions the 013 files use: same-meaning values, the rest added at the end.
    SupportsModel = 0x2
  }

  /// <summary>
  /// Custom is 99, set apart from the built-in categories.
  /// </summary>
  public enum FileTypeCategoryType
  {
    Backgrounds
    , NormalMaps
    , Textures
    , Materials
    , Unknown
    , Custom = 99
    , Models
  }

  /// <summary>
  /// Bit flags that can be combined; None is 0.
  /// </summary>
  [Flags]
  public enum PathFlags
  {
    None = 0,
    ReadOnly = 0x01,
    Network = 0x02,
    // names of other versions the 013 files use: same-meaning values, the rest added at the end.
    Primary = 0x4,
    Secondary = 0x8
  }

  #endregion
}
