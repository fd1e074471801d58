using System;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyAEC.Model
{
  /// <summary>
  /// ESTATE.BuildingProperties : Properties for AEC buildings
  /// </summary>
  [Serializable()]
  public class BuildingProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
  {
    /// <summary>
    /// This shared instance is mutable, so changing it affects every user of Empty.
    /// </summary>
    public static BuildingProperties Empty = new BuildingProperties();

		
    private double baseLevel;
    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.BaseLevel : Base level property
    /// </summary>
    public double BaseLevel
    {
      get { return this.baseLevel; }
      set { this.baseLevel = value; }
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.BuildingProperties : Constructor
    /// </summary>
    public BuildingProperties() : base(typeof(BBuilding), 0 /*no groups*/)
    {
      this.baseLevel = 0.0;
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.BuildingProperties : Copy constructor
    /// </summary>
    /// <param name="source"></param>
    public BuildingProperties(BuildingProperties source) : base(source)
    {
      if (source == null)
        throw new BaseArgumentNullException(A.PP.L(4575), A.PP.L(31354));

      // Only the name and the base level are copied, through CopyValuesTo; base(source) has
      // already run, so a null source fails there before the check above.
      CopyValuesFrom(source);
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.BuildingProperties : Serialization constructor
    /// </summary>
    protected BuildingProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
    {
      this.baseLevel = (double) info.GetValue(A.PP.L(31314), typeof(double));
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.CopyValuesTo : Copies all properties values of this object destination object
    /// </summary>
    /// <param name="destination"></param>
    public override void CopyValuesTo(CyDialogData destination)
    {
      if (destination == null)
        if (destination == null)
          throw new BaseArgumentNullException(A.PP.L(4369));

      // we make no copy in this case
      if (destination == this)
        return;

      BuildingProperties destinationBuildingProps = destination as BuildingProperties;
      // The copy is allowed only into another BuildingProperties; any other type throws.
      if (!(destination is BuildingProperties))
        throw new BaseArgumentException(A.PP.L(31156));

      // base class copy
      destinationBuildingProps.ObjectName = this.objectName;
      // copy local data
      destinationBuildingProps.BaseLevel = this.baseLevel;
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.AddDialogPages : Creates dialog pages for this property object
    /// </summary>
    /// <param name="args"></param>
    /// <returns></returns>
    public bool AddDialogPages(CyDialogPageArgs args)
    {
      if (args == null)
        return false;

      // create new property page
      BuildingPropertiesPage page = new BuildingPropertiesPage();
      page.Text = ResourceHelper.GetString(A.PP.L(14252));
      page.SetDataReference(this);
      page.ListImage = ResourceHelper.LoadBitmap(A.PP.L(31277));

      // The page goes under the given parent node if there is one, otherwise at the top level of
      // the container.
      if (args.ParentPageNode != null)
        args.ParentPageNode.PageNodes.Add(page);
      else
        args.PageContainer.PageNodes.Add(page);

      return true;
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.ReadDefaults : Implemntation of ICyDialogDefaultsProvider
    /// </summary>
    /// <param name="eventArgs"></param>
    /// <returns></returns>
    public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      CyConfigCategory configCategory = eventArgs.ConfigCategory;
      if (configCategory == null)
        return false;

      CyConfigOption configOption;

      // A missing or null option resets the base level to 0.0, so reading defaults always
      // overwrites the current value.
      configOption = configCategory.Options[A.PP.L(31314)];
      if (configOption != null && configOption.Value != null)
        this.baseLevel = (double) configOption.Value;
      else
        this.baseLevel = 0.0;

      return true;
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.WriteDefaults : Implemntation of ICyDialogDefaultsProvider
    /// </summary>
    /// <param name="eventArgs"></param>
    /// <returns></returns>
    public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      CyConfigCategory configCategory = eventArgs.ConfigCategory;
      if (configCategory == null)
        return false;

      CyConfigOption configOption;

      // The true argument appears to create the option when it is missing. It is read and written
      // under different keys, so a value written here is not found by ReadDefaults.
      configOption = configCategory.Options[A.PP.L(31333), true];
      if (configOption != null)
        configOption.Value = this.baseLevel;

      // Success depends only on persisting the configuration, which happens right away on every
      // write.
      return configCategory.Configuration.PersistChanges();
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.Clone : Clones the object
    /// </summary>
    /// <returns></returns>
    public override object Clone()
    {
      return new BuildingProperties(this);
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.IDeserializationCallback.OnDeserialization : Deserialization callback member
    /// </summary>
    /// <param name="sender"></param>
    public override void OnDeserialization(object sender)
    {
      base.OnDeserialization (sender);
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingProperties.GetObjectData : Serialzation method
    /// </summary>
    /// <param name="info"></param>
    /// <param name="context"></param>
    public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
    {
      // serialize base class fields
      base.GetObjectData(info, context);

      info.AddValue(A.PP.L(31314), this.baseLevel);
    }

  }

  /// <summary>
  /// ESTATE.BuildingPropertiesPage : dialog page for AEC building properties
  /// </summary>
  public partial class BuildingPropertiesPage : CyUserDialogPage
  {
    private UltraGroupBox groupBox;
    private Label labelName;
    private UltraTextEditor textName;
    private System.ComponentModel.IContainer components;

    public BuildingPropertiesPage()
    {
      InitializeComponent();
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.BuildingPropertiesPage.UpdateDialogData : Transfers data depending on parameter updateDialogData to the localControl collection
    /// </summary>
    protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
    {
      // This guard stops re-entry while controls are being filled, since setting the text can
      // raise change events that call back into this method.
      if (this.updatingDialogData)
        return UpdateDialogDataResult.OtherValues;

      this.updatingDialogData = true;

      BuildingProperties building = Data as BuildingProperties;
      // The flag must be cleared on this early return, or the page would ignore every later
      // update.
      if (building == null) {
        this.updatingDialogData = false;
        return UpdateDialogDataResult.ProgrammingError;
      }

      UpdateDialogDataResult result;

      if (!updateDialogData) { // dialog data to local data

        // Only the object name is shown on this page; the base level is not edited here.
        this.textName.Text = building.ObjectName;

        result = UpdateDialogDataResult.NoChanges;
      }
      else {  // local data to dialog data

        building.ObjectName = this.textName.Text;

        result = UpdateDialogDataResult.AllChanges;
      }

      this.updatingDialogData = false;

      return result;
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing) {
        if (components != null)
          components.Dispose();
      }
      base.Dispose(disposing);
    }

  }


}
