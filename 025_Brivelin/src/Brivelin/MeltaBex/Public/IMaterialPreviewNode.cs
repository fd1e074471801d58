/*
 * Declares a cloneable group node that adds a settable PreviewObjectType.
 */
using System;

namespace Brivelin.MeltaBex.Public
{
	public interface IMaterialPreviewNode : IGroupNode, ICloneable
	{
		PreviewObjectType ObjectType { get; set; }
	}
}
