namespace Brivelin.CyCore.V2D {
  using System;
  using System.Collections;
  using System.Runtime.Serialization;

  using A;
  using Brivelin.CyCore.Collections;
  using Brivelin.CyMath;
  using Brivelin.CyMath.Collections;
  using Brivelin.CyMath.Geo2D;
  using Brivelin.PrilaZo;
  using Brivelin.PrilaZo.Collections;

  /// <summary>
  /// The V2DObjectList class is used to manange a list of  V2DObject.
  /// The V2DObjectList class uses the V2DObjectColl class for the 
  /// collection and the V2DObjectEnumerator for enumeration.
  /// </summary>
  [System.Serializable]
  public class V2DObjectList : V2DObjectCollList, ISerializable, IDeserializationCallback {

    /// <summary>
    /// Indicates whether this V2DObjectList contains infinte V2DObjects.
    /// </summary>
    private bool isInfinite;
    /// <summary>
    /// Intermediate storage during deserialization.
    /// </summary>
    private readonly V2DObjectCollList deserializedCollection;

    /// <summary>
    /// Default constructor of the V2DObjectList.
    /// </summary>
    public V2DObjectList() : base() {
      
      // The flag only ever goes from false to true through Add; nothing here clears it again.
      isInfinite = false;
    }

    /// <summary>
    /// Create a new instance of a V2DObjectList.
    /// </summary>
    /// <param name="capacity">initial capacity of this V2DObjectList.</param>
    public V2DObjectList(int capacity) : base(capacity) {

      this.isInfinite = false;
    }

    /// <summary>
    /// Copy constructor for the V2DObjectList class.
    /// </summary>
    /// <param name="source"></param>
    public V2DObjectList(V2DObjectList source) : base() {

      // The source entries are added through the base, so isInfinite is copied from the source
      // instead of being worked out again.
      base.AddRange(source.Copy());
      this.isInfinite = source.isInfinite;
    }

    /// <summary>
    /// Serialization constructor.
    /// </summary>
    /// <param name="info"></param>
    /// <param name="context"></param>
    protected V2DObjectList(SerializationInfo info, StreamingContext context) : base() {
      
      // Only the contents are held here; they are added to the list in OnDeserialization, after
      // the object graph is complete.
      V2DObjectCollList collToDeserialize = (V2DObjectCollList)info.GetValue(UA.L(35453), typeof(V2DObjectCollList));
      this.deserializedCollection = collToDeserialize;
      this.isInfinite =  (bool)info.GetValue(UA.L(35492), typeof(bool));
    }

    /// <summary>
    /// Read-only property to indicate whether this V2DObjectList contains infinte V2DObjects.
    /// </summary>
    public bool IsInfinite {
      
      get {
        return (this.isInfinite);
      }
    }

    /// <summary>
    /// Read-only property to indicate whether this V2DObjectList is selected.
    /// </summary>
    public bool IsSelected {

      // The first entry stands for the whole list, so all entries are expected to share one owner,
      // as PromoteOwner arranges; an entry with no owner throws.
      get {
        if (this.Count == 0) {
          return false;
        }
        return (this[0].Owner.IsSelected);
      }
    }

    #region Public Methods

    /// <summary>
    /// Add a V2DObject to the end of the collection 
    /// (using base.Add(V2DObject).
    /// </summary>
    /// <param name="v2dObject">V2DObject to add to the collection.</param>
    /// <returns>The position in the ArrayList where the new element was
    /// inserted.</returns>
    public override int Add(V2DObject v2dObject) {

      if (v2dObject == null) {
        throw new BaseArgumentNullException(UA.L(11530));
      }

      // Any single infinite member marks the whole list as infinite.
      if (v2dObject.Infinite == true) {
        this.isInfinite = true;
      }

      return base.Add(v2dObject);
    }

    /// <summary>
    /// Adds the V2DObjects in the given collection to the dictionary
    /// </summary>
    /// <param name="collection">additional V2DObjects to include in this collection
    /// </param>
    public override void AddRange(V2DObjectCollList collection) {

      if (collection == null) {
        throw new BaseArgumentNullException(UA.L(35415));
      }

      // Each item goes through Add so that null checks and the infinite flag apply to every entry;
      // the returned position is not used.
      foreach (V2DObject v2d in collection) {
        int pos = Add(v2d);
      }

    }

    /// <summary>
    /// Get the bounding box around all the V2DObjects contained in the collection.
    /// </summary>
    /// <param name="viewMap"></param>
    /// <returns>A V2DBoundingBox object that represents the minium bounding box that 
    /// can surround all the V2DObjects contained in the list.</returns>
    public V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap) {

      return GetDrawingRect(viewMan, viewMap, false);
    }

    /// <summary>
    /// Get the bounding box around all the V2DObjects contained in the collection.
    /// </summary>
    /// <param name="viewMap"></param>
    /// <param name="snapableObjectsOnly">If true only return Snappable V2DObject.</param>
    /// <returns>A V2DBoundingBox object that represents the minium bounding box that 
    /// can surround all the V2DObjects contained in the list.</returns>
    public V2DBoundingBox GetDrawingRect(ViewMan2D viewMan, ViewMap2D viewMap, 
      bool snapableObjectsOnly) {

      V2DBoundingBox combinedBbox = new V2DBoundingBox();
      foreach (V2DObject v2d in this) {

        if (snapableObjectsOnly == true && v2d.Snapable == false) {
          continue;
        }

        combinedBbox.Add(v2d.GetDrawingRect(viewMan, viewMap));
      }

      return (combinedBbox);
    }

