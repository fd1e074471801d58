using System.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Graphics3D;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore.Graphics3D {
  /// <summary>
  /// ViewPointsHandler CyDialogObject
  /// </summary>
  public class ViewPointsHandler : CyDialogObject {
    /// <summary>
    /// ViewPointsHandler constructor
    /// </summary>
    public ViewPointsHandler(Document doc) {
      _pmDocument = doc;
      ViewPointsData datatype = new ViewPointsData();

      foreach (BaseObject bObj in doc.DocumentGroup.BaseObjectList) {
        BFoilInternal bFoil = (bObj as BFoilInternal);
        if (bFoil != null) {
          foreach (BaseObject obj in bFoil.BaseObjectList) {
            BViewPoint viewpoint = (obj as BViewPoint);
            if (viewpoint != null) {
              // The name and guid pair goes into the dialog data and the object into the handler
              // list; the guid links the two when the changes are applied.
              datatype.ViewPoints.Add(viewpoint.Props.ObjectName, viewpoint.ObjectGuid);
              int vpindex = this._pmViewPointList.Add(viewpoint);
            }
          }
        }
      }
      dataObjects.Add(datatype);
    }

    /// <summary>
    /// Override for adjusting the viewpoints dialog
    /// </summary>
    /// <param name="args">DialogPage arguments</param>
    /// <returns>List of dialog pages</returns>
    public override IList PreparePageDialog(CyDialogPageArgs args) {
      args.PageDialog.Text = ResourceHelper.GetString("ViewPointPreviews");
      // Data and default events are handled as for the parent dialog.
      args.PageDialog.DataEventHandling = PageEventHandlingType.SelectedPageDataParent;
      args.PageDialog.DefaultsEventHandling = PageEventHandlingType.SelectedPageDataParent;

      return base.PreparePageDialog(args);
    }

    /// <summary>
    /// Overriden method - see respective documentation.
    /// </summary>
    /// <param name="dataObjects">List of dataObjects belonging to the dialog</param>
    /// <param name="eventArgs">CyDialogChangeEventArgs arguments</param>
    /// <returns>True if successful</returns>
    public override bool ApplyDataToObject(IList dataObjects, CyDialogChangeEventArgs eventArgs) {
      if(base.ApplyDataToObject(dataObjects, eventArgs)) {
        // Only the first data object is applied, and only when the base call succeeds.
        return this.ApplyDataToObject(dataObjects[0] as ViewPointsData);
      }
      return false;
    }

    /// <summary>
    /// Overriden method - see respective documentation.
    /// </summary>
    /// <param name="data">data of operation</param>
    /// <param name="eventArgs">CyDialogChangeEventArgs arguments</param>
    /// <returns>True if successful</returns>
    public override bool ApplyDataToObject(CyDialogData data, CyDialogChangeEventArgs eventArgs) {
      return this.ApplyDataToObject(data as ViewPointsData);
    }

    /// <summary>
    /// Applies the viewpoints data to the document: renames the kept viewpoints and removes the others
    /// </summary>
    /// <param name="dataType">ViewPointsData object</param>
    /// <returns>true = Successfully set</returns>
    private bool ApplyDataToObject(ViewPointsData dataType) {
      if (dataType != null) {

        BaseObjectCollList RBlist = new BaseObjectCollList();

        foreach (BViewPoint obj in this._pmViewPointList) {
          int oid = dataType.ViewPoints.IndexOfValue(obj.ObjectGuid);
          // A viewpoint whose guid is no longer in the dialog data was removed there and is
          // gathered for deletion; the others take their possibly edited name.
          if (oid < 0) {
            int vpid = RBlist.Add(obj);
          }
          else {
            obj.Props.ObjectName = dataType.ViewPoints[oid].Key;
          }
        }
        // All removals go in one Remove call with undo recording, made after every kept viewpoint
        // has been renamed.
        _pmDocument.Remove(RBlist, Document.UndoMode.CreateItem);

        return true;
      }
      return false;
    }
    /// <summary>
    /// ViewPointsList object containing BViewPoints
    /// </summary>
    private BaseObjectCollList _pmViewPointList = new BaseObjectCollList();

    /// <summary>
    /// Document holding the viewpoints
    /// </summary>
    private Document _pmDocument;
  }
}
