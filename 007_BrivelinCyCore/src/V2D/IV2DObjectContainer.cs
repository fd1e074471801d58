/*
 * Exposes a list of 2D view objects together with a 4x4 transformation matrix.
 */
using Brivelin.CyMath;


namespace Brivelin.CyCore.V2D
{
	public interface IV2DObjectContainer
	{
		V2DObjectList V2DObjects{get;}
		Matrix4 Transformation {get;}
	}
}
