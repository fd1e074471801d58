using System;

using Brivelin.PrilaZo;
using Brivelin.CyMath;
using PlaneType = Brivelin.CyMath.Util.PlaneType;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.SceneGraph;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.UndoRedo;

namespace Brivelin.CyCore.Tools.MultiCopy
{
	public class ToolMultiCopy : Tool
	{
			// Fields

		private readonly BaseObject baseObject; // The object that is currently translated

		/// <summary>
		/// When a multi copy is done (in Finish), every item in translations
		/// gets translated with the translationStart or if not defined
		/// with the objects midpoint in the document coordinate system.
		/// </summary>
		private readonly Vector3 translationStart = new Vector3 ();
		
		/// <summary>
		/// The vectors that will translated each copy. Size is from 0 to numberOfCopies in
		/// the options. This vectors coordinates are exprected to be in the document
		/// coordinate system.
		/// </summary>
		/// <remarks>
		/// This vector is automatically generated according to the selected options.
		/// </remarks>
		private readonly Vector3List		translatedPoints = new Vector3List ();
		
		/// <summary>
		/// This is a union of all the object that will be translated
		/// in the document coordinate system.
		/// </summary>
		private readonly BoundingBox				clearanceBounds = new BoundingBox();


			// Options

		private readonly ToolMultiCopyOptions		options = new ToolMultiCopyOptions ();


			// Constructors

		/// <summary>
		/// Construction from document.
		/// </summary>
		public ToolMultiCopy ( Document doc, BFoil foil ) : base ( doc, foil, null, null,
			ExclusiveMode.Exclusive )
		{
			this.restrictToWorkingPlane = false;
			
			// With no usable selection, baseObject stays null and cursor and options control are
			// not created; Finish then returns Done without copying.
			if ( document.SelectedObjects.Count == 0 )
				return;
				
			baseObject = document.SelectedObjects[0] as BaseObject;
			if ( baseObject == null || ! baseObject.IsMutableBy ( Modifications.Copy ) )
				{
				baseObject = null;
				return;
				}
			
			// The object may narrow the permissions first; ApplyPermissions must run afterwards so
			// the stored plane and direction fit them.
			baseObject.ModifyMutationOptions ( Modifications.Copy, options );
			options.ApplyPermissions ();
			
				// Install constraints
			
			ToolConstraint translationSwitchConstraint = baseObject.GetMutationConstraint ( this,
				Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ );
			if ( translationSwitchConstraint != null )
				this.ToolConstraintStack.Push ( translationSwitchConstraint );
						
				// Setup default translation start
				
			Vector3 start = baseObject.GetMutationOrigin ( Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ );
			
			// Copied by value, so the field stays readonly while holding the object's own origin.
			translationStart.CopyValuesFrom ( start );
			
				// Update translations
				
			UpdateTranslations ();

				// Setup cursor

			cursor = new CursorMultiCopy ( this, baseObject );

				// Generate clearanceBounds

			if ( baseObject is BConstructionalElement )
				{
				// The clearance size comes from the 3D world bounds of the visualization; if there
				// is none, the bounds stay empty.
				BConstructionalElement item = (BConstructionalElement)baseObject;
				ISceneNode v = item.GetVisualizationObject ();
				if ( v != null )
					{
					IBounds newBounds = v.WorldBounds;
					this.clearanceBounds.AddBounds ( newBounds );
					}
				}
			else if ( currentViewMap is ViewMap2D ) // Only if in 2D
				{
				ViewMap2D		viewMap2D = (ViewMap2D)currentViewMap;
				
				Poly2 poly2 = baseObject.GetPoly2D ( viewMap2D.ViewMan as ViewMan2D );
				Vector3 v;
				IBounds newBounds = new BoundingBox();
				foreach ( Vector2 point in poly2.Points )
					{
					v = viewMap2D.ViewManCtoWorldC ( point );
					newBounds.AddPoint(v.x, v.y, v.z);
					}
				this.clearanceBounds.AddBounds ( newBounds );
				}

				// Update options control

			optionsControl = new ToolMultiCopyOptionsControl ( this, options );
		}

			
			// Framework Callbacks

		public override void OnActivate ()
		{
			base.OnActivate ();
			UpdateAllViews ( ViewUpdateReason.DrawCursor );
		}
			
