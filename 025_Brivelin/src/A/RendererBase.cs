/*
 * Holds a renderer's viewport size, window handle, background and overlay display settings, and
 * camera-derived view and projection matrices, and builds camera navigation, ray picking and
 * snapping on top of them. prepareMatrices rebuilds f_worldMat, f_projectMat and the six frustum
 * planes from the scene bounds and the camera. Render, PanBy, Pan and ZoomFactor call it, and
 * ZoomRect calls it partway through. WCtoDC, DCtoWC3, CullMe, Pan and the snapping methods read
 * those cached matrices and planes, so their results follow the camera as of the last rebuild.
 * GetRay turns pixel coordinates into rays using the size set by Resize. PickObject and SnapCursor
 * intersect those rays with measurements, 3D lines and faces, and keep the candidate nearest the
 * cursor in pixels.
 */
using System;
using System.Drawing;
using Brivelin.CyMath;
using Brivelin.CyMath.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;

namespace A
{
    /// <summary>
    /// Every public property and method is virtual; the constructor, prepareMatrices and the
    /// finalizer are the only members that are not.
    /// </summary>
    internal class RendererBase : IRenderer
	{
		private string		f_name = "";
		/// <summary>
		/// Set to a fresh Guid by the constructor, but callers may replace it through the GUID
		/// property.
		/// </summary>
		private Guid			f_GUID;
		private IRendererFactory	fp_Factory;
		/// <summary>
		/// Width and height stay zero until Resize sets them, and GetRay, WCtoDC3, DCtoWC3 and the
		/// projection all divide by them.
		/// </summary>
		private int				f_width;
		private int				f_height;
		/// <summary>
		/// IntPtr.Zero whenever no window is attached, both at construction and after LostWindow.
		/// </summary>
		private IntPtr		fi_Window;
		private DisplayMode		f_displayMode;
		private BackgroundMode	f_bkgndMode;
		/// <summary>
		/// Color fields are only ever updated in place by their setters through CopyValuesFrom
		/// followed by Clip, so the instance returned by a getter keeps showing later changes.
		/// </summary>
		private Color4		f_bkgndColor = new Color4();
		/// <summary>
		/// Carries one ReferenceCount on the texture while assigned; the BackgroundImage setter and
		/// the finalizer keep that count balanced.
		/// </summary>
		private ITexture		fp_bkgndTex;
		private int			f_bkgndOffsetX;
		private int			f_bkgndOffsetY;
		private Color4		f_topColor = new Color4( 0.0, 0.0, 0.4, 0.0 );
		private Color4		f_highColor = new Color4( 0.5, 0.5, 1.0, 0.0 );
		private Color4		f_lowColor = new Color4( 0.0, 0.4, 0.0, 0.0 );
		private Color4		f_bottomColor = new Color4( 0.5, 1.0, 0.5, 0.0 );
		private bool		fb_fixedLines;
		private bool		fb_snapPointsVisible;
		/// <summary>
		/// Stored by reference exactly as given; it starts as null.
		/// </summary>
		private Vector3		f_hilitedSnapPoint;
		private Matrix4		f_worldMat = new Matrix4();
		private Matrix4		f_projectMat = new Matrix4();
		/// <summary>
		/// prepareMatrices overwrites both frustum distances on every successful run, and GetRay's
		/// orthographic branch reads f_frustumFront to size the view plane.
		/// </summary>
		private double		f_frustumFront = 0.1f;
		private double		f_frustumBack = 100.0;
		private Color4		f_fixedLineColor = new Color4( 0.0, 0.0, 0.0, 0.0 );
		private Color4		f_snapPointColor = new Color4( 0.5, 0.0, 0.0 );
		/// <summary>
		/// Kept strictly positive by the SnapPointRadius setter.
		/// </summary>
		private int			f_snapPointRadius = 16;
		/// <summary>
		/// Kept within 0.0 to 1.0 by the SnapPointTransparency setter.
		/// </summary>
		private double		f_snapPointTransparency = 0.25;
		private Color4		f_snapPointHiliteColor = new Color4( 1.0, 1.0, 0.0 );
		/// <summary>
		/// Stays null until prepareMatrices gets past every early return; CullMe and Pan index it
		/// directly, so they need one such run first.
		/// </summary>
		private Plane[]		fp_frustumPlanes;
		private bool		f_showMeasurements = true;
		private SelectionMode	f_selectionMethod = SelectionMode.Material;
		private bool		fb_showFaceNormals;
		private bool		fb_showVertexNormals;

		/// <summary>
		/// A new renderer has no window, a zero size, a new Guid and GouraudTextured display mode.
		/// </summary>
		public RendererBase( IRendererFactory theFactory )
		{
			f_GUID = Guid.NewGuid();
			fp_Factory = theFactory;
			fi_Window = IntPtr.Zero;
			f_displayMode = DisplayMode.GouraudTextured;
		}

		public virtual string Name
		{
			get
			{
				return f_name;
			}
			set
			{
				f_name = value;
			}
		}

		public virtual Guid GUID
		{
			get
			{
				return f_GUID;
			}
			set
			{
				f_GUID = value;
			}
		}

		public virtual IRendererFactory Factory
		{
			get
			{
				return fp_Factory;
			}
		}

		public virtual int Width
		{
			get
			{
				return f_width;
			}
		}

		public virtual int Height
		{
			get
			{
				return f_height;
			}
		}

		public virtual IntPtr Window
		{
			get
			{
				return fi_Window;
			}
		}

		public virtual DisplayMode DisplayMode
		{
			get
			{
				return f_displayMode;
			}
			set
			{
				f_displayMode = value;
			}
		}

		public virtual BackgroundMode BackgroundMode
		{
			get
			{
				return f_bkgndMode;
			}
			set
			{
                f_bkgndMode = value;
			}
		}

		public virtual Color4 BackgroundColor
		{
			get
			{
				return f_bkgndColor;
			}
			set
			{
				// The value is copied into the existing Color4 and then clipped, so the caller's
				// object is never kept or changed.
				f_bkgndColor.CopyValuesFrom( value );
				f_bkgndColor.Clip();
			}
		}

		public virtual ITexture BackgroundImage
		{
			get
			{
				return fp_bkgndTex;
			}
			set
			{
				// Assigning the texture that is already set does nothing, so the count is not
				// raised twice. Otherwise the new texture gains a reference before the old one
				// loses its own. Example: with A set, assigning B raises B's count and lowers A's
				// by one each, and assigning null only lowers B.
				if( fp_bkgndTex != value )
				{
					ITexture texTemp = fp_bkgndTex;
					fp_bkgndTex = value;
					if( fp_bkgndTex != null )
						++fp_bkgndTex.ReferenceCount;
					if( texTemp != null )
						--texTemp.ReferenceCount;
				}
			}
		}

		public virtual int ImageOffsetX
		{
			get
			{
				return f_bkgndOffsetX;
			}
			set
			{				
				f_bkgndOffsetX = value;
			}
		}

		public virtual int ImageOffsetY
		{
			get
			{
				return f_bkgndOffsetY;
			}
			set
			{				
				f_bkgndOffsetY = value;
			}
		}

		public virtual Color4 TopColor
		{
			get
			{
				return f_topColor;
			}
			set
			{
				f_topColor.CopyValuesFrom( value );
				f_topColor.Clip();
			}
		}

		public virtual Color4 HighColor
		{
			get
			{
				return f_highColor;
			}
			set
			{
				f_highColor.CopyValuesFrom( value );
				f_highColor.Clip();
			}
		}

		public virtual Color4 LowColor
		{
			get
			{
				return f_lowColor;
			}
			set
			{
				f_lowColor.CopyValuesFrom( value );
				f_lowColor.Clip();
			}
		}

		public virtual Color4 BottomColor
		{
			get
			{
				return f_bottomColor;
			}
			set
			{
				f_bottomColor.CopyValuesFrom( value );
				f_bottomColor.Clip();
			}
		}

		public virtual bool FixedLines
		{
			get
			{
				return fb_fixedLines;
			}
			set
			{
				fb_fixedLines = value;
			}
		}

		public virtual Color4 FixedLineColor
		{
			get
			{
				return f_fixedLineColor;
			}
			set
			{
				f_fixedLineColor.CopyValuesFrom( value );
				f_fixedLineColor.Clip();
			}
		}

