/*
 * Hosts a 2D document view inside a WinForms user control so shapes can be shown, zoomed, panned
 * and captured as images. OnLoad runs Init, which builds a hidden TempView form, a Document, a
 * ViewMan2D, a foil and a ViewMap2D and wires them together; until then most public methods do
 * nothing because their null checks fail. Shapes arrive through Insert, which puts them into the
 * document, or through the Add overloads, which give them to the view manager and gather loose V2D
 * objects into one shared render symbol. Painting and resizing always reach the view map, and
 * mouse and timer events do so when UserInteraction was true at EndInit. DisableUpdate and
 * EnableUpdate bracket batches of Add calls so repainting and render-symbol reinsertion happen
 * once.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Views;

namespace Brivelin.CyCore.V2D
{
	/// <summary>
	/// A control that that allows us to display, zoom and pan a 2D shape.
	/// </summary>
	public class View2DControl : UserControl, ISupportInitialize
	{
		/// <summary>
		/// Reads and writes the view manager's scale; before OnLoad there is no manager, so the
		/// getter reports 50 and the setter drops the value.
		/// </summary>
		[System.ComponentModel.Browsable( true )]
		[DefaultValue( 50.0 )]
		public double ViewManScale 
		{
			get {
				if ( viewManager == null ) {
					return 50.0;
				} else {
					return viewManager.Scale;
				}
			}
			set {
				if ( viewManager != null ) {
					viewManager.Scale = value;
				}
			}
		}

		/// <summary>
		/// Only EndInit reads this, so changing it after initialization neither adds nor removes
		/// the mouse handlers.
		/// </summary>
		[System.ComponentModel.DefaultValue( false )]
		[System.ComponentModel.Browsable( true )]
		public bool UserInteraction 
		{
			get {
				return userInteractionEnabled;
			}
			set {
				userInteractionEnabled = value;
			}
		}

		/// <summary>
		/// Puts the object into the document itself with InsertExclusively and no undo record. The
		/// call is skipped unless Init succeeded; failures are logged as fatal and swallowed, and
		/// the control repaints unless updates are disabled.
		/// </summary>
		public void Insert( BaseObject baseObject ) 
		{
			if ( baseObject == null ) {
				throw new BaseArgumentNullException( "baseObject" );
			}

			if ( viewDocument != null && activeFoil != null ) {
				try {
					viewDocument.InsertExclusively( baseObject, viewMap, Document.UndoMode.None );
				} catch ( Exception exception ) {
					Logging.Log( this, "Error when inserting an object.", exception, LoggingType.Fatal );
				} finally {
					if ( !disableUpdate ) {
						this.Invalidate();
						this.Update();
					}
				}
			}
		}

		/// <summary>
		/// Empties the foil's objects, the view manager's representation map and the render
		/// symbol's contents, but keeps the symbol, so a later Add appends to it instead of
		/// creating a new one.
		/// </summary>
		public void ClearView() 
		{
			if ( viewManager != null && activeFoil != null ) {
				try {
					activeFoil.BaseObjectList.Clear();
					viewManager.ObjectV2DDictionary.Clear();
					if ( renderSymbol != null ) {
						renderSymbol.V2DObjects.Clear();
					}
				} catch ( Exception exception ) {
					Logging.Log( this, "Error when clearing the view.", exception, LoggingType.Fatal );
				} finally {
					if ( !disableUpdate ) {
						this.Invalidate();
						this.Update();
					}
				}
			}
		}

		public void ZoomAll() 
		{
			if ( viewMap != null ) {
				viewMap.ZoomAll();
			}
		}

		public void Add( BaseObject baseObject, bool autoZoomAll ) 
		{
			if ( baseObject == null ) {
				throw new BaseArgumentNullException( "baseObject" );
			}

			if ( viewManager != null ) {
				try {
					// An object that already has a representation is skipped, zoom included, so a
					// repeated call changes nothing but triggers a repaint.
					if ( !viewManager.ObjectV2DDictionary.ContainsKey( baseObject ) ) {
						viewManager.InsertRepresentation( baseObject );
						if ( autoZoomAll ) {
							viewMap.ZoomAll();
						}
					}
				} catch ( Exception exception ) {
					Logging.Log( this, "Error when adding the view.", exception, LoggingType.Fatal );
				} finally {
					if ( !disableUpdate ) {
						this.Invalidate();
						this.Update();
					}
				}
			}
		}

		/// <summary>
		/// Gathers loose V2D objects into one render symbol. The first call creates the symbol from
		/// the given list and inserts it into the document; later calls append to the existing
		/// symbol and run PromoteOwner on its object list. An empty list returns before any
		/// repaint.
		/// </summary>
		public void Add( V2DObjectCollList v2dObjects, bool autoZoomAll ) 
		{
			if ( v2dObjects == null ) {
				throw new BaseArgumentNullException( "v2dObjects" );
			}
			if ( v2dObjects.Count == 0 ) {
				return;
			}

			if ( viewManager != null ) {
				try {
					V2DObjectCollList	v2dObjectCollList;
					v2dObjectCollList = v2dObjects;

					bool	newlyAdded = false;
					if ( renderSymbol == null ) {
						renderSymbol = new BSymbol( viewDocument, v2dObjectCollList, "Render symbol" );
						viewDocument.InsertExclusively( renderSymbol, viewMap, Document.UndoMode.None );
						newlyAdded = true;
					} else {
						foreach ( V2DObject v2dObject in v2dObjectCollList ) {
							int temp = renderSymbol.V2DObjects.Add( v2dObject );
						}
						renderSymbol.V2DObjects.PromoteOwner( renderSymbol );
					}
					// The old representation is removed so it can be rebuilt with the appended
					// objects; a new symbol has none to remove yet.
					if ( !newlyAdded ) {
						viewManager.RemoveBaseObject( renderSymbol, false );
					}
					// While updates are disabled the symbol stays out of the view manager;
					// EnableUpdate puts it back when it finds it missing.
					if ( !disableUpdate ) {
						viewManager.InsertRepresentation( renderSymbol );
					}
					if ( autoZoomAll ) {
						viewMap.ZoomAll();
					}
				} catch ( Exception exception ) {
					Logging.Log( this, "Error when adding the view.", exception, LoggingType.Fatal );
				} finally {
					if ( !disableUpdate ) {
						this.Invalidate();
						this.Update();
					}
				}
			}
		}

		/// <summary>
		/// Wraps the single object in a one-element list and then follows the same create-or-append
		/// steps as the list overload.
		/// </summary>
		public void Add( V2DObject v2dObject, bool autoZoomAll ) 
		{
			if ( v2dObject == null ) {
				throw new BaseArgumentNullException( "v2dObject" );
			}

			if ( viewManager != null ) {
				try {
					V2DObjectList	v2dObjectList;
					v2dObjectList = new V2DObjectList();
					int tmp = v2dObjectList.Add( v2dObject );

					bool	newlyAdded = false;
					if ( renderSymbol == null ) {
						renderSymbol = new BSymbol( viewDocument, v2dObjectList, "Render symbol" );
						viewDocument.InsertExclusively( renderSymbol, viewMap, Document.UndoMode.None );
						newlyAdded = true;
					} else {
						foreach ( V2DObject v2dObject2 in v2dObjectList ) {
							int temp = renderSymbol.V2DObjects.Add( v2dObject2 );
						}
						renderSymbol.V2DObjects.PromoteOwner( renderSymbol );
					}
					if ( !newlyAdded ) {
						viewManager.RemoveBaseObject( renderSymbol, false );
					}
					if ( !disableUpdate ) {
						viewManager.InsertRepresentation( renderSymbol );
					}
					if ( autoZoomAll ) {
						viewMap.ZoomAll();
					}
				} catch ( Exception exception ) {
					Logging.Log( this, "Error when adding the view.", exception, LoggingType.Fatal );
				} finally {
					if ( !disableUpdate ) {
						this.Invalidate();
						this.Update();
					}
				}
			}
		}

		public void DisableUpdate()
		{
			disableUpdate = true;
		}

		/// <summary>
		/// Returns at once unless DisableUpdate was called, so an unpaired call does not repaint.
		/// After re-enabling it inserts the render symbol's representation if deferred Add calls
		/// left it out, and repaints only when immediateUpdate is true.
		/// </summary>
		public void EnableUpdate(bool immediateUpdate)
		{
			if (!disableUpdate)
				return;

			disableUpdate = false;

			if (viewManager != null)
				if (renderSymbol != null && !viewManager.ObjectV2DDictionary.ContainsKey(renderSymbol))
					viewManager.InsertRepresentation(renderSymbol);

			if (immediateUpdate)
			{
				this.Invalidate();
				this.Update();
			}
		}

		/// <summary>
		/// Renders at the hidden view form's client size onto a white bitmap through the same
		/// OnPaint used for the screen. viewMap must exist, so OnLoad must have run; the caller
		/// owns and disposes the returned image.
		/// </summary>
		public System.Drawing.Image GetImage()
		{
			System.Drawing.Image	image;
			image = new System.Drawing.Bitmap( viewMap.ViewForm.ClientRectangle.Width, viewMap.ViewForm.ClientRectangle.Height );
			using ( System.Drawing.Graphics g = System.Drawing.Graphics.FromImage( image ) ) {
				g.Clear( System.Drawing.Color.White );
				OnPaint( g, viewMap.ViewForm.ClientRectangle );
				g.Flush();
			}
			return image;
		}

		public System.Drawing.Image GetImage( int width, int height )
		{
			// The full-size render is disposed once GetThumbnailImage has produced a separate
			// image of width by height.
			using ( System.Drawing.Image image = GetImage() ) {
				return image.GetThumbnailImage( width, height, new System.Drawing.Image.GetThumbnailImageAbort( AbortFunction ), IntPtr.Zero );
			}
		}

		protected override void OnLoad( EventArgs e )
		{
			// Init runs here rather than in the constructor, so the view objects exist only once
			// the control loads; Loaded is raised afterwards with null event args.
			base.OnLoad (e);

			// Create a view man and view map
			Init();

			if ( Loaded != null ) {
				Loaded( this, null );
			}
		}

		// This event occurs when the control has been fully loaded and created
		public event EventHandler				Loaded;

		/// <summary>
		/// Null before Init, after a failed Init and after Term; OnPaint and Dispose test it to
		/// tell whether setup is in place.
		/// </summary>
		private TempView						viewForm;
		private BFoil							activeFoil;
		private ViewMan2D						viewManager;
		/// <summary>
		/// One symbol collects every V2D object passed to the Add overloads; the first such call
		/// creates it.
		/// </summary>
		private BSymbol							renderSymbol;
		readonly private Brivelin.CyMath.Geo3D.BBox3	initialWorldSize;
		/// <summary>
		/// Set by DisableUpdate; suppresses repaints and render-symbol reinsertion until
		/// EnableUpdate.
		/// </summary>
		private bool							disableUpdate = false;
		private bool							userInteractionEnabled = false;
		/// <summary>
		/// Last mouse position sent to the view map; starts at (-1,-1).
		/// </summary>
		Point point1 = new Point(-1, -1);

		private bool							initialized = false;

		/// <summary>
		/// Created only in EndInit when user interaction is on; TempView hands it to the view map
		/// through FormTimer.
		/// </summary>
		private System.Windows.Forms.Timer		formTimer;

		/// <summary>
		/// Kept so each right click can dispose the previous menu, and Dispose can release the last
		/// one.
		/// </summary>
		private ContextMenu						lastContextMenu;

		protected Document						viewDocument;

		protected ViewMap2D						viewMap;

		private readonly System.ComponentModel.Container components;

		// Constructor
		public View2DControl() : this( new BBox3( new Vector3( -2.0, -2.0, 0.0 ), new Vector3( 2.0, 2.0, 0.0 ) ) )
		{
		}

		/// <summary>
		/// ResizeRedraw repaints the whole control on resize; the world box is stored here and
		/// applied to the view map only in Init.
		/// </summary>
		public View2DControl( BBox3 initialWorldSize ) : base()
		{
			// Initialize the form components
			InitializeComponent();

			// Initialize the view size on resize events            
			ResizeRedraw = true;

			this.initialWorldSize = initialWorldSize;
		}

		// Standard component disposal
		protected override void Dispose( bool disposing ) 
		{
				// Term is called only while viewForm exists because it dereferences it;
				// base.Dispose runs in finally even if cleanup throws.
				try {
				if( disposing ) {
					components?.Dispose();
					formTimer?.Dispose();
					formTimer = null;
					lastContextMenu?.Dispose();
					lastContextMenu = null;
					if (viewForm != null) {
						Term();
					}
					if (viewDocument != null) {
						((IDisposable)viewDocument).Dispose();
						viewDocument = null;
					}
				}
			} finally {
				base.Dispose( disposing );
			}
		}

		#region Component Designer generated code
		
		/// <summary>
		/// Designer support
		/// </summary>
		private void InitializeComponent()
		{
			this.SuspendLayout();
			// 
			// View2DControl
			// 
			this.BackColor = System.Drawing.Color.White;
			this.Name = "FootprintPlane";
			this.Resize += new System.EventHandler(this.View2DControl_Resize);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.View2DControl_Paint);
			this.ResumeLayout(false);

		}
		#endregion

		#region ISupportInitialization interface

		public void BeginInit()
		{
			// Nothing to do
			if (initialized)
				return;
		}
		/// <summary>
		/// The initialized flag makes repeated calls return early, so handlers and the timer are
		/// attached at most once.
		/// </summary>
		public void EndInit() 
		{
			// If there is nothing to do, return
			if (initialized)
				return;

			// Subscribe to events
			if (userInteractionEnabled) {
				formTimer = new System.Windows.Forms.Timer();
				formTimer.Tick += new EventHandler( this.OnFormTimer );

				DoubleClick += new EventHandler( this.OnDoubleClick );
				MouseUp += new System.Windows.Forms.MouseEventHandler( this.OnMouseUp );
				MouseMove += new System.Windows.Forms.MouseEventHandler( this.OnMouseMove );
				MouseDown += new System.Windows.Forms.MouseEventHandler( this.OnMouseDown );
			}

			initialized = true;
		}
		#endregion

		#region EventHandlers

		/// <summary>
		/// Keeps the hidden view form the size of the control, since GetImage takes its bitmap size
		/// from it, then zooms to fit.
		/// </summary>
		private void View2DControl_Resize( object sender, EventArgs e )
		{
			if ( viewForm != null ) {
				viewForm.Width = this.ClientRectangle.Width;
				viewForm.Height = this.ClientRectangle.Height;
				if ( viewMap != null ) {
					viewMap.ZoomAll();
				}
			}
		}

		private void View2DControl_Paint( object sender, PaintEventArgs e )
		{
			if ( e == null ) {
				return;
			}

			OnPaint( e.Graphics, e.ClipRectangle );
		}

		private void OnDoubleClick( object sender, EventArgs e ) 
		{
			if (viewMap != null)
				viewMap.OnDoubleClick(sender, e);
		}

		private void OnMouseDown( object sender, System.Windows.Forms.MouseEventArgs e ) 
		{
			if (viewMap != null)
				viewMap.OnMouseDown(sender, e);
		}

		private void OnMouseMove( object sender, System.Windows.Forms.MouseEventArgs e ) 
		{
			// Move events at an unchanged position are dropped before reaching the view map.
			if ( e.Location == point1 ) {
				return;
			}
			point1 = e.Location;

			if (viewMap != null)
				viewMap.OnMouseMove(sender, e);
		}

		private void OnMouseUp( object sender, System.Windows.Forms.MouseEventArgs e ) 
		{
			// A right click builds a fresh menu for the view map to fill and shows it only if
			// items were added; other buttons pass null as the menu.
			if ( e.Button == MouseButtons.Right ) {
				lastContextMenu?.Dispose();
				ContextMenu	contextMenu = new ContextMenu();
				lastContextMenu = contextMenu;

				if (viewMap != null)
					viewMap.OnMouseUp(sender, e, contextMenu);

				if (contextMenu.MenuItems.Count > 0) {
					contextMenu.Show(this, new Point(e.X, e.Y));
				}
			} else {
				if (viewMap != null)
					viewMap.OnMouseUp(sender, e, null);
			}
		}

		private void OnFormTimer( object sender, EventArgs e ) 
		{
			if (viewMap != null)
				viewMap.OnFormTimer(sender, e);
		}
		#endregion

		// Draws the scene in the specified graphics with a padding
		private void OnPaint(Graphics graphics, Rectangle rect) 
		{
			if ( graphics == null ) {
				return;
			}
			// A drawing failure is caught and shown as a red cross; a blue cross means Init never
			// completed.
			if ( viewForm != null && viewMap != null ) {
				try {
					viewMap.DrawAll( graphics, rect );
				} catch {
					graphics.Clear( this.BackColor );
					graphics.DrawLine( System.Drawing.Pens.Red, 0, 0, this.ClientRectangle.Width, this.ClientRectangle.Height );
					graphics.DrawLine( System.Drawing.Pens.Red, 0, this.ClientRectangle.Height, this.ClientRectangle.Width, 0 );
				}
			} else {
				graphics.DrawLine( System.Drawing.Pens.Blue, 0, 0, this.ClientRectangle.Width, this.ClientRectangle.Height );
				graphics.DrawLine( System.Drawing.Pens.Blue, 0, this.ClientRectangle.Height, this.ClientRectangle.Width, 0 );
			}
		}

		/// <summary>
		/// Builds the view objects so each exists before it is passed to a later constructor. If
		/// any step throws, the hidden form is disposed and viewForm nulled, leaving the control
		/// drawing the blue cross; only a failure inside Term is logged.
		/// </summary>
		private void Init() 
		{
			try {
				// create a fake view form
				viewForm = new TempView( this );

				// Create a new document
				viewDocument = new Document( false );

				// Set the document
				viewForm.Document = viewDocument;

				// Create a view manager
				viewManager = new ViewMan2D( viewDocument, null );
 
				// Create the fake footprint plane
				activeFoil = new BView2D( viewForm, viewDocument, "FootprintPlane", new WorkingPlane( "fp" ), View2DProperties.CreateDefaultPropertiesList( "FootprintPlane", viewManager ) );
				
				// Set view attributes
				viewForm.ActiveFoil = activeFoil;

				// Create the viewmap
				viewMap = new ViewMap2D( viewForm, viewManager );
				viewMap.ActiveFoil = activeFoil;
				// The same foil serves as active foil and, through the BView cast, as view foil;
				// the cast yields null for a foil that is not a BView.
				viewMap.ViewFoil = activeFoil as BView;

				// Set the viewmap in the viewport
				viewForm.ViewMap = viewMap;

				// Use our extents
				viewMap.InitViewMap( initialWorldSize.min, initialWorldSize.max );

				// Add the document manager
				viewDocument.AddViewMan( viewManager );
				// Registers the manager and foil with the document so it knows of this view.
				viewDocument.AddFoil( activeFoil, true );

				// Setup the V2D threshold
				viewMap.ZoomThresholdPermissive = true;
      
			} catch {
				if ( viewForm != null ) {
					try {
						try {
							Term();
						} catch ( Exception exception ) {
							Logging.Log( this, "Error when terminating initialization.", exception, LoggingType.Fatal );
						}
					} finally {
						viewForm = null;
					}
				}
			}
		}

		/// <summary>
		/// Callers check viewForm first, since this dereferences it.
		/// </summary>
		private void Term() 
		{
			viewForm.Dispose();
			viewForm = null;
		}

		private static bool AbortFunction() 
		{
			// Abort never happens
			return false;
		}

		// Temporary View class used for initializing view2d control displays
		internal class TempView : Form, IView
		{
			private string						viewName = "FootprintPlane";

			readonly private Guid				viewGuid = System.Guid.NewGuid();
			private readonly Control			vc;
			private Document					document;
			private BFoil						activeFoil;
			private ViewMap2D					viewMap;
			/// <summary>
			/// Copies the host control's location and client size and stays hidden; it exists only
			/// to act as the IView for the document and view map.
			/// </summary>
			public TempView(Control ctrl)
			{
				vc = ctrl;
				this.Location = ctrl.Location;
				ClientSize = ctrl.ClientSize;
				Visible = false;
			}
			public System.Guid ViewGuid 
			{ 
				get {
					return viewGuid;
				}
			}
			public bool IsGraphicView
			{
				get { return true; }
			}
			public Document Document
			{
				get { return this.document; }
				set { this.document = value; }
			}
			public BFoil ActiveFoil
			{
				get { return this.activeFoil; }
				set { this.activeFoil = value; }
			}
			public IViewMap ViewMap
			{
				get { return this.viewMap; }
				// A map that is not a ViewMap2D is stored as null.
				set { this.viewMap = value as ViewMap2D ; }
			}
			public string ViewName
			{
				get { return this.viewName; }
				set { this.viewName = value; }
			}

			public Brivelin.CyGUI.Base.ICyPersistFormProps FormProps
			{
				get { return null; }
			}
			/// <summary>
			/// Lends the view map the control's timer, which is null unless EndInit ran with user
			/// interaction enabled.
			/// </summary>
			public System.Windows.Forms.Timer FormTimer
			{
				get {
					View2DControl	vc = this.vc as View2DControl;
					if ( vc != null ) {
						return vc.formTimer;
					} else {
						return null;
					}
				}
			}
			public Brivelin.CyCore.ViewMapHookDelegate ViewMapHook
			{
				set {}
			}

			public Control Ctrl
			{
				get { return this.vc as Control ; }
			}
		}
	}
}
