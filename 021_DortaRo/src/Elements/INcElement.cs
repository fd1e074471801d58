/*
 * Contract for elements holding an NC node (Bough), diff-element GUIDs and a wireframe switch,
 * with hooks for manual flags, change notification, clone setup and removing diff references.
 */
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyNcStruct;
using Brivelin.AECPlus.Elements.Common;

namespace DortaRo.Elements
{
	public interface INcElement
	{
		void SetManuel(ComponentManuelFlags flag);
		void CallUpdateModifiedObjectChanged();
		void RemoveDiffElementReferences(Document doc);
		void OnInitClonedElement(BaseObject srcObj);
		NcNode Bough { get; set; }
		GuidCollList DiffElementGuids { get; }
		bool IsWireFrame { get; set; }
	}
}
