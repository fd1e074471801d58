using System;
using Brivelin.CyCore.Cursors.PointConstruction;
using Brivelin.CyCore.Collections;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore
{
   /// <summary>
   /// Interface for the maps of the views.
   /// </summary>

   public interface IViewMapGeo : IViewMap
   {
      #region --------  properties --------

      /// <summary>
      /// Tracks whether the XOR cursor is currently hidden, so it is not erased twice.
      /// </summary>
      bool IsCursorCleared { get; set; }

      /// <summary>
      /// Last cursor position drawn; needed to erase the XOR cursor at the same place.
      /// </summary>
      Brivelin.CyMath.Vector3 LastPointDrawn {get; set;}

      /// <summary>
      /// Snap result for the current cursor position.
      /// </summary>
      SnapInfo CursorSnapInfo { get; set; }

      /// <summary>
      /// Plane that free cursor points are projected onto.
      /// </summary>
      WorkingPlane WorkingPlane { get; set; }

      #endregion --------  properties --------


      #region --------  methods --------

      /// <summary>
      /// Convert a DC point on a view-map to a corresponding view ray.
      /// </summary>

      Brivelin.CyMath.Ray GetViewRay(System.Drawing.Point pixPoint);
      /// <summary>
      /// Overload that starts from a world point instead of a pixel.
      /// </summary>
      Brivelin.CyMath.Ray GetViewRay(Brivelin.CyMath.Vector3 worldPoint);
      /// <summary>
      /// Index into the object's anchor points for the given point.
      /// </summary>
      int GetAnchorPointIndex(Brivelin.CyCore.BaseObject baseObject, Brivelin.CyMath.Vector3 point);
      /// <summary>
      /// Adds intersection points to iPoints and returns whether any were found.
      /// </summary>
      bool GetMeasureIntersectionPoints(Brivelin.CyCore.BaseObject baseObject, Brivelin.CyMath.Geo3D.Line3 ml, Brivelin.CyMath.Collections.Vector3List iPoints);
      /// <summary>
      /// Checks whether a tool started in startViewMap can continue in this view.
      /// </summary>
      bool IsValid(IViewMapGeo startViewMap, Tools.Tool tool);

      /// <summary>
      /// Zoom commands for this view.
      /// </summary>
      void  ZoomIn();
      void  ZoomOut();
      void  ZoomAll();

      /// <summary>
      /// Perform a snap operation on the nearest working plane or 3D element.
      /// </summary>

      bool Snap(Brivelin.CyMath.Vector3 point, SnapInfo snapInfo);

      /// <summary>
      /// Select a single document element by its position.
      /// </summary>

      bool SelectByPoint(Brivelin.CyMath.Vector3 point, SelectionList selectedObjects);

      /// <summary>
      /// Select document elements by a rectangular position range.
      /// </summary>

      bool SelectByRect(Brivelin.CyMath.Geo2D.BBox2 selectionRect, SelectionList selectedObjects);
      /// <summary>
      /// Point overloads take device pixels; Vector3 overloads take world coordinates.
      /// </summary>
      BaseObjectCollList ObjectsUnderCursor(System.Drawing.Point point, ObjectDetectionArgs args);
      BaseObjectCollList ObjectsUnderCursor(Brivelin.CyMath.Vector3 point, ObjectDetectionArgs args);
      /// <summary>
      /// Single-object variants return just one hit; null is possible when nothing is hit.
      /// </summary>
      IBaseObject ObjectUnderCursor(System.Drawing.Point point, ObjectDetectionArgs args);
      IBaseObject ObjectUnderCursor(Brivelin.CyMath.Vector3 point, ObjectDetectionArgs args);
      /// <summary>
      /// texTrans receives the texture transform of the hit material.
      /// </summary>
      Brivelin.MeltaBex.Public.IMaterial MaterialUnderCursor(System.Drawing.Point point, ref Brivelin.CyMath.Transform3D texTrans);
      /// <summary>
      /// filterType limits the results to objects of that type.
      /// </summary>
      BaseObjectCollList ObjectsIntersectedByLine(Brivelin.CyMath.Geo3D.Line3 line, Type filterType);
      /// <summary>
      /// Checks whether a dropped file can be taken before StartInsertionTool is called.
      /// </summary>
      bool IsDropableFile(String fileName);
      /// <summary>
      /// keyState is taken from the drop event and carries the modifier keys held.
      /// </summary>
      void StartInsertionTool(String fileName, CyFileType fileType, int keyState);
      #endregion --------  methods --------

   }
}
