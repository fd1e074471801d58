/*
 * Draws a live preview of extended outlines while one of three extend-detail tools is active. Each
 * Draw rebuilds the line list from scratch. It passes the mouse point to the tool's
 * UpdateTranslation and asks the tool for an extended Poly3 per hit object; the add-point tool
 * instead supplies its single changed poly. Each result goes into Lines3D. Only 2D views with a
 * view manager are drawn, and 3D drawing does nothing.
 */
using System;
using System.Drawing;

using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.CyCore;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Collections;
namespace Brivelin.PlugIns.PsiTherm.Elements.Tools
{
    #region ExtendPsiDetailCursor
    public class ExtendPsiDetailCursor : Cursor
    {
        Vector3 f_StartPoint;
        double f_Z;
        Guid m_ID;
      

        public ExtendPsiDetailCursor(Tool Tool, Vector3 startPoint, double z)
            : base(Tool)
        {
            f_StartPoint = startPoint;
            f_Z = z;
            m_ID = Guid.NewGuid();
        }

        public Vector3 StartPoint
        {
            get
            {
                return f_StartPoint;
            }
        }


        public override void Draw(Graphics graphics, IViewMapGeo viewMap, Vector3 point)
        {
            // Cleared first so lines from the previous mouse position never linger; if no branch
            // below adds polys, the list stays empty and base.Draw is skipped.
            Lines3D.Clear();
            
            #region Check viewMap
            // Views that are not ViewMap2D, or lack a ViewMan, return here with Lines3D already
            // empty, so nothing is previewed in them.
            if (!(viewMap is ViewMap2D))
            {
                return;
            }
            if (((ViewMap2D)viewMap).ViewMan == null)
            {
                return;
            }
            #endregion
            bool drawPoly = false;

          
            #region ExtendPsiDetailTool
            if (Tool is ExtendPsiDetailTool)
            {
                ExtendPsiDetailTool detailToll = Tool as ExtendPsiDetailTool;
                if (detailToll != null && detailToll.HittedObjects!=null)
                {
                   
                    if (detailToll.ChooseRect != null)
                    {
                        // The translation has to follow the current point before TransformObject
                        // runs, so each previewed poly moves with the mouse.
                        detailToll.UpdateTranslation(point);
                       
                        #region Polys

                        IIBaseObjectEnumerator hittedObjectsEnumerator = detailToll.HittedObjects.GetEnumerator();
                        {
                            while (hittedObjectsEnumerator.MoveNext())
                            {
                                CyCore.BaseObject hittedObject = (CyCore.BaseObject)hittedObjectsEnumerator.Current;
                                Poly3 contourPoly3 = null;
                                Poly3 extenedPoly3 = null;
                                // Objects for which TransformObject returns false are skipped; the
                                // contour poly is requested too, but only the extended poly is
                                // drawn.
                                if (detailToll.TransformObject(hittedObject, ref contourPoly3, ref extenedPoly3))
                                {
                                    Lines3DAddPoly(extenedPoly3);
                                }

                            }
                        }
                        #endregion
                        drawPoly = true;
                    }
                }
            }
            #endregion
            #region ExtendPsiDetailToolPoint
            else if (Tool is ExtendPsiDetailToolPoint)
            {
                ExtendPsiDetailToolPoint detailToll = Tool as ExtendPsiDetailToolPoint;
                if (detailToll != null)
                {
                    if (detailToll.HittedObjects != null)
                    {
                        // Same flow as the branch above, but polys come from DefinePoly3Safely;
                        // nothing is previewed until both HittedObjects and ChooseRect are set.
                        if (detailToll.ChooseRect != null)
                        {

                            detailToll.UpdateTranslation(point);
                            #region Polys

                            IIBaseObjectEnumerator hittedObjectsEnumerator = detailToll.HittedObjects.GetEnumerator();
                            {
                                while (hittedObjectsEnumerator.MoveNext())
                                {
                                    CyCore.BaseObject hittedObject = (CyCore.BaseObject)hittedObjectsEnumerator.Current;
                                    Poly3 contourPoly3 = null;
                                    Poly3 extenedPoly3 = null;
                                    if (detailToll.DefinePoly3Safely(hittedObject, ref contourPoly3, ref extenedPoly3))
                                    {
                                        Lines3DAddPoly(extenedPoly3);
                                    }

                                }
                            }
                            #endregion
                            drawPoly = true;
                        }
                    }
                }
            }
            #endregion
            #region ExtendPsiDetailToolAddPoint
            else if (Tool is ExtendPsiDetailToolAddPoint)
            {
                // The is test above guarantees this cast succeeds. This tool has no hit list: it
                // draws the one ChangedPoly it holds, and nothing while that is null.
                ExtendPsiDetailToolAddPoint detailToll = Tool as ExtendPsiDetailToolAddPoint;

                if (detailToll.ChangedPoly != null)
                {
                    detailToll.UpdateTranslation(point);
                    Lines3DAddPoly(detailToll.ChangedPoly);
                    drawPoly = true;
                }

            }
            #endregion

            // base.Draw gets a zero vector instead of point, because the mouse position has
            // already entered the polys through UpdateTranslation; drawPoly is set even when no
            // object yielded a poly.
            if (drawPoly)
                base.Draw(graphics, viewMap, new Vector3());
        }

        public override void Draw3D(IViewMapGeo viewMap, Vector3 point)
        {
        }
    }
    #endregion
}
