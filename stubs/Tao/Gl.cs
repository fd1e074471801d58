// stand-in: Tao.OpenGl.Gl, the OpenGL binding. No OpenGL context is had under Mono here, so this
// stand-in draws nothing: it keeps the state the callers read back (matrix stacks, generated names,
// limits, shader status) so the scene code runs and a view shows an empty canvas.
using System;
using System.Collections.Generic;
using System.Text;

namespace Tao.OpenGl
{
    public static class Gl
    {
        public const int GL_FALSE = 0;
        public const int GL_TRUE = 1;
        public const int GL_NONE = 0;
        public const int GL_ONE = 1;
        public const int GL_LINES = 0x0001;
        public const int GL_TRIANGLES = 0x0004;
        public const int GL_TRIANGLE_STRIP = 0x0005;
        public const int GL_TRIANGLE_FAN = 0x0006;
        public const int GL_QUADS = 0x0007;
        public const int GL_POLYGON_BIT = 0x00000008;
        public const int GL_DEPTH_BUFFER_BIT = 0x0100;
        public const int GL_LESS = 0x0201;
        public const int GL_EQUAL = 0x0202;
        public const int GL_LEQUAL = 0x0203;
        public const int GL_ALWAYS = 0x0207;
        public const int GL_SRC_ALPHA = 0x0302;
        public const int GL_ONE_MINUS_SRC_ALPHA = 0x0303;
        public const int GL_FRONT = 0x0404;
        public const int GL_BACK = 0x0405;
        public const int GL_FRONT_AND_BACK = 0x0408;
        public const int GL_STENCIL_BUFFER_BIT = 0x0400;
        public const int GL_VIEWPORT_BIT = 0x00000800;
        public const int GL_LINE_SMOOTH = 0x0B20;
        public const int GL_POLYGON_SMOOTH = 0x0B41;
        public const int GL_CULL_FACE = 0x0B44;
        public const int GL_LIGHTING = 0x0B50;
        public const int GL_LIGHT_MODEL_TWO_SIDE = 0x0B52;
        public const int GL_LIGHT_MODEL_AMBIENT = 0x0B53;
        public const int GL_DEPTH_TEST = 0x0B71;
        public const int GL_DEPTH_WRITEMASK = 0x0B72;
        public const int GL_STENCIL_TEST = 0x0B90;
        public const int GL_NORMALIZE = 0x0BA1;
        public const int GL_MODELVIEW_MATRIX = 0x0BA6;
        public const int GL_PROJECTION_MATRIX = 0x0BA7;
        public const int GL_BLEND = 0x0BE2;
        public const int GL_PERSPECTIVE_CORRECTION_HINT = 0x0C50;
        public const int GL_LINE_SMOOTH_HINT = 0x0C52;
        public const int GL_TEXTURE_GEN_S = 0x0C60;
        public const int GL_TEXTURE_GEN_T = 0x0C61;
        public const int GL_MAX_LIGHTS = 0x0D31;
        public const int GL_MAX_TEXTURE_SIZE = 0x0D33;
        public const int GL_MAX_MODELVIEW_STACK_DEPTH = 0x0D36;
        public const int GL_MAX_PROJECTION_STACK_DEPTH = 0x0D38;
        public const int GL_MAX_TEXTURE_STACK_DEPTH = 0x0D39;
        public const int GL_STENCIL_BITS = 0x0D57;
        public const int GL_TEXTURE_2D = 0x0DE1;
        public const int GL_NICEST = 0x1102;
        public const int GL_AMBIENT = 0x1200;
        public const int GL_DIFFUSE = 0x1201;
        public const int GL_SPECULAR = 0x1202;
        public const int GL_POSITION = 0x1203;
        public const int GL_SPOT_DIRECTION = 0x1204;
        public const int GL_SPOT_EXPONENT = 0x1205;
        public const int GL_SPOT_CUTOFF = 0x1206;
        public const int GL_CONSTANT_ATTENUATION = 0x1207;
        public const int GL_LINEAR_ATTENUATION = 0x1208;
        public const int GL_QUADRATIC_ATTENUATION = 0x1209;
        public const int GL_UNSIGNED_BYTE = 0x1401;
        public const int GL_UNSIGNED_INT = 0x1405;
        public const int GL_FLOAT = 0x1406;
        public const int GL_DOUBLE = 0x140A;
        public const int GL_EMISSION = 0x1600;
        public const int GL_SHININESS = 0x1601;
        public const int GL_MODELVIEW = 0x1700;
        public const int GL_PROJECTION = 0x1701;
        public const int GL_TEXTURE = 0x1702;
        public const int GL_DEPTH_COMPONENT = 0x1902;
        public const int GL_RGBA = 0x1908;
        public const int GL_LINE = 0x1B01;
        public const int GL_FILL = 0x1B02;
        public const int GL_FLAT = 0x1D00;
        public const int GL_SMOOTH = 0x1D01;
        public const int GL_KEEP = 0x1E00;
        public const int GL_VENDOR = 0x1F00;
        public const int GL_RENDERER = 0x1F01;
        public const int GL_VERSION = 0x1F02;
        public const int GL_EXTENSIONS = 0x1F03;
        public const int GL_S = 0x2000;
        public const int GL_T = 0x2001;
        public const int GL_EYE_LINEAR = 0x2400;
        public const int GL_OBJECT_LINEAR = 0x2401;
        public const int GL_SPHERE_MAP = 0x2402;
        public const int GL_TEXTURE_GEN_MODE = 0x2500;
        public const int GL_NEAREST = 0x2600;
        public const int GL_LINEAR = 0x2601;
        public const int GL_LINEAR_MIPMAP_LINEAR = 0x2703;
        public const int GL_TEXTURE_MAG_FILTER = 0x2800;
        public const int GL_TEXTURE_MIN_FILTER = 0x2801;
        public const int GL_TEXTURE_WRAP_S = 0x2802;
        public const int GL_TEXTURE_WRAP_T = 0x2803;
        public const int GL_REPEAT = 0x2901;
        public const int GL_COLOR_BUFFER_BIT = 0x4000;
        public const int GL_LIGHT0 = 0x4000;
        public const int GL_LIST_BIT = 0x00020000;
        public const int GL_POLYGON_OFFSET_FILL = 0x8037;
        public const int GL_INTENSITY = 0x8049;
        public const int GL_RGBA8 = 0x8058;
        public const int GL_VERTEX_ARRAY = 0x8074;
        public const int GL_NORMAL_ARRAY = 0x8075;
        public const int GL_TEXTURE_COORD_ARRAY = 0x8078;
        public const int GL_BGRA_EXT = 0x80E1;
        public const int GL_CLAMP_TO_EDGE = 0x812F;
        public const int GL_DEPTH_COMPONENT16 = 0x81A5;
        public const int GL_DEPTH_COMPONENT24 = 0x81A6;
        public const int GL_DEPTH_COMPONENT32 = 0x81A7;
        public const int GL_LIGHT_MODEL_COLOR_CONTROL = 0x81F8;
        public const int GL_SINGLE_COLOR = 0x81F9;
        public const int GL_SEPARATE_SPECULAR_COLOR = 0x81FA;
        public const int GL_TEXTURE0 = 0x84C0;
        public const int GL_TEXTURE0_ARB = 0x84C0;
        public const int GL_TEXTURE1_ARB = 0x84C1;
        public const int GL_TEXTURE2_ARB = 0x84C2;
        public const int GL_INCR_WRAP_EXT = 0x8507;
        public const int GL_DECR_WRAP_EXT = 0x8508;
        public const int GL_TEXTURE_CUBE_MAP = 0x8513;
        public const int GL_TEXTURE_CUBE_MAP_POSITIVE_X = 0x8515;
        public const int GL_TEXTURE_CUBE_MAP_NEGATIVE_X = 0x8516;
        public const int GL_TEXTURE_CUBE_MAP_POSITIVE_Y = 0x8517;
        public const int GL_TEXTURE_CUBE_MAP_NEGATIVE_Y = 0x8518;
        public const int GL_TEXTURE_CUBE_MAP_POSITIVE_Z = 0x8519;
        public const int GL_TEXTURE_CUBE_MAP_NEGATIVE_Z = 0x851A;
        public const int GL_DEPTH_TEXTURE_MODE = 0x884B;
        public const int GL_TEXTURE_COMPARE_MODE = 0x884C;
        public const int GL_TEXTURE_COMPARE_FUNC = 0x884D;
        public const int GL_COMPARE_R_TO_TEXTURE = 0x884E;
        public const int GL_ARRAY_BUFFER_ARB = 0x8892;
        public const int GL_ELEMENT_ARRAY_BUFFER_ARB = 0x8893;
        public const int GL_STATIC_DRAW_ARB = 0x88E4;
        public const int GL_FRAGMENT_SHADER = 0x8B30;
        public const int GL_VERTEX_SHADER = 0x8B31;
        public const int GL_COMPILE_STATUS = 0x8B81;
        public const int GL_LINK_STATUS = 0x8B82;
        public const int GL_INFO_LOG_LENGTH = 0x8B84;
        public const int GL_FRAMEBUFFER_COMPLETE_EXT = 0x8CD5;
        public const int GL_FRAMEBUFFER_INCOMPLETE_ATTACHMENT_EXT = 0x8CD6;
        public const int GL_FRAMEBUFFER_INCOMPLETE_MISSING_ATTACHMENT_EXT = 0x8CD7;
        public const int GL_FRAMEBUFFER_INCOMPLETE_DIMENSIONS_EXT = 0x8CD9;
        public const int GL_FRAMEBUFFER_INCOMPLETE_FORMATS_EXT = 0x8CDA;
        public const int GL_FRAMEBUFFER_INCOMPLETE_DRAW_BUFFER_EXT = 0x8CDB;
        public const int GL_FRAMEBUFFER_INCOMPLETE_READ_BUFFER_EXT = 0x8CDC;
        public const int GL_FRAMEBUFFER_UNSUPPORTED_EXT = 0x8CDD;
        public const int GL_COLOR_ATTACHMENT0_EXT = 0x8CE0;
        public const int GL_DEPTH_ATTACHMENT_EXT = 0x8D00;
        public const int GL_FRAMEBUFFER_EXT = 0x8D40;
        public const int GL_RENDERBUFFER_EXT = 0x8D41;

