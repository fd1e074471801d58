/*
 * Builds the purlin axes for one roof: it derives them from the purlin templates of each roof
 * section and crease, clips them to the section's roof surfaces, splits them into segments,
 * lengthens them at some edge types and trims them where they cross other purlins. Each axis is a
 * RayXYZ whose Tag is an A.PurlinPlacement carrying the purlin kind, template, crease, an
 * A.EdgePair and the crossing rays. CollectPurlinAxes creates and clips the axes, and also fills
 * each crease's tempPurlinAxisList. TrimAtIntersections relies on the EdgePair tags that clipping
 * attaches, and RemoveDuplicateAxes drops axes that coincide with earlier ones.
 */
namespace Brivelin.AECPlus.BatiRoof
{
	using System;
	using System.Collections;
	using System.Data;


	using Brivelin.AECPlus;
	using Brivelin.AECPlus.GeoTools;
	using Brivelin.CyAEC;
	using Brivelin.CyAEC.Elements;
	using Brivelin.CyAEC.Elements.Roof;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Collections;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Collections;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.CyNcStruct.Lib3D;
	using Brivelin.PrilaZo;

	using GarmeZo;
    using Brivelin.AECPlus.Elements.Roof;
    using ResourceHelper = Brivelin.AECPlus.ResourceHelper;

	public partial class RoofStaticalStructure
	{
		/// <summary>
		/// Localized texts are shared by all instances; the first constructor call fills each one
		/// that is still null, and later calls reuse it.
		/// </summary>
		internal static  string resourceString1;
		internal static string resourceString2;
		internal static string resourceString3;
		/// <summary>
		/// The roof whose sections are processed; its level height places the reference-edge frame
		/// in CollectPurlinAxes.
		/// </summary>
		private AECRoofElement roof;
		private BaseObjectCollList changedElements;

		static RoofStaticalStructure()
		{
		}

		public RoofStaticalStructure(AECRoofElement roof)
		{
			this.roof = roof;
			
			if (RoofStaticalStructure.resourceString1 == null) {
			    RoofStaticalStructure.resourceString1 = ResourceHelper.GetString(A.SL.L(194369));
			}

			if (RoofStaticalStructure.resourceString2 == null) {
			    RoofStaticalStructure.resourceString2 = ResourceHelper.GetString(A.SL.L(194396));
			}

			if (RoofStaticalStructure.resourceString3 == null) {
			    RoofStaticalStructure.resourceString3 = ResourceHelper.GetString(A.SL.L(194435));
			}
		}

		/// <summary>
		/// Returns the axis of a straight purlin that runs along the section's reference edge, or
		/// null for a crease of type lsarei_norm. The crease-specific purlin matrix is combined
		/// with sectionMatrix; the axis starts at the origin of the result and runs along its local
		/// x axis for length. Because the direction is mapped as a normal, the translation does not
		/// alter it. kind and index are kept in the placement tag (1 = inferior purlin, 2 = crease
		/// purlin i).
		/// </summary>
		private RayXYZ CreatePurlinAxis(Matrix34 sectionMatrix, double length, int kind, int index, TemplatePurlin purlin, BaseRoofCrease crease)
		{
			A.PurlinPlacement a;
			Matrix34 matrix34;
			Matrix34 purAxisMatrix;
			RayXYZ rayXYZ;
			if (crease.CreaseProperties.Data.Typ != eCreaseTyp.lsarei_norm)
			{
				purAxisMatrix = Crease.GetPurAxisMatrix(purlin, crease.CreaseProperties.Data);
				matrix34 = purAxisMatrix * sectionMatrix;
				a = new A.PurlinPlacement(kind, matrix34, purlin, crease, index);
				rayXYZ = new RayXYZ(false, matrix34.Origin, matrix34.MultNormalNotNormalize(new Vector3(length, 0, 0)), a);
			}
			else
			{
				rayXYZ = null;
			}
			return rayXYZ;
		}

