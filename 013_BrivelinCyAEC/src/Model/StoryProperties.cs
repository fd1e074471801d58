/*
 * Holds a story's name and dimensions: gross height, level, floor and ceiling thicknesses,
 * suspension height, cladding and paneling thickness, and the automatic-ceiling flag. Values come
 * from four places: Init on construction, the configuration defaults through ReadDefaults, a
 * stream of DataVersion 0 to 3, or another instance through CopyPropertiesTo, which Clone, the
 * copy constructor and CopyValuesTo share. ClearHeight and StoryHeight are computed on every read;
 * StoryHeight also consults the adjacent story through the parent BStory's building.
 * SetDefaultName and AdjustName derive a numbered name from the current one and an above flag.
 */
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using System;
using System.Runtime.Serialization;

namespace Brivelin.CyAEC.Model;

[Serializable]
public class StoryProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
{
    /// <summary>
    /// Gross story height; ClearHeight and StoryHeight both start from it.
    /// </summary>
    private double height;

    private double level;

    private double floorHeightPreset;

    private double ceilingHeightPreset;

    private double ceilingSuspensionHeightPreset;

    private double claddingThicknessPreset;

    private double panelingThicknessPreset;

    /// <summary>
    /// Persisted under the key "automatikCeiling" in both the stream and the configuration.
    /// </summary>
    private bool automaticCeiling;

    public double Height
    {
        get
        {
            return height;
        }
        set
        {
            height = value;
        }
    }

    /// <summary>
    /// Subtracts only the floor and ceiling thicknesses; suspension, cladding and paneling are not
    /// included. Example: 2.8 - 0.08 - 0.16 = 2.56.
    /// </summary>
    public double ClearHeight => height - floorHeightPreset - ceilingHeightPreset;

    public double StoryHeight
    {
        get
        {
            // Only a BStory parent with a building, and an adjacent story returned for true,
            // changes the result. Then this story's floor thickness is replaced by the adjacent
            // one's. Example: 2.8 - 0.08 + 0.1 = 2.82. In every other case the plain height is
            // returned.
            if (base.Parent is BStory { Building: not null } bStory)
            {
                BStory adjacentStory = bStory.Building.GetAdjacentStory(bStory, true);
                if (adjacentStory != null)
                {
                    return height - floorHeightPreset + adjacentStory.Props.floorHeightPreset;
                }
            }
            return height;
        }
    }

    public double Level
    {
        get
        {
            return level;
        }
        set
        {
            level = value;
        }
    }

    public double FloorHeightPreset
    {
        get
        {
            return floorHeightPreset;
        }
        set
        {
            floorHeightPreset = value;
        }
    }

    public double CeilingHeightPreset
    {
        get
        {
            return ceilingHeightPreset;
        }
        set
        {
            ceilingHeightPreset = value;
        }
    }

    public double CeilingSuspensionHeightPreset
    {
        get
        {
            return ceilingSuspensionHeightPreset;
        }
        set
        {
            ceilingSuspensionHeightPreset = value;
        }
    }

    public double CladdingThicknessPreset
    {
        get
        {
            return claddingThicknessPreset;
        }
        set
        {
            claddingThicknessPreset = value;
        }
    }

    public double PanelingThicknessPreset
    {
        get
        {
            return panelingThicknessPreset;
        }
        set
        {
            panelingThicknessPreset = value;
        }
    }

    public bool AutomaticCeiling
    {
        get
        {
            return automaticCeiling;
        }
        set
        {
            automaticCeiling = value;
        }
    }

    /// <summary>
    /// The parameterless form turns the automatic ceiling on; the bool overload lets the caller
    /// choose.
    /// </summary>
    public StoryProperties()
        : base(typeof(BStory), 0)
    {
        Init(createautoceil: true);
    }

    public StoryProperties(bool createautoceil)
        : base(typeof(BStory), 0)
    {
        Init(createautoceil);
    }

    /// <summary>
    /// Every field, including the name, is taken from source through CopyPropertiesTo.
    /// </summary>
    public StoryProperties(StoryProperties source)
        : base(source)
    {
        if (source == null)
        {
            throw new BaseArgumentNullException("source", "StoryProperties");
        }
        source.CopyPropertiesTo(this);
    }

