/*
 * Declares a COM-visible scene graph. It exposes read-only lists of lights, objects, drawable
 * display lists, measures, texts, 3D lines, snap targets and objects with snap points, along with
 * world bounds and an Empty flag. Further members add, remove, clear, clone, copy, ray-test and
 * save the scene, and create and remove measures.
 */
using System;
using System.Runtime.InteropServices;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Collections;

namespace Brivelin.MeltaBex.Public
{
	[Guid("CA0D8509-59B2-4527-95B3-399DDC9FE9B5")]
	[InterfaceType(ComInterfaceType.InterfaceIsDual)]
	[ComVisible(true)]
	public interface ISceneGraph
	{
		ISceneNodeList Lights { get; }
		ISceneNodeList Objects { get; }
		IDisplayListList DrawableObjects { get; }
		IMeasurement3DList Measures { get; }
		IText3DList Texts { get; }
		IColoredLine3List Lines3D { get; }
		ISceneNodeList SnapTargets { get; }
		ISceneNodeList ObjectsWithSnapPoints { get; }
		IBounds WorldBounds { get; }
		bool Empty { get; }
		bool LockDispose { get; set; }
		ISceneGraph Clone();
		void CopyValuesFrom(ISceneGraph source);
		void CopyValuesTo(ISceneGraph destination);
		void AddObject(ISceneNode node);
		void RemoveObject(ISceneNode node);
		void ObjectReparented(ISceneNode node);
		void ClearScene();

		/// <summary>
		/// Both overloads return a bool, pass node by ref and assign face as an out parameter on
		/// every normal return; they differ only in taking one ignoreNode or an ISceneNodeList.
		/// </summary>
		bool GetRayIntersection(Ray r, ISceneNode ignoreNode,
			ref ISceneNode node, Vector3 pos, Vector3 nrm, Vector2 tex, out int face);

		bool GetRayIntersection(Ray r, ISceneNodeList ignoreNodes,
			ref ISceneNode node, Vector3 pos, Vector3 nrm, Vector2 tex, out int face);

		bool SaveAsObject(string filename);

		Measurement3D NewMeasure();
		void RemoveMeasure(int index);

		void UpdateSnapPoints();
	}
}
