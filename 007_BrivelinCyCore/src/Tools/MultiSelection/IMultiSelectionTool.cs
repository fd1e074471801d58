/*
 * Declares the contract for a tool acting on a multi-selection: constraint point setup,
 * per-modification current points, and the selection list.
 */
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.CyCore.V2D;


namespace Brivelin.CyCore.Tools.MultiSelection
{
	public interface IMultiSelectionTool 
	{
		void InitializeConstrainPoint(Vector3 point);

		Vector3 GetCurrentPoint(MultiSelectionModification selectionModification);

		bool WithReferencePoint{get;}

		MultiSelectionModificationList MultiSelection {get;}
	}
}
