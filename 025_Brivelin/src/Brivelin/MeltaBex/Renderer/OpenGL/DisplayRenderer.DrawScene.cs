/*
 * Renders one frame of the scene with OpenGL for the current display mode, and sets up the
 * fixed-function lights and materials used while drawing. PrepareScene is the entry point: it
 * filters the scene's drawables into objectsList, clears the frame and draws the background. It
 * then loads the projection and modelview, hands off to one mode drawer, and draws overlays such
 * as normals, snap points, lines, measurements and manipulators. The hidden-line and inklined
 * modes first fill faces with a polygon offset, then draw border, silhouette and sharp back edges
 * found by testing face normals against the camera direction in each object's local space.
 * ConfigureMaterialEx skips work when the material is unchanged, keeping the last one in
 * currentMaterial, which PrepareScene resets each frame.
 */
namespace Brivelin.MeltaBex.Renderer.OpenGL
{
  using System;
  using System.Collections.Generic;
  using System.Windows.Forms;
  using Tao.OpenGl;
  using Brivelin.CyMath;
  using Brivelin.MeltaBex;
  using Brivelin.MeltaBex.Public;
  using Brivelin.MeltaBex.Collections;

  internal partial class DisplayRenderer
  {
    /// <summary>
    /// Reads through to the scene manager on every access; nothing is stored here.
    /// </summary>
    private IDisplayList AvatarDisplayList { get { return Public.SceneManager.AvatarDL; } }

    //-------------------------------------------------------------------------
    // Drawing of the object enhanced for Hidden line drawing.
    //-------------------------------------------------------------------------

    # region Hidden Line

    private void DrawHiddenLines(ISceneGraph scene)
    {
      // The phong program and shader fields go by ref, so GetProgram may store handles back into
      // them; DrawInklines fetches the program the same way.
      int program = GetProgram(ref phongFragmentShader, skinVertexShader, skinFragmentShader,
                                ref phongProgram, ref phongVertexShader);

      // Fill the faces behind the lines
      Gl.glUseProgram(program);
      // Set to white for the fill pass and set back to black before the edge pass below.
      SetUniform1v(program, PHONG_LOCATION.BONES_STRING, new Color4(1.0, 1.0, 1.0));
      // Pushes filled polygons slightly back in depth so that edges drawn later on the same
      // surfaces pass the depth test instead of flickering against the fill.
      Gl.glPolygonOffset(1.0f, 1.0f);
      Gl.glEnable(Gl.GL_POLYGON_OFFSET_FILL);

      // Only opaque objects are filled. The material comes from GetDrawMaterial, so selection,
      // highlight and transparent-node materials count, and an object skipped here is skipped
      // again in the edge pass and gets no outline.
      foreach(IDisplayList disp in objectsList)
      {
        if(GetDrawMaterial(disp).HasTransparency)
          continue;

        Gl.glPushMatrix();
        // The object's world matrix is multiplied onto the camera modelview; the push/pop pair
        // restores the camera matrix for the next object and for the view ray read below.
        Gl.glMultMatrixd(disp.SceneNode.WorldTransform.Matrix.AsArray);
        DrawDisplayList(disp, true);
        Gl.glPopMatrix();
      }

      // The offset belongs only to this fill pass, so it is switched off before the edges are
      // drawn.
      Gl.glDisable(Gl.GL_POLYGON_OFFSET_FILL);
      SetUniform1v(program, PHONG_LOCATION.BONES_STRING, new Color4(0.0, 0.0, 0.0));

      // Calculate camera ray
      Matrix4 modelView = new Matrix4();
      // Every object push above was popped, so the modelview here holds only the camera matrix
      // loaded by PrepareScene.
      Gl.glGetDoublev(Gl.GL_MODELVIEW_MATRIX, modelView.AsArray);
      Vector3 view = new Vector3();
      // The negated [0,2], [1,2] and [2,2] entries form the camera's viewing direction; the edge
      // test treats a positive dot product between it and a face normal as front-facing.
      view.x = -modelView[0, 2];
      view.y = -modelView[1, 2];
      view.z = -modelView[2, 2];

      // Scratch vectors shared by every object; GetVertex writes each edge end point into them, so
      // no vector is allocated per edge.
      Vector3 v1 = new Vector3();
      Vector3 v2 = new Vector3();

      foreach(IDisplayList disp in objectsList)
      {
        if(GetDrawMaterial(disp).HasTransparency)
          continue;

        // Calculate local camera ray
        Vector3 localView = view.Transformed(disp.SceneNode.WorldTransform.Matrix.Inverse());
        localView.Normalize();

        Gl.glPushMatrix();
        Gl.glMultMatrixd(disp.SceneNode.WorldTransform.Matrix.AsArray);
        DrawOutlineEdges(disp, localView, v1, v2);
        Gl.glPopMatrix();
      }

      // Unbind the shaders
      Gl.glUseProgram(0);
    }

