/*
 * Declares three contracts. IRenderer attaches to a window handle and draws an ISceneGraph through
 * an ICameraNode, on screen or into a Bitmap; it also picks, snaps, pans, zooms and converts
 * coordinates. IRendererFactory names and creates renderers. IRendererImage extends IRenderer with
 * image-production settings and a progress event. Many view operations take the scene and camera
 * as arguments.
 */
using System;
using System.Drawing;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Geometry;
using Brivelin.MeltaBex.Collections;

namespace Brivelin.MeltaBex.Public
{
	/// <summary>
	/// Interface for a basic renderer
	/// </summary>
	public interface IRenderer
	{
		// Identity --------------------------------------------------
		string Name { get; set; }
		Guid GUID { get; set; }
		IRendererFactory Factory { get; }

		// Attributes --------------------------------------------
		int Width { get; }
		int Height { get; }
		/// <summary>
		/// Window has no setter, and GotWindow is the only member here that takes an IntPtr.
		/// </summary>
		IntPtr Window { get; }
		DisplayMode DisplayMode { get; set; }
		BackgroundMode BackgroundMode { get; set; }
		Color4 BackgroundColor { get; set; }
		ITexture BackgroundImage { get; set; }
		int ImageOffsetX { get; set; }
		int ImageOffsetY { get; set; }
		Color4 TopColor { get; set; }
		Color4 HighColor { get; set; }
		Color4 LowColor { get; set; }
		Color4 BottomColor { get; set; }
		bool FixedLines { get; set; }
		Color4 FixedLineColor { get; set; }
		bool SnapPointsVisible { get; set; }
		int SnapPointRadius { get; set; }
		Color4 SnapPointColor { get; set; }
		double SnapPointTransparency { get; set; }
		Color4 SnapPointHiliteColor { get; set; }
		Vector3 HilitedSnapPoint { get; set; }
		bool ShowMeasurements { get; set; }
		SelectionMode SelectionMethod { get; set; }
		bool ShowFaceNormals { get; set; }
		bool ShowVertexNormals { get; set; }

		// Rendering ---------------------------------------------
		void GotWindow(IntPtr hWnd);
		void LostWindow();
		void Resize(int width, int height);
		void Render(ISceneGraph theScene, ICameraNode theCamera);
		/// <summary>
		/// Takes an explicit image size besides the scene and camera, and returns a System.Drawing
		/// Bitmap.
		/// </summary>
		Bitmap RenderToImage(ISceneGraph theScene, ICameraNode theCamera,
			int imageWidth, int imageHeight);
		/// <summary>
		/// PushTransform and PopTransform take no arguments, so SetTransform is the only member
		/// here that passes in a Transform3D.
		/// </summary>
		void PushTransform();
		void SetTransform(Transform3D trans);
		void PopTransform();
		void RenderMe(ISceneNode node);
		bool CullMe(ISceneNode node);

		void TextureDeleted(ITexture theTexture);
		void TextureChanged(ITexture theTexture);


