using System;
using Brivelin.PrilaZo;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Drawing;
using Brivelin.PrilaZo.Configuration;

namespace Brivelin.CyAEC.Model
{
  /// <summary>
  /// ESTATE.EstateProperties : Properties for AEC estates
  /// </summary>
  [Serializable()]
  public class EstateProperties : BaseProperties, ICyDialogPageProvider, ICyDialogDefaultsProvider
  {
		
    private LineProperties lineProps;
    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.LineProps : Used to access the line properties object of this estate
    /// </summary>
    public LineProperties LineProps
    {
      get { return this.lineProps; }
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.EstateProperties : Constructor
    /// </summary>
    public EstateProperties() : base(typeof(BEstate), 0 /*no groups*/)
    {
      this.lineProps = new LineProperties();
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.EstateProperties : Copy constructor
    /// </summary>
    /// <param name="source"></param>
    public EstateProperties(EstateProperties source) : base(source)
    {
      if (source == null)
        throw new BaseArgumentNullException(A.PP.L(4575), A.PP.L(32291));

      // The line properties are deep copied so that a cloned estate does not share its line
      // settings with its source.
      this.lineProps = new LineProperties(source.lineProps);
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.EstateProperties : Serialization constructor
    /// </summary>
    protected EstateProperties(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)
    {
      this.lineProps = (LineProperties) info.GetValue(A.PP.L(32272), typeof(LineProperties));
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.CopyValuesTo : Copies all properties values of this object destination object
    /// </summary>
    /// <param name="destination"></param>
    public override void CopyValuesTo(CyDialogData destination)
    {
      if (destination == null)
        throw new BaseArgumentNullException(A.PP.L(4369));

      // we do not make a copy in this case
      if (destination == this)
        return;

      // obviously you can only assign to another EstateProperties
      EstateProperties destinationEstateProps = destination as EstateProperties;
      if (destinationEstateProps == null)
        throw new BaseArgumentException(A.PP.L(32162), A.PP.L(4369));

      // base class copy
      destinationEstateProps.ObjectName = this.objectName;
      // copy local data
      this.lineProps.CopyValuesTo(destinationEstateProps.lineProps);
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.AddDialogPages : Creates dialog pages for this property object
    /// </summary>
    /// <param name="args"></param>
    /// <returns></returns>
    public bool AddDialogPages(CyDialogPageArgs args)
    {
      if (args == null)
        return false;

      // create new property page
      EstatePropertiesPage page = new EstatePropertiesPage();
      // The page title is the estate's own name, unlike the building page, which uses a resource
      // string.
      page.Text = this.ObjectName;
      page.SetDataReference(this);
      page.ListImage = ResourceHelper.LoadBitmap(A.PP.L(32247));

      if (args.ParentPageNode != null)
        args.ParentPageNode.PageNodes.Add(page);
      else
        args.PageContainer.PageNodes.Add(page);

      return true;
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.ReadDefaults : Implementation of ICyDialogDefaultsProvider
    /// </summary>
    /// <param name="eventArgs"></param>
    /// <returns></returns>
    public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      bool retVal = true;

      if (eventArgs.ConfigCategory != null) {
        // The line properties read their defaults from the same category; whether they succeed is
        // ignored, and true is always returned.
        this.lineProps.ReadDefaults(eventArgs);
      }

      return retVal;
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.WriteDefaults : Implementation of ICyDialogDefaultsProvider
    /// </summary>
    /// <param name="eventArgs"></param>
    /// <returns></returns>
    public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
    {
      CyConfigCategory configCategory = eventArgs.ConfigCategory;
      if (configCategory == null)
        return false;

      // write defaults of aggregated properties
      bool retVal = this.lineProps.WriteDefaults(eventArgs);

      return configCategory.Configuration.PersistChanges() && retVal;
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.Clone : Clones the object
    /// </summary>
    /// <returns></returns>
    public override object Clone()
    {
      return new EstateProperties(this);
    }

    /// <summary>
    /// Brivelin.CyAEC.Model.EstateProperties.GetObjectData : Serialzation method
    /// </summary>
    /// <param name="info"></param>
    /// <param name="context"></param>
    public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
    {
      // serialize inherited members
      base.GetObjectData(info, context);

      info.AddValue(A.PP.L(32272), this.lineProps);
    }

  }
}
