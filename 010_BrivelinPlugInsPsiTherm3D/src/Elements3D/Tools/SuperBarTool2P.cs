/*
 * Drives a tool that places a SuperBarElement from two clicks and keeps running, so bars can be
 * drawn one after another. The super properties are looked up once and kept in props, which is
 * handed to InsertBar for each bar. Each new bar is attached to the active PSI detail element
 * before it is inserted. After insertion, the bar's super properties are copied back into props
 * and it becomes the selection. In top view, SetTargetPoint builds a horizontal reference plane at
 * the cursor.
 */
using Brivelin.PrilaZo;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Cursors;
using Brivelin.CyMath;
using Brivelin.CyCore.Collections;
using Brivelin.CyAEC.Elements;

using DortaRo.Elements.BarElements;
using DortaRo.Elements.BarTools;

using Brivelin.PlugIns.PsiTherm3D.Elements3D.Superelements;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Tools
{
    public class SuperBarTool2P : BarToolBase
    {
        /// <summary>
        /// Element 0 holds the SuperElement3DProperties that InsertBar receives and that
        /// TransferPoint updates after each bar.
        /// </summary>
        BasePropertiesCollList props = new BasePropertiesCollList();
        public SuperBarTool2P(Document doc, BFoil foil, string undoText, Cursor cursor, Tool.ExclusiveMode exclusiveMode, BarBaseProperties barProps)
            : base(doc, foil, undoText, cursor, exclusiveMode, barProps)
        {
            // The second assignment replaces the first, so the flags end as ShowMouse only.
            UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.Hide;
            UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.ShowMouse;

            // Looks up the stored SuperBarElement properties at index 0 and falls back to new
            // defaults when none are found.
            SuperElement3DProperties superBarProps = Application.BaseProps.FindBaseProperties(typeof(SuperBarElement),
                 0, typeof(SuperElement3DProperties)) as SuperElement3DProperties;
            if (superBarProps == null)
            {
                superBarProps = new SuperElement3DProperties(typeof(SuperBarElement), 0);
            }
            props.Add(superBarProps);
        }

        public override void Menu_CancelClick(object sender, System.EventArgs e)
        {
            // Refreshes all views, then pops this tool off the tool stack with a Cancel result.
            UpdateAllViews(ViewUpdateReason.Other);
            Tool lastTool = document.ToolStack.Pop(Tool.Result.Cancel);
        }
        protected override BarBaseElement NewBarElement(Matrix34 barEleMat, BarBaseProperties currProps)
        {
            return new SuperBarElement(Document, barEleMat, AxisLength, currProps);
        }

        protected override void OnBeforeInsertToDocument(AECElement aec)
        {
            // add to detail element
            PsiDetail3DElement detail3D = PsiTherm3D.GetActivePsiDetail3DElement();
            // Without an active detail element, the bar is inserted with no parent.
            if (detail3D != null)
            {
                int index = detail3D.AddChildElement(aec, false);
            }
        }

        protected override void OnAfterInsertToDocument(AECElement aec)
        {
        }

        public override void SetTargetPoint(IViewMapGeo viewMap)
        {
            // In top view, the reference plane passes through the cursor's x and y at the working
            // plane's height, with normal +Z. Example: cursor (3,5) and plane height 2 give origin
            // (3,5,2). It is set before the base call so that call runs with it.
            if (CurrentViewMap.ViewMan is ViewManTopView)
            {
                ReferenceplaneMatrix = Matrix34.Translation(currentPoint.x, currentPoint.y, foil.WorkingPlane.PlanePoint.z);
                ReferenceplaneMatrixInvers = Matrix34.Invert(ReferenceplaneMatrix);
                referencePlane = new PlanePN(ReferenceplaneMatrix.Origin, ReferenceplaneMatrix.MultNormalNotNormalize(Vector3.unitZ));

            }
            else
            {
                // Other views clear the plane and leave the choice to the base logic.
                referencePlane = null;
            }
            base.SetTargetPoint(viewMap);
        }

        protected override Tool.Result TransferPoint(Vector3 point)
        {
            Tool.Result result = base.TransferPoint(point);

            // Count is read after the base call. One point stores P1 and switches the cursor to
            // show that first point.
            if (Count == 1)
            {
                P1 = new Vector3(this.targetPoint);

                UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.Hide;
                UniversalCursor3D.CursorFlags = DortaRo.Common.Tools.Cursor3dUniversalFlags.ShowMouse |
                    DortaRo.Common.Tools.Cursor3dUniversalFlags.Show1P | DortaRo.Common.Tools.Cursor3dUniversalFlags.ShowLastTransferedPoint;
            }
            else if (Count > 1)
            {
                // The second point stores P2 and inserts the bar. Clearing Poly afterwards makes
                // the next click start a new bar, while the tool stays Running.
                P2 = new Vector3(this.targetPoint);
                SuperBarElement aec = InsertBar(true, props) as SuperBarElement;
                if (aec != null)
                {
                    // Copies the inserted bar's super properties into props[0], so the next bar
                    // inherits them.
                    aec.SuperProps.CopyValuesTo(props[0] as SuperElement3DProperties);
                }
                PsiTherm3D.SelectLastInserted();
                Poly.Points.Clear();

                return Tool.Result.Running;
            }
            return Tool.Result.Running;
        }

        public override Tool.Result OnKeyDown(object sender, System.Windows.Forms.KeyEventArgs e, IViewMapGeo viewMap)
        {
            return base.OnKeyDown(sender, e, viewMap);
        }

        public override void SetStatusbarText()
        {
            base.SetStatusbarText();
            // Prompts only for the first and second points. Any other Count keeps the base text.
            if (Count == 0)
            {
                Application.StatusbarText = ResourceHelper.GetString("Main.InsertFirstPoint");
            }
            else if (Count == 1)
            {
                Application.StatusbarText = ResourceHelper.GetString("Main.InsertSecondPoint");
            }
        }
    }
}
