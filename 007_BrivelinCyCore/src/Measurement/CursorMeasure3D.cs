/*
 * Shows a live 3D measurement preview for a MeasureTool3D through a single group node that the
 * cursor owns. On each Draw3D call the node's measurements are cleared and one Measurement3D is
 * rebuilt. In edge mode it comes from the last snapped line; otherwise it runs from the cursor to
 * itself or from the tool's P1 to the cursor. The node is then handed to the 3D view.
 */
using System;


using System.Drawing.Drawing2D;

using Brivelin.CyMath;
using Brivelin.PrilaZo;

using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.Geo2D;

using Brivelin.MeltaBex.Public;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Cursors;
namespace Brivelin.CyCore.Measurement
{
    public class CursorMeasure3D : Cursor
    {
        public CursorMeasure3D(Tool tool) : base(tool)
        {
            // The node is created once and reused on every Draw3D call.
            visuObject = SceneManager.CreateGroupNode();
            visuObject.LockDispose = true; // Lock till the cursor is refreshed

        }
        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
            ViewMap3D viewMap3D = viewMap as ViewMap3D;
            if (viewMap3D == null) return;

            MeasureTool3D mt = Tool as MeasureTool3D;
            if (mt == null) return;


            if (viewMap.ViewMan != mt.StartViewMan) return; // Check if we are in the same ViewMan  
            if (visuObject == null) return;

            // Clear
            visuObject.Measures.Clear();

            if (mt.EdgeMode)
            {
                SnapInfo si = mt.LastSnapInfo;
                if (si != null)
                {
                    if (si.Count > 0)
                    {
                        // Only the first Line-type snap with a world line is used; the loop breaks
                        // after adding it.
                        for (int i = 0; i < si.Count; i++)
                        {
                            if (si[i].Type == SnapData.SnapType.Line)
                            {
                                if (si[i].SnapLineWC != null)
                                {
                                    Measurement3D md = new Measurement3D();
                                    md.Node1 = visuObject; md.Node2 = visuObject;
                                    // The factor is the presentation value of 1.0 in the second
                                    // configured unit.
                                    md.Label = ""; md.Factor = GlobalConfig.Units[1].GetPresentationValue(1.0);
                                    md.Position1.CopyValuesFrom(si[i].SnapLineWC.p1);
                                    md.Position2.CopyValuesFrom(si[i].SnapLineWC.p2);
                                    visuObject.Measures.Add(md);
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            else if (mt.Count == 0)
            {
                // With no point fixed yet, the preview has zero length, placed at the cursor.
                Measurement3D md = new Measurement3D();
                md.Node1 = visuObject; md.Node2 = visuObject;
                md.Label = ""; md.Factor = GlobalConfig.Units[1].GetPresentationValue(1.0);
                md.Position1.CopyValuesFrom(point);
                md.Position2.CopyValuesFrom(point);
                visuObject.Measures.Add(md);
            }
            else
            {
                Measurement3D md = new Measurement3D();
                md.Node1 = visuObject; md.Node2 = visuObject;
                md.Label = ""; md.Factor = GlobalConfig.Units[1].GetPresentationValue(1.0);
                md.Position1.CopyValuesFrom(mt.P1);
                md.Position2.CopyValuesFrom(point);
                visuObject.Measures.Add(md);
            }

            // Send to WorkView
            viewMap3D.AddVisuObject(visuObject);

        }

    }
}
