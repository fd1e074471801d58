/*
 * Owns the OpenGL objects of the renderer and draws the full-screen background passes with them.
 * Shader programs are built lazily: GetProgram calls BuildProgram only while its program field is
 * negative, and BuildProgram compiles a shader only while its field is negative before LinkProgram
 * joins the pair, so a shader compiled once is reused by every program that passes the same field.
 * Each background drawer picks a program, sets uniforms through the SetUniform overloads and
 * stretches the cached unit quad across a temporary orthographic projection, then restores
 * matrices, depth writes and culling. DisposeGLResources deletes the listed programs and shaders,
 * resets their fields to -1, and releases the quad, the white texture and the framebuffer objects
 * that CreateShadowFramebuffer creates.
 */
using System;
using System.Collections.Generic;
using Tao.OpenGl;
using Brivelin.MeltaBex;
using Brivelin.MeltaBex.Renderer;
using Brivelin.CyMath;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

namespace A
{
    internal partial class OpenGLRenderer : RendererBase
    {
        /// <summary>
        /// Sweeps only once every M calls, because ft counts calls and resets to 0 when it reaches
        /// M; with M = 3, calls one and two return early and the third sweeps. An entry whose H
        /// lies more than 200 below WR has each non-negative id in L, M, P and T deleted, its ri
        /// cleared, and is dropped from the dictionary.
        /// </summary>
        private void ReleaseUnusedBuffers()
        {
            // A null or empty dictionary returns before ft is advanced, so calls made while it is
            // empty do not count towards the next sweep.
            if (L == null || L.Count <= 0) return;
            ft++;
            if (ft < M) return;
            ft = 0;
            // Expired keys are gathered and removed after the loop, because removing from a
            // Dictionary while enumerating it throws InvalidOperationException; the list is
            // allocated only once something expires.
            List<Guid> expired = null;
            foreach (KeyValuePair<Guid, OpenGLRenderer.KC> pair in L)
            {
                OpenGLRenderer.KC entry = pair.Value;
                if (entry == null) continue;
                // With WR = 500, an entry with H = 300 differs by 200 and is kept, while H = 299
                // differs by 201 and is released.
                if (WR - entry.H <= 200) continue;
                // A negative id means that slot holds no buffer; each id is deleted through a
                // one-element array because glDeleteBuffersARB takes an array.
                if (entry.L >= 0)
                {
                    int[] ids = new int[1] { entry.L };
                    Gl.glDeleteBuffersARB(1, ids);
                }
                if (entry.M >= 0) 
                {
                    int[] ids = new int[1] { entry.M };
                    Gl.glDeleteBuffersARB(1, ids);
                }
                if (entry.P >= 0)
                {
                    int[] ids = new int[1] { entry.P };
                    Gl.glDeleteBuffersARB(1, ids);
                }
                if (entry.T >= 0)
                {
                    int[] ids = new int[1] { entry.T };
                    Gl.glDeleteBuffersARB(1, ids);
                }
                entry.ri = null;
                if (expired == null) expired = new List<Guid>();
                expired.Add(pair.Key);
            }
            if (expired != null)
            {
                foreach (Guid key in expired)
                    L.Remove(key);
            }
        }

        /// <summary>
        /// Built on first use as one face over the corners of the unit square, each vertex's last
        /// two arguments repeating its first two, so scaling by a width and height turns it into a
        /// rectangle of that size; every background drawer relies on this unit size.
        /// </summary>
        private IDisplayList UnitQuad
        {
            get
            {
                if (fx == null)
                {
                    fx = SceneManager.CreateGeometryNode();
                    fx.AddVertex(0, 0, 0, 0, 0);
                    fx.AddVertex(1, 0, 0, 1, 0);
                    fx.AddVertex(1, 1, 0, 1, 1);
                    fx.AddVertex(0, 1, 0, 0, 1);
                    fx.AddFace();
                }
                return fx.DisplayList;
            }
        }

