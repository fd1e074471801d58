namespace Brivelin.CyCore
{
   /// <summary>
   /// Handler for object-change notifications.
   /// </summary>
   public delegate void ChangeObjectsEventHandler(object sender, ChangeObjectsEventArgs e);

}
