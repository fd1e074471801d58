using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using Brivelin.CyCore;

namespace Brivelin.CyDocMan
{
	/// <summary>
	/// Helpers the viewer's parts call that no file holds.
	/// </summary>
	public partial class DocumentViewer
	{
		/// <summary>
		/// The current one of its siblings (building, story, foil) is shown in bold.
		/// </summary>
		private static void ChangeFont(UltraTreeNode node, bool current)
		{
			node.Override.NodeAppearance.FontData.Bold = current ? DefaultableBoolean.True : DefaultableBoolean.False;
		}

		/// <summary>
		/// The highlight of a document, building, story or foil node: the current one is shown as
		/// the current sibling is (UnsetAllNodes clears it from the whole tree).
		/// </summary>
		private void SetTypedDocOrBldgNodeState(UltraTreeNode node, bool current)
		{
			ChangeFont(node, current);
		}

		/// <summary>
		/// A story or foil node under a hidden building or story: unchecked, not current.
		/// </summary>
		private void NullTippedNode(UltraTreeNode node)
		{
			node.CheckedState = System.Windows.Forms.CheckState.Unchecked;
			SetTypedDocOrBldgNodeState(node, false);
		}

		/// <summary>
		/// Whether the view shows the building, story or foil (the view's own answer).
		/// </summary>
		private static bool IsVisible(ViewMan viewMan, BaseObject baseObject)
		{
			return viewMan.IsObjectVisible(baseObject);
		}

		/// <summary>
		/// A building, story or foil of the document was added or changed: its nodes are built
		/// again (AddDocument clears and fills them).
		/// </summary>
		private void UpdateDocumentNode(Document doc)
		{
			AddDocument(doc);
		}
	}
}
