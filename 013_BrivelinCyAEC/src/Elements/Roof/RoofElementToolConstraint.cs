namespace Brivelin.CyAEC.Elements.Roof
{
	using System;
	using System.Collections.Generic;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Collections;
	using Brivelin.CyCore.Tools;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Collections;
	using Brivelin.CyMath.Geo2D;
	using Brivelin.CyMath.Geo3D;

	/// <summary>
	/// Implementation of a ToolConstraint that allows the insertion of roof elements in <see cref="C1Roofs.GarmeZo" /> elements using the
	/// <see cref="RoofElementTool" /> tool.
	/// </summary>
	public class RoofElementToolConstraint : ToolConstraint
	{
		private readonly Tool ownerTool;
		private BConstructionalElement targetElement;
		private bool validPosition;
		private RoofCrease insertionCrease;
		private readonly Vector3 insertionNormal = new Vector3(Vector3.negativeUnitZ);
		private Line3 insertionLine;
		private Dictionary<Guid, Poly3List> roofSurfaces;
		private readonly Poly3 creaseSurface = new Poly3();

		/// <summary>
		/// Constructor of the <see cref="RoofElementToolConstraint" />, which allows the insertion of roof elements in <see cref="C1Roofs.GarmeZo" /> elements using the
		/// <see cref="RoofElementTool" /> tool.
		/// </summary>
		/// <param name="tool"></param>
		public RoofElementToolConstraint(Tool tool) : this(tool, null)
		{
		}

		/// <summary>
		/// Constructor of the <see cref="RoofElementToolConstraint" />, which allows the insertion of roof elements in <see cref="C1Roofs.GarmeZo" /> elements using the
		/// <see cref="RoofElementTool" /> tool.
		/// </summary>
		/// <param name="tool"></param>
		/// <param name="element"></param>
		public RoofElementToolConstraint(Tool tool, BConstructionalElement element)
		{
			ownerTool = tool;
			targetElement = element;
			insertionCrease = null;

			CollectRoofSurfaces();
		}

		/// <summary>
		/// The event raised when the insertion point enteres  a new <see cref="RoofCrease" />.
		/// </summary>
		public event EnteringRoofCreaseHandler EnteringRoofCrease;

		/// <summary>
		/// The event raised when the insertion point leave the <see cref="RoofCrease" />.
		/// </summary>
		public event LeavingRoofCreaseHandler LeavingRoofCrease;

		/// <summary>
		/// The function is used to constrain the point where the tool is acting on an element.  If reimplemented, this function
		/// is called before any action is taken on an element (such as draggin a mouse).  Based on whether this function returns true or false,
		/// the <see cref="Tool" /> will allow changes to be made or stop any further modification.
		/// </summary>
		/// <param name="tool">The <see cref="Tool" /> that is currently invoking this constraint. </param>
		/// <param name="point">The point that the <see cref="Tool" /> is currently manipulating.</param>
		/// <returns>return true or false.</returns>
		public override bool ConstrainPoint(Tool tool, ref Vector3 point)
		{
			double lambdaA = 0.0;
			RoofElementTool rt = tool as RoofElementTool;
			if (rt != null)
			{
				targetElement = rt.CursoringObject;
			}
			else if (targetElement == null)
			{
				return false;
			}

			BaseOpening elem = targetElement as BaseOpening;
			BaseRoofWindow roofWin = elem as BaseRoofWindow;
			Vector3 lastPoint = new Vector3(point);
			// IdentifyRoofCrease may overwrite point in place with the nearest roof hit, so
			// lastPoint must be copied first; changedPoint compares against this copy to detect a
			// snap.
			bool changedRoof = IdentifyRoofCrease(point);

			// make the new point
			bool changedPoint = !point.NearEqual(lastPoint);
			if (changedRoof)
			{
				// for a roof window (current impplementation)
				// otherwise should be handled by EnterRoofCrease()
				if (roofWin != null)
				{
					// The window is handed the new crease before UpdateInsertionLine, which works
					// from the crease surface captured for it.
					roofWin.SetParentRoofCrease(insertionCrease);
				}

				// set roof window specific if applicable
				UpdateInsertionLine();
			}
			
			if (changedPoint)
			{
				// move the element to the appropriate location before determining the new roof
				double width;
				if (rt != null)
				{
					width = rt.GetElementWidth();
				}
				else
				{
					width = (elem != null ? elem.Width : 1.0);
				}

				// if the line is null, the roof gemometry does not have a valid line for us to work in
				if (insertionLine != null)
				{
					// since we have a line, set the point to be in line and 
					// constrain to appropriate distance along the line
					point = insertionLine.PerpendicularPoint(point);
					double length = insertionLine.Length;
					// If the element is wider than the line, no position fits, so it is centred on
					// the line and marked invalid.
					if (width > length)
					{
						// if the width is greater than the length, set the point to the midpoint
						Vector3 lp = insertionLine.CreateCollinearPointEx(0.5);
						point.x = lp.x;
						point.y = lp.y;
						validPosition = false;
					}
					else
					{
						// calculate if the end points are too close to the end of the crease
						double factor = 0.5 * width / length;
						double endFactor = 1.0 - factor;
						insertionLine.OnLineSegment(point, 1e-05, out lambdaA);
						if (lambdaA < factor || lambdaA > endFactor)
						{
							Vector3 np = null;
							if (lambdaA < factor)
							{
								// the point is too close to the start
								np = insertionLine.CreateCollinearPointEx(factor);
							}

							if (lambdaA > endFactor)
							{
								// the point is too close to the end
								np = insertionLine.CreateCollinearPointEx(endFactor);
							}

							// Only reached when lambda lies outside the range and neither branch
							// set np, so the point is kept as it is.
							if (np == null)
							{
								np = new Vector3(point);
							}

							point.CopyValuesFrom(np);
						}
					}
				}
				else
				{
					// this applies to a roof window
					if (roofWin != null)
					{
						// Without a line, a roof window that is not placed by picking
						// intersections has nowhere valid to sit.
						if (roofWin.RoofWindowProps.HeightPosition != Brivelin.CyAEC.Elements.Openings.BaseRoofWindowProperties.HeightPositionType.Variable)
						{
							validPosition = false;
						}
					}
				}
			}

			// construct geometry to show the new location
			if (changedRoof)
			{
				if (elem != null)
				{
					elem.RefNormal.CopyValuesFrom(insertionNormal);
					elem.OnParentChanged();
				}
				// The element is rebuilt and the views redrawn only when the crease changes, not
				// on every move.
				targetElement.ConstructSolidGeometry();
				tool.UpdateAllViews(ViewUpdateReason.Wireframe);
			}

			// True only when the point was moved by snapping to a roof or clamping to the line.
			return changedPoint;

		}

		/// <summary>
		/// Gets the roof crease where the roof element has been last dragged.
		/// </summary>
		public RoofCrease InsertionRoofCrease
		{
			get
			{
				return insertionCrease;
			}
		}

		/// <summary>
		/// Gets whether or not the element has been dragged into an acceptable location.
		/// </summary>
		public bool ValidPosition
		{
			get
			{
				return validPosition;
			}
		}

		/// <summary>
		/// Identifies Whether the element should move from one roof crease to another at the current moving point in time.
		/// </summary>
		/// <param name="point"></param>
		/// <returns></returns>
		public bool IdentifyRoofCrease(Vector3 point)
		{
			if (ownerTool == null)
			{
				return false;
			}

			// reposition and change crease
			bool changed = false;
			RoofCrease lastCrease = insertionCrease;
			// Reset on every call; later steps in ConstrainPoint can only clear it.
			validPosition = true;
			insertionCrease = FindRoofCrease(point);
			if (lastCrease == null && insertionCrease != null)
			{
				EnterRoofCrease();
				changed = true;
			}
			else if (lastCrease != null && insertionCrease == null)
			{
				LeaveRoofCrease(lastCrease);
				changed = true;
			}
			else if (lastCrease != null && insertionCrease != null && (object)lastCrease != (object)insertionCrease)
			{
				LeaveRoofCrease(lastCrease);
				EnterRoofCrease();
				changed = true;
			}
			else if (insertionCrease != null)
			{
				// When the crease has not changed, transparency is applied again on every move.
				insertionCrease.ParentRoof.SetTransparent(insertionCrease.ParentSection);
			}

			return changed;
		}

		private void EnterRoofCrease()
		{
			if (targetElement is AECElement)
			{
				if (insertionCrease != null)
				{
					((AECElement)targetElement).SetInsertionParent(insertionCrease.ParentRoof);
				}
			}

			if (insertionCrease != null)
			{
				insertionCrease.ParentRoof.SetTransparent(insertionCrease.ParentSection);
			}

			if (EnteringRoofCrease != null)
			{
				EnteringRoofCrease();
			}

		}

		private void LeaveRoofCrease(RoofCrease lastCrease)
		{
			if (targetElement is AECElement)
			{
				((AECElement)targetElement).SetInsertionParent(null);
			}

			// Passing null clears the transparency set when the crease was entered.
			lastCrease.ParentRoof.SetTransparent(null);

			if (LeavingRoofCrease != null)
			{
				LeavingRoofCrease(lastCrease);
			}
		}

		private void CollectRoofSurfaces()
		{
			// get all roofs
			if (roofSurfaces == null)
			{
				roofSurfaces = new Dictionary<Guid, Poly3List>();
			}
			else
			{
				roofSurfaces.Clear();
			}

			if (ownerTool == null || ownerTool.Document == null)
			{
				return;
			}

			foreach (BaseObject docObject in ownerTool.Document.DocumentGroup.BaseObjectList)
			{
				BFoil foil = docObject as BFoil;
				if (foil != null)
				{
					foreach (BaseObject foilObject in foil.BaseObjectList)
					{
						BaseRoof roof = foilObject as BaseRoof;
						if (roof != null)
						{
							// ignores dormers
							Poly3List list = roof.GetSurfaces(RoofStyleBaseProperties.RoofSurfaceFlags.NoDormer | RoofStyleBaseProperties.RoofSurfaceFlags.GlobalCoordinates);
							if (list != null)
							{
								// Add throws if the same roof Guid appears twice.
								roofSurfaces.Add(roof.ObjectGuid, list);
							}
						}
					}
				}
			}

		}

		private RoofCrease FindRoofCrease(Vector3 point)
		{
			if (ownerTool == null)
			{
				return null;
			}

			ViewMapGeo geo = ownerTool.CurrentViewMap as ViewMapGeo;
			if (geo == null)
			{
				return null;
			}

			Ray ray = null;
			// A 2D view casts from the model point and a 3D view casts from the current pixel,
			// because the point alone does not fix a view ray in 3D.
			if (geo is ViewMap2D)
			{
				ray = geo.GetViewRay(point);
			}
			else if (geo is ViewMap3D)
			{
				ray = geo.GetViewRay(ownerTool.CurrentPixPoint);
			}

			if (ray == null)
			{
				return null;
			}

			IntersectionResultList c = new IntersectionResultList();
			Poly3 tagSurface = null;
			// Surfaces are collected once, when the constraint is built, so roofs added or changed
			// during the drag are not seen.
			foreach (KeyValuePair<Guid, Poly3List> rp in roofSurfaces)
			{
				foreach (Poly3 rc in rp.Value)
				{
					IntersectionResult it = rc.GetPolygonPlane().Intersection(ray);
					if (it.IsIntersecting)
					{
						if (rc.IsPointInside(it.Intersection3, true, true))
						{
							it.Tag = rc;
							c.Add(it);
						}
					}
				}
			}

			if (c.Count == 0)
			{
				return null;
			}
			else if (c.Count == 1)
			{
				point.CopyValuesFrom(c[0].Intersection3);
				tagSurface = (Poly3)c[0].Tag;
			}
			else
			{
				double rd = c[0].LambdaA;
				point.CopyValuesFrom(c[0].Intersection3);
				tagSurface = (Poly3)c[0].Tag;
				for (int i = 1; i < c.Count; i++)
				{
					if (c[i].LambdaA < rd)
					{
						rd = c[i].LambdaA;
						point.CopyValuesFrom(c[i].Intersection3);
						tagSurface = (Poly3)c[i].Tag;
					}
				}
			}

			// Only GarmeZo surfaces that carry a crease can take an element; any other hit is
			// treated as no roof.
			GarmeZo.GarmeZoSurface rs = tagSurface as GarmeZo.GarmeZoSurface;
			if (rs == null || rs.Crease == null)
			{
				return null;
			}

			Plane rpl = rs.GetPolygonPlane();
			// The normal is stored inverted, so it points into the roof surface; ConstrainPoint
			// copies it to the element's RefNormal when the roof changes.
			insertionNormal.CopyValuesFrom(rpl.Normal.Inverted());

			// A copy is kept so the insertion line can be built later without going back to the
			// intersection results; it is forced to be closed and clockwise before it is clipped.
			creaseSurface.CopyValuesFrom(rs);
			creaseSurface.Winding = Brivelin.CyMath.Util.WindingRule.Clockwise;
			creaseSurface.Closed = true;

			return rs.Crease.CreaseDataReference as RoofCrease;
		}

		private void UpdateInsertionLine()
		{
			BaseRoofWindow bw = targetElement as BaseRoofWindow;
			if (bw != null)
			{
				if (insertionCrease != null && creaseSurface != null && creaseSurface.PointCount > 2)
				{
					// An insertion line is built only when the height is not picked from
					// intersections; otherwise insertionLine stays null.
					if (bw.RoofWindowProps.HeightPosition != Brivelin.CyAEC.Elements.Openings.BaseRoofWindowProperties.HeightPositionType.Variable)
					{
						double z;
						if (bw.Foil != null)
						{
							z = bw.Foil.WorkingPlane.PlanePoint.z;
						}
						else
						{
							z = ownerTool.Foil.WorkingPlane.PlanePoint.z;
						}

						// Turns the foil working-plane elevation into the absolute height of the
						// horizontal cutting plane.
						double height = bw.RoofWindowProps.UpdateReveals(z);
						Plane worldPlane = new Plane(Vector3.unitZ, height);
						Plane lp = creaseSurface.GetPolygonPlane();
						lp.Normal.Invert();
						IntersectionResult ip = lp.Intersection(worldPlane);
						if (ip.IsIntersecting)
						{
							Line2 l2ip = new Line2(ip.IntersectionLine);
							// The intersection is extended 100 units at each end so that clipping
							// against the crease polygon yields the full chord across it.
							l2ip.Extend(100.0, 100.0);
							Line2List lineList = new Poly2(creaseSurface).CreateClippedLines(l2ip, true);
							if (lineList.Count > 0)
							{
								// Only x and y come from the clipped 2D segment; z is taken from
								// the 3D intersection line. Only the first clipped piece is used.
								insertionLine = new Line3(ip.IntersectionLine);
								insertionLine.p1.x = lineList[0].p1.x;
								insertionLine.p1.y = lineList[0].p1.y;
								insertionLine.p2.x = lineList[0].p2.x;
								insertionLine.p2.y = lineList[0].p2.y;
								return;
							}
						}
					}
				}
			}

			// A null line tells ConstrainPoint that there is no line to snap the element to.
			insertionLine = null;
		}

		/// <summary>
		/// Represent a handler that will be invoked when entering a new roof crease along the current plane.
		/// </summary>
		public delegate void EnteringRoofCreaseHandler();

		/// <summary>
		/// Represent a handler that will be invoked when leaving a roof crease along the current plane.
		/// </summary>
		public delegate void LeavingRoofCreaseHandler(RoofCrease lastInsertionRoofCrease);
	}
}
