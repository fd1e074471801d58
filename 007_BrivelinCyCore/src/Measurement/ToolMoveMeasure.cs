using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyGUI.Base;
using Brivelin.CySolid;
using Brivelin.CyCore;
using Brivelin.CyCore.Measurement;
using Brivelin.CyCore.Tools;


namespace Brivelin.CyCore.Measurement
{
	/// <summary>
	/// Measure move tool
	/// </summary>
	public class ToolMoveMeasure : ToolMove
	{
		/// <summary>
		/// The three flags go to the base move tool unchanged.
		/// </summary>
		public ToolMoveMeasure(Document doc, BFoil foil) : base(doc, foil, false, false, true)
		{
		}

		/// <summary>
		/// Moves the selected objects by the translation distance.
		/// </summary>
		protected override void MoveSelectedObjects()
		{
			// Can only move one measure at a time
			if (transformableObjects.Count == 1)
			{
				// If the translation is small, then don't do anything.
				if (CyMath.Util.NearZero(translation.LengthSquared))
					return;
				// The copy is constrained and changed, so the base translation itself is never
				// modified.
				Vector3 correctedTranslation = new Vector3(translation);
				// Constrain the target point and derive the corrected translation from it
				if (withReferencePoint)
				{
					// Constrains the target point, not the offset. With origin (2,0,0),
					// translation (1,0,0) and a constraint that snaps to (2.5,0,0), the corrected
					// translation is (0.5,0,0).
					Vector3 cp = transformableObjects[0].MutationOrigin + correctedTranslation;

					lastCurrentPoint.CopyValuesFrom(transformableObjects[0].MutationOrigin);
					bool successfullyConstrained = transformableObjects[0].ToolConstraintStack.ConstrainPoint(this, ref cp);
					correctedTranslation = cp - transformableObjects[0].MutationOrigin;
				}
				//Element to move
				BMeasure measure = transformableObjects[0].TransformableObject as BMeasure;
				// Selected objects that are not BMeasure are not moved, but the views are still
				// refreshed.
				if (measure != null)
				{
					measure.MoveDistance(correctedTranslation);
				}
			}

			// Runs on every call, including when more than one object is selected and nothing is
			// moved. It does not run when the translation is near zero.
			UpdateAllViews(ViewUpdateReason.ClearCursor);
		}
	}
}
