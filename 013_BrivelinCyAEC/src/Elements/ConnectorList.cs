using System.Collections.Generic;

using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyAEC.Elements
{
	/// <summary>
	/// The outlines at which parts of an element meet another (a flight panel: the top outline of
	/// each step block, where its step covering sits).
	/// </summary>
	public class ConnectorList : List<Poly3>
	{
	}
}
