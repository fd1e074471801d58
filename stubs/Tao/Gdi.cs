// stand-in: Tao.Platform.Windows.Gdi. No GDI pixel formats under Mono: the one format asked for is
// granted, buffers "swap" (nothing was drawn) and fonts are handles the stand-in hands out.
using System;
using System.Runtime.InteropServices;

namespace Tao.Platform.Windows
{
    public static class Gdi
    {
        public const int PFD_DOUBLEBUFFER = 0x00000001;
        public const int PFD_DRAW_TO_WINDOW = 0x00000004;
        public const int PFD_SUPPORT_OPENGL = 0x00000020;
        public const byte PFD_TYPE_RGBA = 0;
        public const byte PFD_MAIN_PLANE = 0;

        [StructLayout(LayoutKind.Sequential)]
        public struct PIXELFORMATDESCRIPTOR
        {
            public short nSize;
            public short nVersion;
            public int dwFlags;
            public byte iPixelType;
            public byte cColorBits;
            public byte cRedBits;
            public byte cRedShift;
            public byte cGreenBits;
            public byte cGreenShift;
            public byte cBlueBits;
            public byte cBlueShift;
            public byte cAlphaBits;
            public byte cAlphaShift;
            public byte cAccumBits;
            public byte cAccumRedBits;
            public byte cAccumGreenBits;
            public byte cAccumBlueBits;
            public byte cAccumAlphaBits;
            public byte cDepthBits;
            public byte cStencilBits;
            public byte cAuxBuffers;
            public byte iLayerType;
            public byte bReserved;
            public int dwLayerMask;
            public int dwVisibleMask;
            public int dwDamageMask;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct GLYPHMETRICSFLOAT
        {
            public float gmfBlackBoxX;
            public float gmfBlackBoxY;
            public float gmfptGlyphOriginX;
            public float gmfptGlyphOriginY;
            public float gmfCellIncX;
            public float gmfCellIncY;
        }

        static int nextObject = 1;

        /// <summary>
        /// This stub ignores the descriptor and grants format 1 for any nonzero device context,
        /// whereas GDI returns the index of the closest format the device offers.
        /// </summary>
        public static int ChoosePixelFormat(IntPtr deviceContext, ref PIXELFORMATDESCRIPTOR pfd)
        {
            return deviceContext == IntPtr.Zero ? 0 : 1;
        }

        public static bool SetPixelFormat(IntPtr deviceContext, int pixelFormat, ref PIXELFORMATDESCRIPTOR pfd)
        {
            return deviceContext != IntPtr.Zero && pixelFormat > 0;
        }

        public static bool SwapBuffers(IntPtr deviceContext)
        {
            return deviceContext != IntPtr.Zero;
        }

        public static IntPtr CreateFont(int height, int width, int escapement, int orientation, int weight,
            bool italic, bool underline, bool strikeOut, int charSet, int outputPrecision, int clipPrecision,
            int quality, int pitchAndFamily, string typeface)
        {
            return new IntPtr(nextObject++);
        }

        /// <summary>
        /// This stub returns the object it was given, whereas GDI returns the object that was
        /// selected before.
        /// </summary>
        public static IntPtr SelectObject(IntPtr deviceContext, IntPtr gdiObject)
        {
            return gdiObject;
        }

        public static bool DeleteObject(IntPtr gdiObject)
        {
            return gdiObject != IntPtr.Zero;
        }
    }
}
