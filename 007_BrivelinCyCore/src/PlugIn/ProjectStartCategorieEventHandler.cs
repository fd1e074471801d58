/*
 * Delegate that receives only its event args, with no sender parameter.
 */
namespace Brivelin.CyCore.PlugIn
{
	public delegate void ProjectStartCategorieEventHandler(ProjectStartCategorieEventArgs e);
}