		/// <summary>
		/// Returns the axis of a ridge purlin under one ridge edge, or null when the planes do not
		/// meet or any step throws. Both adjacent surface planes are moved into a frame that starts
		/// at the edge start and runs along the edge. Each is shifted by the purlin's PlumbDis, and
		/// the result is placed back in world space with kind 3.
		/// </summary>
		private RayXYZ CreateRidgePurlinAxis(Matrix34 sectionMatrix, GarmeZoEdge edge, TemplatePurlin purlin, BaseRoofCrease crease)
		{
			Matrix34 matrix34;
			Vector3 vector3;
			Vector3 vector31;
			Crease vSection;
			GarmeZoSurface neighbourSurface;
			Matrix34 matrix341;
			PlanePN planePN;
			PlanePN planePN1;
			RayXYZ rayXYZ;
			RayXYZ rayXYZ1;
			Vector3 vector32;
			Vector3 vector33;
			RayXYZ rayXYZ2;
			Vector3 vector34;
			A.PurlinPlacement nL;
			RayXYZ rayXYZ3;
			GarmeZoEdge prevEdge;
			try
			{
				vSection = crease.CreaseProperties.Data;
				GarmeZoEdgeInfo info = edge.Info;
				GarmeZoSurface parentSurface1 = info.ParentSurface;
				neighbourSurface = info.NeighbourSurface;
				// Frame whose origin is the edge start and whose x axis follows the edge; matrix34
				// maps world points into it, so x becomes the distance along the ridge.
				matrix341 = Matrix34.FromTwoPoints(new Vector3((Vector3)edge), new Vector3((Vector3)edge.P2));
				matrix34 = Matrix34.Invert(matrix341);
				planePN = new PlanePN(((Poly3)parentSurface1).Points[0], ((Poly3)parentSurface1).GetPolygonPlane().Normal, null) * matrix34;
				planePN1 = new PlanePN(((Poly3)neighbourSurface).Points[0], ((Poly3)neighbourSurface).GetPolygonPlane().Normal, null) * matrix34;
				// Both planes are moved by -PlumbDis so the purlin sits that far below each roof
				// surface; their intersection is the lowered ridge line.
				planePN.InParallelDisplace(-purlin.PlumbDis);
				planePN1.InParallelDisplace(-purlin.PlumbDis);
				rayXYZ = RayXYZ.GetInterRay(planePN, planePN1);
				if (rayXYZ != null)
				{
					// Setting x to 0 keeps only the cross-section offset at the edge start, so the
					// point can be added to the world edge start later.
					rayXYZ.Org.x = 0;
					vector3 = null;
					vector31 = null;
					rayXYZ1 = null;
					// Free alignment: a second plane pair, one through the origin and one shifted
					// by the purlin width Size.x, both with the surface normals, gives the corner
					// offset of the purlin section. The offset is flipped so its z is not
					// negative, so the axis offset always points the same way.
					if (purlin.Alignment == ePurlinAlignment.bu_Free)
					{
						vector3 = matrix341.MultNormalNotNormalize(rayXYZ.Org);
						PlanePN planePN2 = new PlanePN(new Vector3(0, 0, 0), planePN.Normal);
						PlanePN planePN3 = new PlanePN(new Vector3(0, purlin.Size.x, 0), planePN1.Normal);
						RayXYZ rayXYZ4 = RayXYZ.GetInterRay(planePN2, planePN3);
						rayXYZ4.Org.x = 0;
						vector31 = new Vector3(rayXYZ4.Org);
						if (vector31.z < -0.0001)
						{
							vector31 *= -1;
						}
						vector31 = matrix341.MultNormalNotNormalize(vector31);
						rayXYZ1 = new RayXYZ(false, new Vector3((Vector3)edge) - vector31 + vector3, new Vector3((Vector3)edge.P2) - (Vector3)edge, null);
					}
					else
					{
						// Other alignments: the plane y = Size.x / 2 is the purlin's centre plane,
						// and its cut with the lowered parent plane gives a line. The axis starts
						// at the foot of the perpendicular from the edge start onto that line.
						PlanePN planePN4 = new PlanePN(0, 0.5 * purlin.Size.x, 0, 0, 1, 0);
						rayXYZ = RayXYZ.GetInterRay(planePN, planePN4);
						if (rayXYZ != null)
						{
							rayXYZ.Trans(matrix341);
							Vector3 plumbPoint = rayXYZ.GetPlumbPoint((Vector3)edge);
							if (!(plumbPoint == (Vector3)null))
							{
								vector31 = (Vector3)edge - plumbPoint;
								// edge - (edge - plumbPoint) equals plumbPoint, so the axis starts
								// at the foot point and keeps the full edge direction and length.
								rayXYZ1 = new RayXYZ(false, new Vector3((Vector3)edge) - vector31, new Vector3((Vector3)edge.P2) - (Vector3)edge, null);
							}
							else
							{
								rayXYZ2 = null;
								return rayXYZ2;
							}
						}
						else
						{
							rayXYZ2 = null;
							return rayXYZ2;
						}
					}
					// Neighbouring edges of type 6 or 7 lengthen the ridge axis by 0.15 at that
					// end; other types leave it unchanged.
					double num = 0.15;
					double single = 0;
					double num1 = 0;
					GarmeZoSurface vSection1 = edge.Info.ParentSurface;
					prevEdge = edge.PrevEdge;
					GarmeZoEdge nextEdge = edge.NextEdge;
					if ((Vector3)prevEdge != (Vector3)null)
					{
						int typeID = prevEdge.Info.TypeID;
						switch (typeID)
						{
							case 0:
							case 1:
							case 2:
							case 3:
							case 4:
							case 5:
							{
								break;
							}
							case 6:
							case 7:
							{
								single = num;
								break;
							}
							case 8:
							case 9:
							{
								break;
							}
						}
					}
					if ((Vector3)nextEdge != (Vector3)null)
					{
						int num2 = nextEdge.Info.TypeID;
						switch (num2)
						{
							case 0:
							case 1:
							case 2:
							case 3:
							case 4:
							case 5:
							{
								break;
							}
							case 6:
							case 7:
							{
								num1 = num;
								break;
							}
							case 8:
							case 9:
							{
								break;
							}
						}
					}
					// Example: with a 4.0 long axis and both neighbours of type 6, the origin
					// moves 0.15 back along the edge and the direction grows by 0.30, so the axis
					// is 4.3 long.
					vector32 = Vector3.Normalize(rayXYZ1.Dir);
					vector33 = vector32 * single;
					vector34 = vector32 * num1;
					rayXYZ1.Org -= vector33;
					rayXYZ1.Dir += vector33;
					rayXYZ1.Dir += vector34;
					Matrix34 matrix342 = null;
					// The placement matrix is built from a shift by the purlin width, the axis
					// frame and the section's z height. A nonzero AngleX adds a rotation about x
					// by AngleX minus a quarter turn; below 1e-5 the rotation is left out.
					if (Util.Abs(purlin.AngleX) <= 0.00001)
					{
						matrix342 = Matrix34.Translation(0, -purlin.Size.x, 0) * Matrix34.FromTwoPoints(rayXYZ1.Org, rayXYZ1.End) * Matrix34.Translation(0, 0, sectionMatrix.Origin.z);
					}
					else
					{
						matrix342 = Matrix34.Translation(0, -purlin.Size.x, 0) * Matrix34.RotationX(purlin.AngleX - 1.5707963267948966) * Matrix34.FromTwoPoints(rayXYZ1.Org, rayXYZ1.End) * Matrix34.Translation(0, 0, sectionMatrix.Origin.z);
					}
					// Kind 3 marks a ridge purlin; clipping in CollectPurlinAxes skips this kind.
					// The template's ParentCrease is set here, and TrimAtIntersections later uses
					// it to compare sections.
					nL = new A.PurlinPlacement(3, matrix342, purlin, crease);
					purlin.ParentCrease = (RoofCrease)vSection;
					nL.Flag = true;
					// The axis origin is replaced by the placement matrix origin, so the returned
					// ray starts where the shifted purlin frame starts.
					rayXYZ1.Org.CopyValuesFrom(matrix342.Origin);
					rayXYZ1.Tag = nL;
					rayXYZ3 = rayXYZ1;
				}
				else
				{
					rayXYZ3 = null;
				}
			}
			catch (Exception exception)
			{
				Logging.Log(this, exception.StackTrace, LoggingType.ExceptionCaught);
				rayXYZ3 = null;
			}
			return rayXYZ3;
		}

