/*
 * Defines point constraints that tools apply to a candidate cursor point, and a stack that
 * combines them. Each constraint either edits the point in place or, for line and plane
 * constraints, may replace the reference, and returns whether it acted. ToolConstraintStack runs
 * only its top entry when it holds one constraint. With several, it feeds a copy through all of
 * them in enumeration order, so later constraints see earlier results, and then writes the result
 * back. Activation and deactivation are forwarded to each non-null entry.
 */
using System;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyCore.Tools
{
    public abstract class ToolConstraint
    {
        /// <summary>
        /// Returns true when the point was adjusted; the point is passed by ref so an
        /// implementation may substitute a new object.
        /// </summary>
        public abstract bool ConstrainPoint(Tool tool, ref Vector3 point);

        protected ToolConstraint() { }

        public virtual void OnToolActivate(Tool tool) { }

        public virtual void OnToolDeactivate(Tool tool) { }
    }

    public class ToolConstraintAxis : ToolConstraint
    {
		private bool disableXAxis;
		private bool disableYAxis;
		private bool disableZAxis;

        public ToolConstraintAxis(bool disableXAxis, bool disableYAxis, bool disableZAxis)
        {
            this.disableXAxis = disableXAxis;
            this.disableYAxis = disableYAxis;
            this.disableZAxis = disableZAxis;
        }

        /// <summary>
        /// Disabled axes take the tool's LastCurrentPoint value. Example: with Z disabled and last
        /// point (1,2,5), point (3,4,0) becomes (3,4,5).
        /// </summary>
        public override bool ConstrainPoint(Tool tool, ref Vector3 point)
        {
            if (point != null)
			{
				if (this.disableXAxis)
					point.x = tool.LastCurrentPoint.x;
				if (this.disableYAxis)
					point.y = tool.LastCurrentPoint.y;
				if (this.disableZAxis)
					point.z = tool.LastCurrentPoint.z;
			}
            // Reports true whenever any axis is disabled, even for a null point.
            return (this.disableXAxis || this.disableYAxis || this.disableZAxis);
        }
        public void Reset(bool disableX, bool disableY, bool disableZ)
        { 
            this.disableXAxis = disableX;
            this.disableYAxis = disableY;
            this.disableZAxis = disableZ;
        }
    }

    public class ToolConstraintDropLevel : ToolConstraint
    {
        bool bottomLevel = false; //true means drop to bottom, false means drop to top 

        public ToolConstraintDropLevel(bool bottomLevel)
        {
            this.bottomLevel = bottomLevel;
        }

        /// <summary>
        /// Sets z to the foil's drop level at x and y, with bottomLevel choosing which level. A
        /// missing foil or a null point leaves the point unchanged and returns false.
        /// </summary>
        public override bool ConstrainPoint(Tool tool, ref Vector3 point)
        {
			if (point != null)
			{
				if (tool.Foil != null)
				{
					point.z = tool.Foil.GetDropLevel(point.x, point.y, bottomLevel);
					return true;
				}
			}
            return false;
        }
    }

    public class ToolConstraintFixedLevel : ToolConstraint
    {
        double fixedLevel = 0.0;

        public ToolConstraintFixedLevel(double fixedLevel)
        {
            this.fixedLevel = fixedLevel;
        }

        public override bool ConstrainPoint(Tool tool, ref Vector3 point)
        {
			if (point != null && tool.Foil != null)
			{
				// The offset is added to the default drop level; for example, level 10 and
				// fixedLevel 2.5 give z 12.5.
				point.z = tool.Foil.GetDropLevel(point.x, point.y) + fixedLevel;
				return true;
			}
            return false;
        }
    }

    public class ToolConstraintLine : ToolConstraint
    {
        private Line3 line = null;
        private bool infiniteLine = false;

        public ToolConstraintLine(Line3 constraintLine, bool constraintInfiniteLine)
        {
            if (constraintLine == null)
            {
                throw new BaseArgumentNullException("TOOL_CONSTRAINT_CONSTRAINTLINE");
            }
            this.line = constraintLine;
            this.infiniteLine = constraintInfiniteLine;
        }

        public override bool ConstrainPoint(Tool tool, ref Vector3 point)
        {
			if (point != null)
			{
                // The caller's reference is replaced by the projected point rather than edited in
                // place.
                Vector3 val = line.Project(point);
                point = val;

				if(!this.infiniteLine)
				{
					// For a segment, a point projecting outside it snaps to the nearer endpoint,
					// with p2 winning a tie. The endpoint is copied so later edits to the point do
					// not touch the line.
					if(!line.OnLineSegment(point))
					{
						if(point.GetDistanceTo(this.line.p1)<point.GetDistanceTo(this.line.p2))
							point = new Vector3(this.line.p1);
						else
							point = new Vector3(this.line.p2);
					}
				}
				return true;
			}
			return false;
        }
    }

    public class ToolConstraintPlane : ToolConstraint
    {
        private Plane plane = null;

        public ToolConstraintPlane(Plane plane)
        {
            this.plane = plane;
        }

        public override bool ConstrainPoint(Tool tool, ref Vector3 point)
        {
            if (point != null)
			{
				// Needs a ViewMapGeo to cast the view ray through the current pixel; without one
				// no constraint applies.
				ViewMapGeo viewMapGeo = tool.CurrentViewMap as ViewMapGeo;
				if (viewMapGeo == null) return false;
				Ray viewRay = viewMapGeo.GetViewRay(tool.CurrentPixPoint);

				if (viewRay != null && plane != null)
				{
					//try inplane-intersection
					IntersectionResult result = plane.Intersection(viewRay);
					if (result.IsIntersecting)
					{
						//result should be a point, otherwise the line has the same direction as the plane
						if (result.Intersection3 != null)
						{
							point.CopyValuesFrom(result.Intersection3);
							return true;
						}
					}

					// Fallback when the ray yields no single point: the point is projected onto
					// the line shared by the constraint plane and the view-facing plane through
					// pointInPlane.
					Vector3 pointInPlane = plane.GetPointInPlane();
					//try intersection with the plane orthogonal to the view direction
					IntersectionResult result2 = new Plane(viewRay.direction, pointInPlane).Intersection(plane);
					if(result2.IsIntersecting)
					{
						if(result2.IntersectionLine != null)
						{
							point = result2.IntersectionLine.Project(point);
							return true;
						}
					}
				}
			}
			return false;
        }
    }

    public class ToolConstraintStack
    {
        protected Brivelin.CyCore.Collections.ToolConstraintCollStack toolConstraintCollStack;

        public ToolConstraintStack()
        {
            this.toolConstraintCollStack = new Collections.ToolConstraintCollStack();
        }

        public ToolConstraint Peek()
        {
            // Returns null instead of touching an empty collection; Pop does the same.
            if (IsEmpty) return null;
            return toolConstraintCollStack.Peek();
        }

        public ToolConstraint Peek(Type constraintType)
        {
            // Returns the first entry, in the collection's enumeration order, whose type is
            // constraintType or derives from it; null when none match.
            foreach (ToolConstraint toolConstraint in toolConstraintCollStack)
            {
				if(toolConstraint!=null)
				{
					Type type = toolConstraint.GetType();
					if(type==constraintType)
						return toolConstraint;
					else if(type.IsSubclassOf(constraintType))
						return toolConstraint;
				}

            }
            return null;
        }

        public ToolConstraint Pop()
        {
            if (IsEmpty) return null;
            return toolConstraintCollStack.Pop();
        }

        public void Push(ToolConstraint toolConstraint)
        {
            toolConstraintCollStack.Push(toolConstraint);
        }

        public bool ConstrainPoint(Tool tool, ref Vector3 point)
        {
            // An empty stack leaves the point untouched and reports no constraint.
            if (IsEmpty)
                return false;

            if(toolConstraintCollStack.Count>1)
            {
                bool ret = false;

                // Works on a copy so each constraint sees the previous one's output. The final
                // values are then written back, and the caller's object keeps its identity when it
                // was non-null.
                Vector3 temp = point != null ? new Vector3(point) : null;
                foreach (ToolConstraint toolConstraint in toolConstraintCollStack)
                {
					if(toolConstraint!=null)
					{
						// Any single success makes the whole call report true.
						if(toolConstraint.ConstrainPoint(tool, ref temp))
							ret = true;
					}
                   
                }
                if (point != null)
                    point.CopyValuesFrom(temp);
                else
                    point = temp;
                return ret;
            }
            else
            {
                // A single constraint acts directly on the caller's reference, so it may replace
                // it.
                ToolConstraint toolConstraint = this.Peek();

                if (toolConstraint != null)
                    return toolConstraint.ConstrainPoint(tool, ref point);
            }

            return false;
        }

        public void OnToolActivate(Tool tool)
        {
            foreach(ToolConstraint toolConstraint in toolConstraintCollStack)
            {
				if(toolConstraint!=null)
					toolConstraint.OnToolActivate(tool);
            }
        }

        public void OnToolDeactivate(Tool tool)
        {
            foreach (ToolConstraint toolConstraint in toolConstraintCollStack)
            {
				if(toolConstraint!=null)
					toolConstraint.OnToolDeactivate(tool);
            }
        }

        public void Clear()
        {
            // Pops one entry at a time until empty; popped entries are discarded without calling
            // OnToolDeactivate.
            while (!this.IsEmpty)
            {
                ToolConstraint c = this.Pop();
            }
        }

        public bool IsEmpty
        {
            get { return toolConstraintCollStack.Count == 0;}
        }
    }
}
