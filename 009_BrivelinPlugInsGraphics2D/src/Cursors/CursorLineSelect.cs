/*
 * Highlights selected geometry while a ToolLineNestable is active. Callers fill a mixed object
 * list through the Add methods, and Draw turns the entries into cursor lines according to their
 * runtime type. Line3, TargetLine and BaseLine entries become red lines when the line flag is set.
 * Triangle3List entries become triangle outlines when the plane flag is set. Entries stay in the
 * list until a Clear method removes them by type, or ClearObjects removes them all; Draw only
 * reads the list.
 */
using System;
using System.Collections.Generic;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using System.Drawing;
using System.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyNcStruct.Lib3D;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.Graphics2D.Tools;
using Brivelin.CyMath.Collections;

namespace Brivelin.PlugIns.Graphics2D.Cursors
{
    /// <summary>
    /// These are bit flags: each member is a distinct power of two, so they combine with |. For
    /// example, line | plane is 0x18 and turns on both kinds of drawing in Draw.
    /// </summary>
    [Flags]
    public enum CursorLineSelectFlags:int
    {
        boxed = 0x1,
        boxArrow = 0x2,
        boxPlane = 0x4,
        line = 0x8,
        plane = 0x10
    }

    public class CursorLineSelect : Cursor
    {
        /// <summary>
        /// Starts with only line drawing enabled; planes are drawn only after cursorFlags sets the
        /// plane bit.
        /// </summary>
        private CursorLineSelectFlags flags = CursorLineSelectFlags.line;
        
        /// <summary>
        /// Holds entries of mixed types in insertion order. No Add method checks for duplicates, so
        /// an object added twice is handed to the cursor twice.
        /// </summary>
        public System.Collections.ArrayList theObjects = new System.Collections.ArrayList();

        public CursorLineSelect(Brivelin.CyCore.Tools.Tool tool)
            : base(tool)
        {
            
        }

