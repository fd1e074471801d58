using System;
using Tao.OpenGl;
using Tao.Platform.Windows;
using Brivelin.CyMath;
using Brivelin.MeltaBex.Public;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Renderer;

namespace Brivelin.MeltaBex.Renderer {
  internal partial class OpenGLRendererImpl :IRenderer {
    private const int MeasureTextAntiAliasing = 25;
    #region Private Members

    //
    // OpenGL related private members
    //

    private OpenGLProperties    oglProps_;      // Capabilities of OpenGL environment

    int              savedFBO_;
    double []        mat_;          // Scratch matrix array
    UnsignedConverter unsConv_;

    ///////////////////////////////////////////////////////////////////
    // Light Data
    ///////////////////////////////////////////////////////////////////

    // High-level map of ILightNode to the shadow map data
    //
    private LightDataMap lights_;

    // shadowMapSize_ is the current shadow map texture size
    //
    private int      shadowMapSize_;

    // shadowMapDepth_ is a texture containing the depth portion of the
    // rendered shadow map
    //
    private int      shadowDepth_;

    // shadowMapFB_ is the frame-buffer object containing the image and depth
    //
    private int      shadowMapFB_ = -1;

    ///////////////////////////////////////////////////////////////////

    // Texture name lookup
    private TextureCache texCache_;

    // Display list handle for text rendering
    private int    dpyListTxt_  = -1; // with parent scaling

    // Glyph metrics of the text font
    private Gdi.GLYPHMETRICSFLOAT[] textMetrics_;

    // Program ID's and parameters
    private int rigd_id_;
    private int rigd_texParam_;
    private int rigd_texLayout_;
    private int rgen_id_;
    private int rgen_texParam_;
    private int rgen_texLayout_;
    private int sigd_id_;
    private int sigd_texParam_;
    private int sigd_texLayout_;
    private int sgen_id_;
    private int sgen_texParam_;
    private int sgen_texLayout_;
    private int programTxt_;
    private int textLayout_;

    // Shader names
    private static string rigdVertex_;
    private static string rigdFragment_;
    private static string rgenVertex_;
    private static string rgenFragment_;
    private static string shadowVertex_;
    private static string sigdFragment_;
    private static string sgenVertex_;
    private static string textFragment_;
    private string sgenFragment_;

    #endregion

    private IDisplayList DisplayList { get; }