		public virtual bool SnapPointsVisible
		{
			get
			{
				return fb_snapPointsVisible;
			}
			set
			{
				fb_snapPointsVisible = value;
			}
		}

		public virtual int SnapPointRadius
		{
			get
			{
				return f_snapPointRadius;
			}
			set
			{
				// Zero or negative values are ignored and leave the previous radius in place;
				// setting 0 keeps the default 16.
				if( value > 0 )
					f_snapPointRadius = value;
			}
		}

		public virtual Color4 SnapPointColor
		{
			get
			{
				return f_snapPointColor;
			}
			set
			{
				f_snapPointColor.CopyValuesFrom( value );
				f_snapPointColor.Clip();
			}
		}

		public virtual double SnapPointTransparency
		{
			get
			{
				return f_snapPointTransparency;
			}
			set
			{
				// Out-of-range values are clamped rather than rejected: -0.5 is stored as 0.0 and
				// 1.5 as 1.0.
				if( value < 0.0 )
					f_snapPointTransparency = 0.0;
				else if( value > 1.0 )
					f_snapPointTransparency = 1.0;
				else
					f_snapPointTransparency = value;
			}
		}

		public virtual Color4 SnapPointHiliteColor
		{
			get
			{
				return f_snapPointHiliteColor;
			}
			set
			{
				f_snapPointHiliteColor.CopyValuesFrom( value );
				f_snapPointHiliteColor.Clip();
			}
		}

		public virtual Vector3 HilitedSnapPoint
		{
			get
			{
				return f_hilitedSnapPoint;
			}
			set
			{
				f_hilitedSnapPoint = value;
			}
		}

		public virtual bool ShowMeasurements
		{
			get
			{
				return f_showMeasurements;
			}
			set
			{
				f_showMeasurements = value;
			}
		}

		public virtual SelectionMode SelectionMethod
		{
			get
			{
				return f_selectionMethod;
			}
			set
			{
				f_selectionMethod = value;
			}
		}

		public virtual bool ShowFaceNormals
		{
			get
			{
				return fb_showFaceNormals;
			}
			set
			{
				fb_showFaceNormals = value;
			}
		}

		public virtual bool ShowVertexNormals
		{
			get
			{
				return fb_showVertexNormals;
			}
			set
			{
				fb_showVertexNormals = value;
			}
		}

		/// <summary>
		/// Only records the handle; no drawing state is created here.
		/// </summary>
		public virtual void GotWindow( IntPtr hWnd )
		{
			fi_Window = hWnd;
		}

		public virtual void LostWindow()
		{
			fi_Window = IntPtr.Zero;
		}

		/// <summary>
		/// Both sizes are checked before either is stored, so a bad height also leaves the old
		/// width in place.
		/// </summary>
		public virtual void Resize( int width, int height )
		{
			if( width <= 0 )
				throw new BaseArgumentOutOfRangeException( "width (" + width + ")" );

			if( height <= 0 )
				throw new BaseArgumentOutOfRangeException( "height (" + height + ")" );

			f_width = width;
			f_height = height;
		}

