namespace Brivelin.MeltaBex.Renderer.OpenGL
{
  using Brivelin.MeltaBex.Public;

  /// <summary>
  /// Class to create OpenGL-based renders.
  /// </summary>
  internal class RendererFactory : IRendererFactory
  {
    public RendererFactory()
    {
    }

    /// <summary>
    /// Gets the name of the rendering system.
    /// </summary>
    public string Name
    {
      get { return Res.RENDERER_LABEL; }
    }

    /// <summary>
    /// Creates an instance of a rendering system.
    /// </summary>
    /// <returns>The renderer object.</returns>
    public IRenderer CreateRenderer()
    {
      // Each call makes a new renderer tied to this factory.
      return new DisplayRenderer(this);
    }
  }
}
