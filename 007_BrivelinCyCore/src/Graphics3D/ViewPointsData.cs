using System;

using Brivelin.PrilaZo;
using Brivelin.CyCore.Settings;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyMath;
using Brivelin.MeltaBex;
using Brivelin.CySolid;

namespace Brivelin.CyCore.Graphics3D
{
  /// <summary>
  /// ViewPointsData (Glue Code between BaseObject and dlg box)
  /// </summary>
  public class ViewPointsData : CyDialogData, ICyDialogPageProvider
  {
    /// <summary>
    /// Pairs of viewpoint name and object guid; a guid missing here means that viewpoint is to be
    /// removed.
    /// </summary>
    private StringObjectDictionary _pmViewPoints = new StringObjectDictionary();

    /// <summary>
    /// Constructor of ViewPointsData-class
    /// </summary>
    public ViewPointsData()
    {
    }
    /// <summary>
    /// Copy constructor of ViewPointsData-class
    /// </summary>
    /// <param name="source">The source object to clone</param>
    public ViewPointsData(ViewPointsData source) : base((CyDialogData)source) {
      if(source == null) {
        throw new BaseArgumentNullException("source");
      }

      // The dictionary is cloned, so edits to the copy do not change the source's name list.
      _pmViewPoints = (StringObjectDictionary)source._pmViewPoints.Clone();
    }
    /// <summary>
    /// Clone the ViewPointsData
    /// </summary>
    /// <returns>Cloned object</returns>
    public override Object Clone() {
      return new ViewPointsData(this);
    }

    /// <summary>
    /// Copies all values of the ViewPointsData (including those of its base classes) to the destination object
    /// </summary>
    /// <param name="destination">Destination object for copying</param>
    public override void CopyValuesTo(CyDialogData destination)
    {
      if(destination==null) {
        throw new BaseArgumentNullException("destination");
      }
			
      // if destination equals this object then there's nothing to copy
      if(destination==this) {
        // Copying onto itself is skipped, which also avoids replacing its own dictionary with a
        // clone.
        return;
      }			

      // cast destination into an object we know
      ViewPointsData destw = destination as ViewPointsData;

      // only if cast was successful
      if(destw != null) {
        // Only the viewpoint dictionary is copied; a destination of another type is left
        // unchanged.
        destw._pmViewPoints = this._pmViewPoints.Clone() as StringObjectDictionary;
      }
    }
    /// <summary>
    /// Interface by ICyDialogPageProvider to customize the pages dynamically
    /// </summary>
    /// <param name="args">Dialog page arguments holding the page container</param>
    /// <returns>True if the page was added</returns>
    public bool AddDialogPages(CyDialogPageArgs args) {
      if(args==null) {return false;}
      ///By passing in args we have direct access to all the important objects
      ///i.e. args.PageDialog or args.PageContainer

      //Setting up the DialogPage&PageNode...
      UserViewPointsPage tab = new UserViewPointsPage();
      tab.SetDataReference(this);
      tab.ListImage = ResourceHelper.LoadBitmap("ClassicsViewpoint16.png");
      tab.TreeImage = ResourceHelper.LoadBitmap("ClassicsViewpoint32.png");

      //...& adding it to the container (either as a subpage of the parent page node or to the page container)
      if(args.ParentPageNode!=null) {
        // The page goes under the parent node when there is one, otherwise at the top level of the
        // container.
        CyPageNode newpage = args.ParentPageNode.PageNodes.Add(tab);
      }
      else {
        CyPageNode newpage = args.PageContainer.PageNodes.Add(tab);
      }
      return true;
    }
    /// <summary>
    /// Returning the object name | guid pairs of the viewpoints
    /// </summary>
    public StringObjectDictionary ViewPoints {
      get { return _pmViewPoints; }
      set { _pmViewPoints = value; }
    }
  }
}
