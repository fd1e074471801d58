/*
 * A List<T> with its own serialization. GetObjectData writes the items as one array under "q_be",
 * and the deserialization constructor only sets that array aside. Unlock must be called after
 * deserialization to move the items into the list; it also cascades to any IPlotListElement items.
 * Clone copies the item references, while Copy clones each item.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;


namespace DraraLio.Fem2DHeat.Plot {
  [Serializable]
  public partial class PlotList<T> : List<T>, ICloneable, ISerializable {

    #region ser constructors
    T[] fld = null;
    const string ItemKeyFormat = "bli{0}";

    public PlotList() {
    }

    public PlotList(Int32 capacity) {
      if (capacity < 0) { throw new Exception("Сapacity of PlotList must be >= 0!"); }
      Capacity = capacity;
    }

    public PlotList(IEnumerable<T> collection) : base(collection) {
    }

    protected PlotList(SerializationInfo info, StreamingContext context) {
      try {
        // A failed read is swallowed and leaves fld null, so Unlock then adds nothing.
        fld = (T[])info.GetValue("q_be", typeof(T[]));
      } catch (Exception) { }
    }

    public virtual Object Clone() {
      return new PlotList<T>(this);
    }

    public virtual void GetObjectData(SerializationInfo info, StreamingContext context) {
      // The array has one slot more than Count, left at its default value; for three items its
      // length is 4, and Unlock copies indexes 0 to 2.
      T[] fld = new T[Count + 1];
      for (Int32 i = 0; i < Count; i++) {
        fld[i] = this[i];
      }
      info.AddValue("q_be", fld);
    }
    #endregion

    public virtual Object Copy() {
      PlotList<T> deepCopy = new PlotList<T>(this.Count);
      DeepCopyFieldsTo(deepCopy);
      return deepCopy;
    }

    public Int32 IndexOfReference(T item) {
      for (int i = 0; i < Count; i++) {
        if (ReferenceEquals(this[i], item)) {
          return i;
        }
      }
      return -1;
    }

    /// <summary>
    /// Every item must implement ICloneable; the first item that does not throws, leaving deepCopy
    /// partly filled.
    /// </summary>
    protected virtual void DeepCopyFieldsTo(PlotList<T> deepCopy) {
      foreach (T item in this) {
        ICloneable ic = item as ICloneable;
        if (ic == null)
          throw new Exception("");
        deepCopy.Add((T)ic.Clone());
      }
    }

    public void Unlock() {
      if (fld != null) {
        for (int i = 0; i < fld.Length - 1; i++) {
          base.Add(fld[i]);
          if (fld[i] is IPlotListElement)
            ((IPlotListElement)fld[i]).Unlock();
        }
        // Clearing fld makes a second call to Unlock do nothing.
        fld = null;
      }
    }
  }
}
