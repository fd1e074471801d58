namespace Brivelin.CyCore
{
   /// <summary>
   /// Handler that lets subscribers add entries to a context menu before it is shown.
   /// </summary>
   public delegate void CompleteContextMenuEventHandler(object sender, CompleteContextMenuEventArgs e);

}
