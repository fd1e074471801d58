using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyOpenSolid {

	/// <summary>
	/// The rest of the Adapter: the geometry read-back, the general transformation and the center
	/// of mass, in the manner of the members beside them (user units outside, core units inside).
	/// </summary>
	public sealed partial class Adapter {

		/// <summary>
		/// Reads the faces of a solid, each with its loops of vertices in the core's order, in user units.
		/// </summary>
		/// <param name="solid">The solid.</param>
		/// <returns>The faces of the solid; an empty array for an empty solid.</returns>
		public static unsafe Face[] GetGeometry(IntPtr solid) {
			if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
			int* s = (int*)solid.ToPointer();
			double* data = stackalloc double[8];
			Face[] faces = new Face[SolidCore.FaceCount(s)];
			for (int f = 0; f < faces.Length; f++) {
				Face face = new Face();
				face.SurfaceNb = SolidCore.FaceSurfaceNb(s, f);
				face.loopCount = SolidCore.FaceLoopCount(s, f);
				face.loops = new Loop[face.loopCount];
				for (int l = 0; l < face.loopCount; l++) {
					Loop loop = new Loop();
					loop.vertexCount = SolidCore.LoopVertexCount(s, f, l);
					loop.vertices = new Vertex[loop.vertexCount];
					for (int v = 0; v < loop.vertexCount; v++) {
						SolidCore.LoopVertex(s, f, l, v, data);
						// Positions and the planar texture coordinates are lengths and come back
						// through facOut; normals are directions and pass unchanged.
						Vertex vertex = new Vertex();
						vertex.x = data[0]*facOut; vertex.y = data[1]*facOut; vertex.z = data[2]*facOut;
						vertex.u = data[3]*facOut; vertex.v = data[4]*facOut;
						vertex.nx = data[5]; vertex.ny = data[6]; vertex.nz = data[7];
						loop.vertices[v] = vertex;
					}
					face.loops[l] = loop;
				}
				faces[f] = face;
			}
			return faces;
		}

		/// <summary>
		/// Transforms a solid by an affine matrix (row vectors, translation in the fourth row).
		/// </summary>
		/// <param name="solid">The solid to transform.</param>
		/// <param name="transformation">The transformation matrix.</param>
		public static unsafe void Transform(IntPtr solid, Matrix4 transformation) {
			if (solid == System.IntPtr.Zero || transformation == null) throw new ArgumentNullException();
			double* m = stackalloc double[12];
			for (int i = 0; i < 3; i++)
				for (int j = 0; j < 3; j++) m[i*3 + j] = transformation[i, j];
			// Only the translation is a length, so only it is scaled by facIn.
			for (int j = 0; j < 3; j++) m[9 + j] = transformation[3, j]*facIn;
			SolidCore.Transform((int*)solid.ToPointer(), m);
		}

		/// <summary>
		/// Calculates the center of mass of a solid.
		/// </summary>
		/// <param name="solid">The solid.</param>
		/// <param name="center">Receives the center of mass, in user units.</param>
		public static unsafe void CenterOfMass(IntPtr solid, Vector3 center) {
			if (solid == System.IntPtr.Zero || center == null) throw new ArgumentNullException();
			double* c = stackalloc double[3];
			SolidCore.CenterOfMass((int*)solid.ToPointer(), c);
			center.x = c[0]*facOut; center.y = c[1]*facOut; center.z = c[2]*facOut;
		}

	} // Adapter

} // Namespace Brivelin.CyOpenSolid
