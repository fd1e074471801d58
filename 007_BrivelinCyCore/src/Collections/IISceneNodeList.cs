/*
 * List contract for ISceneNode items built on IISceneNodeCollection, adding indexed get and set,
 * Add, Insert, search by value and removal by value or by position.
 */
#region Using directives

using Brivelin.CyCore.Collections;
using Brivelin.MeltaBex.Public;

#endregion //Using directives


namespace Brivelin.CyCore.Collections
{
	public interface IISceneNodeList : IISceneNodeCollection
	{
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		ISceneNode this[int index] { get; set; }
		int Add(ISceneNode value);
		void Clear();
		bool Contains(ISceneNode value);
		int IndexOf(ISceneNode value);
		void Insert(int index, ISceneNode value);
		void Remove(ISceneNode value);
		void RemoveAt(int index);
	}
}
