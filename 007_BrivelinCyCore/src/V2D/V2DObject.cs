namespace Brivelin.CyCore.V2D {
  using System;
  using System.Collections;
  using System.Drawing;
  using System.Drawing.Drawing2D;
  using System.Runtime.Serialization;

  using A;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Collections;
  using Brivelin.CyMath.Geo2D;
  using Brivelin.PrilaZo;

  /// <summary>
  /// The V2DObject class is the base class for all V2D objects. Each
  /// V2DObject is drawn on a ViewMap2D. ViewMap2D contains
  /// ViewMap2D and the ViewMap2D coordinate system.
  /// </summary>
  [Serializable]
  public abstract class V2DObject : ICloneable, ITransformable, ISerializable {

    #region Protected data

    /// <summary>
    /// The BaseObject that owns this V2DObject.
    /// </summary>
    protected BaseObject owner;
    /// <summary>
    /// The drawing priority of objects made without one: the middle of the 0..20 range, the
    /// default of BaseObject too.
    /// </summary>
    public const int DefaultPriority = 10;
    /// <summary>
    ///  priority to be used during drawing of this V2DObject.
    /// </summary>
    protected int drawingPriority;
    /// <summary>
    /// Collection of behavitor flags used by this V2DObject.
    /// </summary>
    protected V2DObjectBehaviorFlags behaviorFlags;
    /// <summary>
    /// User defined information.
    /// </summary>
    protected object tag;
    #endregion

    #region Public Constants
    /// <summary>
    /// V2DObjectBehaviorFlags for a normal V2DObject.
    /// </summary>
    public const V2DObjectBehaviorFlags defaultBehaviorFlags = V2DObjectBehaviorFlags.Visible | 
      V2DObjectBehaviorFlags.Selectable;
    /// <summary>
    /// V2DObjectBehaviorFlags for a snapable V2DObject.
    /// </summary>
    public const V2DObjectBehaviorFlags defaultBehaviorSnapable = V2DObjectBehaviorFlags.Visible | 
      V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable;
    /// <summary>
    /// V2DObjectBehaviorFlags for a support V2DObject.
    /// </summary>
    public const V2DObjectBehaviorFlags defaultBehaviorSnapableSupport = V2DObjectBehaviorFlags.Visible | 
      V2DObjectBehaviorFlags.Selectable | V2DObjectBehaviorFlags.Snapable | V2DObjectBehaviorFlags.SupportObject;
    #endregion

    #region Abstract methods to define a V2DObject
    /// <summary>
    /// Returns a new V2DObject of the same concrete type; subclasses pair this with their copy
    /// constructor so the copy keeps owner, flags, priority and tag.
    /// </summary>
    public abstract object Clone();
    public abstract V2DBoundingBox GetBoundingBox(ViewMan2D viewMan, ViewMap2D viewMap);
    public abstract V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap);
    public abstract Line2List GetLines();
    /// <summary>
    /// May return null when the object is not meant to be stored, as V2DMultiLines does when
    /// DontSaveToSymbol is set.
    /// </summary>
    public abstract BaseObject CreateBaseObject(ViewMan2D viewMan2D);
    /// <summary>
    /// Returns true when something lies within distance of point; a non-null snapPoint is
    /// overwritten with the hit, so callers pass an instance to receive it.
    /// </summary>
    public abstract bool SnapToPoint(ViewMap2D viewMap, Vector2 point, Vector2 snapPoint, double distance);
    public abstract bool SnapToLine(ViewMap2D viewMap, Vector2 point, Line2 snapLine, Vector2 snapPoint, double distance);
    /// <summary>
    /// On success, distance is replaced with the actual distance to the hit, so a caller can keep
    /// the closest object over several calls.
    /// </summary>
    public abstract bool SelectByPoint(ViewMap2D viewMap, Vector2 point, ref double distance);
    public abstract bool SelectByRect(ViewMap2D viewMap, BBox2 rect, ref double distance);
    public abstract void Draw(ViewMap2D viewMap, System.Drawing.Graphics graphics, V2DObjectDrawingFlags drawingFlags);
    public abstract void DrawSelected(ViewMap2D viewMap, System.Drawing.Graphics graphics);
    public abstract void Transform(Matrix4 matrix);
    #endregion
    
    #region Construction

    /// <summary>
    /// Create a new instance of a V2DObject.
    /// </summary>
    public V2DObject() : this(V2DObjectBehaviorFlags.Visible | V2DObjectBehaviorFlags.Selectable) {
    }

    /// <summary>
    /// Create a new instance of a V2DObject.
    /// </summary>
    /// <param name="behaviorFlags">Specifies the behavior flags associated with 
    /// this V2DObject.</param>
    public V2DObject(V2DObjectBehaviorFlags behaviorFlags) : this(behaviorFlags, 10) {
    }

    /// <summary>
    /// Create a new instance of a V2DObject.
    /// </summary>
    /// <param name="behaviorFlags">Specifies the behavior flags associated with 
    /// this V2DObject.</param>
    /// <param name="priority">Priority to be used in the drawing of the V2DObject.</param>
    public V2DObject(V2DObjectBehaviorFlags behaviorFlags, int priority) {

      // A new object has no owner yet; code that reads Owner.DrawingPriority or Owner.IsSelected
      // needs an owner to be assigned first.
      this.owner = null;
      this.behaviorFlags = behaviorFlags;
      this.drawingPriority = priority;
      // The user tag is never serialized, so it is reset here and again on deserialization.
      this.tag = null;
    }

    /// <summary>
    /// Copy constructor for the V2DObject class.
    /// </summary>
    /// <param name="source"></param>
    public V2DObject(V2DObject source) {

      // The owner and the tag are shared by reference, not duplicated, so the copy answers to the
      // same BaseObject.
      this.owner = source.owner;
      this.behaviorFlags = source.behaviorFlags;
      this.drawingPriority = source.drawingPriority;
      this.tag = source.tag;
    }

    /// <summary>
    /// Serialization constructor.
    /// </summary>
    /// <param name="info"></param>
    /// <param name="context"></param>
    protected V2DObject(SerializationInfo info, StreamingContext context) {

      // The owner is not part of the stream; it must be set again after loading or Owner stays
      // null.
      this.owner = null;
      // These keys must match the ones written in GetObjectData, or loading fails.
      behaviorFlags = (V2DObjectBehaviorFlags)info.GetValue(UA.L(35267), typeof(V2DObjectBehaviorFlags));
      this.drawingPriority =  (int)info.GetValue(UA.L(3765), typeof(int));
      this.tag = null;
    }
    #endregion

    #region Properties
    /// <summary>
    /// Property for getting and setting the BaseObject that owns this V2DObject.
    /// </summary>
    public virtual BaseObject Owner {

      get { return owner; }
      set { owner = value; }
    }

    /// <summary>
    /// Property for getting and setting the drawing priority for this V2DObject.
    /// Drawing priority is used to determine the Z order that this V2DObject should use during 
    /// drawing. Drawing priority values range from 0 to 20, 20 being the lowest priority (drawn on top) 
    /// and 0 being the highest priority (drawn on bottom). The default priority is 10. If a value of 
    /// less than 0 is attempted to be used, 0 is used, if a value of greater than 20 is attempted, 
    /// 20 is used.
    /// </summary>
    public virtual int DrawingPriority {

      get {
        return this.drawingPriority;
      }
      // Out-of-range values are clamped rather than rejected: -5 is stored as 0 and 25 as 20.
      set {
        if (value < 0) {
          this.drawingPriority = 0;
          return;
        }
        if (value > 20) {
          this.drawingPriority = 20;
          return;
        }
        // The constructors write drawingPriority directly and skip this clamp, so a value passed
        // to a constructor can fall outside 0..20.
        this.drawingPriority = value;
      }
    }

    /// <summary>
    /// Property for getting and setting whether this V2DObject is visible.
    /// </summary>
    public virtual bool Visible {

      get {
        // Each flag property tests one fixed bit; the mask has to be the same bit as the enum
        // member it is compared to, or the getter always returns false.
        return (((UInt32)this.behaviorFlags & 0x00000001) == (uint)V2DObjectBehaviorFlags.Visible);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.Visible;
        }
        else {
          // Clearing touches only this bit and leaves the other behavior flags as they were.
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.Visible;
        }
      }
    }

    /// <summary>
    /// Property for getting and setting whether this V2DObject is selectable.
    /// </summary>
    public virtual bool Selectable {

      get {
        return (((UInt32)this.behaviorFlags & 0x00000002) == (uint)V2DObjectBehaviorFlags.Selectable);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.Selectable;
        }
        else {
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.Selectable;
        }
      }
    }

    /// <summary>
    /// Property for getting and setting whether this V2DObject should be serialized.
    /// </summary>
    public virtual bool DontSaveToSymbol {

      get {
        return (((UInt32)this.behaviorFlags & 0x00000100) == (uint)V2DObjectBehaviorFlags.DontSaveToSymbol);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.DontSaveToSymbol;
        }
        else {
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.DontSaveToSymbol;
        }
      }
    }

    /// <summary>
    /// Property for getting and setting whether this V2DObject is snapable.
    /// </summary>
    public virtual bool Snapable {

      get {
        return (((UInt32)this.behaviorFlags & 0x00000004) == (uint)V2DObjectBehaviorFlags.Snapable);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.Snapable;
        }
        else {
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.Snapable;
        }
      }
    }

    /// <summary>
    /// Property for getting and setting whether this V2DObject is a support/grid object.
    /// </summary>
    public virtual bool SupportObject {

      get {
        return (((UInt32)this.behaviorFlags & 0x00000020) == (uint)V2DObjectBehaviorFlags.SupportObject);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.SupportObject;
        }
        else {
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.SupportObject;
        }
      }
    }

    /// <summary>
    /// Property for getting and setting whether this V2DObject is infinite (draws to boundaries).
    /// </summary>
    public virtual bool Infinite {

      get {
        return (((UInt32)this.behaviorFlags & 0x00000008) == (uint)V2DObjectBehaviorFlags.Infinite);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.Infinite;
        }
        else {
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.Infinite;
        }
      }
    }

    /// <summary>
    /// Property for getting and setting whether this V2DObject should be only drawn when it is selected.
    /// </summary>
    public virtual bool DrawSelectedOnly {

      get {
        return (((UInt32)this.behaviorFlags & 0x00000010) == (uint)V2DObjectBehaviorFlags.DrawSelectedOnly);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.DrawSelectedOnly;
        }
        else {
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.DrawSelectedOnly;
        }
      }
    }

    /// <summary>
    /// Property for getting and setting whether this V2DObject should be highlighted when it's not selected.
    /// </summary>
    public virtual bool DrawHighlightedOnly {

      get {
        return (((UInt32)this.behaviorFlags & 0x00000040) == (uint)V2DObjectBehaviorFlags.DrawHighlightedOnly);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.DrawHighlightedOnly;
        }
        else {
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.DrawHighlightedOnly;
        }
      }
    }

    /// <summary>
    /// Property for getting and setting whether this V2DObject the cursor should not snap to this object.
    /// </summary>
    public virtual bool DontCursorLines {

      get {
        return (((UInt32)this.behaviorFlags & 0x00000200) == (uint)V2DObjectBehaviorFlags.DontCursorLines);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.DontCursorLines;
        }
        else {
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.DontCursorLines;
        }
      }
    }

    /// <summary>
    /// Checked by DrawSelected: when set, a selected object keeps its own line color instead of the
    /// selection color.
    /// </summary>
    public virtual bool DrawAlwaysNormal {

      get {
        return (((UInt32)this.behaviorFlags & 0x00000080) == (uint)V2DObjectBehaviorFlags.DrawAlwaysNormal);
      }
      set {
        if (value == true) {
          this.behaviorFlags |= V2DObjectBehaviorFlags.DrawAlwaysNormal;
        }
        else {
          this.behaviorFlags &= ~V2DObjectBehaviorFlags.DrawAlwaysNormal;
        }
      }
    }

    /// <summary>
    /// Property for getting and setting user defined information.
    /// </summary>
    public virtual object Tag {

      get { return tag; }
      set { tag = value; }
    }
    #endregion

    #region overloaded operators
    /// <summary>
    /// These operators compare this object's own DrawingPriority, while the comparers below use the
    /// owner's priority; the two orders can differ.
    /// </summary>
    public static bool operator >(V2DObject vl, V2DObject vr) {

      // A null operand throws NullReferenceException.
      return vl.DrawingPriority > vr.DrawingPriority;
    }

    public static bool operator <(V2DObject vl, V2DObject vr) {

      return vl.DrawingPriority < vr.DrawingPriority;
    }

    public static bool operator >=(V2DObject vl, V2DObject vr) {

      return vl.DrawingPriority >= vr.DrawingPriority;
    }

    public static bool operator <=(V2DObject vl, V2DObject vr) {

      return vl.DrawingPriority <= vr.DrawingPriority;
    }
    #endregion 
    #region ISerializable Members

    /// <summary>
    /// The owner and the tag are left out; only the behavior flags and the drawing priority are
    /// written.
    /// </summary>
    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {

      info.AddValue(UA.L(35267), this.behaviorFlags);
      info.AddValue(UA.L(3765), this.drawingPriority);
    }
    #endregion
  }

  #region Class V2DObjectComparer
  /// <summary>
  /// The V2DObjectComparer class is used to compare to V2D objects during an
  /// IArrayList.Sort opperation. This comparer class compares the values of their
  /// drawing priorities and returns the comaprison result wich can be used by
  /// IArrayList.Sort to determine best set of Ascienting or Descending results.
  /// </summary>
  /// <seealso cref="Brivelin.CyCore.Collections.V2DObjectCollList"/>
  public class V2DObjectComparer : IComparer {

    /// <summary>
    /// A constructor for the V2DObjectListComparer.
    /// </summary>
    public V2DObjectComparer() : base() {
    }

    /// <summary>
    /// Implementation of IComparer.Compare. Compares to objects that
    /// are of the type V2DObject by their drawing priority.
    /// Compares two object based on the V2DObjectList.DrawingPriority
    /// for IArray sorting.
    /// </summary>
    /// <param name="objl"></param>
    /// <param name="objr"></param>
    /// <exception cref="">ArugmentException if either object is not of the 
    /// type V2DObject.</exception>
    /// <returns>-1 if objl priority is less than objr priority,
    /// 0 if equal, 1 if objl priority is greater than objr priority.
    /// </returns>
    public int Compare(Object obj1, Object obj2) {

      // Both arguments must be V2DObjects; anything else, null included, throws.
      if (!(obj1 is V2DObject)) {
        throw new BaseArgumentException(UA.L(35294), UA.L(35397));
      }
      if (!(obj2 is V2DObject)) {
        throw new BaseArgumentException(UA.L(35294), UA.L(35406));
      }

      // Sorting uses the owning BaseObject's priority, not the V2DObject's own, so every compared
      // object needs a non-null Owner.
      BaseObject left = (obj1 as V2DObject).Owner;
      BaseObject right = (obj2 as V2DObject).Owner;

      if (left.DrawingPriority < right.DrawingPriority) {
        return (-1);
      }

      if (left.DrawingPriority > right.DrawingPriority) {
        return (1);
      }

      return (0);
    }
  }
  #endregion
}
