namespace Brivelin.CyCore
{
	/// <summary>
	/// Publicdescription why an object event was generated in the first place.
	/// </summary>

	public enum BaseObjectEventDescription
	{
     /// <summary> sender: IBaseObject; caller: IBaseObject </summary>
		ObjectChanged = 0,
     /// <summary> sender: IBaseObject; caller: IBaseObject </summary>
		ObjectDeleted,
     /// <summary> sender: IBaseObject; caller: IChildObject; args: moved-to-Document </summary>
		ObjectDocInserted,
     /// <summary> sender: IBaseObject; caller: IChildObject; args: moved-from-Document </summary>
		ObjectDocRemoved,
     /// <summary> sender: IBaseObject; caller: IReferencingObject; args: added-capsule </summary>
		ObjectReferenceAdded,
     /// <summary> sender: IBaseObject; caller: IReferencingObject; args: removed-capsule </summary>
		ObjectReferenceRemoved,
     /// <summary> sender: IBaseObject; caller: IReferencingObject; args: detached-capsule </summary>
		ObjectReferenceDetached = 16,
     /// <summary> sender: IBaseObject; caller: IReferencingObject; args: reattached-capsule </summary>
		ObjectReferenceReAttached,
     /// <summary> sender: IBaseObject; caller: IBaseObject; args: oldWCTranslation </summary>
		ObjectMoved = 6,
     /// <summary> sender: IBaseObject; caller: IBaseObject; args: oldWCRotation </summary>
		ObjectRotated,
     /// <summary> sender: IBaseObject; caller: IBaseObject; args: oldWCMirror </summary>
		ObjectMirrored,
     /// <summary> sender: IBaseObject; caller: IBaseObject; args: oldWCTransformation </summary>
		ObjectTransformed,
     /// <summary> sender: IBaseObject; caller: IResizableObject; args: oldResizeData </summary>
		ObjectResized,
     /// <summary> sender: IBaseObject; caller: IMaterialOwner; args: oldMaterialData </summary>
		ObjectMaterialDropped,
     /// <summary> sender: IBaseObject; caller: IUndo; args: undo-getting-inserted </summary>
		ObjectUndoInserted,
     /// <summary> sender: IBaseObject; caller: IUndo; args: undo-getting-removed </summary>
		ObjectUndoRemoved,
     /// <summary> sender: IBaseObject; caller: IUndo; args: undo-getting-changed </summary>
		ObjectUndoChanged,
     /// <summary> sender: IBaseObject; caller: IUndo; args: undo-getting-materialized </summary>
		ObjectUndoMaterialDropped,
     /// <summary> sender: IBaseObject; caller: IBaseObject; args: undo-details as string value </summary>
		ObjectAutoUpdated = 18,
		/// <summary>
		/// These three follow on from 18, taking 19, 20 and 21.
		/// </summary>
		ObjectFinalizedUpdate,
		ObjectFinalizedTransform,
		ObjectFinalizedResize,
		ClearReferences,
		// Named by 002's document viewer (a building, story or foil made current); nothing of this version raises it.
		EO_Select
	}

}
