/*
 * Draws the lighting passes, the background and the cached vertex buffers for the scene through
 * OpenGL. RenderLights first runs a base pass under the summed ambient colour. It then configures
 * GL_LIGHT0 in turn for each of the first two light entries, optionally counts stencil shadow
 * values, and adds each light with additive blending. Every one of these passes goes through
 * RenderScene after UR is set. RenderBackground clears colour and depth, then draws a stretched,
 * tiled, centred or sphere-mapped image, or a gradient sphere, with depth and culling off.
 * CacheDisplayList flattens a display list's triangles into four buffer objects stored under the
 * scene node's GUID in L, which the get, add, remove and tangent helpers share.
 */
using System;
using System.Collections.Generic;

using Brivelin.CyMath;
using Brivelin.PrilaZo;

using Tao.OpenGl;
using Tao.Platform.Windows;

using ImageIO = System.Drawing.Imaging;

using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Renderer
{
	internal partial class VertexBufferRenderer : OpenGLRenderer
	{
		//
		// Current display list
		private IDisplayList DisplayList { get { return (displayList); } }

		//
		// Renders the lights of the scene, also creates 
		// the shadows around the lit sections of geometry.
		private void RenderLights(ISceneGraph sceneGraph)
		{
			// A missing or empty light list returns before any GL state changes, so no scene pass
			// at all happens here in that case.
			if (sceneGraph.Lights == null || sceneGraph.Lights.Count == 0)
			{
				return;
			}

			int i;
			// Every slot up to ib.MaxLights is switched off before the base pass, so no light left
			// enabled by earlier GL calls contributes; this method later enables only GL_LIGHT0.
			int maxLights = ib.MaxLights;

			Gl.glEnable(Gl.GL_LIGHTING);

			// Disable all lights
			for (i = 0; i < maxLights; i++)
			{
				Gl.glDisable(Gl.GL_LIGHT0 + i);
			}

			// Starts at black and accumulates LightColor times AmbientIntensity from each enabled,
			// visible ILightNode; entries of another type are skipped.
			Color4 ambientIntensity = new Color4(0, 0, 0, 0);

			// Determine the total ambient intensity
			for (i = 0; i < sceneGraph.Lights.Count; i++)
			{
				ILightNode light = sceneGraph.Lights[i] as ILightNode;
				if (light == null || !light.Enabled || !light.Visible)
				{
					continue;
				}

				if (light.HasAmbient)
				{
					// Add to the total
					ambientIntensity.r += light.LightColor.r * light.AmbientIntensity;
					ambientIntensity.g += light.LightColor.g * light.AmbientIntensity;
					ambientIntensity.b += light.LightColor.b * light.AmbientIntensity;
				}
			}

			ambientIntensity.Normalize();

			// Render lit areas (base pass)
			iu[0] = (float)ambientIntensity.r;
			iu[1] = (float)ambientIntensity.g;
			iu[2] = (float)ambientIntensity.b;
			// Alpha is fixed at 1 whatever the summed colour is.
			iu[3] = 1;
			Gl.glLightModelfv(Gl.GL_LIGHT_MODEL_AMBIENT, iu);

			// The first scene pass runs with UR at 1 and the summed ambient as the global ambient,
			// before any per-light state is set.
			UR = 1;
			RenderScene(sceneGraph);

			// Reset ambient lighting color
			iu[0] = 0;
			iu[1] = 0;
			iu[2] = 0;
			iu[3] = 1;
			// The global ambient goes back to black so the later additive passes, which also run
			// with lighting enabled, do not add the ambient term a second time.
			Gl.glLightModelfv(Gl.GL_LIGHT_MODEL_AMBIENT, iu);

			// Lighting stays off through the stencil passes and is enabled again just before each
			// light's additive pass.
			Gl.glDisable(Gl.GL_LIGHTING);
			Gl.glShadeModel(Gl.GL_SMOOTH);

			// iz receives twice the world bounding sphere radius; a radius of 50 gives 100.
			iz = sceneGraph.WorldBounds.SphereRadius * 2;

			// Now set up the OpenGL light and fire
			// off the scene for each light (max 2)
			for (int lightIndex = 0; lightIndex < 2 && lightIndex < sceneGraph.Lights.Count; lightIndex++)
			{
				// Only the first two entries of sceneGraph.Lights are examined. A null, disabled
				// or invisible entry in those slots is skipped, not replaced by a later light.
				// Every accepted light is configured on GL_LIGHT0.
				ILightNode node = sceneGraph.Lights[lightIndex] as ILightNode;

				if (node == null)
				{
					continue;
				}

				if (!node.Enabled || !node.Visible)
				{
					continue;
				}

				// Position and direction case: the position uses the full world transform. The
				// direction uses a copy with entries [3,0], [3,1] and [3,2] zeroed, so that
				// translation does not shift a direction vector.
				if (node.HasPosition && node.HasDirection)
				{
					// SceneNode matrix is necessary as it may contain the parent node transformations,
					//  since it is possible that a light is nested inside a parent node.
					Matrix4 matrix = new Matrix4(node.WorldTransform.Matrix);
					Matrix4 matrixRotation = new Matrix4(matrix);
					matrixRotation[3, 0] = 0;
					matrixRotation[3, 1] = 0;
					matrixRotation[3, 2] = 0;

					// Set light position
					Vector3 position = node.Position.Transformed(matrix);
					it[0] = (float)position.x;
					it[1] = (float)position.y;
					it[2] = (float)position.z;
					it[3] = 1f;
					// A w of 1 makes GL treat this as a positional light at that point.
					Gl.glLightfv(Gl.GL_LIGHT0, Gl.GL_POSITION, it);

					// Set light direction
					Vector3 direction = node.Direction.Transformed(matrixRotation);
					double directionScalar = direction.Normalize();
					iv[0] = (float)direction.x;
					iv[1] = (float)direction.y;
					iv[2] = (float)direction.z;
					iv[3] = 0f;
					// The spot direction is sent normalised with w set to 0.
					Gl.glLightfv(Gl.GL_LIGHT0, Gl.GL_SPOT_DIRECTION, iv);

					// Set light focus for shadow casting
					iy = position;
				}
				else if (node.HasDirection)
				{
					// SceneNode matrix is necessary as it may contain the parent node transformations,
					//  since it is possible that a light is nested inside a parent node.
					Matrix4 matrix = new Matrix4(node.WorldTransform.Matrix);
					// Direction-only case: the translation entries are cleared in the matrix
					// itself, since no position is transformed here.
					matrix[3, 0] = 0;
					matrix[3, 1] = 0;
					matrix[3, 2] = 0;
					Vector3 direction = node.Direction.Transformed(matrix);
					double directionScalar = direction.Normalize();

					// Set light direction
					iv[0] = (float)-direction.x;
					iv[1] = (float)-direction.y;
					iv[2] = (float)-direction.z;
					iv[3] = 0; // No location of light, only direction
					// GL_POSITION with w = 0 defines a directional light whose vector points
					// toward the light, so the node's direction is negated. A node facing (0,-1,0)
					// is sent as (0,1,0,0).
					Gl.glLightfv(Gl.GL_LIGHT0, Gl.GL_POSITION, iv);

					// Set light focus for shadow casting
					iy = direction;
				}
				else if (node.HasPosition)
				{
					// SceneNode matrix is necessary as it may contain the parent node transformations,
					//  since it is possible that a light is nested inside a parent node.
					Matrix4 matrix = new Matrix4(node.WorldTransform.Matrix);
					// Position-only case: the full transform, translation included, places the
					// light; no spot direction is written in this branch.
					Vector3 position = node.Position.Transformed(matrix);

					// Set light position
					it[0] = (float)position.x;
					it[1] = (float)position.y;
					it[2] = (float)position.z;
					it[3] = 1f;
					Gl.glLightfv(Gl.GL_LIGHT0, Gl.GL_POSITION, it);

					// Set light focus for shadow casting
					iy = position;
				}
				else
				{
					// Light is invalid, has no position of direction
					continue;
				}

				// GL_SPOT_CUTOFF is the half-angle from the axis, so halving treats CutoffAngle as
				// the full cone width; a π/2 cone gives 45 degrees. CutoffExponent is scaled by
				// 128, the top of GL's 0 to 128 exponent range, so 0.5 becomes 64.
				if (node.HasCone)
				{
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_SPOT_CUTOFF, (float)Util.RadiansToDegrees(node.CutoffAngle) / 2f);
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_SPOT_EXPONENT, ((float)node.CutoffExponent) * 128f);
				}
				else
				{
					// A cutoff of 180 with exponent 0 is GL's value for a non-spot light, and it
					// clears any cone an earlier light left on GL_LIGHT0.
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_SPOT_CUTOFF, 180);
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_SPOT_EXPONENT, 0);
				}

				if (node.HasDistanceAttenuation)
				{
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_CONSTANT_ATTENUATION, (float)node.ConstantAttenuation);
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_LINEAR_ATTENUATION, (float)node.LinearAttenuation);
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_QUADRATIC_ATTENUATION, (float)node.QuadraticAttenuation);
				}
				else
				{
					// Constant 1 with zero linear and quadratic terms gives no falloff with
					// distance.
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_CONSTANT_ATTENUATION, 1f);
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_LINEAR_ATTENUATION, 0);
					Gl.glLightf(Gl.GL_LIGHT0, Gl.GL_QUADRATIC_ATTENUATION, 0);
				}

				// Set light colors
				iu[0] = (float)(node.LightColor.r * node.Intensity);
				iu[1] = (float)(node.LightColor.g * node.Intensity);
				iu[2] = (float)(node.LightColor.b * node.Intensity);
				// Diffuse and specular both get LightColor scaled by Intensity. iu[3] is not
				// rewritten and still holds the 1 set during the ambient reset.
				Gl.glLightfv(Gl.GL_LIGHT0, Gl.GL_DIFFUSE, iu);
				Gl.glLightfv(Gl.GL_LIGHT0, Gl.GL_SPECULAR, iu);

				// Stencil area shadow rendering
				if (node.CastsShadows)
				{
					// Clear stencil buffer
					Gl.glClearStencil(0);
					Gl.glClear(Gl.GL_STENCIL_BUFFER_BIT);

					// Correct values for stencil volume rendering
					Gl.glEnable(Gl.GL_STENCIL_TEST);
					// The stencil test is enabled but always passes with full masks, so the next
					// two passes only change stencil counts.
					Gl.glStencilFunc(Gl.GL_ALWAYS, 0, -1);
					Gl.glStencilMask(-1);

					// Disable color buffer writes, there is no need to draw
					//  during the stencil creation stage because it will be overrided later
					//  through the darken pass and colorization pass.
					Gl.glEnable(Gl.GL_DEPTH_TEST);
					// Depth is tested against what the base pass laid down, while colour and depth
					// writes are off, so the two counting passes alter nothing but the stencil
					// buffer.
					Gl.glDepthFunc(Gl.GL_LESS);
					Gl.glEnable(Gl.GL_CULL_FACE);
					Gl.glDisable(Gl.GL_LIGHTING);
					Gl.glColorMask(0, 0, 0, 0);
					Gl.glDepthMask(0);

					// Stencil shadow rendering
					Gl.glCullFace(Gl.GL_FRONT);
					// The middle stencil op applies when the depth test fails. With front faces
					// culled, each drawn back face that lies behind existing depth increments the
					// count, wrapping rather than clamping.
					Gl.glStencilOp(Gl.GL_KEEP, Gl.GL_INCR_WRAP_EXT, Gl.GL_KEEP);

					UR = 2;
					RenderScene(sceneGraph);

					Gl.glCullFace(Gl.GL_BACK);
					// Front faces that fail depth then decrement the count. For example, a pixel
					// behind one back face and one front face ends at 0, while one behind only a
					// back face ends at 1.
					Gl.glStencilOp(Gl.GL_KEEP, Gl.GL_DECR_WRAP_EXT, Gl.GL_KEEP);

					UR = 3;
					RenderScene(sceneGraph);

					//
					// Reset stencil and color/depth mask settings
					Gl.glColorMask(1, 1, 1, 1);

					// The lit pass now draws only where depth equals the base pass depth and the
					// stencil is 0; depth writes remain off.
					Gl.glDepthFunc(Gl.GL_EQUAL);
					Gl.glStencilFunc(Gl.GL_EQUAL, 0, -1);
					Gl.glStencilOp(Gl.GL_KEEP, Gl.GL_KEEP, Gl.GL_KEEP);
				}
				else
				{
					// Disable stencil if node doesn't cast shadows
					Gl.glDisable(Gl.GL_STENCIL_TEST);
				}

				// Enable light
				Gl.glEnable(Gl.GL_LIGHT0);
				Gl.glEnable(Gl.GL_LIGHTING);

				// Add the lit contribution
				Gl.glEnable(Gl.GL_BLEND);
				// ONE, ONE blending adds this light's lit result onto the framebuffer, so with two
				// lights both contributions accumulate on top of the base pass.
				Gl.glBlendFunc(Gl.GL_ONE, Gl.GL_ONE);

				UR = 4;
				RenderScene(sceneGraph);
			} // End lights loop

			// Reset stencil/depth settings
			Gl.glDepthMask(1);
			Gl.glDepthFunc(Gl.GL_LEQUAL);

			// The stencil test is reset to always pass and then disabled, so the final pass and
			// later drawing are not masked by the last light's counts.
			Gl.glStencilFunc(Gl.GL_ALWAYS, 0, -1);
			Gl.glDisable(Gl.GL_STENCIL_TEST);

			// Back-face culling is restored because the first counting pass switched to culling
			// front faces.
			Gl.glCullFace(Gl.GL_BACK);

			//
			// Set darken pass (drawn over shadowed surfaces/polys)
			UR = 5;
			RenderScene(sceneGraph);

			// UR goes back to 0 after the passes, which ran with the values 1 through 5.
			UR = 0;
		} // End render lights function

		/// <summary>
		/// Draws one quad covering the whole Width by Height window with texture coordinates 0 to
		/// 1, stretching the bound texture to fit. The ortho projection puts y = 0 at the top,
		/// matching t = 0. Both matrices are pushed and popped, so the caller's projection and
		/// modelview survive.
		/// </summary>
		private void RenderEnvImageWidescreen()
		{
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			Gl.glOrtho(0, Width, Height, 0, -1, 1);

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();

			Gl.glBegin(Gl.GL_QUADS);
			Gl.glColor3d(1, 1, 1);

			Gl.glTexCoord2d(0, 0);
			Gl.glVertex3d(0, 0, 0);

			Gl.glTexCoord2d(1, 0);
			Gl.glVertex3d(Width, 0, 0);

			Gl.glTexCoord2d(1, 1);
			Gl.glVertex3d(Width, Height, 0);

			Gl.glTexCoord2d(0, 1);
			Gl.glVertex3d(0, Height, 0);

			Gl.glEnd();

			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();
		}

		/// <summary>
		/// Covers the window with copies of the bound texture at the image's own pixel size,
		/// starting from ImageOffsetX and ImageOffsetY.
		/// </summary>
		private void RenderEnvImageTile(ITexture image)
		{
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			Gl.glOrtho(0, Width, Height, 0, -1, 1);

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();

			// A positive offset is stepped back by whole image sizes until it is zero or negative,
			// so the first tile starts at or before the window edge. Width 64 with offset 100 goes
			// 100, 36, -28. Negative offsets are used as they are.
			int xOffset = ImageOffsetX;
			int yOffset = ImageOffsetY;

			// Adjust x/y offset down to image repetition
			while (xOffset > 0)
			{
				xOffset -= image.Width;
			}
			while (yOffset > 0)
			{
				yOffset -= image.Height;
			}

			double imageWidth = image.Width;
			double imageHeight = image.Height;

			Gl.glBegin(Gl.GL_QUADS);
			Gl.glColor3d(1, 1, 1);

			// Tiles are emitted row by row until a start reaches Height or Width; the last row and
			// column may extend past the window and are clipped.
			for (double y = yOffset; y < Height; y += imageHeight)
			{
				double topY = y;

				for (double x = (double)xOffset; x < Width; x += imageWidth)
				{
					double rightX = x;

					Gl.glTexCoord2d(0, 0);
					Gl.glVertex3d(rightX, topY, 0);

					Gl.glTexCoord2d(1, 0);
					Gl.glVertex3d(rightX + imageWidth, topY, 0);

					Gl.glTexCoord2d(1, 1);
					Gl.glVertex3d(rightX + imageWidth, topY + imageHeight, 0);

					Gl.glTexCoord2d(0, 1);
					Gl.glVertex3d(rightX, topY + imageHeight, 0);
				}
			}

			Gl.glEnd();

			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();
		}

		private void RenderEnvImageCenter(ITexture image)
		{
			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			Gl.glOrtho(0, Width, Height, 0, -1, 1);

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();

			//
			// X/Y is center of window
			double x = Width - image.Width >> 1;
			// Subtraction binds tighter than >>, so each coordinate is (window minus image) halved
			// and floored by the shift. Width 800 with image width 300 gives 250. A larger image
			// gets a negative start and is cropped on both sides.
			double y = Height - image.Height >> 1;

			// 
			// Size is the size of the image
			double imageWidth = image.Width;
			double imageHeight = image.Height;

			Gl.glBegin(Gl.GL_QUADS);
			Gl.glColor3d(1, 1, 1);

			Gl.glTexCoord2d(0, 0);
			Gl.glVertex3d(x, y, 0);

			Gl.glTexCoord2d(1, 0);
			Gl.glVertex3d(x + imageWidth, y, 0);

			Gl.glTexCoord2d(1, 1);
			Gl.glVertex3d(x + imageWidth, y + imageHeight, 0);

			Gl.glTexCoord2d(0, 1);
			Gl.glVertex3d(x, y + imageHeight, 0);

			Gl.glEnd();

			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();
		}

		/// <summary>
		/// Maps the bound texture onto a unit sphere around the eye at the origin, aimed by the
		/// camera's Direction and Up only. The background therefore turns with the camera but never
		/// shifts with its position. A null camera draws nothing.
		/// </summary>
		private void RenderEnvImageEnvMap(ICameraNode camera)
		{
			ICameraNode cameraNode = camera;
			if (cameraNode == null)
				return;

			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			Glu.gluPerspective(45, (double)Width / Height, 0.1, 500);

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();

			Vector3 direction = cameraNode.Direction;
			Glu.gluLookAt(0, 0, 0, direction.x, direction.y, direction.z, cameraNode.Up.x, cameraNode.Up.y, cameraNode.Up.z);

			// Forty angle steps give 20 latitude bands. Theta starts at -π/2 and advances 9
			// degrees per band, so the bands together span 180 degrees, with z running from +1 at
			// i = 0 down to -1.
			int angles = 40;
			int segments = angles / 2;

			// Generate sphere
			double texIncX = 1.0 / segments;
			double texIncY = 1.0 / segments;

			Gl.glBegin(Gl.GL_QUADS);
			Gl.glColor3d(1, 1, 1);

			for (int i = 0; i < segments; i++)
			{
				//
				// Northern hemisphere

				double theta1 = i * 2 * System.Math.PI / angles - (System.Math.PI / 2);
				double x1 = System.Math.Cos(theta1);
				double y1 = -System.Math.Sin(theta1);

				double theta2 = (i + 1) * 2 * System.Math.PI / angles - (System.Math.PI / 2);
				double x2 = System.Math.Cos(theta2);
				double y2 = -System.Math.Sin(theta2);

				double z1 = y1;
				double z2 = y2;

				//
				// Push z slightly forward to combat poor north and south pole sphere texture mapping developments.

				if (i == 0)
				{
					z1 = 0.5;
				}
				else if (i == segments - 1)
				{
					z2 = -0.5;
				}

				// Band i covers the t range i/20 to (i+1)/20 of the texture.
				double xBegin = i * texIncY;
				double xEnd = (i + 1) * texIncY;

				for (int j = 0; j < angles; j++)
				{
					double angle1 = j * 2 * System.Math.PI / segments;
					double ca = System.Math.Cos(angle1);
					double sa = System.Math.Sin(angle1);

					double angle2 = (j + 1) * 2 * System.Math.PI / segments;
					double cb = System.Math.Cos(angle2);
					double sb = System.Math.Sin(angle2);

					double x11 = x1 * ca;
					double z11 = x1 * sa;

					double x22 = x2 * ca;
					double z22 = x2 * sa;

					double x21 = x2 * cb;
					double z21 = x2 * sb;

					double x12 = x1 * cb;
					double z12 = x1 * sb;

					// Each quad joins the upper ring (z1) and lower ring (z2) of band i at two
					// longitudes; s is 1 minus j/20, decreasing as j grows.
					double yBeginTex = 1 - ((j + 0) * texIncX);
					double yEndTex = 1 - ((j + 1) * texIncX);

					Gl.glTexCoord2d(yBeginTex, xBegin);
					Gl.glVertex3d(x11, z11, z1);

					Gl.glTexCoord2d(yBeginTex, xEnd);
					Gl.glVertex3d(x22, z22, z2);

					Gl.glTexCoord2d(yEndTex, xEnd);
					Gl.glVertex3d(x21, z21, z2);

					Gl.glTexCoord2d(yEndTex, xBegin);
					Gl.glVertex3d(x12, z12, z1);
				}
			}

			Gl.glEnd();

			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();
		}

		/// <summary>
		/// Builds the same sphere as RenderEnvImageEnvMap but colours it instead of texturing it.
		/// Bands from +z blend from TopColor toward HighColor, and the remaining bands blend from
		/// LowColor toward BottomColor.
		/// </summary>
		private void RenderEnvImageEnvMapGradient(ICameraNode camera)
		{
			ICameraNode cameraNode = camera;
			if (cameraNode == null)
				return;

			// Smooth shading blends the two ring colours across each quad instead of flat-filling
			// it with one vertex's colour.
			Gl.glShadeModel(Gl.GL_SMOOTH);

			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();
			Glu.gluPerspective(45, (double)Width / Height, 0.1, 500);

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPushMatrix();
			Gl.glLoadIdentity();

			Vector3 direction = cameraNode.Direction;
			Glu.gluLookAt(0, 0, 0, direction.x, direction.y, direction.z, cameraNode.Up.x, cameraNode.Up.y, cameraNode.Up.z);

			int angles = 40;
			int segments = angles / 2;

			// Generate sphere
			int twilight = segments / 2;

			// With 20 bands, twilight is 10 and each step is the colour difference divided by 11.
			// The upper half therefore ends 10/11 of the way to HighColor, and the lower half
			// restarts at LowColor.
			Color4 topDiff = (HighColor - TopColor) / (twilight + 1);
			Color4 bottomDiff = (BottomColor - LowColor) / (twilight + 1);

			Gl.glBegin(Gl.GL_QUADS);
			Gl.glColor3d(1, 1, 1);

			for (int i = 0; i < segments; i++)
			{
				//
				// Northern hemisphere

				double theta1 = i * 2 * System.Math.PI / angles - (System.Math.PI / 2);
				double x1 = System.Math.Cos(theta1);
				double y1 = -System.Math.Sin(theta1);

				double theta2 = (i + 1) * 2 * System.Math.PI / angles - (System.Math.PI / 2);
				double x2 = System.Math.Cos(theta2);
				double y2 = -System.Math.Sin(theta2);

				double z1 = y1;
				double z2 = y2;

				//
				// Push z slightly forward to combat poor north and south pole sphere texture mapping developments.

				if (i == 0)
				{
					z1 = 0.5;
				}
				else if (i == segments - 1)
				{
					z2 = -0.5;
				}

				//
				// Determine colors

				Color4 topBegin;
				Color4 topEnd;

				if (i >= twilight)
				{
					topBegin = LowColor + (bottomDiff * (i - twilight));
					topEnd = LowColor + (bottomDiff * (i + 1 - twilight));
				}
				else
				{
					topBegin = TopColor + (topDiff * i);
					topEnd = TopColor + (topDiff * (i + 1));
				}

				for (int j = 0; j < angles; j++)
				{
					double angle1 = j * 2 * System.Math.PI / segments;
					double ca = System.Math.Cos(angle1);
					double sa = System.Math.Sin(angle1);

					double angle2 = (j + 1) * 2 * System.Math.PI / segments;
					double cb = System.Math.Cos(angle2);
					double sb = System.Math.Sin(angle2);

					double x11 = x1 * ca;
					double z11 = x1 * sa;

					double x22 = x2 * ca;
					double z22 = x2 * sa;

					double x21 = x2 * cb;
					double z21 = x2 * sb;

					double x12 = x1 * cb;
					double z12 = x1 * sb;

					// Lower-ring vertices take topEnd and upper-ring ones take topBegin. No
					// texture coordinates are sent, since RenderBackground disables texturing for
					// this mode.
					Gl.glColor3d(topEnd.r, topEnd.g, topEnd.b);

					Gl.glVertex3d(x22, z22, z2);

					Gl.glVertex3d(x21, z21, z2);

					Gl.glColor3d(topBegin.r, topBegin.g, topBegin.b);

					Gl.glVertex3d(x12, z12, z1);

					Gl.glVertex3d(x11, z11, z1);
				}
			}

			Gl.glEnd();

			Gl.glMatrixMode(Gl.GL_PROJECTION);
			Gl.glPopMatrix();

			Gl.glMatrixMode(Gl.GL_MODELVIEW);
			Gl.glPopMatrix();
		}

		//
		// Renders the background section, either a color, an image, an environment map
		// or a color gradient onscreen.
		private void RenderBackground(ICameraNode camera)
		{
			Color4 backgroundColor = BackgroundColor;
			// The clear alpha is 0 whatever BackgroundColor holds.
			Gl.glClearColor((float)backgroundColor.r, (float)backgroundColor.g, (float)backgroundColor.b, 0);

			Gl.glClear(Gl.GL_COLOR_BUFFER_BIT | Gl.GL_DEPTH_BUFFER_BIT);
			// Mode None stops after the clear, leaving lighting, depth and culling as the caller
			// set them.
			if (BackgroundMode == BackgroundMode.None)
			{
				return;
			}

			ITexture image = null;

			// Setup OpenGL environ to 'blank-out' framebuffer for 3D scene
			Gl.glDisable(Gl.GL_LIGHTING);
			// Depth test and writes are off so the background neither is hidden by nor hides the
			// scene drawn afterwards. Depth and culling are turned back on at the end and on the
			// texture-failure path; lighting is not.
			Gl.glDisable(Gl.GL_DEPTH_TEST);
			Gl.glDepthMask(0);
			Gl.glDisable(Gl.GL_CULL_FACE);

			if (BackgroundMode != BackgroundMode.GradientColors)
			{
				// Get the texture surface (image) to overlay
				image = BackgroundImage;

				// A negative id from ic.CreateTexture ends the method with depth and culling
				// restored, leaving only the cleared colour.
				int imageID = ic.CreateTexture(image);
				if (imageID < 0)
				{
					Gl.glEnable(Gl.GL_DEPTH_TEST);
					Gl.glDepthMask(1);
					Gl.glEnable(Gl.GL_CULL_FACE);

					return;
				}

				if (image.AlphaChannel)
				{
					//
					// Semi-transparent background
					Gl.glEnable(Gl.GL_BLEND);
				}
				else
				{
					//
					// Non-transparent image
					Gl.glDisable(Gl.GL_BLEND);
				}

				Gl.glEnable(Gl.GL_TEXTURE_2D);

				// Paranoia: Turn off all tex gen
				Gl.glDisable(Gl.GL_TEXTURE_GEN_S);
				Gl.glDisable(Gl.GL_TEXTURE_GEN_T);
				Gl.glTexGeni(Gl.GL_S, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_EYE_LINEAR);
				Gl.glTexGeni(Gl.GL_T, Gl.GL_TEXTURE_GEN_MODE, Gl.GL_EYE_LINEAR);

				Gl.glBindTexture(Gl.GL_TEXTURE_2D, imageID);

				// The texture matrix is reset so the 0 to 1 coordinates from the draw helpers map
				// straight onto the image; modelview is then selected again for those helpers.
				Gl.glMatrixMode(Gl.GL_TEXTURE);
				Gl.glLoadIdentity();
				Gl.glMatrixMode(Gl.GL_MODELVIEW);
			}
			else
			{
				// The gradient uses vertex colours, so texturing is off for it.
				Gl.glDisable(Gl.GL_TEXTURE_2D);
			}

			//
			// Determine background image type
			switch (BackgroundMode)
			{
				// ImageStretch never reads image, tile and centre use its size, and the two sphere
				// modes take the camera instead.
				case BackgroundMode.ImageStretch:
					RenderEnvImageWidescreen();
					break;

				case BackgroundMode.ImageTile:
					RenderEnvImageTile(image);
					break;

				case BackgroundMode.ImageCenter:
					RenderEnvImageCenter(image);
					break;

				case BackgroundMode.ImageEnvMap:
					RenderEnvImageEnvMap(camera);
					break;

				case BackgroundMode.GradientColors:
					RenderEnvImageEnvMapGradient(camera);
					break;
			}

			//
			// Reset settings
			Gl.glEnable(Gl.GL_DEPTH_TEST);
			Gl.glDepthMask(1);
			Gl.glEnable(Gl.GL_CULL_FACE);
		}

		/// <summary>
		/// Yields the four buffer ids for displayList, building and caching them on first use. All
		/// outs start at -1 and stay so when the list, its scene node or a positive VertexCount is
		/// missing.
		/// </summary>
		private bool CacheDisplayList(IDisplayList displayList, out int arrayBuf, out int normalBuf, out int texcoordBuf, out int faceNormBuf)
		{
			arrayBuf = normalBuf = texcoordBuf = faceNormBuf = -1;

			if (displayList == null || displayList.SceneNode == null || displayList.VertexCount <= 0)
			{
				return (false);
			}

			// If the display list is already cached (in display list dictionary), return it
			if ((GetDisplayListCache(displayList, out arrayBuf, out normalBuf, out texcoordBuf, out faceNormBuf)))
			{
				return (true);
			}

			// Cache the display list

			bool loadedFlag = true;

			try
			{
				// Vertices are de-indexed: each face writes its three corners separately. That
				// gives FaceCount times 9 floats for positions, normals and face normals, and
				// FaceCount times 6 for texture coordinates; 100 faces give 900 and 600.
				float[] vertices = new float[displayList.FaceCount * 3 * 3];
				float[] normals = new float[displayList.FaceCount * 3 * 3];
				float[] texcoords = new float[displayList.FaceCount * 3 * 2];
				float[] faceNormals = new float[displayList.FaceCount * 3 * 3];

				int[] faceBuffer = new int[3];
				Vector3 vertexSample = new Vector3();
				Vector3 normalSample = new Vector3();
				Vector2 texcoordSample = new Vector2();

				// Get the full display list as a stream of 3d vertices, normals, and indices
				//  indicating the triangles
				int vertexIndex = 0;
				int texcoordIndex = 0;

				// Loop throughs faces and convert to arrays for OpenGL
				for (int faceIndex = 0; faceIndex < displayList.FaceCount; faceIndex++)
				{
					// Get triangle indices
					displayList.GetFace(faceIndex, ref faceBuffer[0], ref faceBuffer[1], ref faceBuffer[2]);

					for (int vertexSubIndex = 0; vertexSubIndex < 3; vertexSubIndex++)
					{
						// A vertex shared by several faces is copied once per face, read through
						// the reused sample objects.
						displayList.GetVertex(faceBuffer[vertexSubIndex], vertexSample);
						displayList.GetNormal(faceBuffer[vertexSubIndex], normalSample);
						displayList.GetTexcoord(faceBuffer[vertexSubIndex], texcoordSample);

						// Fill array
						vertices[vertexIndex] = (float)vertexSample.x;
						vertices[vertexIndex + 1] = (float)vertexSample.y;
						vertices[vertexIndex + 2] = (float)vertexSample.z;
						normals[vertexIndex] = (float)normalSample.x;
						normals[vertexIndex + 1] = (float)normalSample.y;
						normals[vertexIndex + 2] = (float)normalSample.z;
						texcoords[texcoordIndex] = (float)texcoordSample.x;
						texcoords[texcoordIndex + 1] = (float)texcoordSample.y;
						// All three corners get the same face normal, so the fourth buffer holds
						// flat per-face normals in step with the smooth ones.
						faceNormals[vertexIndex] = (float)displayList.FaceNormals[faceIndex].x;
						faceNormals[vertexIndex + 1] = (float)displayList.FaceNormals[faceIndex].y;
						faceNormals[vertexIndex + 2] = (float)displayList.FaceNormals[faceIndex].z;

						vertexIndex += 3;
						texcoordIndex += 2;
					}
				}

				// Generate OpenGL buffers

				int[] glBuffersForGen = new int[1] { -1 };

				// Each buffer is generated, bound to GL_ARRAY_BUFFER and filled as static data.
				// The byte size is the float count times sizeof(Single), which is 4, so 100 faces
				// give 3600 bytes of positions. The last buffer is left bound.
				Gl.glGenBuffersARB(1, glBuffersForGen);
				arrayBuf = glBuffersForGen[0];

				Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, arrayBuf);

				IntPtr intPtrVertexSize = new IntPtr(displayList.FaceCount * 3 * 3 * sizeof(Single));
				Gl.glBufferDataARB(Gl.GL_ARRAY_BUFFER_ARB, intPtrVertexSize, vertices, Gl.GL_STATIC_DRAW_ARB);

				Gl.glGenBuffersARB(1, glBuffersForGen);
				normalBuf = glBuffersForGen[0];

				Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, normalBuf);

				intPtrVertexSize = new IntPtr(displayList.FaceCount * 3 * 3 * sizeof(Single));
				Gl.glBufferDataARB(Gl.GL_ARRAY_BUFFER_ARB, intPtrVertexSize, normals, Gl.GL_STATIC_DRAW_ARB);

				Gl.glGenBuffersARB(1, glBuffersForGen);
				texcoordBuf = glBuffersForGen[0];

				Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, texcoordBuf);

				intPtrVertexSize = new IntPtr(displayList.FaceCount * 3 * 2 * sizeof(Single));
				Gl.glBufferDataARB(Gl.GL_ARRAY_BUFFER_ARB, intPtrVertexSize, texcoords, Gl.GL_STATIC_DRAW_ARB);

				Gl.glGenBuffersARB(1, glBuffersForGen);
				faceNormBuf = glBuffersForGen[0];

				Gl.glBindBufferARB(Gl.GL_ARRAY_BUFFER_ARB, faceNormBuf);

				intPtrVertexSize = new IntPtr(displayList.FaceCount * 3 * 3 * sizeof(Single));
				Gl.glBufferDataARB(Gl.GL_ARRAY_BUFFER_ARB, intPtrVertexSize, faceNormals, Gl.GL_STATIC_DRAW_ARB);

			}
			catch
			{
				// Any exception while reading the list or creating buffers returns false and adds
				// nothing to L; the outs keep whatever ids were assigned before the throw.
				loadedFlag = false;
			}

			//
			// Store common display list if necessary
			if (!loadedFlag)
			{
				return (false);
			}

			// Stored under the scene node's GUID, so later calls for the same node are answered by
			// GetDisplayListCache.
			AddDisplayListCache(displayList, arrayBuf, normalBuf, texcoordBuf, faceNormBuf);
			return (true);
		}

		/// <summary>
		/// Returns one unit tangent per face corner, nine floats per face, in the same corner order
		/// as the cached vertex buffers. The tangents are computed once per entry and kept in
		/// ComputedFaceNormals. Null comes back when L, the list or its node is missing, or the
		/// node has no entry yet.
		/// </summary>
		private float[] GetFaceNormals(IDisplayList displayList)
		{
			if ((L == null) || (displayList == null) || (displayList.SceneNode == null))
			{
				return (null);
			}

			if (L.ContainsKey(displayList.SceneNode.GUID))
			{
				DisplayListCache cache = L[displayList.SceneNode.GUID];

				// Return face normals (computed)
				if (cache.ComputedFaceNormals == null)
				{
					// Compute a tangent for each face corner from the texture coordinates
					int[] faceBuffer = new int[3];
					cache.ComputedFaceNormals = new float[displayList.FaceCount * 3 * 3];
					int normalIndex = 0;

					Vector3 currentVertex = new Vector3();
					Vector3 nextVertex = new Vector3();
					Vector3 previousVertex = new Vector3();
					Vector2 currentTexcoord = new Vector2();
					Vector2 nextTexcoord = new Vector2();
					Vector2 previousTexcoord = new Vector2();

					for (int faceIndex = 0; faceIndex < displayList.FaceCount; faceIndex++)
					{
						Vector3 faceNormal = displayList.FaceNormals[faceIndex];
						displayList.GetFace(faceIndex, ref faceBuffer[0], ref faceBuffer[1], ref faceBuffer[2]);

						for (int corner = 0; corner < 3; corner++)
						{
							int current = faceBuffer[corner];
							int next = faceBuffer[(corner + 1) % 3];
							int previous = faceBuffer[(corner + 2) % 3];

							displayList.GetVertex(current, currentVertex);
							displayList.GetVertex(next, nextVertex);
							displayList.GetVertex(previous, previousVertex);
							displayList.GetTexcoord(current, currentTexcoord);
							displayList.GetTexcoord(next, nextTexcoord);
							displayList.GetTexcoord(previous, previousTexcoord);

							// With edges from the next corner n, the vector (p-n)·Δs_c −
							// (c-n)·Δs_p has no change in s across the triangle. For n=(0,0,0)
							// s=0, c=(1,0,0) s=1, p=(0,1,0) s=0 it gives (0,1,0).
							Vector3 edgeToPrevious = previousVertex - nextVertex;
							Vector3 edgeToCurrent = currentVertex - nextVertex;
							double deltaPrevious = previousTexcoord.x - nextTexcoord.x;
							double deltaCurrent = currentTexcoord.x - nextTexcoord.x;

							Vector3 tangent = edgeToPrevious * deltaCurrent - edgeToCurrent * deltaPrevious;
							// If that vector's length is below double.Epsilon, for example when
							// all three corners share one s, the same construction is repeated
							// with the t coordinate.
							if (tangent.Normalize() < double.Epsilon)
							{
								// Fall back to the second texture coordinate
								deltaPrevious = previousTexcoord.y - nextTexcoord.y;
								deltaCurrent = currentTexcoord.y - nextTexcoord.y;
								tangent = edgeToPrevious * deltaCurrent - edgeToCurrent * deltaPrevious;
								tangent.Normalize();
							}

							// Make the tangent perpendicular to the face normal
							Vector3 result = (tangent - faceNormal * faceNormal.DotProduct(tangent)).Normalized();
							cache.ComputedFaceNormals[normalIndex] = (float)result.x;
							cache.ComputedFaceNormals[normalIndex + 1] = (float)result.y;
							cache.ComputedFaceNormals[normalIndex + 2] = (float)result.z;

							normalIndex += 3;
						}
					}
				}

				return (cache.ComputedFaceNormals);
			}

			return (null);
		}

		//
		// Removes the display list cached buffer from OpenGL
		// Also clears the face normals used for cartoon rendering
		private void RemoveDisplayListCache(IDisplayList displayList)
		{
			if ((L == null) || (displayList == null) || (displayList.SceneNode == null))
			{
				return;
			}

			// The entry is removed from L before its buffers are deleted. Each id of 0 or more is
			// freed, and the computed tangents are dropped; a node with no entry changes nothing.
			if (L.ContainsKey(displayList.SceneNode.GUID))
			{
				DisplayListCache cache = L[displayList.SceneNode.GUID];

				bool removed = L.Remove(displayList.SceneNode.GUID);

				if (cache.ArrayBuf >= 0)
				{
					int[] listToDelete = new int[1];
					listToDelete[0] = cache.ArrayBuf;
					Gl.glDeleteBuffersARB(1, listToDelete);
				}

				if (cache.NormalBuf >= 0)
				{
					int[] listToDelete = new int[1];
					listToDelete[0] = cache.NormalBuf;
					Gl.glDeleteBuffersARB(1, listToDelete);
				}

				if (cache.TexcoordBuf >= 0)
				{
					int[] listToDelete = new int[1];
					listToDelete[0] = cache.TexcoordBuf;
					Gl.glDeleteBuffersARB(1, listToDelete);
				}

				if (cache.FaceNormBuf >= 0)
				{
					int[] listToDelete = new int[1];
					listToDelete[0] = cache.FaceNormBuf;
					Gl.glDeleteBuffersARB(1, listToDelete);
				}

				cache.ComputedFaceNormals = null;
			}
		}

		//
		// Removes all cached display lists.
		private void RemoveDisplayListCache()
		{
			// Frees the buffers of every entry, skipping null entries and negative ids. L is
			// emptied by one Clear after the loop, since removing entries inside the foreach would
			// invalidate its enumeration.
			if (L == null)
				return;

			foreach (KeyValuePair<Guid, DisplayListCache> pair in L)
			{
				DisplayListCache cache = pair.Value;
				if (cache == null)
				{
					continue;
				}

				if (cache.ArrayBuf >= 0)
				{
					int[] listToDelete = new int[1];
					listToDelete[0] = cache.ArrayBuf;
					Gl.glDeleteBuffersARB(1, listToDelete);
				}

				if (cache.NormalBuf >= 0)
				{
					int[] listToDelete = new int[1];
					listToDelete[0] = cache.NormalBuf;
					Gl.glDeleteBuffersARB(1, listToDelete);
				}

				if (cache.TexcoordBuf >= 0)
				{
					int[] listToDelete = new int[1];
					listToDelete[0] = cache.TexcoordBuf;
					Gl.glDeleteBuffersARB(1, listToDelete);
				}

				if (cache.FaceNormBuf >= 0)
				{
					int[] listToDelete = new int[1];
					listToDelete[0] = cache.FaceNormBuf;
					Gl.glDeleteBuffersARB(1, listToDelete);
				}

				cache.ComputedFaceNormals = null;
			}

			L.Clear();
		}

		//
		// Adds a new cached display list to the dictionary
		private void AddDisplayListCache(IDisplayList displayList, int arrayBuf, int normalBuf, int texcoordBuf, int faceNormBuf)
		{
			if ((displayList == null) || (L == null) || (displayList.SceneNode == null))
			{
				return;
			}

			// FrameCreated is stamped with WR here and again on each GetDisplayListCache hit.
			DisplayListCache cache = new DisplayListCache();
			cache.ArrayBuf = arrayBuf;
			cache.NormalBuf = normalBuf;
			cache.TexcoordBuf = texcoordBuf;
			cache.FaceNormBuf = faceNormBuf;
			cache.FrameCreated = WR;
			cache.ComputedFaceNormals = null;

			// CacheDisplayList reaches this only after GetDisplayListCache found no entry for the
			// GUID.
			L.Add(displayList.SceneNode.GUID, cache);
		}

		//
		// Retrieves the given display list's OpenGL buffers from the cache
		// Returns false if display list is not cached.
		private bool GetDisplayListCache(IDisplayList displayList, out int arrayBuf, out int normalBuf, out int texcoordBuf, out int faceNormBuf)
		{
			// Every out is -1 on a miss, the same value the removal methods treat as no buffer.
			arrayBuf = normalBuf = texcoordBuf = faceNormBuf = -1;

			if ((L == null) || (displayList == null) || (displayList.SceneNode == null))
			{
				return (false);
			}

			if (L.ContainsKey(displayList.SceneNode.GUID))
			{
				DisplayListCache cache = L[displayList.SceneNode.GUID];

				// Update the frame that the cache was last viewed
				cache.FrameCreated = WR;

				arrayBuf = cache.ArrayBuf;
				normalBuf = cache.NormalBuf;
				texcoordBuf = cache.TexcoordBuf;
				faceNormBuf = cache.FaceNormBuf;

				return (true);
			}

			return (false);
		}
	}

	/// <summary>
	/// Represents a cache object holding the OpenGL buffers created for a display list.
	/// </summary>
	class DisplayListCache
	{
		//
		// Cache data
		public int ArrayBuf = -1;
		/// <summary>
		/// -1 marks a buffer id that was never assigned; the removal methods delete only ids of 0
		/// or more.
		/// </summary>
		public int NormalBuf = -1;
		public int TexcoordBuf = -1;
		public int FaceNormBuf = -1;

		/// <summary>
		/// Holds WR as of creation or the latest GetDisplayListCache hit.
		/// </summary>
		public long FrameCreated;

		//
		// Per-Pixel Cartoon Rendering data
		public float[] ComputedFaceNormals = null;
	}
}