		/// <summary>
		/// Resets both matrices to identity first, so any early return leaves identity matrices and
		/// the frustum planes from the previous run (or none). Otherwise it builds a look-at view
		/// matrix, picks near and far distances from the scene's bounding sphere, and builds an
		/// orthographic or perspective projection. It then multiplies view by projection and
		/// extracts six normalized clip planes from the product.
		/// </summary>
		private void prepareMatrices( ISceneGraph theScene, ICameraNode theCamera )
		{
			f_worldMat.InitIdentity();
			f_projectMat.InitIdentity();

			// if either the scene graph is empty or the
			// camera is null, abort
			if( theScene == null || theCamera == null )
				return;

			// build world view matrix
			Vector3 cp = new Vector3( theCamera.Position );
			// Position and target are mapped through the camera's own world transform, so the
			// camera basis is built in world space.
			cp.Transform( theCamera.WorldTransform.Matrix );
			Vector3 l = new Vector3( theCamera.Target );
			l.Transform( theCamera.WorldTransform.Matrix );
			// ld points from the target back toward the camera. If position and target coincide
			// its length is zero and the method stops with identity matrices.
			Vector3 ld = cp - l;
			if( ld.Normalize() < Double.Epsilon )
				return;
			Vector3 u = new Vector3( theCamera.Up );
			if( u.Normalize() < Double.Epsilon )
				return;
			// r = up × back gives the right axis. If Up is parallel to the view line it is zero
			// and the method stops. Recomputing u as back × right makes the three axes mutually
			// perpendicular.
			Vector3 r = Vector3.CrossProduct( u, ld );
			if( r.Normalize() < Double.Epsilon )
				return;
			u = Vector3.CrossProduct( ld, r );
			if( u.Normalize() < Double.Epsilon )
				return;
		
			// The basis vectors go into the columns and the translation into row 3, holding
			// dot(axis, -camera). Example: camera at (0,0,5) aimed at the origin with up (0,1,0)
			// gives r=(1,0,0), u=(0,1,0), ld=(0,0,1) and row 3 = (0,0,-5), so the origin lands at
			// view z = -5.
			Vector3 invCP = cp.Inverted();
			f_worldMat[0,0] = r.x; f_worldMat[0,1] = u.x; f_worldMat[0,2] = ld.x; f_worldMat[0,3] = 0.0;
			f_worldMat[1,0] = r.y; f_worldMat[1,1] = u.y; f_worldMat[1,2] = ld.y; f_worldMat[1,3] = 0.0;
			f_worldMat[2,0] = r.z; f_worldMat[2,1] = u.z; f_worldMat[2,2] = ld.z; f_worldMat[2,3] = 0.0;
			f_worldMat[3,0] = Vector3.DotProduct( r, invCP ); f_worldMat[3,1] = Vector3.DotProduct( u, invCP ); f_worldMat[3,2] = Vector3.DotProduct( ld, invCP ); f_worldMat[3,3] = 1.0;

			// build projection matrix
			IBounds wb = theScene.WorldBounds;

			// These defaults stand when the scene has no bounds or a non-positive bounding radius.
			f_frustumFront = 0.05;
			f_frustumBack = 100.0;

			if( wb != null )
			{
				// The bounding radius is enlarged by the target's distance from the sphere center.
				// Far becomes camDist + 4·sr and near becomes camDist − sr. A camera inside the
				// enlarged sphere uses sr/50 instead. Example: radius 2 at the origin with the
				// target there: a camera 10 away gives near 8 and far 18, and a camera 1 away
				// gives near 0.04 and far 9.
				double sr = wb.SphereRadius;
				if( sr > 0 )
				{
					Vector3 wbc = wb.SphereCenter;
					Vector3 diff = wbc - cp;
					Vector3 focus = wbc - l;
					double camDist = diff.Length;
					sr += focus.Length;
					f_frustumBack = camDist + sr*4;
					f_frustumFront = camDist - sr;
					if( camDist < sr )
						f_frustumFront = sr/50;
				}
			}

			// The orthographic half-height is 24·near/(2·focus) with focus = 21.6333/tan(fov), so
			// the visible box grows with the near distance. The right extent is scaled by
			// width/height.
			if( theCamera.Ortho )
			{
                double fov = theCamera.FieldOfView;
                double focus = 21.6333/Math.Tan( fov );

                double top = 24.0*f_frustumFront/(2.0*focus);
                double right = top*((double)f_width/(double)f_height);
                
				double left = -right;
				double bottom = -top;
				double zFar = f_frustumBack;
				double zNear = f_frustumFront;

				// left = -right and bottom = -top, so the two row-3 centering terms evaluate to
				// zero and only the depth terms are non-zero.
				f_projectMat[0,0] = 2.0/(right - left);			
				f_projectMat[1,1] = 2.0/(top - bottom);			
				f_projectMat[2,2] = -2.0/(zFar - zNear);		
				f_projectMat[3,0] = -(right + left)/(right-left);	
				f_projectMat[3,1] = -(top + bottom)/(top-bottom);	
				f_projectMat[3,2] = -(zFar + zNear)/(zFar - zNear);
			}
			else
			{
				// FieldOfView is used as a full vertical angle in radians, and its half-angle
				// cotangent sets the scale. Example: fov = π/2 gives cotan 1, so an 800×400
				// viewport (aspect 2) puts 0.5 in [0,0]. The -1 sits in [2,3] rather than [3,2],
				// matching the row-vector layout of the view matrix.
				double fieldOfView = theCamera.FieldOfView;
				double aspectRatio = (double)f_width/(double)f_height;
				double zFar = f_frustumBack;
				double zNear = f_frustumFront;
				double deltaZ = zFar - zNear;
				double sine = Math.Sin( fieldOfView*0.5 );
				double cotan = Math.Cos( fieldOfView*0.5 )/sine;
				f_projectMat[0,0] = cotan/aspectRatio;
				f_projectMat[1,1] = cotan;			
				f_projectMat[2,2] = -(zFar + zNear)/deltaZ;
				f_projectMat[2,3] = -1.0;			
				f_projectMat[3,2] = -2.0*zNear*zFar/deltaZ;
				f_projectMat[3,3] = 0.0;			
			}

			// m[r*4+c] is the sum over k of w[r*4+k]·p[k*4+c], that is, the view matrix times the
			// projection, in the arrays' layout.
			double[] w = f_worldMat.AsArray;
			double[] p = f_projectMat.AsArray;
			double[] m = new double[16];

			m[0] = w[0]*p[0]  + w[1]*p[4]  + w[2]*p[ 8] + w[3]*p[12];
			m[1] = w[0]*p[1]  + w[1]*p[5]  + w[2]*p[ 9] + w[3]*p[13];
			m[2] = w[0]*p[2]  + w[1]*p[6]  + w[2]*p[10] + w[3]*p[14];
			m[3] = w[0]*p[3]  + w[1]*p[7]  + w[2]*p[11] + w[3]*p[15];

			m[4] = w[4]*p[0]  + w[5]*p[4]  + w[6]*p[ 8] + w[7]*p[12];
			m[5] = w[4]*p[1]  + w[5]*p[5]  + w[6]*p[ 9] + w[7]*p[13];
			m[6] = w[4]*p[2]  + w[5]*p[6]  + w[6]*p[10] + w[7]*p[14];
			m[7] = w[4]*p[3]  + w[5]*p[7]  + w[6]*p[11] + w[7]*p[15];

			m[ 8] = w[8]*p[0]  + w[9]*p[4]  + w[10]*p[ 8] + w[11]*p[12];
			m[ 9] = w[8]*p[1]  + w[9]*p[5]  + w[10]*p[ 9] + w[11]*p[13];
			m[10] = w[8]*p[2]  + w[9]*p[6]  + w[10]*p[10] + w[11]*p[14];
			m[11] = w[8]*p[3]  + w[9]*p[7]  + w[10]*p[11] + w[11]*p[15];

			m[12] = w[12]*p[0]  + w[13]*p[4]  + w[14]*p[ 8] + w[15]*p[12];
			m[13] = w[12]*p[1]  + w[13]*p[5]  + w[14]*p[ 9] + w[15]*p[13];
			m[14] = w[12]*p[2]  + w[13]*p[6]  + w[14]*p[10] + w[15]*p[14];
			m[15] = w[12]*p[3]  + w[13]*p[7]  + w[14]*p[11] + w[15]*p[15];

			// compute frustum planes
			if( fp_frustumPlanes == null )
			{
				fp_frustumPlanes = new Plane[6];
				for( int i = 0 ; i < 6 ; ++i )
					fp_frustumPlanes[i] = new Plane();
			}
			// Each plane is column 3 of the combined matrix plus or minus another column. That
			// covers the clip-space conditions −w ≤ x, y, z ≤ w: planes 0 and 1 come from x, 2 and
			// 3 from y, and 4 and 5 from z, with plane 5 (w + z) bounding near depth.
			fp_frustumPlanes[0].A = m[3] - m[0]; fp_frustumPlanes[0].B = m[7] - m[4]; fp_frustumPlanes[0].C = m[11] - m[ 8]; fp_frustumPlanes[0].D = m[15] - m[12];
			// Normalizing makes A·x + B·y + C·z + D a true signed distance, which CullMe compares
			// directly with a bounding radius.
			fp_frustumPlanes[0].Normalize();

			fp_frustumPlanes[1].A = m[3] + m[0]; fp_frustumPlanes[1].B = m[7] + m[4]; fp_frustumPlanes[1].C = m[11] + m[ 8]; fp_frustumPlanes[1].D = m[15] + m[12];
			fp_frustumPlanes[1].Normalize();

			fp_frustumPlanes[2].A = m[3] + m[1]; fp_frustumPlanes[2].B = m[7] + m[5]; fp_frustumPlanes[2].C = m[11] + m[ 9]; fp_frustumPlanes[2].D = m[15] + m[13];
			fp_frustumPlanes[2].Normalize();

			fp_frustumPlanes[3].A = m[3] - m[1]; fp_frustumPlanes[3].B = m[7] - m[5]; fp_frustumPlanes[3].C = m[11] - m[ 9]; fp_frustumPlanes[3].D = m[15] - m[13];
			fp_frustumPlanes[3].Normalize();

			fp_frustumPlanes[4].A = m[3] - m[2]; fp_frustumPlanes[4].B = m[7] - m[6]; fp_frustumPlanes[4].C = m[11] - m[10]; fp_frustumPlanes[4].D = m[15] - m[14];
			fp_frustumPlanes[4].Normalize();

			fp_frustumPlanes[5].A = m[3] + m[2]; fp_frustumPlanes[5].B = m[7] + m[6]; fp_frustumPlanes[5].C = m[11] + m[10]; fp_frustumPlanes[5].D = m[15] + m[14];
			fp_frustumPlanes[5].Normalize();
		}
		
		/// <summary>
		/// In this class rendering only refreshes the matrices and frustum planes.
		/// </summary>
		public virtual void Render( ISceneGraph theScene, ICameraNode theCamera )
		{
			prepareMatrices( theScene, theCamera );
		}

		public virtual Bitmap RenderToImage( ISceneGraph theScene, ICameraNode theCamera, int imageWidth, int imageHeight )
		{
			return null;
		}

		public virtual void PushTransform()
		{
		}

		public virtual void SetTransform( Transform3D trans )
		{
		}

		public virtual void PopTransform()
		{
		}

		public virtual void RenderMe( ISceneNode node )
		{
		}

		/// <summary>
		/// Returns true, meaning skip the node, only when its bounding sphere lies wholly on the
		/// negative side of at least one frustum plane. Example: a center at signed distance -3
		/// with radius 2 is culled, but at -1 it is kept because the sphere still crosses the
		/// plane.
		/// </summary>
		public virtual bool CullMe( ISceneNode node )
		{
			// if node is a light or has no snap points or lines, don't cull it
			if( node is ILightNode || node.HasLines3D || node.HasSnapPoints )
				return false;
		
			Vector3 center = node.WorldBounds.SphereCenter;
			double radius = node.WorldBounds.SphereRadius;

			for( int i = 0 ; i < 6 ; ++i )
				if( fp_frustumPlanes[i].A * center.x + fp_frustumPlanes[i].B * center.y + fp_frustumPlanes[i].C * center.z + fp_frustumPlanes[i].D <= -radius )
					return true;

			return false;
		}

		public virtual void TextureDeleted( ITexture theTexture )
		{
		}

		public virtual void TextureChanged( ITexture theTexture )
		{
		}

		/// <summary>
		/// A scene radius of 1e-8 or less leaves the camera untouched. Otherwise the camera aims at
		/// the sphere center from directly above it along +y and then gets its angles from
		/// SetPhiPsi. This method does not rebuild the matrices.
		/// </summary>
		public virtual void ShowAll( ISceneGraph theScene, ICameraNode theCamera )
		{
			// if either the scene graph is empty or the
			// camera is null, abort
			if( theCamera == null || theScene == null )
				return;

			// get the sphere radius
			double r = theScene.WorldBounds.SphereRadius;
			Vector3 c = theScene.WorldBounds.SphereCenter;

			if( r > 1e-8 )
			{
				theCamera.Target = c;

				// The ratio is flipped to be at least 1, so tall and wide windows back off alike.
				// dist = aspect·√(4r²) = 2r·aspect; for example r = 5 in an 800×400 window gives
				// aspect 2 and dist 20.
				double aspect = (double)f_width/(double)f_height;
				if( aspect < 1.0 ) // flip it if it's a tall window
					aspect = 1.0/aspect;

				double dist = aspect*Math.Sqrt( r*r* 4 );
				theCamera.Position = new Vector3( c.x, c.y + dist, c.z );
				theCamera.SetPhiPsi( 310.0, -30.0 );
			}
		}

