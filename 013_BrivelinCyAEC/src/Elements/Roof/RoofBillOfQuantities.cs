/*
 * Works out roof quantities: net cladding area, cornice shuttering areas, and the lengths of roof
 * edges sorted by edge type. Each constructor sets roofElement and calls Compute, which runs
 * ComputeAreas and then ComputeEdges. Both passes walk the cladding-bottom polygons the same way,
 * using a surface's rungs when it has them and otherwise the surface plus its holes. The totals
 * are never reset, so the list constructor sums every roof element in the list into one set of
 * figures, which the read-only properties at the end expose.
 */
using System;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyNcStruct;
using Brivelin.CyNcStruct.CAM;
using Brivelin.CyNcStruct.Solids;
using Brivelin.CySolid.Collections;
using Brivelin.PrilaZo;
using GarmeZo;

namespace Brivelin.CyAEC.Elements.Roof
{
	public class RoofBillOfQuantities
	{
		/// <summary>
		/// The roof being measured; the list constructor overwrites it for each roof element before
		/// calling Compute.
		/// </summary>
		private AECRoofElement roofElement;

		/// <summary>
		/// Running totals, only ever changed by adding or subtracting, so they hold sums over every
		/// roof processed so far.
		/// </summary>
		private double areaCladding;
		private double lenOthers;
		private double lenAngle;
		private double lenAngleValley;
		private double lenCrease;
		private double lenVerge;
		private double lenValley;
		private double lenValleyBoard;
		private double lenEaves;
		private double lenRidge;
		private double lenHalfRidge;
		private double lenCreaseOffset;
		private double lenHole;
		private double lenHoleReplacement;
		private double areaCorniceShutteringBottom;
		private double areaCorniceShutteringVerge;

		/// <summary>
		/// Windows whose area falls below this, allowing a 1E-05 tolerance, are not deducted from
		/// the cladding area. For example, 1.2 × 2.0 = 2.4 is kept, while 1.5 × 1.8 = 2.7 is
		/// deducted.
		/// </summary>
		private double minWindowDeductionArea = 2.5;

		public RoofBillOfQuantities(AECRoofElement roof)
		{
			roofElement = roof;
			Compute();
		}