        // ---- state the callers read back ----
        const int StackDepth = 32;
        static int matrixMode = GL_MODELVIEW;
        static readonly Dictionary<int, Stack<double[]>> stacks = new Dictionary<int, Stack<double[]>>();
        static int nextName = 1;
        static readonly Dictionary<int, int> shaderTypes = new Dictionary<int, int>();

        static Stack<double[]> Current
        {
            get
            {
                Stack<double[]> s;
                if (!stacks.TryGetValue(matrixMode, out s))
                {
                    s = new Stack<double[]>();
                    s.Push(Identity());
                    stacks[matrixMode] = s;
                }
                return s;
            }
        }

        static Stack<double[]> StackOf(int mode)
        {
            int keep = matrixMode;
            matrixMode = mode;
            Stack<double[]> s = Current;
            matrixMode = keep;
            return s;
        }

        static double[] Identity()
        {
            return new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
        }

        /// <summary>Top = top * m (column-major, as OpenGL).</summary>
        internal static void MultTop(double[] m)
        {
            double[] a = Current.Pop();
            double[] r = new double[16];
            for (int c = 0; c < 4; c++)
                for (int row = 0; row < 4; row++)
                {
                    double v = 0;
                    for (int k = 0; k < 4; k++)
                        v += a[k * 4 + row] * m[c * 4 + k];
                    r[c * 4 + row] = v;
                }
            Current.Push(r);
        }

