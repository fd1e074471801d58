using System;
using Brivelin.MeltaBex.Public;

namespace MeltaBex.Renderers.OpenGLRenderer
{
    /// <summary>
    /// OpenGLRendererFactory implements IRendererFactory. It contains data (such as
    /// the Name property) and methods (such as CreateRenderer) that can
    /// create instances of OpenGLRenderer.
    /// </summary>
    internal class OpenGLRendererFactory : IRendererFactory
    {
        public OpenGLRendererFactory()
        {
        }

        /// <summary>
        /// Retrieves the Name of the Renderer that this factory creates.
        /// </summary>
        public String Name
        {
            get
            {
                // Constant name, returned unchanged on every call, that identifies this renderer
                // among the available renderer factories.
                return ("OpenGL");
            }
        }

        /// <summary>
        /// Instantiates a OpenGLRenderer.
        /// </summary>
        /// <returns>A new OpenGLRenderer instance.</returns>
        public IRenderer CreateRenderer()
        {
            // The renderer receives this factory, so each renderer created here can refer back to
            // the factory that made it.
            return new OpenGLRenderer(this);
        }
    }
}
