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
		// names of other versions the 013 files use: same-meaning values, the rest added at the end.
		Added,
		After_Remove_Level,
		AngleChanged,
		AttributeUpdated,
		BuildingCutFillModified,
		BuildingNewStoryInserted,
		CreatedNew,
		Cut,
		DirectionChanged,
		Drop,
		Duplicated,
		ElementExternalGeometry,
		ElementLayout,
		ElementModify,
		ElementRecalculate,
		ElementRefresh,
		ElementVariantChange,
		ExchangeRef,
		FoilReInserted,
		Information,
		Insert,
		InsertedCopy,
		InsertedCopyEnd,
		InsertedToFoil,
		LevelChanged,
		LodChanged,
		MaterialChanged,
		Mirroring,
		Modified,
		ModifiedOtherBaseObject,
		ModifiedRemoved,
		ModifiedViewMan,
		ModifyCutoutAdded,
		Move,
		MovedObject,
		Moving,
		NameChanged,
		None,
		ObjectCloned,
		ObjectCreate,
		ObjectModified,
		ObjectRead,
		ObjectReferencesReseted,
		ObjectReferencesReseting,
		ObjectRemoved,
		OriginChanged,
		PLANE_NORMALVECTORS,
		ParentChanged,
		ParentalOwnershipChanged,
		Paste,
		PointChanged,
		Properties,
		PropertySetChanged,
		RECALC,
		ReactSelected,
		ReferencedValueUpdated,
		RemoveObject,
		RemovedCopy,
		RemovedCopyEnd,
		RemovingObject,
		RenderingProperties,
		ReplacedObject,
		RotateAxes,
		RotatedBy180,
		RotatedBy270,
		RotatedBy90,
		RotatedByAnyAngle,
		RotatedObject,
		Rotating,
		SecondActivationAcknowledged,
		SetMaterial,
		ShapeChanged,
		SwitchedView,
		TransAppeared,
		TransRemoved,
		Transaction,
		Transform,
		TransformedObject,
		Transforming,
		Translated,
		Undefined,
		Updated,
		UserActionDeleted,
		ValueViewUpdated,
		ViewDeleted,
		ViewViewAttached,
		ViewViewDetached,
		WALL_CLIPPING,
		Changed = ObjectChanged,
		Deleted = ObjectDeleted,
		Dropped = ObjectMaterialDropped,
		Inserted = ObjectDocInserted,
		Mirrored = ObjectMirrored,
		Moved = ObjectMoved,
		Removed = ObjectDocRemoved,
		Resized = ObjectResized,
		Rotated = ObjectRotated,
		Transformed = ObjectTransformed
	}

}