        static int NewName()
        {
            return nextName++;
        }

        static void GenNames(int n, int[] names)
        {
            if (names == null) return;
            for (int i = 0; i < n && i < names.Length; i++)
                names[i] = NewName();
        }

        // ---- matrices ----
        public static void glMatrixMode(int mode) { matrixMode = mode; }
        public static void glLoadIdentity() { Current.Pop(); Current.Push(Identity()); }
        public static void glLoadMatrixd(double[] m) { Current.Pop(); Current.Push((double[])m.Clone()); }
        public static void glMultMatrixd(double[] m) { MultTop(m); }
        public static void glPushMatrix()
        {
            if (Current.Count < StackDepth) Current.Push((double[])Current.Peek().Clone());
        }
        public static void glPopMatrix()
        {
            if (Current.Count > 1) Current.Pop();
        }
        public static void glTranslated(double x, double y, double z)
        {
            double[] m = Identity();
            m[12] = x; m[13] = y; m[14] = z;
            MultTop(m);
        }
        public static void glScaled(double x, double y, double z)
        {
            double[] m = Identity();
            m[0] = x; m[5] = y; m[10] = z;
            MultTop(m);
        }
        public static void glOrtho(double left, double right, double bottom, double top, double zNear, double zFar)
        {
            double[] m = Identity();
            m[0] = 2 / (right - left);
            m[5] = 2 / (top - bottom);
            m[10] = -2 / (zFar - zNear);
            m[12] = -(right + left) / (right - left);
            m[13] = -(top + bottom) / (top - bottom);
            m[14] = -(zFar + zNear) / (zFar - zNear);
            MultTop(m);
        }
        /// <summary>
        /// Only the model-view and projection matrices are filled, from this stub's own stacks. For
        /// any other name the caller's array is left untouched, whereas OpenGL writes the queried
        /// state.
        /// </summary>
        public static void glGetDoublev(int pname, double[] values)
        {
            double[] m = null;
            if (pname == GL_MODELVIEW_MATRIX) m = StackOf(GL_MODELVIEW).Peek();
            else if (pname == GL_PROJECTION_MATRIX) m = StackOf(GL_PROJECTION).Peek();
            if (m != null) Array.Copy(m, values, Math.Min(16, values.Length));
        }
        /// <summary>
        /// The limits are fixed numbers, and any name not listed gives 0, whereas OpenGL reports
        /// what the driver supports.
        /// </summary>
        public static void glGetIntegerv(int pname, int[] values)
        {
            int v = 0;
            switch (pname)
            {
                case GL_MAX_LIGHTS: v = 8; break;
                case GL_MAX_TEXTURE_SIZE: v = 4096; break;
                case GL_MAX_MODELVIEW_STACK_DEPTH: v = StackDepth; break;
                case GL_MAX_PROJECTION_STACK_DEPTH: v = StackDepth; break;
                case GL_MAX_TEXTURE_STACK_DEPTH: v = StackDepth; break;
                case GL_STENCIL_BITS: v = 8; break;
            }
            values[0] = v;
        }
        /// <summary>
        /// These are fixed strings rather than the driver's. GL_EXTENSIONS gives an empty string,
        /// so no extension shows up in the list.
        /// </summary>
        public static string glGetString(int name)
        {
            switch (name)
            {
                case GL_VENDOR: return "stand-in";
                case GL_RENDERER: return "no renderer (stand-in)";
                case GL_VERSION: return "1.1";
                default: return "";
            }
        }
        /// <summary>No extension is had without a context.</summary>
        public static bool IsExtensionSupported(string extension) { return false; }
        /// <summary>No entry point is had without a context.</summary>
        public static bool ReloadFunction(string name) { return false; }

