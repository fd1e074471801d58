/*
 * Wraps a set of changed scene objects for event handlers as one BaseObjectCollList built at
 * construction. Each constructor turns a different source, such as selections, words, dimensions,
 * foils, groups or a plain object list, into a new list whose starting capacity is the source's
 * Count. Handlers then read the entries through Objects and their number through Count. The source
 * collection itself is not kept, so later changes to it do not show up in the event data.
 */
using System;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore
{

   public delegate void ChangeObjectsEventHandler(object sender, ChangeObjectsEventArgs e);

   /// <summary>
   /// Provideth common arguments for event-handlers. 
   /// </summary>

   public class ChangeObjectsEventArgs : EventArgs
   {

   #region ---------- properties ----------

    /// <summary>
    /// Every constructor assigns objects, so Count only fails if a constructor threw before that
    /// point.
    /// </summary>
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

    public ChangeObjectsEventArgs( SelectionList ss )
    {
       // A selection contributes the BaseObject behind each SelectedObject, not the SelectedObject
       // wrapper itself.
       objects = new BaseObjectCollList(ss.Count);
       foreach (SelectedObject selectedObject in ss) {objects.Add(selectedObject.BaseObject);}
    }

    public ChangeObjectsEventArgs( WordCollList WordCollList )
    {
       objects = new BaseObjectCollList(WordCollList.Count);
       foreach (Word word in WordCollList) { objects.Add( word ); }
    }
    public ChangeObjectsEventArgs( DimensionCollList DimensionCollList )
    {
       objects = new BaseObjectCollList( DimensionCollList.Count );
       foreach ( Dimension dimension in DimensionCollList ) { objects.Add( dimension ); }
    }
    public ChangeObjectsEventArgs( FoilCollList foilCollList )
    {
       objects = new BaseObjectCollList(foilCollList.Count);
       foreach(BFoil foil in foilCollList) {objects.Add(foil);}
    }

    /// <summary>
    /// Construction
    /// </summary>
    public ChangeObjectsEventArgs( BaseObjectCollList baseObjectCollection )
    {
       objects = new BaseObjectCollList(baseObjectCollection.Count);
       foreach(BaseObject baseObject in baseObjectCollection) {objects.Add(baseObject);}
    }


    /// <summary>
    /// Construction
    /// </summary>
    public ChangeObjectsEventArgs( FoilList selectedFoils )
    {
       objects = new BaseObjectCollList(selectedFoils.Count);
       objects.AddRange(selectedFoils);
    }

    public ChangeObjectsEventArgs( GroupList selectedGroups )
    {
       objects = new BaseObjectCollList(selectedGroups.Count);
       // Each group's foil fills the shared list through SafeContent, so the entries and their
       // number are decided there, not by the group count used as capacity.
       foreach ( BGroup group in selectedGroups ) { group.Foil.SafeContent( objects ); }
    }
   #endregion -----  construction  -----

  }

}
