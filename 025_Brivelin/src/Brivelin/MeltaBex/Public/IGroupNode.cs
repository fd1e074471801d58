/*
 * Declares a COM-visible, cloneable scene node type whose only member of its own is Explode.
 */
using System;
using System.Runtime.InteropServices;

namespace Brivelin.MeltaBex.Public
{
	[Guid("3BA7B9DB-08F5-4335-A4BE-CE2017F9341B")]
	[InterfaceType(ComInterfaceType.InterfaceIsDual)]
	[ComVisible(true)]
	public interface IGroupNode : ISceneNode, ICloneable
	{
		void Explode();
	}
}