        // ---- names ----
        public static void glGenTextures(int n, int[] textures) { GenNames(n, textures); }
        /// <summary>
        /// Deleting frees nothing here, and names are never handed out again, whereas OpenGL may
        /// reuse deleted names.
        /// </summary>
        public static void glDeleteTextures(int n, int[] textures) { }
        public static void glGenBuffersARB(int n, int[] buffers) { GenNames(n, buffers); }
        public static void glDeleteBuffersARB(int n, int[] buffers) { }
        public static void glGenFramebuffersEXT(int n, int[] ids) { GenNames(n, ids); }
        public static void glDeleteFramebuffersEXT(int n, int[] ids) { }
        public static void glGenRenderbuffersEXT(int n, int[] ids) { GenNames(n, ids); }
        public static void glDeleteRenderbuffersEXT(int n, int[] ids) { }
        /// <summary>
        /// Display lists share one counter with textures, buffers, framebuffers, shaders and
        /// programs, whereas OpenGL keeps each kind in its own namespace. With the counter at 5,
        /// glGenLists(3) returns 5 and moves the counter to 8. A range of 0 returns the counter
        /// without moving it, whereas OpenGL returns 0 for a range of 0.
        /// </summary>
        public static int glGenLists(int range) { int first = nextName; nextName += range; return first; }
        public static void glDeleteLists(int list, int range) { }
        /// <summary>Nothing can be attached without a context: no framebuffer is complete.</summary>
        public static int glCheckFramebufferStatusEXT(int target) { return GL_FRAMEBUFFER_UNSUPPORTED_EXT; }

