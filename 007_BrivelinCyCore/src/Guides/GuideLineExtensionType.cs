/*
 * Two-valued choice; Infinite is zero and so the default.
 */
using System;

namespace Brivelin.CyCore.Guides
{
	public enum GuideLineExtensionType
	{
		Infinite,
		Range
	}
}