        /// <summary>
        /// Created once as a 32 by 32 texture cleared to 0xffffffff, every bit set; ReferenceCount
        /// is raised here so the texture holds its own reference, which DisposeGLResources gives
        /// back.
        /// </summary>
        private ITexture WhiteTexture
        {
            get
            {
                if (fz == null)
                {
                    fz = SceneManager.CreateTexture("FTA");
                    fz.CreateNew(32, 32);
                    fz.Clear(0xffffffff);
                    fz.Name = "LDpaleBuddy";
                    fz.ReferenceCount++;
                }
                return fz;
            }
        }

        /// <summary>
        /// After this each program and shader field holds -1, so the lazy builders create fresh
        /// objects if drawing happens again.
        /// </summary>
        private void DisposeGLResources()
        {
            DeleteProgram(ref DB);
            DeleteProgram(ref WB);
            DeleteProgram(ref KB);
            DeleteProgram(ref GB);
            DeleteProgram(ref YB);
            DeleteProgram(ref PR);
            DeleteProgram(ref TR);
            DeleteProgram(ref JR);
            DeleteProgram(ref MR);
            DeleteProgram(ref OB);
            DeleteProgram(ref IB);
            DeleteProgram(ref NB);
            DeleteProgram(ref XB);
            DeleteProgram(ref EB);
            DeleteProgram(ref VB);
            DeleteProgram(ref FB);
            DeleteProgram(ref SB);
            DeleteProgram(ref ZR);
            DeleteProgram(ref BR);
            DeleteProgram(ref LR);
            DeleteProgram(ref RR);
            DeleteProgram(ref AR);
            DeleteProgram(ref HR);
            DeleteShader(ref gf);
            DeleteShader(ref gh);
            DeleteShader(ref WL);
            DeleteShader(ref DL);
            DeleteShader(ref gj);
            DeleteShader(ref gn);
            DeleteShader(ref gl);
            DeleteShader(ref gp);
            DeleteShader(ref gr);
            DeleteShader(ref PL);
            DeleteShader(ref gt);
            DeleteShader(ref TL);
            DeleteShader(ref AL);
            DeleteShader(ref QL);
            DeleteShader(ref HL);
            DeleteShader(ref UL);
            DeleteShader(ref KL);
            DeleteShader(ref CL);
            DeleteShader(ref GL);
            DeleteShader(ref YL);
            DeleteShader(ref OL);
            DeleteShader(ref NL);
            DeleteShader(ref AB);
            DeleteShader(ref HB);
            DeleteShader(ref XL);
            DeleteShader(ref IL);
            DeleteShader(ref EL);
            DeleteShader(ref FL);
            DeleteShader(ref VL);
            DeleteShader(ref SL);
            DeleteShader(ref ZB);
            DeleteShader(ref BB);
            DeleteShader(ref LB);
            DeleteShader(ref RB);
            DeleteShader(ref JB);
            DeleteShader(ref PB);
            DeleteShader(ref MB);
            DeleteShader(ref TB);
            DeleteShader(ref QB);
            DeleteShader(ref UB);
            
            // Clearing fx and fz lets UnitQuad and WhiteTexture rebuild them on their next use.
            Brivelin.MeltaBex.Public.SceneManager.DisposeSceneNode(fx);
            fx = null;
            if (fz != null) fz.ReferenceCount--;
            fz = null;
            OpenGLProperties.DeleteFBO(ref gc, ref gb, ref ga);
            // ge is deleted only when non-negative and then set to -1, so a second call deletes
            // nothing.
            if (ge >= 0)
            {
                int[] ids = new int[1] { ge };
                Gl.glDeleteTextures(1, ids);
                ge = -1;
            }            
        }

        /// <summary>
        /// A negative id means nothing was created; the field is always left at -1, so repeated
        /// calls are harmless. DeleteProgram below keeps the same rule.
        /// </summary>
        private void DeleteShader(ref int shader)
        {
            if (shader >= 0)
                Gl.glDeleteShader(shader);
            shader = -1;
        }