        // ---- shaders: without a context nothing compiles ----
        public static int glCreateShader(int type) { int n = NewName(); shaderTypes[n] = type; return n; }
        public static int glCreateProgram() { return NewName(); }
        public static void glShaderSource(int shader, int count, string[] strings, int[] lengths) { }
        public static void glCompileShader(int shader) { }
        public static void glAttachShader(int program, int shader) { }
        public static void glLinkProgram(int program) { }
        public static void glDeleteShader(int shader) { shaderTypes.Remove(shader); }
        public static void glDeleteProgram(int program) { }
        public static void glUseProgram(int program) { }
        /// <summary>
        /// Compile status is always GL_FALSE here, and every other query, the info log length
        /// included, gives 0, whereas OpenGL reports the shader's real state.
        /// </summary>
        public static void glGetShaderiv(int shader, int pname, int[] values) { values[0] = pname == GL_COMPILE_STATUS ? GL_FALSE : 0; }
        public static void glGetProgramiv(int program, int pname, int[] values) { values[0] = pname == GL_LINK_STATUS ? GL_FALSE : 0; }
        /// <summary>
        /// The log text is never written and only the length is set to 0, whereas OpenGL copies the
        /// compiler's or linker's messages.
        /// </summary>
        public static void glGetShaderInfoLog(int shader, int bufSize, int[] length, StringBuilder infoLog) { if (length != null) length[0] = 0; }
        public static void glGetProgramInfoLog(int program, int bufSize, int[] length, StringBuilder infoLog) { if (length != null) length[0] = 0; }
        public static int glGetUniformLocation(int program, string name) { return -1; }
        public static int glGetAttribLocation(int program, string name) { return -1; }
        public static void glUniform1f(int location, float v0) { }
        public static void glUniform1i(int location, int v0) { }
        public static void glUniform2f(int location, float v0, float v1) { }
        public static void glUniform3f(int location, float v0, float v1, float v2) { }
        public static void glUniform4f(int location, float v0, float v1, float v2, float v3) { }
        public static void glEnableVertexAttribArray(int index) { }
        public static void glDisableVertexAttribArray(int index) { }
        public static void glVertexAttribPointer(int index, int size, int type, int normalized, int stride, object pointer) { }

