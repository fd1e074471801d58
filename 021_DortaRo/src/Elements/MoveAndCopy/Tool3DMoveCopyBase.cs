/*
 * Shared state and geometry for the 3D move and copy tools. A selection tool pushed by
 * InitToolStack hands its chosen objects back through OnDataReceived, which stores them and sets
 * the step to 2. Subclasses then fill handlePointMatrix, destinationMatrix and relMovements.
 * GetTransformMatrix combines these into one transform, which TransformObjects applies to the
 * originals and CopyAndInsertTheSelectedObjects applies to clones. The static plane helpers build
 * a placement matrix on a plane from an element's own axes or from the face under the cursor.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;

using Brivelin.AECPlus;
using Brivelin.AECPlus.GeoTools;
using Brivelin.CyAEC;
using Brivelin.CyAEC.Elements;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;
using Brivelin.CyGUI.Controls;
using DortaRo.Common.Tools;
using DortaRo.Elements.BarElements;
using DortaRo;
using A;

namespace DortaRo.Elements.MoveAndCopy
{
	public class Tool3DMoveCopyBase : CadTool3dUniversal
	{
		public string mainStatusText = VN.L(5350);
		protected bool cursorShowSolids;
		/// <summary>
		/// Workflow step: 0 after construction or reset, 2 once a selection has arrived; subclasses
		/// advance it further.
		/// </summary>
		protected int stepCount;
		/// <summary>
		/// The objects being moved or copied; they are deselected and cleared on reset, and
		/// deselected on finish and deactivation.
		/// </summary>
		protected BaseObjectCollList mObjects = new BaseObjectCollList();
		protected double angle;
		/// <summary>
		/// Number of copies made by CopyAndInsertTheSelectedObjects, each one further along the
		/// transform; reset to 1.
		/// </summary>
		protected int cntToCopy = 1;
		protected Vector3 relMovements = new Vector3();
		protected Matrix34 deltaTrans = new Matrix34();
		/// <summary>
		/// Handle point and destination frames: the transform maps the handle frame onto the
		/// destination frame, with relMovements added.
		/// </summary>
		protected Matrix34 handlePointMatrix = new Matrix34();
		protected Matrix34 destinationMatrix = new Matrix34();

        public Tool3DMoveCopyBase(Brivelin.CyCore.Document doc, BFoil foil, string undoText, global::Brivelin.CyCore.Cursors.Cursor cursor, ExclusiveMode exclusiveMode)
            : base(doc, foil, undoText, cursor, exclusiveMode, global::Brivelin.CyCore.Tools.ToolPolygon.PolyType.Open)
		{
            this.stepCount = 0;
			CreateCursor();
		}

		public override Tool.Result Finish(bool aborted)
		{
			// Deselect before the base finish so no selection highlight remains once the tool
			// ends, whether aborted or not.
			CadTool3dUniversal.DeSelectObjects(true, document, mObjects);
			return base.Finish(aborted);
		}

		public override void OnDeactivate()
		{
			CadTool3dUniversal.DeSelectObjects(true, document, mObjects);
			base.OnDeactivate();
		}

		/// <summary>
		/// Receives the result of the selection tool pushed by InitToolStack and replaces the
		/// current selection with its objects. Errors are logged and not rethrown, so a failure
		/// leaves the tool running with whatever state was reached.
		/// </summary>
		public override void OnDataReceived(Tool.Result result)
		{
			try
			{
				base.OnDataReceived(result);
				CadTool3dUniversal.DeSelectObjects(true, document, mObjects);
				mObjects.Clear();
				stepCount = 2;
				// Clearing all flags first means only the crosswire flag is set afterwards.
				UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.none;
				UniversalCursor3D.CursorFlags = Cursor3dUniversalFlags.crosswire;
				CadToolSelectElements cadToolSelectElements = resultingObject as CadToolSelectElements;
				// If the result is not a selection tool, the selection stays empty but the step is
				// still 2.
				if (cadToolSelectElements != null)
				{
					mObjects.AddRange(cadToolSelectElements.selectedObj);
				}
			}
			catch (Exception ex)
			{
				global::Brivelin.PrilaZo.Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
        }

        public override void ShowCursorInAllViews()
        {
            // Refresh deltaTrans from the current handle, destination and offset before drawing,
            // so the preview shows the latest values.
            deltaTrans = GetTransformMatrix();
            base.ShowCursorInAllViews();
        }
        /// <summary>
        /// Builds a placement matrix on the plane from the frame m. Whichever of m's local X or Y
        /// axes stands farther off the plane normal, measured as the y/z length in the frame from
        /// FromTwoPointsInvers, becomes the reference direction, with X winning ties within 1e-5.
        /// Its rotation angles plus a translation to the plane point give the matrix, and fixed
        /// quarter turns about X and Y (cos 0, sin -1) are applied in front.
        /// </summary>
        private static Matrix34 placeTransformMat(Matrix34 m, PlanePN plane) {
            Vector3 point = m.Origin.Clone() as Vector3;
            Vector3 point2 = point + plane.Normal;
            Vector3 vector = null;
            Vector3 point3 = point2 + m.MultNormalNotNormalize(new Vector3(0, 1, 0));
            Vector3 point4 = point2 + m.MultNormalNotNormalize(new Vector3(1, 0, 0));
            Matrix34 inver = Matrix34.FromTwoPointsInvers(point, point2);
            Vector3 b = inver.MultPoint(point4);
            Vector3 b2 = inver.MultPoint(point3);
            double num = Math.Sqrt(b.y * b.y + b.z * b.z);
            double num2 = Math.Sqrt(b2.y * b2.y + b2.z * b2.z);
            // Choosing the axis with the larger offset keeps the reference direction away from
            // being parallel to the normal, which would leave the rotation undefined.
            if (num > num2 - 1E-05) {
                vector = point4;
            }
            else {
                vector = point3;
            }
            Vector3 rad = Brivelin.AECPlus.GeoTools.GeoMath.CalcRotations(point, point2, vector, false);
            Matrix34 normal = Matrix34.RotationX(Math.Cos(rad.x), Math.Sin(rad.x)) * Matrix34.RotationY(Math.Cos(rad.y), Math.Sin(rad.y)) * Matrix34.RotationZ(Math.Cos(rad.z), Math.Sin(rad.z)) * Matrix34.Translation(plane.Point.x, plane.Point.y, plane.Point.z);
            normal = Matrix34.RotationY(0, -1) * Matrix34.RotationX(0, -1) * normal;
            return normal;
        }

        private static Matrix34 placeTransformMat(INcElement ncElement, PlanePN plane) {
            return placeTransformMat(new NcPage(ncElement.Bough, default(eRefPageTyp), true).matrix, plane);
        }

        /// <summary>
        /// Chooses the source frame by element type, testing INcElement first so NC elements use
        /// their NC page matrix even if they are also another type. Walls use a frame along their
        /// center line, while ceilings and unknown types use a default matrix. Any exception is
        /// logged and null is returned.
        /// </summary>
        public static Matrix34 GetPlaneMatrix(BaseObject ele, PlanePN refplane) {
			try
			{
				Matrix34 result = null;
				if (ele is INcElement)
				{
                    result = placeTransformMat(ele as INcElement, refplane);
				}
				else if (ele is BaseWall)
				{
					BaseWall baseWall = ele as BaseWall;
                    result = placeTransformMat(Matrix34.FromTwoPoints(baseWall.CenterLine.p1, baseWall.CenterLine.p2), refplane);
				}
				else if (ele is BaseCeiling)
				{
                    result = placeTransformMat(new Matrix34(), refplane);
				}
				else if (ele is AECElement)
				{
                    result = placeTransformMat(ele.Transformation.Matrix.GetMatrix34(), refplane);
				}
				else
				{
					result = placeTransformMat(new Matrix34(), refplane);
				}
				return result;
			}
			catch (Exception ex)
			{
				Logging.Log(null, ex.StackTrace, LoggingType.Error);
				return null;
			}
		}

		/// <summary>
		/// Returns a plane matrix for the triangle under the first snap, with the plane passing
		/// through point and using the triangle's normal. It returns null when there is no snap, no
		/// 3D snap object, a negative triangle ID, or a degenerate triangle whose cross product
		/// length is below 1e-8. If the snapped root maps to a document object, that object's axes
		/// orient the matrix; if not, a matrix built from the plane alone is returned.
		/// </summary>
		public static Matrix34 GetPlaneMatrixUnderCursor(CadTool3dUniversal theTool, Vector3 point)
		{
			SnapInfo snapInfo = theTool.SnapInfo;
			if (snapInfo != null)
			{
				if (snapInfo.Count > 0)
				{
					SnapData snapData = snapInfo[0];
					if (snapData.SnapObject3D == null || snapData.SnapObject3DTriangleID < 0)
					{
						return null;
					}
					IDisplayList displayList = snapData.SnapObject3D.DisplayList;
					int num = 0;
					int num2 = 0;
					int num3 = 0;
					Vector3 vector = new Vector3();
					Vector3 vector2 = new Vector3();
					Vector3 vector3 = new Vector3();
					new Triangle3List();
					displayList.GetFace(snapData.SnapObject3DTriangleID, ref num, ref num2, ref num3);
					displayList.GetVertex(num, vector);
					displayList.GetVertex(num2, vector2);
					displayList.GetVertex(num3, vector3);
					global::Brivelin.CyMath.Geo3D.Triangle3 triangle = new global::Brivelin.CyMath.Geo3D.Triangle3(vector, vector2, vector3);
					Vector3 v = triangle.p2 - triangle.p1;
					Vector3 v2 = triangle.p3 - triangle.p1;
					if (Vector3.CrossProduct(v, v2).Length < 1E-08)
					{
						return null;
					}
					PlanePN plane = new PlanePN(point.Clone() as Vector3, triangle.Normal.Clone() as Vector3);
					BaseObject baseObject = theTool.Document.FindBaseObjectByGuid(snapData.SnapObject3D.Root.GUID) as BaseObject;
					if (baseObject != null)
					{
						return GetPlaneMatrix(baseObject, plane);
					}
					return Matrix34.Invert(PlanePN.CreateInverseMatrix(plane.Point, plane.Normal));
				}
			}
			return null;
		}

		public Matrix34 SetPlaneMatrix(BaseObject obj, Vector3 point, Vector3 planeNormal)
		{
			return GetPlaneMatrix(obj, new PlanePN(point, planeNormal));
		}

		public override void CreateCursor()
		{
			cursor = new Cursor3dMoveCopy(this);
		}

		/// <summary>
		/// Pushes a selection tool with this tool as owner; its result comes back through
		/// OnDataReceived.
		/// </summary>
		public void InitToolStack(string mainStatusText)
		{
            CadToolSelectElements tool = new CadToolSelectElements(document, foil, this, ResourceHelper.GetString(VN.L(1523)), null, null);
			tool.statusText = mainStatusText;
			document.ToolStack.Push(tool, true);
		}

		/// <summary>
		/// Returns to step 0 with an empty selection, zero offset and one copy; the tool stays
		/// active (GoOn).
		/// </summary>
		protected virtual Tool.Result ResetTool()
		{
			CadTool3dUniversal.DeSelectObjects(true, document, mObjects);
			stepCount = 0;
			relMovements = new Vector3();
			mObjects.Clear();
			CntToCopy = 1;
			return Tool.Result.GoOn;
		}

		/// <summary>
		/// Maps the handle frame onto the offset destination. Example with translations only:
		/// handle at (1,0,0), destination at (5,0,0), offset (0,0,2) gives a net shift of (4,0,2).
		/// </summary>
		protected virtual Matrix34 GetTransformMatrix()
		{
			Matrix34 transform = Matrix34.Translation(relMovements.x, relMovements.y, relMovements.z) * destinationMatrix;
			return Matrix34.Invert(handlePointMatrix) * transform;
		}

		/// <summary>
		/// Moves the original objects in place. Bar elements are first marked with manual point
		/// flags, and every object, bar or not, is then transformed in one document call. Errors
		/// are logged and not rethrown.
		/// </summary>
		protected void TransformObjects()
		{
			try
			{
				Matrix4 transMatrix = new Matrix4(GetTransformMatrix());
				foreach (BaseObject item in mObjects)
				{
					BarNcBaseElement barNcBaseElement = item as BarNcBaseElement;
					if (barNcBaseElement != null)
					{
                        barNcBaseElement.SetManuel(global::Brivelin.AECPlus.Elements.Common.ComponentManuelFlags.firstPoint24 | global::Brivelin.AECPlus.Elements.Common.ComponentManuelFlags.firstPoint1);
					}
				}
				document.TransformObjects(mObjects, transMatrix, true);
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Makes CntToCopy rounds of clones and multiplies the offset by the single-step transform
		/// after each round, so round i uses that transform applied i+1 times. With a (4,0,2) shift
		/// and 3 copies, the clones land at (4,0,2), (8,0,4) and (12,0,6). Only construction
		/// elements are cloned; all clones go into one Insert call labelled with undoText.
		/// </summary>
		protected void CopyAndInsertTheSelectedObjects()
		{
			CadTool3dUniversal.DeSelectObjects(true, document, mObjects);
			BaseObjectCollList baseObjectCollList = new BaseObjectCollList();
			Matrix4 offset = new Matrix4(GetTransformMatrix());
			Matrix4 m = offset.Clone() as Matrix4;
			for (int i = 0; i < CntToCopy; i++)
			{
				foreach (BaseObject item in mObjects)
				{
					BConstructionalElement bConstructionalElement = item as BConstructionalElement;
					if (bConstructionalElement != null)
					{
						BarNcBaseElement barNcBaseElement = bConstructionalElement as BarNcBaseElement;
						if (barNcBaseElement != null)
						{
							BarNcBaseElement barNcBaseElement2 = barNcBaseElement.Clone() as BarNcBaseElement;
							// Clones that are NC elements are initialised from their source before
							// flags, transform and geometry are applied.
							init(bConstructionalElement, barNcBaseElement2);
                            barNcBaseElement2.SetManuel(global::Brivelin.AECPlus.Elements.Common.ComponentManuelFlags.barWithFix | global::Brivelin.AECPlus.Elements.Common.ComponentManuelFlags.barWithFixAndBoes);
                            barNcBaseElement2.SetManuel(global::Brivelin.AECPlus.Elements.Common.ComponentManuelFlags.firstPoint1);
							barNcBaseElement2.Transform(offset, false);
							// Solid geometry is rebuilt after the transform so that it matches the
							// new position.
							barNcBaseElement2.ConstructSolidGeometry();
							baseObjectCollList.Add(barNcBaseElement2);
						}
						else
						{
							BConstructionalElement bConstructionalElement2 = bConstructionalElement.Clone() as BConstructionalElement;
							init(bConstructionalElement, bConstructionalElement2);
							bConstructionalElement2.Transform(offset, false);
							bConstructionalElement2.ConstructSolidGeometry();
							baseObjectCollList.Add(bConstructionalElement2);
						}
					}
				}
				// m holds the one-step transform, so offset grows by one step each round.
				offset = m * offset;
			}
			document.Insert(baseObjectCollList, foil, undoText);
		}

		/// <summary>
		/// Lets an NC clone take over data from the element it was cloned from; other clones are
		/// left unchanged.
		/// </summary>
		private static void init(BConstructionalElement orgEle, BConstructionalElement newEle)
		{
			INcElement nc1 = newEle as INcElement;
			if (nc1 != null)
			{
                nc1.OnInitClonedElement(orgEle);
			}
		}

		public BaseObjectCollList SelectedObjects
		{
			get
			{
				return mObjects;
			}
		}

		public Vector3 RelMovements
		{
			get
			{
				return relMovements;
			}
		}

		public Matrix34 DeltaTrans
		{
			get
			{
				return deltaTrans;
			}
		}

		public Matrix34 DestinationMatrix
		{
			get
			{
				return destinationMatrix;
			}
		}

		public Matrix34 HandlePointMatrix
		{
			get
			{
				return handlePointMatrix;
			}
		}

		public bool CursorShowSolids
		{
			get
			{
				return cursorShowSolids;
			}
		}

		public int StepCount
		{
			get
			{
				return stepCount;
			}
		}

		public double Angle
		{
			get
			{
				return angle;
			}
			set
			{
				angle = value;
			}
		}

		public int CntToCopy
		{
			get
			{
				return cntToCopy;
			}
			set
			{
				cntToCopy = value;
			}
		}
	}
}
