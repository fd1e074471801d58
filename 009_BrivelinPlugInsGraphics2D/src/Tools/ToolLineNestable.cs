/*
 * Adds to the nestable tool a lookup that finds a line object at a point. In a 3D view with snap
 * hits, it resolves each snapped 3D object's root GUID to a document object and returns the first
 * BaseLine whose type is in SelTypeList, or any BaseLine when the list is null. Otherwise it
 * hit-tests the active 2D view map, filtered by the same types. Errors are logged and give null.
 */
using System;
using Brivelin.PrilaZo;
using Brivelin.CyMath;
using Brivelin.CyCore;
using Brivelin.CyCore.Cursors;
using Brivelin.CyCore.Tools;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.AECPlus.Tools;
using Brivelin.PlugIns.Graphics2D.Cursors;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyCore.Guides;



namespace Brivelin.PlugIns.Graphics2D.Tools
{	
    //*************************************************************************************
	public class ToolLineNestable : ToolNestable
	{
        #region Construction/Destruction

		//***************************************************
		public ToolLineNestable(Document doc, BFoil foil, string undoText,
			Cursor cursor, TypeList selTypeList)
			: base(doc, foil, undoText, cursor, selTypeList)
		{}

        #endregion

        //*******************************************
        public BaseLine SnapBaseLineComponents(Vector3 point)
        {
            try
            {
                SnapInfo snap = snapInfo;
                
                if (snap != null)
                {   
                    // Once this 3D branch is entered, a lack of matches returns null without
                    // trying the 2D lookup.
                    if (snap.Count > 0 && (CurrentViewMap is ViewMap3D))
                    {
                        foreach (SnapData sd in snap)
                        {                            
                            if(sd.SnapObject3D != null)
                            {
                                BaseLine l = document.FindBaseObjectByGuid(sd.SnapObject3D.Root.GUID) as BaseLine;

                                if (l == null)
                                    continue;
                                else
                                {
                                    // A null SelTypeList accepts any BaseLine. Otherwise the
                                    // object's runtime type must be found in the list.
                                    if (SelTypeList == null)
                                        return l;

                                    else if (SelTypeList.IndexOf(l.GetType()) >= 0)
                                        return l;
                                }
                            }
                        }

                        return null;
                    }
                }

                // Uses the application's active view map, not CurrentViewMap. Any view that is not
                // 2D gives null.
                ViewMap2D viewMap = Application.ActiveViewMap as ViewMap2D;

                if (viewMap == null)
                    return null;

                ObjectDetectionArgs odas = new ObjectDetectionArgs();

                // The type filter here matches the one applied to snap hits above.
                if (SelTypeList == null)
                    odas.IncludeTypes.Add(typeof(BaseLine));
                else
                {
                    foreach (Type t in SelTypeList)
                    {
                        odas.IncludeTypes.Add(t);
                    }
                }

                BaseObjectCollList l2 = viewMap.ObjectsUnderCursor(point, odas);

                // The first hit is taken, and a hit that is not a BaseLine gives null.
                if (l2 != null)
                    return l2[0] as BaseLine;

                return null;
            }
            catch (Exception e)
            {
                // Only the stack trace is logged.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return null;
            }
        }
    }
}