    /// <summary>
    /// Get the bounding box around all the V2DObjects contained in the collection.
    /// </summary>
    /// <returns>A V2DBoundingBox object that represents the minium bounding box that 
    /// can surround all the V2DObjects contained in the list.</returns>
    public V2DBoundingBox GetBoundingBox() {

      V2DBoundingBox combinedBbox = new V2DBoundingBox();
      foreach (V2DObject v2d in this) {

        // Text is left out of the geometric bounds, probably because its size depends on a view,
        // and null view arguments are passed to the rest.
        if (v2d is V2DText) {
          continue;
        }

        combinedBbox.Add(v2d.GetBoundingBox(null, null));
      }

      return (combinedBbox);
    }

    /// <summary>
    /// Gets a list of all the lines for the V2DObjects contained in the list.
    /// </summary>
    /// <returns></returns>
    public Line2List GetLines() {

      Line2List lines = new Line2List();
      foreach (V2DObject v2d in this) {

        if (v2d.DontCursorLines == true) {
          continue;
        }

        // Objects may return null or an empty list (V2DMultiLines returns null when hidden), so
        // both cases are skipped.
        Line2List newLines = v2d.GetLines();
        if (newLines != null) {
          if (newLines.Count > 0) {
            lines.AddRange(newLines);
          }
        }
      }

      return (lines);
    }

    /// <summary>
    /// Hands every entry to one new owner; this is what makes IsSelected and the list comparer
    /// valid when they use only the first entry.
    /// </summary>
    public void PromoteOwner(BaseObject newOwner) {

      if (newOwner == null) {
        throw new BaseArgumentNullException(UA.L(35436));
      }
      
      foreach (V2DObject v2dObject in this) {
        v2dObject.Owner = newOwner;
      }
    }

    /// <summary>
    /// Transforms every entry by the matrix.
    /// </summary>
    public void Transform(Matrix4 matrix) {
      foreach (V2DObject v2dObject in this) {
        v2dObject.Transform(matrix);
      }
    }
    #endregion // Public Methods
    #region ICloneable Members
    public override object Clone() {

      V2DObjectList newObj = new V2DObjectList(this);
      return (newObj);
    }
    #endregion
    #region ISerializable Members

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {

      // The list writes its copied contents under its own key instead of relying on base
      // serialization.
      V2DObjectCollList collToSerialize = this.Copy();
      info.AddValue(UA.L(35453), collToSerialize);
      info.AddValue(UA.L(35492), this.isInfinite);
    }
    #endregion

    #region IDeserializationCallback Members

    public void OnDeserialization(object sender) {

      // The field is null for lists that were built normally, so the callback does nothing for
      // them.
      if (this.deserializedCollection != null) {
        // The base AddRange is used so isInfinite keeps the value read from the stream.
        base.AddRange(this.deserializedCollection);
      }
    }
    #endregion
  }

  /// <summary>
  /// The V2DObjectListComparer class is used to compare two V2DObjectList during an
  /// IArrayList.Sort opperation. This comparer class compares the values of their
  /// drawing priorities and returns the comaprison result wich can be used by
  /// IArrayList.Sort to determine best set of Ascienting or Descending results.
  /// </summary>
  /// <seealso cref="Brivelin.CyCore.Collections.V2DObjectCollList"/>
  public class V2DObjectListComparer : IComparer {

    public V2DObjectListComparer() : base() {
    }

    /// <summary>
    /// Implementation of IComparer.Compare. Compares two V2DObjectList
    /// objects that each contain at least on V2DObjectList. Compares 
    /// based on the V2DObjectList.DrawingPriority for IArray sorting.
    /// </summary>
    /// <param name="objl"></param>
    /// <param name="objr"></param>
    /// <exception cref="">ArugmentException if either object is not of the 
    /// type V2DObjectListCollection.</exception>
    /// <returns>-1 if objl priority is less than objr priority,
    /// 0 if equal, 1 if objl priority is greater than objr priority.
    /// </returns>
    public int Compare(Object obj1, Object obj2) {

      if (!(obj1 is V2DObjectList)) {
        Logging.Log(this, UA.L(4849), UA.L(35513), LoggingType.Error);
        throw new System.ArgumentException(UA.L(35513));
      }
      if (!(obj2 is V2DObjectList)) {
        Logging.Log(this, UA.L(4849), UA.L(35513), LoggingType.Error);
        throw new System.ArgumentException(UA.L(35513));
      }

      // An empty list compares equal to anything, so empty lists have no fixed place in the order.
      if ((obj1 as V2DObjectList).Count == 0 || (obj2 as V2DObjectList).Count == 0) {
        return (0);
      }
      // Only the first entry's owner decides the order, which assumes all entries in a list share
      // one owner.
      V2DObject leftCollObj = ((V2DObjectList)obj1)[0];
      V2DObject rightCollObj = ((V2DObjectList)obj2)[0];

      BaseObject left = leftCollObj.Owner;
      BaseObject right = rightCollObj.Owner;

      if (left.DrawingPriority < right.DrawingPriority) {
        return (-1);
      }

      if (left.DrawingPriority > right.DrawingPriority) {
        return (1);
      }

      return (0);
    }
  }
}
