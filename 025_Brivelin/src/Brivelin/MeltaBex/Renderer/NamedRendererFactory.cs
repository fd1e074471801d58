using System;
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Renderer
{
	/// <summary>
	/// Renderer factory registered under a name the callers ask for ("CyRenderingVRay" of 007's
	/// ViewMap3D, "RENDERER_VECTOR" of its saved view points); it hands on to the renderer given.
	/// </summary>
	internal class NamedRendererFactory : IRendererFactory
	{
		private readonly string name;
		private readonly Func<IRendererFactory, IRenderer> create;

		public NamedRendererFactory(string name, Func<IRendererFactory, IRenderer> create)
		{
			this.name = name;
			this.create = create;
		}

		public string Name { get { return name; } }

		public IRenderer CreateRenderer() { return create(this); }
	}
}