        // ---- drawing: nothing is drawn ----
        public static void glBegin(int mode) { }
        public static void glEnd() { }
        public static void glVertex3d(double x, double y, double z) { }
        public static void glVertex4d(double x, double y, double z, double w) { }
        public static void glNormal3d(double x, double y, double z) { }
        public static void glTexCoord2d(double s, double t) { }
        public static void glColor3d(double r, double g, double b) { }
        public static void glColor4d(double r, double g, double b, double a) { }
        public static void glClear(int mask) { }
        public static void glClearColor(float r, float g, float b, float a) { }
        public static void glClearDepth(double depth) { }
        public static void glClearStencil(int s) { }
        public static void glEnable(int cap) { }
        public static void glDisable(int cap) { }
        public static void glEnableClientState(int array) { }
        public static void glDisableClientState(int array) { }
        public static void glBlendFunc(int sfactor, int dfactor) { }
        public static void glCullFace(int mode) { }
        public static void glDepthFunc(int func) { }
        public static void glDepthMask(int flag) { }
        public static void glColorMask(int r, int g, int b, int a) { }
        public static void glStencilFunc(int func, int reference, int mask) { }
        public static void glStencilMask(int mask) { }
        public static void glStencilOp(int fail, int zfail, int zpass) { }
        public static void glShadeModel(int mode) { }
        public static void glHint(int target, int mode) { }
        public static void glPolygonMode(int face, int mode) { }
        public static void glPolygonOffset(float factor, float units) { }
        public static void glLineWidth(float width) { }
        public static void glPushAttrib(int mask) { }
        public static void glPopAttrib() { }
        public static void glViewport(int x, int y, int width, int height) { }
        public static void glDrawBuffer(int mode) { }
        public static void glReadBuffer(int mode) { }
        /// <summary>
        /// The caller's pixel buffer is left as it was, whereas OpenGL fills it from the frame
        /// buffer.
        /// </summary>
        public static void glReadPixels(int x, int y, int width, int height, int format, int type, object pixels) { }
        public static void glLightf(int light, int pname, float param) { }
        public static void glLightfv(int light, int pname, float[] param) { }
        public static void glLightModeli(int pname, int param) { }
        public static void glLightModelfv(int pname, float[] param) { }
        public static void glMaterialf(int face, int pname, float param) { }
        public static void glMaterialfv(int face, int pname, float[] param) { }
        public static void glActiveTextureARB(int texture) { }
        public static void glBindTexture(int target, int texture) { }
        public static void glTexParameteri(int target, int pname, int param) { }
        public static void glTexParameterf(int target, int pname, float param) { }
        public static void glTexGeni(int coord, int pname, int param) { }
        public static void glTexImage2D(int target, int level, int internalformat, int width, int height, int border, int format, int type, object pixels) { }
        public static void glTexImage2D(int target, int level, int internalformat, int width, int height, int border, int format, int type, IntPtr pixels) { }
        public static void glBindBufferARB(int target, int buffer) { }
        public static void glBufferDataARB(int target, IntPtr size, object data, int usage) { }
        public static void glBindFramebufferEXT(int target, int framebuffer) { }
        public static void glBindRenderbufferEXT(int target, int renderbuffer) { }
        public static void glRenderbufferStorageEXT(int target, int internalformat, int width, int height) { }
        public static void glFramebufferRenderbufferEXT(int target, int attachment, int renderbuffertarget, int renderbuffer) { }
        public static void glFramebufferTexture2DEXT(int target, int attachment, int textarget, int texture, int level) { }
        public static void glVertexPointer(int size, int type, int stride, object pointer) { }
        public static void glVertexPointer(int size, int type, int stride, IntPtr pointer) { }
        public static void glNormalPointer(int type, int stride, object pointer) { }
        public static void glNormalPointer(int type, int stride, IntPtr pointer) { }
        public static void glTexCoordPointer(int size, int type, int stride, object pointer) { }
        public static void glTexCoordPointer(int size, int type, int stride, IntPtr pointer) { }
        public static void glDrawArrays(int mode, int first, int count) { }
        public static void glDrawElements(int mode, int count, int type, object indices) { }
        public static void glDrawElements(int mode, int count, int type, IntPtr indices) { }
        public static void glListBase(int listBase) { }
        public static void glCallLists(int n, int type, object lists) { }
    }
}
