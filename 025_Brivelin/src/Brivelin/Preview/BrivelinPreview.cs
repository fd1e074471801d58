/*
 * Hosts an interactive 3D preview as a Windows Forms control that COM clients can embed. The
 * constructor builds a scene graph with five internal lights, a hidden snap-root group node, a
 * camera and a renderer, and OnLoad and OnHandleDestroyed attach and detach the renderer from the
 * window handle. The mouse and key handlers share the leftDown, rightDragging, clickPending and
 * picked-node state, and turn input into orbit, pan and zoom, object dragging with snapping,
 * snap-point editing and two-click measurement picking. Each interaction raises a .NET event and
 * then the same call on the COM sink, if one is set. Public members forward settings to the
 * renderer and scene and call Redraw, which does nothing while a raytrace or offscreen render
 * holds the blocked flag.
 */
namespace Brivelin.Preview {
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Threading;
	using System.Text;
	using System.Runtime.InteropServices;

	using Microsoft.Win32; //used for COM registration/unregistration
	using Tao.OpenGl;

	using Brivelin.CyMath;
	using Brivelin.CyMath.Collections;

	using Brivelin.MeltaBex;
	using Brivelin.MeltaBex.Public;
	using Brivelin.MeltaBex.Collections;

	using Brivelin.PrilaZo;
	using Brivelin.PrilaZo.IO;

	using Brivelin.MeltaBex.Files;
	using ResourceHelper = Brivelin.MeltaBex.ResourceHelper;

	/// <summary>
	/// ActiveX-style control exported to COM: events go out through IBrivelinPreviewEvents, and the
	/// class interface is suppressed so only IBrivelinPreview is exposed.
	/// </summary>
	[Guid("AAC3D79F-22C6-43e8-8A83-D74B13832384")]
	[ProgId("Brivelin.BrivelinPreview")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComVisible(true)]
	[ComSourceInterfaces(	  typeof(IBrivelinPreviewEvents)
		)]
	public class BrivelinPreview : System.Windows.Forms.UserControl, IBrivelinPreview {
		// Scene, renderer, camera and the fixed lights
		private ISceneGraph scene;
		/// <summary>
		/// Interactive renderer made in the constructor; Raytrace and RaytraceToBitmap build
		/// separate temporary raytrace renderers and copy its background settings.
		/// </summary>
		private IRenderer renderer;
		/// <summary>
		/// The five built-in lights are flagged IsInternal, so the D5 key and ObjectsLightsOn skip
		/// them, while D0 to D4 and InternalLightsOn switch only them.
		/// </summary>
		private ILightNode ambLight;
		private ILightNode dirLight1;
		private ILightNode dirLight2;
		private ILightNode dirLight3;
		private ILightNode dirLight4;
		private ICameraNode camera;
		/// <summary>
		/// Internal group node whose first snap point follows the cursor in snap-editing mode;
		/// every recursive snap-point walker below skips it, so it is never counted, indexed, moved
		/// or deleted through the public snap-point calls.
		/// </summary>
		private ISceneNode snapRootNode;

		// UI state
		private bool blocked;
		/// <summary>
		/// Node and world point under the cursor, refreshed by hover picking in OnMouseMove while
		/// no left drag is active; a left click reports them and a drag starts from them.
		/// </summary>
		private ISceneNode pickedNode;
		private Vector3 pickedPosition;
		/// <summary>
		/// Node being dragged: chosen on the first drag step as the picked node or its nearest
		/// Moveable ancestor, and cleared when the left button is released.
		/// </summary>
		private ISceneNode movingNode;
		/// <summary>
		/// Set only through CurrentObject; GetObjectInfo reads its info chunk.
		/// </summary>
		private ISceneNode selectedNode;
		/// <summary>
		/// leftDown and rightDragging are exclusive gestures, since OnMouseDown starts one only
		/// when neither is active. rightDown tracks the right button separately, so pressing it
		/// during a left drag switches the drag to depth movement.
		/// </summary>
		private bool leftDown;
		private bool rightDown;
		private bool rightDragging;
		/// <summary>
		/// True while Shift is held (set in OnKeyDown, cleared in OnKeyUp); it turns a left drag
		/// that is not moving an object into a pan.
		/// </summary>
		private bool panKey;
		/// <summary>
		/// Set on a button press and cleared once the cursor has moved 3 pixels or more; a release
		/// while it is still set counts as a click.
		/// </summary>
		private bool clickPending;
		/// <summary>
		/// Y of the right-button press or of the last depth-drag step; the next depth step measures
		/// its factor from here.
		/// </summary>
		private int lastZoomY = -1;
		/// <summary>
		/// Cursor position of the press or of the last orbit, pan or zoom step; each step's pixel
		/// delta is measured from it.
		/// </summary>
		private int lastMouseX = -1;
		private int lastMouseY = -1;
		/// <summary>
		/// When true, left drags and arrow keys no longer change Phi and Psi; exposed as
		/// PhiPsiLocked.
		/// </summary>
		private bool viewingLocked;

		// Snapping while moving
		private SceneNodeList snapSources = new SceneNodeList();
		/// <summary>
		/// Filled when a drag starts: the dragged node as the only source if it is a snap source,
		/// and as targets every non-internal top-level object other than it that is a snap target.
		/// Cleared when the drag ends.
		/// </summary>
		private SceneNodeList snapTargets = new SceneNodeList();
		/// <summary>
		/// Offset applied by the most recent successful snap in the current drag; a length above
		/// 0.001 is read everywhere as currently snapped.
		/// </summary>
		private Vector3 snapOffset = new Vector3();

		// Measurement picking
		private bool measurePicking;
		/// <summary>
		/// In chain mode each finished measurement opens a new one at its second point instead of
		/// ending picking.
		/// </summary>
		private bool measurePickingChain;
		/// <summary>
		/// Measurement being built while picking; it is already in scene.Measures from the start,
		/// which is why cancelling removes it from there.
		/// </summary>
		private Measurement3D pickMeasure;
		/// <summary>
		/// 0 while the first point is chosen, 1 while the second is chosen.
		/// </summary>
		private int pickState;

		/// <summary>
		/// COM sink set through COMEventCollback; each invoke helper calls it after the .NET
		/// handlers.
		/// </summary>
		private IBrivelinPreviewEvents eventCallback;
		/// <summary>
		/// The mouseToWorld fields cache the last MouseToWorld2X/Y/Z query, so asking for the three
		/// axes of one point does a single pick.
		/// </summary>
		private ISceneNode mouseToWorldLastTestedNode;
		private bool mouseToWorldLastTestedPicking;

		/// <summary>
		/// Dialogs reused by BrowseForTexture, BrowseForObject and the single-color background
		/// command.
		/// </summary>
		private System.Windows.Forms.OpenFileDialog openFile;
		private System.Windows.Forms.SaveFileDialog saveFile;
		private System.Windows.Forms.ColorDialog colorDialog;
		private System.ComponentModel.Container components;

		/// <summary>
		/// The IO and scene managers are initialized before the scene graph, lights, camera and
		/// renderer are created through SceneManager.
		/// </summary>
		public BrivelinPreview() {
			InitializeComponent();
			components = new System.ComponentModel.Container();
			// CS_HREDRAW | CS_VREDRAW | CS_OWNDC
			this.CreateParams.ClassStyle = this.CreateParams.ClassStyle | 0x2 | 0x1 | 0x20;
			// With these styles Windows Forms does not erase the background; the renderer paints
			// the whole client area in OnPaint, and OnPaintBackground is left empty to match.
			SetStyle( ControlStyles.AllPaintingInWmPaint, true );
			SetStyle( ControlStyles.Opaque, true );
			SetStyle( ControlStyles.ResizeRedraw, true );
			SetStyle( ControlStyles.UserPaint, true );
			// Lets the control receive DragOver events, handled by OnDragOverPreview.
			AllowDrop = true;

			// Both initializers run on every construction of the control, before the first
			// SceneManager factory call.
			IOManager.Initialize();
			SceneManager.StartupInitialize();
			scene = SceneManager.CreateSceneGraph();

			// Ambient light at 0.15 intensity and 0.15 ambient intensity, white.
			ambLight = SceneManager.CreateAmbientLight();
			scene.AddObject( ambLight );
			ambLight.Enabled = true;
			ambLight.LightColor = new Color4( 1.0, 1.0, 1.0, 0.0 );
			ambLight.Intensity = 0.15;
			ambLight.AmbientIntensity = 0.15;
			ambLight.IsInternal = true;
			ambLight.Name = ResourceHelper.GetString( "" );

			// Three shadow-casting directional lights from different directions (one slightly
			// warm, one bluish at half intensity, one neutral at 0.3) plus a weak fourth one along
			// +Z without shadows make up the fixed lighting.
			dirLight1 = SceneManager.CreateDirectionalLight();
			scene.AddObject( dirLight1 );
			dirLight1.Enabled = true;
			dirLight1.Direction = new Vector3( 0.7714483, 0.5744828, -0.2735632 );
			dirLight1.LightColor = new Color4( 1.0, 1.0, 0.9, 0.0 );
			dirLight1.Intensity = 1.0;
			dirLight1.IsInternal = true;
			dirLight1.CastsShadows = true;
			dirLight1.Name = ResourceHelper.GetString( "" );

			dirLight2 = SceneManager.CreateDirectionalLight();
			scene.AddObject( dirLight2 );
			dirLight2.Enabled = true;
			dirLight2.Direction = new Vector3( 0.0, -0.7249994, -0.6887494 );
			dirLight2.LightColor = new Color4( 0.8, 0.8, 1.0, 0.0 );
			dirLight2.Intensity = 0.5;
			dirLight2.IsInternal = true;
			dirLight2.CastsShadows = true;
			dirLight2.Name = ResourceHelper.GetString( "" );

			dirLight3 = SceneManager.CreateDirectionalLight();
			scene.AddObject( dirLight3 );
			dirLight3.Enabled = true;
			dirLight3.Direction = new Vector3( -0.836125, 0.434785, -0.33445 );
			dirLight3.LightColor = new Color4( 1.0, 1.0, 1.0, 0.0 );
			dirLight3.Intensity = 0.3;
			dirLight3.IsInternal = true;
			dirLight3.CastsShadows = true;
			dirLight3.Name = ResourceHelper.GetString( "" );

			dirLight4 = SceneManager.CreateDirectionalLight();
			scene.AddObject( dirLight4 );
			dirLight4.Enabled = true;
			dirLight4.Direction = new Vector3( 0.0, 0.0, 1.0 );
			dirLight4.LightColor = new Color4( 1.0, 1.0, 1.0, 0.0 );
			dirLight4.Intensity = 0.1;
			dirLight4.IsInternal = true;
			dirLight4.CastsShadows = false;
			dirLight4.Name = ResourceHelper.GetString( "" );

			// Added to the scene so the renderer draws its cursor snap point, but marked internal
			// so the top-level loops that collect or edit user objects skip it.
			snapRootNode = SceneManager.CreateGroupNode();
			snapRootNode.IsInternal = true;
			snapRootNode.Name = ResourceHelper.GetString( "" );
			scene.AddObject( snapRootNode );

			renderer = SceneManager.CreateRenderer( A.LN.L( 9190 ) );	// the name the plain renderer factory (A.RendererFactory) gives itself
			// The background starts as the control's BackColor; OnBackColorChanged keeps the two
			// in step later.
			renderer.BackgroundColor = new Color4( this.BackColor );

			// The camera is not added to the scene; it is passed explicitly to every Render,
			// PickObject, PanBy, ZoomFactor and ShowAll call.
			camera = SceneManager.CreateCameraNode();
			camera.IsInternal = true;
			camera.Name = ResourceHelper.GetString( "" );

			// BackColorChanged and DragOver are wired here; MouseEnter and MouseLeave are wired in
			// InitializeComponent.
			this.BackColorChanged += new EventHandler( OnBackColorChanged );
			this.DragOver += new DragEventHandler( OnDragOverPreview );
		}