		/// <summary>
		/// Items that are not AECRoofElement are skipped, and an empty list leaves every total at
		/// zero.
		/// </summary>
		public RoofBillOfQuantities(BaseObjectCollList objList)
		{
			IIBaseObjectEnumerator enumerator = objList.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					AECRoofElement aECRoofElement = enumerator.Current as AECRoofElement;
					if (aECRoofElement != null)
					{
						roofElement = aECRoofElement;
						Compute();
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

		private void Compute()
		{
			ComputeAreas();
			ComputeEdges();
		}

		protected virtual void ComputeAreas()
		{
			double gutterOverhang = roofElement.RoofProps.CladdingProps.GutterOverhang;
			IPoly3Enumerator enumerator = roofElement.GetRoofPolygons(roofElement.RoofCladdingBottom).GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					GarmeZoSurface garmeZoSurface = (GarmeZoSurface)enumerator.Current;
					// A surface with rungs is measured by the sum of its rungs' areas. A surface
					// without rungs is measured by its own area minus its holes. Absolute values
					// are used so that polygon orientation cannot flip the sign.
					if (garmeZoSurface.Rungs == null)
					{
						areaCladding += Util.Abs(garmeZoSurface.Area);
						if (garmeZoSurface.Holes != null)
						{
							IPoly3Enumerator enumerator2 = garmeZoSurface.Holes.GetEnumerator();
							try
							{
								while (enumerator2.MoveNext())
								{
									GarmeZoSurface hole = (GarmeZoSurface)enumerator2.Current;
									areaCladding -= Util.Abs(hole.Area);
								}
							}
							finally
							{
								IDisposable disposable = enumerator2 as IDisposable;
								if (disposable != null)
								{
									disposable.Dispose();
								}
							}
						}
					}
					else
					{
						IPoly3Enumerator enumerator3 = garmeZoSurface.Rungs.GetEnumerator();
						try
						{
							while (enumerator3.MoveNext())
							{
								GarmeZoSurface rung = (GarmeZoSurface)enumerator3.Current;
								areaCladding += Util.Abs(rung.Area);
							}
						}
						finally
						{
							IDisposable disposable2 = enumerator3 as IDisposable;
							if (disposable2 != null)
							{
								disposable2.Dispose();
							}
						}
					}
					// An overhang within 0.0001 of zero counts as none, and the eaves strip pass
					// is skipped for this surface.
					if (!(Util.Abs(gutterOverhang) > 0.0001))
					{
						continue;
					}
					// Each point of the surface is cast to an edge. This runs on the surface's own
					// outline even when its area came from rungs.
					System.Collections.Generic.IEnumerator<Vector3> enumerator4 = garmeZoSurface.Points.GetEnumerator();
					try
					{
						while (enumerator4.MoveNext())
						{
							GarmeZoEdge garmeZoEdge = (GarmeZoEdge)enumerator4.Current;
							GarmeZoEdgeInfo info = garmeZoEdge.Info;
							// TypeID 1 is the type that AddEdgeLength books as eaves. Each such
							// edge adds a strip of edge length times overhang; for example, an 8.0
							// edge with a 0.3 overhang adds 2.4.
							if (info != null && info.TypeID == 1)
							{
								double distanceTo = ((Vector3)garmeZoEdge).GetDistanceTo(garmeZoEdge.P2);
								areaCladding += distanceTo * gutterOverhang;
							}
						}
					}
					finally
					{
						IDisposable disposable3 = enumerator4 as IDisposable;
						if (disposable3 != null)
						{
							disposable3.Dispose();
						}
					}
				}
			}
			finally
			{
				IDisposable disposable4 = enumerator as IDisposable;
				if (disposable4 != null)
				{
					disposable4.Dispose();
				}
			}
			// This second pass reads the Roof polygons rather than the cladding bottom. Only holes
			// tagged with a BaseRoofWindow deduct width × height, and only at or above
			// minWindowDeductionArea.
			enumerator = roofElement.GetRoofPolygons(roofElement.Roof).GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					GarmeZoSurface roofSurface = (GarmeZoSurface)enumerator.Current;
					if (roofSurface.Holes == null)
					{
						continue;
					}
					IPoly3Enumerator enumerator5 = roofSurface.Holes.GetEnumerator();
					try
					{
						while (enumerator5.MoveNext())
						{
							BaseRoofWindow baseRoofWindow = ((GarmeZoSurface)enumerator5.Current).Tag as BaseRoofWindow;
							if (baseRoofWindow != null)
							{
								double windowArea = baseRoofWindow.Width * baseRoofWindow.Height;
								if (windowArea > minWindowDeductionArea - 1E-05)
								{
									areaCladding -= windowArea;
								}
							}
						}
					}
					finally
					{
						IDisposable disposable5 = enumerator5 as IDisposable;
						if (disposable5 != null)
						{
							disposable5.Dispose();
						}
					}
				}
			}
			finally
			{
				IDisposable disposable6 = enumerator as IDisposable;
				if (disposable6 != null)
				{
					disposable6.Dispose();
				}
			}
			ISolidEnumerator enumerator6 = roofElement.Solids.GetEnumerator();
			try
			{
				while (enumerator6.MoveNext())
				{
					// Solids with no node reference are ignored. A node is matched by exact name
					// against two localized strings, and the matching page's sizeX × sizeY goes to
					// the bottom or the verge shuttering total.
					NcNode ncNode = SolidObj.GetNcNodeRef(enumerator6.Current);
					if (ncNode == null)
					{
						continue;
					}
					if (string.Compare(ncNode.Name, A.PP.L(54500)) == 0)
					{
						NcPage ncPage = new NcPage(ncNode, eRefPageTyp.CondenserMode);
						double pageArea = ncPage.sizeX * ncPage.sizeY;
						areaCorniceShutteringBottom += pageArea;
					}
					else if (string.Compare(ncNode.Name, A.PP.L(54533)) == 0)
					{
						NcPage ncPage2 = new NcPage(ncNode, eRefPageTyp.CondenserMode);
						double pageArea2 = ncPage2.sizeX * ncPage2.sizeY;
						areaCorniceShutteringVerge += pageArea2;
					}
				}
			}
			finally
			{
				IDisposable disposable7 = enumerator6 as IDisposable;
				if (disposable7 != null)
				{
					disposable7.Dispose();
				}
			}
		}

		/// <summary>
		/// Measures the edge from its start point to P2 and adds that length to the total for its
		/// TypeID.
		/// </summary>
		private void AddEdgeLength(GarmeZoEdge edge)
		{
			try
			{
				double distanceTo = ((Vector3)edge).GetDistanceTo(edge.P2);
				try
				{
					// When an edge has a neighbour edge, it is counted only if it is marked
					// active; an inactive one contributes nothing.
					if ((Vector3)edge.Info.NeighbourEdge != null && !edge.Info.IsActive)
					{
						return;
					}
					// TypeIDs 1–12 each map to one total, TypeID 13 is dropped, and any other
					// value goes to lenOthers.
					switch (edge.Info.TypeID)
					{
					default:
						lenOthers += distanceTo;
						return;
					case 6:
						lenAngle += distanceTo;
						return;
					case 7:
						lenAngleValley += distanceTo;
						return;
					case 10:
						lenCreaseOffset += distanceTo;
						return;
					case 5:
						lenCrease += distanceTo;
						return;
					case 1:
						lenEaves += distanceTo;
						return;
					case 3:
						lenHalfRidge += distanceTo;
						return;
					case 11:
						lenHole += distanceTo;
						return;
					case 12:
						lenHoleReplacement += distanceTo;
						return;
					case 2:
						lenRidge += distanceTo;
						return;
					case 8:
						lenValley += distanceTo;
						return;
					case 9:
						lenValleyBoard += distanceTo;
						return;
					case 4:
						lenVerge += distanceTo;
						return;
					case 13:
						return;
					}
				}
				catch
				{
					// If reading Info or its fields throws, the already measured length is still
					// kept, under lenOthers.
					lenOthers += distanceTo;
				}
			}
			catch (Exception ex)
			{
				// Reached only if measuring the length itself fails; the edge then adds nothing,
				// and only the stack trace is logged.
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// Feeds every point of the surface, cast to an edge, into AddEdgeLength. Hole outlines go
		/// through here too, so their edges are counted by type.
		/// </summary>
		private void AddSurfaceEdges(GarmeZoSurface surface)
		{
			System.Collections.Generic.IEnumerator<Vector3> enumerator = surface.Points.GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					GarmeZoEdge edge = (GarmeZoEdge)enumerator.Current;
					AddEdgeLength(edge);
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

		/// <summary>
		/// Makes the same rungs-or-holes choice as ComputeAreas, so the edge lengths come from the
		/// same outlines that supplied the area.
		/// </summary>
		protected virtual void ComputeEdges()
		{
			IPoly3Enumerator enumerator = roofElement.GetRoofPolygons(roofElement.RoofCladdingBottom).GetEnumerator();
			try
			{
				while (enumerator.MoveNext())
				{
					GarmeZoSurface garmeZoSurface = (GarmeZoSurface)enumerator.Current;
					if (garmeZoSurface.Rungs == null)
					{
						AddSurfaceEdges(garmeZoSurface);
						if (garmeZoSurface.Holes != null)
						{
							IPoly3Enumerator enumerator2 = garmeZoSurface.Holes.GetEnumerator();
							try
							{
								while (enumerator2.MoveNext())
								{
									GarmeZoSurface hole = (GarmeZoSurface)enumerator2.Current;
									AddSurfaceEdges(hole);
								}
							}
							finally
							{
								IDisposable disposable = enumerator2 as IDisposable;
								if (disposable != null)
								{
									disposable.Dispose();
								}
							}
						}
					}
					else
					{
						IPoly3Enumerator enumerator3 = garmeZoSurface.Rungs.GetEnumerator();
						try
						{
							while (enumerator3.MoveNext())
							{
								GarmeZoSurface rung = (GarmeZoSurface)enumerator3.Current;
								AddSurfaceEdges(rung);
							}
						}
						finally
						{
							IDisposable disposable2 = enumerator3 as IDisposable;
							if (disposable2 != null)
							{
								disposable2.Dispose();
							}
						}
					}
				}
			}
			finally
			{
				IDisposable disposable3 = enumerator as IDisposable;
				if (disposable3 != null)
				{
					disposable3.Dispose();
				}
			}
		}

		/// <summary>
		/// This is the net figure: base or rung areas, plus eaves strips, minus holes and large
		/// windows.
		/// </summary>
		public double AreaCladding => areaCladding;

		public double LenOthers => lenOthers;

		public double LenEaves => lenEaves;

		public double LenRidge => lenRidge;

		public double LenHalfRidge => lenHalfRidge;

		public double LenVerge => lenVerge;

		public double LenCrease => lenCrease;

		public double LenAngle => lenAngle;

		public double LenAngleValley => lenAngleValley;

		public double LenValley => lenValley;

		public double LenValleyBoard => lenValleyBoard;

		public double LenCreaseOffset => lenCreaseOffset;

		public double LenHole => lenHole;

		/// <summary>
		/// The property keeps its spelling as it stands and returns the lenHoleReplacement total.
		/// </summary>
		public double LenHoleReaplacement => lenHoleReplacement;

		public double AreaCorniceShutteringBottom => areaCorniceShutteringBottom;

		public double AreaCorniceShutteringVerge => areaCorniceShutteringVerge;
	}
}
