using Brivelin.PrilaZo;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using System.Windows.Forms;

namespace Brivelin.AECPlus.Tools;

/// <summary>
/// Kind of number being typed in, which sets how it is handled.
/// </summary>
public enum eBatiNumericValueType
{
    Nothing,
    Angle,
    Length,
    // names of another version (001's scale dialogs): plain numbers and lengths in metres
    Common = Nothing,
    None = Nothing,
    AbsoluteValue = Nothing,
    GeoLenMeter = Length,
    // name of another version 010 uses
    Value = Nothing,
    // names of another version 024 uses
    Temperature,
    Tag,
    Factor = Nothing
}
