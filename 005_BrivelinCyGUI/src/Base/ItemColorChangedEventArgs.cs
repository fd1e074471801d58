using System;

namespace Brivelin.CyGUI.Base
{
    /// <summary>
    /// Event args containing item color data.
    /// </summary>
    public class ItemColorChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Set only by a constructor and exposed read-only, so every handler of one raised event
        /// sees the same colour.
        /// </summary>
        private ListItemColorType _color;

        /// <summary>
        /// Returns a new instance of the <see cref="ItemColorChangedEventArgs"/> class.
        /// </summary>
        public ItemColorChangedEventArgs()
        {
            // With no argument the change is reported as the background colour, so handlers treat
            // it as a background change.
            _color = ListItemColorType.Background;
        }

        /// <summary>
        /// Returns a new instance of the <see cref="ItemColorChangedEventArgs"/> class.
        /// </summary>
        /// <param name="color"><see cref="ListItemColorType"/></param>
        public ItemColorChangedEventArgs(ListItemColorType color)
        {
            // Stored as given; no range check is made, so any value of the enum type is reported
            // unchanged.
            _color = color;
        }

        /// <summary>
        /// <see cref="ListItemColorType"/>
        /// </summary>
        public ListItemColorType Color
        {
            get
            {
                return _color;
            }
        }
    }
}
