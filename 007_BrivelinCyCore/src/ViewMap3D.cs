/*
 * Runs an interactive 3D view map. A scene graph holds an internal camera and five fixed lights,
 * and a renderer attached to the view's form window draws it. Mouse and keyboard handlers turn
 * drags into selection, a pushed move tool, panning, orbiting or zooming, unless a tool on the
 * tool stack claims the input. Hover snapping records the node under the cursor, which a later
 * click selects. The raytracing and walkthrough flags are shared state: painting and input
 * handlers do nothing while either is set. Appearance setters write through to the renderer and,
 * when the foil is a BView3D, into its stored properties.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Text;

using Brivelin.CyCore.Printing;
using Brivelin.CyCore.Tools;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyMath.HiddenLine;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath.Collections;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore
{
	/// <summary>
	/// The scene graph, renderer, camera and lights exist from construction until OnClosed, which
	/// sets them to null. Members below that use them without a check require the view to be open.
	/// </summary>
	public class ViewMap3D : ViewMapGeo
	{
		/// <summary>
		/// Scene graph holding the camera, the five lights and every visual node added through
		/// AddVisuObject. OnClosed disposes it.
		/// </summary>
		protected ISceneGraph		world;
		/// <summary>
		/// Interactive renderer, created by name. It draws into the form only while
		/// AttachWorldViewToWindow has it attached. It also does coordinate conversion, picking,
		/// snapping, panning and zooming for this view.
		/// </summary>
		protected IRenderer		worldView;

		/// <summary>
		/// Ambient light. ResetLights enables it with intensity 0.15.
		/// </summary>
		protected ILightNode		lightA;
		/// <summary>
		/// Four directional lights. After ResetLights their intensities are 1.0, 0.5, 0.3 and 0.1,
		/// and only light0 casts shadows.
		/// </summary>
		protected ILightNode		light0, light1, light2, light3;
		/// <summary>
		/// Camera flagged internal. Every render, pick and navigation call passes it together with
		/// the scene graph.
		/// </summary>
		protected ICameraNode		camera;

		/// <summary>
		/// File name of the background image, as last set through BackgroundImageFileName or the
		/// background menu commands. It is empty when no image was chosen.
		/// </summary>
		protected string		backpicURL = String.Empty;

		/// <summary>
		/// False until InitViewMap completes. While false, AttachWorldViewToWindow frames the scene
		/// and sets a start camera, and OnVisibleChanged neither attaches nor detaches the
		/// renderer.
		/// </summary>
		private bool			active;

		/// <summary>
		/// Set while Raytrace or SavePicture runs; painting, mouse input and GetImage are skipped
		/// meanwhile. Clearing it (Escape in OnKeyUp) makes OnRaytraceAbort ask the renderer to
		/// stop.
		/// </summary>
		protected bool			raytracing = false;
		/// <summary>
		/// True from a right-button press until its release. Mouse moves during it zoom the view.
		/// </summary>
		protected bool			mouseRightTrack = false;
		/// <summary>
		/// True from a left-button press until its release. Mouse moves during it drag selected
		/// objects, pan with Shift, or orbit.
		/// </summary>
		protected bool			mouseLeftTrack = false;
		/// <summary>
		/// Node found by the last hover snap in OnMouseMove. OnMouseUp selects its root on a left
		/// click, and OnMouseMove uses it to decide whether a left drag moves objects.
		/// </summary>
		protected ISceneNode		lastPickedObject = null;
		/// <summary>
		/// World-space point hit by that same hover snap.
		/// </summary>
		protected Vector3		lastPickedPosition = null;
		/// <summary>
		/// Root node of the object whose drag pushed the move tool. Non-null means such a drag is
		/// in progress; OnMouseUp clears it on release.
		/// </summary>
		protected ISceneNode		draggedObject = null;
		/// <summary>
		/// Walkthrough flag. Like raytracing, it suppresses painting and input; Escape, closing or
		/// a visibility change clears it.
		/// </summary>
		protected bool			walkthrough = false;
		#region ViewMap3D()

		public ViewMap3D( IView view, ViewManGeo viewMan )
			:
			base( view, viewMan )
		{
			// The renderer is created before any scene content but is not yet attached to a
			// window. InitViewMap attaches it later.
			world = SceneManager.CreateSceneGraph();
			worldView = SceneManager.CreateRenderer( "CyRenderingVRay" );
			camera = SceneManager.CreateCameraNode();
			// The camera here, and the lights in ResetLights, are flagged internal. OnClosed
			// clears the flag on each before the scene graph is disposed.
			camera.IsInternal = true;
			
			world.AddObject( camera );

			lightA = SceneManager.CreateAmbientLight();
			world.AddObject( lightA );
			light0 = SceneManager.CreateDirectionalLight();
			world.AddObject( light0 );
			light1 = SceneManager.CreateDirectionalLight();
			world.AddObject( light1 );
			light2 = SceneManager.CreateDirectionalLight();
			world.AddObject( light2 );
			light3 = SceneManager.CreateDirectionalLight();
			world.AddObject( light3 );

			// Must follow the creation of all five lights, because ResetLights sets properties on
			// each one without a null check.
			ResetLights();

			// The stored view, 3D-snap and sun-and-moon settings are applied after the camera and
			// lights are in the scene graph. Whatever they change overrides the defaults
			// ResetLights just set.
			Application.VisuSettings.View.ApplyToViewMap( this );
			Application.VisuSettings.Snap3d.ApplyToViewMap( this );
			Application.VisuSettings.SunAndMoon.ApplyToViewMap( this );

			// Subscribes to north-arrow changes so sun-and-moon settings are reapplied; OnClosed
			// removes the subscription. If the document has no north arrow when the view is built,
			// none is watched for the life of this view.
			BNorthArrow northArrow = BNorthArrow.FindNorthArrow( view.Document );
			if ( northArrow != null )
			{
				northArrow.DelegateAddToEvent( new BaseObject.BaseObjectEventHandler(this.OnNorthArrowChangedEvent) );
			}
		}

		#endregion

		#region override void InitViewMap( Vector3 wcMin, Vector3 wcMax )

		/// <summary>
		/// Attaches the renderer to the window and then marks the view active. From then on,
		/// visibility changes attach and detach the renderer and the camera is no longer reset.
		/// </summary>
		public override void InitViewMap( Vector3 wcMin, Vector3 wcMax )
		{
			// Attach runs while active is still false, which is what makes it frame the scene and
			// place the start camera. Setting active first would skip that step.
			AttachWorldViewToWindow();

			active = true;
		}
		#endregion

		#region override Vector3 DCtoWC( Point pixPoint )

		/// <summary>
		/// Converts a pixel to the point where its view ray meets the working plane. The ray is
		/// turned into a line through its origin and origin plus direction. When the plane is not
		/// hit, a default-constructed Vector3 is returned rather than null.
		/// </summary>
		public override Vector3 DCtoWC( Point pixPoint )
		{
			Ray viewRay = GetViewRay( pixPoint );
			Line3	viewLine = new Line3( viewRay.origin, viewRay.origin + viewRay.direction );
			Vector3 planeIntersection;

			if ( WorkingPlane.Intersect( viewLine, out planeIntersection ) )
			{
				return planeIntersection;
			}
			else
			{
				return new Vector3();
			}
		}
		#endregion

		#region override Point WCtoDC( Vector3 worldPoint )

		public override Point WCtoDC( Vector3 worldPoint )
		{
			Vector2 sceneScreenPosition = worldView.WCtoDC( worldPoint );

			// Adding 0.5 before the int cast rounds non-negative coordinates to the nearest pixel:
			// 12.5 becomes 13 and 12.4 becomes 12. The cast truncates toward zero, so -0.7 gives
			// (int)(-0.2) = 0.
			return	new Point( (int)(sceneScreenPosition.x + 0.5), (int)(sceneScreenPosition.y + 0.5) );
		}
		#endregion

		#region override void UpdateView( ViewUpdateReason reason, IViewMap viewMap )

		public override void UpdateView( ViewUpdateReason reason, IViewMap viewMap )
		{
			// Views that are not forms, or forms that are hidden, are skipped, so no Graphics is
			// created for them. The Graphics created here is disposed once the overload below
			// returns.
			Form form = View as Form;
			if ( form == null )
			{
				return;
			}

			if ( !form.Visible )
			{
				return;
			}

			using ( Graphics graphics = form.CreateGraphics() )
			{
				UpdateView( reason, viewMap, graphics );
			}
		}
		#endregion

		#region override void UpdateView( ViewUpdateReason reason, IViewMap viewMap, Graphics graphics )

		public override void UpdateView( ViewUpdateReason reason, IViewMap viewMap, Graphics graphics )
		{
			switch ( reason )
			{
				// Erases the cursor only when it is not already cleared, then records that it is.
				// Repeated clear requests therefore erase only once.
				case ViewUpdateReason.ClearCursor: if ( !IsCursorCleared )
												   {
													   ToolStack.ClearCursor( graphics, this );
													   cursorCleared = true;
												   }
												   break;

				case ViewUpdateReason.ReplaceCursor: ToolStack.ReplaceCursor( graphics, this );
													 break;

				case ViewUpdateReason.DrawCursor: ToolStack.DrawCursor( graphics, this );
												  break;

				case ViewUpdateReason.DrawOldCursor: ToolStack.DrawOldCursor( graphics, this );
													 break;

				// Invalidate marks the whole form dirty, and Update paints it at once instead of
				// waiting for the next pass of the message loop.
				case ViewUpdateReason.InvalidateView: viewForm.Invalidate();
													  viewForm.Update();
													  break;
			}
		}

		#endregion

		#region override void Print()

		public override void Print()
		{
			// Printing stops silently in three cases: there is no print document, a before-print
			// listener sets returnValueAbort, or the page setup dialog is cancelled. Only when all
			// three checks pass is the view printed.
			PrintDocument printDocument = Application.PrintDocument;
			if ( printDocument == null )
			{
				return;
			}
			PrintViewEventArgs eventArgs = new PrintViewEventArgs( printDocument, this );
			printDocument.FireOnBeforePrintview( eventArgs );
			if( eventArgs.returnValueAbort )
			{
				return;
			}
			if( !printDocument.ShowPageSetup( false ) )
			{
				return;
			}
			printDocument.PrintView( this );
		}

		#endregion

		#region override void OnPaint( object sender, PaintEventArgs e )

		public override void OnPaint( object sender, PaintEventArgs e )
		{
			// The raytracers draw into the same window handle, so returning here keeps the
			// interactive renderer from painting over their output.
			if ( raytracing || walkthrough )
			{
				return;
			}

			worldView.Render( world, camera );
			if ( sender is Form )
			{
				bool validated = (sender as Form).Validate();
			}
		}
		#endregion

		#region override void OnSizeChanged( object sender, EventArgs e )

		public override void OnSizeChanged( object sender, EventArgs e )
		{
			// A minimized or collapsed form reports zero width or height. Resizing is skipped
			// then, so the renderer keeps its last size until a real size arrives.
			if ( viewForm.ClientSize.Width == 0 || viewForm.ClientSize.Height == 0 )
			{
				return;
			}

			if ( worldView != null )
			{
				// Also reached with null arguments from AttachWorldViewToWindow, which needs only
				// the current client size.
				worldView.Resize( viewForm.ClientSize.Width, viewForm.ClientSize.Height );
			}
		}
		#endregion

		#region override void OnClosed( object sender, EventArgs e )

		public override void OnClosed( object sender, EventArgs e )
		{
			// Teardown order: base handling first, then the renderer is detached from the window.
			// The internal flags on the lights and camera are cleared, then the renderer and
			// finally the scene graph that held those nodes are disposed.
			base.OnClosed( sender, e );

			DetachWorldViewFromHandle();

			lightA.IsInternal = false;
			light0.IsInternal = false;
			light1.IsInternal = false;
			light2.IsInternal = false;
			light3.IsInternal = false;
			lightA = null;
			light0 = null;
			light1 = null;
			light2 = null;
			light3 = null;

			camera.IsInternal = false;
			camera = null;

			SceneManager.DisposeRenderer( worldView );
			worldView = null;

			SceneManager.DisposeSceneGraph( world );
			world = null;

			// The north arrow is looked up again in the document. If it has been removed since
			// construction, no unsubscription happens.
			BNorthArrow northArrow = BNorthArrow.FindNorthArrow( view.Document );
			if ( northArrow != null )
			{
				northArrow.DelegateRemoveFromEvent( new BaseObject.BaseObjectEventHandler(this.OnNorthArrowChangedEvent) );
			}

			walkthrough = false;
			raytracing  = false;
		}
		#endregion

		#region override void OnVisibleChanged( object sender, EventArgs e )

		public override void OnVisibleChanged( object sender, EventArgs e )
		{
			// Before InitViewMap nothing is attached, so visibility changes are ignored until
			// then. Afterwards, showing the form attaches the renderer again and keeps the camera,
			// because active is true. Hiding it, or a sender that is not a form, detaches it.
			// Either way raytracing and walkthrough end.
			if ( active )
			{
				Form formSender = sender as Form;
				if ( formSender != null && formSender.Visible )
				{
					AttachWorldViewToWindow();
				}
				else
				{
					DetachWorldViewFromHandle();
				}

				walkthrough = false;
				raytracing  = false;
			}

			base.OnVisibleChanged( sender, e );
		}
		#endregion

		#region override void OnMouseMove( object sender, System.Windows.Forms.MouseEventArgs e )

		public override void OnMouseMove( object sender, System.Windows.Forms.MouseEventArgs e )
		{
			// Filled by SnapCursor below; stays default when no snap is found.
			SnapResult snapResult = default(SnapResult);

			// Navigation and hover snapping are suspended while raytracing or walking through.
			if ( raytracing || walkthrough )
			{
				return;
			}

			// An active tool receives moves through the base class. Holding Alt bypasses the tool,
			// so the camera can still be moved while a tool is active.
			if ( !ToolStack.IsEmpty )
			{
				if ( (Control.ModifierKeys & Keys.Alt) == 0 )
				{
					base.OnMouseMove( sender, e );
					return;
				}
			}

			// A drag begins only once the pointer is at least 3 pixels from the press point. dx =
			// 2, dy = 2 gives about 2.83 and is ignored; dx = 3, dy = 0 gives 3.0 and starts the
			// drag. Until then OnMouseUp treats the release as a click.
			if ( dragStarting )
			{
				int dx = e.X - mousePos.X;
				int dy = e.Y - mousePos.Y;
				if ( Math.Sqrt( dx*dx + dy*dy ) < 3.0 )
				{
					return;
				}
				else
				{
					dragStarting = false;
				}
			}

			// The renderer is null after OnClosed.
			if ( worldView == null )
			{
				return;
			}

			if ( mouseLeftTrack )
			{
				// A left drag that starts on a hovered node whose root object is selected becomes
				// a move of the selection instead of an orbit.
				if ( lastPickedObject != null || draggedObject != null )
				{
					if ( draggedObject == null )
					{
						// Root of the hovered node. Its GUID maps it back to the document object.
						draggedObject = lastPickedObject.Root;

						BaseObject root = View.Document.FindBaseObjectByGuid( draggedObject.GUID ) as BaseObject;
						if ( root != null && View.Document.SelectedObjects.Contains(root) )
						{
							int			numMutableObjects = 0;
							BaseObject	mutableObject = null;

							// Counts the selected objects that can move along at least one axis
							// and keeps the first of them.
							foreach ( IBaseObject obj in View.Document.SelectedObjects )
							{
								if ( obj.IsMutableBy(Modifications.MoveX) || obj.IsMutableBy(Modifications.MoveY) || obj.IsMutableBy(Modifications.MoveZ) )
								{
									numMutableObjects++;
									if ( mutableObject == null )
									{
										mutableObject = obj as BaseObject;
									}
								}
							}

							if ( numMutableObjects > 0 )
							{
								// Push TransformTool
								TransformEventArgs eventArgs = new TransformEventArgs( TransformEventArgs.eTransformtype.translation_global, View, Util.AxisType.XY, true, null, View.Document.SelectedObjects );
								// The document gets first chance to handle the transform; only
								// when OnCallTransformTool returns false is a tool pushed here. A
								// single movable object may supply its own move tool; otherwise,
								// or when it supplies none, a ToolMove is used. After the push,
								// later moves reach the tool through the check at the top of this
								// method unless Alt is held.
								if ( !View.Document.OnCallTransformTool( eventArgs ) )
								{
									Tool transformTool = null;
									if ( numMutableObjects == 1 && mutableObject != null )
									{
										transformTool = mutableObject.GetMutationTool( Modifications.MoveX | Modifications.MoveY | Modifications.MoveZ );
									}
									if ( transformTool == null )
									{
										transformTool = new ToolMove( ToolStack.Document, activeFoil, false, false, true );
									}
									ToolStack.Push( transformTool, true );
								}
								// Returns after the push whether or not the document handled it,
								// so this first move does not also orbit.
								return;
							}
							else
							{
								// No selected object can move, so draggedObject is cleared and the
								// drag falls through to pan or orbit.
								draggedObject = null;
							}
						}
						else
						{
							// The hovered object is not found in the document or is not selected,
							// so no object drag starts.
							draggedObject = null;
						}
					}
				}

				if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
				{
					// Shift-Key pressed, Pan
					int dx = mousePos.X - e.X;
					// Each delta is previous minus current position, so the renderer pans opposite
					// to the mouse motion. mousePos is then updated, so each move pans only by its
					// own increment.
					int dy = mousePos.Y - e.Y;
					worldView.PanBy( dx, dy, world, camera );
					mousePos.X = e.X;
					mousePos.Y = e.Y;
					viewForm.Invalidate();
					return;
				}

				// Rotate
				double phi = camera.Phi;
				// Each pixel of horizontal motion adds 0.75 to Phi, and each pixel of downward
				// motion subtracts 0.75 from Psi. Moving 4 pixels right and 2 down changes Phi by
				// +3.0 and Psi by -1.5.
				double psi = camera.Psi;
				phi += (e.X-mousePos.X)*0.75;
				psi -= (e.Y-mousePos.Y)*0.75;
				camera.SetPhiPsi( phi, psi );
				mousePos.X = e.X;
				mousePos.Y = e.Y;
				viewForm.Invalidate();
				return;
			}

			// Zoom runs only while the right button is held.
			if ( mouseRightTrack )
			{
				// Zoom
				if ( mousePos.Y - e.Y != 0 && !world.WorldBounds.Empty )
				{
					// Upward motion gives a positive difference: 20 pixels up gives a factor of
					// 1.1, and 20 pixels down gives 0.9. Purely horizontal motion, or a scene with
					// empty bounds, falls through to hover snapping.
					double zoomFactor = mousePos.Y - e.Y;
					zoomFactor = 1.0 + 0.005 * zoomFactor;
					worldView.ZoomFactor( zoomFactor, world, camera );
					mousePos.X = e.X;
					mousePos.Y = e.Y;
					viewForm.Invalidate();
					return;
				}
			}

			// Hover snapping records the node and point of a snap within the configured radius,
			// for later clicks and drags. Moving off every node clears lastPickedObject. An empty
			// scene is handed to the base class instead.
			if ( !world.Empty )
			{
				// The 0.5 offsets aim at the pixel center, matching GetViewRay.
				if ( worldView.SnapCursor( e.X+0.5, e.Y+0.5, world, camera, (ISceneNode)null, SnapFlags.SnapOnAll, (double)Application.Settings.Snap.SnapRadius, out snapResult ) )
				{
					lastPickedObject = snapResult.NodeHit;
					lastPickedPosition = snapResult.PointHit;
					return;
				}
				if ( lastPickedObject != null )
				{
					lastPickedObject = null;
					return;
				}
			}
			else
			{
				base.OnMouseMove( sender, e );
			}
		}
		#endregion

		#region override void OnMouseDown( object sender, MouseEventArgs e )

		public override void OnMouseDown( object sender, MouseEventArgs e )
		{
			if ( raytracing || walkthrough )
			{
				return;
			}

			// With a tool active and Alt not held, the press goes to the tool stack and no camera
			// tracking starts.
			if ( !ToolStack.IsEmpty )
			{
				if ( (Control.ModifierKeys & Keys.Alt) == 0 )
				{
					ToolStack.OnMouseDown( sender, e, this );
					return;
				}
			}

			// A second button pressed during a drag is ignored, so left and right tracking never
			// run at the same time.
			if ( mouseLeftTrack || mouseRightTrack )
			{
				return;
			}

			// Captures the mouse so moves and the release still arrive outside the form. It also
			// records the press point that the 3-pixel threshold and the pan, orbit and zoom
			// deltas are measured from.
			if ( e.Button == MouseButtons.Left )
			{
				mouseLeftTrack = true;
				mousePos.X = e.X;
				mousePos.Y = e.Y;
				viewForm.Capture = true;
				dragStarting = true;
				viewForm.Focus();
				return;
			}

			if ( e.Button == MouseButtons.Right )
			{
				mouseRightTrack = true;
				mousePos.X = e.X;
				mousePos.Y = e.Y;
				viewForm.Capture = true;
				dragStarting = true;
				viewForm.Focus();
				return;
			}
		}

		#endregion

		#region override void OnMouseUp( object sender, MouseEventArgs e, ContextMenu contextMenu )

		public override void OnMouseUp( object sender, MouseEventArgs e, ContextMenu contextMenu )
		{
			if ( raytracing || walkthrough )
			{
				return;
			}

			// Unlike the down and move handlers, this branch does not return after passing the
			// release to the tool, so any tracking state below is still ended.
			if ( !ToolStack.IsEmpty )
			{
				if ( (Control.ModifierKeys & Keys.Alt) == 0 )
				{
					base.OnMouseUp( sender, e, contextMenu );
					ToolStack.OnMouseUp( sender, e, this, contextMenu );
				}
			}

			// A release with no tracked press, for example one that went to a tool, ends here.
			if ( !mouseLeftTrack && !mouseRightTrack )
			{
				return;
			}

			if ( mouseLeftTrack )
			{
				mouseLeftTrack = false;
				viewForm.Capture = false;

				// dragStarting still true means the pointer never moved 3 pixels, so the release
				// counts as a click.
				if ( dragStarting )
				{	// Pick object ...
					dragStarting = false;
					if ( lastPickedObject != null )
					{
						// With Shift held, false is passed as the second argument of
						// SelectObjects; a plain click and the deselect calls pass true.
						bool shiftDown = ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift;

						ISceneNode visuRoot = lastPickedObject.Root;
						// Only group or geometry roots are mapped to document objects; other hits
						// change nothing.
						if ( visuRoot != null && (visuRoot is IGroupNode || visuRoot is IGeometryNode) )
						{
							Document currentDoc = View.Document;
							BaseObject baseObj = currentDoc.FindBaseObjectByGuid( visuRoot.GUID ) as BaseObject;
							if ( baseObj != null )
							{
								// The object must match the configured selectable-object list and
								// the active foil. A hit that does not match clears the selection
								// instead.
								bool conforms = new ObjectDetectionArgs( Application.Settings.Selection.SelectableObjectsList ) { ActiveFoil = ActiveFoil }.Matches( baseObj );
								if ( conforms )
								{
									// The selection list is anchored at the working-plane point
									// under the press position and holds the single hit with
									// distance 0.0.
									SelectionList found = new SelectionList( DCtoWC(mousePos), this );
									int		   index = found.Add( new Selection(baseObj, 0.0) );
									currentDoc.SelectObjects( found, !shiftDown );
								}
								else
								{
									currentDoc.SelectObjects( null, true );
								}
							}
						}
					}
					else
					{	// ... or deselect all
						View.Document.SelectObjects( null, true );
					}
				}
				if ( draggedObject != null )
				{	// finishing drag &drop
					draggedObject = null;
					return;
				}
			}
			else if ( mouseRightTrack )
			{
				mouseRightTrack = false;
				viewForm.Capture = false;

				// dragStarting true here means the right button was clicked without moving 3
				// pixels. The context menu is then extended, because no zoom took place.
				if ( dragStarting && contextMenu != null )
				{
					base.OnMouseUp( sender, e, contextMenu );

					Menu.MenuItemCollection containerMenuItems  = contextMenu.MenuItems;  // default is level 0
					// When the first menu item has its own submenu, the new entries go into that
					// submenu rather than the top level.
					if ( containerMenuItems.Count > 0 )
					{
						if ( containerMenuItems[0].MenuItems.Count > 0 )
						{
							containerMenuItems = contextMenu.MenuItems[0].MenuItems; // if 0 is submenu then level 1
						}
					}

					((IList)containerMenuItems).Insert( 0, new MenuItem("-") );

					// The separator and then Show All are both inserted at index 0, leaving Show
					// All first with the separator below it. Show All is disabled when the scene
					// is empty.
					MenuItem miShowAll = new MenuItem( ResourceHelper.GetString("CyGUIMenuViewShowAll"), new EventHandler(this.OnCmdShowAll), Shortcut.None );
					miShowAll.Enabled = !world.Empty;
					((IList)containerMenuItems).Insert( 0, miShowAll );

					CompleteContextMenu( contextMenu );
				}
				dragStarting = false;
			}
		}
		#endregion

		#region override void OnDoubleClick( Object sender, EventArgs e )

		public override void OnDoubleClick( Object sender, EventArgs e )
		{
			// Ends any tracking started by the double click's presses before the base class
			// handles it, so the next move neither orbits nor zooms.
			mouseLeftTrack = false;
			mouseRightTrack = false;
			base.OnDoubleClick( sender, e );
		}

		#endregion

		#region override void OnPrintPage( Object sender, PrintPageEventArgs e )

		public override void OnPrintPage( Object sender, System.Drawing.Printing.PrintPageEventArgs e )
		{
			if ( e == null || e.Graphics == null )
			{
				return;
			}
			// When a page with graphics is requested, the print job is cancelled. Null arguments
			// simply return.
			e.Cancel = true;
		}

		#endregion

		#region override void OnKeyUp( object sender, KeyEventArgs e )

		public override void OnKeyUp( object sender, KeyEventArgs e )
		{
			// Outside raytracing and walkthrough, keys go to the base class. During them only
			// Escape is handled; clearing raytracing here is what OnRaytraceAbort acts on at its
			// next progress callback.
			if ( !raytracing && !walkthrough )
			{
				base.OnKeyUp( sender, e );
				return;
			}

			if ( e.KeyCode == Keys.Escape )
			{
				raytracing = false;
				walkthrough = false;
			}
		}

		#endregion

		#region override bool ProcessDialogKey( Keys keyData )

		/// <summary>
		/// Arrow keys orbit the camera by 3.75 per press, the same as 5 pixels of mouse drag at
		/// 0.75 per pixel. Returning true consumes the key. Other keys, and every key during
		/// walkthrough, return false for normal processing.
		/// </summary>
		public override bool ProcessDialogKey( Keys keyData )
		{
			if ( walkthrough )
			{
				return false;
			}

			switch ( keyData )
			{
				case Keys.Left:		{
										double phi = camera.Phi - 3.75;
										double psi = camera.Psi;
										camera.SetPhiPsi( phi, psi );
										viewForm.Invalidate();
									}
									return true;

				case Keys.Right:	{
										double phi = camera.Phi + 3.75;
										double psi = camera.Psi;
										camera.SetPhiPsi( phi, psi );
										viewForm.Invalidate();
									}
									return true;

				case Keys.Up:		{
										double phi = camera.Phi;
										double psi = camera.Psi - 3.75;
										camera.SetPhiPsi( phi, psi );
										viewForm.Invalidate();
									}
									return true;

				case Keys.Down:		{
										double phi = camera.Phi;
										double psi = camera.Psi + 3.75;
										camera.SetPhiPsi( phi, psi );
										viewForm.Invalidate();
									}
									return true;

				default:			return false;
			}
		}
		#endregion

		#region Movements

		#region override	public void RotateViewLeft( object sender, int elapsedTime )

		public override void RotateViewLeft( object sender, int elapsedTime )
		{
			// Movement steps are time-based; zero or negative elapsed time does nothing.
			if ( elapsedTime <= 0 )
			{
				return;
			}

			// The angle is seconds times RotationSpeed: 40 ms at the fallback 0.75 gives 0.03, and
			// Shift triples it to 0.09.
			double angle = ( elapsedTime / 1000.0 ) * RotationSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				angle *= 3;
			}

			Matrix4 rotMatrix = new Matrix4();
			// Turns about the camera's up vector with the position fixed. Only the target moves,
			// and the rotation keeps its distance from the camera. The frame is rendered directly
			// rather than through Invalidate.
			rotMatrix.InitAxisRotated( camera.Up, -angle );

			Vector3 viewingDir = camera.Target - camera.Position;
			viewingDir.Transform( rotMatrix );
			camera.Target = camera.Position + viewingDir;

			worldView.Render( world, camera );
		}
		#endregion

		#region override	public void RotateViewRight( object sender, int elapsedTime )

		public override void RotateViewRight( object sender, int elapsedTime )
		{
			if ( elapsedTime <= 0 )
			{
				return;
			}

			double angle = ( elapsedTime / 1000.0 ) * RotationSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				angle *= 3;
			}

			Matrix4 rotMatrix = new Matrix4();
			// Same turn as RotateViewLeft with the opposite sign of the angle.
			rotMatrix.InitAxisRotated( camera.Up, angle );

			Vector3 viewingDir = camera.Target - camera.Position;
			viewingDir.Transform( rotMatrix );
			camera.Target = camera.Position + viewingDir;

			worldView.Render( world, camera );
		}
		#endregion

		#region override	public void RotateViewUp( object sender, int elapsedTime )

		public override void RotateViewUp( object sender, int elapsedTime )
		{
			if ( elapsedTime <= 0 )
			{
				return;
			}
			double angle = ( elapsedTime / 1000.0 ) * RotationSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				angle *= 3;
			}

			// The tilt axis is the camera's side vector (direction cross up) with its z removed
			// and normalized, so the view tilts about a horizontal axis.
			Vector3  currentDir = camera.Direction.CrossProduct( camera.Up );
			currentDir.z = 0.0;
			currentDir.Normalize();

			Matrix4 rotMatrix = new Matrix4();
			rotMatrix.InitAxisRotated( currentDir, angle );

			Vector3 viewingDir = camera.Target - camera.Position;
			viewingDir.Transform( rotMatrix );
			// After rotating, the side vector is recomputed from the new direction. If it points
			// against the axis, the view has tilted past the up vector and would flip, so the step
			// is dropped and the target is left unchanged.
			if ( viewingDir.Normalized().CrossProduct(camera.Up).DotProduct(currentDir) < 0.0 )
			{
				return;
			}

			camera.Target = camera.Position + viewingDir;

			worldView.Render( world, camera );
		}
		#endregion

		#region override	public void RotateViewDown( object sender, int elapsedTime )

		public override void RotateViewDown( object sender, int elapsedTime )
		{
			if ( elapsedTime <= 0 )
			{
				return;
			}

			double angle = ( elapsedTime / 1000.0 ) * RotationSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				angle *= 3;
			}

			Vector3  currentDir = camera.Direction.CrossProduct( camera.Up );
			currentDir.z = 0.0;
			double length = currentDir.Normalize();

			Matrix4 rotMatrix = new Matrix4();
			// Same tilt as RotateViewUp with the angle negated, guarded by the same flip check.
			rotMatrix.InitAxisRotated( currentDir, -angle );

			Vector3 viewingDir = camera.Target - camera.Position;
			viewingDir.Transform( rotMatrix );
			if ( viewingDir.Normalized().CrossProduct(camera.Up).DotProduct(currentDir) < 0.0 )
			{
				return;
			}

			camera.Target = camera.Position + viewingDir;

			worldView.Render( world, camera );
		}
		#endregion

		#region override	public void MoveViewLeft( object sender, int elapsedTime )

		public override void MoveViewLeft( object sender, int elapsedTime )
		{
			if ( elapsedTime <= 0 )
			{
				return;
			}

			// The sideways vector is flattened to the horizontal plane, so strafing never changes
			// height.
			Vector3 viewingDir = camera.Direction.CrossProduct( camera.Up );
			viewingDir.z = 0.0;
			double  length = viewingDir.Normalize();

			// The distance is seconds times MovementSpeed: 40 ms at the fallback 2.5 gives 0.1.
			// Shift multiplies it by ShiftSpeedupFactor, giving 0.3 with the fallback 3.0.
			double speed =  ( elapsedTime / 1000.0 ) * MovementSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				speed *= ShiftSpeedupFactor;
			}
			viewingDir.Scale( speed, speed, speed );

			// Moving position and target by the same vector translates the camera without changing
			// where it looks.
			camera.Position = camera.Position - viewingDir;
			camera.Target = camera.Target - viewingDir;

			worldView.Render( world, camera );
		}
		#endregion

		#region override	public void MoveViewRight( object sender, int elapsedTime )

		public override void MoveViewRight( object sender, int elapsedTime )
		{
			if ( elapsedTime <= 0 )
			{
				return;
			}

			Vector3 viewingDir = camera.Direction.CrossProduct( camera.Up );
			viewingDir.z = 0.0;
			double  length = viewingDir.Normalize();

			double speed =  ( elapsedTime / 1000.0 ) * MovementSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				speed *= ShiftSpeedupFactor;
			}
			viewingDir.Scale( speed, speed, speed );

			// Same step as MoveViewLeft in the opposite direction.
			camera.Position = camera.Position + viewingDir;
			camera.Target = camera.Target + viewingDir;

			worldView.Render( world, camera );
		}
		#endregion
	
		#region override	public void MoveViewUp( object sender, int elapsedTime )

		public override void MoveViewUp( object sender, int elapsedTime )
		{
			if ( elapsedTime <= 0 )
			{
				return;
			}

			Vector3 viewingDir = new Vector3( camera.Up );
			// Only the z part of the up vector is kept and then normalized, so the camera moves
			// straight along world z at full speed even when its up vector is tilted.
			viewingDir.x = viewingDir.y = 0.0;
			double  length = viewingDir.Normalize();

			double speed =  ( elapsedTime / 1000.0 ) * MovementSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				speed *= ShiftSpeedupFactor;
			}
			viewingDir.Scale( speed, speed, speed );

			camera.Position = camera.Position + viewingDir;
			camera.Target = camera.Target + viewingDir;

			worldView.Render( world, camera );
		}
		#endregion

		#region override	public void MoveViewDown( object sender, int elapsedTime )

		public override void MoveViewDown( object sender, int elapsedTime )
		{
			if ( elapsedTime <= 0 )
			{
				return;
			}

			Vector3 viewingDir = new Vector3( camera.Up );
			viewingDir.x = viewingDir.y = 0.0;
			double  length = viewingDir.Normalize();

			double speed =  ( elapsedTime / 1000.0 ) * MovementSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				speed *= ShiftSpeedupFactor;
			}
			viewingDir.Scale( speed, speed, speed );

			// Same step as MoveViewUp, downward along world z.
			camera.Position = camera.Position - viewingDir;
			camera.Target = camera.Target - viewingDir;

			worldView.Render( world, camera );
		}
		#endregion

		#region override	public void MoveViewForward( object sender, int elapsedTime )

		public override void MoveViewForward( object sender, int elapsedTime )
		{
			if ( elapsedTime <= 0 )
			{
				return;
			}

			Vector3 viewingDir = new Vector3( camera.Direction );
			// The viewing direction is flattened, so walking forward keeps the camera's height
			// even when it looks up or down.
			viewingDir.z = 0.0;
			double  length = viewingDir.Normalize();

			double speed =  ( elapsedTime / 1000.0 ) * MovementSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				speed *= ShiftSpeedupFactor;
			}
			viewingDir.Scale( speed, speed, speed );

			camera.Position = camera.Position + viewingDir;
			camera.Target = camera.Target + viewingDir;

			worldView.Render( world, camera );
		}
		#endregion

		#region override	public void MoveViewBack( object sender, int elapsedTime )

		public override void MoveViewBack( object sender, int elapsedTime )
		{
			if ( elapsedTime <= 0 )
			{
				return;
			}

			Vector3 viewingDir = new Vector3( camera.Direction );
			viewingDir.z = 0.0;
			double  length = viewingDir.Normalize();

			double speed =  ( elapsedTime / 1000.0 ) * MovementSpeed;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
			{	// Shift-Key pressed
				speed *= ShiftSpeedupFactor;
			}
			viewingDir.Scale( speed, speed, speed );

			// Same horizontal step as MoveViewForward, backward.
			camera.Position = camera.Position - viewingDir;
			camera.Target = camera.Target - viewingDir;

			worldView.Render( world, camera );
		}
		#endregion

		#region	public void MoveViewByVectors( Vector3 deltaPosition, Vector3 deltaTarget )

		public void MoveViewByVectors( Vector3 deltaPosition, Vector3 deltaTarget )
		{
			if ( deltaPosition == null  ||  deltaTarget == null )
			{
				return;
			}

			// Both deltas are subtracted, so a caller wanting to move the camera by a vector
			// passes its negation. A null delta makes the call do nothing.
			camera.Position = camera.Position - deltaPosition;
			camera.Target = camera.Target - deltaTarget;

			worldView.Render( world, camera );
		}
		#endregion
	
		#endregion

		#region override bool Snap( Vector3 point, SnapInfo snapInfo )

		public override bool Snap( Vector3 point, SnapInfo snapInfo )
		{
			if ( point == null )
			{
				throw new BaseException( "Null-object in method 'ViewMapGeo.Snap( Vector3 point, SnapInfo snapInfo )'" );
			}
			if ( snapInfo == null )
			{
				throw new BaseException( "Null-object in method 'ViewMapGeo.Snap( Vector3 point, SnapInfo snapInfo )'" );
			}
			
			// Snapping works in screen space. The world point is projected to pixels, the renderer
			// snaps there within the configured radius, and the hit is recorded with its world
			// distance to the input point.
			snapInfo.ViewMap = this;

			Vector2 initialDC = worldView.WCtoDC( point );

			SnapResult snapResult = default(SnapResult);
			if ( worldView.SnapCursor( initialDC.x, initialDC.y, world, camera, snapInfo.IgnoreObjects, SnapFlags.SnapOnAll, (double)Application.Settings.Snap.SnapRadius, out snapResult ) )
			{
				SnapData snapData = new SnapData( snapResult.PointHit.GetDistanceTo(point), initialDC, SnapData.SnapType.Point );
				snapData.SnapPointWC = snapResult.PointHit;
				snapData.SnapPoint = worldView.WCtoDC( snapResult.PointHit );

				// A result equal to the points flag alone or the edges flag alone records the hit
				// line with the Line type. A combination containing both flags records it with the
				// Intersection type. Any other result keeps the Point type.
				if ( snapResult.SnappedOn == SnapFlags.SnapOnPoints || snapResult.SnappedOn == SnapFlags.SnapOnEdges )
				{
					snapData.SnapLineWC = snapResult.LineHit;
					snapData.SnapLine = new Line2( worldView.WCtoDC(snapResult.LineHit.p1), worldView.WCtoDC(snapResult.LineHit.p2) );
					snapData.Type = SnapData.SnapType.Line;
				}
				else if ( snapResult.SnappedOn.HasFlag(SnapFlags.SnapOnPoints) && snapResult.SnappedOn.HasFlag(SnapFlags.SnapOnEdges) )
				{
					snapData.SnapLineWC = snapResult.LineHit;
					snapData.SnapLine = new Line2( worldView.WCtoDC(snapResult.LineHit.p1), worldView.WCtoDC(snapResult.LineHit.p2) );
					snapData.Type = SnapData.SnapType.Intersection;
				}

				// Plane, node and face index are stored for every hit, whatever its type.
				snapData.SnapPlane = snapResult.PlaneHit;
				snapData.SnapObject3D = snapResult.NodeHit;
				snapData.SnapObject3DTriangleID = snapResult.FaceHit;
				int index = snapInfo.Add( snapData );

				return true;
			}
			return false;
		}
		#endregion

		#region override bool SelectByPoint( Vector3 point, SelectionList selectedObjects )

		public override bool SelectByPoint( Vector3 point, SelectionList selectedObjects )
		{
			if ( point == null )
			{
				throw new BaseException( "Null-object in method 'ViewMapGeo.Snap( Vector3 point, SnapInfo snapInfo )'" );
			}
			if ( selectedObjects == null )
			{
				throw new BaseException( "Null-object in method 'ViewMapGeo.SelectByPoint( Vector3 point, SelectionList snapInfo )'" );
			}

			bool done = false;

			return	done;
		}
		#endregion

		#region override BaseObjectCollList ObjectsUnderCursor( Point point, ObjectDetectionArgs args )

		public override BaseObjectCollList ObjectsUnderCursor( Point point, ObjectDetectionArgs args )
		{
			// Passing false collects every matching object along the ray, not just the first.
			return	ObjectsOrObjectUnderPoint( point, args, false );	// all
		}

		#endregion

		#region override IBaseObject ObjectUnderCursor( Point point, ObjectDetectionArgs args )

		public override IBaseObject ObjectUnderCursor( Point point, ObjectDetectionArgs args )
		{
			// Asks only for the first matching object; an empty list gives null.
			BaseObjectCollList objects = ObjectsOrObjectUnderPoint( point, args, true );	// first
			if ( objects.Count > 0 )
			{
				return	objects[0];
			}
			return	null;
		}

		#endregion

		#region override IBaseObject ObjectUnderCursor( Vector3 point, ObjectDetectionArgs args )

		public override IBaseObject ObjectUnderCursor( Vector3 point, ObjectDetectionArgs args )
		{
			// The point is projected to the nearest pixel with WCtoDC, so picking uses the same
			// ray as a click on that pixel.
			Point pickPoint = WCtoDC( point );
			return ObjectUnderCursor( pickPoint, args );
		}
		#endregion

		#region override IMaterial MaterialUnderCursor( Point point )

		public override IMaterial MaterialUnderCursor( Point point, ref Transform3D texTrans )
		{
			// texTrans is cleared first, so a miss returns null for both the material and the
			// transform.
			texTrans = null;
			if ( !world.Empty )
			{
				ISceneNode visuResult = null;
				Vector3 pickedPosition = new Vector3();

				// Picks with a radius of 10 and returns the material and texture transform of the
				// hit node itself, not of its root.
				if ( worldView.PickObject( point.X+0.5, point.Y+0.5, world, camera, ref visuResult, pickedPosition, SnapFlags.SnapOnAll, 10 ) )
				{
					if ( visuResult != null )
					{
						texTrans = visuResult.TextureTransform;
						return	visuResult.Material;
					}
				}
			}
			return	null;
		}
		#endregion

		#region override Ray GetViewRay( Point pixPoint )

		public override Ray GetViewRay( Point pixPoint )
		{
			// The 0.5 offsets aim the ray through the pixel center rather than its corner.
			return	worldView.GetRay( pixPoint.X+0.5, pixPoint.Y+0.5, camera );
		}
		#endregion

		#region override Ray GetViewRay( Vector3 worldPoint )

		public override Ray GetViewRay( Vector3 worldPoint )
		{
			// The point is rounded to a pixel first, so the ray passes through the nearest pixel
			// center, not exactly through the point.
			Point worldPointOnScreen = WCtoDC( worldPoint );
			return GetViewRay( worldPointOnScreen );
		}
		#endregion

		#region override void ZoomInAtCursorPos( Vector3 p )

		public override void ZoomInAtCursorPos( Vector3 p )
		{
			// Moves camera and target together along the ray under the point by 1/1.4, about 0.714
			// times its direction vector, so the viewing direction is unchanged.
			// ZoomOutAtCursorPos takes the same step backward.
			const double DRAG_IN_EXPERIENCE_FACTOR = 1.4;

			Point start = WCtoDC( p );
			Ray viewRay = worldView.GetRay( start.X+0.5, start.Y+0.5, camera );
		
			double length = 1.0 / DRAG_IN_EXPERIENCE_FACTOR;
			camera.Position	= camera.Position + viewRay.direction * length;
			camera.Target = camera.Target + viewRay.direction * length;

			viewForm.Invalidate();
		}
		#endregion

		#region override void ZoomOutAtCursorPos( Vector3 p )

		public override void ZoomOutAtCursorPos( Vector3 p )
		{
			const double DRAG_IN_EXPERIENCE_FACTOR = 1.4;

			Point start = WCtoDC( p );
			Ray viewRay = worldView.GetRay( start.X+0.5, start.Y+0.5, camera );
		
			double length = 1.0 / DRAG_IN_EXPERIENCE_FACTOR;
			camera.Position	= camera.Position - viewRay.direction * length;
			camera.Target = camera.Target - viewRay.direction * length;

			viewForm.Invalidate();
		}
		#endregion

		#region override void ZoomFactor( double factor, bool immediateUpdate )

		public override void ZoomFactor( double factor, bool immediateUpdate )
		{
			// The factor is inverted before reaching the renderer: a request of 2.0 passes 0.5.
			// The repaint is queued through Invalidate.
			worldView.ZoomFactor( 1.0 / factor, world, camera );
			viewForm.Invalidate();
		}
		#endregion

		#region override void ZoomRect( Brivelin.CyMath.Geo2D.BBox2 zoomBox )

		public override void ZoomRect( Brivelin.CyMath.Geo2D.BBox2 zoomBox )
		{
			// Returns when the view or its form is missing.
			if ( view == null || viewForm == null )
			{
				return;
			}

			worldView.ZoomRect( zoomBox, world, camera );
			viewForm.Invalidate();
		}
		#endregion

		#region override void ShowAll()

		public override void ShowAll()
		{
			// Runs the same command as the Show All context-menu entry.
			OnCmdShowAll( null, null );
		}
		#endregion

		#region override	public void PanStepX( int panStep, bool immediateUpdate )

		public override void PanStepX( int panStep, bool immediateUpdate )
		{
			// Pans one axis per call; the step is passed to the renderer as a pixel count.
			worldView.PanBy( panStep, 0, world, camera );
			viewForm.Invalidate();
		}
		#endregion

		#region override	public void PanStepY( int panStep, bool immediateUpdate )

		public override void PanStepY( int panStep, bool immediateUpdate )
		{
			worldView.PanBy( 0, panStep, world, camera );
			viewForm.Invalidate();
		}
		#endregion

		#region override Image GetImage( int width, int height )

		public override Image GetImage( int width, int height )
		{
			// Returns null during raytracing or walkthrough and after close. Otherwise it renders
			// an image of the requested size with the current camera.
			if ( raytracing || walkthrough || worldView == null  )
			{
				return	null;
			}

			return worldView.RenderToImage( world, camera, width, height );
		}

		#endregion

		#region public virtual void ResetLights()

		/// <summary>
		/// Restores the default five-light setup: all lights enabled and flagged internal, ambient
		/// at 0.15, and directional intensities of 1.0, 0.5, 0.3 and 0.1. Only light0 casts
		/// shadows, with zero radius and smooth shadows off. Anything previously applied to these
		/// lights by settings is overwritten.
		/// </summary>
		public virtual void ResetLights()
		{
			lightA.Enabled = true;
			lightA.LightColor = new Color4( 1.0, 1.0, 1.0, 0.0 );
			lightA.Intensity = 0.15;
			lightA.IsInternal = true;

			light0.Enabled = true;
			light0.Direction = new Vector3( 0.7714483, 0.5744828, -0.2735632 );
			light0.LightColor = new Color4( 1.0, 1.0, 0.9, 0.0 );
			light0.IsInternal = true;
			light0.CastsShadows = true;
			light0.Radius = 0.0;
			light0.CastsSmoothShadows = false;

			light1.Enabled = true;
			light1.Direction = new Vector3( 0.0, -0.7249994, -0.6887494 );
			light1.LightColor = new Color4( 0.8, 0.8, 1.0, 0.0 );
			light1.IsInternal = true;
			light1.CastsShadows = false;
			light1.Radius = 0.0;
			light1.CastsSmoothShadows = false;

			light2.Enabled = true;
			light2.Direction = new Vector3( -0.836125, 0.434785, -0.33445 );
			light2.LightColor = new Color4( 1.0, 1.0, 1.0, 0.0 );
			light2.IsInternal = true;
			light2.CastsShadows = false;
			light2.Radius = 0.0;
			light2.CastsSmoothShadows = false;

			light3.Enabled = true;
			light3.Direction = new Vector3( 0.0, 0.0, 1.0 );
			light3.LightColor = new Color4( 1.0, 1.0, 1.0, 0.0 );
			light3.IsInternal = true;
			light3.CastsShadows = false;
			light3.Radius = 0.0;
			light3.CastsSmoothShadows = false;

			// The ambient light ends with both Intensity and AmbientIntensity at 0.15.
			lightA.AmbientIntensity = 0.15;
			light0.Intensity = 1.0;
			light1.Intensity = 0.5;
			light2.Intensity = 0.3;
			light3.Intensity = 0.1;
		}
		#endregion

		#region override bool IsDropableFile( string fileName )

		public override bool IsDropableFile( string fileName )
		{
			// Image files are refused even when the base class accepts them; every other base
			// result is kept.
			bool dropable = base.IsDropableFile( fileName );
			if ( dropable )
			{
				if ( IOManager.IORegistry[CyFileType.Image].IsSupportedFileType( fileName ) )
				{
					return false;
				}
			}
			return dropable;
		}
		#endregion

		#region Commands
		#region	protected virtual void OnCmdShowAll( object sender, EventArgs e )

		protected virtual void OnCmdShowAll( object sender, EventArgs e )
		{
			// Does nothing after close; otherwise the renderer frames the whole scene.
			if ( worldView == null )
			{
				return;
			}

			worldView.ShowAll( world, camera );
			viewForm.Invalidate();
		}
		#endregion

		#region protected virtual void OnCmdLoadObject( object sender, EventArgs e )

		protected virtual void OnCmdLoadObject( object sender, EventArgs e )
		{
			if ( worldView == null )
			{
				return;
			}

			// The chosen mesh is inserted into the active foil as an undoable creation, with a
			// wait cursor shown during loading.
			CyOpenFileDialog dialog = new CyOpenFileDialog( CyFileType.Mesh );
			if ( dialog.ShowDialog() != DialogResult.OK )
			{
				return;
			}

			string fileName = dialog.ChosenFile;

			Cursor cursor = viewForm.Cursor;
			viewForm.Cursor = System.Windows.Forms.Cursors.WaitCursor;

			BMeshObject bmesh = null;
			try
			{
				bmesh = new BMeshObject( View.Document, fileName );
				View.Document.Insert( bmesh, View.ActiveFoil, Document.UndoMode.CreateItem );
			}
			catch ( Exception exception )
			{
				// Errors are logged. The message box appears only when the mesh object itself was
				// not constructed, because a failure during Insert leaves bmesh set.
				Logging.Log( this, "Loading object", exception.Message, LoggingType.Error );
			}

			if ( bmesh == null )
			{
				MessageBox.Show( "Error while loading object", "Load object" );
			}

			// The scene is framed and the cursor restored whether loading succeeded or not.
			OnCmdShowAll( null, null );
			viewForm.Invalidate();
			viewForm.Cursor = cursor;
		}
		#endregion

		#region protected virtual void OnCmdDisplayMode( object sender, EventArgs e )

		protected virtual void OnCmdDisplayMode( object sender, EventArgs e )
		{
			DisplayMode displayMode = worldView.DisplayMode;

			// The sender's menu index picks the mode: 0 points, 1 wire, 2 hidden line, 3 flat, 4
			// Gouraud textured. Index 6 toggles orthographic projection and leaves the mode alone.
			// Any other index keeps the current mode.
			switch ( ((MenuItem)sender).Index )
			{
				case 0: displayMode = DisplayMode.Points;
						break;

				case 1: displayMode = DisplayMode.Wire; 
						break;

				case 2: displayMode = DisplayMode.HiddenLine;
						break;

				case 3: displayMode = DisplayMode.Flat;
						break;

				case 4: displayMode = DisplayMode.GouraudTextured;
						break;

				case 6:	camera.Ortho = !camera.Ortho;
						viewForm.Invalidate();
						return;
			}
			worldView.DisplayMode = displayMode;
			viewForm.Invalidate();
		}
		#endregion

		#region protected virtual void OnCmdBackMode( object sender, EventArgs e )

		protected virtual void OnCmdBackMode( object sender, EventArgs e )
		{
			// Menu index 0 edits the background color through a dialog. Indexes 1 to 4 browse for
			// an image and select stretch, vertical gradient, horizontal gradient or four-color
			// gradient mode.
			if ( ((MenuItem)sender).Index == 0 )
			{	// Background-Color
				ColorDialog dialog = new ColorDialog();
				System.Drawing.Color backColor = new System.Drawing.Color();
				worldView.BackgroundColor.CopyValuesTo( out backColor );
				dialog.Color = backColor;
				if ( dialog.ShowDialog() == DialogResult.OK )
				{
					// The chosen color is copied into the renderer's existing background color
					// object.
					worldView.BackgroundColor.CopyValuesFrom( dialog.Color );
					viewForm.Invalidate();
					return;
				}
			}
			else if ( ((MenuItem)sender).Index == 1 )
			{	// Background-Image
				string fileName = "";
				if ( BrowseForTexture(ref fileName) )
				{
					Cursor oldCursor = viewForm.Cursor;
					viewForm.Cursor = System.Windows.Forms.Cursors.WaitCursor;

					backpicURL = fileName;
					// A texture that fails to load leaves the previous background image in place,
					// yet the file name is still recorded and the mode still switched. The same
					// holds in the three gradient branches below.
					ITexture backImage = SceneManager.LoadTexture( backpicURL, FileTypeCategoryType.Backgrounds );
					if ( backImage != null )
					{
						worldView.BackgroundImage = backImage;
					}
					worldView.BackgroundMode = BackgroundMode.ImageStretch;

					viewForm.Cursor = oldCursor;
					viewForm.Invalidate();
				}
			}
			else if ( ((MenuItem)sender).Index == 2 )
			{	// Background-Vertical-Gradient
				string fileName = "";
				if ( BrowseForTexture(ref fileName) )
				{
					Cursor oldCursor = viewForm.Cursor;
					viewForm.Cursor = System.Windows.Forms.Cursors.WaitCursor;

					backpicURL = fileName;
					ITexture backImage = SceneManager.LoadTexture( backpicURL, FileTypeCategoryType.Backgrounds );
					if ( backImage != null )
					{
						worldView.BackgroundImage = backImage;
					}
					worldView.BackgroundMode = BackgroundMode.VerticalGradient;

					viewForm.Cursor = oldCursor;
					viewForm.Invalidate();
				}
			}
			else if ( ((MenuItem)sender).Index == 3 )
			{	// Background-Horizontal-Gradient
				string fileName = "";
				if ( BrowseForTexture(ref fileName) )
				{
					Cursor oldCursor = viewForm.Cursor;
					viewForm.Cursor = System.Windows.Forms.Cursors.WaitCursor;

					backpicURL = fileName;
					ITexture backImage = SceneManager.LoadTexture( backpicURL, FileTypeCategoryType.Backgrounds );
					if ( backImage != null )
					{
						worldView.BackgroundImage = backImage;
					}
					worldView.BackgroundMode = BackgroundMode.HorizontalGradient;

					viewForm.Cursor = oldCursor;
					viewForm.Invalidate();
				}
			}
			else if ( ((MenuItem)sender).Index == 4 )
			{	// Background-4-way-Gradient
				string fileName = "";
				if ( BrowseForTexture(ref fileName) )
				{
					Cursor oldCursor = viewForm.Cursor;
					viewForm.Cursor = System.Windows.Forms.Cursors.WaitCursor;

					backpicURL = fileName;
					ITexture backImage = SceneManager.LoadTexture( backpicURL, FileTypeCategoryType.Backgrounds );
					if ( backImage != null )
					{
						worldView.BackgroundImage = backImage;
					}
					worldView.BackgroundMode = BackgroundMode.GradientColors;

					viewForm.Cursor = oldCursor;
					viewForm.Invalidate();
				}
			}

			viewForm.Invalidate();
		}
		#endregion

		#region protected bool BrowseForTexture( ref string fileName )

		/// <summary>
		/// On OK the chosen file is also written into the foil's stored properties when the foil is
		/// a BView3D. On cancel, fileName is unchanged and false is returned.
		/// </summary>
		protected bool BrowseForTexture( ref string fileName )
		{
			CyOpenFileDialog dialog = new CyOpenFileDialog( CyFileType.Texture, IOManager.IORegistry[CyFileType.Texture].Loaders );
			if ( dialog.ShowDialog() != DialogResult.OK )
			{
				return	false;
			}
			fileName = dialog.ChosenFile;

			BView3D view3d = viewFoil as BView3D;
			if ( view3d != null )
			{
				view3d.VisuProps.BackgroundImage = fileName;
			}
			return	true;
		}
		#endregion

		#region private void OnRaytraceAbort( object sender, RenderProgressEventArgs e )

		private void OnRaytraceAbort( object sender, RenderProgressEventArgs e )
		{
			// Progress callback from the raytracer. It requests an abort as soon as raytracing is
			// false, which OnKeyUp sets on Escape. The status bar shows aborted, finished at
			// progress 100 or more, or the integer percentage.
			e.Abort = !raytracing;
			if ( e.Abort )
			{
				Application.StatusbarText = ResourceHelper.GetString( "ApplicationStringRaytraceAborted" );
			}
			else if ( e.Progress >= 100.0 )
			{
				Application.StatusbarText = ResourceHelper.GetString( "ApplicationStringRaytraceFinished" );
			}
			else
			{
				Application.StatusbarText = String.Format( ResourceHelper.GetString("ApplicationStringRaytraceProgress"), (int)e.Progress );
			}
			// DoEvents pumps window messages during the render, so Escape can reach OnKeyUp and
			// the status bar can repaint.
			System.Windows.Forms.Application.DoEvents();
		}
		#endregion
		#endregion

		#region	public virtual Bitmap SavePicture( ICameraNode camera, int width, int height )

		/// <summary>
		/// Renders the given camera with a temporary raytracing renderer at the given size and
		/// returns a Bitmap made from its target. It returns null if a raytrace is already running.
		/// The raytracing flag blocks painting and input while it runs.
		/// </summary>
		public virtual Bitmap SavePicture( ICameraNode camera, int width, int height )
		{
			if ( raytracing )
			{
				return	null;
			}

			raytracing = true;

			Cursor oldCursor = viewForm.Cursor;
			viewForm.Cursor = System.Windows.Forms.Cursors.WaitCursor;

			IRendererImage raytraceRenderer = (IRendererImage)SceneManager.CreateRenderer( "CyRenderingVRay" );
			raytraceRenderer.GotWindow( viewForm.Handle );
			raytraceRenderer.Resize( width, height );
			// Background settings are copied from the interactive renderer, so the picture has the
			// view's background.
			raytraceRenderer.CopyBackgroundSettingsFrom( worldView );

			Brivelin.CyCore.Settings.RaytraceSettings raytraceProperties = null;
			raytraceProperties = (viewFoil as BView3D).RaytraceProps;
			raytraceProperties.ApplyToRenderer( raytraceRenderer );

			raytracing = true;
			raytraceRenderer.Render( world, camera );
			raytracing = false;

			// The Bitmap is created from the renderer's target before the renderer is released and
			// disposed.
			Bitmap returnValue = new Bitmap( raytraceRenderer.Target );

			raytraceRenderer.LostWindow();
			SceneManager.DisposeRenderer( raytraceRenderer );

			viewForm.Cursor = oldCursor;

			return returnValue;
		}
		#endregion

		#region	public virtual void Raytrace()

		/// <summary>
		/// Raytraces into the view's own window at its client size. The progress handler attached
		/// below lets Escape abort the render.
		/// </summary>
		public virtual void Raytrace()
		{
			if ( raytracing )
			{
				return;
			}
			raytracing = true;

			Cursor oldCursor = viewForm.Cursor;
			viewForm.Cursor = System.Windows.Forms.Cursors.WaitCursor;

			IRendererImage raytraceRenderer = (IRendererImage)SceneManager.CreateRenderer( "CyRenderingVRay" );
			raytraceRenderer.GotWindow( viewForm.Handle );
			raytraceRenderer.Resize( viewForm.ClientSize.Width, viewForm.ClientSize.Height );
			raytraceRenderer.CopyBackgroundSettingsFrom( worldView );

			Brivelin.CyCore.Settings.RaytraceSettings raytraceProperties = null;
			raytraceProperties = (viewFoil as BView3D).RaytraceProps;
			raytraceProperties.ApplyToRenderer( raytraceRenderer );

			raytraceRenderer.ProgressAbort += new ProgressEventFunc(this.OnRaytraceAbort);

			raytracing = true;
			raytraceRenderer.Render( world, camera );
			raytracing = false;

			// Cleanup runs after Render returns, whether the render finished or was aborted.
			raytraceRenderer.LostWindow();
			SceneManager.DisposeRenderer( raytraceRenderer );

			viewForm.Cursor = oldCursor;
		}
		#endregion

		#region	public virtual void Walkthrough()

		public virtual void Walkthrough()
		{
		}
		#endregion

		#region public void AddVisuObject( ISceneNode visuObject )

		public void AddVisuObject( ISceneNode visuObject )
		{
			if ( visuObject == null )
			{
				throw new BaseArgumentNullException( "visuObject", "ViewMap3D.AddVisuAgent()" );
			}

			// Adding a node already in the scene does nothing and queues no repaint.
			if ( !world.Objects.Contains(visuObject) )
			{
				world.AddObject( visuObject );
				viewForm.Invalidate();
			}
		}
		#endregion

		#region public void RemoveVisuObject( ISceneNode visuObject, bool updateOnly )

		public void RemoveVisuObject( ISceneNode visuObject, bool updateOnly )
		{
			if ( visuObject == null )
			{
				throw new BaseArgumentNullException( "visuObject", "ViewMap3D.AddVisuAgent()" );
			}

			// Nodes not in the scene are ignored. A repaint is queued only when updateOnly is
			// true.
			if ( world.Objects.Contains(visuObject) )
			{
				world.RemoveObject( visuObject );
				if ( updateOnly )
				{
					viewForm.Invalidate();
				}
			}
		}
		#endregion

		#region public void SetViewpoint( BViewPoint viewPoint )

		public void SetViewpoint( BViewPoint viewPoint )
		{
			if ( viewPoint == null )
			{
				throw new BaseArgumentNullException( "viewPoint" );
			}

			// Copies field of view, projection, position, target and up from the viewpoint into
			// the camera, then queues a repaint.
			camera.FieldOfView = viewPoint.FieldOfView;
			camera.Ortho = viewPoint.Ortho;
			camera.Position = viewPoint.Position;
			camera.Target = viewPoint.Target;
			camera.Up = viewPoint.Up;

			viewForm.Invalidate();
		}
		#endregion

		#region public Poly2List GetContentAsGraphics2D( bool removeHiddenLines )

		public Poly2List GetContentAsGraphics2D( bool removeHiddenLines )
		{
			double yaw = Util.DegreesToRadians( -31.21 );
			double pitch = Util.DegreesToRadians(-30.11);

			// The view direction is taken from the ray through the center of the client area.
			Point pixPoint = new Point( ViewForm.ClientSize.Width/2, ViewForm.ClientSize.Height/2 );
			Ray viewRay = GetViewRay( pixPoint );

			Vector2 directionXY = new Vector2( viewRay.direction.x, viewRay.direction.y );

			// A vertical view direction has no horizontal part to give a yaw, so yaw is fixed at 0
			// when that part is shorter than 1e-5.
			if ( directionXY.Length < 1e-5 )
			{
				yaw = 0.0;
				pitch = Util.Atan2( viewRay.direction.z, 0.0 );
			}
			else
			{
				yaw = Util.Atan2( viewRay.direction.x, viewRay.direction.y );
				pitch = Util.Atan2( viewRay.direction.z, directionXY.Length );
			}

			Matrix4 transMat = new Matrix4();
			// Builds a coordinate system with a flipped z axis, applies the rotations by pitch and
			// yaw, and inverts the result. Each drawable node is triangulated through this matrix
			// as a contour representation.
			transMat.SetCoordinateSystem( new Vector3(0,0,0), new Vector3(1,0,0), new Vector3(0,1,0), new Vector3(0,0,-1) );

			transMat *= Matrix4.RotationX( 0, -1 );
			transMat *= Matrix4.RotationX( -pitch );
			transMat *= Matrix4.RotationZ( yaw );
			transMat = transMat.Inverse();

			Poly2List projectedPolys = new Poly2List();

			ViewManSection.TriangledObjectList triangledObjects = new ViewManSection.TriangledObjectList();
			// Only display lists that have a scene node are included.
			foreach ( IDisplayList dL in world.DrawableObjects )
			{
				if ( dL != null && dL.SceneNode != null )
				{
					triangledObjects.Add( new ViewManSection.MeshInfo(dL.SceneNode, transMat, ViewMan2D.Representation2D.MeshObjectsContour) );
				}
			}

			if ( removeHiddenLines )
			{
				HiddenLine hiddenLine = new HiddenLine( eUnitOfMeasurement.mm );

				foreach ( ViewManSection.TriangledObject tObj in triangledObjects )
				{
					if ( tObj.faceTris != null )
					{
						foreach ( Triangle3 tri in tObj.faceTris )
						{
							// An edge is passed to the hidden-line solver as visible when its
							// neighbour flag is not set.
							bool segment1Visible = !TriangleNeighbours.TriangleGetFlag( tri, 0 );
							bool segment2Visible = !TriangleNeighbours.TriangleGetFlag( tri, 1 );
							bool segment3Visible = !TriangleNeighbours.TriangleGetFlag( tri, 2 );

							bool result = hiddenLine.AddTriangle( tri.p1, tri.p2, tri.p3, segment1Visible, segment2Visible, segment3Visible, false, null );
						}
					}
				}
				// The hidden-line computation returns the visible 2D polylines; a null result
				// leaves the list empty.
				Poly2List visiblePolys = hiddenLine.Compute();
				if ( visiblePolys != null )
				{
					projectedPolys.AddRange( visiblePolys );
				}
			}
			else
			{
				// Without hidden-line removal, every non-null triangle becomes one polygon,
				// overlapping ones included.
				foreach ( ViewManSection.TriangledObject tObj in triangledObjects )
				{
					if ( tObj.faceTris != null )
					{
						foreach ( Triangle3 tri in tObj.faceTris )
						{
							if ( tri != null )
							{
								int result = projectedPolys.Add( new Poly2(tri) );
							}
						}
					}
				}
			}
			return	projectedPolys;
		}

		#endregion

		#region public BViewPoint ExtractViewPoint()

		public BViewPoint ExtractViewPoint()
		{
			// Takes a snapshot into a new viewpoint of the active foil's document: the camera, the
			// renderer's background colors and mode, and the foil's raytrace properties.
			BViewPoint viewPoint = new BViewPoint( activeFoil.Document );
			viewPoint.Position = camera.Position;
			viewPoint.Target =  camera.Target;
			viewPoint.Up = camera.Up;
			viewPoint.Ortho = camera.Ortho;
			viewPoint.FieldOfView = camera.FieldOfView;

			viewPoint.RenderProps.BackColor = worldView.BackgroundColor;
			viewPoint.RenderProps.HighColor = worldView.HighColor;
			viewPoint.RenderProps.LowColor = worldView.LowColor;
			viewPoint.RenderProps.TopColor = worldView.TopColor;
			viewPoint.RenderProps.BottomColor = worldView.BottomColor;
			viewPoint.RenderProps.BackMode = worldView.BackgroundMode;

			viewPoint.RaytraceProps.CopyValuesFrom( (viewFoil as BView3D).RaytraceProps );

			return viewPoint;
		}
		#endregion

		#region private void OnNorthArrowChangedEvent( BaseObjectEventArgs args )

		private void OnNorthArrowChangedEvent( BaseObjectEventArgs args )
		{
			// Only events from a north arrow trigger a reapply. The foil's own sun-and-moon
			// settings are used when present, otherwise the application's, and a repaint is
			// queued.
			if ( args.Sender is BNorthArrow )
			{
				BView3D view3d = viewFoil as BView3D;

				SunAndMoonData sunAndMoon = null;
				if ( view3d != null )
				{
					sunAndMoon = view3d.SunAndMoonProps;
				}

				if ( sunAndMoon != null )
				{
					sunAndMoon.ApplyToViewMap( this );
				}
				else
				{
					Application.VisuSettings.SunAndMoon.ApplyToViewMap( this );
				}

				viewForm.Invalidate();
			}
		}
		#endregion

		#region Infos

		#region public double MovementSpeed

		public double MovementSpeed
		{
			get
			{
				// If the foil is not a BView3D, the as-cast yields null and the property access
				// throws. The catch then returns the fallback of 2.5.
				try
				{
					return	(viewFoil as BView3D).WalkthroughProps.MovementSpeed;
				}
				catch
				{
					return	2.5;
				}
			}
		}
		#endregion

		#region public double RotationSpeed

		public double RotationSpeed
		{
			get
			{
				try
				{
					// Same fallback pattern as MovementSpeed, returning 0.75.
					return	(viewFoil as BView3D).WalkthroughProps.RotationSpeed;
				}
				catch
				{
					return	0.75;
				}
			}
		}
		#endregion

		#region public double ShiftSpeedupFactor

		public double ShiftSpeedupFactor
		{
			get
			{
				try
				{
					// Same fallback pattern as MovementSpeed, returning 3.0.
					return	(viewFoil as BView3D).WalkthroughProps.ShiftSpeedupFactor;
				}
				catch
				{
					return	3.0;
				}
			}
		}
		#endregion

		#region	public BackgroundMode BackgroundMode { get; set; }

		public virtual BackgroundMode BackgroundMode
		{
			get
			{
				return worldView.BackgroundMode;
			}
			set
			{
				// Written to the renderer and stored in the foil's properties when the foil is a
				// BView3D. Unlike the color setters, this applies and repaints even when the value
				// is unchanged.
				worldView.BackgroundMode = value;

				BView3D view3d = viewFoil as BView3D;
				if ( view3d != null )
				{
					view3d.VisuProps.BackgroundMode = value;
				}

				viewForm.Invalidate();
			}
		}
		#endregion

		#region	public DisplayMode DisplayMode { get; set; }

		public virtual DisplayMode DisplayMode
		{
			get
			{
				return worldView.DisplayMode;
			}
			set
			{
				if ( worldView.DisplayMode != value )
				{
					worldView.DisplayMode = value;

					BView3D view3d = viewFoil as BView3D;
					if ( view3d != null )
					{
						view3d.VisuProps.DisplayMode = value;
					}

					viewForm.Invalidate();
				}
			}
		}
		#endregion

		#region	public Color4 BackgroundColor { get; set; }

		public virtual Color4 BackgroundColor
		{
			get
			{
				return worldView.BackgroundColor;
			}
			set
			{
				// A value within 0.00390625 of the current color, as judged by CompareTo, is
				// ignored, so nothing is written or repainted. Otherwise the color is stored in
				// the foil as a System.Drawing.Color.
				if ( worldView.BackgroundColor.CompareTo(value, 0.00390625) != 0 )
				{
					worldView.BackgroundColor = value;

					BView3D view3d = viewFoil as BView3D;
					if ( view3d != null )
					{
						System.Drawing.Color backColor = new System.Drawing.Color();
						value.CopyValuesTo( out backColor );
						view3d.VisuProps.BackgroundColor = backColor;
					}

					viewForm.Invalidate();
				}
			}
		}
		#endregion
	
		#region	public string BackgroundImageFileName { get; set; }

		public virtual string BackgroundImageFileName
		{
			get
			{
				return backpicURL;
			}
			set
			{
				// A null or empty name clears the field and the renderer's image. The foil's
				// stored properties keep their value in that case.
				if ( value == null || value == string.Empty )
				{
					backpicURL = "";
					worldView.BackgroundImage = null;
					return;
				}

				// The comparison ignores case, so a differently cased name for the current file
				// does not reload it.
				if ( backpicURL != null && string.Compare(backpicURL, value, true) == 0 )
				{
					return;
				}

				backpicURL = value;
				// If the texture fails to load, the old image stays in the renderer while the new
				// name is still recorded and stored.
				ITexture backImage = SceneManager.LoadTexture( backpicURL, FileTypeCategoryType.Backgrounds );
				if ( backImage != null )
				{
					worldView.BackgroundImage = backImage;
				}

				BView3D view3d = viewFoil as BView3D;
				if ( view3d != null )
				{
					view3d.VisuProps.BackgroundImage = value;
				}

				viewForm.Invalidate();
			}
		}
		#endregion
	
		#region public virtual Color4 BackgroundTopColor	{ get; set; }

		public virtual Color4 BackgroundTopColor
		{
			get
			{
				return worldView.TopColor;
			}
			set
			{
				if ( worldView.TopColor.CompareTo(value, 0.00390625) != 0 )
				{
					worldView.TopColor = value;

					BView3D view3d = viewFoil as BView3D;
					if ( view3d != null )
					{
						System.Drawing.Color backColor = new System.Drawing.Color();
						value.CopyValuesTo( out backColor );
						view3d.VisuProps.TopColor = backColor;
					}

					viewForm.Invalidate();
				}
			}
		}
		#endregion
	
		#region public virtual Color4 BackgroundHighColor	{ get; set; }

		public virtual Color4 BackgroundHighColor
		{
			get
			{
				return worldView.HighColor;
			}
			set
			{
				if ( worldView.HighColor.CompareTo(value, 0.00390625) != 0 )
				{
					worldView.HighColor = value;

					BView3D view3d = viewFoil as BView3D;
					if ( view3d != null )
					{
						System.Drawing.Color backColor = new System.Drawing.Color();
						value.CopyValuesTo( out backColor );
						view3d.VisuProps.HighColor = backColor;
					}

					viewForm.Invalidate();
				}
			}
		}
		#endregion
	
		#region public virtual Color4 BackgroundLowColor	{ get; set; }

		public virtual Color4 BackgroundLowColor
		{
			get
			{
				return worldView.LowColor;
			}
			set
			{
				if ( worldView.LowColor.CompareTo(value, 0.00390625) != 0 )
				{
					// Same tolerance rule as BackgroundColor; the repaint is queued before the
					// foil's properties are updated.
					worldView.LowColor = value;
					viewForm.Invalidate();

					BView3D view3d = viewFoil as BView3D;
					if ( view3d != null )
					{
						System.Drawing.Color backColor = new System.Drawing.Color();
						value.CopyValuesTo( out backColor );
						view3d.VisuProps.LowColor = backColor;
					}
				}
			}
		}
		#endregion
	
		#region public virtual Color4 BackgroundBottomColor	{ get; set; }

		public virtual Color4 BackgroundBottomColor
		{
			get
			{
				return worldView.BottomColor;
			}
			set
			{
				if ( worldView.BottomColor.CompareTo(value, 0.00390625) != 0 )
				{
					worldView.BottomColor = value;
					viewForm.Invalidate();

					BView3D view3d = viewFoil as BView3D;
					if ( view3d != null )
					{
						System.Drawing.Color backColor = new System.Drawing.Color();
						value.CopyValuesTo( out backColor );
						view3d.VisuProps.BottomColor = backColor;
					}
				}
			}
		}
		#endregion

		#region	public virtual bool SnapPointsVisible { get; set; }

		public virtual bool	SnapPointsVisible
		{
			get
			{
				return	worldView.SnapPointsVisible;
			}
			set
			{
				if ( worldView.SnapPointsVisible != value )
				{
					worldView.SnapPointsVisible = value;
					viewForm.Invalidate();
				}
			}
		}
		#endregion

		#region	public virtual int SnapPointDrawingRadius { get; set; }

		public virtual int	SnapPointDrawingRadius
		{
			get
			{
				return	worldView.SnapPointRadius;
			}
			set
			{
				if ( worldView.SnapPointRadius != value )
				{
					worldView.SnapPointRadius = value;
					viewForm.Invalidate();
				}
			}
		}
		#endregion

		#region	public virtual Color4 SnapPointColor { get; set; }

		public virtual Color4 SnapPointColor
		{
			get
			{
				return	worldView.SnapPointColor;
			}
			set
			{
				if ( worldView.SnapPointColor.CompareTo(value, 0.00390625) != 0 )
				{
					worldView.SnapPointColor = value;
					viewForm.Invalidate();
				}
			}
		}
		#endregion
	
		#region public virtual Color4 SnapPointHighlightColor { get; set; }

		public virtual Color4 SnapPointHighlightColor
		{
			get
			{
				return	worldView.SnapPointHiliteColor;
			}
			set
			{
				if ( worldView.SnapPointHiliteColor.CompareTo(value, 0.00390625) != 0 )
				{
					worldView.SnapPointHiliteColor = value;
					viewForm.Invalidate();
				}
			}
		}
		#endregion
	
		#region	public virtual double SnapPointTransparency { get; set; }

		public virtual double SnapPointTransparency
		{
			get
			{
				return worldView.SnapPointTransparency;
			}
			set
			{
				// Practically any difference counts as a change, since the threshold is the
				// smallest positive double.
				if ( Math.Abs(worldView.SnapPointTransparency-value) > double.Epsilon )
				{
					worldView.SnapPointTransparency = value;
					viewForm.Invalidate();
				}
			}
		}
		#endregion
	
		#region	public virtual bool MeasurementsVisible { get; set; }

		public virtual bool MeasurementsVisible
		{
			get
			{
				return worldView.ShowMeasurements;
			}
			set
			{
				if ( worldView.ShowMeasurements != value )
				{
					worldView.ShowMeasurements = value;
					viewForm.Invalidate();
				}
			}
		}
		#endregion
	
		#region	public virtual bool IsOrtho { get; set; }

		public virtual bool IsOrtho
		{
			get
			{
				return camera.Ortho;
			}
			set
			{
				if ( camera.Ortho != value )
				{
					camera.Ortho = value;

					// Switching projection reframes the whole scene with ShowAll before
					// repainting.
					worldView.ShowAll( world, camera );

					viewForm.Invalidate();
				}
			}
		}
		#endregion

		#region	public virtual bool IsRaytracing { get; }

		public virtual bool IsRaytracing
		{
			get
			{
				return raytracing;
			}
		}
		#endregion

		#region public virtual ISceneGraph SceneGraph { get; }

		public virtual ISceneGraph SceneGraph
		{
			get
			{
				return world;
			}
		}
		#endregion

		#region	public virtual IRenderer Renderer { get; }

		public virtual IRenderer Renderer
		{
			get
			{
				return worldView;
			}
		}
		#endregion

		#region public virtual ICameraNode Camera { get; }

		public virtual ICameraNode Camera
		{
			get
			{
				return camera;
			}
		}
		#endregion

		#region	public virtual bool InternalLightsOn { get; set; }

		public virtual bool InternalLightsOn
		{
			get
			{
				// The getter reports light0 alone, while the setter switches all five lights
				// together.
				return light0.Enabled;
			}
			set
			{
				light0.Enabled = value;
				light1.Enabled = value;
				light2.Enabled = value;
				light3.Enabled = value;
				lightA.Enabled = value;

				viewForm.Invalidate();
			}
		}

		#endregion

		#region	public virtual ILightNode AmbientLightSource { get; }

		public virtual ILightNode AmbientLightSource
		{
			get
			{
				return lightA;
			}
		}
		#endregion

		#region	public virtual ILightNode LightSource0 { get; }

		public virtual ILightNode LightSource0
		{
			get
			{
				return light0;
			}
		}
		#endregion

		#region	public virtual ILightNode LightSource1 { get; }

		public virtual ILightNode LightSource1
		{
			get
			{
				return light1;
			}
		}
		#endregion

		#region	public virtual ILightNode LightSource2 { get; }

		public virtual ILightNode LightSource2
		{
			get
			{
				return light2;
			}
		}
		#endregion

		#region	public virtual ILightNode LightSource3 { get; }

		public virtual ILightNode LightSource3
		{
			get
			{
				return light3;
			}
		}
		#endregion

		#endregion

		#region AttachWorldViewToWindow

		public virtual void AttachWorldViewToWindow()
		{
			// Hands the form's handle to the renderer and immediately sizes the renderer to the
			// client area.
			worldView.GotWindow( viewForm.Handle );
			OnSizeChanged( null, null );

			// The camera is framed only by InitViewMap; attaching again after the view was hidden
			// or rehosted keeps the user's camera.
			if ( !active )
			{
				// The fixed start position and target are set after ShowAll, replacing the
				// position and target it chose.
				worldView.ShowAll( world, camera );
				camera.Position = new Vector3( 3.5, -7.0, 6.0 );
				camera.Target = new Vector3( 3.0, 3.5, 1.0 );
			}
		}
		#endregion

		#region DetachWorldViewFromHandle

		public virtual void DetachWorldViewFromHandle()
		{
			// Called on hide and on close. A later attach reuses this same renderer.
			worldView.LostWindow();
		}
		#endregion

		#region	public virtual bool SnapToSnapPoints( ISceneNode sourceNode, ISceneNodeList ignoreNodes, int snapRadius, Vector3 snapDir )

		public virtual bool SnapToSnapPoints( ISceneNode sourceNode, ISceneNodeList ignoreNodes, int snapRadius, Vector3 snapDir )
		{
			// Passes the request to the renderer together with this view's scene graph and camera.
			return worldView.SnapToSnapPoints( sourceNode, ignoreNodes, snapRadius, snapDir, world, camera );
		}
		#endregion

		#region private BaseObjectCollList ObjectsOrObjectUnderPoint( Point point, ObjectDetectionArgs args, bool stopAtFoundObject )

		/// <summary>
		/// Casts a ray through the pixel center and picks repeatedly, restarting each pick just
		/// beyond the last hit so objects further along are found too. Each hit's group root is
		/// mapped to its document object. Duplicates, non-group roots and objects rejected by args
		/// are skipped.
		/// </summary>
		private BaseObjectCollList ObjectsOrObjectUnderPoint( Point point, ObjectDetectionArgs args, bool stopAtFoundObject )
		{
			BaseObjectCollList objects = new BaseObjectCollList();
			if ( !world.Empty )
			{
				bool isFirst = true;
				ISceneNode visuResult = null;
				Vector3 pickedPosition = new Vector3();
				Vector2 screenPosition = new Vector2( point.X+0.5, point.Y+0.5 );
				Ray ray = worldView.GetRay( screenPosition.x, screenPosition.y, camera );

				ISceneNode ignoreObject = null;
				// args.PickedNodes is cleared, so it holds only this call's accepted nodes, in hit
				// order. args.IgnoreNode is excluded from every pick.
				if ( args != null )
				{
					ignoreObject = args.IgnoreNode;
					((List<ISceneNode>)args.PickedNodes).Clear();
				}

				// Caps the loop at 100 picks, so it ends even if the advanced ray keeps hitting
				// something.
				int escapeBreak = 0;
				while( worldView.PickObject(screenPosition, ray, ignoreObject, world, camera, ref visuResult, pickedPosition, SnapFlags.SnapOnAll, 5.0) )
				{
					++escapeBreak;
					if ( escapeBreak > 100 )
					{
						break;
					}

					// The next pick starts 0.001 direction lengths past the hit point, so the same
					// surface is not hit again.
					ray.origin = pickedPosition + ray.direction * 1e-3;

					if ( visuResult != null )
					{ 
						IGroupNode group = visuResult.Root as IGroupNode;
						if( group != null )
						{ 
							BaseObject bobject = View.Document.FindBaseObjectByGuid( group.GUID ) as BaseObject;
							if ( bobject != null )
							{
								if ( !objects.Contains(bobject) )
								{
									if ( args == null  ||  args.Matches(bobject) )
									{
										int res = objects.Add( bobject );
										if ( args != null )
										{
											((List<ISceneNode>)args.PickedNodes).Add( visuResult );
										}
										// The first accepted object copies its hit point into
										// args.HitPosition. With stopAtFoundObject the loop ends
										// there; otherwise later hits only add to the list.
										if ( isFirst )
										{
											if ( args != null )
											{
												args.HitPosition.CopyValuesFrom( pickedPosition );
											}
											if ( stopAtFoundObject )
											{
												break;
											}
											isFirst = false;
										}
									}
								}
							}
						}
					}
				}

			}
			return	objects;
		}
		#endregion
	}
}
