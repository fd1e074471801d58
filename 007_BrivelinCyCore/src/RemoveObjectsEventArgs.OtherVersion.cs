/*
 * Packages objects being removed for event handlers as one flat BaseObjectCollList. The source can
 * be a FoilList, a BGroupList or a BaseObjectCollList. Groups expand into their foil followed by
 * its content, so handlers see the container and its members together.
 */
using System;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore
{

   public delegate void RemoveObjectsEventHandler(object sender, RemoveObjectsEventArgs e);

   /// <summary>
   /// Provideth common arguments for event-handlers. 
   /// </summary>

   public class RemoveObjectsEventArgs : EventArgs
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
    public RemoveObjectsEventArgs( FoilList selectedFoils )
    {
       objects = new BaseObjectCollList(selectedFoils.Count);
       objects.AddRange(selectedFoils);
    }
    /// <summary>
    /// The order is each group's foil, then that foil's Content objects. For example, one group
    /// holding four objects gives 5 entries, with a starting capacity of 1.
    /// </summary>
    public RemoveObjectsEventArgs( BGroupList BGroupList )
    {
       objects = new BaseObjectCollList( BGroupList.Count );
       foreach ( BGroup group in BGroupList ) 
      { 
          objects.Add( group.Foil );
          foreach(BaseObject baseObject in group.Foil.Content ) { objects.Add( baseObject ); }
      }
    }

    /// <summary>
    /// Construction
    /// </summary>
    public RemoveObjectsEventArgs( BaseObjectCollList baseObjectCollection )
    {
       objects = new BaseObjectCollList(baseObjectCollection.Count);
       foreach(BaseObject baseObject in baseObjectCollection) {objects.Add(baseObject);}
    }

   #endregion -----  construction  -----

  }

}