    /// <summary>
    /// Picks the material an object is drawn with, in priority order: the selection material when
    /// selection is shown by material and the node is selected, then the transparent material, then
    /// the highlight material, else the object's own material, or the default when it has none.
    /// Example: a selected, highlighted node in Material selection mode gets the selection
    /// material.
    /// </summary>
    private IMaterial GetDrawMaterial(IDisplayList disp)
    {
      IMaterial material = disp.Material;
      if(material == null) material = Public.SceneManager.DefaultMaterial;

      if(SelectionMethod == MeltaBex.Public.SelectionMode.Material && disp.SceneNode.IsSelected)
      {
        // The selection material is one shared instance, so its TwoSided flag is overwritten with
        // the current object's value each time it is handed out.
        Public.SceneManager.SelectionMaterial.TwoSided = material.TwoSided;
        return Public.SceneManager.SelectionMaterial;
      }

      if(disp.SceneNode.IsTransparent)
        return Public.SceneManager.TransparentMaterial;
      if(disp.SceneNode.IsHighlighted)
        return Public.SceneManager.HighlightMaterial;

      return material;
    }

    /// <summary>
    /// Emits one GL_LINES vertex pair per edge that passes the visibility test. The caller must
    /// already have multiplied on the object's world matrix, and localView must be in the same
    /// object space as FaceNormals.
    /// </summary>
    private static void DrawOutlineEdges(IDisplayList disp, Vector3 localView, Vector3 v1, Vector3 v2)
    {
      Gl.glBegin(Gl.GL_LINES);
      for(int i=0; i<disp.EdgeCount; i++)
      {
        VertexEdge edge = disp.Edges[i];

        // A negative face index marks an edge lacking one of its two faces, an open border, which
        // is always drawn.
        bool draw = (edge.f1 < 0) || (edge.f2 < 0);
        if(!draw)
        {
          // For edges with two faces: skip when both are front, draw when exactly one is front
          // (silhouette), and when both are back draw only if edge.dot is not above 0.4. Example:
          // both back with dot 0.9 is skipped; with dot 0.2 it is drawn.
          bool front1 = (Vector3.DotProduct(localView, disp.FaceNormals[edge.f1]) > 0);
          bool front2 = (Vector3.DotProduct(localView, disp.FaceNormals[edge.f2]) > 0);

          // Silhouette edges and sharp edges on the back side
          draw = !(front1 && front2) && (front1 || front2 || !(edge.dot > 0.4f));
        }

        if(draw)
        {
          // End points come in local coordinates; the current modelview places them in the world.
          disp.GetVertex(edge.v1, v1);
          disp.GetVertex(edge.v2, v2);

          Gl.glVertex3d(v1.x, v1.y, v1.z);
          Gl.glVertex3d(v2.x, v2.y, v2.z);
        }
      }
      Gl.glEnd();
    }

    # endregion
    # region Inklined

    /// <summary>
    /// Draws the shaded objects through DrawObjects under a polygon offset, then overlays the same
    /// edge selection as hidden-line mode using the phong program. Here opacity is judged from the
    /// object's own or default material rather than GetDrawMaterial, so selection, highlight and
    /// transparent-node materials do not decide which objects get lines.
    /// </summary>
    private void DrawInklines(ISceneGraph scene, ICameraNode camera)
    {
      // The offset is active only during the shaded pass, so the lines drawn after it win the
      // depth test on coplanar surfaces.
      Gl.glPolygonOffset(1.0f, 1.0f);
      Gl.glEnable(Gl.GL_POLYGON_OFFSET_FILL);
      DrawObjects(scene, camera, false, true, false, false);
      Gl.glDisable(Gl.GL_POLYGON_OFFSET_FILL);  

      int program = GetProgram(ref phongFragmentShader, skinVertexShader, skinFragmentShader,
                                ref phongProgram, ref phongVertexShader);

      // Bind the shaders
      Gl.glUseProgram(program);  
      // Black for the edge lines.
      SetUniform1v(program, PHONG_LOCATION.BONES_STRING, new Color4(0.0, 0.0, 0.0));

      // Calculate camera ray
      Matrix4 projection = new Matrix4();
      // Reads the modelview, which at this point holds only the camera view; the ray is built the
      // same way as in DrawHiddenLines.
      Gl.glGetDoublev(Gl.GL_MODELVIEW_MATRIX, projection.AsArray);
      Vector3 view = new Vector3();
      view.x = -projection[0, 2];
      view.y = -projection[1, 2];
      view.z = -projection[2, 2];

      Vector3 v1 = new Vector3();
      Vector3 v2 = new Vector3();

      // Walks objectsList with its own enumerator; the per-object ray and matrix handling match
      // DrawHiddenLines.
      IDisplayListEnumerator disEnum = objectsList.GetEnumerator();
      while(disEnum.MoveNext())
      {
        IDisplayList disp = disEnum.Current;

        IMaterial material = disp.Material;
        if(material == null) material = Public.SceneManager.DefaultMaterial;

        if(!material.HasTransparency)
        {
          // Calculate local camera ray
          Matrix4 view2 = disp.SceneNode.WorldTransform.Matrix.Inverse();
          Vector3 local_view = view.Transformed(view2);
          local_view.Normalize();

          // Apply object transform
          Gl.glPushMatrix();
          Gl.glMultMatrixd(disp.SceneNode.WorldTransform.Matrix.AsArray);

          Gl.glBegin(Gl.GL_LINES);
          for(int i=0; i<disp.EdgeCount; i++)
          {
            VertexEdge edge = disp.Edges[i];

            // Border edges with a missing face are always emitted.
            if((edge.f1 < 0) || (edge.f2 < 0))
            {
              disp.GetVertex(edge.v1, v1);
              disp.GetVertex(edge.v2, v2);

              Gl.glVertex3d(v1.x, v1.y, v1.z);
              Gl.glVertex3d(v2.x, v2.y, v2.z);
            }
            else
            {
              Vector3 n1 = disp.FaceNormals[edge.f1];
              Vector3 n2 = disp.FaceNormals[edge.f2];
              bool visible1 = (Vector3.DotProduct(local_view, n1) > 0);
              bool visible2 = (Vector3.DotProduct(local_view, n2) > 0);

              // Both faces toward the viewer: an interior front edge, skipped.
              if(visible1 && visible2)
                continue;

              // Both faces away and edge.dot above 0.4: a smooth back edge, skipped. A back edge
              // at or under 0.4 falls through and is drawn, as is any silhouette edge.
              if(!visible1 && !visible2 && edge.dot > 0.4f)
                continue;
              
              disp.GetVertex(edge.v1, v1);
              disp.GetVertex(edge.v2, v2);

              Gl.glVertex3d(v1.x, v1.y, v1.z);
              Gl.glVertex3d(v2.x, v2.y, v2.z);
            }
          }
          Gl.glEnd();
          Gl.glPopMatrix();
        }
      }

      // Unbind the shaders
      Gl.glUseProgram(0);
    }