		/// <summary>
		/// Pixel x maps to x·2/width − 1, and y is flipped through (height − y − 1) so the bottom
		/// row maps near −1. Example: width 800 and x = 400 gives 0 (center), and x = 0 gives −1.
		/// The ray length is set to double.MaxValue, and callers that need a finite range overwrite
		/// it.
		/// </summary>
		public virtual Ray GetRay( double x, double y, ICameraNode theCamera )
		{
			Ray ray = new Ray();
			
			if( theCamera == null )
				throw new BaseArgumentNullException();

			if( theCamera.Ortho )
			{
				// get camera view dir
				Vector3 viewDir = new Vector3( theCamera.Direction );
				// get camera up dir
				Vector3 upDir = new Vector3( theCamera.Up );

				// get 'right' dir
				Vector3 rightDir = Vector3.CrossProduct( upDir, viewDir );
				// compute 'back' dir
				rightDir.Normalize();
				// right = up × view and then up = right × view rebuilds a perpendicular vertical
				// axis from the camera's Up.
				upDir = Vector3.CrossProduct( rightDir, viewDir );

				// compute per-pixel change in device/model coords
				double perPixelX = 2.0/f_width;
				double perPixelY = 2.0/f_height;
				
				// compute the half dimensions at focal depth
				double fov = theCamera.FieldOfView;
				// The orthographic half-extents come from the screen diagonal and tan(fov)
				// together with the near distance stored by the last prepareMatrices. The pick
				// offsets therefore track that frustum rather than the projection matrix itself.
				double focalLength = Math.Sqrt( (f_width*f_width+f_height*f_height) )/(Math.Tan( fov )*2.0);
				double top = f_height*f_frustumFront/(2.0*focalLength);
				double right = top*((double)f_width/(double)f_height);

				// scale 'right' dir and 'back' dir to cover the dims at 'focal' depth
				rightDir *= right; 
				upDir *= top;

				// now interpolate across them based on the screen pos and get ray
				ray.direction.CopyValuesFrom( viewDir );
				ray.origin.CopyValuesFrom( theCamera.Position );
				// Orthographic rays are all parallel. Only the origin moves across the view plane,
				// and the direction is the view direction.
				ray.origin -= rightDir * (x*perPixelX - 1.0);
				ray.origin -= upDir * ((double)(f_height - y - 1)*perPixelY - 1.0);
				ray.length = double.MaxValue;
			}
			else
			{
				// get camera view dir
				Vector3 viewDir = new Vector3( theCamera.Direction );
				// get camera up dir
				Vector3 upDir = new Vector3( theCamera.Up );
				// get 'right' dir
				Vector3 rightDir = Vector3.CrossProduct( upDir, viewDir );
				double rightMag = rightDir.Normalize();
				// compute 'back' dir
				upDir = Vector3.CrossProduct( rightDir, viewDir );

				double pPPixelX = 2.0/f_width;
				double pPPixelY = 2.0/f_height;

				// get fov
				double fov = theCamera.FieldOfView/2.0;
				// compute horizontal to vertical aspect ratio
				double htovAspect = (double)f_height/(double)f_width;
				// compute right dir vector (ignoring magnitude)
				double percent = Math.Sin( fov )/Math.Cos( fov );
				// percent = tan(fov/2), and the horizontal axis is scaled by percent·width/height.
				// Example: fov π/2 in an 800×400 window gives 1 vertically and 2 horizontally, so
				// the far right pixel bends the direction by twice as much as the top pixel.
				double pd_h = percent/htovAspect;
				rightDir *= pd_h;

				// scale vertical to the same aspect
				upDir *= percent;

				// set up ray data
				ray.origin.CopyValuesFrom( theCamera.Position );
				ray.direction.CopyValuesFrom( viewDir );
				ray.direction -= rightDir * (x*pPPixelX - 1.0);
				ray.direction -= upDir * ((double)(f_height - y - 1)*pPPixelY - 1.0);

				// The direction is normalized after the offsets, so later distances along the ray
				// are in world units.
				double cm = ray.direction.Normalize();
				ray.length = double.MaxValue;
			}

			return ray;
		}

		public virtual bool PickObject( double x, double y, ISceneGraph theScene, ICameraNode theCamera, ref ISceneNode node, Vector3 pos, SnapFlags snapsOn, double pickRadius )
		{
			// Same as the next overload with no node excluded.
			return PickObject( x, y, null, theScene, theCamera, ref node, pos, snapsOn, pickRadius );
		}


		public virtual bool PickObject( double x, double y, ISceneNode ignoreNode, ISceneGraph theScene, ICameraNode theCamera, ref ISceneNode node, Vector3 pos, SnapFlags snapsOn, double pickRadius )
		{
			Ray ray = GetRay( x, y, theCamera );
			// The ray is capped at the distance to the scene center plus the scene diameter, so it
			// still reaches the far side of the bounding sphere. Example: origin 10 from the
			// center with radius 3 gives length 16.
			ray.length = ray.origin.GetDistanceTo( theScene.WorldBounds.SphereCenter ) + theScene.WorldBounds.SphereRadius*2.0;
			return PickObject( new Vector2( x, y ), ray, ignoreNode, theScene, theCamera, ref node, pos, snapsOn, pickRadius );
		}


