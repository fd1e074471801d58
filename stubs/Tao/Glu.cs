// stand-in: Tao.OpenGl.Glu, the GLU binding. The tessellator (polygon -> triangles) is real
// computation the geometry needs: it goes to the system's GLU (glu32.dll, mapped by Tao.dll.config
// to Debian's libGLU.so.1). The camera helpers multiply the stand-in Gl matrix stack; mipmaps are
// not built, as no texture is drawn.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Tao.OpenGl
{
    public static class Glu
    {
        const string GluLib = "glu32.dll";

        public const int GLU_TESS_BEGIN = 100100;
        public const int GLU_TESS_VERTEX = 100101;
        public const int GLU_TESS_END = 100102;
        public const int GLU_TESS_ERROR = 100103;
        public const int GLU_TESS_COMBINE = 100105;

        /// <summary>Handle of a native GLU tessellator.</summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct GLUtesselator
        {
            IntPtr handle;
            internal IntPtr Handle { get { return handle; } }
        }

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void TessBeginCallback(int type);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void TessEndCallback();
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void TessErrorCallback(int errorCode);

        /// <summary>Per tessellator: the unmanaged copies of the vertex data GLU holds on to, and the
        /// delegates it calls, kept until gluDeleteTess.</summary>
        sealed class TessData
        {
            public readonly List<IntPtr> Blocks = new List<IntPtr>();
            public readonly List<Delegate> Callbacks = new List<Delegate>();
        }
        static readonly Dictionary<IntPtr, TessData> tessData = new Dictionary<IntPtr, TessData>();

        static TessData DataOf(GLUtesselator tess)
        {
            TessData d;
            lock (tessData)
            {
                if (!tessData.TryGetValue(tess.Handle, out d))
                    tessData[tess.Handle] = d = new TessData();
            }
            return d;
        }

        [DllImport(GluLib, EntryPoint = "gluNewTess")]
        static extern GLUtesselator NativeNewTess();
        [DllImport(GluLib, EntryPoint = "gluDeleteTess")]
        static extern void NativeDeleteTess(GLUtesselator tess);
        [DllImport(GluLib, EntryPoint = "gluTessCallback")]
        static extern void NativeTessCallback(GLUtesselator tess, int which, TessBeginCallback fn);
        [DllImport(GluLib, EntryPoint = "gluTessCallback")]
        static extern void NativeTessCallback(GLUtesselator tess, int which, TessEndCallback fn);
        [DllImport(GluLib, EntryPoint = "gluTessCallback")]
        static extern void NativeTessCallback(GLUtesselator tess, int which, TessErrorCallback fn);
        [DllImport(GluLib, EntryPoint = "gluTessBeginPolygon")]
        static extern void NativeTessBeginPolygon(GLUtesselator tess, IntPtr data);
        [DllImport(GluLib, EntryPoint = "gluTessBeginContour")]
        static extern void NativeTessBeginContour(GLUtesselator tess);
        [DllImport(GluLib, EntryPoint = "gluTessVertex")]
        static extern void NativeTessVertex(GLUtesselator tess, IntPtr location, IntPtr data);
        [DllImport(GluLib, EntryPoint = "gluTessEndContour")]
        static extern void NativeTessEndContour(GLUtesselator tess);
        [DllImport(GluLib, EntryPoint = "gluTessEndPolygon")]
        static extern void NativeTessEndPolygon(GLUtesselator tess);
        [DllImport(GluLib, EntryPoint = "gluErrorString")]
        static extern IntPtr NativeErrorString(int errorCode);

        public static GLUtesselator gluNewTess() { return NativeNewTess(); }

        public static void gluDeleteTess(GLUtesselator tess)
        {
            NativeDeleteTess(tess);
            TessData d;
            lock (tessData)
            {
                if (tessData.TryGetValue(tess.Handle, out d))
                    tessData.Remove(tess.Handle);
            }
            if (d != null)
                foreach (IntPtr p in d.Blocks)
                    Marshal.FreeHGlobal(p);
        }

        public static void gluTessCallback(GLUtesselator tess, int which, TessBeginCallback func)
        {
            DataOf(tess).Callbacks.Add(func);
            NativeTessCallback(tess, which, func);
        }

        public static void gluTessCallback(GLUtesselator tess, int which, TessEndCallback func)
        {
            DataOf(tess).Callbacks.Add(func);
            NativeTessCallback(tess, which, func);
        }

        public static void gluTessCallback(GLUtesselator tess, int which, TessErrorCallback func)
        {
            DataOf(tess).Callbacks.Add(func);
            NativeTessCallback(tess, which, func);
        }

        public static void gluTessBeginPolygon(GLUtesselator tess, IntPtr data) { NativeTessBeginPolygon(tess, data); }
        public static void gluTessBeginContour(GLUtesselator tess) { NativeTessBeginContour(tess); }
        public static void gluTessEndContour(GLUtesselator tess) { NativeTessEndContour(tess); }
        public static void gluTessEndPolygon(GLUtesselator tess) { NativeTessEndPolygon(tess); }

        /// <summary>GLU keeps both pointers until the polygon ends, so both arrays are copied to
        /// unmanaged memory that lives until gluDeleteTess.</summary>
        public static void gluTessVertex(GLUtesselator tess, double[] location, double[] data)
        {
            TessData d = DataOf(tess);
            IntPtr loc = Copy(location, d);
            IntPtr dat = object.ReferenceEquals(location, data) ? loc : Copy(data, d);
            NativeTessVertex(tess, loc, dat);
        }

        static IntPtr Copy(double[] values, TessData d)
        {
            IntPtr p = Marshal.AllocHGlobal(values.Length * sizeof(double));
            Marshal.Copy(values, 0, p, values.Length);
            d.Blocks.Add(p);
            return p;
        }

        public static string gluErrorString(int errorCode)
        {
            IntPtr p = NativeErrorString(errorCode);
            return p == IntPtr.Zero ? "GLU error " + errorCode : Marshal.PtrToStringAnsi(p);
        }

        /// <summary>No texture is drawn: nothing is built.</summary>
        public static int gluBuild2DMipmaps(int target, int internalFormat, int width, int height, int format, int type, object data)
        {
            // Returns 0, GLU's success code, without building anything and ignoring every
            // argument; the real gluBuild2DMipmaps scales the image and loads each mipmap level
            // into the bound texture.
            return 0;
        }

        public static void gluPerspective(double fovy, double aspect, double zNear, double zFar)
        {
            double f = 1.0 / Math.Tan(fovy * Math.PI / 360.0);
            double[] m = new double[16];
            m[0] = f / aspect;
            m[5] = f;
            m[10] = (zFar + zNear) / (zNear - zFar);
            m[11] = -1;
            m[14] = 2 * zFar * zNear / (zNear - zFar);
            Gl.MultTop(m);
        }

        public static void gluLookAt(double eyeX, double eyeY, double eyeZ, double centerX, double centerY, double centerZ,
            double upX, double upY, double upZ)
        {
            double fx = centerX - eyeX, fy = centerY - eyeY, fz = centerZ - eyeZ;
            double fl = Math.Sqrt(fx * fx + fy * fy + fz * fz);
            if (fl > 0) { fx /= fl; fy /= fl; fz /= fl; }
            // s = f x up, u = s x f
            double sx = fy * upZ - fz * upY, sy = fz * upX - fx * upZ, sz = fx * upY - fy * upX;
            double sl = Math.Sqrt(sx * sx + sy * sy + sz * sz);
            if (sl > 0) { sx /= sl; sy /= sl; sz /= sl; }
            double ux = sy * fz - sz * fy, uy = sz * fx - sx * fz, uz = sx * fy - sy * fx;
            double[] m = { sx, ux, -fx, 0, sy, uy, -fy, 0, sz, uz, -fz, 0, 0, 0, 0, 1 };
            Gl.MultTop(m);
            Gl.glTranslated(-eyeX, -eyeY, -eyeZ);
        }
    }
}
