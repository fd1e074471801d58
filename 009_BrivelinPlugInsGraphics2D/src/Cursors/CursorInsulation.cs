/*
 * Draws the live preview of an insulation line while a rectangle tool or an insulation-line tool
 * is collecting points in a 2D view. Draw works out a base line from the tool's points and the
 * cursor position. It asks a V2DDeviationLine for the 2D segments of the styled insulation, lifts
 * them into 3D and hands them to the base cursor, then draws a small crosshair at the cursor.
 * LineProperties and DeviationLineStyle build a new object on every access, so the height set
 * during one preview stays in a local object.
 */
using System;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Graphics2D;
using System.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore;
using Brivelin.CyGUI.Drawing;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using static Brivelin.CyCore.Application;
using Brivelin.PlugIns.Graphics2D.Tools;

namespace Brivelin.PlugIns.Graphics2D.Cursors
{
    public class CursorInsulation : Cursor
    {
        public CursorInsulation(Tool Tool)
            : base(Tool)
        {
            this.drawFlags = 0;
        }

        private Line2DProperties LineProperties
        {
            get
            {
                Line2DProperties line2DProperties;
                // Each call returns the result of Clone or a newly built object, never the stored
                // properties themselves, so Draw may set DeviationHeight on what it gets.
                line2DProperties = BaseProps.FindBaseProperties(typeof(BaseLine), 1) as Line2DProperties;
                if (line2DProperties != null)
                {
                    return line2DProperties.Clone() as Line2DProperties;
                }
                return new Line2DProperties(System.Type.GetType(A.UN.L(1)), 1);
            }
        }

        private GDIDeviationLineStyle DeviationLineStyle
        {
            get
            {
                // The style is chosen by the pen style of the line properties and cloned, because
                // Draw rescales it with CalculateScale for each preview's height.
                return (DrawUtil.GdiDeviationLineStyleList.GetGDIDeviationStyle(LineProperties.LineProps.PenStyle).Clone() as GDIDeviationLineStyle);
            }
        }
        
        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
          
            try
            {
                // Only 2D view maps are handled; any other map draws nothing, not even the
                // crosshair.
                if (!(viewMap is ViewMap2D))
                {
                    return;
                }

                {
                    GDIDeviationLineStyle param = this.DeviationLineStyle;
                    Line2DProperties prop = this.LineProperties;
                    // The cursor position is converted to device coordinates first, because the
                    // crosshair at the end is centered on it.
                    Point p1 = (viewMap as IViewMap).WCtoDC(point);
                    // Lines from the previous preview are dropped before the new ones are added,
                    // so they do not pile up across calls.
                    this.Lines3DClear();
                    Line3 param2 = null;
                    if (this.Tool as ToolRectangle != null)
                    {
                        ToolRectangle tr = this.Tool as ToolRectangle;
                        if (tr != null && tr.Count > 0)
                        {
                            ToolRectangle.RectType rt = tr.Type;

                            switch (rt)
                            {
                                // Only the two-point rectangle mode has a preview. With one point
                                // placed, the base line runs from the start point to the cursor.
                                // With two points placed, the line is fixed between them and the
                                // cursor's distance from it becomes the height. Other rectangle
                                // types and other counts leave param2 null, which leaves only the
                                // crosshair.
                                case ToolRectangle.RectType.TwoPoints:
                                    if (tr.Count == 1)
                                    {
                                        param2 = new Line3(tr.StartPoint, point);
                                    }
                                    if (tr.Count == 2)
                                    {
                                        param2 = new Line3(tr.StartPoint, tr.Points[1]);
                                        // For example, a cursor 5 units away from the fixed line
                                        // gives a preview height of 5.
                                        prop.DeviationHeight = param2.GetDistanceTo(point);
                                    }
                                    break;
                            }
                        }
                    }
                    else if (this.Tool as InsulationLineTool != null)
                    {
                        InsulationLineTool tr = this.Tool as InsulationLineTool;
                        if (tr.Count > 0)
                        {
                            // This tool follows its own CurrentPoint, not the point passed to
                            // Draw.
                            param2 = new Line3(tr.StartPoint, this.Tool.CurrentPoint);
                        }
                    }
                    
                    {
                        double tempHeight = prop.DeviationHeight;
                        // hier kommt jetzt eine Linie von w3d nach 2d dann 3d danach gerendert mit v2d
                        if (param2 != null)
                        {
                            // The style is scaled to the current height before the deviation line
                            // is built from it.
                            param.CalculateScale(prop.DeviationHeight);
                            V2DDeviationLine V2DObject1 = new V2DDeviationLine(
                                 new Line2(param2),
                                 prop.LineProps,
                                  param,
                                  V2DObjectBehaviorFlags.None);
                            V2DObject1.Visible = true;
                            
                            Line2List theLines;
                            theLines = V2DObject1.GetLines();
                            // The 2D segments are first copied into a Line3List and only then
                            // added to the cursor, in two separate passes.
                            if (theLines != null)
                            {
                                Line3List theLines3D = new Line3List();
                                using (ILine2Enumerator enumer = theLines.GetEnumerator())
                                {
                                    Line2 theLine;
                                    while (enumer.MoveNext())
                                    {
                                        theLine = enumer.Current;
                                        int index = theLines3D.Add(new Line3(theLine));
                                    }
                                }
                                using (var enumer = theLines3D.GetEnumerator())
                                {
                                    while (enumer.MoveNext())
                                    {
                                        Line3 theLine = enumer.Current;
                                        this.Lines3DAddLine(theLine);
                                    }
                                }
                            }
                        }
                    }

                    // The base class receives the collected 3D lines and the zero vector instead
                    // of the cursor point. The crosshair is drawn afterwards.
                    base.Draw(graphics, viewMap, Vector3.zeroVector);
                    using (Cursor.GdiXorDrawing xorGraphic = new Cursor.GdiXorDrawing(graphics, this.lineWidth, this.lineColor))
                    {
                        // This is a 20-pixel cross: for a cursor at device point (100, 50) the
                        // vertical stroke runs from (100, 40) to (100, 60), and the horizontal one
                        // from (90, 50) to (110, 50).
                        Point p = new Point(p1.X, p1.Y - 10);
                        Point p2 = new Point(p1.X, p1.Y + 10);
                        xorGraphic.DrawLine(p, p2);
                        p.X = p1.X - 10;
                        p.Y = p1.Y;
                        p2.X = p1.X + 10;
                        p2.Y = p1.Y;
                        xorGraphic.DrawLine(p, p2);
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Failures are logged with their stack trace and swallowed, so exceptions from the
                // preview do not reach the caller of Draw.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }

        }
    }
}
