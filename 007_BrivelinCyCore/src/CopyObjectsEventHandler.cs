namespace Brivelin.CyCore
{
   /// <summary>
   /// Handler for copy notifications; the args name the objects taking part.
   /// </summary>
   public delegate void CopyObjectsEventHandler(object sender, CopyObjectsEventArgs e);

}
