/*
 * Defines the contract every scene object offers. It covers identity and ownership (guid,
 * document, group, foil), selection, highlight and view-specific flags, and drawing priority. It
 * also covers building and removing the object's 2D and 3D representations in view managers,
 * selecting within a view, and geometric edits. Each edit method takes createUndoEntry, so the
 * caller decides whether that change goes to undo.
 */
using System;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore
{

   /// <summary>
   /// Interface for basic functionalities of a basic scene object.
   /// </summary>

   public interface IBaseObject : System.ICloneable, System.IComparable
   {

      #region ---------- properties ----------

      System.Guid ObjectGuid { get; }
      BasePropertiesCollList Properties { get; }
      Document Document { get; set; }
      BGroup Group { get; }
      BFoil Foil { get; }
      bool IsSelected { get; set; }
      bool IsHighlighted { get; set; }
      bool IsViewSpecific { get; set; }
      int DrawingPriority { get; set; }

      #endregion ----- properties -----


      #region ---------- methods ----------

      /// <summary>
      /// Callers can test a Modifications value here before calling Move, Rotate, Mirror or
      /// Transform.
      /// </summary>
      bool IsMutableBy(Modifications modification);
      void Delete(bool createUndoEntry);
      void UpdateModified(BaseObjectEventArgs eventArgs);
      Type GetSelectableType();

      void Insert2DRep(ViewMan2D viewMan);
      void Insert3DRep(ViewMan3D viewMan);
      void RemoveRepresentation(ViewMan viewMan, bool updateOnly);
      Poly2 GetPoly2D(ViewMan2D viewMan);

      void Select(ViewMan viewMan);
      void Deselect(ViewMan viewMan);

      object CloneUndo();
      void Move(Vector3 translation, bool createUndoEntry);
      void Rotate(Vector3 center, Vector3 axis, double angle, bool createUndoEntry);
      /// <summary>
      /// Mirror comes in two forms: one takes a center point and an axis vector, the other takes a
      /// Plane.
      /// </summary>
      void Mirror(Vector3 center, Vector3 axis, bool createUndoEntry);
      void Mirror(Plane plane, bool createUndoEntry);
      void Transform(Matrix4 matrix, bool createUndoEntry);

      #endregion ----- methods -----

   }

}
