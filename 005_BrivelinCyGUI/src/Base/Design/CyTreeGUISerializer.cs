namespace Brivelin.CyGUI.Base.Design
{
	/// <summary>
	/// Designer serializer of a page container: the base statements, then one call per page node
	/// that attaches the node's dialog page at its index (the work of A.PageContainerCodeDomSerializer).
	/// </summary>
	internal class CyTreeGUISerializer : A.PageContainerCodeDomSerializer
	{
	}
}
