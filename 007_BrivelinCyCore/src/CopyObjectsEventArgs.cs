/*
 * Event data holding only the list of objects being copied, kept exactly as passed to the
 * constructor, with null accepted.
 */
namespace Brivelin.CyCore
{
	public class CopyObjectsEventArgs : System.EventArgs
	{
		private Brivelin.CyCore.Collections.BaseObjectCollList objects;

		public CopyObjectsEventArgs(Brivelin.CyCore.Collections.BaseObjectCollList objectList)
		{
			this.objects = objectList;
		}

		public Brivelin.CyCore.Collections.BaseObjectCollList Objects
		{
			get
			{
				return this.objects;
			}
		}
	}
}
