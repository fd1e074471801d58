/*
 * Renders 2D shapes to a bitmap without a visible control, using a hidden form, a Document, a
 * ViewMan2D and a ViewMap2D built in the constructor. The Add overloads hand objects to the view
 * manager and merge loose V2D objects into one render symbol created on first use. GetImage paints
 * everything at a fixed 512 by 512 area and then scales to the requested size. Errors in adding or
 * clearing are swallowed without logging, and drawing errors appear as a red cross in the image.
 */
using System;
using System.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Graphics2D;
using Brivelin.CyCore.Views;

namespace Brivelin.CyCore.V2D
{
	/// <summary>
	/// Draws 2D shapes into an image without a visible control.
	/// </summary>
	public class View2DDrawer
	{
		public void Add( BaseObject baseObject, bool autoZoomAll ) 
		{
			if ( baseObject == null ) {
				throw new BaseArgumentNullException( "baseObject" );
			}

			if ( viewManager != null ) {
				try {
					// Objects that already have a representation are skipped, and zooming happens
					// only when something was inserted.
					if ( !viewManager.ObjectV2DDictionary.ContainsKey( baseObject ) ) {
						viewManager.InsertRepresentation( baseObject );
						if ( autoZoomAll ) {
							viewMap.ZoomAll();
						}
					}
				} catch {
				}
			}
		}

		/// <summary>
		/// The first call creates the render symbol from the given list; later calls append the
		/// objects and run PromoteOwner. The symbol is only given to the view manager, not inserted
		/// into the document, and its representation is rebuilt on every call, even for an empty
		/// list.
		/// </summary>
		public void Add( V2DObjectList v2dObjects, bool autoZoomAll ) 
		{
			if ( v2dObjects == null ) {
				throw new BaseArgumentNullException( "v2dObjects" );
			}

			if ( viewManager != null ) {
				try {
					V2DObjectList	v2dObjectList;
					v2dObjectList = v2dObjects;

					bool	newlyAdded = false;
					if ( renderSymbol == null ) {
						renderSymbol = new BSymbol( viewDocument, v2dObjectList, "Render symbol" );
						newlyAdded = true;
					} else {
						foreach ( V2DObject v2dObject in v2dObjectList ) {
							int temp = renderSymbol.V2DObjects.Add( v2dObject );
						}
						renderSymbol.V2DObjects.PromoteOwner( renderSymbol );
					}
					// The stale representation is removed so InsertRepresentation rebuilds it with
					// the appended objects.
					if ( !newlyAdded ) {
						viewManager.RemoveBaseObject( renderSymbol, false );
					}
					viewManager.InsertRepresentation( renderSymbol );
					if ( autoZoomAll ) {
						viewMap.ZoomAll();
					}
				} catch {
				}
			}
		}

