/*
 * Holds one custom hatch line's settings: its LineProperties, a create flag, a distance and a
 * deviation, with both numbers defaulting to .002. The copy constructor, Clone and CloneUndo all
 * copy through CopyValuesTo, which writes into the target's existing LineProperties object. Binary
 * serialization stores the four fields under their own names. The configuration methods read and
 * write the same settings as named options in a category, which is swapped for a per-object
 * subcategory when it is embedded.
 */
using System;
using System.Runtime.Serialization;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyGUI.Drawing.CustomHatches
{
  [Serializable]
  [NineRays.Obfuscator.NotObfuscate]
  public class CustomHatchLine : ICloneable, ISerializable, ICopyable<CustomHatchLine>
  {
    /// <summary>
    /// Field initializers run before any constructor body, so the copy constructor's CopyValuesTo
    /// always has a LineProperties object to copy into.
    /// </summary>
    LineProperties lineProps = new LineProperties();
    double dDistance = .002;
    bool bCreate;
    double dDeviation = .002;

    public CustomHatchLine()
    {
    }

    public CustomHatchLine(CustomHatchLine source)
    {
      CopyValuesFrom(source);
    }
    protected CustomHatchLine(SerializationInfo info, StreamingContext context)
    {
      // The as cast yields null instead of throwing if the stored value is not a LineProperties.
      lineProps = info.GetValue("lineProps", typeof(LineProperties)) as LineProperties;
      dDistance = info.GetDouble("dDistance");
      bCreate = info.GetBoolean("bCreate");
      // A stream without a dDeviation entry makes GetDouble throw, and the catch falls back to the
      // distance, so a stored distance of .005 gives a deviation of .005.
      try {
        dDeviation = info.GetDouble("dDeviation");
      }
      catch {
        dDeviation = dDistance;
      }
    }
    #region ICloneable Member
    public object Clone()
    {
      return new CustomHatchLine(this);
    }
    /// <summary>
    /// Produces the same copy as Clone.
    /// </summary>
    public object CloneUndo()
    {
      return new CustomHatchLine(this);
    }
    #endregion
    #region ICopyable<CustomHatchLine> Member
    /// <summary>
    /// The target keeps its own LineProperties object and only its values are overwritten; a
    /// failure part-way is logged, and the fields already copied stay in place.
    /// </summary>
    public void CopyValuesTo(CustomHatchLine des)
    {
      try {
        des.lineProps.CopyValuesFrom(lineProps);
        des.dDistance = dDistance;
        des.bCreate = bCreate;
        des.dDeviation = dDeviation;
      }
      catch (Exception ex) {
        Logging.Log(this, ex.StackTrace, LoggingType.Warning);
      }
    }

    /// <summary>
    /// Delegates to the source so that both copy directions share one routine.
    /// </summary>
    public void CopyValuesFrom(CustomHatchLine source)
    {
      source.CopyValuesTo(this);
    }

    #endregion
    #region ISerializable Member

    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      info.AddValue("lineProps", lineProps);
      info.AddValue("dDistance", dDistance);
      info.AddValue("bCreate", bCreate);
      info.AddValue("dDeviation", dDeviation);
    }

    #endregion
    #region Properties
    /// <summary>
    /// The setter stores the reference it is given, so the caller and this line then share that
    /// LineProperties object.
    /// </summary>
    public LineProperties LineProps
    {
      get { return lineProps; }
      set { lineProps = value; }
    }

    public double DDistance
    {
      get { return dDistance; }
      set { dDistance = value; }
    }
    public bool BCreate
    {
      get { return bCreate; }
      set { bCreate = value; }
    }
    public double DDeviation
    {
      get { return dDeviation; }
      set { dDeviation = value; }
    }

    #endregion
    #region Default Property Setter/Getter
    public bool WriteDefaults(Base.CyDialogDefaultsEventArgs eventArgs)
    {
      try {
        CyConfigCategory categoryBase = eventArgs.ConfigCategory;
        // An embedded category is replaced by a subcategory built from this object and the
        // dialog's prefix index; a null category ends the call with false.
        if (GlobalConfig.IsEmbeddedCategory(categoryBase, this) ) categoryBase = GlobalConfig.CreateSubCategory(categoryBase, this, eventArgs.PrefixIndex);
        if (categoryBase == null) return false;

        CyConfigOption configOption;
        configOption = categoryBase.Options["custom_hatch_create", true];
        // Each option is written only when the lookup returns one; a missing option is skipped
        // without error.
        if (configOption != null) configOption.Value = BCreate;
        configOption = categoryBase.Options["custom_hatch_distance", true];
        if (configOption != null) configOption.Value = DDistance;
        configOption = categoryBase.Options["custom_hatch_deviation", true];
        if (configOption != null) configOption.Value = DDeviation;

        bool b = lineProps.WriteDefaults(eventArgs);
        // The method's result is whatever PersistChanges reports.
        return categoryBase.Configuration.PersistChanges();
      }
      catch (Exception ex) {
        Logging.Log(this, ex.StackTrace, LoggingType.Warning);
        return false;
      }
    }

    public bool ReadDefaults(Base.CyDialogDefaultsEventArgs eventArgs)
    {
      try {
        CyConfigCategory categoryBase = eventArgs.ConfigCategory;
        if (GlobalConfig.IsEmbeddedCategory(categoryBase, this) ) categoryBase = GlobalConfig.CreateSubCategory(categoryBase, this, eventArgs.PrefixIndex);
        if (categoryBase == null) return false;

        CyConfigOption configOption;
        configOption = categoryBase.Options["custom_hatch_create"];
        // A missing option or a null value falls back to a default: false for the flag, .002 for
        // the distance, and for the deviation the distance just assigned.
        if (configOption != null && configOption.Value != null) BCreate = (bool)configOption.Value;
        else BCreate = false;
        configOption = categoryBase.Options["custom_hatch_distance"];
        // The cast expects a boxed double, and any other stored type throws; the catch logs it and
        // returns false, and the values assigned before the failure are kept.
        if (configOption != null && configOption.Value != null) DDistance = (double)configOption.Value;
        else DDistance = .002;
        configOption = categoryBase.Options["custom_hatch_deviation"];
        // If the distance option holds .01 and the deviation option is absent, the deviation
        // becomes .01 rather than .002.
        if (configOption != null && configOption.Value != null) DDeviation = (double)configOption.Value;
        else DDeviation = DDistance;

        bool b = lineProps.ReadDefaults(eventArgs);
        return true;
      }
      catch (Exception ex) {
        Logging.Log(this, ex.StackTrace, LoggingType.Warning);
        return false;
      }
    }

    #endregion
  }
}
