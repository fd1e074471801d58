/*
 * Keeps one document's undo and redo history as two stacks of UndoRedoEntry objects and mirrors
 * them in the application's undo and redo list boxes. A change is recorded by OpenEntry, one or
 * more AddElement calls and CloseEntry, which pushes the entry onto the undo stack; AddOneEntry
 * runs that sequence for a single object. Undo pops an entry, builds its inverse onto the redo
 * stack, then lets the popped entry replay itself through UndoRedo; Redo works the same way in the
 * other direction. Both stacks can be capped, dropping the oldest entry first, and recording an
 * element after an Undo discards the redo history.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.Collections;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.CyCore.Collections;
using Infragistics.Win.UltraWinTree;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex;
using Brivelin.CySolid;

namespace Brivelin.CyCore.UndoRedo
{
	public class UndoManager
	{
		#region UndoType
		/// <summary>
		/// Kinds of recorded operation. Undo and Redo test TheType &lt; Moved, so members whose
		/// value is below Moved are carried over as object stacks and the rest as GUID stacks;
		/// moving a member across Moved changes that handling.
		/// </summary>
		public enum UndoType
		{
			Inserted,
			Deleted,
			GroupObjects,
			UngroupObjects,
			Changed,
			Replace,
			MaterialDropped,
			TextureDropped,
			Moved,
			Rotated,
			Mirrored,
			Transformed,
			Resized,
			// names of other versions the 013 files use: same-meaning values, the rest added at the end.
			Model,
			RebuildUndo,
			RedoGroup,
			UndoGroup,
			// name of another version the 013 files use
			Active,
			// names of another version 010 uses
			MODIFIED = Changed,
			ObjectModified = Changed,
			bObjModifiedByCommand = Changed,
			// names of another version 024 uses
			BaseObject = Changed,
			ModifyBaseObject = Changed,
			GeometryChange = Changed,
			Element_Undo = Changed,
			RotateObject = Rotated,
			/// <summary>
			/// RotateObject sets the running value back to Rotated, so ArrayEntry takes the next
			/// value and equals Mirrored; Default then equals Transformed and DoCommit equals
			/// Resized, and all three are handled as those types.
			/// </summary>
			ArrayEntry,
			Default,
			// names of another version 024 uses
			DoCommit
		}
		#endregion //UndoType

		#region Members
		private Document m_doc;
		private Stack m_undoStack;
		private Stack m_redoStack;
		/// <summary>
		/// Entry being filled between OpenEntry and CloseEntry; Undo and Redo also hold the entry
		/// they replay here until it has been cleared.
		/// </summary>
		private UndoRedoEntry m_currEntry;
		/// <summary>
		/// Cap on each stack's entry count, checked by RedoStackMax; zero, as set by the
		/// one-argument constructor, means no cap.
		/// </summary>
		private int m_iMaxCnt;
		/// <summary>
		/// Set by Undo and consumed by the next AddElement, which then clears the whole redo stack;
		/// Redo leaves it as it is.
		/// </summary>
		private bool m_bFirstEntryDone = false;
		#endregion //Members

		#region Constructor
		/// <summary>
		/// Starts with empty stacks and no cap, and empties both list boxes so they match the empty
		/// history.
		/// </summary>
		public UndoManager (Document doc)
		{
			m_doc = doc;
			m_undoStack = new Stack ();
			m_redoStack = new Stack ();
			m_currEntry = null;
			m_iMaxCnt = 0;
			Application.ClearUndoListBox ();
			Application.ClearRedoListBox ();
		}
		/// <summary>
		/// Example: maxCnt 20 keeps at most 20 entries on each stack, dropping the oldest when a
		/// 21st would be pushed.
		/// </summary>
		public UndoManager (Document doc, int maxCnt)
			: this (doc)
		{
			m_iMaxCnt = maxCnt;
		}
		#endregion //Constructor

		#region Properties
		public Document Document
		{
			get { return m_doc; }
		}
		public UndoRedoEntry CurrentEntry
		{
			get { return m_currEntry; }
		}
		#endregion //Properties

		#region Activation
		/// <summary>
		/// Refills both list boxes from the stacks. Stack.CopyTo writes the top entry at index 0,
		/// so walking from the last index down adds the oldest description first and the newest
		/// last, the same order in which CloseEntry, Undo and Redo add them.
		/// </summary>
		public void Activate ()
		{
			Application.ClearUndoListBox ();
			Application.ClearRedoListBox ();
			if (m_undoStack.Count > 0)
			{
				Array arr = Array.CreateInstance (typeof (object), m_undoStack.Count);
				m_undoStack.CopyTo (arr, 0);
				for (int i = arr.GetLength (0) - 1; i >= 0; i--)
					Application.AddToUndoListBox (((UndoRedoEntry) arr.GetValue (i)).Description);
			}
			if (m_redoStack.Count > 0)
			{
				Array arr = Array.CreateInstance (typeof (object), m_redoStack.Count);
				m_redoStack.CopyTo (arr, 0);
				for (int i = arr.GetLength (0) - 1; i >= 0; i--)
					Application.AddToRedoListBox (((UndoRedoEntry) arr.GetValue (i)).Description);
			}
		}
		/// <summary>
		/// Empties both list boxes without touching the stacks, so a later Activate can rebuild
		/// them.
		/// </summary>
		public void Deactivate ()
		{
			Application.ClearUndoListBox ();
			Application.ClearRedoListBox ();
		}
		#endregion //Activation

		/// <summary>
		/// Empties each entry's object stacks before discarding the entries; the list boxes are
		/// left as they are.
		/// </summary>
		public void ClearStacks ()
		{
			IEnumerator enu = m_undoStack.GetEnumerator ();
			while (enu.MoveNext ())
				(enu.Current as UndoRedoEntry).Clear ();
			enu = m_redoStack.GetEnumerator ();
			while (enu.MoveNext ())
				(enu.Current as UndoRedoEntry).Clear ();
			m_undoStack.Clear ();
			m_redoStack.Clear ();
		}

		/// <summary>
		/// Starts a new entry, clearing and discarding any entry still open. A null or empty desc
		/// becomes a resource default; with addUndoTypeText one resource suffix is appended for the
		/// ten listed types and values equal to them, and none for any other type. Example: type
		/// Moved with desc "Box" gives "Box" followed by the moved suffix.
		/// </summary>
		public bool OpenEntry (UndoType type, string desc, object data, bool addUndoTypeText)
		{
			if (m_currEntry != null)
			{
				m_currEntry.Clear ();
				m_currEntry = null;
			}
			if (desc == null || desc.Length == 0)
				desc = ResourceHelper.GetString ("S422_UNDO_CHANGE_MODIFICATION");
			if (addUndoTypeText)
			{
				switch (type)
				{
					case UndoType.Changed:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_CHANGED");
							break;
						}
					case UndoType.Deleted:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_DELETED");
							break;
						}
					case UndoType.Inserted:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_INSERTED");
							break;
						}
					case UndoType.Moved:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_MOVED");
							break;
						}
					case UndoType.Resized:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_RESIZED");
							break;
						}
					case UndoType.Rotated:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_ROTATED");
							break;
						}
					case UndoType.Mirrored:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_MIRRORED");
							break;
						}
					case UndoType.Transformed:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_TRANSFORMED");
							break;
						}
					case UndoType.MaterialDropped:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_MATERIALDROPPED");
							break;
						}
					case UndoType.TextureDropped:
						{
							desc += ResourceHelper.GetString ("S422_UNDO_CHANGE_TEXTUREDROPPED");
							break;
						}
				}
			}
			m_currEntry = new UndoRedoEntry (this, type, desc, data);
			if (m_currEntry == null)
				return false;
			return true;
		}
		/// <summary>
		/// Appends the type suffix by default.
		/// </summary>
		public bool OpenEntry (UndoType type, string desc, object data)
		{
			return OpenEntry (type, desc, data, true);
		}
		/// <summary>
		/// Opens an entry with no data and with the type suffix.
		/// </summary>
		public bool OpenEntry (UndoType type, string desc)
		{
			return OpenEntry (type, desc, null);
		}
		/// <summary>
		/// Adds obj to the open entry and returns false when none is open. For a Deleted entry,
		/// redo entries naming obj are pruned first. If Undo has run since the previous AddElement,
		/// the whole redo stack is discarded here.
		/// </summary>
		public bool AddElement (BaseObject obj)
		{
			if (m_currEntry == null)
				return false;
			if (m_currEntry.TheType == UndoType.Deleted)
				ClearRedoEntriesFor (obj);
			m_currEntry.AddElement (obj);
			if (m_bFirstEntryDone)
				ClearRedoEntries ();
			m_bFirstEntryDone = false;
			return true;
		}
		/// <summary>
		/// Pushes the open entry onto the undo stack and marks the document modified. No open
		/// entry, or one with no elements, is dropped without touching the stack. At the cap the
		/// oldest undo entry is removed first, so the count stays at the cap.
		/// </summary>
		public void CloseEntry ()
		{
			if (m_currEntry == null || m_currEntry.ObjStack.Count == 0)
			{
				m_currEntry = null;
				return;
			}
			if (RedoStackMax (m_undoStack))
				RemoveOneEntry (m_undoStack, true);
			m_undoStack.Push (m_currEntry);
			Application.AddToUndoListBox (m_currEntry.Description);
			m_currEntry = null;
			if (m_doc != null)
				m_doc.SetModifiedFlag (true);
		}
		/// <summary>
		/// Records a single object with its upper-case type name as the description.
		/// </summary>
		public bool AddOneEntry (UndoType type, BaseObject obj)
		{
			return AddOneEntry (type, obj, obj.GetTypeName (TypeNameCase.UpperCase));
		}
		/// <summary>
		/// Runs OpenEntry, AddElement and CloseEntry for one object; returns false if the entry
		/// could not be opened or filled.
		/// </summary>
		public bool AddOneEntry (UndoType type, BaseObject obj, string desc)
		{
			if (!OpenEntry (type, desc))
				return false;
			if (!AddElement (obj))
				return false;
			CloseEntry ();
			return true;
		}
		/// <summary>
		/// Empties the open entry's object stacks but keeps it open, so CloseEntry drops it unless
		/// elements are added again.
		/// </summary>
		public bool ClearElements ()
		{
			if (m_currEntry == null)
				return false;
			m_currEntry.Clear ();
			return true;
		}
		/// <summary>
		/// Drops the newest undo entry and its list box line at index 0 without replaying it;
		/// Stack.Pop throws InvalidOperationException when the undo stack is empty.
		/// </summary>
		public void RemoveOneEntry ()
		{
			Application.RemoveFromUndoListBox (0);
			((UndoRedoEntry) m_undoStack.Pop ()).Clear ();
		}
		/// <summary>
		/// Calls RemoveOneEntry cnt times, so cnt must not exceed the undo stack count.
		/// </summary>
		public void RemoveEntries (int cnt)
		{
			for (int i = 0; i < cnt; i++)
				RemoveOneEntry ();
		}
		/// <summary>
		/// Reverts the newest undo entry. The inverse entry is built first, because UndoRedo pops
		/// the entry's stacks: Inserted and Deleted swap type and keep stack roles, while other
		/// types keep their type and swap the roles of ObjStack and ClonedObjStack. The inverse
		/// goes onto the redo stack, the popped entry is replayed with isUndo true, and the
		/// returned redraw objects are handed to the entries left on the undo stack.
		/// </summary>
		public void Undo ()
		{
			if (CanDoUndo ())
			{
				m_currEntry = (UndoRedoEntry) m_undoStack.Pop ();
				// remove undo entry
				Application.RemoveFromUndoListBox (0);
				UndoType type = m_currEntry.TheType;
				if (m_currEntry.TheType == UndoType.Inserted)
					type = UndoType.Deleted;
				if (m_currEntry.TheType == UndoType.Deleted)
					type = UndoType.Inserted;
				UndoRedoEntry undoRedoEntry = new UndoRedoEntry (this, type, m_currEntry.Description, m_currEntry.Data);
				Stack undoStack = undoRedoEntry.ClonedObjStack;
				Stack redoStack = undoRedoEntry.ObjStack;
				// For Inserted and Deleted the type flip alone reverses the action, so the stacks
				// keep their roles.
				if (m_currEntry.TheType == UndoType.Deleted ||
					m_currEntry.TheType == UndoType.Inserted)
				{
					undoStack = undoRedoEntry.ObjStack;
					redoStack = undoRedoEntry.ClonedObjStack;
				}
				// get objects to re-draw
				BaseObjectCollList objsUpdate;
				// Material and texture drops snapshot the live objects now, with references
				// detached, so the inverse entry holds their pre-undo state; the recorded clones
				// become its object stack.
				if (m_currEntry.TheType == UndoType.MaterialDropped ||
                    m_currEntry.TheType == UndoType.TextureDropped)
				{
					Array arr = Array.CreateInstance (typeof (object), m_currEntry.ObjStack.Count);
					m_currEntry.ObjStack.CopyTo (arr, 0);
					// Index Count-1 is the bottom of the stack, so walking down to 0 pushes bottom
					// first and keeps the order. Example: top-to-bottom C,B,A copies to [C,B,A];
					// pushing A, B, C leaves C on top again.
					for (int i = arr.GetLength (0) - 1; i >= 0; i--)
					{
						BaseObject obj = arr.GetValue (i) as BaseObject;
						obj.DetachReferences ();
						undoRedoEntry.AddOneElement ((BaseObject) obj.CloneUndo (), undoStack);
					}
					Array arrClone = Array.CreateInstance (typeof (object), m_currEntry.ClonedObjStack.Count);
					m_currEntry.ClonedObjStack.CopyTo (arrClone, 0);
					for (int i = arrClone.GetLength (0) - 1; i >= 0; i--)
					{
						BaseObject obj = arrClone.GetValue (i) as BaseObject;
						undoRedoEntry.AddOneElement (obj, redoStack);
					}
				}
				else if (m_currEntry.TheType < UndoType.Moved)
				{
					// Types below Moved, such as Changed, Inserted and Deleted, carry object pairs
					// that are moved over as they are, into swapped stacks unless the type is
					// Inserted or Deleted.
					Array arr = Array.CreateInstance (typeof (object), m_currEntry.ObjStack.Count);
					m_currEntry.ObjStack.CopyTo (arr, 0);
					for (int i = arr.GetLength (0) - 1; i >= 0; i--)
					{
						BaseObject obj = arr.GetValue (i) as BaseObject;
						undoRedoEntry.AddOneElement (obj, undoStack);
					}
					Array arrClone = Array.CreateInstance (typeof (object), m_currEntry.ClonedObjStack.Count);
					m_currEntry.ClonedObjStack.CopyTo (arrClone, 0);
					for (int i = arrClone.GetLength (0) - 1; i >= 0; i--)
					{
						BaseObject obj = arrClone.GetValue (i) as BaseObject;
						undoRedoEntry.AddOneElement (obj, redoStack);
					}
				}
				else
				{
					// Transform types hold GUIDs; the cloned GUID is pushed to both stacks,
					// relying on AddElement having filled both stacks in pairs.
					Array arrGuids = Array.CreateInstance (typeof (object), m_currEntry.ObjStack.Count);
					m_currEntry.ObjStack.CopyTo (arrGuids, 0);
					Array arrClonedGuids = Array.CreateInstance (typeof (object), m_currEntry.ClonedObjStack.Count);
					m_currEntry.ClonedObjStack.CopyTo (arrClonedGuids, 0);
					for (int i = arrGuids.GetLength (0) - 1; i >= 0; i--)
					{
						Guid guid = (Guid) arrClonedGuids.GetValue (i);
						undoRedoEntry.AddOneElement (guid, undoStack);
						undoRedoEntry.AddOneElement (guid, redoStack);
					}
				}
				// manage redo-stack and listbox
				if (RedoStackMax (m_redoStack))
					RemoveOneEntry (m_redoStack, false);
				// At the cap the oldest redo entry was dropped just before this push.
				m_redoStack.Push (undoRedoEntry);
				Application.AddToRedoListBox (undoRedoEntry.Description);
				// do undo from current entry
				objsUpdate = m_currEntry.UndoRedo (true);
				// Releases whatever the replay left in the entry's stacks before the entry is
				// dropped.
				m_currEntry.Clear ();
				m_currEntry = null;
				Application.MDIParent.UpdateModificationHowButtons (true);
				// refresh undo entries with the affected objects
				RedoClearRedoEntriesFor (m_undoStack, objsUpdate);
				if (m_doc != null)
					m_doc.SetModifiedFlag (true);
				// Makes the next AddElement discard the redo stack.
				m_bFirstEntryDone = true;
			}
		}
		/// <summary>
		/// Re-applies the newest redo entry the same way Undo reverts: the inverse entry goes onto
		/// the undo stack and the popped entry is replayed with isUndo false. For material and
		/// texture drops the live objects get their references re-attached before being
		/// snapshotted. Unlike Undo, it leaves m_bFirstEntryDone unchanged.
		/// </summary>
		public void Redo ()
		{
			if (CanDoRedo ())
			{
				m_currEntry = (UndoRedoEntry) m_redoStack.Pop ();
				// remove redo entry
				Application.RemoveFromRedoListBox (0);
				UndoType type = m_currEntry.TheType;
				if (m_currEntry.TheType == UndoType.Inserted)
					type = UndoType.Deleted;
				if (m_currEntry.TheType == UndoType.Deleted)
					type = UndoType.Inserted;
				UndoRedoEntry undoRedoEntry = new UndoRedoEntry (this, type, m_currEntry.Description, m_currEntry.Data);
				Stack undoStack = undoRedoEntry.ClonedObjStack;
				Stack redoStack = undoRedoEntry.ObjStack;
				if (m_currEntry.TheType == UndoType.Deleted ||
					m_currEntry.TheType == UndoType.Inserted)
				{
					undoStack = undoRedoEntry.ObjStack;
					redoStack = undoRedoEntry.ClonedObjStack;
				}
				// get objects to re-draw
				BaseObjectCollList objsUpdate;
				if (m_currEntry.TheType == UndoType.MaterialDropped ||
					m_currEntry.TheType == UndoType.TextureDropped)
				{
					Array arr = Array.CreateInstance (typeof (object), m_currEntry.ObjStack.Count);
					m_currEntry.ObjStack.CopyTo (arr, 0);
					for (int i = arr.GetLength (0) - 1; i >= 0; i--)
					{
						BaseObject obj = arr.GetValue (i) as BaseObject;
						obj.ReAttachReferences ();
						undoRedoEntry.AddOneElement ((BaseObject) obj.CloneUndo (), undoStack);
					}
					Array arrClone = Array.CreateInstance (typeof (object), m_currEntry.ClonedObjStack.Count);
					m_currEntry.ClonedObjStack.CopyTo (arrClone, 0);
					for (int i = arrClone.GetLength (0) - 1; i >= 0; i--)
					{
						BaseObject obj = arrClone.GetValue (i) as BaseObject;
						undoRedoEntry.AddOneElement (obj, redoStack);
					}
				}
				else if (m_currEntry.TheType < UndoType.Moved)
				{
					Array arr = Array.CreateInstance (typeof (object), m_currEntry.ObjStack.Count);
					m_currEntry.ObjStack.CopyTo (arr, 0);
					for (int i = arr.GetLength (0) - 1; i >= 0; i--)
					{
						BaseObject obj = arr.GetValue (i) as BaseObject;
						undoRedoEntry.AddOneElement (obj, undoStack);
					}
					Array arrClone = Array.CreateInstance (typeof (object), m_currEntry.ClonedObjStack.Count);
					m_currEntry.ClonedObjStack.CopyTo (arrClone, 0);
					for (int i = arrClone.GetLength (0) - 1; i >= 0; i--)
					{
						BaseObject obj = arrClone.GetValue (i) as BaseObject;
						undoRedoEntry.AddOneElement (obj, redoStack);
					}
				}
				else
				{
					Array arrGuids = Array.CreateInstance (typeof (object), m_currEntry.ObjStack.Count);
					m_currEntry.ObjStack.CopyTo (arrGuids, 0);
					Array arrClonedGuids = Array.CreateInstance (typeof (object), m_currEntry.ClonedObjStack.Count);
					m_currEntry.ClonedObjStack.CopyTo (arrClonedGuids, 0);
					for (int i = arrGuids.GetLength (0) - 1; i >= 0; i--)
					{
						Guid guid = (Guid) arrClonedGuids.GetValue (i);
						undoRedoEntry.AddOneElement (guid, undoStack);
						undoRedoEntry.AddOneElement (guid, redoStack);
					}
				}
				// manage undo-stack and listbox
				if (RedoStackMax (m_undoStack))
					RemoveOneEntry (m_undoStack, true);
				m_undoStack.Push (undoRedoEntry);
				Application.AddToUndoListBox (undoRedoEntry.Description);
				// redo from current
				objsUpdate = m_currEntry.UndoRedo (false);
				m_currEntry.Clear ();
				m_currEntry = null;
				Application.MDIParent.UpdateModificationHowButtons (true);
				// refresh undo entries with the affected objects
				RedoClearRedoEntriesFor (m_undoStack, objsUpdate);
				if (m_doc != null)
					m_doc.SetModifiedFlag (true);
			}
		}
		// does stack contain undo-steps?
		public bool CanDoUndo ()
		{
			return m_undoStack.Count > 0;
		}
		// does stack contain redo-steps?
		public bool CanDoRedo ()
		{
			return m_redoStack.Count > 0;
		}

		#region Private methods
		/// <summary>
		/// Drops the oldest entry and its last list box line. CopyTo puts the top at index 0 and
		/// the bottom at ret, so pushing indices ret-1 down to 0 rebuilds the stack without the
		/// bottom. Example: top-to-bottom C,B,A gives ret 2, pushes B then C, leaving C,B.
		/// </summary>
		private void RemoveOneEntry (Stack stack, bool isUndoStack)
		{
			int ret = stack.Count - 1;
			Array arr = Array.CreateInstance (typeof (object), stack.Count);
			stack.CopyTo (arr, 0);
			stack.Clear ();
			for (int i = ret - 1; i >= 0; i--)
				stack.Push (arr.GetValue (i) as UndoRedoEntry);
			if (isUndoStack)
				Application.RemoveFromUndoListBox (ret);
			else
				Application.RemoveFromRedoListBox (ret);
		}
		/// <summary>
		/// True when a cap is set and the stack has reached it. Example: cap 3 with 3 entries gives
		/// true, so the caller drops one before pushing.
		/// </summary>
		private bool RedoStackMax (Stack stack)
		{
			if (m_iMaxCnt > 0)
				return stack.Count >= m_iMaxCnt;
			return false;
		}
		/// <summary>
		/// Discards every redo entry, clearing their object stacks, and empties the redo list box.
		/// </summary>
		private void ClearRedoEntries ()
		{
			Array arr = Array.CreateInstance (typeof (object), m_redoStack.Count);
			m_redoStack.CopyTo (arr, 0);
			m_redoStack.Clear ();
			IEnumerator enu = arr.GetEnumerator ();
			while (enu.MoveNext ())
				(enu.Current as UndoRedoEntry).Clear ();
			Application.ClearRedoListBox ();
		}
		private void ClearRedoEntriesFor (BaseObject obj)
		{
			Array arr = Array.CreateInstance (typeof (object), m_redoStack.Count);
			m_redoStack.CopyTo (arr, 0);
			m_redoStack.Clear ();
			IEnumerator enu = arr.GetEnumerator ();
			int i = 0;
			while (enu.MoveNext ())
			{
				bool empty = false;
				(enu.Current as UndoRedoEntry).DeleteAllReferencedEntries (obj, out empty);
				if (!empty)
				{
					m_redoStack.Push (enu.Current as UndoRedoEntry);
					i++;
				}
				else
					Application.RemoveFromRedoListBox (i);
			}
		}
		/// <summary>
		/// Lets each entry in stack swap its stored objects for the matching ones in
		/// affectedObjects; the stack's entries stay the same.
		/// </summary>
		private void RedoClearRedoEntriesFor (Stack stack, BaseObjectCollList affectedObjects)
		{
			Array arr = Array.CreateInstance (typeof (object), stack.Count);
			stack.CopyTo (arr, 0);
			IEnumerator enu1 = arr.GetEnumerator ();
			while (enu1.MoveNext ())
				(enu1.Current as UndoRedoEntry).ChangeAffectedObjects (affectedObjects);
		}
		#endregion //Private methods
	}

	#region UndoManagerEventArgs
	/// <summary>
	/// Carries the sender object, an UndoType exposed as Description, and free-form data.
	/// </summary>
	public class UndoManagerEventArgs : EventArgs
	{
		#region Members
		private BaseObject m_sender;
		private UndoManager.UndoType m_description;
		private object m_data;
		#endregion //Members

		#region Constructor
		public UndoManagerEventArgs (BaseObject sender, UndoManager.UndoType description, object data)
		{
			m_sender = sender;
			m_description = description;
			m_data = data;
		}
		#endregion //Constructor

		#region Properties
		public BaseObject Sender
		{
			get { return m_sender; }
		}
		public UndoManager.UndoType Description
		{
			get { return m_description; }
		}
		public object Data
		{
			get { return m_data; }
		}
		#endregion //Properties
	}
	#endregion //UndoManagerEventArgs
}
