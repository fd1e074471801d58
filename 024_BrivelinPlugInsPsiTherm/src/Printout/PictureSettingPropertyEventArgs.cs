/*
 * Carries a settings object from the dialog to its handlers and a rendered bitmap back from the
 * handlers to the dialog.
 */
using System;
using System.Drawing;
using Brivelin.PlugIns.PsiTherm.Elements;

namespace Brivelin.PlugIns.PsiTherm.Printout
{
    public class PictureSettingPropertyEventArgs : EventArgs
    {
        private Bitmap m_TheBitmap;

        public PictureSettingPropertyEventArgs() : base()
        { }

        /// <summary>
        /// Stays unchanged when a handler does not render anything.
        /// </summary>
        public Bitmap TheBitmap
        {
            get { return m_TheBitmap; }
            set { m_TheBitmap = value; }
        }

        private PictureSettingProperties m_Properties;

        public PictureSettingProperties Properties
        {
            get { return m_Properties; }
            set { m_Properties = value; }
        }
    }
}
