/*
 * Declares the COM-visible object that edits the transform of its Target node. SetTransform
 * replaces the whole transform from a Transform3D or a Matrix4. Incremental steps translate,
 * scale, rotate and mirror it, and resets act on each part. Most operations come both as 3D
 * overloads, taking three doubles or a Vector3, and as 2D overloads, taking two doubles or a
 * Vector2.
 */
using System;
using System.Runtime.InteropServices;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.MeltaBex.Public
{
  [Guid("50C62556-36CD-47D2-AC96-0BB79FFD00D8")]
  [ComVisible(true)]
  [InterfaceType(ComInterfaceType.InterfaceIsDual)]
  public interface ITransformControl
	{
    ISceneNode
      Target
      {
        get;
        set;
      }
    Transform3D
      GetTransform();
    void
      SetTransform(Transform3D trans);
    void
      SetTransform(Matrix4 trans);
    void
      MoveBy(
      double dx,
      double dy,
      double dz);
    /// <summary>
    /// MoveBy2 and MoveTo2 take the same three doubles as one MoveBy and one MoveTo overload, but
    /// under names that are not overloaded.
    /// </summary>
    void
      MoveBy2(
      double dx,
      double dy,
      double dz);
    void
      MoveBy(Vector3 delta);
    void
      MoveBy(double dx, double dy);
    void
      MoveBy(Vector2 delta);
    void
      MoveTo(double x, double y);
    void
      MoveTo(Vector2 pos);
    void
      MoveTo(double x, double y, double z);
    void
      MoveTo2(double x, double y, double z);
    void
      MoveTo(Vector3 pos);
    void
      ResetTranslate();
    Vector3
    ExtractTranslate();
    void
      ScaleBy(
      double sx,
      double sy,
      double sz);
    void
      ScaleBy(Vector3 sv);
    void
      ScaleBy(double sx, double sy);
    void
      ScaleBy(Vector2 sv);
    /// <summary>
    /// PreScaleBy repeats each of the four ScaleBy signatures under a separate name.
    /// </summary>
    void
      PreScaleBy(
      double sx,
      double sy,
      double sz);
    void
      PreScaleBy(Vector3 sv);
    void
      PreScaleBy(double sx, double sy);
    void
      PreScaleBy(Vector2 sv);
    void
      ResetScale();
    void
      RotateX(double angle);
    void
      RotateY(double angle);
    void
      RotateZ(double angle);
    void
      Rotate(double angle);
    void
      Rotate(
      double rx,
      double ry,
      double rz);
    void
      Rotate(Vector3 rot);
    /// <summary>
    /// This rotation and the Mirror overloads take an explicit center and axis, or a Plane, rather
    /// than the bare angles of the other Rotate forms.
    /// </summary>
    void
    Rotate(
      Vector3 center,
      Vector3 axis,
      double angle);
    void
      ResetRotation();
    void
    Mirror(
      Vector3 center,
      Vector3 axis);
    void
      Mirror(Plane plane);
    void
      Reset();
  }
}