    # endregion
    # region Full Featured

    /// <summary>
    /// Same DrawObjects call as the inklined shaded pass but with the last two flags also true, and
    /// no edge pass follows.
    /// </summary>
    private void DrawFullFeature(ISceneGraph scene, ICameraNode camera)
    {
      DrawObjects(scene, camera, false, true, true, true);
    }

    # endregion

    //-------------------------------------------------------------------------
    // Prepare all the rendering items in the scene
    //-------------------------------------------------------------------------

    private bool PrepareScene(ISceneGraph scene, ICameraNode camera)
    {
      // Returns false at once when GLSL is unavailable, and true only when the whole frame was
      // drawn. The catch block clears CanDoGLSL, so after one failure every later frame stops
      // here.
      if(!propGL.CanDoGLSL)
        return false;

      try
      {    
        // Per-frame reset: clearing currentMaterial forces ConfigureMaterialEx to apply the first
        // material of this frame even if it matches the last one of the previous frame.
        mustRestorePointSize = false;
        currentMaterial = null;
        objectsList.Clear();
        selectedList.Clear();

        // Keeps only drawables that have faces and at least 3 vertices, are visible and are not
        // culled. Every mode drawer reads objectsList, so a node dropped here is absent from all
        // of them; e.g. a list with faces but only 2 vertices is skipped.
        foreach(IDisplayList disp in scene.DrawableObjects)
        {
          if(disp.FaceCount == 0)
            continue; 
          if(disp.VertexCount < 3)
            continue;
          if(!disp.SceneNode.Visible)
            continue;
          if(CullMe(disp.SceneNode))
            continue;

          objectsList.Add(disp);
        }

        Gl.glViewport(0, 0, Width, Height);

        // All three matrix stacks start as identity, so the background pass runs without any
        // camera transform; the real projection and view are loaded only after it.
        Gl.glMatrixMode(Gl.GL_TEXTURE);
        Gl.glLoadIdentity();  

        Gl.glMatrixMode(Gl.GL_PROJECTION);
        Gl.glLoadIdentity();

        Gl.glMatrixMode(Gl.GL_MODELVIEW);
        Gl.glLoadIdentity();

        // Color and depth are cleared together, so no depth from the previous frame survives; the
        // clear alpha is 0.
        Gl.glClearColor((float)BackgroundColor.r, (float)BackgroundColor.g, (float)BackgroundColor.b, 0.0f);
        Gl.glClear(Gl.GL_COLOR_BUFFER_BIT | Gl.GL_DEPTH_BUFFER_BIT);

        // Client arrays stay enabled through the whole mode dispatch and are switched off right
        // after it.
        Gl.glEnableClientState(Gl.GL_VERTEX_ARRAY);
        Gl.glEnableClientState(Gl.GL_TEXTURE_COORD_ARRAY);

        Gl.glEnableClientState(Gl.GL_NORMAL_ARRAY);

        // A mode not listed here leaves just the cleared color as background.
        switch(BackgroundMode)
        {
          case BackgroundMode.SingleColor:
            DrawBackgroundColor();
            break;
          case BackgroundMode.ImageStretch:
            DrawBackgroundImageStretch();
            break;
          case BackgroundMode.ImageCenter:
            DrawBackgroundImageCenter();
            break;
          case BackgroundMode.ImageTile:
            DrawBackgroundImageTile();
            break;
          case BackgroundMode.ImageEnvMap:
            DrawBackgroundImageEnvMap(camera);
            break;
          case BackgroundMode.GradientColors:
            DrawBackgroundGradient(camera);
            break;
        }

        // Load display mode
        Gl.glMatrixMode(Gl.GL_PROJECTION);
        // Goes through the shared matrix field, which ConfigureMaterialEx also overwrites when it
        // loads texture matrices.
        matrix = this.CalculateProjection().AsArray;
        Gl.glLoadMatrixd(matrix);
            
        Gl.glMatrixMode(Gl.GL_MODELVIEW);
        matrix = this.CalculateModelView().AsArray;
        Gl.glLoadMatrixd(matrix);

        // Only one drawer runs per frame; a mode not listed draws no scene geometry.
        switch(DisplayMode)
        {
          case DisplayMode.Wire:
            DrawWire(); break;
          case DisplayMode.Flat:
            DrawFlat(scene, camera); break;            
          case DisplayMode.FlatTextured:
            DrawFlatTextured(scene, camera); break;
          case DisplayMode.GouraudTextured:
            DrawGouraudTextured(scene, camera); break;
          case DisplayMode.HiddenLine:
            DrawHiddenLines(scene); break;
          case DisplayMode.Inklined:
            DrawInklines(scene, camera); break;
          case DisplayMode.FullFeatured:
            DrawFullFeature(scene, camera); break;
        }
           
        Gl.glDisableClientState(Gl.GL_VERTEX_ARRAY);
        Gl.glDisableClientState(Gl.GL_TEXTURE_COORD_ARRAY);

        Gl.glDisableClientState(Gl.GL_NORMAL_ARRAY);

        // Buffer bindings are reset before the overlays, so any client-array pointers they set are
        // not read as offsets into an object's buffers.
        Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, 0);
        Gl.glBindBufferARB(Gl.GL_ELEMENT_ARRAY_BUFFER_ARB, 0);

        // textlater is passed by ref through every overlay drawer below so any of them can set it;
        // this method does not read it again.
        bool textlater = false; 
        if(ShowVertexNormals || ShowFaceNormals)
          RenderNormals(ShowVertexNormals, ShowFaceNormals, ref textlater);

        if(SnapPointsVisible)
          DrawSnapTargets(scene, ref textlater);

        if(scene.Lines3D.Count > 0)
          DrawLines(scene, ref textlater);
              
        if(ShowMeasurements)
          DrawMeasurements(scene, ref textlater);

        // Manipulators are drawn on every frame, after all other overlays.
        DrawManipulators(scene, ref textlater);
        Gl.glUseProgram(0);
      }
      catch
      {
        // Any exception in the frame lands here. Bindings, client arrays and the program are
        // cleared; depth test goes back to LEQUAL with writes on, back-face culling is on, and
        // blending is off. An error message is then drawn and GLSL use is turned off for later
        // frames.
        Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, 0);
        Gl.glBindBufferARB(Gl.GL_ELEMENT_ARRAY_BUFFER_ARB, 0);