		/// <summary>
		/// IsInternal is cleared on the built-in nodes before release. Only the camera, the
		/// renderer and the scene graph get explicit dispose calls, in that order; the lights and
		/// snap root are dropped here and stay in the scene graph that is disposed last.
		/// </summary>
		protected override void Dispose( bool disposing ) {
			if ( disposing ) {
				if ( components != null )
					components.Dispose();
				ambLight.IsInternal = false;
				dirLight1.IsInternal = false;
				dirLight2.IsInternal = false;
				dirLight3.IsInternal = false;
				dirLight4.IsInternal = false;
				ambLight = null;
				dirLight1 = null;
				dirLight2 = null;
				dirLight3 = null;
				dirLight4 = null;
				camera.IsInternal = false;
				SceneManager.DisposeSceneNode( camera );
				camera = null;
				snapRootNode.IsInternal = false;
				snapRootNode = null;
				SceneManager.DisposeRenderer( renderer );
				renderer = null;
				SceneManager.DisposeSceneGraph( scene );
				scene = null;
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Creates the three dialogs and wires the mouse enter and leave handlers; FullOpen makes
		/// the color dialog open with its custom-color section expanded.
		/// </summary>
		private void InitializeComponent() {
			colorDialog = new System.Windows.Forms.ColorDialog();
			openFile = new System.Windows.Forms.OpenFileDialog();
			saveFile = new System.Windows.Forms.SaveFileDialog();
			this.SuspendLayout();
			colorDialog.FullOpen = true;
			this.Name = "";
			this.MouseEnter += new EventHandler( OnMouseEnterPreview );
			this.MouseLeave += new EventHandler( OnMouseLeavePreview );
			this.ResumeLayout( false );
		}

		/// <summary>
		/// Runs during COM registration of the assembly and adds entries below the key named after
		/// the type's GUID under HKEY_CLASSES_ROOT.
		/// </summary>
		[ComRegisterFunction]
		public static void ComRegister( Type type ) {
			string keyName = "" + type.GUID.ToString( "" );
			// The key is opened with write access so subkeys and values can be created beneath it.
			using ( RegistryKey key = Registry.ClassesRoot.OpenSubKey( keyName, true ) ) {
				key.CreateSubKey( "" ).Close();
				using ( RegistryKey subKey = key.CreateSubKey( "" ) ) {
					subKey.SetValue( "", "" );
				}
				using ( RegistryKey typeLibKey = key.CreateSubKey( "" ) ) {
					// The type-library GUID is taken from the assembly, so it matches the type
					// library exported for it.
					Guid libId = Marshal.GetTypeLibGuidForAssembly( type.Assembly );
					typeLibKey.SetValue( "", libId.ToString( "" ) );
				}
				using ( RegistryKey versionKey = key.CreateSubKey( "" ) ) {
					// Only the major and minor numbers of the assembly version are written.
					Version ver = type.Assembly.GetName().Version;
					string version = String.Format( "", ver.Major, ver.Minor );
					if ( version == "" )
						version = "";
					versionKey.SetValue( "", version );
				}
				using ( key.CreateSubKey( "" ) ) {
				}
				using ( key.CreateSubKey( "" ) ) {
				}
			}
		}

		/// <summary>
		/// Removes the whole key tree named from the GUID, including everything ComRegister added;
		/// DeleteSubKeyTree throws if that key does not exist.
		/// </summary>
		[ComUnregisterFunction]
		public static void ComUnregister( Type type ) {
			string keyName = "" + type.GUID.ToString( "" );
			Registry.ClassesRoot.DeleteSubKeyTree( keyName );
		}

		/// <summary>
		/// The renderer gets the window handle only here, once the handle exists;
		/// OnSizeChanged(null) then sizes it to the client area without raising SizeChanged again.
		/// </summary>
		protected override void OnLoad( EventArgs e ) {
			base.OnLoad( e );
			if ( renderer != null )
				renderer.GotWindow( this.Handle );
			OnSizeChanged( null );
		}

		/// <summary>
		/// Counterpart of GotWindow in OnLoad: the renderer lets go of the window before the handle
		/// is destroyed.
		/// </summary>
		protected override void OnHandleDestroyed( EventArgs e ) {
			if ( renderer != null )
				renderer.LostWindow();
			base.OnHandleDestroyed( e );
		}

		/// <summary>
		/// Called with null only from OnLoad, in which case the base SizeChanged event is not
		/// raised.
		/// </summary>
		protected override void OnSizeChanged( EventArgs e ) {
			if ( e != null )
				base.OnSizeChanged( e );
			if ( Width <= 0 || Height <= 0 )
				return;
			if ( renderer != null )
				renderer.Resize( Width, Height );
		}

		/// <summary>
		/// Empty on purpose together with the Opaque style, so no erase pass flickers under the
		/// rendered frame.
		/// </summary>
		protected override void OnPaintBackground( PaintEventArgs e ) {
		}

		/// <summary>
		/// Nothing is painted while blocked, which leaves a raytrace drawn into the same window
		/// handle on screen until a later paint.
		/// </summary>
		protected override void OnPaint( PaintEventArgs e ) {
			if ( blocked )
				return;
			if ( renderer != null ) {
				// Rendering is serialized on the control instance against any other code that
				// locks it.
				lock ( this ) {
					renderer.Render( scene, camera );
				}
			}
		}

		// Flags passed to the COM callback: 1 left, 2 right, 4 alt, 8 shift, 16 control
		private int getKeyFlags( MouseButtons buttons ) {
			// Buttons are compared for equality, so pressing left and right together sets neither
			// bit 1 nor bit 2.
			int flags = 0;
			if ( buttons == MouseButtons.Left )
				flags |= 1;
			if ( buttons == MouseButtons.Right )
				flags |= 2;
			if ( ( Control.ModifierKeys & Keys.Alt ) == Keys.Alt )
				flags |= 4;
			if ( ( Control.ModifierKeys & Keys.Control ) == Keys.Control )
				flags |= 16;
			if ( ( Control.ModifierKeys & Keys.Shift ) == Keys.Shift )
				flags |= 8;
			return flags;
		}

		/// <summary>
		/// Three kinds of movement are handled: a left drag that moves an object, pans or orbits; a
		/// right drag that zooms; and plain hover, which picks the node under the cursor for snap
		/// editing and measurement picking. Each branch that changes the view redraws and returns.
		/// </summary>
		protected override void OnMouseMove( MouseEventArgs e ) {
			if ( UIBlocked || !uiEnabled )
				return;
			// The COM sink sees every move, even ones then swallowed by the click threshold below.
			if ( eventCallback != null )
				eventCallback.MouseMove( this, e.X, e.Y, getKeyFlags( e.Button ) );
			// Until the cursor is 3 pixels from the press point the move is ignored and the press
			// can still become a click; e.g. a move of (2,2) is about 2.83 and is swallowed, while
			// (3,0) ends the click.
			if ( clickPending ) {
				int dx = e.X - lastMouseX;
				int dy = e.Y - lastMouseY;
				if ( Math.Sqrt( (double)( dx * dx + dy * dy ) ) < 3.0 )
					return;
				clickPending = false;
			}
			if ( renderer == null )
				return;
			if ( leftDown ) {
				// A drag can only start from a node found by the last hover pick; once movingNode
				// is set the drag continues through that branch.
				if ( pickedNode != null || movingNode != null ) {
					if ( movingNode == null ) {
						movingNode = pickedNode;
						// Climbs to the nearest Moveable ancestor; if there is none, movingNode
						// stays null and the drag falls through to pan or orbit.
						while ( movingNode != null && !movingNode.Moveable )
							movingNode = movingNode.Parent;
						if ( movingNode != null ) {
							invokeObjectBeginMoveFunc( movingNode,
								movingNode.GetWorldPosition(), false );
							snapSources.Clear();
							snapTargets.Clear();
							snapOffset.SetValues( 0.0, 0.0, 0.0 );
							// Snapping is prepared only when the moved node is a snap source;
							// targets are top-level scene objects, not their children.
							if ( movingNode.SnapSource ) {
								snapSources.Add( movingNode );
								foreach ( ISceneNode node in scene.Objects ) {
									if ( !node.IsInternal && node != movingNode &&
										node.SnapTarget )
										snapTargets.Add( node );
								}
							}
						}
					}
					// Each step computes the new cursor point in world space, moves the node by
					// the difference to the previous point, reports the move and redraws.
					if ( movingNode != null ) {
						Vector3 newPosition = null;
						// With the right button also held, the point moves along the line from the
						// camera through it by 0.5% of its distance per pixel; e.g. 10 pixels
						// upwards gives factor 1.05 and pushes it 5% further away.
						if ( rightDown ) {
							double factor = lastZoomY - e.Y;
							factor = 1.0 + 0.005 * factor;
							newPosition = camera.Position +
								( pickedPosition - camera.Position ) * factor;
							lastZoomY = e.Y;
						} else {
							Ray ray = renderer.GetRay( e.X + 0.5, e.Y + 0.5, camera );
							double distance = pickedPosition.GetDistanceTo( ray.origin );
							newPosition = ray.origin + ray.direction * distance;
						}
						// delta is the cursor movement since the previous step, independent of any
						// snap applied in between.
						Vector3 delta = newPosition - pickedPosition;
						// Snapping needs it enabled and at least one source and one target.
						if ( snapFlag && snapSources.Count > 0 && snapTargets.Count > 0 ) {
							// If the previous step snapped, that offset is taken back together
							// with the cursor delta in one MoveBy, leaving the node where the
							// unsnapped drag would be before snapping is tried again.
							if ( snapOffset.Length > 0.001 ) {
								// Undo the previous snap offset
								Vector3 unsnap = delta - snapOffset;
								snapOffset.SetValues( 0.0, 0.0, 0.0 );
								movingNode.TransformControl.MoveBy( unsnap );
								delta.SetValues( 0.0, 0.0, 0.0 );
								movingNode.HasGhost = false;
							}
							// SnapObjects fills snapOffset; a snap is applied only when it reports
							// success with an offset longer than 0.001, and the ghost is shown
							// only if DrawSnapGhost is on.
							if ( renderer.SnapObjects( snapRadius, snapSources,
								snapTargets, snapOffset ) && snapOffset.Length > 0.001 ) {
								movingNode.TransformControl.MoveBy( snapOffset );
								movingNode.HasGhost = drawBoundingBox;
								movingNode.GhostOffset = snapOffset;
							} else {
								movingNode.TransformControl.MoveBy( delta );
							}
							// ObjectSnapped is raised after every snap attempt, with the offset
							// and whether it is non-trivial.
							invokeObjectSnappedFunc( movingNode, snapOffset,
								snapOffset.Length > 0.001 );
						} else {
							movingNode.TransformControl.MoveBy( delta );
						}
						// pickedPosition tracks the unsnapped cursor point, so the next delta is
						// measured from the cursor and not from the snapped position.
						pickedPosition = newPosition;
						invokeObjectMovedFunc( movingNode, movingNode.GetWorldPosition(),
							snapOffset.Length > 0.001 );
						Redraw();
						return;
					}
				}
				// Shift turns a left drag on empty space, or on a node without a Moveable
				// ancestor, into a pan; the renderer converts the pixel delta into camera
				// movement.
				if ( panKey ) {
					renderer.PanBy( lastMouseX - e.X, lastMouseY - e.Y, scene, camera );
					lastMouseX = e.X;
					lastMouseY = e.Y;
					Redraw();
					return;
				}
				// Orbit by 0.75 per pixel; e.g. a 40-pixel drag to the right adds 30 to Phi, and
				// dragging down lowers Psi.
				if ( !viewingLocked ) {
					double phi = camera.Phi;
					double psi = camera.Psi;
					phi += ( e.X - lastMouseX ) * 0.75;
					psi -= ( e.Y - lastMouseY ) * 0.75;
					camera.SetPhiPsi( phi, psi );
					lastMouseX = e.X;
					lastMouseY = e.Y;
					Redraw();
					return;
				}
			} else {
				// Right drag zooms by 0.5% per pixel; e.g. 20 pixels upwards passes factor 1.1 to
				// ZoomFactor. An empty scene is not zoomed.
				if ( rightDragging && lastMouseY - e.Y != 0 && !scene.Empty ) {
					double factor = lastMouseY - e.Y;
					factor = 1.0 + 0.005 * factor;
					renderer.ZoomFactor( factor, scene, camera );
					lastMouseX = e.X;
					lastMouseY = e.Y;
					Redraw();
					return;
				}
				// Hover picking uses the snap flags and pick radius; a hit replaces pickedNode and
				// pickedPosition and raises ObjectPicked on every move over an object, not only
				// when the node changes.
				if ( !scene.Empty ) {
					ISceneNode hitNode = null;
					Vector3 hitPosition = new Vector3();
					if ( renderer.PickObject( e.X + 0.5, e.Y + 0.5, scene, camera,
						ref hitNode, hitPosition, snapsOn, pickRadius ) ) {
						pickedNode = hitNode;
						pickedPosition = hitPosition;
						invokeObjectPickedFunc( pickedNode, pickedPosition, false );
						// In snap editing the snap root's single point jumps to the hit so the
						// renderer highlights where a click would add a snap point.
						if ( SnapPointsVisible && snapAreaEdited ) {
							if ( snapRootNode.HasSnapPoints )
								snapRootNode.SnapPoints[0].CopyValuesFrom( hitPosition );
							else
								snapRootNode.SnapPoints.Add( new Vector3( hitPosition ) );
							renderer.HilitedSnapPoint = snapRootNode.SnapPoints[0];
							scene.UpdateSnapPoints();
							Redraw();
							return;
						}
						// While measuring, the end being chosen follows the cursor, stored in the
						// hit node's local coordinates so it stays attached if that node moves.
						if ( measurePicking ) {
							Vector3 localPosition = pickedPosition.Transformed(
								pickedNode.WorldTransform.InverseMatrix );
							if ( pickState == 0 ) {
								pickMeasure.Position1.CopyValuesFrom( localPosition );
								pickMeasure.Node1 = pickedNode;
							} else {
								pickMeasure.Position2.CopyValuesFrom( localPosition );
								pickMeasure.Node2 = pickedNode;
							}
							Redraw();
							return;
						}
					} else if ( pickedNode != null ) {
						pickedNode = null;
						invokeObjectPickedFunc( null, hitPosition, false );
						if ( snapRootNode.HasSnapPoints )
							snapRootNode.SnapPoints.Clear();
						scene.UpdateSnapPoints();
						if ( measurePicking ) {
							if ( pickState == 0 )
								pickMeasure.Node1 = null;
							else
								pickMeasure.Node2 = null;
						}
						Redraw();
					}
				}
			}
		}

		/// <summary>
		/// The COM sink is notified before any state changes, including presses that start no
		/// gesture.
		/// </summary>
		protected override void OnMouseDown( MouseEventArgs e ) {
			if ( UIBlocked || !uiEnabled )
				return;
			if ( eventCallback != null )
				eventCallback.MouseDown( this, e.X, e.Y, getKeyFlags( e.Button ) );
			// rightDown is set before the gesture check, so a right press during a left drag still
			// switches that drag to depth movement.
			if ( e.Button == MouseButtons.Right ) {
				rightDown = true;
				lastZoomY = e.Y;
			}
			// A second press while one gesture is active starts nothing else.
			if ( leftDown || rightDragging )
				return;
			if ( e.Button == MouseButtons.Left ) {
				// Capture keeps moves and the release coming here if the cursor leaves the
				// control, and Focus lets the control receive Shift and the arrow keys.
				leftDown = true;
				lastMouseX = e.X;
				lastMouseY = e.Y;
				this.Capture = true;
				clickPending = true;
				Focus();
				return;
			}
			if ( e.Button == MouseButtons.Right ) {
				rightDragging = true;
				lastMouseX = e.X;
				lastMouseY = e.Y;
				this.Capture = true;
				clickPending = true;
				Focus();
			}
		}

		/// <summary>
		/// A release with clickPending still set is a click: it is reported and may add a snap
		/// point or a measurement point before a drag is finished.
		/// </summary>
		protected override void OnMouseUp( MouseEventArgs e ) {
			if ( UIBlocked || !uiEnabled )
				return;
			if ( eventCallback != null )
				eventCallback.MouseUp( this, e.X, e.Y, getKeyFlags( e.Button ) );
			// rightDown is cleared on any right release, so depth movement stops while the left
			// drag continues in-plane.
			if ( e.Button == MouseButtons.Right )
				rightDown = false;
			if ( !leftDown && !rightDragging )
				return;
			// Left is checked first; since only one gesture can be active, at most one branch
			// runs.
			if ( leftDown ) {
				leftDown = false;
				this.Capture = false;
				if ( clickPending ) {
					clickPending = false;
					// ObjectClicked is raised even when nothing is picked, with a null node.
					invokeObjectClickedFunc( pickedNode, pickedPosition, false );
					if ( pickedNode != null && pickedPosition != null ) {
						// Snap editing: the click point is stored in the node's local coordinates,
						// and the node becomes both snap source and target so it takes part in
						// later drags.
						if ( snapAreaEdited ) {
							Vector3 localPosition = pickedPosition.Transformed(
								pickedNode.WorldTransform.InverseMatrix );
							pickedNode.SnapPoints.Add( localPosition );
							pickedNode.SnapSource = true;
							pickedNode.SnapTarget = true;
							invokeSnapPointAddedFunc( pickedNode, localPosition );
							scene.UpdateSnapPoints();
						} else if ( measurePicking ) {
							Vector3 localPosition = pickedPosition.Transformed(
								pickedNode.WorldTransform.InverseMatrix );
							// The first click fixes point 1 and moves to state 1; the second fixes
							// point 2 and raises MeasurementAdded with local positions.
							if ( pickState == 0 ) {
								pickState++;
								pickMeasure.Node1 = pickedNode;
								pickMeasure.Position1.CopyValuesFrom( localPosition );
							} else {
								pickMeasure.Node2 = pickedNode;
								pickMeasure.Position2.CopyValuesFrom( localPosition );
								invokeMeasurementAddedFunc( pickMeasure.Node1,
									pickMeasure.Position1, pickMeasure.Node2,
									pickMeasure.Position2 );
								// The new measurement takes the finished one's second node and
								// point as its first, so picking stays in state 1; e.g. clicks A,
								// B, C give measurements A-B and B-C.
								if ( measurePickingChain ) {
									// Next measurement starts where this one ended
									Measurement3D next = scene.NewMeasure();
									next.Factor = measurementFactor;
									next.Label = measurementLabel;
									next.Node1 = pickMeasure.Node2;
									next.Position1.CopyValuesFrom( pickMeasure.Position2 );
									pickMeasure.Selected = false;
									pickMeasure = next;
									pickState = 1;
									next.Selected = true;
								} else {
									pickMeasure.Selected = false;
									pickMeasure = null;
									pickState = 0;
									measurePicking = false;
								}
							}
						}
					}
				}
				// A drag that moved an object ends here whether or not a click was reported;
				// ObjectEndMove tells whether the last step was snapped, then the snap state and
				// ghost are reset.
				if ( movingNode != null ) {
					invokeObjectEndMoveFunc( movingNode, movingNode.GetWorldPosition(),
						snapOffset.Length > 0.001 );
					snapSources.Clear();
					snapTargets.Clear();
					snapOffset.SetValues( 0.0, 0.0, 0.0 );
					movingNode.HasGhost = false;
					movingNode = null;
					Redraw();
				}
			} else if ( rightDragging ) {
				rightDragging = false;
				this.Capture = false;
				if ( clickPending && menuEnabled )
					showContextMenu( new Point( e.X, e.Y ) );
				clickPending = false;
			}
		}

		/// <summary>
		/// Returning the item lets the caller set Checked or Enabled in the same statement.
		/// </summary>
		private MenuItem addMenuItem( Menu.MenuItemCollection items,
			string resourceKey, EventHandler handler ) {
			MenuItem item = new MenuItem( ResourceHelper.GetString( resourceKey ),
				handler, Shortcut.None );
			items.Add( item );
			return item;
		}

		/// <summary>
		/// A new menu is built on each opening so checks and enabled states reflect the current
		/// renderer and camera. The submenu handlers switch on MenuItem.Index, so the item order
		/// here must match their case numbers.
		/// </summary>
		private void showContextMenu( Point position ) {
			ContextMenu menu = new ContextMenu();
			addMenuItem( menu.MenuItems, "", OnCmdShowAll ).Enabled = !scene.Empty;
			addMenuItem( menu.MenuItems, "", OnCmdLoadObject );
			addMenuItem( menu.MenuItems, "", OnCmdRaytrace );
			addMenuItem( menu.MenuItems, "", OnCmdSaveImage );
			addMenuItem( menu.MenuItems, "", OnCmdAddSnapPoints ).Checked = snapAreaEdited;
			addMenuItem( menu.MenuItems, "", OnCmdDoMeasure ).Enabled = !scene.Empty;
			addMenuItem( menu.MenuItems, "", OnCmdDoChainMeasure ).Enabled = !scene.Empty;
			if ( mayTransferToBrivelin )
				addMenuItem( menu.MenuItems, "", OnCmdTransferToBrivelin ).Enabled = !scene.Empty;

			// Raytrace antialiasing
			Menu.MenuItemCollection subItems = menu.MenuItems.Add(
				ResourceHelper.GetString( "" ) ).MenuItems;
			// Positions 0 to 3 match the cases in OnCmdRayOptions.
			addMenuItem( subItems, "", OnCmdRayOptions ).Checked = raytraceAAMode == AntialiasMode.None;
			addMenuItem( subItems, "", OnCmdRayOptions ).Checked = raytraceAAMode == AntialiasMode.Light;
			addMenuItem( subItems, "", OnCmdRayOptions ).Checked = raytraceAAMode == AntialiasMode.Middle;
			addMenuItem( subItems, "", OnCmdRayOptions ).Checked = raytraceAAMode == AntialiasMode.Strong;
			menu.MenuItems.Add( "" );

			// Background
			subItems = menu.MenuItems.Add( ResourceHelper.GetString( "" ) ).MenuItems;
			// Positions 0 to 5 match the cases in OnCmdBackMode.
			addMenuItem( subItems, "", OnCmdBackMode ).Checked = renderer.BackgroundMode == BackgroundMode.SingleColor;
			addMenuItem( subItems, "", OnCmdBackMode ).Checked = renderer.BackgroundMode == BackgroundMode.ImageStretch;
			addMenuItem( subItems, "", OnCmdBackMode ).Checked = renderer.BackgroundMode == BackgroundMode.ImageTile;
			addMenuItem( subItems, "", OnCmdBackMode ).Checked = renderer.BackgroundMode == BackgroundMode.ImageCenter;
			addMenuItem( subItems, "", OnCmdBackMode ).Checked = renderer.BackgroundMode == BackgroundMode.ImageEnvMap;
			addMenuItem( subItems, "", OnCmdBackMode ).Checked = renderer.BackgroundMode == BackgroundMode.GradientColors;

			// Display
			subItems = menu.MenuItems.Add( ResourceHelper.GetString( "" ) ).MenuItems;
			// Positions 0 to 4 are the display modes of OnCmdDisplayMode; the item added after
			// them takes position 5, which that handler ignores.
			addMenuItem( subItems, "", OnCmdDisplayMode ).Checked = renderer.DisplayMode == DisplayMode.GouraudTextured;
			addMenuItem( subItems, "", OnCmdDisplayMode ).Checked = renderer.DisplayMode == DisplayMode.Wire;
			addMenuItem( subItems, "", OnCmdDisplayMode ).Checked = renderer.DisplayMode == DisplayMode.HiddenLine;
			addMenuItem( subItems, "", OnCmdDisplayMode ).Checked = renderer.DisplayMode == DisplayMode.Inklined;
			addMenuItem( subItems, "", OnCmdDisplayMode ).Checked = renderer.DisplayMode == DisplayMode.FullFeatured;
			subItems.Add( "" );
			// Position 6, which OnCmdDisplayMode treats as the orthographic toggle.
			addMenuItem( subItems, "", OnCmdDisplayMode ).Checked = camera.Ortho;
			addMenuItem( subItems, "", OnCmdShowSnapPoints ).Checked = renderer.SnapPointsVisible;
			addMenuItem( subItems, "", OnCmdShowVertexNormals ).Checked = renderer.ShowVertexNormals;
			addMenuItem( subItems, "", OnCmdShowFaceNormals ).Checked = renderer.ShowFaceNormals;

			// The menu is shown at the release point in client coordinates.
			menu.Show( this, position );
		}

		/// <summary>
		/// Enter and leave are reported only to the COM sink, with the cursor converted to client
		/// coordinates and the current buttons and modifiers.
		/// </summary>
		private void OnMouseEnterPreview( object sender, EventArgs e ) {
			if ( UIBlocked || !uiEnabled )
				return;
			if ( eventCallback != null ) {
				Point pt = this.PointToClient( Control.MousePosition );
				eventCallback.MouseEnter( this, pt.X, pt.Y,
					getKeyFlags( Control.MouseButtons ) );
			}
		}

		private void OnMouseLeavePreview( object sender, EventArgs e ) {
			if ( UIBlocked || !uiEnabled )
				return;
			if ( eventCallback != null ) {
				Point pt = this.PointToClient( Control.MousePosition );
				eventCallback.MouseLeave( this, pt.X, pt.Y,
					getKeyFlags( Control.MouseButtons ) );
			}
		}

		/// <summary>
		/// Nothing is changed while blocked, disabled or snap editing.
		/// </summary>
		private void OnDragOverPreview( object sender, DragEventArgs e ) {
			if ( UIBlocked || snapAreaEdited || !uiEnabled )
				return;
			// Key state 8: control key
			if ( ( e.KeyState & 8 ) != 0 )
				e.Effect = DragDropEffects.Copy;
			else
				e.Effect = DragDropEffects.Move;
		}

		/// <summary>
		/// Arrow keys are handled here, before the form uses them for focus navigation; each press
		/// turns the camera by 3.75 in Phi or Psi. The key is still passed on to the base class.
		/// </summary>
		protected override bool ProcessDialogKey( Keys keyData ) {
			if ( UIBlocked || !uiEnabled )
				return base.ProcessDialogKey( keyData );
			if ( !viewingLocked ) {
				switch ( keyData ) {
				case Keys.Left:
					camera.SetPhiPsi( camera.Phi - 3.75, camera.Psi );
					Redraw();
					break;
				case Keys.Right:
					camera.SetPhiPsi( camera.Phi + 3.75, camera.Psi );
					Redraw();
					break;
				case Keys.Up:
					camera.SetPhiPsi( camera.Phi, camera.Psi - 3.75 );
					Redraw();
					break;
				case Keys.Down:
					camera.SetPhiPsi( camera.Phi, camera.Psi + 3.75 );
					Redraw();
					break;
				}
			}
			return base.ProcessDialogKey( keyData );
		}

		/// <summary>
		/// Key events are reported to the COM sink before the renderer check.
		/// </summary>
		protected override void OnKeyDown( KeyEventArgs e ) {
			base.OnKeyDown( e );
			if ( UIBlocked || !uiEnabled )
				return;
			if ( eventCallback != null )
				eventCallback.KeyDown( this, e.KeyValue, getKeyFlags( Control.MouseButtons ) );
			if ( renderer == null )
				return;
			// Shift arms panning for the next left drag.
			if ( e.KeyCode == Keys.ShiftKey )
				panKey = true;
		}

		/// <summary>
		/// Keys act on release; Home fits the view, digits switch lights, R raytraces.
		/// </summary>
		protected override void OnKeyUp( KeyEventArgs e ) {
			base.OnKeyUp( e );
			// Escape gets through while blocked because clearing the flag is how a raytrace is
			// stopped: the next progress callback sees blocked false and asks for an abort.
			if ( ( UIBlocked && e.KeyCode != Keys.Escape ) || !uiEnabled )
				return;
			if ( eventCallback != null )
				eventCallback.KeyUp( this, e.KeyValue, getKeyFlags( Control.MouseButtons ) );
			if ( renderer == null )
				return;
			switch ( e.KeyCode ) {
			case Keys.Home:
				renderer.ShowAll( scene, camera );
				Redraw();
				break;
			// Digits 0 to 4 toggle the ambient and the four directional built-in lights; 5 toggles
			// every non-internal light of the loaded objects.
			case Keys.D0:
				ambLight.Enabled = !ambLight.Enabled;
				Redraw();
				break;
			case Keys.D1:
				dirLight1.Enabled = !dirLight1.Enabled;
				Redraw();
				break;
			case Keys.D2:
				dirLight2.Enabled = !dirLight2.Enabled;
				Redraw();
				break;
			case Keys.D3:
				dirLight3.Enabled = !dirLight3.Enabled;
				Redraw();
				break;
			case Keys.D4:
				dirLight4.Enabled = !dirLight4.Enabled;
				Redraw();
				break;
			case Keys.D5:
				for ( int i = 0; i < scene.Lights.Count; i++ ) {
					if ( scene.Lights[i] != null && !scene.Lights[i].IsInternal ) {
						ILightNode light = ( ILightNode )scene.Lights[i];
						light.Enabled = !light.Enabled;
					}
				}
				Redraw();
				break;
			case Keys.ShiftKey:
				panKey = false;
				break;
			// Besides the raytrace, Escape leaves snap editing and cancels measurement picking.
			case Keys.Escape:
				// Also aborts a running raytrace
				blocked = false;
				if ( snapAreaEdited ) {
					snapAreaEdited = false;
					Redraw();
				}
				if ( measurePicking ) {
					CancelPickMeasurement();
					Redraw();
				}
				break;
			// Raytracing from the keyboard skips the UIBlocked check of the menu command, but
			// Raytrace checks it itself.
			case Keys.R:
				Raytrace();
				break;
			}
		}

		protected virtual void OnCmdShowAll( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			if ( renderer == null )
				return;
			renderer.ShowAll( scene, camera );
			Redraw();
		}

		/// <summary>
		/// Loading goes through ObjectURL, which clears the scene before adding the new object.
		/// </summary>
		protected virtual void OnCmdLoadObject( object sender, EventArgs e ) {
			if ( UIBlocked || snapAreaEdited )
				return;
			if ( renderer == null )
				return;
			string fileName = "";
			if ( !BrowseForObject( ref fileName, true ) )
				return;
			ObjectURL = fileName;
		}

		/// <summary>
		/// The clicked item's position in its submenu selects the mode; it is only stored for the
		/// next raytrace.
		/// </summary>
		protected virtual void OnCmdRayOptions( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			switch ( ( ( MenuItem )sender ).Index ) {
			case 0:
				raytraceAAMode = AntialiasMode.None;
				break;
			case 1:
				raytraceAAMode = AntialiasMode.Light;
				break;
			case 2:
				raytraceAAMode = AntialiasMode.Middle;
				break;
			case 3:
				raytraceAAMode = AntialiasMode.Strong;
				break;
			}
		}

		/// <summary>
		/// Starts from the current mode so that position 5 changes nothing.
		/// </summary>
		protected virtual void OnCmdDisplayMode( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			DisplayMode mode = renderer.DisplayMode;
			switch ( ( ( MenuItem )sender ).Index ) {
			case 0:
				mode = DisplayMode.GouraudTextured;
				break;
			case 1:
				mode = DisplayMode.Wire;
				break;
			case 2:
				mode = DisplayMode.HiddenLine;
				break;
			case 3:
				mode = DisplayMode.Inklined;
				break;
			case 4:
				mode = DisplayMode.FullFeatured;
				break;
			// Position 6 toggles the orthographic camera and returns before the display mode is
			// written.
			case 6:
				camera.Ortho = !camera.Ortho;
				Redraw();
				return;
			}
			renderer.DisplayMode = mode;
			Redraw();
		}

		/// <summary>
		/// Returns false when the user cancels the file dialog, leaving the background mode
		/// unchanged; otherwise loads the image with a wait cursor and switches the mode.
		/// </summary>
		private bool loadBackgroundImage( BackgroundMode mode ) {
			string fileName = "";
			if ( !BrowseForTexture( ref fileName, true ) )
				return false;
			Cursor cursor = this.Cursor;
			this.Cursor = Cursors.WaitCursor;
			BackpicURL = fileName;
			renderer.BackgroundMode = mode;
			this.Cursor = cursor;
			return true;
		}

		/// <summary>
		/// Each position selects a background mode; the image modes first ask for an image file,
		/// and a redraw follows even when the user cancels.
		/// </summary>
		protected virtual void OnCmdBackMode( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			switch ( ( ( MenuItem )sender ).Index ) {
			case 0:
				// Setting BackColor also reaches the renderer through OnBackColorChanged.
				colorDialog.Color = this.BackColor;
				if ( colorDialog.ShowDialog() == DialogResult.OK ) {
					this.BackColor = colorDialog.Color;
					renderer.BackgroundMode = BackgroundMode.SingleColor;
				}
				break;
			case 1:
				loadBackgroundImage( BackgroundMode.ImageStretch );
				break;
			case 2:
				loadBackgroundImage( BackgroundMode.ImageTile );
				break;
			case 3:
				loadBackgroundImage( BackgroundMode.ImageCenter );
				break;
			case 4:
				loadBackgroundImage( BackgroundMode.ImageEnvMap );
				break;
			case 5:
				renderer.BackgroundMode = BackgroundMode.GradientColors;
				break;
			}
			Redraw();
		}

		protected virtual void OnCmdRaytrace( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			if ( renderer == null )
				return;
			Raytrace();
		}

		protected virtual void OnCmdSaveImage( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			if ( renderer == null )
				return;
			SaveImage();
		}

		protected virtual void OnCmdShowSnapPoints( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			if ( renderer == null )
				return;
			SnapPointsVisible = !SnapPointsVisible;
		}

		protected virtual void OnCmdShowVertexNormals( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			if ( renderer == null )
				return;
			ShowVertexNormals = !ShowVertexNormals;
		}

		protected virtual void OnCmdShowFaceNormals( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			if ( renderer == null )
				return;
			ShowFaceNormals = !ShowFaceNormals;
		}

		/// <summary>
		/// Refused during measurement picking; turning editing on also makes the snap points
		/// visible.
		/// </summary>
		protected virtual void OnCmdAddSnapPoints( object sender, EventArgs e ) {
			if ( UIBlocked || measurePicking )
				return;
			snapAreaEdited = !snapAreaEdited;
			if ( snapAreaEdited )
				SnapPointsVisible = true;
			else
				Redraw();
		}

		protected virtual void OnCmdDoMeasure( object sender, EventArgs e ) {
			if ( UIBlocked || snapAreaEdited )
				return;
			PickMeasurement( false );
		}

		protected virtual void OnCmdDoChainMeasure( object sender, EventArgs e ) {
			if ( UIBlocked || snapAreaEdited )
				return;
			PickMeasurement( true );
		}

		/// <summary>
		/// Builds size random letters from A to Z and lowercases them on request; used to name
		/// transfer files.
		/// </summary>
		private string RandomString( int size, bool lowerCase ) {
			StringBuilder builder = new StringBuilder();
			Random random = new Random();
			for ( int i = 0; i < size; i++ ) {
				// 26 times a value in [0,1) floored gives 0 to 25, plus 65 gives the codes of A to
				// Z.
				char ch = Convert.ToChar( Convert.ToInt32(
					Math.Floor( 26 * random.NextDouble() + 65 ) ) );
				builder.Append( ch );
			}
			if ( lowerCase )
				return builder.ToString().ToLower();
			return builder.ToString();
		}

		protected virtual void OnCmdTransferToBrivelin( object sender, EventArgs e ) {
			TransferToBrivelin();
		}

		/// <summary>
		/// Ignored while blocked, so a color change during a raytrace does not reach the renderer.
		/// </summary>
		private void OnBackColorChanged( object sender, EventArgs e ) {
			if ( UIBlocked )
				return;
			if ( renderer != null )
				renderer.BackgroundColor = new Color4( this.BackColor );
		}

		// The preview can work without events: It raises events if some
		//  function is specified in the assigned "eventFunc", but it also
		//  sets the event if an "EventCallback" interface is assigned.

		// Events
		private PickedEventFunc objectPickedFunc;
		/// <summary>
		/// The accessors add and remove handlers with a compare-exchange loop: the combined
		/// delegate is stored only if the field still holds the value it was built from, otherwise
		/// the loop retries, so concurrent subscriptions are not lost. Every event below uses the
		/// same pattern.
		/// </summary>
		public event PickedEventFunc ObjectPicked {
			add {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectPickedFunc;
					newValue = (PickedEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectPickedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectPickedFunc;
					newValue = (PickedEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectPickedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}
		/// <summary>
		/// No arguments are built when nobody listens; otherwise the .NET handlers run first and
		/// then the COM sink, both with the same args object, which is told whether a COM sink is
		/// set.
		/// </summary>
		private void invokeObjectPickedFunc( ISceneNode node,
			Vector3 position, bool snapped ) {
			if ( objectPickedFunc == null && eventCallback == null )
				return;
			ObjectPickedEventArgs args = new ObjectPickedEventArgs(
				node, position, snapped, eventCallback != null );
			if ( objectPickedFunc != null )
				objectPickedFunc( this, args );
			if ( eventCallback != null )
				eventCallback.ObjectPicked( this, args );
		}

		private PickedEventFunc objectClickedFunc;
		/// <summary>
		/// Raised on a left release that never moved 3 pixels.
		/// </summary>
		public event PickedEventFunc ObjectClicked {
			add {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectClickedFunc;
					newValue = (PickedEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectClickedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectClickedFunc;
					newValue = (PickedEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectClickedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}
		private void invokeObjectClickedFunc( ISceneNode node,
			Vector3 position, bool snapped ) {
			if ( objectClickedFunc == null && eventCallback == null )
				return;
			ObjectPickedEventArgs args = new ObjectPickedEventArgs(
				node, position, snapped, eventCallback != null );
			if ( objectClickedFunc != null )
				objectClickedFunc( this, args );
			if ( eventCallback != null )
				eventCallback.ObjectClicked( this, args );
		}

		private PickedEventFunc objectMovedFunc;
		/// <summary>
		/// Raised after every drag step with the node's world position and whether it is currently
		/// snapped.
		/// </summary>
		public event PickedEventFunc ObjectMoved {
			add {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectMovedFunc;
					newValue = (PickedEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectMovedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectMovedFunc;
					newValue = (PickedEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectMovedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}
		private void invokeObjectMovedFunc( ISceneNode node,
			Vector3 position, bool snapped ) {
			if ( objectMovedFunc == null && eventCallback == null )
				return;
			ObjectPickedEventArgs args = new ObjectPickedEventArgs(
				node, position, snapped, eventCallback != null );
			if ( objectMovedFunc != null )
				objectMovedFunc( this, args );
			if ( eventCallback != null )
				eventCallback.ObjectMoved( this, args );
		}

		private PickedEventFunc objectBeginMoveFunc;
		/// <summary>
		/// Raised on the first step of a drag, before snap sources and targets are collected, with
		/// snapped false.
		/// </summary>
		public event PickedEventFunc ObjectBeginMove {
			add {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectBeginMoveFunc;
					newValue = (PickedEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectBeginMoveFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectBeginMoveFunc;
					newValue = (PickedEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectBeginMoveFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}
		private void invokeObjectBeginMoveFunc( ISceneNode node,
			Vector3 position, bool snapped ) {
			if ( objectBeginMoveFunc == null && eventCallback == null )
				return;
			ObjectPickedEventArgs args = new ObjectPickedEventArgs(
				node, position, snapped, eventCallback != null );
			if ( objectBeginMoveFunc != null )
				objectBeginMoveFunc( this, args );
			if ( eventCallback != null )
				eventCallback.ObjectBeginMove( this, args );
		}

		private PickedEventFunc objectEndMoveFunc;
		/// <summary>
		/// Raised on left release after a drag, before the snap state is reset.
		/// </summary>
		public event PickedEventFunc ObjectEndMove {
			add {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectEndMoveFunc;
					newValue = (PickedEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectEndMoveFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectEndMoveFunc;
					newValue = (PickedEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectEndMoveFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}
		private void invokeObjectEndMoveFunc( ISceneNode node,
			Vector3 position, bool snapped ) {
			if ( objectEndMoveFunc == null && eventCallback == null )
				return;
			ObjectPickedEventArgs args = new ObjectPickedEventArgs(
				node, position, snapped, eventCallback != null );
			if ( objectEndMoveFunc != null )
				objectEndMoveFunc( this, args );
			if ( eventCallback != null )
				eventCallback.ObjectEndMove( this, args );
		}

		private PickedEventFunc objectAddedFunc;
		/// <summary>
		/// Raised by AddObject with the origin as position.
		/// </summary>
		public event PickedEventFunc ObjectAdded {
			add {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectAddedFunc;
					newValue = (PickedEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectAddedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectAddedFunc;
					newValue = (PickedEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectAddedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}
		private void invokeObjectAddedFunc( ISceneNode node,
			Vector3 position, bool snapped ) {
			if ( objectAddedFunc == null && eventCallback == null )
				return;
			ObjectPickedEventArgs args = new ObjectPickedEventArgs(
				node, position, snapped, eventCallback != null );
			if ( objectAddedFunc != null )
				objectAddedFunc( this, args );
			if ( eventCallback != null )
				eventCallback.ObjectAdded( this, args );
		}

		private PickedEventFunc objectSnappedFunc;
		/// <summary>
		/// Raised after each snap attempt during a drag; the position argument carries the snap
		/// offset, not a world position.
		/// </summary>
		public event PickedEventFunc ObjectSnapped {
			add {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectSnappedFunc;
					newValue = (PickedEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectSnappedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				PickedEventFunc oldValue, newValue;
				do {
					oldValue = objectSnappedFunc;
					newValue = (PickedEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref objectSnappedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}
		private void invokeObjectSnappedFunc( ISceneNode node,
			Vector3 position, bool snapped ) {
			if ( objectSnappedFunc == null && eventCallback == null )
				return;
			ObjectPickedEventArgs args = new ObjectPickedEventArgs(
				node, position, snapped, eventCallback != null );
			if ( objectSnappedFunc != null )
				objectSnappedFunc( this, args );
			if ( eventCallback != null )
				eventCallback.ObjectSnapped( this, args );
		}

		private RaytraceProgressEventFunc raytraceProgressFunc;
		/// <summary>
		/// Handlers may set Abort to stop a raytrace; RaytraceProgressFunc combines their answer
		/// with the blocked flag.
		/// </summary>
		public event RaytraceProgressEventFunc RaytraceProgressAbort {
			add {
				RaytraceProgressEventFunc oldValue, newValue;
				do {
					oldValue = raytraceProgressFunc;
					newValue = (RaytraceProgressEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref raytraceProgressFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				RaytraceProgressEventFunc oldValue, newValue;
				do {
					oldValue = raytraceProgressFunc;
					newValue = (RaytraceProgressEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref raytraceProgressFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}

		private SnapPointAddedEventFunc snapPointAddedFunc;
		/// <summary>
		/// Raised when a snap-editing click adds a point, in the node's local coordinates.
		/// </summary>
		public event SnapPointAddedEventFunc SnapPointAdded {
			add {
				SnapPointAddedEventFunc oldValue, newValue;
				do {
					oldValue = snapPointAddedFunc;
					newValue = (SnapPointAddedEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref snapPointAddedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				SnapPointAddedEventFunc oldValue, newValue;
				do {
					oldValue = snapPointAddedFunc;
					newValue = (SnapPointAddedEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref snapPointAddedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}
		private void invokeSnapPointAddedFunc( ISceneNode node,
			Vector3 position ) {
			if ( snapPointAddedFunc == null && eventCallback == null )
				return;
			SnapPointAddedEventArgs args = new SnapPointAddedEventArgs(
				node, position );
			if ( snapPointAddedFunc != null )
				snapPointAddedFunc( this, args );
			if ( eventCallback != null )
				eventCallback.SnapPointAdded( this, args );
		}

		private MeasurementAddedEventFunc measurementAddedFunc;
		/// <summary>
		/// Raised when the second point of a picked measurement is set; both positions are local to
		/// their nodes.
		/// </summary>
		public event MeasurementAddedEventFunc MeasurementAdded {
			add {
				MeasurementAddedEventFunc oldValue, newValue;
				do {
					oldValue = measurementAddedFunc;
					newValue = (MeasurementAddedEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref measurementAddedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				MeasurementAddedEventFunc oldValue, newValue;
				do {
					oldValue = measurementAddedFunc;
					newValue = (MeasurementAddedEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref measurementAddedFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}
		private void invokeMeasurementAddedFunc( ISceneNode node1,
			Vector3 position1, ISceneNode node2, Vector3 position2 ) {
			if ( measurementAddedFunc == null && eventCallback == null )
				return;
			MeasurementAddedEventArgs args = new MeasurementAddedEventArgs(
				node1, position1, node2, position2 );
			if ( measurementAddedFunc != null )
				measurementAddedFunc( this, args );
			if ( eventCallback != null )
				eventCallback.MeasurementAdded( this, args );
		}

		private PickMeasurementCanceledEventFunc pickMeasurementCanceledFunc;
		/// <summary>
		/// Only the .NET handlers are called for this event, from CancelPickMeasurement, without
		/// arguments beyond the sender.
		/// </summary>
		public event PickMeasurementCanceledEventFunc PickMeasurementCanceled {
			add {
				PickMeasurementCanceledEventFunc oldValue, newValue;
				do {
					oldValue = pickMeasurementCanceledFunc;
					newValue =
						(PickMeasurementCanceledEventFunc)Delegate.Combine(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref pickMeasurementCanceledFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
			remove {
				PickMeasurementCanceledEventFunc oldValue, newValue;
				do {
					oldValue = pickMeasurementCanceledFunc;
					newValue =
						(PickMeasurementCanceledEventFunc)Delegate.Remove(
						(Delegate)oldValue,
						(Delegate)value );
				} while ( Interlocked.CompareExchange(
					ref pickMeasurementCanceledFunc, newValue, oldValue )
					!= (Object)oldValue );
			}
		}

		// Context menu
		private bool menuEnabled = true;
		/// <summary>
		/// Only gates the right-click context menu.
		/// </summary>
		public bool MenuEnabled {
			get {
				return menuEnabled;
			}
			set {
				menuEnabled = value;
			}
		}

		// Background and frame
		private string backpicURL = "";
		/// <summary>
		/// Ignored while blocked; an unchanged value skips the redraw.
		/// </summary>
		public BackgroundMode BackgroundMode {
			get {
				return renderer.BackgroundMode;
			}
			set {
				if ( UIBlocked )
					return;
				if ( value == renderer.BackgroundMode )
					return;
				renderer.BackgroundMode = value;
				Redraw();
			}
		}
		/// <summary>
		/// The URL is stored even when LoadTexture returns null; the renderer's image is replaced
		/// only when a texture was loaded.
		/// </summary>
		public string BackpicURL {
			get {
				return backpicURL;
			}
			set {
				if ( UIBlocked )
					return;
				if ( value == backpicURL )
					return;
				ITexture bpt = SceneManager.LoadTexture( value );
				if ( bpt != null )
					renderer.BackgroundImage = bpt;
				backpicURL = value;
				Redraw();
			}
		}
		/// <summary>
		/// The renderer's color is copied out for comparison and written back in place; an
		/// unchanged value skips the redraw. The control's own BackColor is not touched.
		/// </summary>
		public Color BackgroundColor {
			get {
				Color color;
				renderer.BackgroundColor.CopyValuesTo( out color );
				return color;
			}
			set {
				Color color;
				renderer.BackgroundColor.CopyValuesTo( out color );
				if ( color == value )
					return;
				renderer.BackgroundColor.CopyValuesFrom( value );
				Redraw();
			}
		}
		/// <summary>
		/// The Top, High, Low and Bottom colors follow the same copy, compare and write pattern on
		/// the renderer's matching color fields.
		/// </summary>
		public Color BackgroundTopColor {
			get {
				Color color;
				renderer.TopColor.CopyValuesTo( out color );
				return color;
			}
			set {
				Color color;
				renderer.TopColor.CopyValuesTo( out color );
				if ( color == value )
					return;
				renderer.TopColor.CopyValuesFrom( value );
				Redraw();
			}
		}
		public Color BackgroundHighColor {
			get {
				Color color;
				renderer.HighColor.CopyValuesTo( out color );
				return color;
			}
			set {
				Color color;
				renderer.HighColor.CopyValuesTo( out color );
				if ( color == value )
					return;
				renderer.HighColor.CopyValuesFrom( value );
				Redraw();
			}
		}
		public Color BackgroundLowColor {
			get {
				Color color;
				renderer.LowColor.CopyValuesTo( out color );
				return color;
			}
			set {
				Color color;
				renderer.LowColor.CopyValuesTo( out color );
				if ( color == value )
					return;
				renderer.LowColor.CopyValuesFrom( value );
				Redraw();
			}
		}
		public Color BackgroundBottomColor {
			get {
				Color color;
				renderer.BottomColor.CopyValuesTo( out color );
				return color;
			}
			set {
				Color color;
				renderer.BottomColor.CopyValuesTo( out color );
				if ( color == value )
					return;
				renderer.BottomColor.CopyValuesFrom( value );
				Redraw();
			}
		}

		// The object
		private string objectURL = "";
		/// <summary>
		/// Setting a new URL replaces the scene with that object and fits the view to the result,
		/// even after a failed load.
		/// </summary>
		public string ObjectURL {
			get {
				return objectURL;
			}
			set {
				if ( UIBlocked )
					return;
				if ( value == objectURL )
					return;
				Cursor cursor = this.Cursor;
				this.Cursor = Cursors.WaitCursor;
				// The scene is cleared and the URL emptied before loading, so a failed load leaves
				// an empty scene with an empty URL and setting the same path again retries.
				scene.ClearScene();
				objectURL = "";
				ISceneNode addObject = SceneManager.LoadSceneNode( value );
				if ( addObject == null ) {
					DialogResult result = MessageBox.Show(
						ResourceHelper.GetString("Msg_CannotInitialize3DScene"),
						ResourceHelper.GetString("Msg_Title") );
				} else {
					scene.AddObject( addObject );
					objectURL = value;
				}
				this.Cursor = cursor;
				// The cursor is restored before the view is fitted and redrawn.
				renderer.ShowAll( scene, camera );
				Redraw();
			}
		}
		public DisplayMode DisplayMode {
			get {
				return renderer.DisplayMode;
			}
			set {
				if ( UIBlocked )
					return;
				if ( value == renderer.DisplayMode )
					return;
				renderer.DisplayMode = value;
				Redraw();
			}
		}
		/// <summary>
		/// The getter is the camera-to-target distance. The setter keeps the target and view
		/// direction and moves only the camera.
		/// </summary>
		public double Zoom {
			get {
				Vector3 cameraPos = camera.Position;
				return ( camera.Target - cameraPos ).Length;
			}
			set {
				if ( UIBlocked )
					return;
				double objectRadius = scene.WorldBounds.SphereRadius;
				Vector3 cameraPos = camera.Position;
				Vector3 cameraTarget = camera.Target;
				Vector3 cameraDir = cameraTarget - cameraPos;
				double length = cameraDir.Length;
				// A camera on its target (distance up to 0.001) has no direction, and the value is
				// ignored.
				if ( length > 0.001 ) {
					cameraDir /= length;
					length = value;
					// The distance is clamped to 0.1 to 100 times the scene's bounding-sphere
					// radius; e.g. with radius 2 a value of 0.05 becomes 0.2 and 500 becomes 200.
					if ( length < 0.1 * objectRadius )
						length = 0.1 * objectRadius;
					else if ( length > 100.0 * objectRadius )
						length = 100.0 * objectRadius;
					cameraPos = cameraTarget - cameraDir * length;
					camera.Position = cameraPos;
					Redraw();
				}
			}
		}
		/// <summary>
		/// Ignored while blocked; an unchanged value skips the redraw.
		/// </summary>
		public bool Ortho {
			get {
				return camera.Ortho;
			}
			set {
				if ( UIBlocked )
					return;
				if ( camera.Ortho == value ) return;
				camera.Ortho = value;
				Redraw();
			}
		}

		/// <summary>
		/// Only stores the node for GetObjectInfo; selection highlighting is done by SelectObject.
		/// </summary>
		public ISceneNode CurrentObject {
			get {
				return selectedNode;
			}
			set {
				if ( UIBlocked )
					return;
				selectedNode = value;
			}
		}

		public ISceneGraph Scene { get { return scene; } }
		public ICameraNode Camera { get { return camera; } }

		// The raytrace parameters
		private AntialiasMode raytraceAAMode = AntialiasMode.None;
		/// <summary>
		/// Used by Raytrace and the context menu; SaveImage passes its own mode to
		/// RaytraceToBitmap.
		/// </summary>
		public AntialiasMode RayAntialias {
			get {
				return raytraceAAMode;
			}
			set {
				raytraceAAMode = value;
			}
		}

		// The fixed lights
		public bool InternalLightsOn {
			// True if any of the five built-in lights is on; the setter switches all five
			// together.
			get {
				return dirLight1.Enabled || dirLight2.Enabled || dirLight3.Enabled || dirLight4.Enabled || ambLight.Enabled;
			}
			set {
				dirLight1.Enabled = value;
				dirLight2.Enabled = value;
				dirLight3.Enabled = value;
				dirLight4.Enabled = value;
				ambLight.Enabled = value;
				Redraw();
			}
		}

		// The object's lights
		public bool ObjectsLightsOn {
			// Only non-internal lights are considered; the getter is true if any is on, and with
			// no such lights it is false and the setter only redraws.
			get {
				for ( int i = 0; i < scene.Lights.Count; i++ ) {
					if ( scene.Lights[i] != null ) {
						if ( !scene.Lights[i].IsInternal ) {
							if ( ( ( ILightNode )scene.Lights[i] ).Enabled ) {
								return true;
							}
						}
					}

				}
				return false;
			}
			set {
				for ( int i = 0; i < scene.Lights.Count; i++ ) {
					if ( scene.Lights[i] != null ) {
						if ( !scene.Lights[i].IsInternal ) {
							( ( ILightNode )scene.Lights[i] ).Enabled = value;
						}
					}
				}
				Redraw();
			}
		}

		private bool fixedLinesFlag = false;
		/// <summary>
		/// The local flag mirrors the renderer's value so an unchanged set can return early.
		/// </summary>
		public bool FixedLines {
			get {
				return fixedLinesFlag;
			}
			set {
				if ( fixedLinesFlag == value )
					return;
				fixedLinesFlag = value;
				renderer.FixedLines = value;
				Redraw();
			}
		}
		private Color fixedLineColor = Color.Black;
		/// <summary>
		/// Kept locally for the getter and copied into the renderer's color on change.
		/// </summary>
		public Color FixedLineColor {
			get {
				return fixedLineColor;
			}
			set {
				if ( fixedLineColor == value )
					return;
				fixedLineColor = value;
				renderer.FixedLineColor.CopyValuesFrom( value );
				Redraw();
			}
		}

		/// <summary>
		/// Hiding snap points also ends snap editing, and turning editing on shows them, so the two
		/// stay in step.
		/// </summary>
		public bool SnapPointsVisible {
			get {
				return renderer.SnapPointsVisible;
			}
			set {
				if ( renderer.SnapPointsVisible == value )
					return;
				renderer.SnapPointsVisible = value;
				if ( !value ) {
					snapAreaEdited = false;
				}
				Redraw();
			}
		}
		/// <summary>
		/// Forwarded to the renderer; an unchanged value skips the redraw.
		/// </summary>
		public int SnapPointRadius {
			get {
				return renderer.SnapPointRadius;
			}
			set {
				if ( renderer.SnapPointRadius == value )
					return;
				renderer.SnapPointRadius = value;
				Redraw();
			}
		}
		public Color SnapPointColor {
			get {
				Color color;
				renderer.SnapPointColor.CopyValuesTo( out color );
				return color;
			}
			set {
				Color color;
				renderer.SnapPointColor.CopyValuesTo( out color );
				if ( color == value )
					return;
				renderer.SnapPointColor.CopyValuesFrom( value );
				Redraw();
			}
		}
		public Color SnapPointHighlightColor {
			get {
				Color color;
				renderer.SnapPointHiliteColor.CopyValuesTo( out color );
				return color;
			}
			set {
				Color color;
				renderer.SnapPointHiliteColor.CopyValuesTo( out color );
				if ( color == value )
					return;
				renderer.SnapPointHiliteColor.CopyValuesFrom( value );
				Redraw();
			}
		}
		/// <summary>
		/// Unlike the snap point colors, this setter is ignored while blocked.
		/// </summary>
		public double SnapPointTransparency {
			get {
				return renderer.SnapPointTransparency;
			}
			set {
				if ( UIBlocked )
					return;
				if ( value == renderer.SnapPointTransparency )
					return;
				renderer.SnapPointTransparency = value;
				Redraw();
			}
		}
		/// <summary>
		/// Counts the points of a node and all its descendants depth-first, skipping the snap root;
		/// this order defines the global indices used by the highlight, get, update and delete
		/// calls below.
		/// </summary>
		private int countSnaps( ISceneNode node ) {
			if ( node == null || (object)node == (object)snapRootNode )
				return 0;
			int count = 0;
			if ( node.HasSnapPoints )
				count += node.SnapPoints.Count;
			for ( int i = 0; i < node.ChildCount; i++ )
				count += countSnaps( node.GetChild( i ) );
			return count;
		}
		/// <summary>
		/// Summed over the top-level objects in scene order.
		/// </summary>
		public int SnapPointCount {
			get {
				int count = 0;
				foreach ( ISceneNode node in scene.Objects ) {
					count += countSnaps( node );
				}
				return count;
			}
		}
		/// <summary>
		/// Backs DrawSnapGhost: when true a snapped node is drawn with a ghost at its snap offset.
		/// </summary>
		private bool drawBoundingBox = true;
		public bool DrawSnapGhost {
			get {
				return drawBoundingBox;
			}
			set {
				if ( drawBoundingBox == value )
					return;
				drawBoundingBox = value;
			}
		}
		/// <summary>
		/// Passed to SnapObjects on each drag step; the setter ignores zero and negative values.
		/// </summary>
		private double snapRadius = 0.3; // In terms of object size
		public double SnapRadius {
			get {
				return snapRadius;
			}
			set {
				if ( value <= 0.0 )
					return;
				snapRadius = value;
			}
		}
		/// <summary>
		/// Read on each drag step, so changing it takes effect mid-drag.
		/// </summary>
		private bool snapFlag = true;
		public bool SnapEnabled {
			get {
				return snapFlag;
			}
			set {
				snapFlag = value;
			}
		}

		/// <summary>
		/// In snap-editing mode hover moves the cursor snap point and clicks add snap points; the
		/// setter refuses changes while blocked or during measurement picking.
		/// </summary>
		private bool snapAreaEdited = false;
		public bool SnapEditing {
			get {
				return snapAreaEdited;
			}
			set {
				if ( snapAreaEdited == value )
					return;
				if ( UIBlocked )
					return;
				if ( measurePicking )
					return;
				snapAreaEdited = value;
				if ( snapAreaEdited ) {
					SnapPointsVisible = true;
				} else {
					Redraw();
				}
			}
		}

		// Read-only properties:
		public int MeasurementCount {
			// Includes a measurement still being picked, since PickMeasurement adds it to the
			// scene at once.
			get {
				return scene.Measures.Count;
			}
		}

		/// <summary>
		/// Forwarded to the renderer; an unchanged value skips the redraw.
		/// </summary>
		public bool MeasurementsVisible {
			get {
				return renderer.ShowMeasurements;
			}
			set {
				if ( value == renderer.ShowMeasurements )
					return;
				renderer.ShowMeasurements = value;
				Redraw();
			}
		}

		private double measurementFactor = 1.0;
		/// <summary>
		/// Stored for later measurements and written into every existing one; redraws only if there
		/// are measurements to show.
		/// </summary>
		public double MeasurementFactor {
			get {
				return measurementFactor;
			}
			set {
				measurementFactor = value;
				IMeasurement3DEnumerator enumerator =
					scene.Measures.GetEnumerator();
				try {
					while ( enumerator.MoveNext() )
						enumerator.Current.Factor = value;
				} finally {
					// The enumerator is disposed if it implements IDisposable, as a foreach would
					// do.
					IDisposable disposable = enumerator as IDisposable;
					if ( disposable != null ) disposable.Dispose();
				}

				if ( scene.Measures.Count > 0 )
					Redraw();
			}
		}
		private String measurementLabel = "m";
		/// <summary>
		/// Same as MeasurementFactor but for the label text.
		/// </summary>
		public String MeasurementLabel {
			get {
				return measurementLabel;
			}
			set {
				measurementLabel = value;
				IMeasurement3DEnumerator enumerator =
					scene.Measures.GetEnumerator();
				try {
					while ( enumerator.MoveNext() )
						enumerator.Current.Label = value;
				} finally {
					IDisposable disposable = enumerator as IDisposable;
					if ( disposable != null ) disposable.Dispose();
				}

				if ( scene.Measures.Count > 0 )
					Redraw();
			}
		}

		/// <summary>
		/// Passed to every PickObject call, both hover picking and the public pick methods.
		/// </summary>
		public SnapFlags SnapsOn {
			get {
				return snapsOn;
			}
			set {
				snapsOn = value;
			}
		}

		private SnapFlags snapsOn = SnapFlags.SnapOnAll;

		/// <summary>
		/// Pick tolerance passed to every PickObject call; 7.5 by default.
		/// </summary>
		public double PickRadius {
			get {
				return pickRadius;
			}
			set {
				pickRadius = value;
			}
		}

		private double pickRadius = 7.5;

		/// <summary>
		/// When false, mouse and key handlers return at once and report nothing to the COM sink;
		/// public properties and methods keep working.
		/// </summary>
		public bool UIEnabled {
			get {
				return uiEnabled;
			}
			set {
				uiEnabled = value;
			}
		}

		private bool uiEnabled = true;
		private Vector3 mouseToWorldPos = new Vector3();
		private Point mouseToWorldLastTestedMouse = new Point( -1, -1 );

		/// <summary>
		/// Write access to viewingLocked, which stops orbiting by mouse and arrow keys.
		/// </summary>
		public bool PhiPsiLocked {
			get {
				return viewingLocked;
			}
			set {
				viewingLocked = value;
			}
		}

		/// <summary>
		/// Write-only: the COM client hands in its sink here, and null stops all COM notifications.
		/// </summary>
		public IBrivelinPreviewEvents COMEventCollback {
			set {
				eventCallback = value;
			}
		}

		/// <summary>
		/// Reads and writes the first default path of the CYFILE_CAM registry entry, the one
		/// BrowseForTexture and SaveImage use; when the list is empty the getter returns an empty
		/// string and the setter appends a path.
		/// </summary>
		public string TextureBasePath {
			get {
				if ( IOManager.IORegistry[CyFileType.CYFILE_CAM].DefaultPaths.Count > 0 )
					return IOManager.IORegistry[CyFileType.CYFILE_CAM].DefaultPaths[0].Path;
				return "";
			}
			set {
				if ( IOManager.IORegistry[CyFileType.CYFILE_CAM].DefaultPaths.Count > 0 )
					IOManager.IORegistry[CyFileType.CYFILE_CAM].DefaultPaths[0].Path = value;
				else
					IOManager.IORegistry[CyFileType.CYFILE_CAM].DefaultPaths.Add( new PathListItem( value ) );
			}
		}

		/// <summary>
		/// Same pattern for the object registry entry used by BrowseForObject.
		/// </summary>
		public string ObjectBasePath {
			get {
				if ( IOManager.IORegistry[CyFileType.Object].DefaultPaths.Count > 0 )
					return IOManager.IORegistry[CyFileType.Object].DefaultPaths[0].Path;
				return "";
			}
			set {
				if ( IOManager.IORegistry[CyFileType.Object].DefaultPaths.Count > 0 )
					IOManager.IORegistry[CyFileType.Object].DefaultPaths[0].Path = value;
				else
					IOManager.IORegistry[CyFileType.Object].DefaultPaths.Add( new PathListItem( value ) );
			}
		}

		/// <summary>
		/// Same pattern for the CYFILE_CYRR registry entry.
		/// </summary>
		public string MaterialBasePath {
			get {
				if ( IOManager.IORegistry[CyFileType.CYFILE_CYRR].DefaultPaths.Count > 0 )
					return IOManager.IORegistry[CyFileType.CYFILE_CYRR].DefaultPaths[0].Path;
				return "";
			}
			set {
				if ( IOManager.IORegistry[CyFileType.CYFILE_CYRR].DefaultPaths.Count > 0 )
					IOManager.IORegistry[CyFileType.CYFILE_CYRR].DefaultPaths[0].Path = value;
				else
					IOManager.IORegistry[CyFileType.CYFILE_CYRR].DefaultPaths.Add( new PathListItem( value ) );
			}
		}

		/// <summary>
		/// No change check here, so every set redraws.
		/// </summary>
		public bool ShowFaceNormals {
			get {
				return renderer.ShowFaceNormals;
			}
			set {
				renderer.ShowFaceNormals = value;
				Redraw();
			}
		}

		public bool ShowVertexNormals {
			get {
				return renderer.ShowVertexNormals;
			}
			set {
				renderer.ShowVertexNormals = value;
				Redraw();
			}
		}

		/// <summary>
		/// Only adds the transfer item to the context menu; TransferToBrivelin itself does not read
		/// it.
		/// </summary>
		private bool mayTransferToBrivelin = false;

		public bool AllowBrivelinTransfer {
			get {
				return mayTransferToBrivelin;
			}
			set {
				mayTransferToBrivelin = value;
			}
		}

		/// <summary>
		/// True while a raytrace or offscreen render runs; most handlers, setters and Redraw then
		/// do nothing, and Escape clears it to stop a raytrace.
		/// </summary>
		public bool UIBlocked {
			get {
				return blocked;
			}
		}

		/// <summary>
		/// The dialog filter is composed from the registered texture loaders or writers; fileName
		/// is written only when the user confirms.
		/// </summary>
		public bool BrowseForTexture( ref string fileName, bool forOpen ) {
			if ( UIBlocked )
				return false;
			if ( forOpen ) {
				string filter = IOManager.IORegistry[CyFileType.CYFILE_CAM].Loaders.ComposeOpenFilter();
				openFile.Filter = filter;
				if ( openFile.ShowDialog() != DialogResult.OK )
					return false;
				fileName = openFile.FileName;
			} else {
				string filter = IOManager.IORegistry[CyFileType.CYFILE_CAM].Writers.ComposeSaveFilter( true );
				saveFile.Filter = filter;
				if ( saveFile.ShowDialog() != DialogResult.OK )
					return false;
				fileName = saveFile.FileName;
			}
			return true;
		}

		/// <summary>
		/// Same as BrowseForTexture, with the filter composed from the object loaders or writers.
		/// </summary>
		public bool BrowseForObject( ref string fileName, bool forOpen ) {
			if ( UIBlocked )
				return false;
			if ( forOpen ) {
				string filter = IOManager.IORegistry[CyFileType.Object].Loaders.ComposeOpenFilter();
				openFile.Filter = filter;
				if ( openFile.ShowDialog() != DialogResult.OK )
					return false;
				fileName = openFile.FileName;
			} else {
				string filter = IOManager.IORegistry[CyFileType.Object].Writers.ComposeSaveFilter( true );
				saveFile.Filter = filter;
				if ( saveFile.ShowDialog() != DialogResult.OK )
					return false;
				fileName = saveFile.FileName;
			}
			return true;
		}

		/// <summary>
		/// With pickingCoords and a non-empty scene, returns the picked surface point; otherwise,
		/// or on a miss, returns the point on the cursor ray as far from the ray origin as the
		/// scene's bounding-sphere center.
		/// </summary>
		public Vector3 MouseToWorld( int ptMouseX, int ptMouseY, bool pickingCoords ) {
			if ( pickingCoords )
				if ( !scene.Empty ) {
					ISceneNode topNode = null;
					Vector3 position = new Vector3();
					if ( renderer.PickObject( ptMouseX + 0.5, ptMouseY + 0.5,
						scene, camera, ref topNode, position,
						snapsOn, pickRadius ) )
						return position;
				}
			Ray ray = renderer.GetRay( ptMouseX + 0.5, ptMouseY + 0.5, camera );
			return ray.origin + ray.direction * ray.origin.GetDistanceTo( scene.WorldBounds.SphereCenter );
		}

		/// <summary>
		/// Same, but the given object is left out of the pick.
		/// </summary>
		public Vector3 MouseToWorld( int ptMouseX, int ptMouseY, ISceneNode ignoreObject, bool pickingCoords ) {
			if ( pickingCoords )
				if ( !scene.Empty ) {
					ISceneNode topNode = null;
					Vector3 position = new Vector3();
					if ( renderer.PickObject(
						ptMouseX + 0.5, ptMouseY + 0.5,
						ignoreObject,
						scene, camera,
						ref topNode, position,
						snapsOn, pickRadius ) )
						return position;
				}
			Ray ray = renderer.GetRay( ptMouseX + 0.5, ptMouseY + 0.5, camera );
			return ray.origin + ray.direction * ray.origin.GetDistanceTo( scene.WorldBounds.SphereCenter );
		}
		/// <summary>
		/// Per-axis variants for COM clients that cannot take a Vector3: a repeated query with the
		/// same cursor, ignored node and picking flag reuses the cached point, so X, Y and Z of one
		/// position cost a single pick.
		/// </summary>
		public double MouseToWorld2X( int ptMouseX, int ptMouseY, ISceneNode ignoreObject, bool pickingCoords ) {
			if ( mouseToWorldLastTestedMouse.X != ptMouseX ||
				mouseToWorldLastTestedMouse.Y != ptMouseY ||
				mouseToWorldLastTestedNode != ignoreObject ||
				mouseToWorldLastTestedPicking != pickingCoords ) {
				Vector3 temp = MouseToWorld(
					ptMouseX, ptMouseY, ignoreObject, pickingCoords );
				mouseToWorldPos.x = temp.x;
				mouseToWorldPos.y = temp.y;
				mouseToWorldPos.z = temp.z;
				mouseToWorldLastTestedMouse.X = ptMouseX;
				mouseToWorldLastTestedMouse.Y = ptMouseY;
				mouseToWorldLastTestedNode = ignoreObject;
				mouseToWorldLastTestedPicking = pickingCoords;
			}
			return mouseToWorldPos.x;
		}
		public double MouseToWorld2Y( int ptMouseX, int ptMouseY, ISceneNode ignoreObject, bool pickingCoords ) {
			if ( mouseToWorldLastTestedMouse.X != ptMouseX ||
				mouseToWorldLastTestedMouse.Y != ptMouseY ||
				mouseToWorldLastTestedNode != ignoreObject ||
				mouseToWorldLastTestedPicking != pickingCoords ) {
				Vector3 temp = MouseToWorld(
					ptMouseX, ptMouseY, ignoreObject, pickingCoords );
				mouseToWorldPos.x = temp.x;
				mouseToWorldPos.y = temp.y;
				mouseToWorldPos.z = temp.z;
				mouseToWorldLastTestedMouse.X = ptMouseX;
				mouseToWorldLastTestedMouse.Y = ptMouseY;
				mouseToWorldLastTestedNode = ignoreObject;
				mouseToWorldLastTestedPicking = pickingCoords;
			}
			return mouseToWorldPos.y;
		}
		public double MouseToWorld2Z( int ptMouseX, int ptMouseY, ISceneNode ignoreObject, bool pickingCoords ) {
			if ( mouseToWorldLastTestedMouse.X != ptMouseX ||
				mouseToWorldLastTestedMouse.Y != ptMouseY ||
				mouseToWorldLastTestedNode != ignoreObject ||
				mouseToWorldLastTestedPicking != pickingCoords ) {
				Vector3 temp = MouseToWorld(
					ptMouseX, ptMouseY, ignoreObject, pickingCoords );
				mouseToWorldPos.x = temp.x;
				mouseToWorldPos.y = temp.y;
				mouseToWorldPos.z = temp.z;
				mouseToWorldLastTestedMouse.X = ptMouseX;
				mouseToWorldLastTestedMouse.Y = ptMouseY;
				mouseToWorldLastTestedNode = ignoreObject;
				mouseToWorldLastTestedPicking = pickingCoords;
			}
			return mouseToWorldPos.z;
		}
		/// <summary>
		/// Returns all three axes at once through ref parameters, without using the cache.
		/// </summary>
		public void MouseToWorld2( int ptMouseX, int ptMouseY, ISceneNode ignoreObject, bool pickingCoords, ref double x, ref double y, ref double z ) {
			Vector3 temp = MouseToWorld(
				ptMouseX, ptMouseY, ignoreObject, pickingCoords );
			x = temp.x;
			y = temp.y;
			z = temp.z;
		}

		/// <summary>
		/// The renderer reports the hit sub-node and TopNode is its root; on a miss pos is zero and
		/// both nodes are null.
		/// </summary>
		public bool PickObject( int ptMouseX, int ptMouseY, out Vector3 pos, out ISceneNode TopNode, out ISceneNode SubNode ) {
			pos = new Vector3();
			TopNode = null;
			SubNode = null;
			if ( renderer.PickObject(
				ptMouseX + 0.5, ptMouseY + 0.5,
				scene, camera,
				ref SubNode, pos,
				snapsOn, pickRadius ) ) {
				TopNode = SubNode.Root;
				return true;
			}
			return false;
		}

		/// <summary>
		/// Splits the position into three doubles for COM clients.
		/// </summary>
		public bool PickObject2( int ptMouseX, int ptMouseY, out double x, out double y, out double z, out ISceneNode topNode, out ISceneNode subNode ) {
			Vector3 pos = new Vector3();
			bool ret = PickObject(
				ptMouseX, ptMouseY, out pos, out topNode, out subNode );
			x = pos.x;
			y = pos.y;
			z = pos.z;
			return ret;
		}

		/// <summary>
		/// The scene is handed over by placing a file in the Brivelin imports folder, first under the
		/// per-user and then under the all-users application data. The file path is then sent
		/// through an outbound pipe.
		/// </summary>
		public void TransferToBrivelin() {
			if ( UIBlocked )
				return;
			// Nothing is transferred during snap editing or from an empty scene.
			if ( snapAreaEdited )
				return;
			if ( scene.Empty ) {
				return;
			}
			// If neither folder exists, the user is told and nothing is written or sent.
			string savePath =
				Environment.GetFolderPath(
					Environment.SpecialFolder.LocalApplicationData ) +
				@"\Brivelin\imports\";
			if ( !System.IO.Directory.Exists( savePath ) ) {
				savePath =
					Environment.GetFolderPath(
						Environment.SpecialFolder.CommonApplicationData ) +
					@"\Brivelin\imports\";
				if ( !System.IO.Directory.Exists( savePath ) ) {
					DialogResult result = MessageBox.Show(
						ResourceHelper.GetString("Msg_NoDocDir"),
						ResourceHelper.GetString("Msg_Title") );
					return;
				}
			}
			string orgPath = null;
			string savePathWithFile = null;
			// A loaded object is copied under its own file name with a _TRANSFER_ prefix; a
			// relative URL is resolved against the CYFILE_CAM default paths, and if the file no
			// longer exists the scene is saved under that name instead.
			if ( !String.IsNullOrEmpty( objectURL ) ) {
				string actualPath = objectURL;
				if ( PathListItem.IsRelativePath( objectURL ) )
					actualPath = IOManager.IORegistry[CyFileType.CYFILE_CAM].DefaultPaths.
						GetAbsolutePath( objectURL );
				savePathWithFile = savePath + @"_TRANSFER_" +
					System.IO.Path.GetFileName( actualPath );
				if ( System.IO.File.Exists( actualPath ) )
					orgPath = actualPath;
			} else {
				// Without an object URL a name of _TRANSFER_, 8 random lowercase letters and .cyg
				// is drawn again until no file with that name exists.
				savePathWithFile = savePath + @"_TRANSFER_" +
					RandomString( 8, true ) + ".cyg";
				while ( System.IO.File.Exists( savePathWithFile ) )
					savePathWithFile = savePath + @"_TRANSFER_" +
						RandomString( 8, true ) + ".cyg";
			}
			// The client pipe is opened before any file is written, so when nothing answers on the
			// pipe the user gets a message and no file is left behind.
			ManagedPipe pipe = null;
			try {
				pipe = new ManagedPipe(
					Brivelin.MeltaBex.Structures.Constants.PipeAppName,
					Brivelin.PrilaZo.IO.ManagedPipe.ManagedPipeType.Client,
					Brivelin.PrilaZo.IO.ManagedPipe.BlockingMode.Wait,
					(uint)4 * 1024 );
				pipe.Open();
			} catch {
				if ( pipe != null )
					pipe.Dispose();
				DialogResult result = MessageBox.Show(
					ResourceHelper.GetString("Msg_NoBrivelin"),
					ResourceHelper.GetString("Msg_Title") );
				return;
			}
			// An existing copy target is not overwritten and its path is sent as it is; any
			// failure in saving or sending shows one message, and the pipe is disposed in every
			// case.
			try {
				if ( !String.IsNullOrEmpty( orgPath ) ) {
					if ( !System.IO.File.Exists( savePathWithFile ) )
						System.IO.File.Copy( orgPath, savePathWithFile, false );
				} else {
					bool worked = scene.SaveAsObject( savePathWithFile );
					if ( !worked )
						throw new System.IO.IOException();
				}
				pipe.Send( savePathWithFile );
			} catch {
				DialogResult result = MessageBox.Show(
					ResourceHelper.GetString("Msg_NoSaveFile"),
					ResourceHelper.GetString("Msg_Title") );
				return;
			} finally {
				pipe.Dispose();
			}
		}

		/// <summary>
		/// Same pan as a Shift drag, in pixels; ignored during snap editing or with an empty scene.
		/// </summary>
		public void PanView( int dx, int dy ) {
			if ( UIBlocked )
				return;
			if ( snapAreaEdited )
				return;
			if ( scene.Empty ) return;
			renderer.PanBy( dx, dy, scene, camera );
			Redraw();
		}

		/// <summary>
		/// Both material calls go straight to SceneManager and do not touch this control's scene.
		/// </summary>
		public IMaterial LoadMaterial( string fileName ) {
			return SceneManager.LoadMaterial( fileName );
		}
		public IMaterial FindMaterial( string name ) {
			return SceneManager.FindMaterial( name );
		}

		/// <summary>
		/// Drops the renderer's texture and object caches so the next frame rebuilds them.
		/// </summary>
		public void InvalidateCaches() {
			renderer.InvalidateTextureCache();
			renderer.InvalidateObjectCache();
		}

		public void ShowAll() {
			if ( UIBlocked ) return;
			renderer.ShowAll( scene, camera );
			Redraw();
		}

		/// <summary>
		/// Only invalidates, and the frame is drawn in the next OnPaint; calls made while blocked
		/// are dropped, so the view updates only on a later invalidation.
		/// </summary>
		public void Redraw() {
			if ( UIBlocked )
				return;
			Invalidate();
		}

		/// <summary>
		/// Called by the raytracer during rendering. DoEvents pumps the message loop so Escape is
		/// processed mid-render, while the blocked checks keep the other handlers idle. An abort is
		/// asked for once blocked is cleared or when any handler sets Abort.
		/// </summary>
		private void RaytraceProgressFunc( object sender,
			RenderProgressEventArgs e ) {
			e.Abort = !blocked;
			// The initial Abort is computed before DoEvents, so an Escape handled during that pump
			// takes effect through the second assignment when a handler or sink exists, otherwise
			// at the next callback.
			Application.DoEvents();
			if ( raytraceProgressFunc != null ||
				eventCallback != null ) {
				RaytraceProgressEventArgs args = new RaytraceProgressEventArgs();
				args.Abort = e.Abort;
				args.Progress = e.Progress;
				if ( raytraceProgressFunc != null )
					raytraceProgressFunc( this, args );
				if ( eventCallback != null )
					eventCallback.RaytraceProgressAbort( this, args );
				// E.g. blocked still true and handlers leaving Abort false lets rendering
				// continue; Escape clearing blocked aborts regardless of what the handlers answer.
				e.Abort = args.Abort || !blocked;
			}
		}

		/// <summary>
		/// Renders offscreen with a temporary raytrace renderer of the requested size, using the
		/// interactive renderer's background and the given antialiasing; returns null while another
		/// render is running.
		/// </summary>
		public Bitmap RaytraceToBitmap( int width, int height,
			AntialiasMode AAMode ) {
			if ( UIBlocked )
				return null;
			blocked = true;
			Cursor cursor = this.Cursor;
			this.Cursor = Cursors.WaitCursor;
			// The raytracer is created by factory name for this call only, and the finally block
			// releases it and clears blocked even if Render throws.
			IRendererImage raytracer = ( IRendererImage )SceneManager.CreateRenderer( "RendererRaytrace" );
			raytracer.GotWindow( IntPtr.Zero );
			raytracer.Resize( width, height );
			raytracer.CopyBackgroundSettingsFrom( renderer );
			raytracer.AAMode = AAMode;
			raytracer.ProgressAbort += RaytraceProgressFunc;
			blocked = true;
			Bitmap theOut = null;
			try {
				raytracer.Render( scene, camera );
				theOut = raytracer.Target;
			} finally {
				blocked = false;
				raytracer.LostWindow();
				SceneManager.DisposeRenderer( raytracer );
				this.Cursor = cursor;
			}
			return theOut;
		}
		/// <summary>
		/// Uses the interactive renderer's offscreen path; any exception yields null, which
		/// SaveImage reports to the user.
		/// </summary>
		public Bitmap RenderToBitmap( int width, int height ) {
			if ( UIBlocked )
				return null;
			blocked = true;
			Bitmap theOut = null;
			try {
				blocked = true;
				theOut = renderer.RenderToImage( scene, camera, width, height );
			} catch {
				theOut = null;
			} finally {
				blocked = false;
			}
			return theOut;
		}

		/// <summary>
		/// Asks first for the file name, then for size and mode in SaveImageDialog, preset to the
		/// control size without raytracing. The writer is chosen by the file's extension among the
		/// CYFILE_CAM writers, and every failure ends in the same message box.
		/// </summary>
		public void SaveImage() {
			string filename = null;
			if ( !BrowseForTexture( ref filename, false ) )
				return;
			SaveImageDialog sid = new SaveImageDialog();
			sid.Preview = this;
			sid.Filename = filename;
			sid.Raytrace = false;
			sid.ImageWidth = Width;
			sid.ImageHeight = Height;
			sid.AAMode = AntialiasMode.None;
			if ( sid.ShowDialog() != DialogResult.OK )
				return;
			Bitmap img = null;
			if ( sid.Raytrace )
				img = RaytraceToBitmap( sid.ImageWidth, sid.ImageHeight, sid.AAMode );
			else
				img = RenderToBitmap( sid.ImageWidth, sid.ImageHeight );
			if ( img == null ) {
				MessageBox.Show( ResourceHelper.GetString("Msg_NoSaveImage"),
					ResourceHelper.GetString("Msg_Title") );
				return;
			}
			// The cast yields null when the matching writer is not a texture writer, which is
			// reported like a missing writer.
			ITextureWriter writer =
				IOManager.IORegistry[CyFileType.CYFILE_CAM].FindWriterByExtension( sid.Filename ) as ITextureWriter;
			if ( writer != null ) {
				ITexture texture = null;
				try {
					texture = SceneManager.CreateBaseTexture();
					texture.CreateFromImage( img );
					if ( !writer.Write( texture, sid.Filename ) ) {
						DialogResult result = MessageBox.Show(
							ResourceHelper.GetString("Msg_NoSaveImage"),
							ResourceHelper.GetString("Msg_Title") );
					}
				} catch {
					DialogResult result = MessageBox.Show(
						ResourceHelper.GetString("Msg_NoSaveImage"),
						ResourceHelper.GetString("Msg_Title") );
				} finally {
					SceneManager.DisposeTexture( texture );
				}
			} else {
				MessageBox.Show( ResourceHelper.GetString("Msg_NoSaveImage"),
					ResourceHelper.GetString("Msg_Title") );
			}
			// The bitmap is disposed here after the texture was built from it, on every path that
			// got an image.
			img.Dispose();
		}

		/// <summary>
		/// Raytraces into the control's own window at its current size with the antialiasing chosen
		/// in the menu; OnPaint is suppressed while blocked, and the result stays visible until the
		/// next repaint.
		/// </summary>
		public void Raytrace() {
			if ( UIBlocked )
				return;
			blocked = true;
			Cursor cursor = this.Cursor;
			this.Cursor = Cursors.WaitCursor;
			IRendererImage raytracer = ( IRendererImage )SceneManager.CreateRenderer( "RendererRaytrace" );
			raytracer.GotWindow( this.Handle );
			raytracer.Resize( Width, Height );
			raytracer.CopyBackgroundSettingsFrom( renderer );
			raytracer.AAMode = raytraceAAMode;
			raytracer.ProgressAbort += RaytraceProgressFunc;
			blocked = true;
			try {
				raytracer.Render( scene, camera );
			} finally {
				blocked = false;
				raytracer.LostWindow();
				SceneManager.DisposeRenderer( raytracer );
				this.Cursor = cursor;
			}
		}

		/// <summary>
		/// Turns the view about the camera's up vector by minus angle while the camera stays in
		/// place, so only the target changes; with redraw the scene is rendered at once instead of
		/// through Redraw.
		/// </summary>
		public void RotateViewLeft( double angle, bool redraw ) {
			if ( UIBlocked )
				return;
			Matrix4 m = new Matrix4();
			m.InitAxisRotated( camera.Up, -angle );
			Vector3 tmp = camera.Target - camera.Position;
			tmp.Transform( m );
			camera.Target = camera.Position + tmp;
			if ( redraw ) renderer.Render( scene, camera );
		}
		/// <summary>
		/// Same as RotateViewLeft with the opposite sign.
		/// </summary>
		public void RotateViewRight( double angle, bool redraw ) {
			if ( UIBlocked )
				return;
			Matrix4 m = new Matrix4();
			m.InitAxisRotated( camera.Up, angle );
			Vector3 tmp = camera.Target - camera.Position;
			tmp.Transform( m );
			camera.Target = camera.Position + tmp;
			if ( redraw ) renderer.Render( scene, camera );
		}
		/// <summary>
		/// Tilts the view about the horizontal right axis, the cross product of direction and up
		/// with its z part removed.
		/// </summary>
		public void RotateViewUp( double angle, bool redraw ) {
			if ( UIBlocked )
				return;
			Vector3 axis = camera.Direction.CrossProduct( camera.Up );
			axis.z = 0.0;
			axis.Normalize();
			Matrix4 m = new Matrix4();
			m.InitAxisRotated( axis, angle );
			Vector3 tmp = camera.Target - camera.Position;
			tmp.Transform( m );
			// The step is rejected when the new direction crossed with up points against that
			// axis, i.e. when the direction would pass over the up vector.
			if ( tmp.Normalized().CrossProduct( camera.Up ).
				DotProduct( axis ) < 0.0 )
				return;
			camera.Target = camera.Position + tmp;
			if ( redraw ) renderer.Render( scene, camera );
		}

		/// <summary>
		/// Same as RotateViewUp with the opposite sign and the same rejection test.
		/// </summary>
		public void RotateViewDown( double angle, bool redraw ) {
			if ( UIBlocked )
				return;
			Vector3 axis = camera.Direction.CrossProduct( camera.Up );
			axis.z = 0.0;
			axis.Normalize();
			Matrix4 m = new Matrix4();
			m.InitAxisRotated( axis, -angle );
			Vector3 tmp = camera.Target - camera.Position;
			tmp.Transform( m );
			if ( tmp.Normalized().CrossProduct( camera.Up ).
				DotProduct( axis ) < 0.0 )
				return;
			camera.Target = camera.Position + tmp;
			if ( redraw ) renderer.Render( scene, camera );
		}

		/// <summary>
		/// Moves camera and target together along the horizontal right axis by speed units, so the
		/// view direction is kept.
		/// </summary>
		public void MoveViewLeft( double speed, bool redraw ) {
			if ( UIBlocked )
				return;
			Vector3 right = camera.Direction.CrossProduct( camera.Up );
			right.z = 0.0;
			right.Normalize();
			right = right.Scaled( speed, speed, speed );
			camera.Position = camera.Position - right;
			camera.Target = camera.Target - right;
			if ( redraw ) renderer.Render( scene, camera );
		}
		/// <summary>
		/// Same as MoveViewLeft in the other direction.
		/// </summary>
		public void MoveViewRight( double speed, bool redraw ) {
			if ( UIBlocked )
				return;
			Vector3 right = camera.Direction.CrossProduct( camera.Up );
			right.z = 0.0;
			double len = right.Normalize();
			right = right.Scaled( speed, speed, speed );
			camera.Position = camera.Position + right;
			camera.Target = camera.Target + right;
			if ( redraw ) renderer.Render( scene, camera );
		}
		/// <summary>
		/// Uses only the z component of up, normalized, so the move is straight along world Z by
		/// speed units.
		/// </summary>
		public void MoveViewUp( double speed, bool redraw ) {
			if ( UIBlocked )
				return;
			Vector3 up = new Vector3( camera.Up );
			up.x = up.y = 0.0;
			double len = up.Normalize();
			up = up.Scaled( speed, speed, speed );
			camera.Position = camera.Position + up;
			camera.Target = camera.Target + up;
			if ( redraw ) renderer.Render( scene, camera );
		}
		public void MoveViewDown( double speed, bool redraw ) {
			if ( UIBlocked )
				return;
			Vector3 up = new Vector3( camera.Up );
			up.x = up.y = 0.0;
			up.Normalize();
			up = up.Scaled( speed, speed, speed );
			camera.Position = camera.Position - up;
			camera.Target = camera.Target - up;
			if ( redraw ) renderer.Render( scene, camera );
		}
		/// <summary>
		/// Moves along the view direction flattened onto the XY plane, so looking down does not
		/// change the camera height.
		/// </summary>
		public void MoveViewForward( double speed, bool redraw ) {
			if ( UIBlocked )
				return;
			Vector3 up = new Vector3( camera.Direction );
			up.z = 0.0;
			up.Normalize();
			up = up.Scaled( speed, speed, speed );
			camera.Position = camera.Position + up;
			camera.Target = camera.Target + up;
			if ( redraw ) renderer.Render( scene, camera );
		}
		/// <summary>
		/// Same as MoveViewForward in the other direction.
		/// </summary>
		public void MoveViewBack( double speed, bool redraw ) {
			if ( UIBlocked )
				return;
			Vector3 up = new Vector3( camera.Direction );
			up.z = 0.0;
			double len = up.Normalize();
			up = up.Scaled( speed, speed, speed );
			camera.Position = camera.Position - up;
			camera.Target = camera.Target - up;
			if ( redraw ) renderer.Render( scene, camera );
		}

		/// <summary>
		/// A non-selectable node is replaced by its nearest selectable ancestor; if there is none,
		/// the call does nothing.
		/// </summary>
		public void SelectObject( ISceneNode Node ) {
			bool modified = false;
			ISceneNode node = Node;
			if ( node != null ) {
				if ( !node.Selectable ) {
					for ( ; node != null; node = node.Parent ) {
						if ( node.Selectable ) {
							Node = node;
							break;
						}
					}
				}
			}
			// The node now has to be selectable or null for the selection loop to run.
			if ( Node != null )
				if ( !Node.Selectable )
					return;
			// Exactly the matching top-level object is selected and all others deselected, so null
			// or a node below the top level clears every selection; a redraw happens only if
			// something changed.
			foreach ( ISceneNode temp in scene.Objects ) {
				if ( temp != null ) {
					if ( object.ReferenceEquals( temp, Node ) ) {
						if ( !temp.Selected ) {
							temp.Selected = true;
							modified = true;
						}
					} else {
						if ( temp.Selected ) {
							temp.Selected = false;
							modified = true;
						}
					}
				}
			}
			if ( modified )
				Redraw();
		}

		/// <summary>
		/// Adds to the scene without clearing it or changing ObjectURL; returns null if loading
		/// fails, but redraws either way.
		/// </summary>
		public ISceneNode AddObject( string fileName ) {
			ISceneNode object1 = SceneManager.LoadSceneNode( fileName );
			if ( object1 != null ) {
				scene.AddObject( object1 );
				invokeObjectAddedFunc( object1, new Vector3( 0.0, 0.0, 0.0 ), false );
			}
			Redraw();
			return object1;
		}

		/// <summary>
		/// A null node saves the whole scene as one object file.
		/// </summary>
		public bool SaveObject( ISceneNode node, string fileName ) {
			if ( node == null ) {
				return scene.SaveAsObject( fileName );
			} else {
				return SceneManager.WriteSceneNode( node, fileName );
			}
		}

		/// <summary>
		/// The node is removed and then disposed, so callers must drop their reference to it.
		/// </summary>
		public void DeleteObject( ISceneNode node ) {
			if ( node == null )
				return;
			scene.RemoveObject( node );
			SceneManager.DisposeSceneNode( node );
			Redraw();
		}

		/// <summary>
		/// Returns one field of the first decodable info chunk of CurrentObject by index 0 to 5;
		/// any other index, no current object or no such chunk gives an empty string.
		/// </summary>
		public string GetObjectInfo( int which ) {
			if ( selectedNode == null )
				return "";
			if ( selectedNode.NonVisualChunks == null ||
				selectedNode.NonVisualChunks.Count == 0 )
				return "";
			// Chunks that fail to decode are skipped and the search goes on.
			foreach ( FileChunk temp in selectedNode.NonVisualChunks ) {
				if ( temp.ChunkID == BrivelinChunkIDs.CYG_CHUNK_ID_INFO ) {
					CygFileInfo cfiTemp = CygFile.DecodeInfoChunk( temp );
					if ( cfiTemp != null ) {
						switch ( which ) {
						case 0:
							return cfiTemp.Company;
						case 1:
							return cfiTemp.Product;
						case 2:
							return cfiTemp.ProductLink;
						case 3:
							return cfiTemp.ProductLinkText;
						case 4:
							return cfiTemp.CompanyLink;
						case 5:
							return cfiTemp.CompanyLinkText;
						default:
							return "";
						}
					}
				}
			}
			return "";
		}

		/// <summary>
		/// Also forgets the object URL and current object, and cancels measurement picking, which
		/// raises PickMeasurementCanceled.
		/// </summary>
		public void ClearScene() {
			scene.ClearScene();
			objectURL = "";
			selectedNode = null;
			if ( measurePicking )
				CancelPickMeasurement();
			Redraw();
		}

		/// <summary>
		/// The new node is already in the scene when returned; no redraw is triggered.
		/// </summary>
		public virtual IGeometryNode CreateConstructor() {
			IGeometryNode theOut = SceneManager.CreateGeometryNode();
			if ( theOut != null )
				scene.AddObject( theOut );
			return theOut;
		}

		public virtual IGroupNode CreateGroup() {
			IGroupNode theOut = SceneManager.CreateGroupNode();
			if ( theOut != null )
				scene.AddObject( theOut );
			return theOut;
		}

		public virtual IMaterial CreateMaterial() {
			return SceneManager.CreateBaseMaterial();
		}

		public virtual ITexture LoadTexture( string fileName ) {
			return SceneManager.LoadTexture( fileName );
		}

		/// <summary>
		/// Creates a node from the named factory; a null result is not added, but a redraw happens
		/// either way.
		/// </summary>
		public ISceneNode AddSolid( string factoryName ) {
			ISceneNode theOut = SceneManager.CreateSceneNode( factoryName );
			if ( theOut != null )
				scene.AddObject( theOut );
			Redraw();
			return theOut;
		}

		/// <summary>
		/// Counts points in the same depth-first order as countSnaps until the running count equals
		/// idx, then highlights that point. count is shared across all top-level objects, so the
		/// index is global; e.g. with 2 and 3 points, index 3 is the second point of the second
		/// object.
		/// </summary>
		private bool countSnapsIndexed( ISceneNode node, ref int count,
			int idx ) {
			if ( node == null || (object)node == (object)snapRootNode )
				return false;
			if ( node.HasSnapPoints ) {
				for ( int i = 0; i < node.SnapPoints.Count; i++ ) {
					if ( count == idx ) {
						renderer.HilitedSnapPoint = node.SnapPoints[i];
						return true;
					}
					count++;
				}
			}
			for ( int i = 0; i < node.ChildCount; i++ )
				if ( countSnapsIndexed( node.GetChild( i ), ref count, idx ) )
					return true;
			return false;
		}

		/// <summary>
		/// A negative index removes the highlight and redraws only if one was set; an index past
		/// the last point changes nothing.
		/// </summary>
		public void HighlightSnapPoint( int index ) {
			if ( index < 0 ) {
				Vector3 temp = renderer.HilitedSnapPoint;
				renderer.HilitedSnapPoint = null;
				if ( temp != null )
					Redraw();
			} else {
				int count = 0;
				foreach ( ISceneNode node in scene.Objects ) {
					if ( countSnapsIndexed( node, ref count, index ) ) {
						Redraw();
						return;
					}
				}
			}
		}

		/// <summary>
		/// The same world point is added to every non-internal top-level object, converted into
		/// each object's local coordinates.
		/// </summary>
		public void AddSnapPoint( Vector3 position ) {
			if ( scene.Empty )
				return;
			foreach ( ISceneNode node in scene.Objects ) {
				if ( !node.IsInternal ) {
					node.SnapPoints.Add(
						position.Transformed( node.WorldTransform.InverseMatrix ) );

					scene.UpdateSnapPoints();
				}
			}
			Redraw();
		}

		/// <summary>
		/// Same indexing; copies the stored local point into the caller's vector and converts it to
		/// world space.
		/// </summary>
		private bool getSnapsIndexed( ISceneNode node, ref int count,
			int idx, Vector3 position ) {
			if ( node == null || (object)node == (object)snapRootNode )
				return false;
			if ( node.HasSnapPoints ) {
				for ( int i = 0; i < node.SnapPoints.Count; i++ ) {
					if ( count == idx ) {
						position.CopyValuesFrom( node.SnapPoints[i] );
						position.Transform( node.WorldTransform.Matrix );
						return true;
					}
					count++;
				}
			}
			for ( int i = 0; i < node.ChildCount; i++ )
				if ( getSnapsIndexed( node.GetChild( i ), ref count, idx, position ) )
					return true;
			return false;
		}
		/// <summary>
		/// position is left untouched when the index is out of range.
		/// </summary>
		public void GetSnapPoint( int index, Vector3 position ) {
			int count = 0;
			foreach ( ISceneNode node in scene.Objects ) {
				if ( getSnapsIndexed( node, ref count, index, position ) )
					return;
			}
		}
		/// <summary>
		/// Same indexing; stores the given world position back in the node's local coordinates.
		/// </summary>
		private bool updateSnapsIndexed( ISceneNode node, ref int count,
			int idx, Vector3 position ) {
			if ( node == null || (object)node == (object)snapRootNode )
				return false;
			if ( node.HasSnapPoints ) {
				for ( int i = 0; i < node.SnapPoints.Count; i++ ) {
					if ( count == idx ) {
						node.SnapPoints[i].CopyValuesFrom( position );
						node.SnapPoints[i].Transform(
							node.WorldTransform.InverseMatrix );
						return true;
					}
					count++;
				}
			}
			for ( int i = 0; i < node.ChildCount; i++ )
				if ( updateSnapsIndexed( node.GetChild( i ), ref count, idx, position ) )
					return true;
			return false;
		}
		/// <summary>
		/// Redraws only when the index was found.
		/// </summary>
		public void UpdateSnapPoint( int index, Vector3 newPosition ) {
			int count = 0;
			foreach ( ISceneNode node in scene.Objects ) {
				if ( updateSnapsIndexed( node, ref count, index, newPosition ) ) {
					Redraw();
					return;
				}
			}
		}
		/// <summary>
		/// Same indexing; removing a point shifts every later global index down by one.
		/// </summary>
		private bool deleteSnapsIndexed( ISceneNode node, ref int count,
			int idx ) {
			if ( node == null || (object)node == (object)snapRootNode )
				return false;
			if ( node.HasSnapPoints ) {
				for ( int i = 0; i < node.SnapPoints.Count; i++ ) {
					if ( count == idx ) {
						node.SnapPoints.RemoveAt( i );
						return true;
					}
					count++;
				}
			}
			for ( int i = 0; i < node.ChildCount; i++ )
				if ( deleteSnapsIndexed( node.GetChild( i ), ref count, idx ) )
					return true;
			return false;
		}
		/// <summary>
		/// Snap data is rebuilt only when a point was actually removed.
		/// </summary>
		public void DeleteSnapPoint( int index ) {
			int count = 0;
			foreach ( ISceneNode node in scene.Objects ) {
				if ( deleteSnapsIndexed( node, ref count, index ) ) {
					scene.UpdateSnapPoints();
					Redraw();
					return;
				}
			}
		}
		/// <summary>
		/// Clears the points of the node and every descendant, skipping the snap root.
		/// </summary>
		private void deleteAllSnaps( ISceneNode node ) {
			if ( node == null || (object)node == (object)snapRootNode )
				return;
			if ( node.HasSnapPoints )
				node.SnapPoints.Clear();
			for ( int i = 0; i < node.ChildCount; i++ )
				deleteAllSnaps( node.GetChild( i ) );
		}
		/// <summary>
		/// Clears all top-level objects and their children, then rebuilds the snap data once.
		/// </summary>
		public void DeleteAllSnapPoints() {
			foreach ( ISceneNode node in scene.Objects ) {
				deleteAllSnaps( node );
			}
			scene.UpdateSnapPoints();
			Redraw();
		}

		/// <summary>
		/// Positions are copied into the new measurement and treated as local to their nodes; the
		/// returned value is Count minus one after adding.
		/// </summary>
		public int AddMeasurement( ISceneNode node1, Vector3 position1,
			ISceneNode node2, Vector3 position2 ) {
			Measurement3D obj = scene.NewMeasure();
			obj.Node1 = node1;
			obj.Node2 = node2;
			obj.Position1.CopyValuesFrom( position1 );
			obj.Position2.CopyValuesFrom( position2 );
			return scene.Measures.Count - 1;
		}

		public int AddMeasurement2( ISceneNode node1,
			double x1, double y1, double z1,
			ISceneNode node2,
			double x2, double y2, double z2 ) {
			return AddMeasurement(
				node1, new Vector3( x1, y1, z1 ),
				node2, new Vector3( x2, y2, z2 ) );
		}

		/// <summary>
		/// False for an index out of range or a null position; positions are copied in place.
		/// </summary>
		public bool ModifyMeasurement( int Index, Vector3 Position1, Vector3 Position2 ) {
			if ( Index < 0 || Index >= scene.Measures.Count ||
				Position1 == null || Position2 == null )
				return false;
			Measurement3D obj = scene.Measures[Index];
			obj.Position1.CopyValuesFrom( Position1 );
			obj.Position2.CopyValuesFrom( Position2 );
			Redraw();
			return true;
		}

		/// <summary>
		/// Later measurements move down one index after removal.
		/// </summary>
		public bool RemoveMeasurement( int Index ) {
			if ( Index < 0 || Index >= scene.Measures.Count )
				return false;
			scene.RemoveMeasure( Index );
			Redraw();
			return true;
		}

		/// <summary>
		/// Fills the caller's vectors with the stored local points and returns the world-space
		/// distance; -1 signals a bad index or a null vector.
		/// </summary>
		public double GetMeasurement( int Index, ref ISceneNode Node1, Vector3 Position1,
			ref ISceneNode Node2, Vector3 Position2 ) {
			if ( Index < 0 || Index >= scene.Measures.Count ||
				Position1 == null || Position2 == null )
				return -1.0;
			Measurement3D obj = scene.Measures[Index];
			Position1.CopyValuesFrom( obj.Position1 );
			Position2.CopyValuesFrom( obj.Position2 );
			Node1 = obj.Node1;
			Node2 = obj.Node2;
			// Each point is transformed by its node's world matrix; e.g. local (0,0,0) on a node
			// at world (1,0,0) and local (0,0,0) on a node at (4,4,0) give 5.
			return obj.Position1.Transformed( obj.Node1.WorldTransform.Matrix ).
				GetDistanceTo( obj.Position2.
				Transformed( obj.Node2.WorldTransform.Matrix ) );
		}

		/// <summary>
		/// Splits both positions into doubles for COM clients; on a bad index they come back as
		/// zeros with -1 returned.
		/// </summary>
		public double GetMeasurement2( int index, ref ISceneNode node1,
			ref double position1X, ref double position1Y, ref double position1Z,
			ref ISceneNode node2,
			ref double position2X, ref double position2Y, ref double position2Z ) {
			Vector3 p1 = new Vector3();
			Vector3 p2 = new Vector3();
			double mRet = GetMeasurement(
				index, ref node1, p1, ref node2, p2 );
			position1X = p1.x;
			position1Y = p1.y;
			position1Z = p1.z;
			position2X = p2.x;
			position2Y = p2.y;
			position2Z = p2.z;
			return mRet;
		}

		/// <summary>
		/// The per-field getters return null or 0.0 for an index out of range; positions are local
		/// to their node.
		/// </summary>
		public ISceneNode GetMeasurementNode1( int index ) {
			if ( index < 0 || index >= scene.Measures.Count )
				return null;
			return scene.Measures[index].Node1;
		}

		public double GetMeasurementPos1X( int index ) {
			if ( index < 0 || index >= scene.Measures.Count )
				return 0.0;
			return scene.Measures[index].Position1.x;
		}

		public double GetMeasurementPos1Y( int index ) {
			if ( index < 0 || index >= scene.Measures.Count )
				return 0.0;
			return scene.Measures[index].Position1.y;
		}

		public double GetMeasurementPos1Z( int index ) {
			if ( index < 0 || index >= scene.Measures.Count )
				return 0.0;
			return scene.Measures[index].Position1.z;
		}

		public ISceneNode GetMeasurementNode2( int index ) {
			if ( index < 0 || index >= scene.Measures.Count )
				return null;
			return scene.Measures[index].Node2;
		}

		public double GetMeasurementPos2X( int index ) {
			if ( index < 0 || index >= scene.Measures.Count )
				return 0.0;
			return scene.Measures[index].Position2.x;
		}

		public double GetMeasurementPos2Y( int index ) {
			if ( index < 0 || index >= scene.Measures.Count )
				return 0.0;
			return scene.Measures[index].Position2.y;
		}

		public double GetMeasurementPos2Z( int index ) {
			if ( index < 0 || index >= scene.Measures.Count )
				return 0.0;
			return scene.Measures[index].Position2.z;
		}

		/// <summary>
		/// Same world-space distance as GetMeasurement, but 0.0 on a bad index.
		/// </summary>
		public double GetMeasurementLength( int index ) {
			if ( index < 0 || index >= scene.Measures.Count )
				return 0.0;
			Measurement3D mMeasure = scene.Measures[index];
			return mMeasure.Position1.Transformed( mMeasure.Node1.WorldTransform.Matrix )
				.GetDistanceTo( mMeasure.Position2.Transformed( mMeasure.Node2.WorldTransform.Matrix ) );
		}

		/// <summary>
		/// Removing from the end keeps the remaining indices valid while deleting.
		/// </summary>
		public void ClearAllMeasurements() {
			for ( int i = scene.Measures.Count - 1; i >= 0; i-- )
				scene.RemoveMeasure( i );
			Redraw();
		}

		/// <summary>
		/// The new measurement is added to the scene and selected at once, so it is drawn while its
		/// ends follow the cursor; a call while picking is already active is ignored.
		/// </summary>
		public void PickMeasurement( bool chainMeasure ) {
			if ( measurePicking )
				return;
			measurePicking = true;
			measurePickingChain = chainMeasure;
			pickState = 0;
			pickMeasure = scene.NewMeasure();
			pickMeasure.Factor = measurementFactor;
			pickMeasure.Label = measurementLabel;
			pickMeasure.Selected = true;
		}

		/// <summary>
		/// Removes the measurement being picked from the scene and notifies only the .NET handlers.
		/// </summary>
		public void CancelPickMeasurement() {
			if ( !measurePicking )
				return;
			measurePicking = false;
			scene.RemoveMeasure( scene.Measures.IndexOf( pickMeasure ) );
			pickMeasure = null;
			if ( pickMeasurementCanceledFunc != null )
				pickMeasurementCanceledFunc( this );
			Redraw();
		}

		/// <summary>
		/// Selects only the measurement at Index and deselects the rest; a negative index deselects
		/// all and still returns true.
		/// </summary>
		public bool HighlightMeasurement( int Index ) {
			if ( Index >= scene.Measures.Count )
				return false;
			int count = 0;
			foreach ( Measurement3D measure in scene.Measures )
				measure.Selected = ( Index == count++ );
			Redraw();
			return true;
		}

		/// <summary>
		/// Changes one measurement's selection without touching the others.
		/// </summary>
		public bool HighlightMeasurements( int Index, bool selected ) {
			if ( Index < 0 || Index >= scene.Measures.Count )
				return false;
			scene.Measures[Index].Selected = selected;
			Redraw();
			return true;
		}
	}
}
