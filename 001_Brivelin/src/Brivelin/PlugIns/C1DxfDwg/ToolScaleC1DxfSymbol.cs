/*
 * Rescales a C1DxfDrawingSymbol from two picked points. The distance between the picks is the
 * measured length passed to ScaleDlg. The factor the user confirms is applied to the symbol's
 * properties relative to its geometry bounding box. The changes are made between InitializeUpdate
 * and FinalizeUpdate.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.V2D;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using A;
using C = A.KB;

namespace Brivelin.Plugins.C1DxfDwg
{
    public class ToolScaleC1DxfSymbol : ToolTwoPoints
    {
        private readonly BaseObject scaledObject;

        public ToolScaleC1DxfSymbol(BaseObject objectToScale, string undoText)
            : base(objectToScale.Document, objectToScale.Foil, undoText, null, Tool.ExclusiveMode.Exclusive)
        {
            this.restrictToWorkingPlane = false;
            this.scaledObject = objectToScale;
            this.cursor = new CursorStandard(this, CursorStandard.CursorType.RubberLine);
        }

        /// <summary>
        /// The base class collects the points; only when it reports Done, after the second pick,
        /// does the scaling run, and other results pass through unchanged.
        /// </summary>
        protected override Result TransferPoint(Vector3 point)
        {
            try
            {
                Result result = base.TransferPoint(point);
                if (result == Result.Done)
                {
                    // Picks at (0,0) and (3,4) give a measured length of 5.
                    double num = (base.CurrentPoint - base.StartPoint).Length;
                    C1DxfDrawingSymbol c1DxfDrawingSymbol = this.scaledObject as C1DxfDrawingSymbol;
                    // Any other object type ends the tool without a dialog or any change.
                    if (c1DxfDrawingSymbol == null)
                    {
                        return result;
                    }

                    ScaleDlg scaleDlg = new ScaleDlg(num);
                    if (scaleDlg.ShowDialog() != DialogResult.OK)
                    {
                        // Cancelling aborts before InitializeUpdate, so the object is left
                        // untouched.
                        return Result.Abort;
                    }

                    bool flag = this.scaledObject.InitializeUpdate();
                    SymbolProperties props = c1DxfDrawingSymbol.Props;
                    if (props != null)
                    {
                        double scalFactor = scaleDlg.ScalFactor;
                        if (c1DxfDrawingSymbol.V2DObjects != null)
                        {
                            V2DBoundingBox boundingBox = c1DxfDrawingSymbol.V2DObjects.GetBoundingBox();
                            if (!boundingBox.IsEmpty)
                            {
                                // Displayed size over geometry size, then multiplied by the
                                // factor: width 200 over a box width of 100 gives 2, and with
                                // factor 0.5 that becomes 1.
                                double num2 = props.Width / boundingBox.Width;
                                double num3 = props.Height / boundingBox.Height;
                                num2 *= scalFactor;
                                num3 *= scalFactor;
                                props.ApplyScaling(num2, num3);
                            }
                        }

                        // Raised whenever properties exist, even if the empty-box or null-geometry
                        // branches skipped scaling.
                        c1DxfDrawingSymbol.FireAppliedData(null);
                    }

                    // Paired with the flag returned by InitializeUpdate.
                    this.scaledObject.FinalizeUpdate(flag);
                }

                return result;
            }
            catch (Exception ex)
            {
                // Any exception is logged and ends the tool with Abort.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                return Result.Abort;
            }
        }
    }
}
