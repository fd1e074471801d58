/*
 * Drives a two-click tool for a SuperBarElement that first fixes a reference plane in non-2D
 * views. numberOfPoints counts this tool's clicks apart from the base Count. After the second
 * point the bar is inserted and attached to the active PSI detail element, and its super
 * properties are copied back into props. ResetTool then clears the points and the plane, so each
 * bar starts over with plane selection. Any exception during a click is logged and cancels the
 * tool.
 */
using Brivelin.PrilaZo;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Elements;

using DortaRo.Elements.BarTools;
using DortaRo.Elements.BarElements;

using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
    public class SuperBarToolPlane2P : BarToolBase
    {
        /// <summary>
        /// Element 0 is the SuperElement3DProperties given to InsertBar and refreshed from each
        /// inserted bar.
        /// </summary>
        BasePropertiesCollList props = new BasePropertiesCollList();

        /// <summary>
        /// Counts clicks for the current bar. ResetTool sets it to zero, and GetPlaneNextStep may
        /// change it while the plane is being set.
        /// </summary>
        private int numberOfPoints = 0;

        public SuperBarToolPlane2P(Document doc, BFoil foil, string undoText, Cursor cursor, Tool.ExclusiveMode exclusiveMode, BarBaseProperties barProps)
            : base(doc, foil, undoText, cursor, exclusiveMode, barProps)
        {
            // Starts from a cleared state, with no points, no plane and no edge.
            ResetTool();
            SuperElement3DProperties superBarProps = Application.BaseProps.FindBaseProperties(typeof(SuperBarElement),
                 0, typeof(SuperElement3DProperties)) as SuperElement3DProperties;
            if (superBarProps == null)
            {
                superBarProps = new SuperElement3DProperties(typeof(SuperBarElement), 0);
            }
            props.Add(superBarProps);
        }

        public override Tool.Result OnKeyDown(object sender, System.Windows.Forms.KeyEventArgs e, IViewMapGeo viewMap)
        {
            return base.OnKeyDown(sender, e, viewMap);
        }

        public override void SetStatusbarText()
        {
            base.SetStatusbarText();
            // With no plane yet, a 2D view asks for the first point directly, and any other view
            // asks for a reference plane.
            if (referencePlane == null)
            {
                if (CurrentViewMap is ViewMap2D)
                {
                    Application.StatusbarText = ResourceHelper.GetString("Main.InsertFirstPoint");
                }
                else
                {
                    Application.StatusbarText = ResourceHelper.GetString("BarTool.SelectRefPlane");
                }
                return;
            }

            if (numberOfPoints == 0)
            {
                Application.StatusbarText = ResourceHelper.GetString("Main.InsertFirstPoint");
            }
            if (numberOfPoints == 1)
            {
                Application.StatusbarText = ResourceHelper.GetString("Main.InsertSecondPoint");
            }
        }

        protected override Tool.Result TransferPoint(Vector3 point)
        {
            try
            {
                // The counter is raised before the base call, so the rest of this method sees the
                // click already counted.
                numberOfPoints++;
                Tool.Result result = base.TransferPoint(point);

                // With no plane yet, this click defines the plane. GetPlaneNextStep receives the
                // counter by reference and may adjust it before the checks below.
                if (Referenceplane == null)
                {
                    SetReferencePlane(point);
                    UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.Hide;
                    UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.ShowMouse;

                    GetPlaneNextStep(ref numberOfPoints);
                }

                if (numberOfPoints == 1)
                {
                    // Refreshes targetPoint from the current view map before copying it into P1.
                    SetTargetPoint(this.CurrentViewMap as ViewMapGeo);
                    P1 = new Vector3(this.targetPoint);
                    System.Diagnostics.Trace.WriteLine("BarTool.p1" + P1);

                    UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.Hide;
                    UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.ShowMouse | 
                        DortaRo.Common.Tools.Cursor3dUniversalFlags.Show1P | DortaRo.Common.Tools.Cursor3dUniversalFlags.ShowLastTransferedPoint;
                }
                else if (numberOfPoints > 1)
                {
                    // Second point: stores P2, inserts the bar, copies its super properties back,
                    // selects it, then resets so the next bar starts from plane selection.
                    SetTargetPoint(this.CurrentViewMap as ViewMapGeo);
                    P2 = new Vector3(this.targetPoint);
                    SuperBarElement aec = InsertBar(true, props) as SuperBarElement;
                    if (aec != null)
                    {
                        aec.SuperProps.CopyValuesTo(props[0] as SuperElement3DProperties);
                    }
                    PsiTherm3D.SelectLastInserted();
                    return ResetTool();
                }
                return Tool.Result.Running;
            }
            catch(System.Exception e)
            {
                // Logs only the stack trace and returns Cancel, so any error ends the tool.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return Tool.Result.Cancel;
            }
        }

        protected override BarBaseElement NewBarElement(Matrix34 barEleMat, BarBaseProperties currProps)
        {
            return new SuperBarElement(Document, barEleMat, AxisLength, currProps);
        }

        protected override void OnBeforeInsertToDocument(AECElement aec)
        {
            // add to detail element
            PsiDetail3DElement detail3D = PsiTherm3D.GetActivePsiDetail3DElement();
            if (detail3D != null)
            {
                int index = detail3D.AddChildElement(aec, false);
            }
        }

        protected override void OnAfterInsertToDocument(AECElement aec)
        {
        }

        /// <summary>
        /// Clears P1 to P3, the target, the counter and the polygon, leaves the cursor flags at
        /// Show, drops the plane and edge, and reports Running.
        /// </summary>
        private Tool.Result ResetTool()
        {
            P1 = null;
            P2 = null;
            P3 = null;
            TargetPoint = null;

            numberOfPoints = 0;
            Poly.Points.Clear();
            UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.Hide;
            UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.Show;

            Referenceplane = null;
            RefEdge = null;
            return Tool.Result.Running;
        }
    }
}
