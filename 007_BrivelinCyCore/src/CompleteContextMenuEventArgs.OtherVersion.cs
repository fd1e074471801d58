/*
 * Carries what a handler needs to finish a context menu: the selected objects, the view map, and
 * the menu itself. The constructor copies each selection's BaseObject into a new list. Handlers
 * can read the objects and the view but can change the menu only through AddMenuItem and
 * RemoveMenuItem.
 */
using System;
using System.Windows.Forms;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore
{

  public delegate void CompleteContextMenuEventHandler(object sender, CompleteContextMenuEventArgs e);

  /// <summary>
  /// Argument-type for CompleteContextMenu event
  /// </summary>

  public class CompleteContextMenuEventArgs : EventArgs
  {
   #region ----------  members  ----------

    /// <summary>
    /// No property exposes the menu, so handlers reach it only through the two methods below.
    /// </summary>
    ContextMenu  contextMenu;
    BaseObjectCollList  objects;
    IViewMap  viewMap;

   #endregion -----  members  -----

   #region ---------- properties ----------

    public BaseObjectCollList  Objects { get { return objects; } }
    public IViewMap            ViewMap { get { return viewMap; } }

   #endregion ----- properties -----
   
   #region ---------- construction ----------

    /// <summary>
    /// Construction
    /// </summary>

    public CompleteContextMenuEventArgs(
       SelectionList selectedObjects,
       IViewMap  _viewMap,
       ContextMenu cmenu
    )
    {
       viewMap     = _viewMap;
       contextMenu = cmenu;
       // The capacity equals the selection count, and exactly one BaseObject is added per
       // SelectedObject.
       objects     = new BaseObjectCollList(selectedObjects.Count);

       foreach(SelectedObject selectedObject in selectedObjects)
       {
          objects.Add(selectedObject.BaseObject);
       }
    }

    #endregion -----  construction  -----
   #region ----------  methods  ----------

    /// <summary>
    /// Meeth addeth MenuItem to ContextMenu.
    /// </summary>

    public void AddMenuItem( MenuItem menuItem )
    {
      // This edits the same ContextMenu instance the caller passed in, so added items appear in
      // the menu the caller shows; a null menu makes this throw.
      contextMenu.MenuItems.Add( menuItem );
    }

    /// <summary>
    /// Meeth removeth MenuItem from ContextMenu-Textblock.
    /// </summary>

    public void RemoveMenuItem( MenuItem menuItem )
    {
      contextMenu.MenuItems.Remove( menuItem );
    }

   #endregion -----  methods  -----

  }

}
