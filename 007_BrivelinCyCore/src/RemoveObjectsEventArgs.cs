/*
 * Event data for removing objects from a Document, shaped like the insert event data. It carries
 * the objects, reactive and undo flags, a removal kind, a DocumentCancelEventArgs made per
 * instance from the document, and three result lists. The first result list starts from the
 * objects being removed and the other two start empty. All three are exposed through getters only,
 * so readers share the instances created here.
 */
namespace Brivelin.CyCore
{
	public class RemoveObjectsEventArgs : System.EventArgs
	{
		public enum RemoveType
		{
			Default,
			DocumentRemove,
			Delete,
			DisableClipping
		}

		private Brivelin.CyCore.Collections.BaseObjectCollList objects;

		private Brivelin.CyCore.DocumentCancelEventArgs cancelEventArgs;

		private bool reactive;

		private bool fromUndo;

		private Brivelin.CyCore.RemoveObjectsEventArgs.RemoveType type;

		private Brivelin.CyCore.Collections.BaseObjectCollList resultList1;

		private Brivelin.CyCore.Collections.BaseObjectCollList resultList2;

		private Brivelin.CyCore.Collections.BaseObjectCollList resultList3;

		public RemoveObjectsEventArgs(Brivelin.CyCore.Document doc, Brivelin.CyCore.Collections.BaseObjectCollList objectList, bool reactive, bool fromUndo)
		{
			this.objects = objectList;
			this.cancelEventArgs = new Brivelin.CyCore.DocumentCancelEventArgs(doc, null);
			this.reactive = reactive;
			this.fromUndo = fromUndo;
			// The four-argument form always reports Default.
			this.type = Brivelin.CyCore.RemoveObjectsEventArgs.RemoveType.Default;
			this.resultList1 = new Brivelin.CyCore.Collections.BaseObjectCollList(this.objects);
			this.resultList2 = new Brivelin.CyCore.Collections.BaseObjectCollList();
			this.resultList3 = new Brivelin.CyCore.Collections.BaseObjectCollList();
		}

		/// <summary>
		/// The five-argument form also accepts a null objectList; Objects is then null and
		/// ResultList1 starts empty.
		/// </summary>
		public RemoveObjectsEventArgs(Brivelin.CyCore.Document doc, Brivelin.CyCore.Collections.BaseObjectCollList objectList, bool reactive, bool fromUndo, Brivelin.CyCore.RemoveObjectsEventArgs.RemoveType type)
		{
			this.objects = objectList;
			this.cancelEventArgs = new Brivelin.CyCore.DocumentCancelEventArgs(doc, null);
			this.reactive = reactive;
			this.fromUndo = fromUndo;
			this.type = type;
			if (objectList != null)
			{
				this.resultList1 = new Brivelin.CyCore.Collections.BaseObjectCollList(this.objects);
			}
			else
			{
				this.resultList1 = new Brivelin.CyCore.Collections.BaseObjectCollList();
			}
			this.resultList2 = new Brivelin.CyCore.Collections.BaseObjectCollList();
			this.resultList3 = new Brivelin.CyCore.Collections.BaseObjectCollList();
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

		public bool Reactive
		{
			get
			{
				return this.reactive;
			}
		}

		public bool FromUndo
		{
			get
			{
				return this.fromUndo;
			}
		}

		public Brivelin.CyCore.RemoveObjectsEventArgs.RemoveType Type
		{
			get
			{
				return this.type;
			}
		}

		public Brivelin.CyCore.Collections.BaseObjectCollList ResultList1
		{
			get
			{
				return this.resultList1;
			}
		}

		public Brivelin.CyCore.Collections.BaseObjectCollList ResultList2
		{
			get
			{
				return this.resultList2;
			}
		}

		public Brivelin.CyCore.Collections.BaseObjectCollList ResultList3
		{
			get
			{
				return this.resultList3;
			}
		}
	}
}
