using System;


namespace Brivelin.CyCore.V2D
{

	/// <summary>
	/// Each value is a single bit, so values can be combined with OR, tested with AND, and new
	/// members must take the next unused bit.
	/// </summary>
	[Flags]
	public enum V2DObjectBehaviorFlags : uint
	{
		None					= 0x0000,
		/// <summary>
		/// An object inserted without Visible is not drawn, even if it is Selectable or Snapable.
		/// </summary>
		Visible					= 0x0001,
		Selectable				= 0x0002,
		Snapable				= 0x0004,
		Infinite				= 0x0008,
		DrawSelectedOnly		= 0x0010,
		SupportObject			= 0x0020,
		DrawHighlightedOnly		= 0x0040,
		DrawAlwaysNormal		= 0x0080,
		DontSaveToSymbol		= 0x0100,
		DontCursorLines			= 0x0200,
		OnPlane					= 0x0400,
		UseFill					= 0x0800,
		// names of other versions the 013 files use: same-meaning values, the rest added at the end.
		AccurateSelection = 0x1000,
		BlockHighlight = 0x2000,
		BlockSelect = 0x4000,
		Boundary = 0x8000,
		DyingOnSelect = 0x10000,
		Editable = 0x20000,
		HideOnCreate = 0x40000,
		Highlightable = 0x80000,
		IsDynamic = 0x100000,
		Measures = 0x200000,
		MouseSensitive = 0x400000,
		MoveToBack = 0x800000,
		SelectableByGroup = 0x1000000,
		Selectable_ByEdge = 0x2000000,
		SelectionNotSensitive = 0x4000000,
		ToggleChangesGeo = 0x8000000,
		UseOffset = 0x10000000,
		Visualize_EdgeOnly = 0x20000000,
		Visualize_ShowPoints = 0x40000000,
		ALWAYS_INSERTING = Visible,
		All = 0xFFFFFFFF,
		BoundingBoxMask = Boundary,
		CanHover = Highlightable,
		CanMove = Editable,
		CanResize = Editable,
		CanSelect = Selectable,
		CanSnap = Snapable,
		Default = Visible|Selectable|Snapable,
		Deletable = Editable,
		DisplayFlags = Visible,
		DragMask = Editable,
		ExtentsFather = Boundary,
		FASTER_TRIM = None,
		Floor = Boundary,
		Frame = Boundary,
		GripPoints = Editable,
		HasDimensions = Measures,
		Highlight = Highlightable,
		Hilightable = Highlightable,
		IsSnappable = Snapable,
		Line = Boundary,
		Moveable = Editable,
		RECENTER = None,
		Rep2D = Boundary,
		SelectMask = Selectable,
		SelectableByObject = Selectable,
		Selectable_ByEdgeEndPoint = Selectable_ByEdge,
		Snap = Snapable,
		Snappable = Snapable,
		StandardAecElement = Boundary,
		Transformable = Editable,
		Updatable = Editable,
		UseTextureAsFill = UseFill,
		VisibleMask = Visible,
		// behaviours of another version that 006's roof elements set; the core knows none of them
		ClearArea = None,
		HatchClickable = None,
		NON_RECONFIGURABLE = None,
		ObjIsCuttable = None,
		ObjIsProjectable = None,
		ObjIsShadowable = None,
		RENDERED_ON_PRINT = None,
		RenderToFront = None,
		UnsuitableForBroken = None,
		UnsuitableForDistanceCalculation = None,
		UnsuitableForMirenboy = None,
		WorldSystem = None,
		beNotMovableInHistoryContext = None
	}

}
