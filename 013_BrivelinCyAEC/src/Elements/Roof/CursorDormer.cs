/*
 * Shows a 3D cursor for dormer tools, built from the tool's current cursor faces. UpdateCursor
 * resets the visual object, draws each face as outline lines, and builds a two-sided mesh node for
 * it. The mesh takes its UV coordinates from a per-face rotation made by CreateFaceMatrix. Draw
 * paints the lines, and Draw3D and Clear3D add the visual object to a 3D view and take it back
 * out.
 */
using System;
using Brivelin.CyCore;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyMath;
using Brivelin.CySolid;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using System.Drawing;
using GarmeZo;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCatalog;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyAEC.Elements.Roof
{
	public class CursorDormer : Brivelin.CyCore.Cursors.Cursor
	{
		/// <summary>
		/// Created once per cursor and set on every node UpdateCursor builds, so all rebuilds share
		/// one GUID.
		/// </summary>
		Guid cursorGuid;

		public CursorDormer(Tool Tool)
			: base(Tool)
		{
			cursorGuid = Guid.NewGuid();
		}

		public void UpdateCursor()
		{
			// Lines and the visual object are cleared first, so a tool that is not a
			// DormerToolBase, or has no faces, leaves no lines and no visual object.
			Lines3D.Clear();

			visuObject = null;
			DormerToolBase baseTool = Tool as DormerToolBase;
			if (null != baseTool)
			{
				if (baseTool.mCursorFaces != null)
				{
					foreach (Poly3 face in baseTool.mCursorFaces)
					{
						Lines3DAddPoly(face.Clone() as Poly3);

						// 面を閉じる線も登録
						Lines3DAddLine(new Line3(face.Points[face.Points.Count - 1], face.Points[0]));
					}

					IGeometryNode cursor3D = SceneManager.CreateGeometryNode();
					cursor3D.GUID = cursorGuid;

					foreach (Poly3 face in baseTool.mCursorFaces)
					{
						// A face with no matrix still appears as lines but gets no mesh.
						Matrix34 pm = CreateFaceMatrix(face);
						if (pm != null)
						{
							// 両面ポリゴンを登録
							foreach (Vector3 point in face.Points)
							{
								Vector2 tpoint = pm.MultPointUV(point);
								cursor3D.AddVertex(point.x, point.y, point.z, tpoint.x, tpoint.y);
							}
							cursor3D.AddFace();
							// The points are added again in reverse order, so the second face has
							// the opposite winding.
							for (int i = face.Points.Count - 1; i >= 0; i--)
							{
								Vector3 point = face.Points[i];
								Vector2 tpoint = pm.MultPointUV(point);
								cursor3D.AddVertex(point.x, point.y, point.z, tpoint.x, tpoint.y);
							}
							cursor3D.AddFace();
						}
					}

					Cursor3D = cursor3D;
				}
			}
		}


		/// <summary>
		/// When line items exist, the base draw receives a zero vector in place of the cursor
		/// point.
		/// </summary>
		public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
		{
			if (Lines3D.Count > 0)
			{
				base.Draw(graphics, viewMap, new Vector3());
			}
			else
			{
				base.Draw(graphics, viewMap, point);
			}
		}

		/// <summary>
		/// Takes the normal from the first run of three consecutive points whose cross product is
		/// not negligible, then builds a rotation from it. Returns null if no run qualifies or if
		/// any step throws.
		/// </summary>
		Matrix34 CreateFaceMatrix(Poly3 face)
		{
			try
			{
				Vector3 normal;
				int index, count = face.Points.Count - 2;

				normal = null;
				for (index = 0; index < count && normal == null; index++)
				{
					int thirdIndex = index + 2;
					if (thirdIndex >= face.Points.Count)
					{
						thirdIndex = 0;
					}
					Vector3 first = face.Points[index], second = face.Points[index + 1];
					Vector3 third = face.Points[thirdIndex];

					Vector3 p1 = new Vector3(second.x - first.x, second.y - first.y, second.z - first.z);
					Vector3 p2 = new Vector3(third.x - second.x, third.y - second.y, third.z - second.z);
					normal = Vector3.Normalize(Vector3.CrossProduct(p1, p2));
					if (normal.Length < 1e-08)
					{
						normal = null;
					}
				}
				if (normal == null)
				{
					return null;
				}

				Vector3 direction = new Vector3(normal);
				Matrix34 matrix = new Matrix34();
				double lengthXY = Math.Sqrt(direction.x * direction.x + direction.y * direction.y);
				// Example: a normal of (1,0,0) gives lengthXY 1, length 1, sinX -1, cosX 0 and
				// sinZ -1, so RotationZ(0,-1) and then RotationX(0,-1) are multiplied in.
				if (lengthXY > 1e-08)
				{
					double length = Math.Sqrt(lengthXY * lengthXY + direction.z * direction.z);
					double sinX = -lengthXY / length, cosX = direction.z / length;
					double sinZ = -direction.x / lengthXY;
					Matrix34 dm;
					dm = Matrix34.RotationZ(direction.y / lengthXY, sinZ);
					matrix *= dm;
					dm = Matrix34.RotationX(cosX, sinX);
					matrix *= dm;
				}
				else
				{
					// For a vertical normal, n counts the sign tests; a count above one adds a
					// RotationX(-1,0) flip.
					Vector3 dd = new Vector3(0, 0, 1);
					double t = Vector3.GetLambdaPlumb(new Vector3(), dd, normal);
					int n = 1;
					if (t<0) { ++n; }
					if (direction.z < 0) { ++n; }
					if (n > 1)
					{
						Matrix34 m = Matrix34.RotationX(-1, 0);
						matrix *= m;
					}
				}
				return matrix;
			}
			catch
			{
				return null;
			}
		}

		public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
		{
			if (visuObject == null)
			{
				return;
			}

			// Only a ViewMap3D receives the object; other view types add nothing.
			DormerToolBase.transferPointToDormerTool(Tool, ref point);

			ViewMap3D viewMap3D = viewMap as ViewMap3D;
			if (null != viewMap3D)
			{
				viewMap3D.AddVisuObject(visuObject);
			}
		}

		public override void Clear3D(IViewMapGeo viewMap)
		{
			if (visuObject == null)
			{
				return;
			}

			ViewMap3D viewMap3D = viewMap as ViewMap3D;
			if (null != viewMap3D)
			{
				viewMap3D.RemoveVisuObject(visuObject, false);
				// The field is cleared only when removal happened, so with a view that is not 3D
				// the object stays for a later Clear3D.
				visuObject = null;
			}
		}
	}
}
