/*
 * Implements the select tool, which picks objects by click, by dragged rectangle or pans the view,
 * depending on the behaviour flags. OnMouseDown records firstPoint and fills the two static
 * selection lists. OnMouseMove reads those lists to decide whether a drag is starting. OnMouseUp
 * then either selects by rectangle or pans, using firstPoint and the last currentPoint. Because
 * the lists are static, every ToolSelect instance shares them, and CurrentSelection exposes them
 * to outside code.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.MeltaBex.Public;

using Brivelin.CyCore.Cursors;

namespace Brivelin.CyCore.Tools
{
	/// <summary>
	/// <c>ToolSelect</c> is a <c>Tool</c> derivate that provides methods to select <c>BaseObject</c>s.
	/// </summary>
	public class ToolSelect : Tool
	{
		/// <summary>
		/// Flags combine bitwise, so MultiSelect | RectSelect has the value 3 and sets both
		/// multiSelect and rectSelect in the constructor.
		/// </summary>
		[Flags]
		public enum BehaviourFlags { None = 0, MultiSelect = 1, RectSelect = 2, PanMode = 4 };
		protected bool multiSelect, rectSelect, panMode, addSelect;
		protected Vector3 firstPoint;
		private bool dragging;
		/// <summary>
		/// Measured in world coordinates between firstPoint and the mouse position; a move of 0.03
		/// from the press point is ignored and does not start a drag.
		/// </summary>
		private const double MinDragDistance = 0.05;
		/// <summary>
		/// Creates a new <c>ToolSelect</c> instance.
		/// </summary>
		/// <param name="doc">The <c>Document</c>.</param>
		/// <param name="behaviourFlags">The flags that determine the selection behaviour.</param>
		public ToolSelect( Document doc, BehaviourFlags behaviourFlags ) : base( doc, null, null, null, ExclusiveMode.Exclusive )
		{
			this.multiSelect = ( ( behaviourFlags & BehaviourFlags.MultiSelect ) == BehaviourFlags.MultiSelect );
			this.rectSelect = ( ( behaviourFlags & BehaviourFlags.RectSelect ) == BehaviourFlags.RectSelect );
			this.panMode = ( ( behaviourFlags & BehaviourFlags.PanMode ) == BehaviourFlags.PanMode );
			// Shift is sampled only once, when the tool is constructed, and only when multiSelect
			// is set; pressing Shift later does not change addSelect.
			addSelect = multiSelect ? ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift : false;
			if ( cursor is CursorStandard )
			{
				((CursorStandard)cursor).TypeOfCursor = CursorStandard.CursorType.None;
			}
		}
  #region Members
		/// <summary>
		/// <c>SelectionList</c> containing the <c>Selection</c>s selected by the current 'Select'-<c>Tool</c>
		/// </summary>
		protected static SelectionList currentSelection = new SelectionList();
		/// <summary>
		/// <c>SelectionList</c> containing the <c>Selection</c>s that were selected before the <c>Tool</c> was activated
		/// </summary>
		protected static SelectionList selectionObjects = new SelectionList();
  #endregion
  #region Properties
		public static SelectionList CurrentSelection { get { return currentSelection; } }
  #endregion
  #region Event Handler
		public override Tool.Result OnMouseDown( object sender, MouseEventArgs e, IViewMapGeo viewMap )
		{
			// Each press starts with no drag, so OnMouseUp only acts on a rectangle or pan when
			// OnMouseMove has set dragging since this press.
			dragging = false;
			currentViewMap = viewMap; // für die Statusbar
			currentPixPoint = new Point( e.X, e.Y );
			lastCurrentPoint = currentPoint;
			currentPoint = viewMap.DCtoWC( currentPixPoint );
			firstPoint = new Vector3( currentPoint );
			currentSelection.Clear(); // hier erst, damit es für ConstrainBeginDrag schon vorhanden ist
			currentSelection.BangPoint = currentPoint;
			currentSelection.ViewMap = viewMap;
			selectionObjects.Clear();
			// In rectangle mode no point selection happens here, so currentSelection stays empty
			// and OnMouseMove will start a drag.
			if ( rectSelect )
			{
				if ( panMode )
				{
					FormCursor = System.Windows.Forms.Cursors.Hand;
				}
				return Result.GoOn;
			}
			if ( viewMap.SelectByPoint( currentPoint, currentSelection ) )
			{
				// Cycles through overlapping hits: the index after the last already-selected hit
				// is picked, wrapping to 0. With three hits and index 1 selected, index 2 is
				// chosen; with index 2 selected it wraps to index 0.
				int preSelIx = 0;
				for ( int preSel = 0; preSel < currentSelection.Count; preSel++ )
				{
					if ( currentSelection[preSel].SelectedObject.IsSelected )
					{
						preSelIx = preSel + 1;
						if ( preSelIx >= currentSelection.Count )
						{
							preSelIx = 0;
						}
					}
					// Every hit is copied here, so OnMouseMove can still find an already-selected
					// object after currentSelection is cut down to one entry.
					selectionObjects.Add( currentSelection[preSel] );
				}
				Selection selection = currentSelection[preSelIx];
				currentSelection.Clear();
				currentSelection.Add( selection );
				// Replaces the document selection unless addSelect is set, in which case the
				// picked object is added.
				document.SelectObjects( currentSelection, ! addSelect );
				UpdateAllViews( ViewUpdateReason.ClearCursor );
			}
			else if ( ! addSelect )
			{
				// Nothing was hit and addSelect is false, so the empty list is passed with replace
				// set.
				document.SelectObjects( currentSelection, ! addSelect );
			}
			return Result.GoOn;
		}

		public override Tool.Result OnMouseMove( object sender, MouseEventArgs e, IViewMapGeo viewMap )
		{
			Point mousePoint = new Point( e.X, e.Y );
			Vector3 hitPoint = viewMap.DCtoWC( mousePoint );
			// firstPoint is null until the first mouse press; small jitter below MinDragDistance
			// keeps the tool running without any update.
			if ( firstPoint == null ||
				 firstPoint.GetDistanceTo( hitPoint ) < MinDragDistance )
			{
				return Result.GoOn;
			}
			// A move with neither the left nor the middle button held ends the tool.
			if ( e.Button != MouseButtons.Left && e.Button != MouseButtons.Middle )
			{
				return Result.Done;
			}
			currentPixPoint.X = e.X;
			currentPixPoint.Y = e.Y;
			lastCurrentPoint = currentPoint;
			currentPoint = viewMap.DCtoWC( currentPixPoint );
			Application.SetCurrentCoordinates( currentPoint );
			SetStatusbarText();
			BaseObject selectedObject = null;
			// if an object is currently selected we don't change the cursor if the mouse is over it.
			foreach ( Selection sel in selectionObjects )
			{
				if ( sel.SelectedObject.IsSelected )
				{
					selectedObject = sel.SelectedObject;
				}
			}
			if ( selectedObject == null )
			{
				if ( currentSelection.Count == 1 )
				{
					selectedObject = currentSelection[0].SelectedObject;
				}
			}
			// A drag only starts when nothing was hit by the press, which is always the case in
			// rectangle mode.
			if ( selectedObject == null )
			{
				if ( currentSelection.Count == 0 )
				{
					if ( ! dragging )
					{
						dragging = true;
						if ( ! panMode )
						{
							// The rectangle cursor is created once per drag, because dragging is
							// set in the same step.
							cursor = new CursorSelectionRect( this );
						}
					}
				}
			}
			if ( currentPoint != lastCurrentPoint )
			{
				UpdateAllViews( ViewUpdateReason.ReplaceCursor );
			}
			return Result.GoOn;
		}

		public override Tool.Result OnMouseUp( object sender, MouseEventArgs e, IViewMapGeo viewMap, ContextMenu contextMenu )
		{
			if ( panMode )
			{
				FormCursor = System.Windows.Forms.Cursors.Default;
			}
			if ( dragging )
			{
				UpdateAllViews( ViewUpdateReason.ClearCursor );
				if ( ! panMode )
				{
					Vector3 lowerLeft = firstPoint;
					Vector3 upperRight = currentPoint;
					if ( viewMap is ViewMap2D ) // Weil die Cam der 2D Ansicht in ViewMan2D nicht exakt positioniert ist
					{
						ViewMan2D viewMan = viewMap.ViewMan as ViewMan2D;
						if ( viewMan != null )
						{
							lowerLeft = viewMan.WCtoViewManC( firstPoint );
							upperRight = viewMan.WCtoViewManC( currentPoint );
						}
					}
					// Normalises the corners. For example, first (5,1) and current (2,4) give
					// lower-left (2,1) and upper-right (5,4).
					Vector2 lowerLeft2 = new Vector2( Util.Min( lowerLeft.x, upperRight.x ),
													  Util.Min( lowerLeft.y, upperRight.y ) );
					Vector2 upperRight2 = new Vector2( Util.Max( lowerLeft.x, upperRight.x ),
													  Util.Max( lowerLeft.y, upperRight.y ) );
					
					BBox2 bBox = new BBox2( lowerLeft2, upperRight2 );

					if ( viewMap.SelectByRect( bBox, currentSelection ) )
					{
						document.SelectObjects( currentSelection, ! addSelect );
					}
				}
				else
				{
					ViewMapGeo viewMapGeo = viewMap as ViewMapGeo;
					if ( viewMapGeo != null )
					{
						// This local firstPoint shadows the field, which is why the field is
						// reached through this.firstPoint.
						Point firstPoint = viewMap.WCtoDC( this.firstPoint );
						Point lastPoint = viewMap.WCtoDC( currentPoint );
						Point panPoint = new Point( lastPoint.X - firstPoint.X,
													lastPoint.Y - firstPoint.Y );
						// Pans by the negated pixel delta. A drag from (100,100) to (130,90) gives
						// a delta of (30,-10), so PanStepXY(-30,10) is called.
						viewMapGeo.PanStepXY( -panPoint.X, -panPoint.Y );
						viewMapGeo.UpdateView( ViewUpdateReason.InvalidateView, viewMapGeo );
					}
				}
			}
			return Result.Done;
		}

		public override Tool.Result OnDoubleClick( object sender, EventArgs e, IViewMapGeo viewMap )
		{
			// The properties dialog opens only when exactly one object is in the shared current
			// selection.
			if ( currentSelection.Count == 1 )
			{
				document.PropertiesDialog( viewMap );
			}
			return Result.Done;
		}
  #endregion
  #region Methods
  	/// <summary>
  	/// Returns the world point of the last mouse press, or null before any press.
  	/// </summary>
  	public Vector3 FirstPoint { get { return firstPoint; } }
  #endregion
	}
}