		public override Result Finish ( bool aborted )
		{
			Result returnResult = base.Finish ( aborted );
			
			if ( ! aborted )
				{
				if ( returnResult == Result.Done )
					{
					// Nothing to copy. The tool is then not popped here.
					if ( baseObject == null || translatedPoints.Count == 0 )
						return Result.Done;
				
						// Do multi copy
					
					UpdateTranslations ();
					DoMultiCopy ();

						// Close ToolMultiCopy

					document.ToolStack.Pop ( Result.Done );

					return Result.Done;
					}
				}
				
			return returnResult;
		}
			

		protected override Result TransferPoint ( Vector3 point )
		{
			currentPoint = point;
			return MouseDownResult ();
		}

			
			// Tool Callbacks

		public override void SetStatusbarText ()
		{
			Application.StatusbarText = ResourceHelper.GetString ( "ToolMultiCopyStatusbar" );
		}
	

			// 2D Callbacks

		public override Result OnMouseEnter ( object sender, EventArgs e, IViewMapGeo viewMap )
		{
			return Result.GoOn;
		}

		public override Result OnMouseLeave ( object sender, EventArgs e, IViewMapGeo viewMap )
		{
			return Result.GoOn;
		}

		public override Result OnMouseMove ( object sender, System.Windows.Forms.MouseEventArgs e, IViewMapGeo viewMap )
		{
			UpdateCurrentFields ( viewMap, e.X, e.Y );

			UpdateSnapInfo ();

				// Apply constraints
				
			if ( ToolConstraintStack != null )
				ToolConstraintStack.ConstrainPoint ( this, ref currentPoint );

			Application.SetCurrentCoordinates ( currentPoint );

			SetStatusbarText ();

			return Result.GoOn;
		}

		public override Result MouseDownResult ()
		{
			return Result.GoOn;
		}
		
		
			// Properties

		/// <summary>
		/// The point the translations start from. This
		/// is a point in the document coordinate system.
		/// </summary>
		public virtual Vector3 StartPoint {
			get { return translationStart; }
			}


		/// <summary>
		/// Vector of translations applied to the object(s). This is
		/// a list of points in the document coordinate system.
		/// </summary>
		/// <remarks>
		/// This points will be traversed in the order from [0] to [end].
		/// Each item defines a new destination for the items.
		/// </remarks>
		public Vector3List Translations {
			get { return translatedPoints; }
			}


		/// <summary>
		/// Updates the cursors for all views.
		/// </summary>
		public void UpdateCursor ()
		{
			UpdateTranslations ();

			UpdateAllViews ( ViewUpdateReason.ClearCursor );
		    if (cursor is CursorMultiCopy)
		        {
		        CursorMultiCopy			cursorMultiCopy = (CursorMultiCopy)cursor;
		        
		        bool				is3DUpdated = false;

		        // The 3D cursor is updated once only, however many 3D view managers exist.
		        foreach(ViewMan viewMan in document.ViewManContainer)
		            {
		            if ( (viewMan is ViewMan3D) && is3DUpdated )
		                continue;

		            cursorMultiCopy.Update ( viewMan );

		            if ( viewMan is ViewMan3D )
		                is3DUpdated = true;
		            }
		        }
			UpdateAllViews ( ViewUpdateReason.DrawCursor );
		    }
	
			#region Helper methods