        public override void Draw(System.Drawing.Graphics graphics, Brivelin.CyCore.IViewMapGeo viewMap, Brivelin.CyMath.Vector3 point)
        {
            try
            {
                   
                this.Lines3DClear();
                // For other tools nothing is highlighted, but the lines are still cleared and the
                // base class still draws.
                if (this.Tool as Brivelin.PlugIns.Graphics2D.Tools.ToolLineNestable != null)
                {
                    // The width is a field, so it stays 2 after this call.
                    lineWidth = 2;

                    // All three line passes test the same line bit, so they switch on and off
                    // together, and each of them sets the color to red.
                    if ((this.flags & CursorLineSelectFlags.line) != 0)
                        drawLineSelectedObjects();

                    if ((this.flags & CursorLineSelectFlags.line) != 0)
                        drawLineOverDependency();

                    if ((this.flags & CursorLineSelectFlags.line) != 0)
                        drawSelectedObjects();

                    // Plane outlines use whatever lineColor holds, which is red only if a line
                    // pass ran in this call or an earlier one.
                    if ((this.flags & CursorLineSelectFlags.plane) != 0)
                        drawPlaneSelectedObjects();
                }
                // The base class receives all lines collected by the passes above.
                base.Draw(graphics, viewMap, new Vector3());
            }
            catch (Exception e)
            {

                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        private void drawPlaneSelectedObjects()
        {
            try
            {
                // Only Triangle3List entries are drawn here, each one as a set of triangle
                // outlines.
                IEnumerator enu = this.theObjects.GetEnumerator();
                while (enu.MoveNext())
                {
                    if (enu.Current is Triangle3List)
                    {
                        Triangle3List thePlane = enu.Current as Triangle3List;                            
                        drawPlane(thePlane);
                    }
                }  
            }
            catch (System.Exception e)
            {
                Logging.Log(this, "drawPlaneSelectedObjects: Fehler", e, LoggingType.Error);
            }            
        }

        private void drawLineSelectedObjects()
        {
            try
            {                
                this.lineColor = System.Drawing.Color.Red;
                IEnumerator enu = this.theObjects.GetEnumerator();
                while (enu.MoveNext())
                {
                    if (enu.Current is Line3)
                    {
                        Line3 theLine = enu.Current as Line3;

                        
                        this.Lines3DAddLine(theLine);
                    }
                }           
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        private void drawLineOverDependency()        
        {
            try
            {
                this.lineColor = System.Drawing.Color.Red;
                IEnumerator enu = this.theObjects.GetEnumerator();
                while (enu.MoveNext())
                {
                    // A TargetLine is drawn as a straight line from its BaseLine's start point to
                    // its end point.
                    if (enu.Current is Brivelin.PlugIns.Graphics2D.Cursors.TargetLine)
                    {
                        Brivelin.PlugIns.Graphics2D.Cursors.TargetLine theLine = enu.Current as Brivelin.PlugIns.Graphics2D.Cursors.TargetLine;
                        BaseLine theBaseLine = theLine.Line;
                        Line3 theLine3 = new Line3(theBaseLine.StartPoint, theBaseLine.EndPoint);
                        
                        this.Lines3DAddLine(theLine3);
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        private void drawSelectedObjects()
        {
            try
            {
                this.lineColor = System.Drawing.Color.Red;
                IEnumerator enu = this.theObjects.GetEnumerator();

                while (enu.MoveNext())
                {
                    // An entry stored by AddBaseLine is drawn from its start point to its end
                    // point, the same way as a TargetLine but without the wrapper.
                    if (enu.Current is Brivelin.CyCore.Graphics2D.BaseLine)
                    {
                        BaseLine theBaseLine = enu.Current as BaseLine;
                        this.Lines3DAddLine(new Line3(theBaseLine.StartPoint, theBaseLine.EndPoint));
                    }
                }
                return;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        private void drawPlane(Triangle3List theBox)
        {
            try
            {
                if (theBox != null)
                {
                    using (ITriangle3Enumerator enumer = theBox.GetEnumerator())
                    {
                        while (enumer.MoveNext())
                        {
                            Triangle3 theTriangle = enumer.Current;

                            // Triangles with the first or second corner at the origin, or with
                            // equal second and third corners, are skipped. For example, a triangle
                            // with p2 = p3 = (1, 2, 0) draws nothing.
                            Vector3 tp = new Vector3(0, 0, 0);
                            
                            if (theTriangle.p1 == tp || theTriangle.p2 == tp || theTriangle.p2 == theTriangle.p3)
                                continue;
                             
                            // Each remaining triangle becomes a three-point Poly3 that is handed
                            // to the cursor as a polygon outline.
                            Poly3 p3 = new Poly3();
                            p3.Points.Add(theTriangle.p1);
                            int p4 = p3.Points.Add(theTriangle.p2);
                            int p5 = p3.Points.Add(theTriangle.p3);

                            this.Lines3DAddPoly(p3);
                        }
                    }
                    

                }
            }
            catch (Exception e)
            {
                Logging.Log(this, "drawBoxFromBaseLine", e, LoggingType.Error);
            }
        }

        public void ClearObjects()
        {
            // Removes every entry of every type, including RayXYZ axes, which no typed Clear
            // method removes.
            this.theObjects.Clear();
        }

        private void RemoveSelectionsByType(Type type)
        {
            // Matches are gathered first and removed in a second pass, because removing from the
            // ArrayList while enumerating it makes the enumerator throw.
            ArrayList theSelection = new ArrayList();
            IEnumerator ie = this.theObjects.GetEnumerator();
            while (ie.MoveNext())
            {
                object theObject = ie.Current;
                Type theType = theObject.GetType();
                // An entry matches when its runtime type is exactly the given type or derives from
                // it, so ClearBaseLines also removes objects of classes derived from BaseLine.
                if (!theType.Equals(type))
                {
                    if (!theType.IsSubclassOf(type))
                    {
                        continue;
                    }
                }
                theSelection.Add(theObject);
            }
            ie = theSelection.GetEnumerator();
            while (ie.MoveNext())
            {
                object theObject = ie.Current;
                // Remove deletes one equal entry per call; since every matching occurrence was
                // collected, duplicates are all removed.
                this.theObjects.Remove(theObject);
            }
        }

        public void ClearTargetLines()
        {
            this.RemoveSelectionsByType(typeof(Brivelin.PlugIns.Graphics2D.Cursors.TargetLine));
        }
        
        public void ClearLines()
        {
            this.RemoveSelectionsByType(typeof(Brivelin.CyMath.Geo3D.Line3));
        }

        public void ClearSystemNodes()
        {
            // Removes the Vector3 entries stored by AddSystemNode.
            this.RemoveSelectionsByType(typeof(Vector3));
        }

        public void ClearBaseLines()
        {
            this.RemoveSelectionsByType(typeof(Brivelin.CyCore.Graphics2D.BaseLine));
        }

        public void ClearPlanes()
        {
            this.RemoveSelectionsByType(typeof(Triangle3List));
        }

        public void ClearPlanePNs()
        {
            // Removes the PlanePN entries stored by AddHipBirdMouthPlane.
            this.RemoveSelectionsByType(typeof(Brivelin.CyMath.PlanePN));
        }

        
        public void AddLine(Line3 line)
        {
            int index1 = this.theObjects.Add(line);
            return;
        }

        public void AddBaseLine(BaseLine line)
        {
            int index1 = this.theObjects.Add(line);
        }

        /// <summary>
        /// Draw has no branch for Vector3, so nodes are kept in the list but not drawn.
        /// </summary>
        public void AddSystemNode(Vector3 node)
        {
            int index1 = this.theObjects.Add(node);
            return;
        }
        
        public void AddTargetLine(Brivelin.PlugIns.Graphics2D.Cursors.TargetLine tLine)
        {
            int index1 = this.theObjects.Add(tLine);
            return;
        }

        
        public void AddPlane(Triangle3List triList)
        {
            this.theObjects.Add(triList);
        }

        /// <summary>
        /// The plane is stored for ClearPlanePNs to remove; Draw has no branch for PlanePN entries.
        /// </summary>
        public void AddHipBirdMouthPlane(PlanePN pl1)
        {
            int index1 = this.theObjects.Add(pl1);

        }

        
        /// <summary>
        /// Axes are stored but not drawn by Draw, and only ClearObjects removes them.
        /// </summary>
        public void AddSystemAxis(RayXYZ axis)
        {
            theObjects.Add(axis);
        }

        /// <summary>
        /// Callers use this to choose which kinds of entries Draw highlights; the setter accepts
        /// any combination of bits.
        /// </summary>
        public CursorLineSelectFlags cursorFlags
        {
            get { return this.flags; }
            set { this.flags = value; }
        }
    }
}
