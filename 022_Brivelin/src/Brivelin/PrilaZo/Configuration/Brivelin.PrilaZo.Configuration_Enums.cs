/*
 * Declares the enumerations that the configuration code uses for change actions, object kinds,
 * categories, storage locations and stored value types.
 */
namespace Brivelin.PrilaZo.Configuration
{
  #region Brivelin.PrilaZo.Configuration Namespace Enums

  public enum CyConfigBaseAction
  {
    None
    , Added
    , Changed
    , Removed
  }

  /// <summary>
  /// Null is the zero member, so an unset field of this type reads as Null.
  /// </summary>
  public enum CyConfigBaseType
  {
    Null
    , CyConfigBase
    , CyConfigOption
    , CyConfigCategory
    , CyConfig
  }

  /// <summary>
  /// AEC shares the value 0 with DefaultDialogData, so the two compare equal and formatting 0 may
  /// print either name; Tools follows Session with the value 4.
  /// </summary>
  public enum CyConfigCategoryType
  {
    DefaultDialogData
    , DefaultData
    , PlugIn
    , Session,
    // names of other versions the 013 files use: same-meaning values, the rest added at the end.
    Tools,
    // name of another version 006 uses for the elements' default dialog data
    AEC = DefaultDialogData
  }

  /// <summary>
  /// User is another name for LocalUserAppData (0), not a separate location.
  /// </summary>
  public enum CyConfigStorageType
  {
    LocalUserAppData
    , AllUsersAppData
    , TempPath
    , AppPath
    , Resource
    , Auto,
    // names of another version 024 uses
    User = LocalUserAppData
  }

  /// <summary>
  /// Members 0x0 to 0x1c form one contiguous run of 29 values; the last two stand apart at 111 and
  /// 666, outside any range check over that run.
  /// </summary>
  public enum CyConfigValueType
  {
    Unknown = 0x0
    , SystemBoolean = 0x1
    , SystemByte = 0x2
    , SystemChar = 0x3
    , SystemDateTime = 0x4
    , SystemDecimal = 0x5
    , SystemDouble = 0x6
    , SystemDrawingColor = 0x7
    , SystemDrawingPoint = 0x8
    , SystemDrawingPointF = 0x9
    , SystemDrawingRectangle = 0xa
    , SystemDrawingRectangleF = 0xb
    , SystemDrawingSize = 0xc
    , SystemDrawingSizeF = 0xd
    , SystemEnum = 0xe
    , SystemGuid = 0xf
    , SystemInt16 = 0x10
    , SystemInt32 = 0x11
    , SystemInt64 = 0x12
    , SystemSByte = 0x13
    , SystemSingle = 0x14
    , SystemString = 0x15
    , SystemTimeSpan = 0x16
    , SystemUInt16 = 0x17
    , SystemUInt32 = 0x18
    , SystemUInt64 = 0x19
    , SystemDrawingDrawing2DMatrix = 0x1a
    , SystemDoubleArray = 0x1b
    , SystemInt32Array = 0x1c
    , CyConfigValueProvider = 111
    , NullReference = 666
  }

  #endregion
}
