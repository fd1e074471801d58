/*
 * Event data for inserting objects into a Document. It carries the objects, flags for reactive and
 * undo-driven inserts, an insert kind, a DocumentCancelEventArgs made per instance, and three
 * result lists. The result lists have getters only, so everyone works on the instances created
 * here. The first starts from the inserted objects and the other two start empty.
 */
namespace Brivelin.CyCore
{
	public class InsertObjectsEventArgs : System.EventArgs
	{
		/// <summary>
		/// Insert is the first member, so EventType is Insert whenever the four-argument
		/// constructor is used.
		/// </summary>
		public enum InsertType
		{
			Insert,
			DisableClipping
		}

		private Brivelin.CyCore.Collections.BaseObjectCollList objects;

		private Brivelin.CyCore.DocumentCancelEventArgs cancelEventArgs;

		private bool reactive;

		private bool fromUndo;

		private Brivelin.CyCore.InsertObjectsEventArgs.InsertType eventType;

		private Brivelin.CyCore.Collections.BaseObjectCollList resultList1;

		private Brivelin.CyCore.Collections.BaseObjectCollList resultList2;

		private Brivelin.CyCore.Collections.BaseObjectCollList resultList3;

		public InsertObjectsEventArgs(Brivelin.CyCore.Document doc, Brivelin.CyCore.Collections.BaseObjectCollList objectList, bool reactive, bool fromUndo)
		{
			this.objects = objectList;
			// Built from doc with null as its second argument; each instance gets its own.
			this.cancelEventArgs = new Brivelin.CyCore.DocumentCancelEventArgs(doc, null);
			this.reactive = reactive;
			this.fromUndo = fromUndo;
			// Seeded by passing the incoming list to the BaseObjectCollList constructor, so it
			// begins with the inserted objects.
			this.resultList1 = new Brivelin.CyCore.Collections.BaseObjectCollList(this.objects);
			this.resultList2 = new Brivelin.CyCore.Collections.BaseObjectCollList();
			this.resultList3 = new Brivelin.CyCore.Collections.BaseObjectCollList();
		}

		/// <summary>
		/// Same as the four-argument form, plus an explicit insert kind.
		/// </summary>
		public InsertObjectsEventArgs(Brivelin.CyCore.Document doc, Brivelin.CyCore.Collections.BaseObjectCollList objectList, bool reactive, bool fromUndo, Brivelin.CyCore.InsertObjectsEventArgs.InsertType type)
		{
			this.objects = objectList;
			this.cancelEventArgs = new Brivelin.CyCore.DocumentCancelEventArgs(doc, null);
			this.reactive = reactive;
			this.fromUndo = fromUndo;
			this.resultList1 = new Brivelin.CyCore.Collections.BaseObjectCollList(this.objects);
			this.resultList2 = new Brivelin.CyCore.Collections.BaseObjectCollList();
			this.resultList3 = new Brivelin.CyCore.Collections.BaseObjectCollList();
			this.eventType = type;
		}

		public Brivelin.CyCore.InsertObjectsEventArgs.InsertType EventType
		{
			get
			{
				return this.eventType;
			}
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
