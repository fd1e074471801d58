using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyOpenSolid {

	/// <summary>
	/// <para>The Adapter class is an interface between the managed code and the wrapped Solid core library.</para>
	/// <para>All methods are static to enable a rapid, unitary and isolated use.</para>
	/// </summary>
	public sealed partial class Adapter {

		/// <summary>
		/// Factor from user lengths to the core's internal unit; every length passed to the core is
		/// multiplied by it. Default 10, so a user length of 2.5 reaches the core as 25.
		/// </summary>
		static double facIn = 10;
		/// <summary>
		/// Inverse of facIn, used to bring measures back to user units. It is computed once from
		/// facIn here, so both must always be changed together, as SetInternalMeasure and
		/// ResetInternalMeasure do.
		/// </summary>
		static double facOut = 1/facIn;
		/// <summary>
		/// Uniform scaling by facIn, applied to polygons and sweep vectors before they reach the
		/// core. It must be rebuilt whenever facIn changes, or sweeps would use the old unit.
		/// </summary>
		static Matrix4 scalIn = Matrix4.Scaling(facIn,facIn,facIn);
		
		/// <summary>
		/// Private constructor: the class only holds static members and is never instantiated.
		/// </summary>
		private Adapter() {
		}

		/// <summary>
		/// Creates an opaque pointer on a void solid.
		/// </summary>
		/// <returns>The opaque pointer on the void solid.</returns>
		public static unsafe IntPtr CreateSolid() {
			// The core returns a raw pointer to a new solid; the caller owns it and must release
			// it with DisposeSolid.
			IntPtr solid = new IntPtr();
			try {
				solid = (IntPtr)(void*) SolidCore.Solid();
				Debug.Assert(solid != System.IntPtr.Zero);
			} catch (Exception e) {
				throw e;
			}
			return solid;
		}

		/// <summary>
		/// Copies a solid.
		/// </summary>
		/// <param name="solid">An opaque pointer to the source solid.</param>
		/// <returns>An opaque pointer to the copied solid.</returns>
		public static unsafe IntPtr CopySolid(IntPtr solid) {
			IntPtr ret = new IntPtr();
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// The copy is a separate solid owned by the caller, and it needs its own
				// DisposeSolid.
				ret = (IntPtr)(void*) SolidCore.Copy((int*)solid.ToPointer());
				Debug.Assert(ret != System.IntPtr.Zero);
			} catch (Exception e) {
				throw e;
			}
			return ret;
		}

		/// <summary>
		/// Sets a solid to direct space.
		/// </summary>
		/// <param name="solid">The solid to clear.</param>
		public static unsafe void ClearSolid(IntPtr solid) {
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException("solid");
				SolidCore.Clear((int*)solid.ToPointer());
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Removes a solid and frees its memory space.
		/// </summary>
		/// <param name="solid">The solid to dispose.</param>
		/// <returns>A void opaque pointer.</returns>
		public static unsafe IntPtr DisposeSolid(IntPtr solid) {
			IntPtr ret;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// After this call the pointer is dangling; callers should replace their handle
				// with the returned zero so the other methods reject it.
				SolidCore.Dispose((int*)solid.ToPointer());
				ret = System.IntPtr.Zero;
			} catch (Exception e) {
				throw e;
			}
			return ret;
		}

		/// <summary>
		/// Produces a solid with box topology.
		/// </summary>
		/// <param name="solid">The solid to use.</param>
		/// <param name="diag">A vector as half the diagonal dimensions of the box.</param>
		/// <param name="topSf">Shell or surface associated with the top of the solid.</param>
		/// <param name="bottomSf">Shell or surface associated with the bottom of the solid.</param>
		/// <param name="lateralSf">Shell or surface associated with the lateral sides of the solid.</param>
		public static unsafe void SolidBox(IntPtr solid, Vector3 diag, int topSf, int bottomSf, int lateralSf) {
			Exception e = null;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// Each half-diagonal component is scaled separately; with facIn 10, diag (1, 2, 3)
				// reaches the core as (10, 20, 30).
				SolidCore.Box((int*)solid.ToPointer(), diag.x*facIn, diag.y*facIn, diag.z*facIn, topSf, bottomSf, lateralSf);
			} catch (Exception ex) {
				e = ex;
				throw e;
			}
		}

		/// <summary>
		/// Produces a solid with sphere topology.
		/// </summary>
		/// <param name="solid">The solid to use.</param>
		/// <param name="radius">The sphere radius.</param>
		/// <param name="verticalSegments">The number of partitions along the vertical axis.</param>
		/// <param name="horizontalSegments">The number of partitions along the horizontal axis.</param>
		/// <param name="Sf">Shell or surface associated with the solid faces.</param>
		public static unsafe void SolidSphere(IntPtr solid, double radius, int verticalSegments, int horizontalSegments, int Sf) {
			Exception e = null;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// Only the radius is a length; the segment counts and surface index pass through
				// unscaled.
				SolidCore.Sphere((int*)solid.ToPointer(), facIn*radius, verticalSegments, horizontalSegments, Sf);
			} catch (Exception ex) {
				e = ex;
				throw e;
			}
		}

		/// <summary>
		/// Produces a solid with cylinder or truncated cone topology.
		/// </summary>
		/// <param name="solid">The solid to use.</param>
		/// <param name="radius">The cylinder radius, diameter of the cylinder section or truncated cone big diameter section.</param>
		/// <param name="height">The distance between the similar sections.</param>
		/// <param name="Segments">The number of partitions (or facets) from which is consists the polygon representing the sections.</param>
		/// <param name="topSf">Shell or surface associated with the top of the solid.</param>
		/// <param name="bottomSf">Shell or surface associated with the bottom of the solid.</param>
		/// <param name="lateralSf">Shell or surface associated with the lateral sides of the solid.</param>
		public static unsafe void SolidCylinder(IntPtr solid, double radius, double height, int Segments, int topSf, int bottomSf, int lateralSf) {
			Exception e = null;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// Radius and height are scaled by facIn, but the segment count and surface indices
				// are not.
				SolidCore.Cylinder((int*)solid.ToPointer(), facIn*radius, facIn*height, Segments, topSf, bottomSf, lateralSf);
			} catch (Exception ex) {
				e = ex;
				throw e;
			}
		}

		/// <summary>
		/// Produces a solid with torus topology.
		/// </summary>
		/// <param name="solid">The solid to use.</param>
		/// <param name="radius1">The major radius.</param>
		/// <param name="radius2">The minor radius.</param>
		/// <param name="segmentsRadius1">The number of the major axis partitions.</param>
		/// <param name="segmentsRadius2">The number of the minor axis partitions.</param>
		/// <param name="Sf">Shell or surface associated with the solid.</param>
		public static unsafe void SolidTorus(IntPtr solid, double radius1, double radius2, int segmentsRadius1, int segmentsRadius2, int Sf) {
			Exception e = null;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// Both radii are lengths and are scaled; with facIn 10, radii 5 and 1 reach the
				// core as 50 and 10.
				SolidCore.Torus((int*)solid.ToPointer(), facIn*radius1, facIn*radius2, segmentsRadius1, segmentsRadius2, Sf);
			} catch (Exception ex) {
				e = ex;
				throw e;
			}
		}

		/// <summary>
		/// Produces a solid with frustrum topology.
		/// </summary>
		/// <param name="solid">The solid to use.</param>
		/// <param name="bottomRadius">The bottom radius, diameter of the cylinder section or truncated cone big diameter section.</param>
		/// <param name="topRadius">The top radius.</param>
		/// <param name="height">The distance between the bottom and top sections.</param>
		/// <param name="Segments">The number of partitions (or facets) from which is consists the polygon representing the sections.</param>
		/// <param name="topSf">Shell or surface associated with the top of the solid.</param>
		/// <param name="bottomSf">Shell or surface associated with the bottom of the solid.</param>
		/// <param name="lateralSf">Shell or surface associated with the lateral sides of the solid.</param>
		public static unsafe void SolidFrustrum(IntPtr solid, double bottomRadius, double topRadius, double height, int Segments, int topSf, int bottomSf, int lateralSf) {
			Exception e = null;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// All three lengths are scaled by the same factor, so the ratio of bottom to top
				// radius is kept.
				SolidCore.Frustrum((int*)solid.ToPointer(), facIn*bottomRadius, facIn*topRadius, facIn*height, Segments, topSf, bottomSf, lateralSf);
			} catch (Exception ex) {
				e = ex;
				throw e;
			}
		}

		/// <summary>
		/// Produces a solid from the extrusion, or sweeping, of a surface or a list of surfaces along a vector.
		/// </summary>
		/// <param name="solid">The solid to use.</param>
		/// <param name="basePolygon">The base surface or polygon composed of at least 3 points.</param>
		/// <param name="sweepVector">The vector for extrusion.</param>
		/// <param name="topSf">Shell or surface associated with the top of the solid.</param>
		/// <param name="bottomSf">Shell or surface associated with the bottom of the solid.</param>
		/// <param name="lateralSf">Shell or surface associated with the lateral sides of the solid.</param>
		public static unsafe void SolidSweep(IntPtr solid, Poly3Ex basePolygon, Vector3 sweepVector, int topSf, int bottomSf, int lateralSf) {
			Poly3Ex polygonScaled;
			Exception ex = null;
			try {
				if (solid == System.IntPtr.Zero || basePolygon == null || sweepVector == null) throw new ArgumentNullException();
				// The scaling is applied to a copy so the caller's polygon keeps user units.
				polygonScaled = new Poly3Ex(basePolygon);
				polygonScaled.Transform(scalIn);
				// The sweep vector is scaled through the same matrix as the polygon, so the
				// extrusion length stays in step with the base.
				SolidCore.SweepComplex((int*)solid.ToPointer(), polygonScaled, sweepVector.Transformed(scalIn), topSf, bottomSf, lateralSf);
			} catch (Exception e) {
				ex = e;
				throw ex;
			}
		}

		/// <summary>
		/// Produces a solid from the extrusion, or sweeping, of a surface or a list of surfaces along a vector.
		/// </summary>
		/// <param name="solid">The solid to use.</param>
		/// <param name="basePolygon">The base surface or polygon composed of at least 3 points.</param>
		/// <param name="sweepVector">The vector for extrusion.</param>
		/// <param name="topSf">Shell or surface associated with the top of the solid.</param>
		/// <param name="bottomSf">Shell or surface associated with the bottom of the solid.</param>
		/// <param name="lateralSf">Shell or surface associated with the lateral sides of the solid.</param>
		public static unsafe void SolidSweep(IntPtr solid, Poly3 basePolygon, Vector3 sweepVector, int topSf, int bottomSf, int lateralSf) {
			Poly3 polygonScaled;
			Exception ex = null;
			try {
				if (solid == System.IntPtr.Zero || basePolygon == null || sweepVector == null) throw new ArgumentNullException();
				// The caller's polygon is copied before scaling, so it keeps user units, as in the
				// Poly3Ex overload.
				polygonScaled = new Poly3(basePolygon);
				polygonScaled.Transform(scalIn);
				SolidCore.SweepSimple((int*)solid.ToPointer(), polygonScaled, sweepVector.Transformed(scalIn), topSf, bottomSf, lateralSf);
			} catch (Exception e) {
				ex = e;
				throw ex;
			}
		}

		/// <summary>
		/// Takes a complete solid and split it in two by a plane to produce two solids, one above and one below this plane.
		/// </summary>
		/// <param name="solid">The solid to use.</param>
		/// <param name="plane">The plane that splits this solid.</param>
		/// <param name="solidAbove">The result solid above the splitting plane.</param>
		/// <param name="solidBelow">The result solid below the splitting plane.</param>
		/// <param name="sectionSf">The shell or surface associated with the cross sections, or section planes, of the solids.</param>
		public static unsafe void SolidSplit(IntPtr solid, Plane plane, IntPtr solidAbove, IntPtr solidBelow, int sectionSf) {
			Plane planeScaled;
			Exception ex = null;
			try {
				if (solid == System.IntPtr.Zero || plane == null || solidAbove == System.IntPtr.Zero || solidBelow == System.IntPtr.Zero) throw new ArgumentNullException();
				// Only D is scaled: the normal is a direction, and only the plane's offset along
				// it is a length. With facIn 10, a plane at D = 2 is passed with D = 20.
				planeScaled = new Plane(plane);
				planeScaled.D = plane.D*facIn;
				// solidAbove and solidBelow must be solids that already exist; the core writes the
				// two halves into them.
				SolidCore.Split((int*)solid.ToPointer(), planeScaled, (int*)solidAbove.ToPointer(), (int*)solidBelow.ToPointer(), sectionSf);
			} catch (Exception e) {
				ex = e;
				throw ex;
			}
		}

		/// <summary>
		/// Builds a complex solid from a collection of Poly3List polygons.
		/// </summary>
		/// <param name="solid">The solid to construct.</param>
		/// <param name="polygons">The Poly3List of polygons.</param>
		/// <param name="areaSfs">An array of shells or surfaces indices associated with each polygon in the collection.</param>
		public static unsafe void SolidConstruct(IntPtr solid, Poly3List polygons, int[] areaSfs) {
			try {
				if (solid == System.IntPtr.Zero || polygons == null || areaSfs == null) throw new ArgumentNullException();
				// The byte size of the per-polygon index buffer, one int per polygon. With 1000
				// polygons and a 4-byte int it is 4000.
				uint byteSize = (uint) polygons.Count;
				// The size is clamped at uint.MaxValue instead of wrapping, so an overflowing
				// count never yields a small buffer.
				if (byteSize <= uint.MaxValue/sizeof(int)) byteSize *= sizeof(int); else byteSize = uint.MaxValue;
				int* pAreaSfs = (int*) SolidCore.Alloc(byteSize);
				// areaSfs must hold at least polygons.Count entries; a shorter array throws
				// IndexOutOfRangeException here, before Construct is called.
				for (int i = 0; i < polygons.Count; i++) pAreaSfs[i] = areaSfs[i];
				// The polygons are scaled on a copy by facIn, as in SolidSweep.
				polygons = polygons.Copy(); foreach (Poly3 p in polygons) p.Transform(scalIn);
				SolidCore.Construct( (int*) solid.ToPointer(), polygons, pAreaSfs);
				// The buffer is freed only after Construct returns; an exception thrown between
				// Alloc and Free skips the Free.
				SolidCore.Free((void*)pAreaSfs);
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Builds a complex solid from a collection of Poly3List polygons.
		/// </summary>
		/// <param name="solid">The solid to construct.</param>
		/// <param name="polygons">The Poly3List of polygons.</param>
		/// <param name="areaSf">A shell or surface index associated with all polygons in the collection.</param>
		public static unsafe void SolidConstruct(IntPtr solid, Poly3List polygons, int areaSf) {
			try {
				if (solid == System.IntPtr.Zero || polygons == null) throw new ArgumentNullException();
				polygons = polygons.Copy(); foreach (Poly3 p in polygons) p.Transform(scalIn);
				SolidCore.Construct((int*) solid.ToPointer(), polygons, areaSf);
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Builds a complex solid from a collection of VertexPoly3List vertexPolygons.
		/// </summary>
		/// <param name="solid">The solid to construct.</param>
		/// <param name="polygons">The VertexPoly3List of vertexPolygons.</param>
		/// <param name="areaSfs">An array of shells or surfaces indices associated with each vertexPolygon in the collection.</param>
		public static unsafe void SolidConstructEx(IntPtr solid, VertexPoly3List polygons, int[] areaSfs) {
			try {
				if (solid == System.IntPtr.Zero || polygons == null || areaSfs == null) throw new ArgumentNullException();
				// Same sizing and clamping as in SolidConstruct: one int per vertex polygon.
				uint byteSize = (uint) polygons.Count;
				if (byteSize <= uint.MaxValue/sizeof(int)) byteSize *= sizeof(int); else byteSize = uint.MaxValue;
				int* pAreaSfs = (int*) SolidCore.Alloc(byteSize);
				// areaSfs must cover every vertex polygon; a shorter array throws
				// IndexOutOfRangeException before ConstructEx is called.
				for (int i = 0; i < polygons.Count; i++) pAreaSfs[i] = areaSfs[i];
				polygons = polygons.Copy(); foreach (VertexPoly3 p in polygons) foreach (Vertex3 v in p.Points) { v.Position.Transform(scalIn); v.TextureCoordinate.Scale(facIn, facIn); }
				SolidCore.ConstructEx( (int*) solid.ToPointer(), polygons, pAreaSfs);
				// As in SolidConstruct, the buffer is released only when ConstructEx returns
				// normally.
				SolidCore.Free((void*)pAreaSfs);
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Builds a complex solid from a collection of VertexPoly3List vertexPolygons.
		/// </summary>
		/// <param name="solid">The solid to construct.</param>
		/// <param name="polygons">The VertexPoly3List of vertexPolygons.</param>
		/// <param name="areaSf">A shell or surface index associated with all vertexPolygons in the collection.</param>
		public static unsafe void SolidConstructEx(IntPtr solid, VertexPoly3List polygons, int areaSf) {
			try {
				if (solid == System.IntPtr.Zero || polygons == null) throw new ArgumentNullException();
				polygons = polygons.Copy(); foreach (VertexPoly3 p in polygons) foreach (Vertex3 v in p.Points) { v.Position.Transform(scalIn); v.TextureCoordinate.Scale(facIn, facIn); }
				SolidCore.ConstructEx((int*) solid.ToPointer(), polygons, areaSf);
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Solid Union operation.
		/// </summary>
		/// <param name="solidOperand1">First operand of the union operation. After the operation, it contains the union solid built from solidOperand1 and solidOperand2.</param>
		/// <param name="solidOperand2">Second operand of the union operation.</param>
		public static unsafe void Union(IntPtr solidOperand1, IntPtr solidOperand2) {
			try {
				if (solidOperand1 == System.IntPtr.Zero || solidOperand2 == System.IntPtr.Zero) throw new ArgumentNullException();
				// The result replaces solidOperand1; the order of the operands sets which solid
				// holds the result.
				SolidCore.Union((int*) solidOperand1.ToPointer(), (int*) solidOperand2.ToPointer());
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Solid Intersection operation.
		/// </summary>
		/// <param name="solidOperand1">First operand of the intersection operation. After the operation, it contains the intersection solid built from solidOperand1 and solidOperand2.</param>
		/// <param name="solidOperand2">Second operand of the intersection operation.</param>
		public static unsafe void Intersection(IntPtr solidOperand1, IntPtr solidOperand2) {
			try {
				if (solidOperand1 == System.IntPtr.Zero || solidOperand2 == System.IntPtr.Zero) throw new ArgumentNullException();
				SolidCore.Intersection((int*) solidOperand1.ToPointer(), (int*) solidOperand2.ToPointer());
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Solid Difference operation.
		/// </summary>
		/// <param name="solidOperand1">First operand of the difference operation. After the operation, it contains the difference solid built from solidOperand1 and solidOperand2.</param>
		/// <param name="solidOperand2">Second operand of the difference operation.</param>
		public static unsafe void Difference(IntPtr solidOperand1, IntPtr solidOperand2) {
			try {
				if (solidOperand1 == System.IntPtr.Zero || solidOperand2 == System.IntPtr.Zero) throw new ArgumentNullException();
				// Order matters: the result is solidOperand1 minus solidOperand2, and it is stored
				// in solidOperand1.
				SolidCore.Difference((int*) solidOperand1.ToPointer(), (int*) solidOperand2.ToPointer());
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Solid Merge operation.
		/// </summary>
		/// <param name="solidOperand1">First operand of the merge operation. After the operation, it contains the merged solid built from solidOperand1 and solidOperand2.</param>
		/// <param name="solidOperand2">Second operand of the merge operation.</param>
		public static unsafe void Merge(IntPtr solidOperand1, IntPtr solidOperand2) {
			try {
				if(solidOperand1 == System.IntPtr.Zero || solidOperand2 == System.IntPtr.Zero) throw new ArgumentNullException();
				SolidCore.Merge((int*)solidOperand1.ToPointer(), (int*)solidOperand2.ToPointer());
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Rotates a solid or the whole workspace of solids.
		/// </summary>
		/// <param name="solid">The solid to rotate.</param>
		/// <param name="rotationX">The rotation angle in degree applied on the x-axis.</param>
		/// <param name="rotationY">The rotation angle in degree applied on the y-axis.</param>
		/// <param name="rotationZ">The rotation angle in degree applied on the z-axis.</param>
		public static unsafe void Rotate(IntPtr solid, double rotationX, double rotationY, double rotationZ) {
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// The angles are not lengths, so no facIn scaling is applied.
				SolidCore.Rotate((int*)solid.ToPointer(), rotationX, rotationY, rotationZ);
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Scale a solid or the whole workspace of solids.
		/// </summary>
		/// <param name="solid">The solid to scale.</param>
		/// <param name="scaleFactor">The scale factor used.</param>
		public static unsafe void Scale(IntPtr solid, double scaleFactor) {
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// The scale factor is a ratio with no unit, so it is passed unchanged, unlike
				// translations.
				SolidCore.Scale((int*)solid.ToPointer(), scaleFactor);
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Translate a solid along the three axis.
		/// </summary>
		/// <param name="solid">The solid to translate.</param>
		/// <param name="translationX">The translation distance along the x-axis.</param>
		/// <param name="translationY">The translation distance along the y-axis.</param>
		/// <param name="translationZ">The translation distance along the z-axis.</param>
		public static unsafe void Translate(IntPtr solid, double translationX, double translationY, double translationZ) {
			Exception ex = null;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// Translations are lengths and are scaled by facIn; with facIn 10, a move of 0.5
				// reaches the core as 5.
				SolidCore.Translate((int*)solid.ToPointer(), facIn*translationX, facIn*translationY, facIn*translationZ);
			} catch (Exception e) {
				ex = e;
				throw ex;
			}
		}

		/// <summary>
		/// Reverts a solid inside out.
		/// </summary>
		/// <param name="solid">The solid to revert.</param>
		public static unsafe void Revert(IntPtr solid) {
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				SolidCore.Revert((int*)solid.ToPointer());
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Calculates the firms volume V of a solid.
		/// </summary>
		/// <param name="solid">The solid.</param>
		/// <returns>The firm volume V of the solid.</returns>
		public static unsafe double Volume(IntPtr solid) {
			Exception ex = null;
			double volume;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// The local copy shadows the static field for the rest of the method.
				double facOut = Adapter.facOut;
				double v = SolidCore.Volume((int*) solid.ToPointer());
				// Volume is cubic in length, so it is multiplied by facOut three times. With facIn
				// 10, a core volume of 1000 becomes 1.
				volume = facOut*(facOut*facOut)*v;
			} catch (Exception e) {
				ex = e;
				throw ex;
			}
			return volume;
		}

		/// <summary>
		/// Calculates the total area of all faces, or surfaces, of a solid.
		/// </summary>
		/// <param name="solid">The solid.</param>
		/// <returns>The total area of all faces of the solid.</returns>
		public static unsafe double Area (IntPtr solid) {
			Exception ex = null;
			double area;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				double a = SolidCore.Area((int*) solid.ToPointer());
				// The local copy shadows the static field for the rest of the method.
				double facOut = Adapter.facOut;
				// Area is quadratic in length, so it is multiplied by facOut twice. With facIn 10,
				// a core area of 100 becomes 1.
				area = a*(facOut*facOut);
			} catch (Exception e) {
				ex = e;
				throw ex;
			}
			return area;
		}

		/// <summary>
		/// Checks for the existence of geometric entities in a solid.
		/// </summary>
		/// <param name="solid">The solid.</param>
		/// <returns>True if a solid contains no geometric entity, False otherwise.</returns>
		[return: MarshalAs(UnmanagedType.U1)]
		public static unsafe bool IsEmpty(IntPtr solid) {
			bool isEmpty;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				isEmpty = SolidCore.IsEmpty((int*)solid.ToPointer());
			} catch (Exception e) {
				throw e;
			}
			return isEmpty;
		}

		/// <summary>
		/// Common null test for Solids.
		/// </summary>
		/// <param name="solid">The solid.</param>
		/// <returns>True if the solid is devoid of data, False otherwise.</returns>
		[return: MarshalAs(UnmanagedType.U1)]
		public static unsafe bool IntegrityTest(IntPtr solid) {
			bool isNull;
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				// The result is passed straight through; true means the solid is devoid of data.
				isNull = SolidCore.IntegrityTest((int*)solid.ToPointer());
			} catch (Exception e) {
				throw e;
			}
			return isNull;
		}

		/// <summary>
		/// Sets the same shell index or surface index to all parts of a solid container.
		/// </summary>
		/// <param name="solid">The solid.</param>
		/// <param name="surfaceNb">The shell or surface index to apply to all parts of the solid.</param>
		public static unsafe void SetSurfaceNb(IntPtr solid, int surfaceNb) {
			try {
				if (solid == System.IntPtr.Zero) throw new ArgumentNullException();
				SolidCore.SetSurfaceNb((int*)solid.ToPointer(), surfaceNb);
			} catch (Exception e) {
				throw e;
			}
		}

		/// <summary>
		/// Defines the core length of internal measure.
		/// </summary>
		/// <param name="factor">The coefficient for internal measure units.</param>
		public static void SetInternalMeasure(double factor) {
			// A factor of zero makes facOut infinite, so later volumes and areas are no longer
			// finite.
			facIn = factor;
			facOut = 1/facIn;
			// The scaling matrix is rebuilt from the new factor so that sweeps match the other
			// scaled lengths.
			scalIn = Matrix4.Scaling(facIn,facIn,facIn);
		}

		/// <summary>
		/// Reset the core length of internal measure to its default value.
		/// </summary>
		public static void ResetInternalMeasure() {
			// Restores the same starting value as the static initializers above; both places must
			// hold the same default.
			facIn = 10;
			facOut = 1/facIn;
			scalIn = Matrix4.Scaling(facIn,facIn,facIn);
		}

	} // Adapter

} // Namespace Brivelin.CyOpenSolid