        private void DeleteProgram(ref int program)
        {
            if (program >= 0)
                Gl.glDeleteProgram(program);
            program = -1;
        }

        /// <summary>
        /// GL_INFO_LOG_LENGTH counts the terminating null and is 0 when there is no log, so a
        /// length of 1 or less means an empty log and a fixed text is reported instead; otherwise
        /// the log is read into a buffer a little larger than that length and passed to H with the
        /// context.
        /// </summary>
        private void LogShaderInfo(int shader, string context)
        {
            int[] length = new int[1] { 0 };
            Gl.glGetShaderiv(shader, Gl.GL_INFO_LOG_LENGTH, length);
            if (length[0] > 1)
            {
                System.Text.StringBuilder log = new System.Text.StringBuilder(length[0] + 0x00000002);
                Gl.glGetShaderInfoLog(shader, length[0] + 0x00000001, (int[])null, log);
                H(context, log.ToString());
            }
            else H(context, "EArrlHg");
        }

        private void LogProgramInfo(int program, string context)
        {
            int[] length = new int[1] { 0 };
            Gl.glGetProgramiv(program, Gl.GL_INFO_LOG_LENGTH, length);
            if (length[0] > 1)
            {
                System.Text.StringBuilder log = new System.Text.StringBuilder(length[0] + 0x00000002);
                Gl.glGetProgramInfoLog(program, length[0] + 0x00000001, (int[])null, log);
                H(context, log.ToString());
            }
            else H(context, "DAvHrLe");
        }

        /// <summary>
        /// Returns the new shader id, or -1 when glCompileShader throws or the compile status reads
        /// 0; both failures log the info log first. The null length array tells GL the single
        /// source string is null-terminated.
        /// </summary>
        private int CompileShader(int type, string source)
        {
            string[] sources = new string[1] { source };
            int shader = Gl.glCreateShader(type);
            Gl.glShaderSource(shader, 0x00000001, sources, (int[])null);
            try
            {
                Gl.glCompileShader(shader);
            }
            catch
            {
                LogShaderInfo(shader, "FurOMlK");
                return -1;
            }
            int[] status = new int[1] { 0 };
            Gl.glGetShaderiv(shader, Gl.GL_COMPILE_STATUS, status);
            if (status[0] == 0)
            {
                LogShaderInfo(shader, "FurOMlK");
                return -1;
            }
            return shader;
        }

        /// <summary>
        /// On a zero link status the log is written and the program is deleted before returning -1;
        /// the shaders stay with the caller's fields in either case.
        /// </summary>
        private int LinkProgram(int vertexShader, int fragmentShader)
        {
            int program = Gl.glCreateProgram();
            Gl.glAttachShader(program, vertexShader);
            Gl.glAttachShader(program, fragmentShader);
            Gl.glLinkProgram(program);
            int[] status = new int[1] { 0 };
            Gl.glGetProgramiv(program, Gl.GL_LINK_STATUS, status);
            if (status[0] == 0)
            {
                LogProgramInfo(program, "FurHilk");
                Gl.glDeleteProgram(program);
                return -1;
            }
            return program;
        }

        /// <summary>
        /// Shader ids pass by ref and are compiled only while negative, then stored back; the
        /// stretched, centered and tiled drawers all pass gh and OL, so those shaders compile once.
        /// If the vertex shader compiles and the fragment shader fails, the vertex id stays stored
        /// and -1 is returned.
        /// </summary>
        private int BuildProgram(string vertexSource, string fragmentSource, ref int vertexShader, ref int fragmentShader)
        {
            if (vertexShader < 0)
            {
                vertexShader = CompileShader(Gl.GL_VERTEX_SHADER, vertexSource);
                if (vertexShader < 0) return -1;
            }
            if (fragmentShader < 0)
            {
                fragmentShader = CompileShader(Gl.GL_FRAGMENT_SHADER, fragmentSource);
                if (fragmentShader < 0) return -1;
            }
            int program = LinkProgram(vertexShader, fragmentShader);
            if (program < 0) return -1;
            return program;
        }