		/// <summary>
		/// pickRadius is in pixels and shrinks to each accepted candidate's pixel distance, so
		/// later candidates must be at least as close. Lines accept ties; vertices and edges need
		/// strictly closer. SnapOnNothing returns false before node is cleared, so node keeps its
		/// incoming value in that case.
		/// </summary>
		public virtual bool PickObject( Vector2 pixelPos, Ray r, ISceneNode ignoreNode, ISceneGraph theScene, ICameraNode theCamera, ref ISceneNode node, Vector3 pos, SnapFlags snapsOn, double pickRadius )
		{
			if( snapsOn == SnapFlags.SnapOnNothing )
				return false;

			node = null;
			Vector2 _pos = pixelPos;
			int fi_index = -1;

			if( (snapsOn & SnapFlags.SnapOnLines) == SnapFlags.SnapOnLines )
			{
				// pick measurements first
				foreach( Measurement3D m in theScene.Measures )
				{
					if( m.Node1 != null && m.Node2 != null )
					{
						if( m.Node1 != ignoreNode && m.Node2 != ignoreNode )
						{
							// Measurement endpoints are stored per node and moved into world space
							// with each node's own transform.
							Vector3 p1 = m.Position1.Transformed( m.Node1.WorldTransform.Matrix );
							Vector3 p2 = m.Position2.Transformed( m.Node2.WorldTransform.Matrix );
							Vector3 v1 = new Vector3();
							Vector3 v2 = new Vector3();
							double len = r.IntersectsLine( p1, p2, false, v1, v2 );
							if( len > 0.0 )
							{
								// The two closest points IntersectsLine filled in are projected,
								// and their pixel gap is the on-screen miss distance.
								Vector2 _p1 = WCtoDC( v1 );
								Vector2 _p2 = WCtoDC( v2 );

								len = _p1.GetDistanceTo( _p2 );
								if( len <= pickRadius )
								{
									pickRadius = len;
									if( pos != null )
										pos.CopyValuesFrom( v1 );
									node = m.Node1;
									// Shortening the ray to this hit limits how far the face
									// intersection below can reach, since the same ray is passed
									// to GetRayIntersection.
									r.length = r.origin.GetDistanceTo( v1 );
								}
							}
						}
					}
				}

				foreach( ColoredLine3 l in theScene.Lines3D )
				{
					if( l.ParentNode != ignoreNode )
					{
						// 3D line endpoints are used without any node transform, and Endless is
						// passed so unbounded lines can match beyond their endpoints.
						Vector3 p1 = l.Line.p1;
						Vector3 p2 = l.Line.p2;
						Vector3 v1 = new Vector3();
						Vector3 v2 = new Vector3();
						double len = r.IntersectsLine( p1, p2, l.Endless, v1, v2 );
						if( len > 0.0 )
						{
							Vector2 _p1 = WCtoDC( v1 );
							Vector2 _p2 = WCtoDC( v2 );

							len = _p1.GetDistanceTo( _p2 );
							if( len <= pickRadius )
							{
								pickRadius = len;
								if( pos != null )
									pos.CopyValuesFrom( v1 );
								node = l.ParentNode;
								r.length = r.origin.GetDistanceTo( v1 );
							}
						}
					}
				}

				// A request for lines alone ends here, and the face intersection is skipped.
				if( snapsOn == SnapFlags.SnapOnLines )
					return node != null;
			}
		
			// only if snapsOn has face picking on or vertex or edges
			if( (snapsOn & SnapFlags.SnapOnFaces) == SnapFlags.SnapOnFaces || (snapsOn & SnapFlags.SnapOnPoints) == SnapFlags.SnapOnPoints || (snapsOn & SnapFlags.SnapOnEdges) == SnapFlags.SnapOnEdges )
			{
				ISceneNode face_node = null;

				Vector3 face_pos = new Vector3();
				// fi_index stays negative when the intersection hit something other than a
				// triangle face; such hits are ignored.
				if( theScene.GetRayIntersection( r, ignoreNode, ref face_node, face_pos, null, null, out fi_index ) )
					if( fi_index >= 0 ) // if found intersected with a face
					{
						// if only snapping to faces, set the outgoing params and return
						if( snapsOn == SnapFlags.SnapOnFaces )
						{
							// In the faces-only case pos receives the exact ray–face point.
							pos.CopyValuesFrom( face_pos );
							node = face_node;
							return true;
						}

						// The hit triangle's vertices are looked up, moved into world space, and
						// projected so they can be compared with the cursor in pixels.
						int i = 0, j = 0, k = 0;
						Vector3 _p1 = new Vector3();
						Vector3 _p2 = new Vector3();
						Vector3 _p3 = new Vector3();
						face_node.DisplayList.GetFace( fi_index, ref i, ref j, ref k );
						face_node.DisplayList.GetVertex( i, _p1 );
						face_node.DisplayList.GetVertex( j, _p2 );
						face_node.DisplayList.GetVertex( k, _p3 );
						_p1.Transform( face_node.WorldTransform.Matrix );
						_p2.Transform( face_node.WorldTransform.Matrix );
						_p3.Transform( face_node.WorldTransform.Matrix );

						Vector2 _p1_Dev = WCtoDC( _p1 );
						Vector2 _p2_Dev = WCtoDC( _p2 );
						Vector2 _p3_Dev = WCtoDC( _p3 );

						// snap to vertex
						if( (snapsOn & SnapFlags.SnapOnPoints) == SnapFlags.SnapOnPoints )
						{
							double r1 = Math.Sqrt( (_p1_Dev.x-_pos.x)*(_p1_Dev.x-_pos.x) + (_p1_Dev.y-_pos.y)*(_p1_Dev.y-_pos.y) );
							double r2 = Math.Sqrt( (_p2_Dev.x-_pos.x)*(_p2_Dev.x-_pos.x) + (_p2_Dev.y-_pos.y)*(_p2_Dev.y-_pos.y) );
							double r3 = Math.Sqrt( (_p3_Dev.x-_pos.x)*(_p3_Dev.x-_pos.x) + (_p3_Dev.y-_pos.y)*(_p3_Dev.y-_pos.y) );

							// Only the vertex nearest the cursor is tested against the radius, and
							// ties go to the later vertex: r1 == r2 < r3 picks p2.
							if( r1 < r2 && r1 < r3 )
							{
								if( r1 < pickRadius )
								{
									pickRadius = r1;
									pos.CopyValuesFrom( _p1 );
									node = face_node;
								}
							}
							else if( r2 < r3 )
							{
								if( r2 < pickRadius )
								{
									pickRadius = r2;
									pos.CopyValuesFrom( _p2 );
									node = face_node;
								}
							}
							else if( r3 < pickRadius )
							{
								pickRadius = r3;
								pos.CopyValuesFrom( _p3 );
								node = face_node;
							}
						}

						// snap to edge
						if( (snapsOn & SnapFlags.SnapOnEdges) == SnapFlags.SnapOnEdges )
						{
							// Each edge candidate is the perpendicular foot from the face hit
							// point onto that edge. It is compared in pixels like the vertices,
							// against whatever radius the vertex test left.
							Vector3 e1 = Line3.PerpendicularPoint( _p1, _p2, face_pos );
							Vector3 e2 = Line3.PerpendicularPoint( _p2, _p3, face_pos );
							Vector3 e3 = Line3.PerpendicularPoint( _p3, _p1, face_pos );

							_p1_Dev = WCtoDC( e1 );
							_p2_Dev = WCtoDC( e2 );
							_p3_Dev = WCtoDC( e3 );

							double r1 = Math.Sqrt( (_p1_Dev.x-_pos.x)*(_p1_Dev.x-_pos.x) + (_p1_Dev.y-_pos.y)*(_p1_Dev.y-_pos.y) );
							double r2 = Math.Sqrt( (_p2_Dev.x-_pos.x)*(_p2_Dev.x-_pos.x) + (_p2_Dev.y-_pos.y)*(_p2_Dev.y-_pos.y) );
							double r3 = Math.Sqrt( (_p3_Dev.x-_pos.x)*(_p3_Dev.x-_pos.x) + (_p3_Dev.y-_pos.y)*(_p3_Dev.y-_pos.y) );

							if( r1 < r2 && r1 < r3 )
							{
								if( r1 < pickRadius )
								{
									pickRadius = r1;
									pos.CopyValuesFrom( e1 );
									node = face_node;
								}
							}
							else if( r2 < r3 )
							{
								if( r2 < pickRadius )
								{
									pickRadius = r2;
									pos.CopyValuesFrom( e2 );
									node = face_node;
								}
							}
							else if( r3 < pickRadius )
							{
								pickRadius = r3;
								pos.CopyValuesFrom( e3 );
								node = face_node;
							}
						}

						// if face picking is enabled but node == null, 
						// change parameters to snap to face
						if( (snapsOn & SnapFlags.SnapOnFaces) == SnapFlags.SnapOnFaces && node == null )
						{
							pickRadius = 0.0;
							pos.CopyValuesFrom( face_pos );
							node = face_node;
						}
					}
			}

			return node != null;
		}

		public virtual bool SnapCursor( double x, double y, ISceneGraph theScene, ICameraNode theCamera, ISceneNode ignoreNode, SnapFlags snapsOn, double pickRadius, out SnapResult result )
		{
			// A single node to ignore is wrapped in a one-item list; a null node passes a null
			// list, meaning nothing is ignored.
			ISceneNodeList ignoreNodes = null;
			if( ignoreNode != null )
			{
				ignoreNodes = new SceneNodeList( 1 );
				int idx = ignoreNodes.Add( ignoreNode );
			}

			return SnapCursor( x, y, theScene, theCamera, ignoreNodes, snapsOn, pickRadius, out result );
		}

