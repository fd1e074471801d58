/*
 * Two delegates that take the active IView; MenuEntryClickEventHandler also receives a checked
 * flag.
 */
#region Using directives
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.PlugIn;
#endregion //Using directives

namespace Brivelin.CyCore.PlugIn
{
	public delegate void MenuEntryClickEventHandler(IView activeView, bool isChecked);
	public delegate void MenuEntryEventHandler(IView activeView);
}
