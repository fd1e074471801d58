using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;

namespace DortaRo.Elements.Edit
{
	public partial class EleToolDiffSolids
	{
		/// <summary>
		/// Cuts the elements of the second selection (diffObjectList) out of those of the first (objectList): each
		/// element of objectList lists the others by GUID, references them (so their changes rebuild it) and
		/// rebuilds its solids, whose construction subtracts the listed elements.
		/// </summary>
		void DiffSolids()
		{
			foreach (BaseObject obj in this.objectList)
			{
				NcElement element = obj as NcElement;
				if (element == null)
					continue;
				foreach (BaseObject cutObj in this.diffObjectList)
				{
					AECElement cut = cutObj as AECElement;
					if (cut == null || cut == element)
						continue;
					if (element.DiffElementGuids.IndexOf(cut.ObjectGuid) < 0)
						element.DiffElementGuids.Add(cut.ObjectGuid);
					element.SetReferenceTo(cut);
				}
				this.Document.ViewManRemove(element, true);
				element.ConstructSolidGeometry();
				this.Document.ViewManInsert(element, true);
			}
		}
	}
}
