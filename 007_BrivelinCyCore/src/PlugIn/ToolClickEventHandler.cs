/*
 * Two delegates with identical signatures, each taking the active IView and a parent tool Guid.
 */
#region Using directives
using System;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.PlugIn;
#endregion //Using directives

namespace Brivelin.CyCore.PlugIn
{
	public delegate void ToolClickEventHandler(IView activeView, Guid parentToolID);
	public delegate void ToolRightClickEventHandler(IView activeView, Guid parentToolID);
}
