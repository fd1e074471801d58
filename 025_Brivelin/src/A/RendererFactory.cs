using Brivelin.MeltaBex.Public;

namespace A {
  /// <summary>
  /// This is the meltabex renderer factory. It only purpose
  /// is to create instances of the RendererBase renderer.
  /// </summary>
  internal class RendererFactory : IRendererFactory {
    /// <summary>
    /// Only public constructor.
    /// </summary>
    public RendererFactory() {
    }

    /// <summary>
    /// Inherited from Brivelin.MeltaBex.Public.IRendererFactory.
    /// Provides the name the renderer (for user interface dialog).
    /// </summary>
    public string Name {
      get { return LN.L( 9190 ); }
    }

    /// <summary>
    /// Inherited from Brivelin.MeltaBex.Public.IRendererFactory.
    /// Creates a renderer.
    /// </summary>
    /// <returns>Renderer instance that can be added to a RendererContainer.</returns>
    public IRenderer CreateRenderer() {
      return new RendererBase( this );
    }
  } // RendererFactory
} // A