        /// <summary>
        /// A failed build stores -1 in the program field before throwing, so the next call retries
        /// the build instead of using a bad id.
        /// </summary>
        private int GetProgram(ref int program, string vertexSource, string fragmentSource, ref int vertexShader, ref int fragmentShader)
        {
            if (program < 0)
            {
                program = BuildProgram(vertexSource, fragmentSource, ref vertexShader, ref fragmentShader);
                if (program < 0) throw new BaseInvalidOperationException("CLasVnH");
            }
            return program;
        }

        /// <summary>
        /// Each overload looks the location up by name on every call and narrows doubles to float;
        /// a name the program lacks yields location -1, which glUniform ignores. The program must
        /// already be current through glUseProgram, since glUniform writes to the current program.
        /// </summary>
        private void SetUniform(int program, string name, Vector2 value)
        {
            Gl.glUniform2f(Gl.glGetUniformLocation(program, name), (float)value.x, (float)value.y);
        }

        private void SetUniform(int program, string name, Vector3 value)
        {
            Gl.glUniform3f(Gl.glGetUniformLocation(program, name), (float)value.x, (float)value.y, (float)value.z);
        }

        /// <summary>
        /// Packs the vector and w into one vec4 uniform.
        /// </summary>
        private void SetUniform(int program, string name, Vector3 value, double w)
        {
            Gl.glUniform4f(Gl.glGetUniformLocation(program, name), (float)value.x, (float)value.y, (float)value.z, (float)w);
        }


        /// <summary>
        /// Only r, g and b reach the shader, as a vec3; the colour's alpha is not sent.
        /// </summary>
        private void SetUniform(int program, string name, Color4 value)
        {
            Gl.glUniform3f(Gl.glGetUniformLocation(program, name), (float)value.r, (float)value.g, (float)value.b);
        }

        private void SetUniform(int program, string name, double value)
        {
            Gl.glUniform1f(Gl.glGetUniformLocation(program, name), (float)value);
        }

        private void SetUniform(int program, string name, float value)
        {
            Gl.glUniform1f(Gl.glGetUniformLocation(program, name), value);
        }

        /// <summary>
        /// Used for integer uniforms and for sampler units, such as texture unit 0 for "Texture".
        /// </summary>
        private void SetUniformInt(int program, string name, int value)
        {
            Gl.glUniform1i(Gl.glGetUniformLocation(program, name), value);
        }