		/// <summary>
		/// Fills points with the surface crossings of axis, trying the surfaces of the axis's own
		/// crease first. Only if that fails, and there is more than one crease, does it try the
		/// other creases in list order, and it stops at the first success. Each attempt clears
		/// points, so after a full failure they hold the last attempt's hits. A tag that is not an
		/// A.PurlinPlacement throws, which is caught, and the result is false.
		/// </summary>
		private bool FindSurfaceIntersections(RayXYZ axis, BaseObjectCollList surfaces, BaseObjectCollList creases, ref Vector2List points)
		{
			bool flag;
			bool flag1;
			bool flag2;
			try
			{
				A.PurlinPlacement tag = axis.Tag as A.PurlinPlacement;
				flag = (!this.FindCreaseSurfaceIntersections(axis, surfaces, ref points, tag.Crease) ? false : true);
				if (!flag)
				{
					if (creases.Count > 1)
					{
						IIBaseObjectEnumerator enumerator = creases.GetEnumerator();
						try
						{
							while (enumerator.MoveNext())
							{
								BaseRoofCrease baseRoofCrease = (BaseRoofCrease)enumerator.Current;
								if (tag.Crease.Equals(baseRoofCrease))
								{
									continue;
								}
								flag1 = (!this.FindCreaseSurfaceIntersections(axis, surfaces, ref points, baseRoofCrease) ? false : true);
								if (flag1)
								{
									flag2 = true;
									return flag2;
								}
							}
						}
						finally
						{
							IDisposable disposable = enumerator as IDisposable;
							if (disposable != null)
							{
								disposable.Dispose();
							}
						}
					}
					flag2 = false;
				}
				else
				{
					flag2 = true;
				}
			}
			catch (Exception exception)
			{
				Logging.Log(this, exception.StackTrace, LoggingType.ExceptionCaught);
				flag2 = false;
			}
			return flag2;
		}