        Gl.glDisableClientState(Gl.GL_VERTEX_ARRAY);
        Gl.glDisableClientState(Gl.GL_TEXTURE_COORD_ARRAY);

        Gl.glDisableClientState(Gl.GL_NORMAL_ARRAY);
        Gl.glUseProgram(0);

        // Restore OpenGL state
        Gl.glDepthFunc(Gl.GL_LEQUAL);
        Gl.glDepthMask(1);
        Gl.glEnable(Gl.GL_CULL_FACE);
        Gl.glCullFace(Gl.GL_BACK);

        Gl.glDisable(Gl.GL_BLEND);

        // Show error message
        DrawErrorMessage(Res.MSG_RENDERER_FAIL_PROBLEM, Res.MSG_RENDERER_FAIL_SUGGEST);

        propGL.CanDoGLSL = false;

        return false;
      }

      return true;
    }

    //-------------------------------------------------------------------------
    // Configure light
    //-------------------------------------------------------------------------

    private void ConfigureLight(ISceneGraph scene)
    {
      // Lighting is on only for the five shaded modes; the other modes return with lighting off.
      // With no lights in the scene the method returns right after enabling lighting, leaving the
      // light slots as they were.
      if(DisplayMode==DisplayMode.GouraudTextured || DisplayMode==DisplayMode.Flat || DisplayMode==DisplayMode.FlatTextured || DisplayMode==DisplayMode.Inklined || DisplayMode==DisplayMode.FullFeatured)
      {
        Gl.glEnable(Gl.GL_LIGHTING);
        if(scene.Lights.Count <= 0)
          return;
      }
      else
      {
        Gl.glDisable(Gl.GL_LIGHTING);
        return;
      }

      // Enable two sided lighting
      Gl.glLightModeli(Gl.GL_LIGHT_MODEL_TWO_SIDE, Gl.GL_TRUE);

      // Every slot up to the device limit is turned off first, so only the lights enabled in this
      // call stay on.
      int maxLights = propGL.MaxLights;

      // Disable all lights on current MaxLights maximum
      for(int i=0; i<maxLights; i++)
        Gl.glDisable(Gl.GL_LIGHT0+i);

      Color4 globalAmbient = new Color4();
      globalAmbient.Set(0, 0, 0, 0);

      int numLights  = (scene.Lights != null ? scene.Lights.Count : 0);
      // currLightIndex counts the GL light slots used. It advances only for lights that reach the
      // end of the loop body, so skipped or invalid lights leave no gaps.
      int currLightIndex = 0;

      for(int i=0; i<numLights; i++)
      {
        ILightNode light = (ILightNode)scene.Lights[i];
        if(light == null)
          continue;

        // Ignore disabled lights
        if(light.Enabled == false)
          continue;

        // Ignore invisible lights
        if(light.Visible == false)
          continue;

        // Only support up to the maximum number of lights
        if(currLightIndex >= maxLights)
          break;

        // Each light's ambient part is summed into one global ambient color instead of being set
        // per light.
        if(light.HasAmbient)
        {
          globalAmbient.r += light.LightColor.r * light.AmbientIntensity;
          globalAmbient.g += light.LightColor.g * light.AmbientIntensity;
          globalAmbient.b += light.LightColor.b * light.AmbientIntensity;
        }

        if(light.HasPosition)
        {
          // Spot light: the position is transformed by the full world matrix and gets w = 1. The
          // direction uses a copy with entries [3,0] to [3,2] cleared, so it is not moved by the
          // translation, and is then normalized.
          if(light.HasDirection)
          {
            Matrix4 m =  new Matrix4(light.WorldTransform.Matrix);
            Matrix4 m2 = new Matrix4(m);
            m2[3,0] = 0.0;
            m2[3,1] = 0.0;
            m2[3,2] = 0.0;

            Vector3 vp = light.Position.Transformed(m);
            lightPosition[0] = (float)vp.x;
            lightPosition[1] = (float)vp.y;
            lightPosition[2] = (float)vp.z;
            lightPosition[3] = 1.0f;
            Gl.glLightfv(Gl.GL_LIGHT0+currLightIndex, Gl.GL_POSITION, lightPosition);

            Vector3 vd = light.Direction.Transformed(m2);
            vd.Normalize();
            direction[0] = (float)vd.x;
            direction[1] = (float)vd.y;
            direction[2] = (float)vd.z;
            direction[3] = 0.0f;
            Gl.glLightfv(Gl.GL_LIGHT0+currLightIndex, Gl.GL_SPOT_DIRECTION, direction);
          }
          else
          {
            // Point light: world position with w = 1.
            Matrix4 m = new Matrix4(light.WorldTransform.Matrix);
            Vector3 vp = light.Position.Transformed(m);
            lightPosition[0] = (float)vp.x;
            lightPosition[1] = (float)vp.y;
            lightPosition[2] = (float)vp.z;
            lightPosition[3] = 1.0f;
            Gl.glLightfv(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_POSITION, lightPosition);
          }
        }
        else if(light.HasDirection)
        {
          // Directional light: the rotated, normalized direction is negated and sent as
          // GL_POSITION with w = 0. OpenGL reads that as a light at infinity in the given
          // direction, so the light travels along Direction.
          Matrix4 m =  new Matrix4(light.WorldTransform.Matrix);
          m[3,0] = 0.0;
          m[3,1] = 0.0;
          m[3,2] = 0.0;

          Vector3 vd = light.Direction.Transformed(m);
          vd.Normalize();
          direction[0] = -(float)vd.x;
          direction[1] = -(float)vd.y;
          direction[2] = -(float)vd.z;
          direction[3] =  0.0f;
          Gl.glLightfv(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_POSITION, direction);
        }
        else
          continue; // Ignore this invalid light

        // CutoffAngle is converted from radians and halved, since GL_SPOT_CUTOFF takes the angle
        // from the axis; e.g. a cone of π/3 gives 60° and a cutoff of 30°. CutoffExponent is
        // scaled by 128, so 0.5 becomes 64.
        if(light.HasCone)
        {
          // Cutoff angle
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_SPOT_CUTOFF, (float)Util.RadiansToDegrees(light.CutoffAngle)/2.0f);
          // Fall off
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_SPOT_EXPONENT, (float)light.CutoffExponent*128); 
        }
        else
        {
          // 180° is the OpenGL value for a non-spot light, with no exponent falloff.
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_SPOT_CUTOFF, 180.0f);
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_SPOT_EXPONENT, 0.0f); 
        }

        if(light.HasDistanceAttenuation)
        {
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_CONSTANT_ATTENUATION, (float)light.ConstantAttenuation);
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_LINEAR_ATTENUATION, (float)light.LinearAttenuation);
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_QUADRATIC_ATTENUATION, (float)light.QuadraticAttenuation);
        }
        else
        {
          // 1, 0, 0 means no distance attenuation.
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_CONSTANT_ATTENUATION, 1.0f);
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_LINEAR_ATTENUATION, 0.0f);
          Gl.glLightf(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_QUADRATIC_ATTENUATION, 0.0f);
        }

        // No ambient part per light
        intensity[0] = 0.0f;
        intensity[1] = 0.0f;
        intensity[2] = 0.0f;
        intensity[3] = 1.0f;
        Gl.glLightfv(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_AMBIENT, intensity);

        // Fill diffuse light
        intensity[0] = (float)(light.LightColor.r * light.Intensity);
        intensity[1] = (float)(light.LightColor.g * light.Intensity);
        intensity[2] = (float)(light.LightColor.b * light.Intensity);
        Gl.glLightfv(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_DIFFUSE, intensity);

        // Fill specular light
        Gl.glLightfv(Gl.GL_LIGHT0 + currLightIndex, Gl.GL_SPECULAR, intensity);

        Gl.glEnable(Gl.GL_LIGHT0+currLightIndex);
        currLightIndex++;
      }

      // Normalize ambient global color
      globalAmbient.Normalize();

      intensity[0] = (float)globalAmbient.r;
      intensity[1] = (float)globalAmbient.g;
      intensity[2] = (float)globalAmbient.b;
      intensity[3] = 1.0f;
      Gl.glLightModelfv(Gl.GL_LIGHT_MODEL_AMBIENT, intensity);
    }

    /// <summary>
    /// Applies a material's blending, texture and fixed-function colors; m is an optional texture
    /// matrix used when the material is not a reflection map. A call with the same material as last
    /// time is skipped unless highlighted, and a highlighted call leaves currentMaterial null so
    /// the next call always reapplies.
    /// </summary>
    private void ConfigureMaterialEx(IMaterial material, bool highlighted, Matrix4 m)
    {
      if(currentMaterial == material && !highlighted)
        return;

      float[] color = new float[4];
      Color4  c;

      //---------------------
      // Check transparency
      //---------------------

      float alpha = 1.0f;
      bool hasstexalpha = false;

      if(material.HasTexture)
      {
        ITexture t = material.BaseTexture;
        if(t != null) hasstexalpha = t.AlphaChannel;
      }
      // Highlighting adds 0.35, so an opaque material becomes 0.35 and blends. Above 0.01, or with
      // a texture alpha channel, blending is on and depth writes are off so objects behind still
      // show; at 0.01 or below the material counts as opaque. A texture with alpha but no material
      // transparency gets 1.0.
      if(material.HasTransparency || hasstexalpha || highlighted)
      {
        alpha = (float)material.Transparency;

        if(highlighted)
          alpha += 0.35f;

        if(alpha > 0.01f || hasstexalpha)
        {
          Gl.glEnable(Gl.GL_BLEND);
          // Blend factors are swapped from the usual order because alpha holds transparency: 0
          // keeps the source, 1 keeps the destination.
          Gl.glBlendFunc(Gl.GL_ONE_MINUS_SRC_ALPHA, Gl.GL_SRC_ALPHA);
          Gl.glDepthMask(0);

          if((alpha <= 0.01f) && (hasstexalpha == true))
            alpha = 1.0f;
        }
        else
        {
          alpha = 1.0f;
          Gl.glDisable(Gl.GL_BLEND);
          Gl.glDepthMask(1);
        }
      }
      else 
      {
        alpha = 1.0f;
        Gl.glDisable(Gl.GL_BLEND);
        Gl.glDepthMask(1);
      }      

      //---------------------
      // Load texture
      //---------------------      
      ITexture t0 = null;

      if(material.HasTexture || material.ReflectionMap)
      {
        // Textures apply only in the textured shaded modes; in any other mode the texture state is
        // switched off below.
        if(DisplayMode==DisplayMode.GouraudTextured || DisplayMode==DisplayMode.FlatTextured || DisplayMode==DisplayMode.Inklined || DisplayMode==DisplayMode.FullFeatured)
        {   
          // Get base texture, or the background image for reflections
          if(BackgroundMode == BackgroundMode.ImageEnvMap && material.ReflectionMap)
          {
            // With an environment-map background, a reflective material samples the background
            // image, falling back to its own base texture when no image is set.
            t0 = BackgroundImage;
            if(t0 == null)
              t0 = material.BaseTexture;
          }
          else
            t0 = material.BaseTexture;

          if(t0 != null)
          {
            // A negative id from the device cache means the texture could not be loaded; t0 is
            // cleared so the color code below treats the material as untextured.
            int n = DeviceCache.AddTexture(t0);
            if(n >= 0) 
            {              
              Gl.glEnable(Gl.GL_TEXTURE_2D);
              Gl.glBindTexture(Gl.GL_TEXTURE_2D, n);
            }
            else
            {
              t0 = null;
              Gl.glDisable(Gl.GL_TEXTURE_2D);
            }
          }
          else
            Gl.glDisable(Gl.GL_TEXTURE_2D);

          if(t0 != null && material.ReflectionMap)
          {
            // Sphere mapping generates S and T from the view direction, and the texture matrix
            // flips T with a -1 scale.
            Gl.glTexGeni(Gl.GL_S, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_SPHERE_MAP);                
            Gl.glTexGeni(Gl.GL_T, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_SPHERE_MAP);

            Gl.glEnable(Gl.GL_TEXTURE_GEN_S);
            Gl.glEnable(Gl.GL_TEXTURE_GEN_T);      

            Gl.glMatrixMode(Gl.GL_TEXTURE);
            Matrix4 tx = new Matrix4();
            tx.InitIdentity();
            tx[1,1] = -1.0;
            matrix = tx.AsArray;
            Gl.glLoadMatrixd(matrix);              
            // Every branch ends back in MODELVIEW mode, which later drawing expects to be current.
            Gl.glMatrixMode(Gl.GL_MODELVIEW);
          }
          else
          {
            // Non-reflective textures use the mesh's own coordinates: generation is off and the
            // texture matrix is m, or identity when m is null.
            Gl.glDisable(Gl.GL_TEXTURE_GEN_S);
            Gl.glDisable(Gl.GL_TEXTURE_GEN_T);

            Gl.glTexGeni(Gl.GL_S, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_OBJECT_LINEAR);                
            Gl.glTexGeni(Gl.GL_T, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_OBJECT_LINEAR);
        
            Gl.glMatrixMode(Gl.GL_TEXTURE);
            if(m != null)
            {
              matrix = m.AsArray;
              Gl.glLoadMatrixd(matrix);
            }
            else
              Gl.glLoadIdentity();
            Gl.glMatrixMode(Gl.GL_MODELVIEW);
          }
        }
        else 
        {   
          Gl.glDisable(Gl.GL_TEXTURE_2D);
          Gl.glDisable(Gl.GL_TEXTURE_GEN_S);
          Gl.glDisable(Gl.GL_TEXTURE_GEN_T);

          Gl.glTexGeni(Gl.GL_S, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_OBJECT_LINEAR);                
          Gl.glTexGeni(Gl.GL_T, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_OBJECT_LINEAR);
        
          Gl.glMatrixMode(Gl.GL_TEXTURE);
          Gl.glLoadIdentity();
          Gl.glMatrixMode(Gl.GL_MODELVIEW);
        }
      }
      else 
      {         
        Gl.glDisable(Gl.GL_TEXTURE_2D);
        Gl.glDisable(Gl.GL_TEXTURE_GEN_S);
        Gl.glDisable(Gl.GL_TEXTURE_GEN_T);

        Gl.glTexGeni(Gl.GL_S, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_OBJECT_LINEAR);                
        Gl.glTexGeni(Gl.GL_T, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_OBJECT_LINEAR);
        
        Gl.glMatrixMode(Gl.GL_TEXTURE);
        Gl.glLoadIdentity();
        Gl.glMatrixMode(Gl.GL_MODELVIEW);
      }      

      //---------------------
      // Load material
      //---------------------
      if(t0 != null && !material.TextureModulation)
      {
        // A texture without modulation keeps its own colors, scaled only by DiffuseIntensity as a
        // grey; otherwise ambient takes the base color.
        color[0] = (float)material.DiffuseIntensity;
        color[1] = (float)material.DiffuseIntensity;
        color[2] = (float)material.DiffuseIntensity;
      }
      else
      {
        c = material.BaseColor;
        color[0] = (float)(c.r * material.DiffuseIntensity);
        color[1] = (float)(c.g * material.DiffuseIntensity);
        color[2] = (float)(c.b * material.DiffuseIntensity);
      }
      color[3] = alpha;
      Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_AMBIENT, color);

      if(t0 != null && !material.TextureModulation)
      {
        color[0] = (float)material.DiffuseIntensity;
        color[1] = (float)material.DiffuseIntensity;
        color[2] = (float)material.DiffuseIntensity;
      }
      else
      {
        if(t0 != null && material.TextureModulation)
        {
          c = material.BaseColor;
          // Modulated texture: diffuse runs from white to the base color by TextureMix. Example: r
          // = 0.2, mix 0.5, intensity 1 gives 0.2·0.5 + 0.5 = 0.6; mix 0 gives white, mix 1 gives
          // the base color.
          color[0] = (float)((c.r*(1.0*material.TextureMix) + (1.0-material.TextureMix)) * material.DiffuseIntensity);
          color[1] = (float)((c.g*(1.0*material.TextureMix) + (1.0-material.TextureMix)) * material.DiffuseIntensity);
          color[2] = (float)((c.b*(1.0*material.TextureMix) + (1.0-material.TextureMix)) * material.DiffuseIntensity);
        }
        else
        {
          c = material.BaseColor;
          color[0] = (float)(c.r * material.DiffuseIntensity);
          color[1] = (float)(c.g * material.DiffuseIntensity);
          color[2] = (float)(c.b * material.DiffuseIntensity);
        }
      }
      color[3] = alpha;
      Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_DIFFUSE, color);

      // Without specular, the specular color is black and lighting uses a single combined color.
      if(!material.HasSpecular)
      {
        color[0] = color[1] = color[2] = 0.0f;
        color[3] = alpha;
        Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_SPECULAR, color);
        Gl.glMaterialf(Gl.GL_FRONT_AND_BACK, Gl.GL_SHININESS, (float)material.Shininess*128);

        Gl.glLightModeli(Gl.GL_LIGHT_MODEL_COLOR_CONTROL, Gl.GL_SINGLE_COLOR);
      }
      else
      {
        c = material.SpecularColor;
        // SpecularIntensity is capped at 1, and shininess is scaled by 128 onto OpenGL's 0 to 128
        // range; e.g. 0.25 gives 32.
        color[0] = (float)(c.r * Math.Min(1.0, material.SpecularIntensity));
        color[1] = (float)(c.g * Math.Min(1.0, material.SpecularIntensity));
        color[2] = (float)(c.b * Math.Min(1.0, material.SpecularIntensity));
        color[3] = alpha;
        Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_SPECULAR, color);
        Gl.glMaterialf(Gl.GL_FRONT_AND_BACK, Gl.GL_SHININESS, (float)material.Shininess*128);

        // Separate specular is used only with a texture, so highlights are added after texturing
        // instead of being tinted by it.
        if(t0 != null)
          Gl.glLightModeli(Gl.GL_LIGHT_MODEL_COLOR_CONTROL, Gl.GL_SEPARATE_SPECULAR_COLOR);
        else 
          Gl.glLightModeli(Gl.GL_LIGHT_MODEL_COLOR_CONTROL, Gl.GL_SINGLE_COLOR);
      }

      if(!material.HasEmissive)
        color[0] = color[1] = color[2] = 0;
      else
      {
        c = material.EmissiveColor;
        color[0] = (float)(c.r * material.EmissiveIntensity);
        color[1] = (float)(c.g * material.EmissiveIntensity);
        color[2] = (float)(c.b * material.EmissiveIntensity);
      }
      color[3] = alpha;
      Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_EMISSION, color);

      // Two-sided materials turn culling off so back faces are drawn.
      if(material.TwoSided)
        Gl.glDisable(Gl.GL_CULL_FACE);
      else
        Gl.glEnable(Gl.GL_CULL_FACE);
     
      currentMaterial = highlighted ? null : material;
    }

    #region Render List Buckets

    /// <summary>
    /// Collects nodes that have a display list into renderList, which is created on first use.
    /// </summary>
    private void BucketAdd(ISceneNode node)
    {
      if(node.DisplayList == null)
        return;

      if(renderList == null)
        renderList = new SceneNodeList();

      renderList.Add(node);  
    } 

    private void BucketRender(ICameraNode camera)
    {
      // Nothing to order with zero or one node; otherwise the list is sorted in place by camera
      // distance.
      if((renderList == null) || (renderList.Count <= 1))
        return;

      // Arrange the display list depending 
      // on the distance of the current camera position
      renderList.Sort(new ObjectComparer(camera));
    }

    /// <summary>
    /// Record held per Guid key in CacheContainer.
    /// </summary>
    private class CacheEntry
    {
      public int     listId;
      public int     vertexBuffer;
      public int     normalBuffer;
      public int     indexBuffer;
      public float[] values;
      public int     hash;
    }

    private class CacheContainer : Dictionary<Guid, CacheEntry>
    {
    }

    /// <summary>
    /// Orders scene nodes from farthest to nearest to the camera position taken at construction;
    /// distances within 1e-5 compare equal. Example: x at 10 and y at 4 returns -1, so x comes
    /// first.
    /// </summary>
    private class ObjectComparer : System.Collections.IComparer
    {
      private Vector3 source;

      public ObjectComparer(ICameraNode camera)
      {
        // The camera position is captured once; moving the camera later does not change this
        // comparer.
        this.source = camera.Position;
      } 

      public int Compare(Object x, Object y) 
      {
        ISceneNode node1 = (ISceneNode)x;
        ISceneNode node2 = (ISceneNode)y;

        double d1 = source.GetDistanceTo(node1.GetWorldPosition());
        double d2 = source.GetDistanceTo(node2.GetWorldPosition());

        if(Util.NearEqual(d1, d2, 1e-5))
          return 0;

        if(d2 < d1)
          return -1;

        return 1;
      } 
    }

    # endregion
  }
}