    protected StoryProperties(SerializationInfo info, StreamingContext context)
        : base(info, context)
    {
        // These five entries are read unconditionally, so every stream version must contain them;
        // a missing one makes GetValue throw.
        height = (double)info.GetValue("Height", typeof(double));
        floorHeightPreset = (double)info.GetValue("FloorHeight", typeof(double));
        ceilingHeightPreset = (double)info.GetValue("CeilingHeight", typeof(double));
        ceilingSuspensionHeightPreset = (double)info.GetValue("CeilingSuspensionHeight", typeof(double));
        claddingThicknessPreset = (double)info.GetValue("CladdingThickness", typeof(double));
        // Fallbacks for older streams: level 0 before version 1, paneling 0.01 before version 2,
        // and automatic ceiling true before version 3.
        level = 0.0;
        panelingThicknessPreset = 0.01;
        if (base.DataVersion >= 1)
        {
            level = (double)info.GetValue("Level", typeof(double));
        }
        if (base.DataVersion >= 2)
        {
            panelingThicknessPreset = (double)info.GetValue("PanelingThickness", typeof(double));
        }
        automaticCeiling = true;
        // A failed read of the version 3 flag is logged as a warning and leaves automaticCeiling
        // true, so deserialization still completes.
        try
        {
            if (base.DataVersion >= 3)
            {
                automaticCeiling = (bool)info.GetValue("automatikCeiling", typeof(bool));
            }
        }
        catch (Exception ex)
        {
            Logging.Log(this, "strDeserializeAbove", ex.Message, LoggingType.Warning);
        }
    }

    /// <summary>
    /// The story count is used only when Parent is a BBuilding; otherwise num stays 1. A name equal
    /// to resource 14605 (ignoring case), or a count of exactly 1, resets the name to "1." plus
    /// suffix 14644 when above is set, or suffix 14336 otherwise. Any other name goes to
    /// AdjustName; if that fails, the name becomes resource 14493 followed by ".?".
    /// </summary>
    public void SetDefaultName(bool above)
    {
        string text = objectName;
        string @string = ResourceHelper.GetString("14605");
        int num = 1;
        if (base.Parent is BBuilding bBuilding)
        {
            num = bBuilding.Stories.Count;
        }
        if (string.Compare(text, @string, ignoreCase: true) == 0 || num == 1)
        {
            if (above)
            {
                objectName = string.Format("{0}.{1}", 1, ResourceHelper.GetString("14644"));
            }
            else
            {
                objectName = string.Format("{0}.{1}", 1, ResourceHelper.GetString("14336"));
            }
        }
        else if (!AdjustName(text, above))
        {
            objectName = string.Format("{0}.?", ResourceHelper.GetString("14493"));
        }
    }

    /// <summary>
    /// Copying onto itself does nothing. Any other target must be a StoryProperties, or an argument
    /// exception is thrown.
    /// </summary>
    public override void CopyValuesTo(CyDialogData destination)
    {
        if (destination == null)
        {
            throw new BaseArgumentNullException("destination");
        }
        if (destination != this)
        {
            if (!(destination is StoryProperties destination2))
            {
                throw new BaseArgumentException("destination");
            }
            CopyPropertiesTo(destination2);
        }
    }

    /// <summary>
    /// Returns false when args is null. Only the list image is set on this page, and the page goes
    /// under ParentPageNode when one is given, or else into PageContainer.
    /// </summary>
    public bool AddDialogPages(CyDialogPageArgs args)
    {
        if (args == null)
        {
            return false;
        }
        CyDialogPage dialogPage = new StoryPropertiesPage();
        dialogPage.SetDataReference(this);
        dialogPage.ListImage = ResourceHelper.LoadBitmap(ResourceHelper.Names.Bmp24_Story_24.ToString());
        if (args.ParentPageNode != null)
        {
            args.ParentPageNode.PageNodes.Add(dialogPage);
        }
        else
        {
            args.PageContainer.PageNodes.Add(dialogPage);
        }
        return true;
    }