    /// <summary>
    /// Returns the shadow texture name for the light, filling proj_m, view_m and zFar for the
    /// shader, or -1 when shadow mapping is unavailable, the scene bounds are degenerate or
    /// rendering throws. Results are cached per light in lights_ and reused until the light moves,
    /// turns, or is marked dirty.
    /// </summary>
    int RenderShadowMap(ILightNode light, ISceneGraph usedScene,
                        ref Matrix4 proj_m, ref Matrix4 view_m, ref float zFar)
    {
      int sm = -1;

      LightData ldata = lights_.Find(light);
      if (ldata != null) {
        // If nothing relevant has changed, then return an immediate
        //  hit
        //
        if (!ldata.dirty) {
          // A clean entry can still be stale: compare the stored position and direction against
          // the light's current values so that moving or turning the light forces a re-render.
          if (light.HasPosition) {
            if (!light.Position.NearEqual(ldata.Pos))
              ldata.dirty = true;
          }
          if (light.HasDirection) {
            if (!light.Direction.NearEqual(ldata.Dir))
              ldata.dirty = true;
          }
        }
        // Cache hit: hand back the matrices and far plane captured at the last render, so the
        // caller projects with exactly what built this map.
        if (!ldata.dirty) {
          view_m = ldata.view;
          proj_m = ldata.proj;
          zFar = (float) ldata.zFar;
          return ldata.shadowMap;
        }
        // Dirty entry: reuse the existing texture name and only re-render into it, rather than
        // generating a new texture each time.
        sm = ldata.shadowMap;
      }
      else {
        // We need to make a new texture
        //
        int[] id = new int[1];
        Gl.glGenTextures(1, id);
        sm = id[0];

        // We want a cube map when we have a position
        // (even conical ones) and no directional aspect
        //
        if (light.HasPosition && !light.HasDirection) {
          // Bind & Init the new cube map if necessary
          //
          Gl.glBindTexture(Gl.GL_TEXTURE_CUBE_MAP, sm);
          // Each of the six faces gets its own colour image of the same square size; the
          // point-light path below attaches these as colour targets, one per pass.
          for (int f = 0; f < 6; f++)
            Gl.glTexImage2D(Gl.GL_TEXTURE_CUBE_MAP_POSITIVE_X + f, 0,
                            oglProps_.FBOColorMode, shadowMapSize_,
                            shadowMapSize_, 0x0, Gl.GL_RGBA,
                            Gl.GL_UNSIGNED_BYTE, IntPtr.Zero);

          Gl.glTexParameteri(Gl.GL_TEXTURE_CUBE_MAP,
                             Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_LINEAR);
          Gl.glTexParameterf(Gl.GL_TEXTURE_CUBE_MAP,
                             Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_LINEAR);
          Gl.glTexParameteri(Gl.GL_TEXTURE_CUBE_MAP,
                             Gl.GL_TEXTURE_WRAP_S, Gl.GL_CLAMP_TO_EDGE);
          Gl.glTexParameteri(Gl.GL_TEXTURE_CUBE_MAP,
                             Gl.GL_TEXTURE_WRAP_T, Gl.GL_CLAMP_TO_EDGE);

          // We use a shared depth buffer
          //
          if (shadowDepth_ < 0) {
            Gl.glGenTextures(1, id);
            shadowDepth_ = id[0];

            Gl.glBindTexture(Gl.GL_TEXTURE_2D, shadowDepth_);
            Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, oglProps_.FBODepthMode,
                            shadowMapSize_, shadowMapSize_, 0x0,
                            Gl.GL_DEPTH_COMPONENT, Gl.GL_UNSIGNED_BYTE,
                            IntPtr.Zero);

            Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_DEPTH_TEXTURE_MODE,
                               Gl.GL_INTENSITY);
            Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER,
                               Gl.GL_LINEAR);
            Gl.glTexParameterf(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER,
                               Gl.GL_LINEAR);
            Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_S,
                               Gl.GL_CLAMP_TO_EDGE);
            Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_T,
                               Gl.GL_CLAMP_TO_EDGE);
          }
        }

        // Otherwise, we are doing a simple depth map
        //
        else {
          // Directional and spot lights render straight into this depth texture; the compare mode
          // and LEQUAL function let the shader sample it as a shadow test rather than as raw
          // depth.
          Gl.glBindTexture(Gl.GL_TEXTURE_2D, sm);
          Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, oglProps_.FBODepthMode,
                          shadowMapSize_, shadowMapSize_, 0x0,
                          Gl.GL_DEPTH_COMPONENT, Gl.GL_UNSIGNED_BYTE,
                          IntPtr.Zero);

          Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_DEPTH_TEXTURE_MODE,
                             Gl.GL_INTENSITY);
          Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER,
                             Gl.GL_LINEAR);
          Gl.glTexParameterf(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER,
                             Gl.GL_LINEAR);
          Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_S,
                             Gl.GL_CLAMP_TO_EDGE);
          Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_WRAP_T,
                             Gl.GL_CLAMP_TO_EDGE);
          Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_COMPARE_MODE,
                             Gl.GL_COMPARE_R_TO_TEXTURE);
          Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_COMPARE_FUNC,
                             Gl.GL_LEQUAL);
        }

        // Register the new entry only after the texture is fully set up; dirty defaults to
        // whatever LightData sets, and the finally block below clears it after the first render.
        ldata = new LightData();
        ldata.shadowMap = sm;
        ldata.owner = lights_.Owner;
        lights_.Add(light.GUID, ldata);

        // Restore the 2D Texture Binding
        Gl.glBindTexture(Gl.GL_TEXTURE_2D, 0);
        Gl.glBindTexture(Gl.GL_TEXTURE_CUBE_MAP, 0);
      }

      // If we don't already have a shadow map FBO, make one
      //
      if (shadowMapFB_ < 0) {
        // The FBO is created lazily on first use; if creation shows the hardware cannot do shadow
        // mapping, give up before any FBO state is changed.
        MakeShadowMapFBO();
        if (!oglProps_.CanDoShadowMapping)
          return -1; // failure
      }

      // Everything from here on changes global GL state; the finally block restores it and records
      // the light, so every early return and exception still leaves the renderer consistent.
      bool rendered = false;
      try {
        // We get into the shadow map FBO
        //
        Gl.glBindTexture(Gl.GL_TEXTURE_2D, 0);
        Gl.glBindTexture(Gl.GL_TEXTURE_CUBE_MAP, 0);

        Gl.glBindFramebufferEXT(Gl.GL_FRAMEBUFFER_EXT, shadowMapFB_);
        Gl.glDepthMask(Gl.GL_TRUE);
        Gl.glDepthFunc(Gl.GL_LEQUAL);
        Gl.glEnable(Gl.GL_DEPTH_TEST);
        Gl.glDisable(Gl.GL_BLEND);
        Gl.glDisable(Gl.GL_CULL_FACE);
        // Culling is disabled, so this face choice has effect only in the spot-light branch, which
        // re-enables nothing but sets GL_BACK itself.
        Gl.glCullFace(Gl.GL_FRONT);
        // The viewport is changed to the shadow map size; it is restored by glPopAttrib in the
        // finally block.
        Gl.glPushAttrib(Gl.GL_VIEWPORT_BIT);

        Gl.glViewport(0, 0, shadowMapSize_, shadowMapSize_);
        Gl.glClearDepth(1.0);
        Gl.glClearColor(0.0f, 0.0f, 0.0f, 0.0f);

        // Polygon offset to get rid of artifacts
        //
        Gl.glPolygonOffset(2.0f, 2.0f);
        Gl.glEnable(Gl.GL_POLYGON_OFFSET_FILL);

        // Establish our projection frustum & viewing defs
        //
        double wrldRadius = usedScene.WorldBounds.SphereRadius;
        Vector3 wrldCenter = usedScene.WorldBounds.SphereCenter;
        // Assure that the world isn't empty
        //
        if (wrldRadius < 1.0e-8) {
          return -1;
        }

        // Depth-only passes have no colour buffer; the point-light branch re-enables colour
        // attachment 0 because its map lives in colour faces.
        Gl.glDrawBuffer(Gl.GL_NONE);
        Gl.glReadBuffer(Gl.GL_NONE);

        // Now capture the shadow map
        //
        if (!light.HasDirection && light.HasPosition) {
          Vector3 wrldLamp = light.Position.Transformed
                               (light.WorldTransform.Matrix);

          // Twice the world radius plus a small margin reaches the far side of the bounding sphere
          // from any lamp inside it; for radius 10 the far plane is 20.01.
          double orthoDist = wrldRadius*2.001;
          double nearClip = 0.001;

          // Supply graphics data
          //
          zFar = (float) orthoDist;
          // The shader gets only a translation to lamp space and an identity projection: the cube
          // lookup uses the direction from the lamp, not a projected coordinate.
          view_m = new Matrix4();
          view_m.InitTranslated(-wrldLamp.x,-wrldLamp.y,-wrldLamp.z);
          proj_m = new Matrix4();
          proj_m.InitIdentity();

          Gl.glMatrixMode(Gl.GL_PROJECTION);
          Gl.glPushMatrix();
          Gl.glLoadIdentity();
          Glu.gluPerspective(90.0, 1.0, nearClip, orthoDist);
          Gl.glMatrixMode(Gl.GL_MODELVIEW);
          Gl.glPushMatrix();
          Gl.glLoadIdentity();
          Gl.glEnable(Gl.GL_TEXTURE_CUBE_MAP);
          // Colour output must go to the cube face attached below; glDrawBuffer was set to GL_NONE
          // just above.
          Gl.glDrawBuffer(Gl.GL_COLOR_ATTACHMENT0_EXT);

          // We capture 6 orthogonal images
          //
          for (int s = 0; s < 6; s++) {
            int face = Gl.GL_TEXTURE_CUBE_MAP_POSITIVE_X + s;

            // Select particular texture "face" within cube
            //
            Gl.glFramebufferTexture2DEXT(Gl.GL_FRAMEBUFFER_EXT,
                                         Gl.GL_COLOR_ATTACHMENT0_EXT,
                                         face, sm, 0);
            Gl.glFramebufferTexture2DEXT(Gl.GL_FRAMEBUFFER_EXT,
                                         Gl.GL_DEPTH_ATTACHMENT_EXT,
                                         Gl.GL_TEXTURE_2D, shadowDepth_, 0);

            // Stretch over the polygon offset bug
            Gl.glClearColor(0.99f, 0.99f, 0.99f, 1.0f);
            Gl.glClear(Gl.GL_COLOR_BUFFER_BIT | Gl.GL_DEPTH_BUFFER_BIT);

            // Setup proper viewing parameters
            Gl.glLoadIdentity();
            // The up vectors follow the cube-map face orientation convention, so each rendered
            // face lines up with how GL samples that face.
            switch (face) {
              case Gl.GL_TEXTURE_CUBE_MAP_POSITIVE_X: {
                Glu.gluLookAt(wrldLamp.x, wrldLamp.y, wrldLamp.z,
                              wrldLamp.x+1, wrldLamp.y, wrldLamp.z,
                              0,-1, 0);
              } break;
              case Gl.GL_TEXTURE_CUBE_MAP_NEGATIVE_X: {
                Glu.gluLookAt(wrldLamp.x, wrldLamp.y, wrldLamp.z,
                              wrldLamp.x-1, wrldLamp.y, wrldLamp.z,
                              0,-1, 0);
              } break;
              case Gl.GL_TEXTURE_CUBE_MAP_POSITIVE_Y: {
                Glu.gluLookAt(wrldLamp.x, wrldLamp.y, wrldLamp.z,
                              wrldLamp.x, wrldLamp.y+1, wrldLamp.z,
                              0, 0, 1);
              } break;
              case Gl.GL_TEXTURE_CUBE_MAP_NEGATIVE_Y: {
                Glu.gluLookAt(wrldLamp.x, wrldLamp.y, wrldLamp.z,
                              wrldLamp.x, wrldLamp.y-1, wrldLamp.z,
                              0, 0, -1);
              } break;
              case Gl.GL_TEXTURE_CUBE_MAP_POSITIVE_Z: {
                Glu.gluLookAt(wrldLamp.x, wrldLamp.y, wrldLamp.z,
                              wrldLamp.x, wrldLamp.y, wrldLamp.z+1,
                              0,-1, 0);
              } break;
              case Gl.GL_TEXTURE_CUBE_MAP_NEGATIVE_Z: {
                Glu.gluLookAt(wrldLamp.x, wrldLamp.y, wrldLamp.z,
                              wrldLamp.x, wrldLamp.y, wrldLamp.z-1,
                              0,-1, 0);
              } break;
            }

            // Render all objects for this low-res shadow-map
            //
            int oldProgram = -1;
            // prevMaterial is never updated in this loop, so the program is chosen again for every
            // object; oldProgram only skips repeat glUseProgram calls.
            IMaterial prevMaterial = null;
            ITexture prevTexture = null;
            foreach (IDisplayList dpyObj in usedScene.DrawableObjects) {
              // Ignore those that are invisible
              //
              if (!dpyObj.SceneNode.Visible) {
                continue;
              }

              // Don't waste your time drawing an invisible object
              //
              IMaterial irf = dpyObj.Material ?? SceneManager.DefaultMaterial;
              if (dpyObj.SceneNode.IsTransparent)
                irf = SceneManager.TransparentMaterial;
              else if (dpyObj.SceneNode.IsHighlighted)
                irf = SceneManager.HighlightMaterial;
              // Objects more than 2% transparent cast no shadow. Transparent and highlighted nodes
              // use the shared scene materials, so their transparency decides this.
              if (irf.Transparency > 0.02)
                continue;

              // Configure the Renderer to handle this node type
              //
              if (prevMaterial != irf) {
                int newProgram = -1;
                // Only alpha-textured materials need the texture-sampling program, so cut-out
                // texels can be discarded; everything else uses the cheaper solid-shadow program.
                if (irf.BaseTexture != null && irf.BaseTexture.AlphaChannel) {
                  // If the texture in the node is the same as the previous
                  //  it's a big win
                  //
                  if (irf.BaseTexture != prevTexture) {
                    // set new texture -- must be a nonzero texture name
                    //
                    int texName = texCache_.ConvertTexName(irf.BaseTexture);
                    // A negative name means the texture could not be resolved; prevTexture is then
                    // left alone, so the next object retries the lookup.
                    if (texName >= 0) {
                      Gl.glActiveTextureARB(Gl.GL_TEXTURE0_ARB);
                      Gl.glBindTexture(Gl.GL_TEXTURE_2D, texName);
                      prevTexture = irf.BaseTexture;
                    }
                  }
                  newProgram = ProgramOpen(ref rgen_id_,
                                           rgenVertex_,
                                           rgenFragment_,
                                           ref rgen_texParam_,
                                           ref rgen_texLayout_);
                } else {
                  newProgram = ProgramOpen(ref rigd_id_,
                                           rigdVertex_,
                                           rigdFragment_,
                                           ref rigd_texParam_,
                                           ref rigd_texLayout_);
                }

                // configure Programs.
                if (newProgram != oldProgram) {
                  Gl.glUseProgram(newProgram);
                  if (newProgram == rgen_id_) {
                    ProgramSetInt(newProgram, LN.L(19519), 0);
                  }
                  // The shader gets the same far distance as the projection, so its stored values
                  // match zFar.
                  ProgramSetDouble(newProgram, LN.L(19704), orthoDist);
                  oldProgram = newProgram;
                }
              }

              // Apply some dynamic object parameters
              //
              if (oldProgram == rgen_id_) {
                // Handle fragment texture mapping
                //
                Gl.glMatrixMode(Gl.GL_TEXTURE);
                Gl.glLoadIdentity();
                mat_ = dpyObj.SceneNode.TextureTransform.Matrix.AsArray;
                Gl.glLoadMatrixd(mat_);
                Gl.glMatrixMode(Gl.GL_MODELVIEW);
              }
              Gl.glPushMatrix();
              mat_ = dpyObj.SceneNode.WorldTransform.Matrix.AsArray;
              Gl.glMultMatrixd(mat_);
              DrawObject(dpyObj, true);
              Gl.glPopMatrix();
            }
          }
          // Restore projection then modelview in the reverse order they were pushed.
          Gl.glDisable(Gl.GL_TEXTURE_CUBE_MAP);

          // Restore projection matrix
          //
          Gl.glMatrixMode(Gl.GL_PROJECTION);
          Gl.glPopMatrix();
          Gl.glMatrixMode(Gl.GL_MODELVIEW);
          Gl.glPopMatrix();
        }

        // Direction but not position? - set a basic depth map
        //
        else if (light.HasDirection && !light.HasPosition) {
          // Supply initial FBO definition
          //
          Gl.glFramebufferTexture2DEXT(Gl.GL_FRAMEBUFFER_EXT,
                                       Gl.GL_DEPTH_ATTACHMENT_EXT,
                                       Gl.GL_TEXTURE_2D, sm, 0);
          // The attachment changed, so clear this map's own depth before drawing into it.
          Gl.glClear(Gl.GL_DEPTH_BUFFER_BIT);

          Vector3 lightDir = new Vector3(light.Direction);
          lightDir.TransformDirection(light.WorldTransform.Matrix);
          // Gotta special case any light which is aligned with Z
          //
          if (lightDir.NearEqual(Vector3.unitZ)) {
            lightDir = new Vector3(0.0, 0.01, 0.99);
            lightDir.Normalize();
          }
          else if (lightDir.NearEqual(Vector3.negativeUnitZ)) {
            lightDir = new Vector3(0.0, 0.01, -0.99);
            lightDir.Normalize();
          }
          // Put the eye one radius back from the world centre along the light direction, so the
          // whole bounding sphere lies in front of it.
          Vector3 lightFraming = wrldCenter - lightDir * wrldRadius;

          // The near plane at 0.001 plus a distance just over one diameter covers the sphere from
          // that eye: for radius 10, far is 20.02.
          double orthoDist = wrldRadius*2.002;
          double nearClip = 0.001;

          // Setup a matrix to define projection of the world
          //
          Gl.glMatrixMode(Gl.GL_MODELVIEW);
          Gl.glPushMatrix();
          Gl.glLoadIdentity();
          Glu.gluLookAt(lightFraming.x, lightFraming.y, lightFraming.z,
                        wrldCenter.x, wrldCenter.y, wrldCenter.z,
                        0.0, 0.0, 1.0);

          // Let's save the view matrix
          //
          double[] viewArr = new double[16];
          Gl.glGetDoublev(Gl.GL_MODELVIEW_MATRIX, viewArr);
          view_m = new Matrix4(viewArr);

          // Bring the world bounds into light space
          IBounds b = (IBounds) usedScene.WorldBounds.Clone();
          // Bound the scene in light space to size the orthographic box to what is actually
          // visible from the light.
          b.Transform(view_m);

          // Define orthogonal clipping box
          //
          Gl.glMatrixMode(Gl.GL_PROJECTION);
          Gl.glPushMatrix();
          Gl.glLoadIdentity();
          // Dividing the extent by 1.95 instead of 2 widens each half-size by about 2.6%; an
          // 8-unit wide box gives ±4.10 rather than ±4. The top and bottom are given as hh, -hh,
          // so the map is flipped vertically.
          double ww = (b.BoxMax.x - b.BoxMin.x)/1.95;
          double hh = (b.BoxMax.y - b.BoxMin.y)/1.95;
          // Apply a scale fudge to avoid Box shading
          //
          Gl.glOrtho(-ww, ww, hh, -hh, nearClip, orthoDist);

          // Save the projection matrix too
          //
          double[] projArr = new double[16];
          Gl.glGetDoublev(Gl.GL_PROJECTION_MATRIX, projArr);
          proj_m = new Matrix4(projArr);

          // Restore original matrix mode
          //
          Gl.glMatrixMode(Gl.GL_MODELVIEW);

          // For each drawn 'thing', bind to a minimal shadowbuffer program
          // Other nodes would be invisible for shadow calculation
          //
          int oldProgram = -1;
          IMaterial prevMaterial = null;
          ITexture prevTexture = null;
          foreach (IDisplayList dpyObj in usedScene.DrawableObjects) {
            if (!dpyObj.SceneNode.Visible) {
              continue;
            }
            IMaterial irf = dpyObj.Material ?? SceneManager.DefaultMaterial;
            if (dpyObj.SceneNode.IsTransparent) {
              irf = SceneManager.TransparentMaterial;
            }
            else if (dpyObj.SceneNode.IsHighlighted) {
              irf = SceneManager.HighlightMaterial;
            }
            if (irf.Transparency > 0.02) {
              continue;
            }

            if (prevMaterial != irf) {
              int newProgram = -1;
              if (irf.BaseTexture != null && irf.BaseTexture.AlphaChannel) {
                // If the texture in the node is the same as the previous it's
                // a big win
                if (irf.BaseTexture != prevTexture) {
                  // set new texture -- must be a nonzero texture name
                  int texName = texCache_.ConvertTexName(irf.BaseTexture);
                  if (texName >= 0) {
                    Gl.glActiveTextureARB(Gl.GL_TEXTURE0_ARB);
                    Gl.glBindTexture(Gl.GL_TEXTURE_2D, texName);
                    prevTexture = irf.BaseTexture;
                  }
                }
                newProgram = ProgramOpen(ref sgen_id_,
                                         sgenVertex_,
                                         sgenFragment_,
                                         ref sgen_texParam_,
                                         ref sgen_texLayout_);
              } else {
                newProgram = ProgramOpen(ref sigd_id_,
                                         shadowVertex_,
                                         sigdFragment_,
                                         ref sigd_texParam_,
                                         ref sigd_texLayout_);
              }

              // configure Programs.
              if (newProgram != oldProgram) {
                Gl.glUseProgram(newProgram);
                if (newProgram == sgen_id_) {
                  ProgramSetInt(newProgram, LN.L(19519), 0);
                }
                oldProgram = newProgram;
              }
            }

            // Apply some dynamic object parameters
            //
            if (oldProgram == sgen_id_) {
              // Handle fragment texture mapping
              //
              Gl.glMatrixMode(Gl.GL_TEXTURE);
              Gl.glLoadIdentity();
              mat_ = dpyObj.SceneNode.TextureTransform.Matrix.AsArray;
              Gl.glLoadMatrixd(mat_);
              Gl.glMatrixMode(Gl.GL_MODELVIEW);
            }
            Gl.glPushMatrix();
            mat_ = dpyObj.SceneNode.WorldTransform.Matrix.AsArray;
            Gl.glMultMatrixd(mat_);
            DrawObject(dpyObj, true);
            Gl.glPopMatrix();
          }

          // Restore matrices
          //
          Gl.glMatrixMode(Gl.GL_PROJECTION);
          Gl.glPopMatrix();
          Gl.glMatrixMode(Gl.GL_MODELVIEW);
          Gl.glPopMatrix();
        }

        // Position and directional light - set a spotlight source
        //
        else if (light.HasDirection && light.HasPosition) {
          // Supply initial FBO definition
          //
          Gl.glFramebufferTexture2DEXT(Gl.GL_FRAMEBUFFER_EXT,
                                       Gl.GL_DEPTH_ATTACHMENT_EXT,
                                       Gl.GL_TEXTURE_2D, sm, 0x0);

          // Standard directional shadowmap
          Gl.glCullFace (Gl.GL_BACK);

          Vector3 lightDir = new Vector3(light.Direction);
          lightDir.TransformDirection(light.WorldTransform.Matrix);
          // Gotta special case any light which is aligned with Z
          //
          if (lightDir.NearEqual(Vector3.unitZ)) {
            lightDir = new Vector3(0.0, 0.01, 0.99);
            lightDir.Normalize();
          }
          else if (lightDir.NearEqual(Vector3.negativeUnitZ)) {
            lightDir = new Vector3(0.0, 0.01, -0.99);
            double l = lightDir.Normalize();
          }
          Vector3 wrldLamp = light.Position.Transformed
                               (light.WorldTransform.Matrix);

          double orthoDist = wrldRadius*2.001;
          double nearClip = 0.001;

          Gl.glClear(Gl.GL_DEPTH_BUFFER_BIT);

          // Setup a matrix to define projection of the world
          //
          Gl.glMatrixMode(Gl.GL_MODELVIEW);
          Gl.glPushMatrix();
          Gl.glLoadIdentity();
          Glu.gluLookAt(wrldLamp.x, wrldLamp.y, wrldLamp.z,
                        wrldLamp.x + lightDir.x,
                        wrldLamp.y + lightDir.y,
                        wrldLamp.z + lightDir.z,
                        0.0, 0.0, 1.0);

          // Let's save the view matrix
          //
          double[] viewArr = new double[16];
          Gl.glGetDoublev(Gl.GL_MODELVIEW_MATRIX, viewArr);
          view_m = new Matrix4(viewArr);

          // Define the perspective clipping frustum
          //
          Gl.glMatrixMode(Gl.GL_PROJECTION);
          Gl.glPushMatrix();
          Gl.glLoadIdentity();
          // The frustum's vertical field of view is the cutoff angle as given, converted to
          // degrees; aspect 1 matches the square map.
          Glu.gluPerspective(Util.RadiansToDegrees(light.CutoffAngle),
                             1.0, nearClip, orthoDist);

          // Save the projection matrix too
          //
          double[] projArr = new double[16];
          Gl.glGetDoublev(Gl.GL_PROJECTION_MATRIX, projArr);
          proj_m = new Matrix4(projArr);

          // Restore original matrix mode
          //
          Gl.glMatrixMode(Gl.GL_MODELVIEW);

          // Draw all objects for this low-res shadow-map
          //
          int oldProgram = -1;
          IMaterial prevMaterial = null;
          ITexture prevTexture = null;
          foreach (IDisplayList dpyObj in usedScene.DrawableObjects) {
            // Ignore those that are invisible
            //
            if (!dpyObj.SceneNode.Visible) {
              continue;
            }

            // Don't waste your time drawing an invisible object
            //
            IMaterial irf =	dpyObj.Material ?? SceneManager.DefaultMaterial;
            if (dpyObj.SceneNode.IsTransparent) {
              irf = SceneManager.TransparentMaterial;
            }
            else if (dpyObj.SceneNode.IsHighlighted) {
              irf = SceneManager.HighlightMaterial;
            }
            if (irf.Transparency > 0.02) {
              continue;
            }

            // Configure the Renderer to handle this node type
            //
            if (prevMaterial != irf) {
              int newProgram = -1;
              if (irf.BaseTexture != null && irf.BaseTexture.AlphaChannel) {
                // If the texture in the node is the same as the previous it's
                // a big win
                if (irf.BaseTexture != prevTexture) {
                  // set new texture -- must be a nonzero texture name
                  int texName = texCache_.ConvertTexName(irf.BaseTexture);
                  if (texName >= 0) {
                    Gl.glActiveTextureARB(Gl.GL_TEXTURE0_ARB);
                    Gl.glBindTexture(Gl.GL_TEXTURE_2D, texName);
                    prevTexture = irf.BaseTexture;
                  }
                }
                newProgram = ProgramOpen(ref sgen_id_,
                                         sgenVertex_,
                                         sgenFragment_,
                                         ref sgen_texParam_,
                                         ref sgen_texLayout_);
              } else {
                newProgram = ProgramOpen(ref sigd_id_,
                                         shadowVertex_,
                                         sigdFragment_,
                                         ref sigd_texParam_,
                                         ref sigd_texLayout_);
              }

              // configure Programs.
              if (newProgram != oldProgram) {
                Gl.glUseProgram(newProgram);
                if (newProgram == sgen_id_) {
                  ProgramSetInt(newProgram, LN.L(19519), 0);
                }
                oldProgram = newProgram;
              }
            }

            // Apply some dynamic object parameters
            //
            if (oldProgram == sgen_id_) {
              // Handle fragment texture mapping
              //
              Gl.glMatrixMode(Gl.GL_TEXTURE);
              Gl.glLoadIdentity();
              mat_ = dpyObj.SceneNode.TextureTransform.Matrix.AsArray;
              Gl.glLoadMatrixd(mat_);
              Gl.glMatrixMode(Gl.GL_MODELVIEW);
            }
            Gl.glPushMatrix();
            mat_ = dpyObj.SceneNode.WorldTransform.Matrix.AsArray;
            Gl.glMultMatrixd(mat_);
            DrawObject(dpyObj, true);
            Gl.glPopMatrix();
          }

          // Restore matrices
          //
          Gl.glMatrixMode(Gl.GL_PROJECTION);
          Gl.glPopMatrix();
          Gl.glMatrixMode(Gl.GL_MODELVIEW);
          Gl.glPopMatrix();
        }
        rendered = true;
      }
      catch {
        // Any exception while rendering yields -1; the finally block still runs and leaves the
        // entry dirty.
        return -1;
      }
      finally {
        // Close out the FBO rendering
        //
        Gl.glDisable(Gl.GL_POLYGON_OFFSET_FILL);
        Gl.glPopAttrib();             // Viewport restore

        // Leave depth read-only with EQUAL testing and blending on, as the following passes expect
        // to draw over the depth already laid down.
        Gl.glDepthMask(Gl.GL_FALSE);
        Gl.glDepthFunc(Gl.GL_EQUAL);
        Gl.glEnable(Gl.GL_BLEND);

        Gl.glCullFace (Gl.GL_BACK);
        // Return to the framebuffer that was bound before, kept in savedFBO_.
        Gl.glBindFramebufferEXT(Gl.GL_FRAMEBUFFER_EXT, savedFBO_);

        // Make note of current light characteristics
        //
        if (light.HasDirection) {
          // Record the values in the form checked at the top of this method, so an unchanged light
          // hits the cache next time.
          ldata.Dir = new Vector3(light.Direction);
        }
        if (light.HasPosition) {
          ldata.Pos = new Vector3(light.Position);
        }
        ldata.view = view_m;
        ldata.proj = proj_m;
        ldata.zFar = zFar;
        ldata.dirty = !rendered;
      }
      return sm; // successful return
    }

    // Routine to center text inside a display list
    private void MeasureCenter(string s)
    {
      // With display lists it is more lines of code but it is
      // the quick way to calculate the string width

      double centerAdj = 0.0; // Move in the x-direction
      double maxY = -1.0; // The -y vector
      int i = 0;

      // Do the arithmetic with metrics and display list offsets
      byte[] display = new byte[s.Length];
      while (i < s.Length) {
        display[i] = (byte) s[i];
        // Total advance gives the width; half of it is shifted left. The tallest glyph is halved
        // to centre vertically: a 3-glyph run of 0.6 advance gives -0.9 in x.
        centerAdj += textMetrics_[display[i]].gmfCellIncX;
        if (textMetrics_[display[i]].gmfBlackBoxY > maxY) {
          maxY = textMetrics_[display[i]].gmfBlackBoxY;
        }

        i++;
      }
      Gl.glTranslated(-centerAdj / 2.0, -maxY / 2.0, 0);

      // Save the list and polygon attributes
      Gl.glPushAttrib(Gl.GL_LIST_BIT | Gl.GL_POLYGON_BIT);
      // The list base turns each byte into a glyph list id, dpyListTxt_ + code.
      Gl.glListBase(dpyListTxt_);                          // Sets the base character

      Gl.glCallLists(s.Length, Gl.GL_UNSIGNED_BYTE, display);  // Draws The Display List Text
      Gl.glPopAttrib();
    }

    // Routine to draw snap point vectors and measurement text
    private void DrawMeasurementText(ISceneGraph usedScene, ref bool modeSwitch) {
      // Show measurement points
      if (SnapPointTransparency > 0.95) {
        return;
      }

      // Don't do anything if there are no measurements

      IMeasurement3DList measures = usedScene.Measures;
      // measures[0] is read below, so an empty list must return first.
      if (measures.Count == 0) {
        return;
      }

      // Initialize snap-point program
      int prgTxt = programTxt_;

      if (!modeSwitch) {
        prgTxt = ProgramOpen(ref programTxt_, shadowVertex_, textFragment_,
                             ref sigd_texParam_, ref textLayout_);
        Gl.glUseProgram(prgTxt);

        modeSwitch = true;
      }

      // Initialize model transformation
      Gl.glMatrixMode(Gl.GL_MODELVIEW);
      Gl.glPushMatrix();
      Gl.glLoadIdentity();

      // Initialize projection transformation
      Gl.glMatrixMode(Gl.GL_PROJECTION);
      Gl.glPushMatrix();
      Gl.glLoadIdentity();

      // Setup transparency
      if (SnapPointTransparency > 0.05) {
        Gl.glEnable(Gl.GL_BLEND);
        Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA);
      }

      // Projection related to orthographic measurement
      Matrix4 mm = FormMeasureMat();
      Matrix4 pr = ProjectionMat();
      // Converts the marker radius in pixels to a fraction of the viewport height: a 10-pixel
      // radius on a 500-pixel view gives 0.02.
      double currentProtrubance = 1.0 / Height * SnapPointRadius;
      // One fan segment per two pixels of radius; at least three segments are kept so small
      // radii still give a closed marker and a valid angle division below.
      int Tris = System.Math.Max(SnapPointRadius / 2, 3);

      // Conditionalized color change
      bool prevSel = !measures[0].Selected;
      foreach (Measurement3D m in measures) {
        Vector3 v1 = null;
        Vector3 v2 = null;
        Vector3 n1 = null;
        Vector3 n2 = null;
        // default scaling
        double scale1 = 1.0;
        double scale2 = 1.0;

        if (m.Selected != prevSel) {
          Color4 clrp = m.Selected ? new Color4(SnapPointHiliteColor) : new Color4(SnapPointColor);
          // The shader takes the alpha inverted.
          clrp.a = 1.0 - clrp.a; // Invert the alpha
          ProgramSetDblColor4(prgTxt, LN.L(19713), clrp);
          prevSel = m.Selected;
        }

        // First measurement set (control-point 1)
        if (m.Node1 != null) {
          if (m.Node1.Visible) {
            v1 = new Vector3(m.Position1);
            v1.Transform(m.Node1.WorldTransform.Matrix);
            n1 = new Vector3(v1); // Used later for the label position
            v1.Transform(mm);

            // Figure the size of the marker
            scale1 = MeasureScale(v1, pr);
            // x is multiplied by Height/Width so the marker stays round on non-square viewports;
            // the w of scale1 keeps its screen size fixed after the perspective divide.
            double p = scale1 * ((double) Height/ (double) Width) * currentProtrubance;
            double q = scale1 * currentProtrubance;

            // Draw the marker as a triangle fan
            Gl.glBegin(Gl.GL_TRIANGLE_FAN);
            Gl.glVertex4d(v1.x, v1.y, v1.z, scale1);
            // Running to i == Tris repeats the first rim vertex, closing the fan.
            for (int i = 0; i <= Tris; i++) {
              double angle = i * 2.0 * System.Math.PI / Tris;
              double xa = System.Math.Cos(angle);
              double ya = System.Math.Sin(angle);
              // Extend triangle fan
              Gl.glVertex4d(v1.x + p*xa, v1.y + q*ya, v1.z, scale1);
            }
            Gl.glEnd();
          }
        }
        // second measurement set (control-point 2)
        if (m.Node2 != null) {
          if (m.Node2.Visible) {
            v2 = new Vector3(m.Position2);
            v2.Transform(m.Node2.WorldTransform.Matrix);
            n2 = new Vector3(v2); // Used later for the label position
            v2.Transform(mm);

            // Figure the size of the marker
            scale2 = MeasureScale(v2, pr);
            double p = scale2 * ((double) Height/ (double) Width) * currentProtrubance;
            double q = scale2 * currentProtrubance;

            // Draw the marker as a triangle fan
            Gl.glBegin(Gl.GL_TRIANGLE_FAN);
            Gl.glVertex4d(v2.x, v2.y, v2.z, scale2);
            for (int i = 0; i <= Tris; i++) {
              double angle = i * 2.0 * System.Math.PI / Tris;
              double xa = System.Math.Cos(angle);
              double ya = System.Math.Sin(angle);
              // Extend triangle fan
              Gl.glVertex4d(v2.x + p*xa, v2.y + q*ya, v2.z, scale2);
            }
            Gl.glEnd();
          }
        }

        if (v1 != null && v2 != null) {
          if (!v1.NearEqual(v2)) {
            // Two different points - connect with a line-segment
            Gl.glBegin(Gl.GL_LINES);
            // Dividing z by the w-scale, offsetting, then re-multiplying pulls the line 0.025
            // towards the viewer in normalised depth so it is not hidden under the markers.
            Gl.glVertex4d(v1.x, v1.y, (v1.z/scale1 - 0.025) * scale1, scale1);
            Gl.glVertex4d(v2.x, v2.y, (v2.z/scale2 - 0.025) * scale2, scale2);
            Gl.glEnd();

            // Draw text information in the middle of that segment
            double rg = m.Position1.
              Transformed(m.Node1.WorldTransform.Matrix).
              GetDistanceTo(m.Position2.
                            Transformed(m.Node2.WorldTransform.Matrix)) *
              m.Factor;

            // The distance is measured in world space before the measure transform, then scaled by
            // m.Factor, so the label does not depend on the view.
            string txt = rg.ToString(LN.L(17680)) + LN.L(17683) + m.Label;
            Gl.glMatrixMode(Gl.GL_MODELVIEW);
            Gl.glPushMatrix();

            // Sit on the middle
            // snap middle to lie on the vector
            Vector3 middle = (n1 + n2)/2.0;
            middle.Transform(mm);
            double middleScale = MeasureScale(middle, pr);
            // The label is drawn with plain vertices, so the point is divided by its scale here to
            // get the on-screen position.
            middle *= 1.0/middleScale;

            // Set scale to standard size
            double xMeas = 1.0/Height * 24.0;

            // Transform
            Gl.glTranslated(middle.x, middle.y, middle.z  - 0.05);
            Gl.glScaled(xMeas, xMeas, 1.0);

            DrawText(txt);
            Gl.glPopMatrix();
          }
        }
      }
      // Undo background transparency configuration
      if (SnapPointTransparency > 0.05) {
        Gl.glDisable(Gl.GL_BLEND);
      }

      // Pop appropriate stuff
      Gl.glMatrixMode(Gl.GL_PROJECTION);
      Gl.glPopMatrix();
      Gl.glMatrixMode(Gl.GL_MODELVIEW);
      Gl.glPopMatrix();
    }
  }

}
