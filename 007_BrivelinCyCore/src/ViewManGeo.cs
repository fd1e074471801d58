using System;
using System.Runtime.Serialization;

namespace Brivelin.CyCore
{
    /// <summary>
    /// Base of the view managers that show the document's geometry (2D and 3D). It adds the
    /// enabled state of the graphic updates: while disabled, the managers collect or skip their
    /// updates until Enable.
    /// </summary>
    [Serializable()]
    public abstract class ViewManGeo : ViewMan
    {
        /// <summary>
        /// Graphic updates enabled; Disable clears it and Enable sets it again.
        /// </summary>
        protected bool viewManagerEnabled = true;

        public ViewManGeo(Document doc) : base(doc)
        {
        }

        public ViewManGeo(ViewManGeo source) : base(source)
        {
        }

        protected ViewManGeo(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// Whether the graphic updates are enabled.
        /// </summary>
        public bool ViewManagerEnabled
        {
            get { return viewManagerEnabled; }
        }
    }
}
