/*
 * Holds one recorded operation as two stacks filled in pairs by AddElement: GUIDs for transform
 * types, the live object twice for inserts, deletes and material or texture drops, and otherwise
 * the live object plus a detached CloneUndo snapshot. UndoRedo pops the pairs, applies the
 * per-type action to the document, runs batch actions after the loop with view updates held back,
 * and returns the objects to redraw. UndoManager fills inverse entries directly through
 * AddOneElement and the stack properties, and keeps stored entries current through
 * ChangeAffectedObjects and DeleteAllReferencedEntries.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;
using Brivelin.CyGUI.Controls;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyCore.UndoRedo
{
	public class UndoRedoEntry
	{
		#region Members
		private readonly UndoManager m_manager;
		/// <summary>
		/// Partner of m_objStack: a snapshot, the same object or the same GUID, depending on the
		/// type.
		/// </summary>
		private readonly Stack m_clonedObjStack;
		/// <summary>
		/// Live objects, or GUIDs for transform types; popped together with m_clonedObjStack in
		/// UndoRedo.
		/// </summary>
		private readonly Stack m_objStack;
		private readonly UndoManager.UndoType m_type;
		private readonly string m_description;
		/// <summary>
		/// Type-specific payload such as a move vector or vector list, resize data, rotation,
		/// mirror data or a matrix; each case in UndoRedo that reads it casts it and does nothing
		/// when the cast fails.
		/// </summary>
		private readonly object m_data;
		#endregion //Members

		#region Constructor
		public UndoRedoEntry (UndoManager m, UndoManager.UndoType type, string desc, object data)
		{
			m_manager = m;
			m_type = type;
			m_description = desc;
			m_data = data;
			m_clonedObjStack = new Stack ();
			m_objStack = new Stack ();
		}
		#endregion //Constructor

		#region Private methods
		/// <summary>
		/// Returns each distinct non-null Foil of the objects in m_objStack. The stack is emptied
		/// and every element, null ones too, is pushed back.
		/// </summary>
		private BaseObjectCollList GetFoils ()
		{
			BaseObjectCollList list = new BaseObjectCollList ();
			Array arr = Array.CreateInstance (typeof (object), m_objStack.Count);
			m_objStack.CopyTo (arr, 0);
			m_objStack.Clear ();
			IEnumerator enu = arr.GetEnumerator ();
			while (enu.MoveNext ())
			{
				BaseObject obj = enu.Current as BaseObject;
				if (obj != null)
				{
					if (obj.Foil != null)
					{
						if (!list.Contains (obj.Foil))
							list.Add (obj.Foil);
					}
				}
				m_objStack.Push (obj);
			}
			return list;
		}
		/// <summary>
		/// Disposes obj if it implements IDisposable; other objects are left alone.
		/// </summary>
		private void DeleteReferencedEntry (BaseObject obj)
		{
			IDisposable disp = obj as IDisposable;
			if (disp != null)
				disp.Dispose ();
		}
		/// <summary>
		/// Keeps only the elements whose GUID differs from obj's, comparing a stored object's
		/// ObjectGuid or a stored Guid directly; empty reports whether nothing remains.
		/// </summary>
		private void DeleteAllReferencedEntries (Stack stack, BaseObject obj, out bool empty)
		{
			empty = false;
			Array arrStack = Array.CreateInstance (typeof (object), stack.Count);
			stack.CopyTo (arrStack, 0);
			stack.Clear ();
			IEnumerator enu = arrStack.GetEnumerator ();
			while (enu.MoveNext ())
			{
				BaseObject current = (enu.Current) as BaseObject;
				if (current != null)
				{
					if (current.ObjectGuid != obj.ObjectGuid)
						stack.Push (enu.Current);
				}
				else
				{
					Guid guid = (Guid) enu.Current;
					if (guid != obj.ObjectGuid)
						stack.Push (guid);
				}
			}
			empty = (stack.Count == 0);
		}
		#endregion //Private methods

		#region Public methods
		public void Clear ()
		{
			m_clonedObjStack.Clear ();
			m_objStack.Clear ();
		}
		/// <summary>
		/// Strips obj from both stacks; empty is true only when both end up empty, which makes
		/// UndoManager drop the entry. Example: ObjStack keeps one element and ClonedObjStack none,
		/// giving false.
		/// </summary>
		public void DeleteAllReferencedEntries (BaseObject obj, out bool empty)
		{
			empty = false;
			bool emptyObjs = false, emptyClone = false;
			DeleteAllReferencedEntries (m_objStack, obj, out emptyObjs);
			DeleteAllReferencedEntries (m_clonedObjStack, obj, out emptyClone);
			empty = emptyObjs && emptyClone;
		}
		/// <summary>
		/// Replaces each stored object with the object in affectedObjects that has the same
		/// ObjectGuid, keeps the others, and drops Guid.Empty GUIDs; only m_objStack changes.
		/// arrList holds the top at index 0, so pushing from the last index down restores the
		/// original order. Null or empty affectedObjects leaves the entry untouched.
		/// </summary>
		public void ChangeAffectedObjects (BaseObjectCollList affectedObjects)
		{
			if (affectedObjects == null || affectedObjects.Count == 0)
				return;
			Array arrStack = Array.CreateInstance (typeof (object), m_objStack.Count);
			m_objStack.CopyTo (arrStack, 0);
			m_objStack.Clear ();
			ArrayList arrList = new ArrayList ();
			IEnumerator enu = arrStack.GetEnumerator ();
			while (enu.MoveNext ())
			{
				BaseObject current = (enu.Current) as BaseObject;
				if (current != null)
				{
					foreach (BaseObject obj in affectedObjects)
						if (current.ObjectGuid == obj.ObjectGuid)
						{
							current = obj;
							break;
						}
					arrList.Add (current);
				}
				else
				{
					Guid guid = (Guid) enu.Current;
					if (guid != Guid.Empty)
						arrList.Add (guid);
				}
			}
			for (int i = arrList.Count - 1; i >= 0; i--)
			{
				BaseObject current = arrList[i] as BaseObject;
				if (current != null)
					m_objStack.Push (current);
				else if (arrList[i] != null && arrList[i] is Guid)
				{
					Guid guid = (Guid) arrList[i];
					if (guid != Guid.Empty)
						m_objStack.Push (guid);
				}
			}
		}
		/// <summary>
		/// Replays the entry on the document, backwards when isUndo is true, popping every pair
		/// from both stacks, so UndoManager builds the inverse entry before calling this. Inserted
		/// and Deleted ignore isUndo; UndoManager flips their type for the inverse entry instead.
		/// </summary>
		public BaseObjectCollList UndoRedo (bool isUndo)
		{
			// return object list of objects that need a re-draw
			// in order to undo/redo all objects
			BaseObjectCollList objsUpdate = new BaseObjectCollList ();
			// undo-redo-actions according to type
			int i = m_objStack.Count;
			// idx walks the per-object data lists (Vector3List or resize list) from the end, in
			// step with the stack pops. An element that is skipped because its object was not
			// found still advances idx.
			int idx = i - 1;
			BaseObject nObj = null, pObj = null;
			BaseObject pActionObj;

			# region Render action data

			// Objects collected for the batch calls after the loop; the delete and insert lists
			// feed ReInsertDeletedObjects and UndoRemove.
			BaseObjectCollList undoRedoList = new BaseObjectCollList ();
			BaseObjectCollList undoRedoListDelete = new BaseObjectCollList ();
			BaseObjectCollList undoRedoListInsert = new BaseObjectCollList ();

			// Move
			Vector3List vectors = new Vector3List ();
			// Rotate
			BaseObjectEventDataRotated dataRotated = null;
			if (m_type == UndoManager.UndoType.Rotated)
				dataRotated = m_data as BaseObjectEventDataRotated;
			// Resize
			List<BaseObjectEventDataResized> resizeList = new List<BaseObjectEventDataResized> ();
			// Transformation
			Matrix4 dataTransformed = null;
			if (m_type == UndoManager.UndoType.Transformed)
				dataTransformed = m_data as Matrix4;
			// Mirror
			BaseObjectEventDataMirrored dataMirrored = null;
			if (m_type == UndoManager.UndoType.Mirrored)
				dataMirrored = m_data as BaseObjectEventDataMirrored;
			// Change
			BaseObjectCollList changedList = null;

			# endregion //Render action data

			// View updates are held back during the replay and turned back on in finally only when
			// DisableAllViewMans returned true, so they are restored even if an action throws.
			bool backupStatus = m_manager.Document.DisableAllViewMans
								(ViewManEnableToggleFlags.AccumulateUpdates);
			try
			{
				// Changed entries bracket the replay with InitializeUndoReplaceObjects here and
				// FinalizeUndoReplaceObjects after the loop, over the foils of the stored objects.
				if (m_type == UndoManager.UndoType.Changed)
				{
					// save also the former foils in the undo or redo stack
					changedList = GetFoils ();
					changedList = m_manager.Document.InitializeUndoReplaceObjects (changedList);
				}
				for (int j = 0; j < i; j++)
				{
					Guid scannedGuid;
					// Transform types pop GUID pairs and act on the object found by the GUID;
					// other types pop object pairs, where nObj is the stored object, pObj its
					// partner and pActionObj the document's current object with pObj's GUID, which
					// may be null.
					if (m_type == UndoManager.UndoType.Moved ||
						m_type == UndoManager.UndoType.Rotated ||
						m_type == UndoManager.UndoType.Mirrored ||
						m_type == UndoManager.UndoType.Resized ||
						m_type == UndoManager.UndoType.Transformed)
					{
						scannedGuid = (Guid) m_objStack.Pop ();
						Guid clonedGuid = (Guid) m_clonedObjStack.Pop ();
						pActionObj = m_manager.Document.FindBaseObjectByGuid (clonedGuid) as BaseObject;
						// An object that no longer exists in the document is skipped for transform
						// types, together with its per-object data slot.
						if (pActionObj == null)
						{
							idx--;
							continue;
						}
					}
					else
					{
						nObj = (BaseObject) m_objStack.Pop ();
						pObj = (BaseObject) m_clonedObjStack.Pop ();
						pActionObj = m_manager.Document.FindBaseObjectByGuid (pObj.ObjectGuid) as BaseObject;
					}
					switch (m_type)
					{
						#region Moved/Rotated/Resized/Mirrored/Transformed
						case UndoManager.UndoType.Moved:
							{
								// A single Vector3 moves each object at once, inverted for undo; a
								// Vector3List pairs vectList[idx] with the popped object for one
								// MoveObjects call. Example: A, B, C recorded with vA, vB, vC pop
								// as C, B, A at idx 2, 1, 0, so each gets its own vector.
								if (m_data == null)
									continue;
								Vector3 vectAtOnce = m_data as Vector3; // same move-vector for all objects!
								if (vectAtOnce != null)
								{
									if (isUndo)
										m_manager.Document.MoveObject (pActionObj, vectAtOnce.Inverted (), false);
									else
										m_manager.Document.MoveObject (pActionObj, vectAtOnce, false);
								}
								else
								{
									Vector3List vectList = m_data as Vector3List;
									if (vectList != null && idx >= 0)
									{
										int iAdd1 = undoRedoList.Add (pActionObj as BaseObject);
										if (isUndo)
											vectors.Add (vectList[idx].Inverted ());
										else
											vectors.Add (vectList[idx]);
										idx--;
									}
								}
								continue;
							}
						case UndoManager.UndoType.Rotated:
							{
								// Undo re-attaches references before the object is queued; the
								// rotation itself runs once for all objects after the loop.
								if (dataRotated == null)
									continue;
								if (isUndo)
									(pActionObj as BaseObject).ReAttachReferences (); // you need to re-attach in order to rede-attach!
								int iAdd2 = undoRedoList.Add (pActionObj as BaseObject);
								continue;
							}
						case UndoManager.UndoType.Resized:
							{
								// Single resize data is applied per object at once, with old and
								// new geometry swapped for undo; a list supplies one entry per
								// object at idx for the batch ResizeObjects call.
								if (m_data == null)
									continue;
								BaseObjectEventDataResized data = m_data as BaseObjectEventDataResized;
								if (data != null)
								{
									if (isUndo)
									{
										BaseObjectEventDataResized undoData = new BaseObjectEventDataResized (data.newGeo, data.oldGeo);
										m_manager.Document.ResizeObject (pActionObj, undoData, false);
									}
									else
										m_manager.Document.ResizeObject (pActionObj, data, false);
								}
								else
								{
									List<BaseObjectEventDataResized> list = m_data as List<BaseObjectEventDataResized>;
									if (list != null && idx >= 0)
									{
										int iAdd1 = undoRedoList.Add (pActionObj as BaseObject);
										if (isUndo)
										{
											BaseObjectEventDataResized undoData = new BaseObjectEventDataResized (list[idx].newGeo, list[idx].oldGeo);
											resizeList.Add (undoData);
										}
										else
											resizeList.Add (list[idx]);
										idx--;
									}
								}
								continue;
							}
						case UndoManager.UndoType.Mirrored:
							{
								if (dataMirrored == null)
									continue;
								// you dont need to re-attach the plane because of the plane origin and normal
								int iAdd2 = undoRedoList.Add (pActionObj);
								if (isUndo)
									(pActionObj as BaseObject).ReAttachReferences (); // you need to re-attach in order to re-attach!
								continue;
							}
						case UndoManager.UndoType.Transformed:
							{
								// Queued for one TransformObjects call after the loop, with
								// references re-attached first on undo.
								if (dataTransformed == null)
									continue;
								int iAdd2 = undoRedoList.Add (pActionObj);
								if (isUndo)
									(pActionObj as BaseObject).ReAttachReferences (); // you need to re-attach in order to re-attach!
								continue;
							}
						#endregion //Moved/Rotated/Resized/Mirrored/Transformed

						#region Material dropped
						case UndoManager.UndoType.MaterialDropped:
							{
								// The document undoes or redoes the drop on the current object,
								// then pObj's related objects join the redraw list; texture drops
								// follow the same pattern with the same data type.
								if (m_data == null)
									continue;
								if (m_data is BaseObjectEventDroppedMaterial)
								{
									m_manager.Document.UndoReplaceMaterialOnBaseObject (pActionObj,
																						m_data as BaseObjectEventDroppedMaterial, isUndo);
									if (isUndo)
										pObj.ReAttachReferences (); // you need to re-attach in order to re-attach!
									pObj.GetUndoRedoObjects (objsUpdate);
								}
								continue;
							}
						#endregion //Material dropped

						#region Texture dropped
						case UndoManager.UndoType.TextureDropped:
							{
								if (m_data == null)
									continue;
								if (m_data is BaseObjectEventDroppedMaterial)
								{
									m_manager.Document.UndoReplaceTextureOnBaseObject (pActionObj,
																					   m_data as BaseObjectEventDroppedMaterial, isUndo);
									if (isUndo)
										pObj.ReAttachReferences (); // you need to re-attach in order to re-attach!
									pObj.GetUndoRedoObjects (objsUpdate);
								}
								continue;
							}
						#endregion //Texture dropped

						#region GroupObjects
						case UndoManager.UndoType.GroupObjects:
							{
								// Group entries store the BGroup as nObj; undo ungroups it and
								// redo regroups its object list into its Foil, both with
								// UndoMode.None.
								if (!(nObj is BGroup))
									continue; // error - something is wrong
								BGroup group = nObj as BGroup;
								if (isUndo)
									m_manager.Document.UngroupObjects (group, true, Document.UndoMode.None);
								else
									m_manager.Document.GroupObjects (nObj.Foil, group.BaseObjectList, true, Document.UndoMode.None);
								continue;
							}
						#endregion //GroupObjects

						#region UngroupObjects
						case UndoManager.UndoType.UngroupObjects:
							{
								// Reverse of GroupObjects: undo regroups and redo ungroups.
								if (!(nObj is BGroup))
									continue; // error - something is wrong
								BGroup group = nObj as BGroup;
								if (isUndo)
									m_manager.Document.GroupObjects (nObj.Foil, group.BaseObjectList, true, Document.UndoMode.None);
								else
									m_manager.Document.UngroupObjects (group, true, Document.UndoMode.None);
								continue;
							}
						#endregion //UngroupObjects

						#region Inserted
						case UndoManager.UndoType.Inserted:
							{
								// Only objects still in the document are collected, and all are
								// removed together by UndoRemove after the loop.
								if (pActionObj == null)
									continue;
								undoRedoListInsert.Add (pActionObj);
								continue; // jump over the other actions - will be removed below
							}
						#endregion //Inserted

						#region Deleted
						case UndoManager.UndoType.Deleted:
							{
								// The stored object itself, not a document lookup, is queued for
								// ReInsertDeletedObjects.
								int iAdd = undoRedoListDelete.Add (nObj);
								continue; // jump over the other actions - will be reinserted below
							}
						#endregion //Deleted
					}
					#region Changed
					// Reached only by types with no case above, such as Changed and Replace, since
					// every case ends in continue: pActionObj is reverted to or from pObj when it
					// still exists, and pObj's related objects join the redraw list.
					if (pActionObj != null)
						// then last action: undo replace or undo change
						m_manager.Document.UndoChangeReplaceObject (pActionObj, pObj);
					// add this object to the re-draw list
					pObj.GetUndoRedoObjects (objsUpdate);
					#endregion //Changed
				}
				#region Render-Actions OUT
				switch (m_type)
				{
					case UndoManager.UndoType.Changed:
						{
							if (changedList != null)
								m_manager.Document.FinalizeUndoReplaceObjects (changedList);
							break;
						}
					case UndoManager.UndoType.Moved:
						{
							// The objects were collected in pop order, which is newest first.
							// Reversing them restores the recording order that the vector and data
							// lists use. The vectors are reversed the same way.
							undoRedoList.Reverse ();
							vectors.Reverse ();
							m_manager.Document.MoveObjects (undoRedoList, vectors, false);
							break;
						}
					// Undo rotates by the negated angle around the same center and axis.
					case UndoManager.UndoType.Rotated:
						{
							undoRedoList.Reverse ();
							if (dataRotated != null)
							{
								if (isUndo)
									m_manager.Document.RotateObjects (undoRedoList, dataRotated.Center, dataRotated.Axis,
																	  -dataRotated.Angle, false);
								else
									m_manager.Document.RotateObjects (undoRedoList, dataRotated.Center, dataRotated.Axis,
																	  dataRotated.Angle, false);
							}
							break;
						}
					case UndoManager.UndoType.Resized:
						{
							// No Reverse here: undoRedoList and resizeList were filled in the same
							// pop order, so entry k of each still belongs together.
							m_manager.Document.ResizeObjects (undoRedoList, resizeList, false);
							break;
						}
					// The same mirror serves undo and redo, since mirroring twice across one plane
					// restores the original.
					case UndoManager.UndoType.Mirrored:
						{
							undoRedoList.Reverse ();
							if (dataMirrored != null)
								m_manager.Document.MirrorObjects (undoRedoList, dataMirrored.Center,
																  dataMirrored.Axis, false);
							break;
						}
					// Undo applies the inverse matrix.
					case UndoManager.UndoType.Transformed:
						{
							undoRedoList.Reverse ();
							if (dataTransformed != null)
							{
								if (isUndo)
									m_manager.Document.TransformObjects (undoRedoList, dataTransformed.Inverse (), false);
								else
									m_manager.Document.TransformObjects (undoRedoList, dataTransformed, false);
							}
							break;
						}
					// Re-inserts; through the type flip in UndoManager this serves both undoing a
					// delete and redoing an insert.
					case UndoManager.UndoType.Deleted:
						{
							m_manager.Document.ReInsertDeletedObjects (undoRedoListDelete);
							break;
						}
					// Removes the objects; serves both undoing an insert and redoing a delete.
					case UndoManager.UndoType.Inserted:
						{
							m_manager.Document.UndoRemove (undoRedoListInsert);
							break;
						}
				}
			}
			finally
			{
				if (backupStatus)
					m_manager.Document.EnableAllViewMans (true);
			}
			#endregion //Render-Actions OUT

			return objsUpdate;
		}
		/// <summary>
		/// Records obj in both stacks. Transform types store only its GUID; inserts, deletes and
		/// drops store obj itself; every other type stores obj plus a CloneUndo snapshot drawn with
		/// priority 1, with references detached and obj's selection state. The snapshot reflects
		/// obj at the moment of this call, so it must run before obj is changed.
		/// </summary>
		public void AddElement (BaseObject obj)
		{
			BaseObject cloned = null; // this object will be cloned for the undo/redo-stacks
			switch (m_type)
			{
				case UndoManager.UndoType.Moved:
				case UndoManager.UndoType.Rotated:
				case UndoManager.UndoType.Mirrored:
				case UndoManager.UndoType.Transformed:
				case UndoManager.UndoType.Resized:
					{
						m_objStack.Push (obj.ObjectGuid); // store only GUIDs of objects
						m_clonedObjStack.Push (obj.ObjectGuid);
						return;
					}
				case UndoManager.UndoType.Inserted:
				case UndoManager.UndoType.Deleted:
				case UndoManager.UndoType.MaterialDropped:
				case UndoManager.UndoType.TextureDropped:
					{
						break;
					}
				default:
					{
						cloned = (BaseObject) obj.CloneUndo (); // here: clone from former state
						cloned.DrawingPriority = 1;
						cloned.DetachReferences ();     // refer to the entities that will be used in the
						// undo/redo-method like CopyFrom method
						cloned.IsSelected = obj.IsSelected;
						break;
					}
			}
			m_objStack.Push (obj);
			m_clonedObjStack.Push (cloned != null ? cloned : obj);
		}
		/// <summary>
		/// Pushes straight onto the given stack without cloning; UndoManager uses it to fill an
		/// inverse entry's stacks.
		/// </summary>
		public void AddOneElement (BaseObject obj, Stack stack)
		{
			stack.Push (obj);
		}
		public void AddOneElement (Guid guid, Stack stack)
		{
			stack.Push (guid);
		}
		#endregion //Public methods

		#region Properties
		/// <summary>
		/// The live stacks, not copies; UndoManager reads and fills them directly.
		/// </summary>
		public Stack ObjStack
		{
			get { return m_objStack; }
		}
		public Stack ClonedObjStack
		{
			get { return m_clonedObjStack; }
		}
		public UndoManager.UndoType TheType
		{
			get { return m_type; }
		}
		public string Description
		{
			get { return m_description; }
		}
		public object Data
		{
			get { return m_data; }
		}
		#endregion //Properties
	}
}