		// out structure 'result' with results
		public virtual bool SnapCursor( double x, double y, ISceneGraph theScene, ICameraNode theCamera, ISceneNodeList ignoreNodes, SnapFlags snapsOn, double pickRadius, out SnapResult result )
		{
			// init results
			result.hit = false;
			result.FaceHit = -1;
			result.LineHit = null;
			result.NodeHit = null;
			result.PointHit = new Vector3();
			result.PlaneHit = null;
			result.SnappedOn = SnapFlags.SnapOnNothing;

			double r;
			r = pickRadius;

			// snapping is off
			if( snapsOn == SnapFlags.SnapOnNothing )
				return false;

			// get the ray
			Ray ray = GetRay( x, y, theCamera );
			ray.length = ray.origin.GetDistanceTo( theScene.WorldBounds.SphereCenter ) + theScene.WorldBounds.SphereRadius*2.0;

			// snap to faces
			result.hit = theScene.GetRayIntersection( ray, ignoreNodes, ref result.NodeHit, result.PointHit, null, null, out result.FaceHit );

			// result is assigned field by field as an out parameter, which C# allows only for a
			// struct, so dummy is a field copy. It keeps the face-hit state from before the line
			// passes, but PointHit still refers to the same Vector3.
			SnapResult dummy = result;

			Line3 measureLine = null;

			// if only snapping to faces, set structure and return
			if( snapsOn == SnapFlags.SnapOnFaces )
			{
				if( result.hit == true )
				{
					// set snap to flags
					result.SnappedOn = SnapFlags.SnapOnFaces;

					int i = 0, j = 0, k = 0;
					Vector3 _p1 = new Vector3();
					Vector3 _p2 = new Vector3();
					Vector3 _p3 = new Vector3();
					result.NodeHit.DisplayList.GetFace( result.FaceHit, ref i, ref j, ref k );
					result.NodeHit.DisplayList.GetVertex( i, _p1 );
					result.NodeHit.DisplayList.GetVertex( j, _p2 );
					result.NodeHit.DisplayList.GetVertex( k, _p3 );
					_p1.Transform( result.NodeHit.WorldTransform.Matrix );
					_p2.Transform( result.NodeHit.WorldTransform.Matrix );
					_p3.Transform( result.NodeHit.WorldTransform.Matrix );
					result.PlaneHit = new Plane( _p1, _p2, _p3 );
				}

				return result.hit;
			}


			// face hits only count when snapping to faces is enabled
			if( (snapsOn & SnapFlags.SnapOnFaces) != SnapFlags.SnapOnFaces )
				result.hit = false;
							
			// snap to lines (measurements and 3Dlines)
			if( (snapsOn & SnapFlags.SnapOnLines) == SnapFlags.SnapOnLines )
			{
				// pick measurements first
				foreach( Measurement3D m in theScene.Measures )
				{
					if( m.Node1 != null && m.Node2 != null )
					{
						if( ignoreNodes != null )
						{
							// A measurement is skipped when either of its nodes is ignored.
							if( ignoreNodes.IndexOf( m.Node1 ) >= 0 )
								continue;
							if( ignoreNodes.IndexOf( m.Node2 ) >= 0 )
								continue;
						}

						Vector3 p1 = m.Position1.Transformed( m.Node1.WorldTransform.Matrix );
						Vector3 p2 = m.Position2.Transformed( m.Node2.WorldTransform.Matrix );
						Vector3 v1 = new Vector3();
						Vector3 v2 = new Vector3();
						if( ray.IntersectsLine( p1, p2, false, v1, v2 ) > 0.0 )
						{
							double d1 = v1.GetDistanceTo( ray.origin );
							// if intersection is closer to portaled line than whatever we hit before, pick it
							if( d1 < ray.length )
							{
								Vector2 _dev1 = WCtoDC( p1 );
								Vector2 _dev2 = WCtoDC( p2 );
								Vector2 v1_dev = WCtoDC( v1 );
								Vector2 v2_dev = WCtoDC( v2 );

								// Endpoints win over the line itself: p1 is tried first, then p2,
								// then the closest point. Each is judged by its pixel distance
								// from the ray-side point v2.
								if( _dev1.GetDistanceTo( v2_dev ) <= pickRadius )
								{
									ray.length = d1;
									pickRadius = _dev1.GetDistanceTo( v2_dev );
									result.FaceHit = -1;
									result.PointHit = p1;
									result.NodeHit = m.Node1;
									result.LineHit = null;
									result.SnappedOn = SnapFlags.SnapOnPoints;
									result.hit = true;
								}
								else if( _dev2.GetDistanceTo( v2_dev ) <= pickRadius )
								{
									ray.length = d1;
									pickRadius = _dev2.GetDistanceTo( v2_dev );
									result.FaceHit = -1;
									result.PointHit = p2;
									result.NodeHit = m.Node2;
									result.LineHit = null;
									result.SnappedOn = SnapFlags.SnapOnPoints;
									result.hit = true;
								}
								else if( v1_dev.GetDistanceTo( v2_dev ) <= pickRadius )
								{
									ray.length = d1;
									pickRadius = v1_dev.GetDistanceTo( v2_dev );
									result.FaceHit = -1;
									result.PointHit = v1;
									result.NodeHit = m.Node1;
									result.LineHit = new Line3( p1, p2 );
									result.SnappedOn = SnapFlags.SnapOnLines;
									result.hit = true;
								}
							}
						}
					}
				}

				// pick 3D lines
				foreach( ColoredLine3 l in theScene.Lines3D )
				{
					if( ignoreNodes == null || ignoreNodes.IndexOf( l.ParentNode ) < 0 )
					{
						Vector3 p1 = l.Line.p1;
						Vector3 p2 = l.Line.p2;
						Vector3 v1 = new Vector3();
						Vector3 v2 = new Vector3();
						if( ray.IntersectsLine( p1, p2, l.Endless, v1, v2 ) > 0.0 )
						{
							double d1 = v1.GetDistanceTo( ray.origin );
							// if intersection is closer to portaled line than whatever we hit before, pick it
							if( d1 < (ray.length+0.1) )
							{
								Vector2 v1_dev = WCtoDC( v1 );
								Vector2 v2_dev = WCtoDC( v2 );

								if( v1_dev.GetDistanceTo( v2_dev ) <= pickRadius )
								{
									ray.length = d1;
									pickRadius = v1_dev.GetDistanceTo( v2_dev );
									// The last 3D line accepted is kept so that its crossings with
									// other lines and face edges can become snap points.
									measureLine = new Line3( p1, p2 ); // for intersection with other 3d lines
									result.FaceHit = -1;
									result.PointHit = v1;
									result.NodeHit = l.ParentNode;
									result.LineHit = measureLine;
									result.SnappedOn = SnapFlags.SnapOnLines;
									result.hit = true;
								}
							}
						}
					}
				}
				if( measureLine != null )
				{
					// test if ray intersects any other 3d lines
					foreach( ColoredLine3 ol in theScene.Lines3D )
					{
						if( ignoreNodes == null || ignoreNodes.IndexOf( ol.ParentNode ) < 0 )
						{
							// Crossings are judged by their pixel distance from the cursor against
							// the original radius r, which itself shrinks to the best crossing.
							// Both result and dummy are updated so the crossing survives the swap
							// below.
							IntersectionResult iresult = measureLine.Intersection( ol.Line );
							if( iresult.IsIntersecting )
							{
								if( iresult.IsIntersecting )
								{
									Vector3 v = iresult.Intersection3;
									Vector2 v_dev = WCtoDC( v );
									double d = Math.Sqrt( (v_dev.x-x)*(v_dev.x-x) + (v_dev.y-y)*(v_dev.y-y) );
									if( d < r )
									{
										r = d;
										result.PointHit = dummy.PointHit = iresult.Intersection3;
										result.SnappedOn = dummy.SnappedOn = SnapFlags.SnapOnLines | SnapFlags.SnapOnEdges;
										dummy.LineHit = measureLine;
									}
								}
							}
						}
					}
				}
			}

			// Unless an endpoint was snapped, the face-hit state in dummy is restored, while the
			// line and SnappedOn values found so far are kept. If a line was picked but the face
			// pass found no node, the line result is returned as is.
			if( (snapsOn & SnapFlags.SnapOnEdges) == SnapFlags.SnapOnEdges && result.SnappedOn != SnapFlags.SnapOnPoints )
			{
				if( measureLine != null && dummy.NodeHit == null )
					return result.hit;

				// allow measure line intersections
				dummy.LineHit = result.LineHit;
				dummy.SnappedOn = result.SnappedOn;
				result = dummy;
			}

			// if the face intersect is okay
			if( result.NodeHit != null && result.FaceHit >= 0 )
			{
				int i = 0, j = 0, k = 0;
				Vector3 _p1 = new Vector3();
				Vector3 _p2 = new Vector3();
				Vector3 _p3 = new Vector3();
				result.NodeHit.DisplayList.GetFace( result.FaceHit, ref i, ref j, ref k );
				result.NodeHit.DisplayList.GetVertex( i, _p1 );
				result.NodeHit.DisplayList.GetVertex( j, _p2 );
				result.NodeHit.DisplayList.GetVertex( k, _p3 );
				_p1.Transform( result.NodeHit.WorldTransform.Matrix );
				_p2.Transform( result.NodeHit.WorldTransform.Matrix );
				_p3.Transform( result.NodeHit.WorldTransform.Matrix );

				Vector2 _p1_Dev = WCtoDC( _p1 );
				Vector2 _p2_Dev = WCtoDC( _p2 );
				Vector2 _p3_Dev = WCtoDC( _p3 );

				result.PlaneHit = new Plane( _p1, _p2, _p3 );

				// The three flags mark which edges (p1–p2, p2–p3, p3–p1) GetFaceBorderInfo reports
				// for this face. A vertex is considered only when at least one edge touching it is
				// flagged; edges are considered only when flagged.
				bool b1, b2, b3;
				result.NodeHit.GetFaceBorderInfo( result.FaceHit, out b1, out b2, out b3 );

				// snap to vertex
				if( (snapsOn & SnapFlags.SnapOnPoints) == SnapFlags.SnapOnPoints )
				{
					if( (b1||b3) ) // p1
					{
						double d = Math.Sqrt( (_p1_Dev.x-x)*(_p1_Dev.x-x) + (_p1_Dev.y-y)*(_p1_Dev.y-y) );
						if( d < pickRadius )
						{
							pickRadius = d;
							result.PointHit = _p1;
							result.SnappedOn = SnapFlags.SnapOnPoints;
							result.hit = true;
						}
					}

					if( (b1||b2) ) // p2
					{
						double d = Math.Sqrt( (_p2_Dev.x-x)*(_p2_Dev.x-x) + (_p2_Dev.y-y)*(_p2_Dev.y-y) );
						if( d < pickRadius )
						{
							pickRadius = d;
							result.PointHit = _p2;
							result.SnappedOn = SnapFlags.SnapOnPoints;
							result.hit = true;
						}
					}

					if( (b2||b3) ) // p3
					{
						double d = Math.Sqrt( (_p3_Dev.x-x)*(_p3_Dev.x-x) + (_p3_Dev.y-y)*(_p3_Dev.y-y) );
						if( d < pickRadius )
						{
							pickRadius = d;
							result.PointHit = _p3;
							result.SnappedOn = SnapFlags.SnapOnPoints;
							result.hit = true;
						}
					}
				}

				// snap to edge
				if( (snapsOn & SnapFlags.SnapOnEdges) == SnapFlags.SnapOnEdges && result.SnappedOn != SnapFlags.SnapOnPoints )
				{
					Vector3 orig = new Vector3( result.PointHit );
					if( b1 ) // edge1
					{
						// Each edge projects the face hit saved in orig, so an earlier edge that
						// already snapped does not change the point later edges project from.
						Vector3 e1 = Line3.PerpendicularPoint( _p1, _p2, orig );
						Vector2 e1_dev = WCtoDC( e1 );
						double d = Math.Sqrt( (e1_dev.x-x)*(e1_dev.x-x) + (e1_dev.y-y)*(e1_dev.y-y) );
						if( d < pickRadius )
						{
							pickRadius = d;
							result.LineHit = new Line3( _p1, _p2 );
							result.PointHit = e1;
							result.SnappedOn = SnapFlags.SnapOnEdges;
							result.hit = true;
						}
					}

					if( b2 ) // edge2
					{
						Vector3 e2 = Line3.PerpendicularPoint( _p2, _p3, orig );
						Vector2 e2_dev = WCtoDC( e2 );
						double d = Math.Sqrt( (e2_dev.x-x)*(e2_dev.x-x) + (e2_dev.y-y)*(e2_dev.y-y) );
						if( d < pickRadius )
						{
							pickRadius = d;
							result.LineHit = new Line3( _p2, _p3 );
							result.PointHit = e2;
							result.SnappedOn = SnapFlags.SnapOnEdges;
							result.hit = true;
						}
					}

					if( b3 ) // edge3
					{
						Vector3 e3 = Line3.PerpendicularPoint( _p3, _p1, orig );
						Vector2 e3_dev = WCtoDC( e3 );
						double d = Math.Sqrt( (e3_dev.x-x)*(e3_dev.x-x) + (e3_dev.y-y)*(e3_dev.y-y) );
						if( d < pickRadius )
						{
							pickRadius = d;
							result.LineHit = new Line3( _p3, _p1 );
							result.PointHit = e3;
							result.SnappedOn = SnapFlags.SnapOnEdges;
							result.hit = true;
						}
					}

					// When both a 3D line and a face edge were picked, their crossing replaces the
					// point if it lies within the original radius r of the cursor.
					if( measureLine != null && result.LineHit != null )
					{
						// test if ray intersects any of the face lines
						IntersectionResult iresult = measureLine.Intersection( result.LineHit );
						if( iresult.IsIntersecting )
						{
							if( iresult.IsIntersecting )
							{
								Vector3 v = iresult.Intersection3;
								Vector2 v_dev = WCtoDC( v );
								double d = Math.Sqrt( (v_dev.x-x)*(v_dev.x-x) + (v_dev.y-y)*(v_dev.y-y) );
								if( d < r )
								{
									result.PointHit = v;
									result.LineHit = measureLine;
									result.SnappedOn = SnapFlags.SnapOnEdges | SnapFlags.SnapOnLines;
								}
							}
						}
					}
				}
			}

			return result.hit;
		}

