/*
 * Carries the list of objects being changed and a DocumentCancelEventArgs that each instance
 * creates for the given document, passing null as its second argument.
 */
namespace Brivelin.CyCore
{
	public class ChangeObjectsEventArgs : System.EventArgs
	{
		private Brivelin.CyCore.Collections.BaseObjectCollList objects;

		private Brivelin.CyCore.DocumentCancelEventArgs cancelEventArgs;

		public ChangeObjectsEventArgs(Brivelin.CyCore.Document doc, Brivelin.CyCore.Collections.BaseObjectCollList objectList)
		{
			// The list reference is kept as given, and null is accepted.
			this.objects = objectList;
			this.cancelEventArgs = new Brivelin.CyCore.DocumentCancelEventArgs(doc, null);
		}

		public Brivelin.CyCore.Collections.BaseObjectCollList Objects
		{
			get
			{
				return this.objects;
			}
		}

		public Brivelin.CyCore.DocumentCancelEventArgs CancelEventArgs
		{
			get
			{
				return this.cancelEventArgs;
			}
		}
	}
}
