// Stand-in (not the product's renderer): the renderer "CyRenderingVRay" that 007's ViewMap3D draws
// its 3D view with and ray-traces through is an outside plug-in that no file holds. This plain
// stand-in keeps the state its callers set and read (RendererBase's view state, camera matrices, picking,
// zoom and pan, and the image settings below) and draws nothing: its picture is the background
// colour.
using System;
using System.Drawing;
using System.Threading;
using Brivelin.MeltaBex.Public;
using Brivelin.Preview;

namespace Brivelin.MeltaBex.Renderer
{
	internal class VRayRendererStandIn : A.RendererBase, IRendererImage
	{
		private Bitmap target;

		public VRayRendererStandIn(IRendererFactory factory) : base(factory) {}

		public override void Render(ISceneGraph theScene, ICameraNode theCamera)
		{
			base.Render(theScene, theCamera);
			if (target != null) target.Dispose();
			target = Picture(Width, Height);
		}

		public override Bitmap RenderToImage(ISceneGraph theScene, ICameraNode theCamera, int imageWidth, int imageHeight)
		{
			return Picture(imageWidth, imageHeight);
		}

		private Bitmap Picture(int width, int height)
		{
			Bitmap picture = new Bitmap(Math.Max(width, 1), Math.Max(height, 1));
			Color color;
			BackgroundColor.CopyValuesTo(out color);
			using (Graphics g = Graphics.FromImage(picture)) g.Clear(color);
			return picture;
		}

		public Bitmap Target { get { return target; } }
		public AntialiasMode AAMode { get; set; }
		public event ProgressEventFunc ProgressAbort;
		public bool AmbientOcclusion { get; set; }
		public double AmbientOcclusionIntensity { get; set; }
		public int AmbientOcclusionSamples { get; set; }
		public bool EnvironmentLighting { get; set; }
		public int EnvironmentLightingSamples { get; set; }
		public double EnvironmentLightingIntensity { get; set; }
		public bool EnvironmentLightingShadows { get; set; }
		public ThreadPriority Priority { get; set; }
		public bool Panorama { get; set; }
		public bool SmoothShadows { get; set; }
		public int ShadowSampleCount { get; set; }
	}
}
