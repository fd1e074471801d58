/*
 * Packages the objects involved in a copy for event handlers, taken from either a FoilList or a
 * BaseObjectCollList into a fresh list. Objects holds the source entries, and CreatedObjects is
 * exposed through a protected field.
 */
using System;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore
{

   public delegate void CopyObjectsEventHandler(object sender, CopyObjectsEventArgs e);

   /// <summary>
   /// Provideth common arguments for event-handlers. 
   /// </summary>

   public class CopyObjectsEventArgs : EventArgs
   {

   #region ---------- properties ----------

    public int Count { get { return objects.Count; } }

    public BaseObjectCollList Objects { get { return objects; } }

    public BaseObjectCollList CreatedObjects { get { return createdObjects; } }

   #endregion ----- properties -----


   #region ----------  members  ----------

    private BaseObjectCollList objects;
    /// <summary>
    /// Neither constructor here assigns this field, so CreatedObjects returns null unless a derived
    /// class sets it.
    /// </summary>
    protected BaseObjectCollList createdObjects;

   #endregion -----  members  -----


   #region ---------- construction ----------

    /// <summary>
    /// Construction
    /// </summary>

    public CopyObjectsEventArgs( FoilList selectedFoils )
    {
       objects = new BaseObjectCollList(selectedFoils.Count);
       objects.AddRange(selectedFoils);
    }


    /// <summary>
    /// Construction
    /// </summary>

    public CopyObjectsEventArgs( BaseObjectCollList baseObjectCollection )
    {
       objects = new BaseObjectCollList(baseObjectCollection.Count);
       foreach(BaseObject baseObject in baseObjectCollection) {objects.Add(baseObject);}
    }

   #endregion -----  construction  -----

  }

}
