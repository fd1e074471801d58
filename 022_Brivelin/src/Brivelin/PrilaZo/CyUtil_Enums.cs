/*
 * Declares shared enumerations and small interfaces: fraction precision, logging level and kind,
 * unit flags and unit types, plus contracts for assigning properties and copying values between
 * objects.
 */
namespace Brivelin.PrilaZo
{
  using System;

  #region Brivelin.PrilaZo Namespace Enums

  /// <summary>
  /// Each value equals its denominator: Sixteenth is 0x10, so 1 divided by it gives 0.0625.
  /// </summary>
  public enum FractionalPrecision
  {
    Half = 0x2
    , Fourth = 0x4
    , Eighth = 0x8
    , Sixteenth = 0x10
    , ThirtySecond = 0x20
    , SixtyFourth = 0x40
  }

  public interface IAssignableObject
  {
    void OnAssignedProperties(params object[] parameters);
  }

  public interface IAssignableObjectWithOptions
  {
    void SettingValue(System.Reflection.PropertyInfo propertyInfo, System.Windows.Forms.UserControl optionsControl);
    void SetValue(System.Reflection.PropertyInfo propertyInfo, System.Windows.Forms.UserControl optionsControl);
  }

  public interface ICopyable<T>
  {
    void CopyValuesTo(T destination);
    void CopyValuesFrom(T source);
  }

  /// <summary>
  /// Values rise from Release to Verbose: 0, 50, 100.
  /// </summary>
  public enum LoggingLevelType
  {
    Release = 0x0
    , Normal = 0x32
    , Verbose = 0x64
  }

  /// <summary>
  /// Many of the later names share a value with an earlier member, so they compare equal, and
  /// Enum.ToString on such a value may return any one of its names.
  /// </summary>
  public enum LoggingType
  {
    Unspecified = 0x0,
    Debug = 0x1,
    Information = 0x2,
    Warning = 0x3,
    ExceptionCaught = 0x4,
    ExceptionThrown = 0x5,
    Error = 0x6,
    Fatal = 0x7,
    // names of another version 010 uses
    SILENT_DEBUG = Debug,
    LogException = ExceptionCaught,
    Info = Information,
    Critical = Fatal,
    CRITICAL = Fatal,
    Exception = ExceptionCaught,
    Exeption = ExceptionCaught,
    ERROR = Error,
    eError = Error,
    // names of another version 024 uses
    DEBUG = Debug,
    XDebug = Debug,
    WARNING = Warning,
    Output = Information,
    Extended = Information,
    Production = Information
  }

  /// <summary>
  /// Flags combine by OR: UseImperialFormat | DecimalMarks is 0x05.
  /// </summary>
  [Flags]
  public enum UnitFlags
  {
    None = 0x00
    , UseImperialFormat = 0x01
    , CombineFeetInch = 0x02
    , DecimalMarks = 0x04
  }

  /// <summary>
  /// Enumeration of Unit Types.
  /// </summary>
  public enum UnitType
  {
    /// <summary>
    /// Numbered in order from 0, so CustomHatchDistance is 12.
    /// </summary>
    Common = 0
    , Length
    , Angle
    , Percentage
    , Density
    , WeightDensity
    , ThermalConductivity
    , ThermalCapacity
    , Stress
    , Ratio
    , Area
    , Volume
    , CustomHatchDistance
  }

  #endregion
}