    /// <summary>
    /// Each option falls back to a built-in value when it is missing or null. Several fallbacks
    /// differ from Init's starting values: floor 0.1 against 0.08, ceiling 0.1 against 0.16,
    /// paneling 0.04 against 0.01. The casts unbox, so a stored value of another type throws
    /// InvalidCastException.
    /// </summary>
    public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
        CyConfigCategory configCategory = eventArgs.ConfigCategory;
        if (configCategory == null)
        {
            return false;
        }
        CyConfigOption cyConfigOption = configCategory.Options["Height"];
        if (cyConfigOption != null && cyConfigOption.Value != null)
        {
            height = (double)cyConfigOption.Value;
        }
        else
        {
            height = 2.8;
        }
        cyConfigOption = configCategory.Options["FloorHeight"];
        if (cyConfigOption != null && cyConfigOption.Value != null)
        {
            floorHeightPreset = (double)cyConfigOption.Value;
        }
        else
        {
            floorHeightPreset = 0.1;
        }
        cyConfigOption = configCategory.Options["CeilingHeight"];
        if (cyConfigOption != null && cyConfigOption.Value != null)
        {
            ceilingHeightPreset = (double)cyConfigOption.Value;
        }
        else
        {
            ceilingHeightPreset = 0.1;
        }
        cyConfigOption = configCategory.Options["CeilingSuspensionHeight"];
        if (cyConfigOption != null && cyConfigOption.Value != null)
        {
            ceilingSuspensionHeightPreset = (double)cyConfigOption.Value;
        }
        else
        {
            ceilingSuspensionHeightPreset = 0.1;
        }
        cyConfigOption = configCategory.Options["CladdingThickness"];
        if (cyConfigOption != null && cyConfigOption.Value != null)
        {
            claddingThicknessPreset = (double)cyConfigOption.Value;
        }
        else
        {
            claddingThicknessPreset = 0.04;
        }
        cyConfigOption = configCategory.Options["PanelingThickness"];
        if (cyConfigOption != null && cyConfigOption.Value != null)
        {
            panelingThicknessPreset = (double)cyConfigOption.Value;
        }
        else
        {
            panelingThicknessPreset = 0.04;
        }
        cyConfigOption = configCategory.Options["Level"];
        if (cyConfigOption != null && cyConfigOption.Value != null)
        {
            level = (double)cyConfigOption.Value;
        }
        else
        {
            level = 0.0;
        }
        cyConfigOption = configCategory.Options["automatikCeiling"];
        if (cyConfigOption != null && cyConfigOption.Value != null)
        {
            automaticCeiling = (bool)cyConfigOption.Value;
        }
        else
        {
            automaticCeiling = true;
        }
        return true;
    }

    /// <summary>
    /// Writes the same eight keys that ReadDefaults reads, skipping any option the indexer returns
    /// as null. The result is whatever PersistChanges reports.
    /// </summary>
    public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
        CyConfigCategory configCategory = eventArgs.ConfigCategory;
        if (configCategory == null)
        {
            return false;
        }
        CyConfigOption cyConfigOption = configCategory.Options["Height", true];
        if (cyConfigOption != null)
        {
            cyConfigOption.Value = height;
        }
        cyConfigOption = configCategory.Options["FloorHeight", true];
        if (cyConfigOption != null)
        {
            cyConfigOption.Value = floorHeightPreset;
        }
        cyConfigOption = configCategory.Options["CeilingHeight", true];
        if (cyConfigOption != null)
        {
            cyConfigOption.Value = ceilingHeightPreset;
        }
        cyConfigOption = configCategory.Options["CeilingSuspensionHeight", true];
        if (cyConfigOption != null)
        {
            cyConfigOption.Value = ceilingSuspensionHeightPreset;
        }
        cyConfigOption = configCategory.Options["CladdingThickness", true];
        if (cyConfigOption != null)
        {
            cyConfigOption.Value = claddingThicknessPreset;
        }
        cyConfigOption = configCategory.Options["PanelingThickness", true];
        if (cyConfigOption != null)
        {
            cyConfigOption.Value = panelingThicknessPreset;
        }
        cyConfigOption = configCategory.Options["Level", true];
        if (cyConfigOption != null)
        {
            cyConfigOption.Value = level;
        }
        cyConfigOption = configCategory.Options["automatikCeiling", true];
        if (cyConfigOption != null)
        {
            cyConfigOption.Value = automaticCeiling;
        }
        return configCategory.Configuration.PersistChanges();
    }

    public override object Clone()
    {
        return new StoryProperties(this);
    }

    /// <summary>
    /// Stamps version 3 and writes all eight values. The keys must match those read in the
    /// deserialization constructor, including "automatikCeiling".
    /// </summary>
    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
        base.DataVersion = 3;
        base.GetObjectData(info, context);
        info.AddValue("Height", height);
        info.AddValue("FloorHeight", floorHeightPreset);
        info.AddValue("CeilingHeight", ceilingHeightPreset);
        info.AddValue("CeilingSuspensionHeight", ceilingSuspensionHeightPreset);
        info.AddValue("CladdingThickness", claddingThicknessPreset);
        info.AddValue("PanelingThickness", panelingThicknessPreset);
        info.AddValue("Level", level);
        info.AddValue("automatikCeiling", automaticCeiling);
    }

    /// <summary>
    /// If anything throws, for example the resource lookup, the stack trace is logged and the
    /// fields after the failure keep their type defaults of 0 or false.
    /// </summary>
    private void Init(bool createautoceil)
    {
        try
        {
            base.DataVersion = 3;
            objectName = ResourceHelper.GetString("14605");
            height = 2.8;
            level = 0.0;
            floorHeightPreset = 0.08;
            ceilingHeightPreset = 0.16;
            ceilingSuspensionHeightPreset = 0.1;
            claddingThicknessPreset = 0.04;
            panelingThicknessPreset = 0.01;
            automaticCeiling = createautoceil;
        }
        catch (Exception ex)
        {
            Logging.Log(this, ex.StackTrace, LoggingType.Error);
        }
    }

    /// <summary>
    /// Needs a dot after at least one character and a positive integer before it; otherwise it
    /// returns false. A non-numeric prefix makes Convert throw, which is caught and also returns
    /// false.
    /// </summary>
    private bool AdjustName(string name, bool above)
    {
        int num = name.IndexOf('.');
        if (num > 0)
        {
            string value = name.Substring(0, num);
            try
            {
                int num2 = Convert.ToInt32(value);
                if (num2 > 0)
                {
                    // Suffix 14644 is checked first and counts up when above is set; suffix 14336
                    // counts the other way. Example: "2." with 14644 and above becomes "3." with
                    // the same suffix. "1." with 14336 and above drops to 0, which makes the name
                    // resource 14605. A name with neither suffix returns false.
                    if (name.IndexOf(ResourceHelper.GetString("14644")) >= 0)
                    {
                        if (above)
                        {
                            num2++;
                        }
                        else
                        {
                            num2--;
                        }
                        if (num2 <= 0)
                        {
                            objectName = ResourceHelper.GetString("14605");
                        }
                        else
                        {
                            objectName = string.Format("{0}.{1}", num2, ResourceHelper.GetString("14644"));
                        }
                        return true;
                    }
                    if (name.IndexOf(ResourceHelper.GetString("14336")) >= 0)
                    {
                        if (above)
                        {
                            num2--;
                        }
                        else
                        {
                            num2++;
                        }
                        if (num2 <= 0)
                        {
                            objectName = ResourceHelper.GetString("14605");
                        }
                        else
                        {
                            objectName = string.Format("{0}.{1}", num2, ResourceHelper.GetString("14336"));
                        }
                        return true;
                    }
                    return false;
                }
            }
            catch
            {
                return false;
            }
        }
        return false;
    }

    /// <summary>
    /// Copies every field of this class; Parent and other base-class state are not touched here.
    /// </summary>
    private void CopyPropertiesTo(StoryProperties destination)
    {
        destination.objectName = objectName;
        destination.height = height;
        destination.floorHeightPreset = floorHeightPreset;
        destination.ceilingHeightPreset = ceilingHeightPreset;
        destination.ceilingSuspensionHeightPreset = ceilingSuspensionHeightPreset;
        destination.claddingThicknessPreset = claddingThicknessPreset;
        destination.panelingThicknessPreset = panelingThicknessPreset;
        destination.level = level;
        destination.automaticCeiling = automaticCeiling;
    }
}
