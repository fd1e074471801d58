using System;

using System.Runtime.Serialization;

using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Configuration;
using Brivelin.CyGUI.Base;


/* This is a properties object, that can hold the properties of a view. 
 */

namespace Brivelin.CyCore.Views;
/// <summary>
/// The representation structure for all 3D view props.
/// </summary>

[Serializable()]
public class View3DProperties : 
        BaseProperties,
        ICyDialogPageProvider,
        ICyDialogDefaultsProvider
{
	#region Construction

  public View3DProperties () :
      base (typeof (BView3D), 0)
  {
  }
  public View3DProperties (View3DProperties source) :
      base (source)
  {
    // The base constructor copies the base state and CopyValuesFrom adds the 3D members.
    this.CopyValuesFrom (source);
  }
  /// <summary>
  /// Deserialize from XML.
  /// </summary>

  protected View3DProperties (SerializationInfo info, StreamingContext context)
      : base (info, context)
  {
  }

	#endregion
  #region Implementation of CyDialogData

  /// <summary>
  /// Clones self + values into <param name="destination" />.
  /// </summary>
  /// 
  /// Write down each member variable to the destination.

  public override void CopyValuesTo(CyDialogData destination)
  {
    if (destination == null)
    {
      throw new BaseArgumentNullException("destination");
    }
    // Copying onto itself is a no-op. This also avoids the type check for that case.
    if (destination == this)
    {
      return;
    }
    View3DProperties  oTarget = destination as View3DProperties;
    if (oTarget == null)
    {
      throw new BaseArgumentException(
          "The destination must be of type View3DProperties.",
          "destination"
          );
    }

    // Only the object name is copied. The base class state is not copied here, so a copy
    // constructor has to copy the base separately, which it does through base(source).
    oTarget.objectName    = this.objectName;
  }

  #endregion
  #region Implementation of ICyDialogPageProvider

  public bool AddDialogPages(CyDialogPageArgs args)
  {
    if (args == null)
    {
      return false;
    }

    View3DPropertiesPage  oPage = new View3DPropertiesPage();
    oPage.SetDataReference          (this);
    oPage.ListImage                 = ResourceHelper.LoadBitmap("3DBitmapDlgIcon");
    oPage.TreeImage                 = ResourceHelper.LoadBitmap("16x16x256tool3d");
    if (args.ParentPageNode != null)
    {
      // A page with a parent becomes a child node under it. Otherwise it is added at the top level
      // of the container.
      CyPageNode  refPageNod = args.ParentPageNode.PageNodes.Add(oPage);
    }
    else
    {
      args.PageContainer.PageNodes.Add(oPage);
    }
    return  true;
  }

  #endregion
  #region Implementation of ICyDialogDefaultsProvider

  public bool ReadDefaults(CyDialogDefaultsEventArgs eventArgs)
  {
    // retrieve category to read from
    CyConfigCategory cat = eventArgs.ConfigCategory;

    if (cat == null)
    {
      return  false;
    }
    // A missing option or a null value resets the name to empty instead of keeping the current
    // name.
    CyConfigOption  opt = cat.Options["ObjectName"];
    if (opt != null && opt.Value != null)
    {
      this.objectName = (string) opt.Value;
    }
    else
    {
      this.objectName = string.Empty;
    }
    return  true;
  }
  public bool WriteDefaults(CyDialogDefaultsEventArgs eventArgs)
  {
    // retrieve category to read from
    CyConfigCategory cat = eventArgs.ConfigCategory;

    if (cat == null)
    {
      return  false;
    }
    // The second argument is taken to create the option if it is missing, so writing defaults
    // works on a fresh configuration.
    CyConfigOption  opt = cat.Options["ObjectName", true];
    if (opt != null)
    {
      opt.Value         = this.objectName;
    }
    // The result of persisting decides whether writing the defaults counts as successful.
    return                 cat.Configuration.PersistChanges();
  }

  #endregion
  #region Implementation of ICloneable

  /// <summary>
  /// Implements a deep copy derived of the above CopyValuesTo().
  /// </summary>

  public   override object      Clone                                   ()
  {
    return     new View3DProperties(this);
  }

  #endregion
}
