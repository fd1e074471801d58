/*
 * Represents a roof edge as a partial roof element that has no solid of its own: rebuilding its
 * geometry only drops the visualization object and clears the solids. Copies are made by the copy
 * constructor. Clone gives the copy a fresh guid for copy and paste, while CloneUndo makes a plain
 * copy for undo entries. A static helper finds the structural node for an edge.
 */
using System;


using Brivelin.PrilaZo;
using Brivelin.CyCore;

using Brivelin.CyAEC.Elements;

using Brivelin.CyCore.UndoRedo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CySolid;
using Brivelin.CyNcStruct;
using Brivelin.AECPlus.Elements.Common;
using GarmeZo;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.CyCore.Tools;

namespace Brivelin.AECPlus.Elements.Roof {
  /// <summary>
  /// an edge of a roof
  /// cloned for undo/redo (for simplified UndoEntryConstruct we clone again in CloneUndo)
  /// cloned for Copy&Paste
  /// </summary>
  public class BaseRoofEdge : AECRoofPartialElement {
    //-------------------------------------------------------------------------
    public BaseRoofEdge() : base((Document)null) { }
    /// <summary>
    /// copy constructor
    /// </summary>
    public BaseRoofEdge(BaseRoofEdge src) : base(src) { }

    //-------------------------------------------------------------------------
    public override object Clone() {
      BaseRoofEdge ret = new BaseRoofEdge(this);
      // The new guid keeps a pasted copy apart from its source; CloneUndo skips this step.
      ret.objectGuid = Guid.NewGuid();
      return ret;
    }

    //-------------------------------------------------------------------------
    public override object CloneUndo() {
      return new BaseRoofEdge(this);
    }

    //-------------------------------------------------------------------------
    protected override void OnBaseObjectNotification(BaseObjectEventArgs eventArgs) {
      base.OnBaseObjectNotification(eventArgs);
    }

    //-------------------------------------------------------------------------
    public override void ConstructSolidGeometry() {
      try {
        // The visualization object is disposed before the solids are cleared, so no render node is
        // left behind for geometry that no longer exists.
        if (visualizationObject != null) { DisposeVisualizationObject(false); }

        ClearSolidGeometry();
      }
      catch (Exception ex) {
        // Errors are logged with their stack trace instead of being rethrown, so a failed rebuild
        // does not stop the caller.
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
      }
    }

    //-------------------------------------------------------------------------
    /// <summary>
    /// returns the GarmeZoNode under a GarmeZoEdge element or null
    /// </summary>
    /// <param name="edge"></param>
    /// <returns></returns>
    public static NcNode GetNodeUnderEdge(GarmeZoEdge edge) {
      return RoofStaticalStructure.GetNcNode(edge);
    }
  }
}
