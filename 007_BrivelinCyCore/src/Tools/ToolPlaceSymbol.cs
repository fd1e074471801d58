
/*
 * Places copies of a symbol. Each click clones the dragged object, moves it to the clicked point
 * plus the toggle offset, turns it about Z by the current angle, and inserts it under one undo
 * entry. The tool then stays active for further clicks.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.UndoRedo;

using Brivelin.CyMath;

namespace Brivelin.CyCore.Tools
{
  public class ToolPlaceSymbol:ToolPlaceObject
  {
    public ToolPlaceSymbol(BaseObject obj, Document doc, BFoil foil, string undoText, Tool.ExclusiveMode exclusiveMode)
      : base(obj, doc, foil, undoText, exclusiveMode)
    {
      //Toggle-Modifikationen hinzuf?gen
      IToggleOffsetProvider toggleOffsetProvider = obj as IToggleOffsetProvider;
      // Objects that supply toggle offsets register them for moves along X, Y and Z.
      if (null != toggleOffsetProvider)
      {
        bool bRet = toggleOffsetProvider.AddToggleOffsets(toggleOffsets, Modifications.MoveX|Modifications.MoveY|Modifications.MoveZ);
      }
    }

    protected override Tool.Result TransferPoint(Vector3 point)
    {
      BaseObject clone = (BaseObject)this.dragObject.Clone();

      bool hmFlags = this.document.DisableAllViewMans(ViewManEnableToggleFlags.AccumulateUpdates);
      bool entryOpen = false;

		  try
		  {
			  //Punkt korrigiert um Toggle-Offset
			  Vector3 pointOffset = point + ToggleOffset;
        // A squared length above about 1e-10, meaning a length above about 1e-5, triggers the
        // move; smaller offsets leave the clone where it is.
        if (pointOffset.LengthSquared > 1.0000000000000002e-10)
        {
          clone.Move(pointOffset, false);
        }
        if (!Util.NearZero(angle))
        {
          clone.Rotate(clone.Transformation.Matrix.Origin, Vector3.unitZ, angle, false);
        }
        this.document.DocUndoManager.OpenEntry(UndoManager.UndoType.Inserted, undoText);
        entryOpen = true;
        // Top views insert into the foil, while other views insert exclusively into the start view
        // map.
        if (startViewMap.ViewMan is ViewManTopView)
        {
          document.Insert(clone, foil, Document.UndoMode.CreateItem);
        }
        else
        {
          document.InsertExclusively(clone, startViewMap, Document.UndoMode.CreateItem);
        }
        entryOpen = false;
        this.document.DocUndoManager.CloseEntry();
		  }
		  catch	
		  {
			  // On failure, an open undo entry is closed before the exception is rethrown.
			  if (entryOpen)
			  {
				  this.document.DocUndoManager.CloseEntry();
			  }
			  throw;
		  }
		  finally
		  {
			  // View managers are re-enabled only if disabling them returned true.
			  if (hmFlags)
			  {
				  this.document.EnableAllViewMans(true);
			  }
		  }

      return Tool.Result.GoOn;
    }



  }
}