		/// <summary>
		/// Intersects the axis, projected onto XY, with every edge of every surface whose parent is
		/// crease. It returns true when at least two hits were found.
		/// </summary>
		private bool FindCreaseSurfaceIntersections(RayXYZ axis, BaseObjectCollList surfaces, ref Vector2List points, BaseRoofCrease crease)
		{
			bool count;
			try
			{
				points.Clear();
				// Only x and y are used, so crossings are found in plan view regardless of height.
				RayXYZ rayXYZ = new RayXYZ(axis.Org.x, axis.Org.y, axis.Dir.x, axis.Dir.y);
				double num = 0.0001;
				Vector3 vector3 = new Vector3(0, 0, 0);
				double single = 0;
				double lambdaPlumb = 0;
				Vector3List vector3List = new Vector3List();
				IIBaseObjectEnumerator enumerator = surfaces.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						BaseRoofSurface current = (BaseRoofSurface)enumerator.Current;
						GarmeZoSurface roofSurface = current.RoofSurface;
						if (roofSurface == null || !((AECElement)current).Parent.Equals(crease))
						{
							continue;
						}
						for (int i = 0; i < ((Poly3)roofSurface).PointCount; i++)
						{
							GarmeZoEdge edge = roofSurface.GetEdge(i);
							int num1 = i + 1;
							if (num1 >= ((Poly3)roofSurface).PointCount)
							{
								num1 = 0;
							}
							GarmeZoEdge vector31 = roofSurface.GetEdge(num1);
							RayXYZ rayXYZ1 = new RayXYZ(((Vector3)edge).x, ((Vector3)edge).y, ((Vector3)vector31).x - ((Vector3)edge).x, ((Vector3)vector31).y - ((Vector3)edge).y);
							vector3 = RayXYZ.InterSectionTwoRays(rayXYZ1, rayXYZ, ref single);
							// A hit is kept only if it lies on the edge segment, with 1e-4 of
							// slack at each end; for example, on an edge of length 2, parameters
							// from -0.0001 to 2.0001 pass.
							if (!(vector3 != (Vector3)null) || !((double)single > (double)(-num)) || !((double)single < (double)rayXYZ1.Dir.Length + num))
							{
								continue;
							}
							// The z slot is reused to carry the hit's position along the axis, and
							// the Tag records the edge that was crossed.
							lambdaPlumb = RayXYZ.GetLambdaPlumb(rayXYZ, vector3);
							vector3.z = lambdaPlumb;
							vector3.Tag = edge;
							int num2 = vector3List.Add(vector3);
						}
					}
				}
				finally
				{
					IDisposable disposable = enumerator as IDisposable;
					if (disposable != null)
					{
						disposable.Dispose();
					}
				}
				// After AxisClipping.SortZ, the hits are copied into points as 2D points that keep
				// their edge tags.
				AxisClipping.SortZ(ref vector3List);
				System.Collections.Generic.IEnumerator<Vector3> enumerator1 = vector3List.GetEnumerator();
				try
				{
					while (enumerator1.MoveNext())
					{
						Vector3 current1 = enumerator1.Current;
						int num3 = points.Add(new Vector2(current1.x, current1.y, current1.Tag));
					}
				}
				finally
				{
					IDisposable disposable1 = enumerator1 as IDisposable;
					if (disposable1 != null)
					{
						disposable1.Dispose();
					}
				}
				count = points.Count > 1;
			}
			catch (Exception exception)
			{
				Logging.Log(this, exception.StackTrace, LoggingType.ExceptionCaught);
				count = false;
			}
			return count;
		}

		/// <summary>
		/// Maps each point through the 2D part of transform using row-vector terms (x' = x*m00 +
		/// y*m10 + m30), then sorts the points by x. It returns first = 0 and last = Count - 1, so
		/// an empty list gives last = -1.
		/// </summary>
		private void TransformAndSortPoints(Matrix34 transform, ref Vector2List points, out int first, out int last)
		{
			first = -1;
			last = -1;
			IVector2Enumerator enumerator = points.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					Vector2 current = enumerator.Current;
					Vector2 vector2 = new Vector2(current);
					current.x = vector2.x * transform[0, 0] + vector2.y * transform[1, 0] + transform[3, 0];
					current.y = vector2.x * transform[0, 1] + vector2.y * transform[1, 1] + transform[3, 1];
				}
			}
			finally
			{
				IDisposable disposable = enumerator as IDisposable;
				if (disposable != null)
				{
					disposable.Dispose();
				}
			}
			int num = points.Count;
			int num1 = 0;
			int num2 = 0;
			int num3 = 0;
			object tag = null;
			Vector2 vector21 = new Vector2();
			// Shell sort with gaps n/2, n/4 … 1 (for 5 points: 2, then 1). Coordinates and Tag are
			// swapped together, so each point keeps its edge.
			for (num1 = num / 2; num1 > 0; num1 /= 2)
			{
				for (num3 = num1; num3 < num; num3++)
				{
					for (num2 = num3 - num1; num2 >= 0 && points[num2].x > points[num2 + num1].x; num2 -= num1)
					{
						tag = points[num2].Tag;
						vector21.CopyValuesFrom(points[num2]);
						points[num2].CopyValuesFrom(points[num2 + num1]);
						points[num2].Tag = points[num2 + num1].Tag;
						points[num2 + num1].CopyValuesFrom(vector21);
						points[num2 + num1].Tag = tag;
					}
				}
			}
			first = 0;
			last = num - 1;
		}

		/// <summary>
		/// Lengthens axis by 0.1 at its start or end when the crossed edge has type 6, 7, 8 or 9.
		/// Other types and a null edge leave it unchanged.
		/// </summary>
		private void ExtendAtEdge(bool atStart, GarmeZoEdge edge, RayXYZ axis)
		{
			if ((Vector3)edge == (Vector3)null)
			{
				return;
			}
			double single = 0;
			int typeID = edge.Info.TypeID;
			switch (typeID)
			{
				case 0:
				case 1:
				case 2:
				case 3:
				case 4:
				case 5:
				{
					break;
				}
				case 6:
				case 7:
				{
					single = 0.1;
					break;
				}
				case 8:
				case 9:
				{
					single = 0.1;
					break;
				}
				default:
				{
					break;
				}
			}
			// At the start the origin moves back and the direction grows, so the far end stays
			// fixed. At the end only the direction grows. For example, a 3.0 axis extended at both
			// ends becomes 3.2.
			if ((double)single > 0.0001)
			{
				Vector3 vector3 = Vector3.Normalize(axis.Dir) * (double)single;
				if (atStart)
				{
					axis.Org -= vector3;
					axis.Dir += vector3;
					return;
				}
				axis.Dir += vector3;
			}
		}

		/// <summary>
		/// Returns the section owning the surface's crease, or null when the crease data is not a
		/// RoofCrease or any step throws.
		/// </summary>
		private RoofSection GetParentSection(GarmeZoSurface surface)
		{
			RoofSection parentSection;
			try
			{
				parentSection = (surface.Crease.CreaseDataReference as RoofCrease).ParentSection;
			}
			catch
			{
				parentSection = null;
			}
			return parentSection;
		}

		/// <summary>
		/// Shortens each axis where another axis whose height band overlaps it crosses near one of
		/// its ends. It records the crossing ray as FirstRay or SecondRay. Returns false if
		/// anything throws, otherwise true.
		/// </summary>
		private bool TrimAtIntersections(RayXYZArray axes)
		{
			bool flag;
			try
			{
				double single = 0.25;
				double single1 = 0.001;
				double lambdaPlumb = 0;
				Vector3 vector3 = null;
				IEnumerator enumerator = axes.Rays.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						RayXYZ current = (RayXYZ)enumerator.Current;
						A.PurlinPlacement tag = current.Tag as A.PurlinPlacement;
						// Only FirstRay is reset before the search.
						tag.FirstRay = tag.FirstRay = null;
						Vector2 size = tag.Purlin.Size;
						double length = current.Dir.Length;
						IEnumerator enumerator1 = axes.Rays.GetEnumerator();
						try
						{
							while (enumerator1.MoveNext())
							{
								RayXYZ rayXYZ = (RayXYZ)enumerator1.Current;
								if (current.Equals(rayXYZ))
								{
									continue;
								}
								A.PurlinPlacement tag1 = rayXYZ.Tag as A.PurlinPlacement;
								Vector2 vector2 = tag1.Purlin.Size;
								// Org.z is treated as the purlin top and Size.y as its height: a
								// pair is skipped unless the two bands [z - Size.y, z] overlap
								// within 0.001.
								if (rayXYZ.Org.z - vector2.y > current.Org.z - single1)
								{
									continue;
								}
								if (rayXYZ.Org.z + single1 < current.Org.z - size.y)
								{
									continue;
								}
								vector3 = RayXYZ.InterSectionTwoRays(current, rayXYZ, ref lambdaPlumb);
								if (vector3 == (Vector3)null)
								{
									continue;
								}
								// The crossing must lie within 0.25 beyond either end of both
								// axes; a crossing within 0.01 of the current axis's end is
								// ignored.
								if ((double)lambdaPlumb < (double)(-single) || (double)lambdaPlumb > (double)length + (double)single)
								{
									continue;
								}
								double length1 = rayXYZ.Dir.Length;
								double lambdaPlumb1 = RayXYZ.GetLambdaPlumb(rayXYZ, vector3);
								if ((double)lambdaPlumb1 < (double)(-single) || (double)lambdaPlumb1 > length1 + (double)single)
								{
									continue;
								}
								if (Math.Abs(lambdaPlumb - length) < 0.01)
								{
									continue;
								}
								double single2 = lambdaPlumb;
								double single3 = length - lambdaPlumb;
								Vector3 vector31 = null;
								GarmeZoEdge arg3i = null;
								// Only axes clipped in CollectPurlinAxes carry an A.EdgePair, so
								// other axes are never trimmed here.
								A.EdgePair hd = tag.Tag as A.EdgePair;
								if (hd != null)
								{
									// The longer part is kept. For example, with a 5.0 axis and a
									// crossing at 4.9, the end part of 0.1 is cut and the axis
									// ends at the crossing. With a crossing at 0.1, the start is
									// cut instead.
									if (single3 <= single2)
									{
										vector31 = vector3 - current.Org;
										arg3i = hd.EndEdge;
									}
									else
									{
										vector31 = current.End - vector3;
										arg3i = hd.StartEdge;
									}
									double num = vector31.Length;
									// single5 is the length that would be cut off; by default a
									// cut of up to 0.25 is allowed.
									if (num >= 0.001)
									{
										double single4 = single;
										double single5 = length - num;
										if ((Vector3)arg3i != (Vector3)null)
										{
											int typeID = arg3i.Info.TypeID;
											switch (typeID)
											{
												case 0:
												case 1:
												case 2:
												case 3:
												case 4:
												case 5:
												case 7:
												{
													break;
												}
												// At edges of type 6, 8 or 9 no cut is allowed,
												// unless the crossing purlin's section equals the
												// section of the surface beyond that edge; in that
												// case any cut length is allowed.
												case 6:
												case 8:
												case 9:
												{
													single4 = 0;
													try
													{
														RoofSection parentSection = tag1.Purlin.ParentCrease.ParentSection;
														RoofSection roofSection = this.GetParentSection(arg3i.Info.NeighbourSurface);
														if (parentSection.Equals(roofSection))
														{
															single4 = 1E+99;
														}
													}
													catch (Exception exception)
													{
														Logging.Log(this, exception.StackTrace, LoggingType.ExceptionCaught);
													}
													break;
												}
											}
										}
										if (Math.Abs(single5) <= (double)single4)
										{
											if (single3 > single2)
											{
												current.Org = new Vector3(vector3);
												current.Dir = new Vector3(vector31);
												tag.FirstRay = rayXYZ;
											}
											else
											{
												current.Dir = vector3 - current.Org;
												tag.SecondRay = rayXYZ;
											}
										}
									}
								}
							}
						}
						finally
						{
							IDisposable disposable = enumerator1 as IDisposable;
							if (disposable != null)
							{
								disposable.Dispose();
							}
						}
					}
				}
				finally
				{
					IDisposable disposable1 = enumerator as IDisposable;
					if (disposable1 != null)
					{
						disposable1.Dispose();
					}
				}
				flag = true;
			}
			catch (Exception exception)
			{
				Logging.Log(this, exception.StackTrace, LoggingType.ExceptionCaught);
				flag = false;
			}
			return flag;
		}

		/// <summary>
		/// Builds the axes of one roof section, puts the clipped non-ridge axes into axes and fills
		/// each crease's tempPurlinAxisList. Returns false only for a reference edge shorter than
		/// 1e-8.
		/// </summary>
		private bool CollectPurlinAxes(BaseRoofSection roofSection, ref RayXYZArray axes)
		{
			Line3 referenceEdge;
			int i;
			int num;
			referenceEdge = roofSection.SectionProperties.Data.ReferenceEdge;
			if (referenceEdge.Length < 1E-08)
			{
				return false;
			}
			Section section = roofSection.SectionProperties.Data;
			BaseObjectCollList baseObjectCollList1 = roofSection.FindChildren(typeof(BaseRoofSurface), true, typeof(BaseDormerShape));
			double x = referenceEdge.p2.x - referenceEdge.p1.x;
			// Frame aligned with the reference edge: it is rotated so the edge runs along x and is
			// placed at p1 at the roof's level height. matrix344 is its inverse and is used to
			// sort hits along the edge.
			Matrix34 matrix343 = Matrix34.RotationZ(-Util.Atan2(referenceEdge.p2.y - referenceEdge.p1.y, x)) * Matrix34.Translation(referenceEdge.p1.x, referenceEdge.p1.y, this.roof.GetLevelZ());
			Matrix34 matrix344 = Matrix34.Invert(matrix343);
			RayXYZArray rayXYZArray = new RayXYZArray();
			BaseObjectCollList baseObjectCollList2 = roofSection.FindChildren(typeof(BaseRoofCrease), true, typeof(BaseDormerShape));
			for (int j = 0; j < baseObjectCollList2.Count; j++)
			{
				BaseRoofCrease item1 = baseObjectCollList2[j] as BaseRoofCrease;
				item1.tempPurlinAxisList = new RayXYZArray();
				Crease vSection2 = item1.CreaseProperties.Data;
				// Verge creases, and creases without their own roof surfaces, get an empty axis
				// list and add nothing.
				if (!vSection2.IsVerge)
				{
					BaseObjectCollList baseObjectCollList3 = item1.FindChildren(typeof(BaseRoofSurface), false);
					if (baseObjectCollList3.Count >= 1)
					{
						// The inferior purlin comes only from the first crease in the list, and
						// the ridge purlin only from the last; every listed purlin template of
						// each crease is used. Templates that are not flagged ToCreate, or whose
						// sizes are 1e-4 or less, are skipped.
						if (j == 0)
						{
							TemplatePurlin inferiorPurlin = section.InferiorPurlin;
							if (inferiorPurlin != null && inferiorPurlin.ToCreate && (double)inferiorPurlin.Size.x > 0.0001 && (double)inferiorPurlin.Size.y > 0.0001)
							{
								RayXYZ rayXYZ = this.CreatePurlinAxis(matrix343, referenceEdge.Length, 1, 0, inferiorPurlin, item1);
								if (rayXYZ != null)
								{
									item1.tempPurlinAxisList.Add(rayXYZ);
								}
							}
						}
						if (vSection2.Purlins != null)
						{
							for (i = 0; i < vSection2.Purlins.Count; i++)
							{
								TemplatePurlin purlinTemplate = vSection2.Purlins[i];
								if (purlinTemplate.ToCreate && (double)purlinTemplate.Size.x > 0.0001 && (double)purlinTemplate.Size.y > 0.0001)
								{
									RayXYZ rayXYZ1 = this.CreatePurlinAxis(matrix343, referenceEdge.Length, 2, i, purlinTemplate, item1);
									if (rayXYZ1 != null)
									{
										item1.tempPurlinAxisList.Add(rayXYZ1);
									}
								}
							}
						}
						if (j == baseObjectCollList2.Count - 1 && section.RidgePurlin != null && section.RidgePurlin.ToCreate && (double)section.RidgePurlin.Size.x > 0.0001 && (double)section.RidgePurlin.Size.y > 0.0001 && vSection2.CreaseReference is GarmeZoCrease)
						{
							// The constructed TemplatePurlinRidge is not stored here; only
							// section.RidgePurlin is passed on to build ridge axes.
							new TemplatePurlinRidge((RoofCrease)vSection2, ResourceHelper.GetString(A.SL.L(222138)), section.RidgePurlin.PlumbDis, this.roof.MatRidgePurlin);
							IIBaseObjectEnumerator enumerator = baseObjectCollList3.GetEnumerator();
							try
							{
								while (enumerator.MoveNext())
								{
									GarmeZoSurface roofSurface = ((BaseRoofSurface)enumerator.Current).RoofSurface;
									if (roofSurface == null)
									{
										continue;
									}
									for (num = 0; num < ((Poly3)roofSurface).EdgeCount; num++)
									{
										GarmeZoEdgeInfo edgeInfo = roofSurface.GetEdgeInfo(num);
										// Only active edges of type 2 get a ridge purlin axis, one
										// per qualifying edge on each surface.
										if (edgeInfo == null || !edgeInfo.IsActive || edgeInfo.TypeID != 2)
										{
											continue;
										}
										RayXYZ rayXYZ2 = this.CreateRidgePurlinAxis(matrix343, roofSurface.GetEdge(num), section.RidgePurlin, item1);
										if (rayXYZ2 != null)
										{
											item1.tempPurlinAxisList.Add(rayXYZ2);
										}
									}
								}
							}
							finally
							{
								IDisposable disposable = enumerator as IDisposable;
								if (disposable != null)
								{
									disposable.Dispose();
								}
							}
						}
						rayXYZArray.AddRange(item1.tempPurlinAxisList);
					}
				}
			}
			// Without any surfaces in the section nothing is clipped and axes receives nothing,
			// although true is still returned.
			if (baseObjectCollList1.Count > 0)
			{
				RayXYZArray rayXYZArray1 = new RayXYZArray();
				IEnumerator enumerator1 = rayXYZArray.Rays.GetEnumerator();
				try
				{
					while (enumerator1.MoveNext())
					{
						RayXYZ current = (RayXYZ)enumerator1.Current;
						A.PurlinPlacement tag = current.Tag as A.PurlinPlacement;
						// Ridge axes (kind 3) are not clipped, so they stay only in their crease's
						// tempPurlinAxisList and never reach axes.
						if (tag.Kind == 3)
						{
							continue;
						}
						// The axis is lengthened by 10 at each end so it reaches past the surface
						// outlines before the crossings are searched.
						Vector3 vector3 = Vector3.Normalize(current.Dir) * 10;
						RayXYZ rayXYZ3 = new RayXYZ(false, current.Org - vector3, current.Dir + vector3 * 2, current.Tag);
						Vector2List vector2List = new Vector2List();
						if (!this.FindSurfaceIntersections(rayXYZ3, baseObjectCollList1, baseObjectCollList2, ref vector2List) || vector2List.Count <= 1)
						{
							continue;
						}
						tag.Flag = true;
						int num1 = 0;
						int num2 = 0;
						// The hits are sorted along the reference edge and used in pairs as entry
						// and exit points. For example, hits at x = 1, 3, 6, 8 give the segments
						// 1–3 and 6–8.
						this.TransformAndSortPoints(matrix344, ref vector2List, out num1, out num2);
						if (num1 < 0 || num2 < 0 || vector2List.Count <= 1)
						{
							continue;
						}
						// The first pair reuses the original axis and its placement. It is added
						// only when both of its points carry an edge.
						GarmeZoEdge tag1 = vector2List[num1].Tag as GarmeZoEdge;
						GarmeZoEdge vector21 = vector2List[num1 + 1].Tag as GarmeZoEdge;
						if ((Vector3)tag1 != (Vector3)null && (Vector3)vector21 != (Vector3)null)
						{
							Vector3 vector31 = matrix343.MultPoint(new Vector3(vector2List[num1].x, vector2List[num1].y, rayXYZ3.Org.z));
							Vector3 vector32 = matrix343.MultPoint(new Vector3(vector2List[num1 + 1].x, vector2List[num1 + 1].y, rayXYZ3.Org.z));
							current.Org = vector31;
							current.Dir = vector32 - vector31;
							tag.Tag = new A.EdgePair(tag1, vector21);
							this.ExtendAtEdge(true, tag1, current);
							this.ExtendAtEdge(false, vector21, current);
							rayXYZArray1.Add(current);
						}
						// Each later pair becomes a new axis with a copied placement. With an odd
						// hit count the last point has no partner and is ignored.
						int num3 = 2;
						while (num3 < vector2List.Count - 1)
						{
							Vector3 vector33 = matrix343.MultPoint(new Vector3(vector2List[num3].x, vector2List[num3].y, rayXYZ3.Org.z));
							Vector3 vector34 = matrix343.MultPoint(new Vector3(vector2List[num3 + 1].x, vector2List[num3 + 1].y, rayXYZ3.Org.z));
							tag1 = vector2List[num3].Tag as GarmeZoEdge;
							vector21 = vector2List[num3 + 1].Tag as GarmeZoEdge;
							A.PurlinPlacement nL = new A.PurlinPlacement(tag)
							{
								Tag = new A.EdgePair(tag1, vector21)
							};
							RayXYZ rayXYZ4 = new RayXYZ(true, vector33, vector34, nL);
							this.ExtendAtEdge(true, tag1, rayXYZ4);
							this.ExtendAtEdge(false, vector21, rayXYZ4);
							rayXYZArray1.Add(rayXYZ4);
							if (tag.Crease != null)
							{
								tag.Crease.tempPurlinAxisList.Add(rayXYZ4);
							}
							num3 += 2;
						}
					}
				}
				finally
				{
					IDisposable disposable1 = enumerator1 as IDisposable;
					if (disposable1 != null)
					{
						disposable1.Dispose();
					}
				}
				axes.AddRange(rayXYZArray1);
			}
			return true;
		}

		/// <summary>
		/// Removes every axis that lies on an earlier axis within 0.001, so of a coinciding pair
		/// the one later in the list is removed.
		/// </summary>
		private void RemoveDuplicateAxes(RayXYZArray axes)
		{
			double single = 0;
			RayXYZArray rayXYZArray = new RayXYZArray();
			for (int i = 0; i < axes.Rays.Count; i++)
			{
				RayXYZ item = axes.Item(i);
				for (int j = i + 1; j < axes.Rays.Count; j++)
				{
					// The removal list is collected first and applied after both loops, so indices
					// stay valid while comparing.
					if (RayXYZ.LineAboutLine(item, axes.Item(j), 0.001, ref single))
					{
						rayXYZArray.Add(axes.Item(j));
					}
				}
			}
			if (rayXYZArray.Count > 0)
			{
				IEnumerator enumerator = rayXYZArray.Rays.GetEnumerator();
				try
				{
					while (enumerator.MoveNext())
					{
						RayXYZ current = (RayXYZ)enumerator.Current;
						axes.Rays.Remove(current);
					}
				}
				finally
				{
					IDisposable disposable = enumerator as IDisposable;
					if (disposable != null)
					{
						disposable.Dispose();
					}
				}
			}
		}
	}
}
