/*
 * Lets the user choose roof sections that should take over the structure of one source section,
 * working on the result of CloneWithChildren. The constructor seeds the selection list with the
 * source section at position 0, then runs CalcSections and FillDrawingArea to build and draw a
 * plan of all roof polygons. A click goes through FindRoofPolygon and FindSectionInRoofSections to
 * add or remove a target section. The button copies the source section's data into every target,
 * recalculates and redraws. Callers read the result through RoofBuffer or TheChangedRoof, and the
 * target indices through GetSectionIndexList.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Sketches;
using System.Windows.Forms;
using System.Drawing;
using Brivelin.CyAEC.Elements;
using Brivelin.CyAEC.Elements.Roof;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Collections;
using Brivelin.CyGUI.Base;
using Infragistics.Win.Misc;
using System.Data;
using Brivelin.CyGUI.Drawing;
using Brivelin.AECPlus.Elements.Roof;
using Brivelin.AECPlus.BatiRoof;
using Brivelin.CyNcStruct.Lib3D;


namespace Brivelin.AECPlus
{
	public class RoofsideCopyDlg : CyDialog
	{
		#region member-variables
		public bool mSaveShowSchematically = false;
        BaseRoofShape mRoofBuffer = null;
        /// <summary>
        /// Position 0 holds the source section and is never removed; later entries are the targets
        /// chosen by clicking.
        /// </summary>
        BaseObjectCollList mSelectedSectionList = null;

		private Brivelin.CyGUI.Sketches.SketchDynamic sketchDynamic1;
		private Infragistics.Win.Misc.UltraButton ultraButton1;
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Holds the plan polygons of the roof plus one marker surface for each section whose
		/// creases are all verges; CalcSections rebuilds it.
		/// </summary>
		protected Poly3List mSurfaces = new Poly3List();
		#endregion
		#region initializing
		public RoofsideCopyDlg(int secIndex, BaseRoofShape roof)
		{
			InitializeComponent();

			this.Text = ResourceHelper.GetString ("RoofsideCopyDlg_InPlaceOf");

			// Later selections and copies act on mRoofBuffer, which callers read back through
			// RoofBuffer.
			mRoofBuffer = roof.CloneWithChildren(null, true, null, true) as BaseRoofShape;
			BaseObjectCollList sections = this.mRoofBuffer.FindChildren(typeof(BaseRoofSection), false);
			mSelectedSectionList = new BaseObjectCollList();

			// secIndex indexes the sections in FindChildren order, the same order
			// GetSectionIndexList reports in.
			int idx = mSelectedSectionList.Add(sections[secIndex]);
			if (CalcSections())
			{
				FillDrawingArea();
			}
		}

		#endregion
		#region Component-Designer-generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RoofsideCopyDlg));
			this.sketchDynamic1 = new Brivelin.CyGUI.Sketches.SketchDynamic();
			this.ultraButton1 = new Infragistics.Win.Misc.UltraButton();

			this.SuspendLayout();
			// 
			// sketchDynamic1
			// 
			resources.ApplyResources(this.sketchDynamic1, "sketchDynamic1");
			this.sketchDynamic1.BackColor = System.Drawing.Color.White;
			this.sketchDynamic1.DecimalPlaces = 0;
			this.sketchDynamic1.Name = "sketchDynamic1";
			this.sketchDynamic1.VirtualSize = new System.Drawing.Size(680, 432);
			this.sketchDynamic1.WorldHeight = 1;
			this.sketchDynamic1.WorldOrigin = null;
			this.sketchDynamic1.WorldWidth = 1;
			this.sketchDynamic1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.mouseCick);

			// 
			// ultraButton1
			// 
			this.ultraButton1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;
			resources.ApplyResources(this.ultraButton1, "ultraButton1");
			this.ultraButton1.Name = "ultraButton1";
			this.ultraButton1.Click += new System.EventHandler(this.okButton_Click);


			// 
			// DormerCalculationDlg
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.ultraButton1);

			this.Controls.Add(this.sketchDynamic1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
			this.Name = "DormerCalculationDlg";
			this.Controls.SetChildIndex(this.sketchDynamic1, 0);
			this.Controls.SetChildIndex(this.ultraButton1, 0);

			this.ResumeLayout(false);

		}

		#endregion
		#region public methods
		#endregion
		#region protected methods

		/// <summary>
		/// Returns the position in the selection list of the section whose data equals the
		/// argument: 0 for the source, above 0 for a target, and -1 when it is not selected.
		/// </summary>
		private int FindSectionInRoofSections(Section section)
		{
			int idx = 0;
			foreach (BaseRoofSection sect in this.mSelectedSectionList)
			{
				if ((sect.SectionProperties.Data.Equals(section)))
				{
					return idx;
				}
				idx++;
			}
			return -1;
		}
		private bool CalcSections()
		{
			bool ok;

			try
			{
                if (mRoofBuffer == null)
                {
                    return false;
                }

				// Schematic display is forced only for the rebuild; the finally block restores the
				// previous setting even when RebuildSurfaces throws.
				bool saveShowSchematically = mRoofBuffer.RoofProps.ShowSchematically;
				mRoofBuffer.RoofProps.ShowSchematically = true;
				try
				{
					mRoofBuffer.RebuildSurfaces(false);
				}
				finally
				{
					mRoofBuffer.RoofProps.ShowSchematically = saveShowSchematically;
				}
				mSurfaces = mRoofBuffer.Roof.GetRoofPolygons();

				foreach (GarmeZo.GarmeZoSection rs in mRoofBuffer.Roof.Sections)
				{
					// Starts from the crease count and subtracts each verge, so a result of zero
					// or less means no crease other than verges remains.
					int creasesLeft = rs.RoofCreases.Count;
					foreach (object crease1 in rs.RoofCreases)
					{
						GarmeZo.GarmeZoCrease c1Crease = crease1 as GarmeZo.GarmeZoCrease;
						if (c1Crease != null)
						{
							if (c1Crease.IsVerge)
								creasesLeft--;
						}
					}
					if (creasesLeft <= 0)
					{
						//we have a side clear surface
						GarmeZo.GarmeZoSurface sideSurface = new GarmeZo.GarmeZoSurface();
						// The marker sits on a line parallel to the base line at offset 0.7. As
						// the points below use it, local x runs from 0 at p1 to dist at p2 and
						// local y runs across the line.
						Line2 baseLine = new Line2(rs.BaseLine).CreateParallel(0.7);
						Vector2 leftEndPoint = baseLine.p1;
						Vector2 rightEndPoint = baseLine.p2;
						double dist = leftEndPoint.GetDistanceTo(rightEndPoint);
						Matrix34 matr = Matrix34.FromTwoPoints(new Vector3(leftEndPoint), new Vector3(rightEndPoint));

						// A z of 100 lifts the marker above any roof plane lower than that, so
						// FindRoofPolygon, which prefers the highest hit, picks the marker.
						double zLevel = 100;
						// The 1.2 threshold equals the two 0.6 inner insets. A shorter side gets a
						// 0.6-wide pentagon centred at dist/2 instead. For example, dist = 0.4
						// gives x from -0.1 to 0.5.
						if (dist >= 1.2)
						{
							int res;
							// These eight points outline a band between y -0.5 and -0.7 along the
							// full length, with peaks reaching y 0 at 0.3 from each end.
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(0.3, 0.0, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(0.0, -0.5, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(0.0, -0.7, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(dist, -0.7, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(dist, -0.5, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(dist - 0.3, 0.0, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(dist - 0.6, -0.5, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(0.6, -0.5, zLevel)));
						}
						else
						{
							int res;
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(dist / 2, 0.0, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(dist / 2 - 0.3, -0.5, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(dist / 2 - 0.3, -0.7, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(dist / 2 + 0.3, -0.7, zLevel)));
							res = sideSurface.Points.Add(matr.MultPoint(new Vector3(dist / 2 + 0.3, -0.5, zLevel)));
						}

						// The first crease ties the marker to its section, so FillDrawingArea
						// colours it, and clicks select it, like the section's own surfaces.
						sideSurface.Crease = rs.RoofCreases[0] as GarmeZo.GarmeZoCrease;
						// The tag becomes the surface's tooltip in FillDrawingArea.
						sideSurface.Tag = ResourceHelper.GetString("RoofsideCopyDlg_SideClear");
						int result = mSurfaces.Add(sideSurface);
					}
				}

				ok = true;
			}
			catch (Exception e)
			{
				// Any failure is logged at debug level and reported as false; callers then skip
				// the redraw.
				Logging.Log(this, e.StackTrace, LoggingType.Debug);
				ok = false;
			}

			return ok;
		}
		private void FillDrawingArea()
		{
			sketchDynamic1.BaseSketch = null;
			sketchDynamic1.Clear(false);

			// The view is fitted to the x/y bounding box of all surface points, centred on it with
			// a 10% margin. For example, x from 0 to 20 gives an origin x of 10 and a WorldWidth
			// of 22.
			Vector2 vMin = new Vector2(1e99, 1e99);
			Vector2 vMax = new Vector2(-1e99, -1e99);

			double w, h;
			//Get required size of drawing area
			foreach (GarmeZo.GarmeZoSurface poly3 in mSurfaces)
			{
				foreach (Vector3 v in poly3.Points)
				{
					vMin.x = Util.Min(vMin.x, v.x);
					vMin.y = Util.Min(vMin.y, v.y);
					vMax.x = Util.Max(vMax.x, v.x);
					vMax.y = Util.Max(vMax.y, v.y);
				}
			}
			double mitte_x = (vMin.x + vMax.x) * 0.5;
			double mitte_y = (vMin.y + vMax.y) * 0.5;

			sketchDynamic1.WorldOrigin = new Vector2(mitte_x, mitte_y);
			sketchDynamic1.WorldWidth = (vMax.x - vMin.x) * 1.1;
			sketchDynamic1.WorldHeight = (vMax.y - vMin.y) * 1.1;

			foreach (GarmeZo.GarmeZoSurface poly3 in mSurfaces)
			{
				SketchPolygon surface = new SketchPolygon(sketchDynamic1, poly3);
				if (poly3.Tag is string) surface.ToolTipText = poly3.Tag as string;

				try
				{
					// The colour follows the section's position in the selection list: gray when
					// unselected, firebrick for the source, lime green for targets. If the crease
					// lookup throws, the error is logged and the surface is not added.
					RoofCrease crease1 = poly3.Crease.CreaseDataReference as RoofCrease;
					int inSelected = FindSectionInRoofSections(crease1.ParentSection as Section);
					int result;
					if (inSelected < 0)
					{
						result = sketchDynamic1.AddPrimitive(surface);
						surface.Filling.FillColor = Color.LightGray;
						surface.Filling.BackColor = Color.LightGray;
					}
					else if (inSelected == 0)
					{
						result = sketchDynamic1.AddPrimitive(surface);
						surface.Filling.FillColor = Color.Firebrick;
						surface.Filling.BackColor = Color.Firebrick;
					}
					else
					{
						result = sketchDynamic1.AddPrimitive(surface);
						surface.Filling.FillColor = Color.LimeGreen;
						surface.Filling.BackColor = Color.LimeGreen;
					}
				}
				catch (Exception ex)
				{
					Logging.Log(this, ex.StackTrace, LoggingType.Debug);
				}
			}
		}

		/// <summary>
		/// Casts a ray straight down from point and returns the surface hit with the smallest
		/// lambda, or null when no surface contains the point in plan.
		/// </summary>
		private GarmeZo.GarmeZoSurface FindRoofPolygon(Vector3 point)
		{
			Vector3 newPoint;
			Vector3 dir = new Vector3(0, 0, -1);
			RayXYZ ray = new RayXYZ(false, point, dir);

			DoubleCollection lambdaValues = new DoubleCollection();		//lambda-array corresponding to poly3
			Poly3List PolySort = new Poly3List();


			IPoly3Enumerator enumer1 = mSurfaces.GetEnumerator();
			while (enumer1.MoveNext())
			{
				GarmeZo.GarmeZoSurface p3 = (GarmeZo.GarmeZoSurface)enumer1.Current;

				Vector3 vi = p3.Points[0];
				Vector3 ni = p3.GetPolygonPlane().Normal;
				PlanePN lp = new PlanePN(vi, ni);

				// A lambda of 1e100 or more means the ray misses the plane. With direction
				// (0,0,-1), lambda equals the origin's z minus the plane's z. For a click at z 0,
				// a plane at z 3 gives -3, so the smallest lambda belongs to the highest surface.
				double lambda = ray.GetLambdaInterSection(lp);
				if (lambda < 1e100)
				{
					//Ray intersects
					newPoint = ray.Org + ray.Dir * lambda;

					// The inside test runs on the polygon projected onto the xy plane.
					Poly2 poly2 = new Poly2();
					foreach (Vector3 v3 in p3.Points)
					{
						int result = poly2.Points.Add(new Vector2(v3.x, v3.y));
					}

					if (poly2.IsPointInside(new Vector2(newPoint.x, newPoint.y), true, false) == true)
					{
						int result2 = lambdaValues.Add(lambda);
						PolySort.Add(p3);
					}
				}
			}
			if (PolySort.Count == 1)
			{
				//One Polygon found
				Vector3 vcalcPoint = ray.Org + ray.Dir * lambdaValues[0].Value;
				return PolySort[0] as GarmeZo.GarmeZoSurface;
			}
			else if (PolySort.Count > 1)
			{
				//more then one Polygon found
				GarmeZo.GarmeZoSurface minP3 = null;
				double minLambda = 1e100;
				for (int i = 0; i < PolySort.Count; ++i)
				{
					// The strict comparison keeps the earlier surface when two hits share a
					// lambda.
					if (lambdaValues[i].Value < minLambda)
					{
						minLambda = lambdaValues[i].Value;
						Vector3 vcalcPoint = ray.Org + ray.Dir * minLambda;
						minP3 = PolySort[i] as GarmeZo.GarmeZoSurface;
					}
				}
				return minP3;
			}
			return null;
		}


		/// <summary>
		/// Returns the FindChildren indices of the targets, skipping the source at position 0. With
		/// only the source selected the array is empty. Any exception returns null, including the
		/// negative array size from an empty selection.
		/// </summary>
		public int[] GetSectionIndexList()
		{
			try
			{
				int[] retVal = new int[mSelectedSectionList.Count - 1];
				BaseObjectCollList sections = this.mRoofBuffer.FindChildren(typeof(BaseRoofSection), false);
				for (int i = 0; i < retVal.Length; i++)
				{
					retVal[i] = sections.IndexOf(this.mSelectedSectionList[i + 1]); ;
				}
				return retVal;
			}
			catch 
			{
				return null;
			}

		}
		#region property for copying
        /// <summary>
        /// Property to access to the cpoied roof section after dialog closing (DialogResult = OK).
        /// </summary>
		public BaseRoofShape RoofBuffer
		{
			get { return mRoofBuffer; }
		}	
		/// <summary>
		/// Returns the same object as RoofBuffer.
		/// </summary>
		public BaseRoofShape TheChangedRoof
		{
			get { return mRoofBuffer; }
		}
		bool isChanged = false;
		public bool IsRoofChanged()
		{
			return isChanged;
		}
		#endregion
		#endregion
		#region event-methods
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// A nested call while an update runs returns None.
			if (updatingDialogData)
			{
				return UpdateDialogDataResult.None;
			}
			updatingDialogData = true;
			UpdateDialogDataResult updateResult;
			// The flag passed in maps straight to DataValidated or DataInvalid; no dialog data is
			// checked.
			if (updateDialogData)
			{
				updateResult = UpdateDialogDataResult.DataValidated;
			}
			else
			{
				updateResult = UpdateDialogDataResult.DataInvalid;
			}
			updatingDialogData = false;
			return updateResult;
		}
		private void okButton_Click(object sender, System.EventArgs ev)
		{
			try
			{
				// Set before the copy, so IsRoofChanged reports true even if the copy below
				// throws.
				isChanged = true;
				;
				// iniSec is filled from the source section through the ref argument, and each
				// target's shape structure is then changed to match it.
				Section iniSec = null;
				((mSelectedSectionList[0] as BaseRoofSection)).CreateAndFillSectionData(ref iniSec);
				for (int i = 1; i < this.mSelectedSectionList.Count; i++)
				{
					bool isDormerChanged = (this.mSelectedSectionList[i] as BaseRoofSection).ChangeSectionShapeStructure(iniSec);
				}
				// The selection is kept, so the redraw shows the updated shapes in the same
				// colours.
				if (CalcSections() == true)
				{
					FillDrawingArea();
				}
			}
			catch (Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}
		private void mouseCick(object sender, MouseEventArgs e)
		{
			// The click is converted from device to view coordinates and placed at z 0 as the
			// start of the downward ray.
			Vector2 vp3w = sketchDynamic1.BaseSketch.Transformation.DCtoViewManC(new System.Drawing.Point(e.X, e.Y));
			if (vp3w != null)
			{
				Vector3 point3d = new Vector3(vp3w, 0.0);
				GarmeZo.GarmeZoSurface surf = FindRoofPolygon(point3d);
				if (surf != null)
				{
					try
					{
						Section section = (surf.Crease.CreaseDataReference as RoofCrease).ParentSection as Section;
						// Dormer sections cannot be selected.
						if (section.ParentObject is BaseDormer) return;
						int inSelected = FindSectionInRoofSections(section);
						BaseObjectCollList sections = this.mRoofBuffer.FindChildren(typeof(BaseRoofSection), false);
						// Unselected sections are appended as targets and targets are removed; a
						// click on the source at position 0 changes nothing.
						if (inSelected < 0)
						{
							BaseRoofSection roofSection = this.mRoofBuffer.FindRoofSection(section.BaseObjectReference);
							if (roofSection == null) throw new Exception("base roof section not found");
							int result1 = this.mSelectedSectionList.Add(roofSection);
							FillDrawingArea();
						}
						else if (inSelected > 0)
						{
							BaseRoofSection roofSection = this.mRoofBuffer.FindRoofSection(section.BaseObjectReference);
							if (roofSection == null) throw new Exception("base roof section not found");
							this.mSelectedSectionList.Remove(roofSection);
							FillDrawingArea();
						}
					}
					catch (Exception ex)
					{
						Logging.Log(this, ex.StackTrace, LoggingType.Debug);
					}
				}
			}
		}



		#endregion

	}
}
