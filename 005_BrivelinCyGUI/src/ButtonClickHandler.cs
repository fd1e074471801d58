/*
 * Declares a click callback that receives the button's Guid and an arbitrary data object.
 */
using System;

namespace Brivelin.CyGUI
{
	public delegate void ButtonClickHandler(Guid buttonGuid, object data);
}
