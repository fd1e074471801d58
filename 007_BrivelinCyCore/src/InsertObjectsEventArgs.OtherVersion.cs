/*
 * Packages objects being inserted for event handlers as one flat BaseObjectCollList. The source
 * can be a FoilList, a BaseObjectCollList, or a BGroupList whose groups are expanded into their
 * foils and contents. Count and Objects read that list, which is separate from the collection
 * passed in.
 */
using System;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore
{

   public delegate void InsertObjectsEventHandler(object sender, InsertObjectsEventArgs e);

   /// <summary>
   /// Provideth common arguments for event-handlers. 
   /// </summary>

   public class InsertObjectsEventArgs : EventArgs
   {

   #region ---------- properties ----------

    public int Count { get { return objects.Count; } }

    public BaseObjectCollList Objects { get { return objects; } }

   #endregion ----- properties -----


   #region ----------  members  ----------

    private BaseObjectCollList objects;

   #endregion -----  members  -----


   #region ---------- construction ----------

    /// <summary>
    /// Construction
    /// </summary>

    public InsertObjectsEventArgs( FoilList selectedFoils )
    {
       objects = new BaseObjectCollList(selectedFoils.Count);
       objects.AddRange(selectedFoils);
    }


    /// <summary>
    /// Construction
    /// </summary>

    public InsertObjectsEventArgs( BaseObjectCollList baseObjectCollection )
    {
       objects = new BaseObjectCollList(baseObjectCollection.Count);
       foreach(BaseObject baseObject in baseObjectCollection) {objects.Add(baseObject);}
    }
    /// <summary>
    /// For each group, the group's foil is added first and then every object in that foil's
    /// Content. For example, two groups with three objects each give 8 entries, although the
    /// starting capacity is only the group count, 2.
    /// </summary>
    public InsertObjectsEventArgs( BGroupList BGroupList )
    {
       objects = new BaseObjectCollList( BGroupList.Count );
       foreach ( BGroup group in BGroupList ) 
      { 
          objects.Add( group.Foil );
          foreach(BaseObject baseObject in group.Foil.Content ) { objects.Add( baseObject ); }
      }
    }

   #endregion -----  construction  -----

  }

}
