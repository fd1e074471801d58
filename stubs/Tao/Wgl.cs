// stand-in: Tao.Platform.Windows.Wgl. There is no WGL under Mono: a context handle is handed out and
// made current so the renderer runs on, and the stand-in Gl draws nothing into it.
using System;
using System.Drawing;

namespace Tao.Platform.Windows
{
    public static class Wgl
    {
        static int nextContext = 1;

        public static IntPtr wglCreateContext(IntPtr deviceContext)
        {
            return deviceContext == IntPtr.Zero ? IntPtr.Zero : new IntPtr(nextContext++);
        }

        public static bool wglMakeCurrent(IntPtr deviceContext, IntPtr renderingContext)
        {
            return true;
        }

        public static bool wglDeleteContext(IntPtr renderingContext)
        {
            return renderingContext != IntPtr.Zero;
        }

        /// <summary>No display lists are made; the glyph metrics (in em units, as WGL gives them) are
        /// measured from a sans-serif font so text can be laid out.</summary>
        public static bool wglUseFontOutlines(IntPtr deviceContext, int first, int count, int listBase,
            float deviation, float extrusion, int format, Gdi.GLYPHMETRICSFLOAT[] glyphMetrics)
        {
            if (glyphMetrics == null)
                return true;
            const float em = 100f;
            using (Bitmap bmp = new Bitmap(1, 1))
            using (Graphics g = Graphics.FromImage(bmp))
            using (Font font = new Font(FontFamily.GenericSansSerif, em, GraphicsUnit.Pixel))
            using (StringFormat sf = (StringFormat)StringFormat.GenericTypographic.Clone())
            {
                sf.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces;
                for (int i = 0; i < count && first + i < glyphMetrics.Length; i++)
                {
                    char c = (char)(first + i);
                    float w = char.IsControl(c) ? 0f : g.MeasureString(c.ToString(), font, PointF.Empty, sf).Width / em;
                    Gdi.GLYPHMETRICSFLOAT m = new Gdi.GLYPHMETRICSFLOAT();
                    m.gmfBlackBoxX = w;
                    m.gmfBlackBoxY = char.IsWhiteSpace(c) || char.IsControl(c) ? 0f : 0.72f;
                    m.gmfCellIncX = w;
                    glyphMetrics[first + i] = m;
                }
            }
            return true;
        }
    }
}