		/// <summary>
		/// The target is projected to pixels, shifted by (dx, dy), and unprojected at its own
		/// depth. Target and position then move by the same world offset, so the view direction is
		/// unchanged.
		/// </summary>
		public virtual void PanBy( int dx, int dy, ISceneGraph theScene, ICameraNode theCamera )
		{
			Vector3 cp = theCamera.Position;
			Vector3 t = theCamera.Target;
			Vector3 tArea = WCtoDC3( t );

			// get the delta from start- to end-point
			tArea.x += dx;
			tArea.y += dy;

			Vector3 p = DCtoWC3( tArea ) - t;

			theCamera.Target = theCamera.Target + p;
			theCamera.Position = theCamera.Position + p;

			prepareMatrices( theScene, theCamera );
		}

		public virtual void Pan( Point from, Point to, ISceneGraph theScene, ICameraNode theCamera )
		{
			Ray fromRay = GetRay( from.X, from.Y, theCamera );
			Ray toRay = GetRay( to.X, to.Y, theCamera );

			// Both rays are intersected with frustum plane 5, and camera and target shift by from
			// − to. The point that lay under 'from' on that plane therefore ends up under 'to'.
			IntersectResult fromResult = fromRay.IntersectsPlane( fp_frustumPlanes[5] );
			IntersectResult toResult = toRay.IntersectsPlane( fp_frustumPlanes[5] );

			Vector3 fromIntersect = fromRay.origin + fromRay.direction*fromResult.Distance;
			Vector3 toIntersect = toRay.origin + toRay.direction*toResult.Distance;
			Vector3 p = fromIntersect - toIntersect;

			theCamera.Target = theCamera.Target + p;
			theCamera.Position = theCamera.Position + p;

			prepareMatrices( theScene, theCamera );
		}

		/// <summary>
		/// The target stays fixed and the camera moves along the line to it. The new distance is
		/// clamped to between 0.0005 and 1000 times the scene radius. Example: radius 10 and
		/// distance 20 with factor 0.9 gives 18, while a distance of 0.006 with factor 0.5 is held
		/// at 0.005.
		/// </summary>
		public virtual void ZoomFactor( double factor, ISceneGraph theScene, ICameraNode theCamera )
		{
			// get unit dir
			Vector3 eleVec = theCamera.Target - theCamera.Position;
			double distToTarget = eleVec.Length;
			
			// get scene size
			double sr = theScene.WorldBounds.SphereRadius;
			
			// only zoom in iff scene is not empty
			if( sr > 1e-8 && distToTarget > 0.001 )
			{
				eleVec /= distToTarget; // unit vector
				
				// zoom factor (usually 0.9 for zoom in, 1.1 for zoom out)
				distToTarget *= factor; 
				
				// if trying to zoom in too much, don't allow
				if( distToTarget < 0.0005*sr )
					distToTarget = 0.0005*sr;
				
				// or out too far away
				else if( distToTarget > 1000.0*sr )
					distToTarget = 1000.0*sr;
				
				// now, set new position
				theCamera.Position = theCamera.Target - eleVec*distToTarget;
				
				prepareMatrices( theScene, theCamera );
			}
		}