		// Render Control ------------------------------------------
		void ShowAll(ISceneGraph theScene, ICameraNode theCamera);
		Ray GetRay(double x, double y, ICameraNode theCamera);
		/// <summary>
		/// Each PickObject overload returns a bool and passes node by ref. The second overload adds
		/// an ignoreNode. The third takes a Vector2 pixelPos and a Ray in place of x and y.
		/// </summary>
		bool PickObject(double x, double y, ISceneGraph theScene,
			ICameraNode theCamera, ref ISceneNode node, Vector3 pos,
			SnapFlags snapsOn, double pickRadius);
		bool PickObject(double x, double y, ISceneNode ignoreNode,
			ISceneGraph theScene, ICameraNode theCamera,
			ref ISceneNode node, Vector3 pos, SnapFlags snapsOn,
			double pickRadius);
		bool PickObject(Vector2 pixelPos, Ray r, ISceneNode ignoreNode,
			ISceneGraph theScene, ICameraNode theCamera, ref ISceneNode node, Vector3 pos,
			SnapFlags snapsOn, double pickRadius);
		/// <summary>
		/// Details come back through an out SnapResult, which C# requires to be assigned on every
		/// normal return. The two overloads differ only in taking one ignoreNode or an
		/// ISceneNodeList.
		/// </summary>
		bool SnapCursor(double x, double y, ISceneGraph theScene, ICameraNode theCamera,
			ISceneNode ignoreNode, SnapFlags snapsOn, double pickRadius, out SnapResult result );
		bool SnapCursor(double x, double y, ISceneGraph theScene, ICameraNode theCamera,
			ISceneNodeList ignoreNodes, SnapFlags snapsOn, double pickRadius, out SnapResult result );
		/// <summary>
		/// PanBy takes int offsets, and Pan takes a from/to pair of System.Drawing.Point values.
		/// </summary>
		void PanBy(int dx, int dy, ISceneGraph theScene, ICameraNode theCamera);
		void Pan(Point from, Point to, ISceneGraph theScene, ICameraNode theCamera);

		void ZoomFactor(double factor, ISceneGraph theScene, ICameraNode theCamera);
		void ZoomRect(Brivelin.CyMath.Geo2D.BBox2 zoomBox, ISceneGraph theScene,
			ICameraNode theCamera);

		bool SnapObjects(double SnapRadius, ISceneNodeList SnapSources,
			ISceneNodeList SnapTargets, Vector3 MoveDir);
		/// <summary>
		/// Takes an int snapRadius where the pick methods use a double radius. SnapObjects, by
		/// contrast, is the only control member that takes neither scene nor camera.
		/// </summary>
		bool SnapToSnapPoints(ISceneNode sourceNode, ISceneNodeList ignoreNodes,
			int snapRadius, Vector3 snapDir, ISceneGraph theScene, ICameraNode theCamera);

		// Coordinate systems
		Vector2 WCtoDC(Vector3 worldPoint);
		Vector3 WCtoDC3(Vector3 worldPoint);
		Vector3 DCtoWC3(Vector3 devicePoint);

		void InvalidateTextureCache();
		void InvalidateObjectCache();

		void ObjectRemovedFromSceneGraph(IDisplayListList nodes);
		void ObjectAddedToSceneGraph(IDisplayListList nodes);
		void ObjectTransformed(IDisplayListList nodes);

		void CopyBackgroundSettingsFrom(IRenderer source);
	}

	/// <summary>
	/// Factory for renderers
	/// </summary>
	public interface IRendererFactory
	{
		/// <summary>
		/// IRendererFactory exposes only a read-only Name and CreateRenderer.
		/// </summary>
		string Name { get; }
		IRenderer CreateRenderer();
	}

	/// <summary>
	/// Special Image Renderer for Production of Images
	/// </summary>
	public interface IRendererImage : IRenderer
	{
		/// <summary>
		/// Adds settings for anti-aliasing, ambient occlusion, environment lighting, smooth shadows
		/// and panorama, a read-only Bitmap Target, a ProgressAbort event and a
		/// System.Threading.ThreadPriority.
		/// </summary>
		Brivelin.Preview.AntialiasMode AAMode { get; set; }
		Bitmap Target { get; }
		event ProgressEventFunc ProgressAbort;
		bool AmbientOcclusion { get; set; }
		double AmbientOcclusionIntensity { get; set; }
		int AmbientOcclusionSamples { get; set; }
		bool EnvironmentLighting { get; set; }
		int EnvironmentLightingSamples { get; set; }
		double EnvironmentLightingIntensity { get; set; }
		bool EnvironmentLightingShadows { get; set; }
		System.Threading.ThreadPriority Priority { get; set; }
		bool Panorama { get; set; }

		bool SmoothShadows { get; set; }
		int ShadowSampleCount { get; set; }
	}

}