			/// <summary>
		/// Updates the translations list to the number of copies set in the options.
		/// They are in document coordinate system.
		/// </summary>
		private void UpdateTranslations ()
		{
			if ( options == null )
				return;

				// Create array of exact count

			if ( this.translatedPoints.Count > options.NumberOfCopies )
				this.translatedPoints.RemoveRange ( options.NumberOfCopies, this.translatedPoints.Count - options.NumberOfCopies );
				
			if ( this.translatedPoints.Count < options.NumberOfCopies )
				for ( int ix = this.translatedPoints.Count; ix < options.NumberOfCopies; ix ++ )
					this.translatedPoints.Add ( new Vector3 () );
						

				// Default settings

			double distance = 0.0;
			double angle = 0.0;
			// Each copy is placed relative to the previous one, not to the start.
			Vector3 lastPoint = new Vector3 ( this.translationStart );


				// Calculate

			for ( int ix = 0; ix < this.translatedPoints.Count; ix ++ )
				{
				if ( ix == 0 ) // First iteration
					{
					// For example, distance 2, increase 1 and 3 copies give steps 2, 3, 4, so
					// offsets 2, 5, 9 from the start.
					distance = options.Distance;
					angle = options.Angle;
					
					// Clearance adds the object's extent along the step axis. Only exact 90 or 270
					// degrees use the second axis; other angles use the first. User dimensions
					// replace the measured box.
					if ( options.UseClearance )
						{
						double x = this.clearanceBounds.BoxMax.x - this.clearanceBounds.BoxMin.x;
						double y = this.clearanceBounds.BoxMax.y - this.clearanceBounds.BoxMin.y;
						double z = this.clearanceBounds.BoxMax.z - this.clearanceBounds.BoxMin.z;
						
						if ( options.UserDimensions != null )
							{
							x = options.UserDimensions.x;
							y = options.UserDimensions.y;
							z = options.UserDimensions.z;
							}
							
						switch ( options.Plane )
							{
							case PlaneType.PlaneXY:
							default:
								if ( ( Brivelin.CyMath.Util.NearEqual ( angle, Math.PI / 2.0 ) ) || ( Brivelin.CyMath.Util.NearEqual ( angle, Math.PI * 1.5 ) ) )
									distance = distance + y;
								else
									distance = distance + x;
								break;

							case PlaneType.PlaneXZ:
								if ( ( Brivelin.CyMath.Util.NearEqual ( angle, Math.PI / 2.0 ) ) || ( Brivelin.CyMath.Util.NearEqual ( angle, Math.PI * 1.5 ) ) )
									distance = distance + z;
								else
									distance = distance + x;
								break;
								
							case PlaneType.PlaneYZ:
								if ( ( Brivelin.CyMath.Util.NearEqual ( angle, Math.PI / 2.0 ) ) || ( Brivelin.CyMath.Util.NearEqual ( angle, Math.PI * 1.5 ) ) )
									distance = distance + z;
								else
									distance = distance + y;
								break;

							case PlaneType.PlaneSelf:
								// No clearance is added in the object's own plane.
								break;
							}
						}


					// The angle is measured from the in-plane direction perpendicular to the user
					// normal.
					if ( options.UserNormal != null )
						angle += options.UserNormal.Angle + Math.PI / 2.0;
					}
				else
					{
					// Both increases build up, so copy n gets Distance + n*IncreaseDistance;
					// clearance is added only once, through the first distance.
					distance = distance + options.IncreaseDistance;
					angle = angle + options.IncreaseAngle;
					}


				Vector3 translation;
				switch ( options.Plane )
					{
					case PlaneType.PlaneXY:
						translation = new Vector3 ( Brivelin.CyMath.Util.Cos ( angle ), Brivelin.CyMath.Util.Sin ( angle ), 0 );
						break;
						
					case PlaneType.PlaneXZ:
						translation = new Vector3 ( Brivelin.CyMath.Util.Cos ( angle ), 0, Brivelin.CyMath.Util.Sin ( angle ) );
						break;

					case PlaneType.PlaneYZ:
						translation = new Vector3 ( 0, Brivelin.CyMath.Util.Cos ( angle ), Brivelin.CyMath.Util.Sin ( angle ) );
						break;

					// The object's own plane is computed like XY here; the user normal only
					// rotates the angle.
					case PlaneType.PlaneSelf:
					default:
						translation = new Vector3 ( Brivelin.CyMath.Util.Cos ( angle ), Brivelin.CyMath.Util.Sin ( angle ), 0 );
						break;
					}

				lastPoint.Translate ( translation * distance );


					// Save result

				this.translatedPoints[ix].CopyValuesFrom ( lastPoint );
				}
		}
		

		/// <summary>
		/// Executes the multi copy. The method assumes that basedata
		/// is up to date (options etc. read-only). If you need to calculate
		/// the points, call UpdateTranslations beforehand.
		/// </summary>
		private void DoMultiCopy ()
		{
			if ( baseObject == null || translatedPoints.Count == 0 )
				return;

				// Execute the action
				
			bool viewsUpdatesWereEnabled = document.DisableAllViewMans (
				(ViewManEnableToggleFlags.WaitCursor | ViewManEnableToggleFlags.AccumulateUpdates)
				);
			try
				{
				// All clones form a single undo entry, so one undo removes every copy.
				document.DocUndoManager.OpenEntry ( UndoManager.UndoType.Inserted, ResourceHelper.GetString ( "ToolMultiCopyEntry" ), null, false );
				
				foreach ( Vector3 point in this.translatedPoints )
					document.CloneObject ( baseObject, point - this.translationStart, true );

				document.DocUndoManager.CloseEntry ();
				}
			finally
				{
				// Views are re-enabled only if they were enabled before, keeping any outer disable
				// in place.
				if ( viewsUpdatesWereEnabled )
					document.EnableAllViewMans ( true );
				}
			}
		#endregion Helper methods
		}
}