		/// <summary>
		/// The target is re-aimed through the box center at the current distance and the matrices
		/// are rebuilt. Camera and target then both step along Direction by a fraction of the box.
		/// The matrices are not rebuilt after that final step.
		/// </summary>
		public virtual void ZoomRect( BBox2 zoomBox, ISceneGraph theScene, ICameraNode theCamera )
		{
			// save current window dimensions
			double h = f_height, w = f_width;

			Vector2 center = zoomBox.GetCenter();

			double dist = theCamera.Position.GetDistanceTo( theCamera.Target );

			// get ray from the center of the zoom box
			Ray r = GetRay( center.x, center.y, theCamera );

			// move the target along the ray, keeping the current distance
			theCamera.Target = r.origin + r.direction*dist;
			
			// prepare 'temporary' view matrices for GetRay's prerequisites
			prepareMatrices( theScene, theCamera );
			
			// determine aspect 
			double dev_h = h - zoomBox.Height;
			double dev_w = w - zoomBox.Width;
			double per = 1;			

			Vector3 dir = new Vector3( theCamera.Direction );

			// The fraction comes from the dimension where the box leaves less of the window
			// uncovered. Example: window 800×600 with box 200×300 gives dev_h 300 < dev_w 600, so
			// per = 300/600 = 0.5.
			if( dev_h < dev_w )
			{
				per = zoomBox.Height/h;
			}
			else
			{
				per = zoomBox.Width/w;
			}

			theCamera.Position = theCamera.Position + dir*per;
			theCamera.Target = theCamera.Target + dir*per;
		}
		
		public virtual bool SnapObjects( double SnapRadius, ISceneNodeList SnapSources, ISceneNodeList SnapTargets, Vector3 MoveDir )
		{
			// MoveDir is zeroed first, so every false return leaves it at zero.
			MoveDir.SetValues( 0.0, 0.0, 0.0 );

			// if we don't have any objects the return false
			if( SnapSources.Count == 0 || SnapTargets.Count == 0 )
				return false;

			// add snap points of the source to its lists
			Vector3List SourcePoints = new Vector3List();
			Vector3List TargetPoints = new Vector3List();
		
			foreach( ISceneNode Node in SnapSources )
				Node.ExtractSnapPoints( SourcePoints, true );

			foreach( ISceneNode Node in SnapTargets )
				Node.ExtractSnapPoints( TargetPoints, true );

			double MinD;
			Vector3 Sm, Tm, res;

			MinD = Double.MaxValue;
			Sm = null;
			Tm = null;
			// now that we have all the points, match the snap points againsts
			foreach( Vector3 V1 in SourcePoints )
			{
				foreach( Vector3 V2 in TargetPoints )
				{
					double d = V1.GetDistanceTo( V2 );
					if( d < MinD )
					{
						Sm = V1;
						Tm = V2;
						MinD = d;
					}
				}
			}

			// A pair exactly SnapRadius apart is still accepted. MoveDir is target minus source,
			// so adding it to the sources puts the matched points together.
			if( Sm == null || Tm == null || MinD > SnapRadius ) // none to snapped to or not close enough
				return false;
			
			// diff of the two points
			res = Tm - Sm;

			MoveDir.CopyValuesFrom( res );
			return true;
		}

		/// <summary>
		/// Candidates are first filtered by pixel distance within snapRadius, then the closest in
		/// world units is chosen. snapDir is source minus target, the opposite sign to SnapObjects.
		/// ignoreNodes is dereferenced for each target other than the source, so it must not be
		/// null when SnapTargets is not empty.
		/// </summary>
		public virtual bool SnapToSnapPoints( ISceneNode sourceNode, ISceneNodeList ignoreNodes, int snapRadius, Vector3 snapDir, ISceneGraph theScene, ICameraNode theCamera )
		{
			snapDir.SetValues( 0.0, 0.0, 0.0 );

			// if we don't have any objects the return false
			if( theScene.SnapTargets.Count == 0 )
				return false;

			// add snap points of the source to its lists
			Vector3List SourcePoints = new Vector3List();
			Vector3List TargetPoints = new Vector3List();
		
			sourceNode.ExtractSnapPoints( SourcePoints, true );

			foreach( ISceneNode node in theScene.SnapTargets )
				if( node != sourceNode )
					if( ignoreNodes.Contains( node ) == false )
						node.ExtractSnapPoints( TargetPoints, true );
			

			double MinD;
			Vector3 Sm, Tm, res;

			MinD = Double.MaxValue;
			Sm = null;
			Tm = null;
			// now that we have all the points, match the snap points againsts
			foreach( Vector3 V1 in SourcePoints )
			{
				Vector2 V1d = WCtoDC( V1 );
				foreach( Vector3 V2 in TargetPoints )
				{
					// calc source dc
					Vector2 V2d = WCtoDC( V2 );

					// if within the radius (the snap point radius)
					if( V1d.GetDistanceTo( V2d ) <= snapRadius )
					{
						double d = V1.GetDistanceTo( V2 );
						if( d < MinD )
						{
							Sm = V1;
							Tm = V2;
							MinD = d;
						}
					}
				}
			}

			if( Sm == null || Tm == null ) // none to snapped to or not close enough
				return false;

			// diff of the two points
			res = Sm - Tm;

			snapDir.CopyValuesFrom( res );

			return true;
		}
		
		/// <summary>
		/// Returns the 2D form of WCtoDC3's result, using the same cached matrices.
		/// </summary>
		public virtual Vector2 WCtoDC( Vector3 worldPoint )
		{
			return new Vector2( WCtoDC3( worldPoint ) );
		}
		
		/// <summary>
		/// The point goes through the view matrix and then the projection. NDC x in [−1, 1] maps to
		/// [0, width], and y is flipped so +1 lands at row 0. f_width/2 is integer division: width
		/// 800 maps x = 1 to 800, and an odd width 801 uses 400 as its half. The z value is kept
		/// for DCtoWC3.
		/// </summary>
		public virtual Vector3 WCtoDC3( Vector3 worldPoint )
		{
			Vector3 D = new Vector3( worldPoint );

			D.Transform( f_worldMat );
			D.Transform( f_projectMat );
			D.x *= f_width/2;
			D.y *= -f_height/2;
			D.x += f_width/2;
			D.y += f_height/2;
			return D;
		}
		
		/// <summary>
		/// Reverses WCtoDC3 using freshly inverted matrices on each call. Passing the z that
		/// WCtoDC3 produced unprojects at the same depth, as PanBy does. The y flip here subtracts
		/// an extra pixel: height 600 and y = 0 give C.y = 599, which becomes 299/300 ≈ 0.997.
		/// </summary>
		public virtual Vector3 DCtoWC3( Vector3 devicePoint )
		{
			Vector3 C = new Vector3( devicePoint );
			C.y = f_height - C.y - 1.0;
			C.x -= f_width/2;
			C.y -= f_height/2;
			C.x /= f_width/2;
			C.y /= f_height/2;
			C.Transform( f_projectMat.Inverse() );
			C.Transform( f_worldMat.Inverse() );

			return C;
		}

		public virtual void InvalidateTextureCache()
		{
		}

		public virtual void InvalidateObjectCache()
		{
		}

		public virtual void ObjectRemovedFromSceneGraph( IDisplayListList nodes )
		{
		}

		public virtual void ObjectAddedToSceneGraph( IDisplayListList nodes )
		{
		}

		public virtual void ObjectTransformed( IDisplayListList nodes )
		{
		}

		/// <summary>
		/// The color setters copy values, so no Color4 instance is shared with the source. The
		/// image setter shares the same texture and raises its reference count. Image offsets are
		/// not part of the copy.
		/// </summary>
		public virtual void CopyBackgroundSettingsFrom( IRenderer source )
		{
			if( source == null )
				throw new BaseArgumentNullException();

			BackgroundColor = source.BackgroundColor;
			BackgroundImage = source.BackgroundImage;
			BackgroundMode = source.BackgroundMode;
			TopColor = source.TopColor;
			HighColor = source.HighColor;
			LowColor = source.LowColor;
			BottomColor = source.BottomColor;
		}
		
		/// <summary>
		/// Gives back the reference the BackgroundImage setter took, so a collected renderer no
		/// longer holds a count on its background texture.
		/// </summary>
		~RendererBase()
		{
			if( fp_bkgndTex != null )
				--fp_bkgndTex.ReferenceCount;
			fp_bkgndTex = null;
		}

        /// <summary>
        /// Reflects the last prepareMatrices run, and is identity if that run stopped early.
        /// </summary>
        public virtual Matrix4 GetViewMatrix()
        {
            return f_worldMat;
        }

        public virtual Matrix4 GetProjectionMatrix()
        {
            return f_projectMat;
        }
    }
}