        /// <summary>
        /// When T yields no buffers nothing is drawn. Otherwise positions are read as 3 floats and
        /// texture coordinates as 2 floats, each from offset 0 of its bound buffer, normals come
        /// from the buffer chosen by alternateNormals, and FaceCount times 3 vertices are drawn as
        /// separate triangles.
        /// </summary>
        private void DrawDisplayList(IDisplayList list, bool alternateNormals)
        {
            int vertices, normals, texCoords, otherNormals;
            if (T(list, out vertices, out normals, out texCoords, out otherNormals))
            {
                Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, vertices);
                Gl.glVertexPointer(0x00000003, Gl.GL_FLOAT, 0, (object)null);
                Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, texCoords);
                Gl.glTexCoordPointer(0x00000002, Gl.GL_FLOAT, 0, (object)null);
                Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, alternateNormals ? otherNormals : normals);
                Gl.glNormalPointer(Gl.GL_FLOAT, 0, (object)null);
                Gl.glDrawArrays(Gl.GL_TRIANGLES, 0, list.FaceCount * 0x00000003);
            }
        }

        /// <summary>
        /// The status picks one of a fixed set of texts; the complete status keeps the initial text
        /// and unknown codes get their own; the chosen text is appended to a fixed prefix and
        /// passed to H.
        /// </summary>
        private void LogFramebufferStatus(string context, int status)
        {
            string text = "UmlL";
            switch (status)
            {
                case Gl.GL_FRAMEBUFFER_INCOMPLETE_ATTACHMENT_EXT: text = "SDtUlNIYgWIqokpvSOCPQSwT"; break;
                case Gl.GL_FRAMEBUFFER_INCOMPLETE_DIMENSIONS_EXT: text = "RDRdlNAgZDIriERNYPCNZNAxYNIoc"; break;
                case Gl.GL_FRAMEBUFFER_INCOMPLETE_FORMATS_EXT: text = "URXSgWp_m\\NegecQUEFgqUSPgF"; break;
                case Gl.GL_FRAMEBUFFER_INCOMPLETE_READ_BUFFER_EXT: text = "FuReGgqDDKroXgTQFURX"; break;
                case Gl.GL_FRAMEBUFFER_INCOMPLETE_DRAW_BUFFER_EXT: text = "FuReGgqbCGLMQXQbCFVRURqaY_rvF"; break;
                case Gl.GL_FRAMEBUFFER_INCOMPLETE_MISSING_ATTACHMENT_EXT: text = "fuRegGGQrDDROR_ZHg@qoYBHNYPggKZYPoo"; break;
                case Gl.GL_FRAMEBUFFER_UNSUPPORTED_EXT: text = "FudeSgwBSpSVQjGJSPhFVS@_cD_uM"; break;
                case Gl.GL_FRAMEBUFFER_COMPLETE_EXT: break;
                default: text = "EisTNNqNMEgcgtiassplK"; break;
            }
            H(context, "IuXkkMRdlVjUiVQBrKgTPCudFgqfkAQMgq" + text);
        }

        private void Reserved()
        {
        }

        /// <summary>
        /// Nothing is drawn without an image or when ic.M returns a negative texture id. Blending
        /// is enabled only for images with an alpha channel, and depth writes are off, so the quad
        /// leaves the depth buffer unchanged for whatever is drawn after it.
        /// </summary>
        private void DrawBackgroundStretched()
        {
            var image = BackgroundImage;
            if (image == null) return;
            int texture = ic.M(image);
            if (texture < 0) return;
            int program = GetProgram(ref YB, gi, hh, ref gh, ref OL);
            Gl.glUseProgram(program); SetUniformInt(program, "Texture", 0x00000000); Gl.glBindTexture(Gl.GL_TEXTURE_2D, texture);
            if (image.AlphaChannel)
            {
                Gl.glEnable(Gl.GL_BLEND); Gl.glBlendFunc(Gl.GL_ONE_MINUS_SRC_ALPHA, Gl.GL_SRC_ALPHA);
            }
            Gl.glDepthMask(Gl.GL_FALSE); Gl.glDisable(Gl.GL_CULL_FACE);
            double width = Width, height = Height;
            // glOrtho with top 0 and bottom Height gives pixel coordinates with y growing
            // downward, and scaling the unit quad by Width and Height makes it cover the viewport
            // exactly.
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glOrtho(0.0, Width, Height, 0.0, -1.0, 1.0);
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glScaled(width, height, 1.0);
            DrawDisplayList(this.UnitQuad, true);
            // Both saved matrices are popped and culling and depth writes restored; blending is
            // switched off only in the case where it was switched on.
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPopMatrix();
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPopMatrix();
            Gl.glEnable(Gl.GL_CULL_FACE); Gl.glDepthMask(Gl.GL_TRUE);
            if (image.AlphaChannel) Gl.glDisable(Gl.GL_BLEND);
        }

        private void DrawBackgroundCentered()
        {
            var image = BackgroundImage;
            if (image == null) return;
            int texture = ic.M(image);
            if (texture < 0) return;
            int program = GetProgram(ref YB, gi, hh, ref gh, ref OL);
            Gl.glUseProgram(program); SetUniformInt(program, "Texture", 0x00000000); Gl.glBindTexture(Gl.GL_TEXTURE_2D, texture);
            if (image.AlphaChannel)
            {
                Gl.glEnable(Gl.GL_BLEND); Gl.glBlendFunc(Gl.GL_ONE_MINUS_SRC_ALPHA, Gl.GL_SRC_ALPHA);
            }
            Gl.glDepthMask(Gl.GL_FALSE); Gl.glDisable(Gl.GL_CULL_FACE);
            // The shift halves in integer arithmetic: Width 800 with a 300 wide image gives left
            // 250. An image wider than the viewport gives a negative offset, so 800 with 1000
            // gives -100 and the image overhangs both edges equally.
            double left = (Width - image.Width) >> 0x00000001, top = (Height - image.Height) >> 0x00000001, width = image.Width, height = image.Height;
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glOrtho(0.0, Width, Height, 0.0, -1.0, 1.0);
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glTranslated(left, top, 0.0); Gl.glScaled(width, height, 1.0);
            DrawDisplayList(this.UnitQuad, true);
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPopMatrix();
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPopMatrix();
            Gl.glEnable(Gl.GL_CULL_FACE); Gl.glDepthMask(Gl.GL_TRUE);
            if (image.AlphaChannel) Gl.glDisable(Gl.GL_BLEND);
        }

        private void DrawBackgroundTiled()
        {
            var image = BackgroundImage;
            if (image == null) return;
            int texture = ic.M(image);
            if (texture < 0) return;
            int program = GetProgram(ref YB, gi, hh, ref gh, ref OL);
            Gl.glUseProgram(program); SetUniformInt(program, "Texture", 0x00000000); Gl.glBindTexture(Gl.GL_TEXTURE_2D, texture);
            if (image.AlphaChannel)
            {
                Gl.glEnable(Gl.GL_BLEND); Gl.glBlendFunc(Gl.GL_ONE_MINUS_SRC_ALPHA, Gl.GL_SRC_ALPHA);
            }
            Gl.glDepthMask(Gl.GL_FALSE); Gl.glDisable(Gl.GL_CULL_FACE);
            // When either offset is non-zero the quad is doubled to twice the viewport size before
            // being translated by the negated offsets.
            int offsetX = -ImageOffsetX, offsetY = -ImageOffsetY; double width = Width, height = Height;
            if (offsetX != 0 || offsetY != 0)
            {
                width *= 2.0; height *= 2.0;
            }
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glOrtho(0.0, Width, Height, 0.0, -1.0, 1.0);
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPushMatrix(); Gl.glLoadIdentity();
            if (offsetX != 0 || offsetY != 0)
                Gl.glTranslated(offsetX, offsetY, 0.0);
            Gl.glScaled(width, height, 1.0);
            // The texture matrix scales coordinates by quad size over image size: an 800 wide
            // viewport with a 200 wide image gives coordinates 0 to 4, four tiles across when the
            // texture wraps by repeating; a doubled 1600 quad gives 8, so tiles stay 200 pixels
            // wide.
            Gl.glMatrixMode(Gl.GL_TEXTURE); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glScaled(width / image.Width, height / image.Height, 1.0);
            DrawDisplayList(this.UnitQuad, true);
            // The texture matrix is popped as well, so later draws do not inherit the tiling
            // scale.
            Gl.glMatrixMode(Gl.GL_TEXTURE); Gl.glPopMatrix();
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPopMatrix();
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPopMatrix();
            Gl.glEnable(Gl.GL_CULL_FACE); Gl.glDepthMask(Gl.GL_TRUE);
            if (image.AlphaChannel) Gl.glDisable(Gl.GL_BLEND);
        }

        /// <summary>
        /// right is up crossed with the view direction and normalised, then up is recomputed as
        /// right crossed with direction, so both are perpendicular to the direction. up is scaled
        /// by tan of half FieldOfView, in radians, and right by that over Height/Width: a field of
        /// view of pi/2 on 800 by 600 gives 1 and 1.333.
        /// </summary>
        private void DrawBackgroundPanorama(ICameraNode camera)
        {
            var image = BackgroundImage;
            if (image == null) return;
            int texture = ic.M(image);
            if (texture < 0) return;
            int program = GetProgram(ref PR, hc, hx, ref WL, ref AB);
            Gl.glUseProgram(program);
            Vector3 direction = new Vector3(camera.Direction), up = new Vector3(camera.Up), right = Vector3.CrossProduct(up, direction); right.Normalize();
            up = Vector3.CrossProduct(right, direction);
            double pixelWidth = 2.0 / Width, pixelHeight = 2.0 / Height, halfFov = camera.FieldOfView / 2.0, aspect = (double)Height / Width;
            double tanHalfFov = System.Math.Sin(halfFov) / System.Math.Cos(halfFov), horizontalScale = tanHalfFov / aspect;
            right *= horizontalScale; up *= tanHalfFov;
            // Each limit is one texel short of 1, for a 512 wide image 1 - 1/512 = 0.998046875,
            // sent as "right" and "high".
            double maxU = 1.0 - 1.0 / image.Width, maxV = 1.0 - 1.0 / image.Height;
            SetUniform(program, "vecDir", direction); SetUniform(program, "vecUp", up); SetUniform(program, "vecRight", right);
            // smallWidth and smallHeight are one pixel in a range from -1 to 1: 800 wide gives
            // 2/800 = 0.0025.
            SetUniform(program, "smallWidth", pixelWidth); SetUniform(program, "smallHeight", pixelHeight); SetUniformInt(program, "viewportHeight", Height);
            SetUniform(program, "right", maxU); SetUniform(program, "high", maxV);
            SetUniformInt(program, "Texture", 0x00000000); Gl.glBindTexture(Gl.GL_TEXTURE_2D, texture);
            // The clamp wrap mode is set on the bound texture and remains on it after this method
            // returns.
            Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_S, Gl.GL_CLAMP_TO_EDGE);
            Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_T, Gl.GL_CLAMP_TO_EDGE);
            if (image.AlphaChannel)
            {
                Gl.glEnable(Gl.GL_BLEND); Gl.glBlendFunc(Gl.GL_ONE_MINUS_SRC_ALPHA, Gl.GL_SRC_ALPHA);
            }
            Gl.glDepthMask(Gl.GL_FALSE); Gl.glDisable(Gl.GL_CULL_FACE);
            double width = Width, height = Height;
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glOrtho(0.0, width, height, 0.0, -1.0, 1.0);
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glScaled(width, height, 1.0);
            DrawDisplayList(this.UnitQuad, false);
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPopMatrix();
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPopMatrix();
            Gl.glEnable(Gl.GL_CULL_FACE); Gl.glDepthMask(Gl.GL_TRUE);
            if (image.AlphaChannel) Gl.glDisable(Gl.GL_BLEND);
        }

        /// <summary>
        /// Builds the same scaled camera basis as the panorama pass but samples no texture; the
        /// four colours go out as vec3 uniforms, and no blending is enabled.
        /// </summary>
        private void DrawGradientBackground(ICameraNode camera)
        {
            int program = GetProgram(ref TR, hc, hy, ref WL, ref HB);
            Vector3 direction = new Vector3(camera.Direction), up = new Vector3(camera.Up), right = Vector3.CrossProduct(up, direction); right.Normalize();
            up = Vector3.CrossProduct(right, direction);
            double pixelWidth = 2.0 / Width, pixelHeight = 2.0 / Height, halfFov = camera.FieldOfView / 2.0, aspect = (double)Height / Width;
            double tanHalfFov = System.Math.Sin(halfFov) / System.Math.Cos(halfFov), horizontalScale = tanHalfFov / aspect;
            right *= horizontalScale; up *= tanHalfFov;
            Gl.glUseProgram(program);
            SetUniform(program, "vecDir", direction); SetUniform(program, "vecUp", up); SetUniform(program, "vecRight", right);
            SetUniform(program, "smallWidth", pixelWidth); SetUniform(program, "smallHeight", pixelHeight); SetUniformInt(program, "viewportHeight", Height);
            SetUniform(program, "highColor", HighColor); SetUniform(program, "topColor", TopColor); SetUniform(program, "lowColor", LowColor);
            SetUniform(program, "bottomColor", BottomColor);
            Gl.glDepthMask(Gl.GL_FALSE); Gl.glDisable(Gl.GL_CULL_FACE);
            double width = Width, height = Height;
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glOrtho(0.0, width, height, 0.0, -1.0, 1.0);
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPushMatrix(); Gl.glLoadIdentity();
            Gl.glScaled(width, height, 1.0);
            DrawDisplayList(this.UnitQuad, false);
            Gl.glMatrixMode(Gl.GL_PROJECTION); Gl.glPopMatrix();
            Gl.glMatrixMode(Gl.GL_MODELVIEW); Gl.glPopMatrix();
            Gl.glEnable(Gl.GL_CULL_FACE); Gl.glDepthMask(Gl.GL_TRUE);
        }

        /// <summary>
        /// Makes a square framebuffer gd pixels on a side, clamping gd to ib.MaxTexSize first, with
        /// a colour renderbuffer in gc and a depth renderbuffer in gb attached to the framebuffer
        /// in ga. One array serves every glGen call because each id is copied out at once.
        /// </summary>
        private void CreateShadowFramebuffer()
        {
            int[] ids = new int[1] { 0x00000000 };
            if (gd > ib.MaxTexSize) gd = ib.MaxTexSize;
            Gl.glGenFramebuffersEXT(0x00000001, ids); ga = ids[0x00000000];
            Gl.glBindFramebufferEXT(Gl.GL_FRAMEBUFFER_EXT, ga);
            Gl.glGenRenderbuffersEXT(0x00000001, ids); gc = ids[0x00000000];
            Gl.glBindRenderbufferEXT(Gl.GL_RENDERBUFFER_EXT, gc);
            Gl.glRenderbufferStorageEXT(Gl.GL_RENDERBUFFER_EXT, ib.FBOColorMode, gd, gd);
            Gl.glFramebufferRenderbufferEXT(Gl.GL_FRAMEBUFFER_EXT, Gl.GL_COLOR_ATTACHMENT0_EXT, Gl.GL_RENDERBUFFER_EXT, gc);
            Gl.glGenRenderbuffersEXT(0x00000001, ids); gb = ids[0x00000000];
            Gl.glBindRenderbufferEXT(Gl.GL_RENDERBUFFER_EXT, gb);
            Gl.glRenderbufferStorageEXT(Gl.GL_RENDERBUFFER_EXT, ib.FBODepthMode, gd, gd);
            Gl.glFramebufferRenderbufferEXT(Gl.GL_FRAMEBUFFER_EXT, Gl.GL_DEPTH_ATTACHMENT_EXT, Gl.GL_RENDERBUFFER_EXT, gb);
            int status = Gl.glCheckFramebufferStatusEXT(Gl.GL_FRAMEBUFFER_EXT);
            // An incomplete framebuffer turns off ib.CanDoShadowMapping, restores the QR
            // framebuffer, unbinds the 2D texture and logs the reason.
            if (status != Gl.GL_FRAMEBUFFER_COMPLETE_EXT)
            {
                ib.CanDoShadowMapping = false;
                Gl.glBindFramebufferEXT(Gl.GL_FRAMEBUFFER_EXT, QR);
                Gl.glBindTexture(Gl.GL_TEXTURE_2D, 0x00000000);
                LogFramebufferStatus("E@xptGoQGgqDgpglhLV@kyUrqhN`Rzp|{duqtypWjnbGzDu|lmrBz", status);
                return;
            }
            // On success the QR framebuffer is bound again, so rendering does not stay directed
            // into the new one.
            Gl.glBindFramebufferEXT(Gl.GL_FRAMEBUFFER_EXT, QR);
        }
    }
}
