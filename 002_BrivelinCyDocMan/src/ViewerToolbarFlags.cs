using System;

namespace Brivelin.CyDocMan
{
    /// <summary>
    /// ViewerToolbarFlags enumerated
    /// </summary>
    [Flags()]
    public enum ViewerToolbarFlags
    {
        /// <summary>
        /// Only the empty value is defined.
        /// </summary>
        None = 0,
    }
}
