/*
 * Applies each selected item's own constraint stack to a point moved by a tool that works on
 * several selected items at once. With one item and no reference point, that item's stack
 * constrains the caller's point in place and true is returned. Otherwise, each item gets its own
 * constrained CurrentPoint and false is returned. The tool's LastCurrentPoint is switched to each
 * item's value during the work and restored before returning, and tool activation and deactivation
 * are forwarded to every item's stack.
 */
namespace Brivelin.CyCore.Tools.MultiSelection
{
	public class ToolConstraintMultiSelection : ToolConstraint
	{
		private MultiSelectionModificationList _modificationList;
		public ToolConstraintMultiSelection(
			MultiSelectionModificationList modificationList)
		{
			_modificationList = modificationList;
		}
		public override bool ConstrainPoint(Tool tool,
			ref Brivelin.CyMath.Vector3 point)
		{
			IMultiSelectionTool multiSelectionTool = tool as IMultiSelectionTool;
			if (multiSelectionTool != null)
			multiSelectionTool.InitializeConstrainPoint(point);
			bool R;
			// Saved because the branches below overwrite the tool's LastCurrentPoint with each
			// item's value; it is restored before returning.
			Brivelin.CyMath.Vector3 pointSaved =
				new Brivelin.CyMath.Vector3(tool.LastCurrentPoint);
			
			// Zero items also take the else branch, which then does nothing and returns false.
			if (_modificationList.Count == 1)
			{
				tool.LastCurrentPoint.CopyValuesFrom(_modificationList[0].LastCurrentPoint);
				
				if (multiSelectionTool != null &&
					multiSelectionTool.WithReferencePoint)
				{
					ConstrainPoint(
						multiSelectionTool,
						_modificationList[0], tool, point);
					
					R = false;
				}
				else
				{
					_modificationList[0].CurrentPoint.CopyValuesFrom(
						point);
					// Restored before the stack runs, so the stack sees the tool's own last point
					// rather than the item's.
					tool.LastCurrentPoint.CopyValuesFrom(pointSaved);
					
					// Since point is passed by ref, the caller receives the constrained point. The
					// item stores it as both current and last point only when the stack returns
					// true.
					if (_modificationList[0].ToolConstraintStack.ConstrainPoint(
						tool, ref point))
					{
						_modificationList[0].CurrentPoint.CopyValuesFrom(
							point);
						_modificationList[0].LastCurrentPoint.CopyValuesFrom(
							point);
					}
					
					R = true;
				}
			}
			else
			{
				foreach (MultiSelectionModification modification
					in _modificationList)
				{
					// Each item is constrained with the tool's LastCurrentPoint set to that item's
					// own last point.
					tool.LastCurrentPoint.CopyValuesFrom(modification.LastCurrentPoint);
					
					ConstrainPoint(
						multiSelectionTool,
						modification, tool, point);
				}
				
				R = false;
			}
			
			tool.LastCurrentPoint.CopyValuesFrom(pointSaved);
			
			return (R);
		}
		
		public override void OnToolActivate(Tool tool)
		{
			base.OnToolActivate(tool);
			
			foreach (MultiSelectionModification modification
				in _modificationList)
			modification.ToolConstraintStack.OnToolActivate(tool);
		}
		public override void OnToolDeactivate(Tool tool)
		{
			base.OnToolDeactivate(tool);
			
			foreach (MultiSelectionModification modification
				in _modificationList)
			modification.ToolConstraintStack.OnToolDeactivate(tool);
		}
		
		private static
		void ConstrainPoint(
			IMultiSelectionTool multiSelectionTool,
			MultiSelectionModification modification,
			Tool tool, Brivelin.CyMath.Vector3 point)
		{
			Brivelin.CyMath.Vector3 refPoint = null;
			// The tool's reference point for this item, when it gives one, replaces the pointer
			// position.
			if (multiSelectionTool != null)
			refPoint = multiSelectionTool.GetCurrentPoint(
				modification);
				
			modification.CurrentPoint.CopyValuesFrom(
				refPoint ?? point);
			
			Brivelin.CyMath.Vector3 pointCpy = new Brivelin.CyMath.Vector3(
				refPoint ?? point);
				
			// The stack works by ref on pointCpy, a separate Vector3, so the caller's point
			// variable is not reassigned. When the stack returns false, the item keeps the
			// unconstrained source as CurrentPoint and its LastCurrentPoint is left unchanged.
			if (modification.ToolConstraintStack.ConstrainPoint(
				tool, ref pointCpy))
			{
				modification.CurrentPoint.CopyValuesFrom(pointCpy);
				modification.LastCurrentPoint.CopyValuesFrom(
					pointCpy);
			}
		}
	}
}