		/// <summary>
		/// Wraps the single object in a one-element list and then follows the list overload's
		/// create-or-append steps.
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
					viewManager.InsertRepresentation( renderSymbol );
					if ( autoZoomAll ) {
						viewMap.ZoomAll();
					}
				} catch {
				}
			}
		}

		/// <summary>
		/// Clears representations and the symbol's objects but keeps the symbol, so later Add calls
		/// append to it.
		/// </summary>
		public void ClearView() 
		{
			if ( viewManager != null ) {
				try {
					viewManager.ObjectV2DDictionary.Clear();
					if ( renderSymbol != null ) {
						renderSymbol.V2DObjects.Clear();
					}
				} catch {
				}
			}
		}

		/// <summary>
		/// Always draws at sizeRect and then scales, so width and height only set the output size;
		/// e.g. GetImage(128, 128) draws at 512×512 and returns a 128×128 thumbnail. The
		/// intermediate bitmap is disposed; the caller owns the result.
		/// </summary>
		public System.Drawing.Image GetImage( int width, int height )
		{
			using ( System.Drawing.Image image = new System.Drawing.Bitmap( sizeRect.Width, sizeRect.Height ) ) {
				using ( System.Drawing.Graphics g = System.Drawing.Graphics.FromImage( image ) ) {
					g.Clear( Color.White );
					OnPaint( g );
					g.Flush();
				}
				return image.GetThumbnailImage( width, height, new System.Drawing.Image.GetThumbnailImageAbort( AbortFunction ), IntPtr.Zero );
			}
		}

		private TempView						viewForm;
		private Document						viewDocument;
		private BFoil							activeFoil;
		private ViewMap2D						viewMap;
		private ViewMan2D						viewManager;
		private BSymbol							renderSymbol;

		private Color							backColor = Color.White;
		/// <summary>
		/// Fixed drawing area; also sets the hidden form's client size and the bounds of the
		/// failure cross.
		/// </summary>
		private Rectangle						sizeRect = new Rectangle( 0, 0, 512, 512 );

		// Constructor
		public View2DDrawer() : this( new BBox3( new Vector3( -2.0, -2.0, 0.0 ), new Vector3( 2.0, 2.0, 0.0 ) ) )
		{
		}

		public View2DDrawer( BBox3 initialWorldSize ) : base()
		{
			// Everything is built here, so the drawer can be used right after construction unless
			// Init failed.
			Init( initialWorldSize );
		}

		// Draws the scene in the specified graphics with a padding
		private void OnPaint(Graphics graphics) 
		{
			if ( graphics == null ) {
				return;
			}
			// viewForm is nulled when Init fails, so a non-null form means setup completed;
			// otherwise a blue cross is drawn.
			if ( viewForm != null ) {
				try {
					viewMap.DrawAll( graphics, sizeRect );
				} catch {
					graphics.Clear( backColor );
					graphics.DrawLine( System.Drawing.Pens.Red, 0, 0, sizeRect.Width, sizeRect.Height );
					graphics.DrawLine( System.Drawing.Pens.Red, 0, sizeRect.Height, sizeRect.Width, 0 );
				}
			} else {
				graphics.DrawLine( System.Drawing.Pens.Blue, 0, 0, sizeRect.Width, sizeRect.Height );
				graphics.DrawLine( System.Drawing.Pens.Blue, 0, sizeRect.Height, sizeRect.Width, 0 );
			}
		}

		/// <summary>
		/// The foil gets an empty properties list, and neither the view manager nor the foil is
		/// registered with the document.
		/// </summary>
		private void Init( BBox3 initialWorldSize ) 
		{
			try {
				// create a fake viewport
				viewForm = new TempView( sizeRect );

				// Create a new document
				viewDocument = new Document( false );

				// Set the document
				viewForm.Document = viewDocument;

				// Create the fake footprint plane
				activeFoil = new BView2D( viewForm, viewDocument, "drawerview2d", new WorkingPlane( "fp" ), new BasePropertiesCollList() );
				
				// Set view attributes
				viewForm.ActiveFoil = activeFoil;

				// Create a view manager
				viewManager = new ViewMan2D( viewDocument, null );
 
				// Create the viewmap
				viewMap = new ViewMap2D( viewForm, viewManager );

				// Set the viewmap in the viewport
				viewForm.ViewMap = viewMap;

				// Use our extents
				viewMap.InitViewMap( initialWorldSize.min, initialWorldSize.max );
      
			} catch {
				// On failure the hidden form is disposed and nulled, and errors from that cleanup
				// are ignored.
				if ( viewForm != null ) {
					try {
						try {
							Term();
						} catch {
						}
					} finally {
						viewForm = null;
					}
				}
			}
		}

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

		// Temporary Viewport class used for initializing view2d control displays
		private class TempView : System.Windows.Forms.Form, IView 
		{
			private string				viewName = "drawerview2d";

			readonly private Guid		viewGuid = System.Guid.NewGuid();
			
			private Document			document;
			private BFoil				activeFoil;
			private ViewMap2D			viewMap;
			/// <summary>
			/// Takes its location and client size from the drawing rectangle and stays hidden.
			/// </summary>
			public TempView( System.Drawing.Rectangle frameRect ) 
			{				
				this.Location = frameRect.Location;
				this.ClientSize = new System.Drawing.Size( frameRect.Width, frameRect.Height );
				this.Visible = false;
			}
			public System.Guid ViewGuid 
			{ 
				get{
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
			/// No timer is supplied to the view map.
			/// </summary>
			public System.Windows.Forms.Timer FormTimer
			{
				get { return null; }
			}
			public Brivelin.CyCore.ViewMapHookDelegate ViewMapHook
			{
				set {}
			}
		}
	}
}
