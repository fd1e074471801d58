/*
 * Declares a COM-visible, cloneable scene node whose geometry is fed in through Add methods:
 * vertices, hole vertices chosen by HoleIdx, single Poly3 or Poly3Ex polygons and their lists,
 * faces and whole IDisplayList objects. ClearGeometry is the one member that does not add.
 */
using System;
using System.Runtime.InteropServices;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;

namespace Brivelin.MeltaBex.Public
{
	[Guid("E1C97F06-EA00-49AA-AC8F-1EBA013F44C9")]
	[InterfaceType(ComInterfaceType.InterfaceIsDual)]
	[ComVisible(true)]
	public interface IGeometryNode : ISceneNode, ICloneable
	{
		void ClearGeometry();
		void AddVertex(Vertex3 vtx);
		void AddVertex(Vector3 vtx, Vector2 tex);
		void AddVertex(Vector3 vtx, Vector3 nrm, Vector2 tex);
		/// <summary>
		/// Vertex overloads without a normal take a position and then u, v; those with a normal
		/// place nx, ny, nz between the position and u, v.
		/// </summary>
		void AddVertex(double x, double y, double z, double u, double v);
		void AddVertex(double x, double y, double z, double nx, double ny, double nz, double u, double v);
		/// <summary>
		/// AddVertex2 has the same eight-double parameter list as the last AddVertex overload but
		/// its own name; AddHoleVertex2 does the same for hole vertices.
		/// </summary>
		void AddVertex2(double x, double y, double z, double nx, double ny, double nz, double u, double v);

		void AddHoleVertex(int HoleIdx, Vector3 vtx, Vector2 tex);
		void AddHoleVertex(int HoleIdx, Vector3 vtx, Vector3 nrm, Vector2 tex);
		void AddHoleVertex(int HoleIdx, double x, double y, double z, double u, double v);
        void AddHoleVertex(int HoleIdx, double x, double y, double z, double nx, double ny, double nz, double u, double v);

		void AddHoleVertex2(int HoleIdx, double x, double y, double z, double nx, double ny, double nz, double u, double v);

		void AddPolygon(Poly3 poly);
		void AddPolygons(Poly3List polys);
		void AddPolygon(Poly3Ex poly);
		void AddPolygons(Poly3ExList polys);
		void AddFace();
		void AddDisplayList(IDisplayList list);
	}
}
